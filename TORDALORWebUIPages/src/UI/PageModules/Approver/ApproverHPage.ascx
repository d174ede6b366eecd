<%@ Control AutoEventWireup="false" Inherits="TORDALOR.Web.UI.Pages.ApproverHPage" %>
<table cellpadding="4">
<tr><td><asp:Label ID="ApproverTop" runat="server" Font-Bold="true" Text="承認者メニュー" /></td></tr>
<tr><td><asp:Label ID="lblTimeOut" runat="server" /></td></tr>
<tr><td>
<ul>
<li><asp:HyperLink runat="server" NavigateUrl="~/default.aspx?pid=51" Text="印刷状況の表示" /></li>
<li><asp:HyperLink runat="server" NavigateUrl="~/default.aspx?pid=52" Text="ユーザー情報の管理" /></li>
<li><asp:HyperLink ID="hlManagePrinter" runat="server" NavigateUrl="~/default.aspx?pid=65" Text="プリンターの管理" /></li>
</ul>
</td></tr>
<tr><td><asp:Button ID="btnBackHome" runat="server" Text="ホームへ戻る" /> <asp:Button ID="btnBackOnOne" runat="server" Text="戻る" /></td></tr>
</table>
