<%@ Control AutoEventWireup="false" Inherits="TORDALOR.Web.UI.Pages.AdminSetENVConfirm" %>
<p><asp:Label ID="lblTop" runat="server" Font-Bold="true" Text="環境設定の確認" /></p>
<p><asp:Label ID="lblMsg" runat="server" ForeColor="Red" /></p>
<p>次の設定に変更します。よろしいですか?</p>
<asp:Table ID="TableSetting" runat="server" CellPadding="4" GridLines="Both">
<asp:TableRow><asp:TableCell>Web タイムアウト (分)</asp:TableCell><asp:TableCell><asp:Label ID="lblWebTimeout" runat="server" />&nbsp;<asp:Label ID="lblOldWebTimeout" runat="server" /></asp:TableCell></asp:TableRow>
<asp:TableRow><asp:TableCell>問い合わせ先</asp:TableCell><asp:TableCell><asp:Label ID="lblWebContact" runat="server" />&nbsp;<asp:Label ID="lblOldWebContact" runat="server" /></asp:TableCell></asp:TableRow>
<asp:TableRow><asp:TableCell>定期リセット</asp:TableCell><asp:TableCell><asp:Label ID="lblEnabled" runat="server" />&nbsp;<asp:Label ID="lblOldEnabled" runat="server" /></asp:TableCell></asp:TableRow>
<asp:TableRow><asp:TableCell>次回のリセット日</asp:TableCell><asp:TableCell><asp:Label ID="lblDate" runat="server" />&nbsp;<asp:Label ID="lblOldDate" runat="server" /></asp:TableCell></asp:TableRow>
<asp:TableRow><asp:TableCell>リセット時刻</asp:TableCell><asp:TableCell><asp:Label ID="lblTime" runat="server" />&nbsp;<asp:Label ID="lblOldTime" runat="server" /></asp:TableCell></asp:TableRow>
<asp:TableRow><asp:TableCell>リセットの周期</asp:TableCell><asp:TableCell><asp:Label ID="lblInterval" runat="server" />&nbsp;<asp:Label ID="lblOldInterval" runat="server" /></asp:TableCell></asp:TableRow>
</asp:Table>
<p><asp:Button ID="btnHai" runat="server" Text="はい" /> <asp:Button ID="btnIie" runat="server" Text="いいえ" /></p>
<p><input type="button" id="cmdHome" runat="server" value="ホームへ戻る" /> <asp:Button ID="btnBackOnOne" runat="server" Text="戻る" /></p>
