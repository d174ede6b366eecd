<%@ Control AutoEventWireup="false" Inherits="TORDALOR.Web.UI.Pages.blank" %>
<p><asp:Label ID="lblMsg" runat="server" /></p>
<table>
<tr><td>お問い合わせ先:</td><td><asp:Label ID="lblWebContact" runat="server" /></td></tr>
<tr><td>バージョン:</td><td><asp:Label ID="lblVersion" runat="server" /></td></tr>
</table>
