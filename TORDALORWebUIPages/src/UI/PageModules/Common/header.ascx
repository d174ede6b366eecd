<%@ Control AutoEventWireup="false" Inherits="TORDALOR.Web.UI.Pages.header" %>
<table width="100%">
<tr>
<td><b>ISec</b>&nbsp;&nbsp;<asp:HyperLink ID="hlHome" runat="server" NavigateUrl="~/default.aspx?pid=1" Text="ホーム" /></td>
<td align="right"><asp:Label ID="lblUserIDLogOnOnline" runat="server" />
<asp:HyperLink ID="hlHelp" runat="server" NavigateUrl="~/HELP/index1.html" Target="_blank" Text="ヘルプ" />
&nbsp;|&nbsp;<asp:HyperLink ID="hlLogout" runat="server" NavigateUrl="~/default.aspx?pid=3" Text="ログアウト" /></td>
</tr>
</table>
