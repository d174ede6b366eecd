<%@ Control AutoEventWireup="false" Inherits="TORDALOR.Web.UI.Pages.AdminHPage" %>
<table cellpadding="4">
<tr><td><asp:Label ID="lblIntroPage" runat="server" Font-Bold="true" Text="管理者メニュー" /></td></tr>
<tr><td><asp:Label ID="lblTimeOut" runat="server" /></td></tr>
<tr><td>
<ul>
<li><asp:HyperLink runat="server" NavigateUrl="~/default.aspx?pid=61" Text="環境設定" /></li>
<li><asp:HyperLink runat="server" NavigateUrl="~/default.aspx?pid=62" Text="印刷ログの表示" /></li>
<li><asp:HyperLink runat="server" NavigateUrl="~/default.aspx?pid=63" Text="印刷ログの削除" /></li>
<li><asp:HyperLink runat="server" NavigateUrl="~/default.aspx?pid=64" Text="ユーザー情報の管理" /></li>
<li><asp:HyperLink ID="hlManagePrinter" runat="server" NavigateUrl="~/default.aspx?pid=65" Text="プリンターの管理" /></li>
<li><asp:HyperLink ID="hlLDAPAuthentication" runat="server" NavigateUrl="~/default.aspx?pid=66" Text="LDAP 設定の変更" /></li>
</ul>
</td></tr>
<tr><td><asp:Button ID="btnBackHome" runat="server" Text="ホームへ戻る" /> <asp:Button ID="btnBackOnOne" runat="server" Text="戻る" /></td></tr>
</table>
