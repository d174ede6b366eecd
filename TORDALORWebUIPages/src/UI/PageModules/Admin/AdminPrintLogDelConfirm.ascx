<%@ Control AutoEventWireup="false" Inherits="TORDALOR.Web.UI.Pages.AdminPrintLogDelConfirm" %>
<p><asp:Label ID="lblTop" runat="server" Font-Bold="true" Text="印刷ログの削除の確認" /></p>
<p><asp:Label ID="lblMsg" runat="server" ForeColor="Red" /></p>
<p>次の期間の印刷ログを削除します。よろしいですか?</p>
<p><asp:Label ID="lblDate" runat="server" /></p>
<p><asp:Button ID="btnHai" runat="server" Text="はい" /> <asp:Button ID="btnIie" runat="server" Text="いいえ" /></p>
<p><asp:Button ID="btnBackHome" runat="server" Text="ホームへ戻る" /> <asp:Button ID="btnBackOnOne" runat="server" Text="戻る" /></p>
