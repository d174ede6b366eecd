<%@ Control AutoEventWireup="false" Inherits="TORDALOR.Web.UI.Pages.ChangeUserInfoTop" %>
<p><asp:HyperLink ID="hlTop" runat="server" NavigateUrl="~/default.aspx?pid=1" Text="ISec" /> &gt;
<asp:HyperLink ID="hlSub1" runat="server" /> &gt;
<asp:HyperLink ID="hlSub2" runat="server" /><asp:Label ID="LblSeparate" runat="server" Text=" &gt; " /><asp:HyperLink ID="hlSub3" runat="server" /></p>
<p><input type="button" id="cmdHome" runat="server" value="ホームへ戻る" />&nbsp;<asp:Button ID="btnBackOnOne" runat="server" Text="1 つ前へ戻る" /></p>
<h3><asp:Label ID="lblChangeUserInfo" runat="server" Text="ユーザー情報の変更" /></h3>
<asp:Label ID="lblMsg" runat="server" ForeColor="Red" />
<asp:Panel ID="Panel1" runat="server">
<asp:Table ID="Table1" runat="server" BorderWidth="1" GridLines="Both" CellPadding="3">
<asp:TableRow ID="TableRow1" runat="server">
<asp:TableCell ID="TableCellHeader" runat="server" ColumnSpan="2" Font-Bold="true">変更する項目を入力して [変更] を押してください。</asp:TableCell>
</asp:TableRow>
<asp:TableRow ID="TableRowUserName" runat="server">
<asp:TableCell ID="CellUserName" runat="server">ユーザー名</asp:TableCell>
<asp:TableCell ID="CellUserNameValue" runat="server" />
</asp:TableRow>
<asp:TableRow ID="TableRowPages" runat="server">
<asp:TableCell ID="CellPages" runat="server">累計印刷枚数</asp:TableCell>
<asp:TableCell ID="CellPagesValue" runat="server" />
</asp:TableRow>
<asp:TableRow ID="TableRowPwd" runat="server">
<asp:TableCell ID="CellPwd" runat="server">パスワード</asp:TableCell>
<asp:TableCell ID="CellPwdValue" runat="server"><asp:TextBox ID="txtPwd" runat="server" TextMode="Password" /></asp:TableCell>
</asp:TableRow>
<asp:TableRow ID="TableRowPagesDefault" runat="server">
<asp:TableCell ID="CellPagesDefault" runat="server">印刷上限枚数 (既定)</asp:TableCell>
<asp:TableCell ID="CellPagesDefaultValue" runat="server"><asp:TextBox ID="txtPagesDefault" runat="server" /></asp:TableCell>
</asp:TableRow>
<asp:TableRow ID="TableRowPagesAdded" runat="server">
<asp:TableCell ID="CellPagesAdded" runat="server">追加枚数</asp:TableCell>
<asp:TableCell ID="CellPagesAddedValue" runat="server"><asp:TextBox ID="txtPagesAdded" runat="server" /></asp:TableCell>
</asp:TableRow>
<asp:TableRow ID="TableRowPagesPrinted" runat="server">
<asp:TableCell ID="CellPagesPrinted" runat="server">印刷済み枚数</asp:TableCell>
<asp:TableCell ID="CellPagesPrintedValue" runat="server"><asp:TextBox ID="txtPagesPrinted" runat="server" /></asp:TableCell>
</asp:TableRow>
</asp:Table>
<p><asp:Button ID="cmdChange" runat="server" Text="変更" /></p>
</asp:Panel>
