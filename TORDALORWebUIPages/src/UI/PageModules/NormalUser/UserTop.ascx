<%@ Control AutoEventWireup="false" Inherits="TORDALOR.Web.UI.Pages.UI_PageModules_NormalUser_UserTop" %>
<p><asp:Button ID="btnBackTopMenu" runat="server" Text="ホームへ戻る" />&nbsp;<asp:Button ID="btnBackOnOne" runat="server" Text="1 つ前へ戻る" /></p>
<h3><asp:Label ID="lblMUser" runat="server" Text="ユーザーメニュー" /></h3>
<p><asp:Label ID="lblMIntro" runat="server" Text="操作を選んでください。" /></p>
<ul>
<li><asp:HyperLink ID="hlDisplayPrintStateTop" runat="server" NavigateUrl="~/default.aspx?pid=41" Text="印刷状況の表示" /></li>
<li><asp:HyperLink ID="hlChangeUserInfoTop" runat="server" NavigateUrl="~/default.aspx?pid=42" Text="ユーザー情報の変更" /></li>
</ul>
