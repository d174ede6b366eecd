<%@ Control AutoEventWireup="false" Inherits="TORDALOR.Web.UI.Pages.UI_PageModules_Admin_AdminChangeLDAPSettingsConfirm" %>
<asp:Panel ID="Panel1" runat="server">
<p><b>LDAP 設定の確認</b></p>
<p><asp:Label ID="lblM1" runat="server" Text="次の設定で LDAP サーバーへの接続を確認し、設定を変更します。よろしいですか?" /></p>
<table cellpadding="4" border="1">
<tr><td>ホスト名</td><td><asp:Label ID="lblNewHostname" runat="server" /> <asp:Label ID="lblOldHostname" runat="server" /></td></tr>
<tr><td>ポート番号</td><td><asp:Label ID="lblNewPortNumber" runat="server" /> <asp:Label ID="lblOldPortNumber" runat="server" /></td></tr>
<tr><td>プロトコル バージョン</td><td><asp:Label ID="lblNewProtocolVersion" runat="server" /> <asp:Label ID="lblOldProtocolVersion" runat="server" /></td></tr>
<tr><td>ベース DN</td><td><asp:Label ID="lblNewBaseDN" runat="server" /> <asp:Label ID="lblOldBaseDN" runat="server" /></td></tr>
<tr><td>認証方式</td><td><asp:Label ID="lblNewAuthenMethod" runat="server" /> <asp:Label ID="lblOldAuthenMethod" runat="server" /></td></tr>
</table>
<p><asp:Button ID="btnYes" runat="server" Text="はい" /> <asp:Button ID="btnNo" runat="server" Text="いいえ" /></p>
</asp:Panel>
<p><input type="button" id="BtnBackWelcome" runat="server" value="ホームへ戻る" /> <asp:Button ID="BtnBackOnOne" runat="server" Text="戻る" /></p>
