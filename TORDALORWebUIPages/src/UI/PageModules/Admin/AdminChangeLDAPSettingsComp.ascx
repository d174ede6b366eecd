<%@ Control AutoEventWireup="false" Inherits="TORDALOR.Web.UI.Pages.UI_PageModules_Admin_AdminChangeLDAPSettingsComp" %>
<p><b>LDAP 設定</b></p>
<p><asp:Label ID="lblM1" runat="server" Text="LDAP 設定を変更しました。" /></p>
<p><asp:HyperLink ID="hplLDAPTop" runat="server" NavigateUrl="~/default.aspx?pid=66" Text="LDAP 設定に戻る" /></p>
<p><input type="button" id="BtnBackWelcome" runat="server" value="ホームへ戻る" /> <asp:Button ID="BtnBackOnOne" runat="server" Text="戻る" /></p>
