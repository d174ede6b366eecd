<%@ Control AutoEventWireup="false" Inherits="TORDALOR.Web.UI.Pages.Home" %>
<h3><asp:Label ID="lblM2" runat="server" Text="ISec へようこそ" /></h3>
<p><asp:Label ID="lblM3" runat="server" Text="メニューから操作を選んでください。" /></p>
<asp:Label ID="lblMsg" runat="server" />
<p><asp:HyperLink ID="hlUserMain" runat="server" NavigateUrl="~/default.aspx?pid=4" Text="ユーザーメニュー" /></p>
<asp:BulletedList ID="blUser" runat="server" DisplayMode="HyperLink">
<asp:ListItem Text="印刷状況の表示" Value="default.aspx?pid=41" />
<asp:ListItem Text="ユーザー情報の変更" Value="default.aspx?pid=42" />
</asp:BulletedList>
<p><asp:HyperLink ID="hlApproverMain" runat="server" NavigateUrl="~/default.aspx?pid=5" Text="承認者メニュー" /></p>
<asp:BulletedList ID="blApprover" runat="server" DisplayMode="HyperLink">
<asp:ListItem Text="印刷状況の表示" Value="default.aspx?pid=51" />
<asp:ListItem Text="ユーザー情報の管理" Value="default.aspx?pid=52" />
</asp:BulletedList>
<p><asp:HyperLink ID="hlAdminMain" runat="server" NavigateUrl="~/default.aspx?pid=6" Text="管理者メニュー" /></p>
<asp:BulletedList ID="blAdmin" runat="server" DisplayMode="HyperLink">
<asp:ListItem Text="環境設定" Value="default.aspx?pid=61" />
<asp:ListItem Text="印刷ログの表示" Value="default.aspx?pid=62" />
<asp:ListItem Text="印刷ログの削除" Value="default.aspx?pid=63" />
<asp:ListItem Text="ユーザー情報の管理" Value="default.aspx?pid=64" />
</asp:BulletedList>
<hr />
<table>
<tr><td>お問い合わせ先:</td><td><asp:Label ID="lblWebContact" runat="server" /></td></tr>
<tr><td>バージョン:</td><td><asp:Label ID="lblVersion" runat="server" /></td></tr>
<tr><td colspan="2"><asp:Label ID="lblMode" runat="server" Text="動作モード: " /></td></tr>
</table>
