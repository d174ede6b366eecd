<%@ Control AutoEventWireup="false" Inherits="TORDALOR.Web.UI.Pages.UI_PageModules_Admin_AdminChangeLDAPSettingsTop" %>
<script type="text/javascript">
function ldapTrim(s) { return s.replace(/^\s+|\s+$/g, ""); }
function vldNotBlank(source, args) { args.IsValid = ldapTrim(args.Value).length > 0; }
function vldPortNumber(source, args) { var v = ldapTrim(args.Value); args.IsValid = /^[0-9]{1,5}$/.test(v) && +v >= 1 && +v <= 65535; }
</script>
<asp:Panel ID="pnlLDAPSetting" runat="server">
<p><asp:Label ID="Label1" runat="server" Font-Bold="true" Text="LDAP 設定" /></p>
<p><asp:Label ID="lblM2" runat="server" Text="LDAP サーバーの設定を入力して [変更] をクリックしてください。" /></p>
<asp:ValidationSummary ID="ValidationSummary1" runat="server" ForeColor="Red" />
<table cellpadding="4">
<tr><td>ホスト名</td><td><asp:TextBox ID="txtHostname" runat="server" Columns="40" />
<asp:RequiredFieldValidator ID="rqVldHostname" runat="server" ControlToValidate="txtHostname" Display="Dynamic" Text="*" ErrorMessage="ホスト名を入力してください。" />
<asp:CustomValidator ID="custVldHostname" runat="server" ControlToValidate="txtHostname" ClientValidationFunction="vldNotBlank" Display="Dynamic" Text="*" ErrorMessage="ホスト名を入力してください。" /></td></tr>
<tr><td>ポート番号</td><td><asp:TextBox ID="txtPort" runat="server" Columns="6" MaxLength="5" />
<asp:RequiredFieldValidator ID="rqVldPortNumber" runat="server" ControlToValidate="txtPort" Display="Dynamic" Text="*" ErrorMessage="ポート番号を入力してください。" />
<asp:CustomValidator ID="custVldPortNumber" runat="server" ControlToValidate="txtPort" ClientValidationFunction="vldPortNumber" Display="Dynamic" Text="*" ErrorMessage="ポート番号には 1 から 65535 までの数値を入力してください。" /></td></tr>
<tr><td>プロトコル バージョン</td><td><asp:DropDownList ID="ddlProtocolVersion" runat="server" /></td></tr>
<tr><td>ベース DN</td><td><asp:TextBox ID="txtBaseDN" runat="server" Columns="40" />
<asp:RequiredFieldValidator ID="rqVldBaseDN" runat="server" ControlToValidate="txtBaseDN" Display="Dynamic" Text="*" ErrorMessage="ベース DN を入力してください。" />
<asp:CustomValidator ID="custVldBaseDN" runat="server" ControlToValidate="txtBaseDN" ClientValidationFunction="vldNotBlank" Display="Dynamic" Text="*" ErrorMessage="ベース DN を入力してください。" /></td></tr>
<tr><td>認証方式</td><td><asp:DropDownList ID="ddlAuthenMethod" runat="server" /></td></tr>
</table>
<p><asp:Button ID="BtnChange" runat="server" Text="変更" /></p>
</asp:Panel>
<p><input type="button" id="btnBackHome" runat="server" value="ホームへ戻る" causesvalidation="false" /> <asp:Button ID="btnBackOnOne" runat="server" Text="戻る" CausesValidation="false" /></p>
