<%@ Page AutoEventWireup="false" Inherits="TORDALOR.Web.UI.Pages.login" %>
<!DOCTYPE html>
<html>
<head>
<meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
<title>ISec ログイン</title>
<script type="text/javascript" src="../../Scripts/md5.min.js"></script>
<script type="text/javascript">
function setPassword() {
    var typed = document.getElementById("txtPassword").value;
    var chal = document.getElementById("challenge").value;
    document.getElementById("password").value = btoa(md5(typed + chal, null, true)).substring(0, 22);
}
</script>
</head>
<body>
<form id="frmLogIn" runat="server">
<h2><asp:Label ID="lblStart" runat="server" Text="ISec ログイン" /></h2>
<asp:Label ID="lblMsg" runat="server" />
<table>
<tr><td colspan="2"><asp:Label ID="lblErrorMsg" runat="server" ForeColor="Red" /></td></tr>
<tr><td><asp:Label ID="lblEmail" runat="server" Text="ユーザー名" /></td>
<td><asp:TextBox ID="txtUserName" runat="server" /></td></tr>
<tr><td><asp:Label ID="lblPassword" runat="server" Text="パスワード" /></td>
<td><asp:TextBox ID="txtPassword" runat="server" TextMode="Password" /></td></tr>
<tr><td colspan="2"><asp:Button ID="btnStart" runat="server" Text="ログイン" OnClientClick="setPassword();" /></td></tr>
</table>
<p><asp:Label ID="lblTimeOut1" runat="server" Visible="false" Text="操作しないまま " /><asp:Label ID="lblTimeOutValue" runat="server" Visible="false" /><asp:Label ID="lblTimeOut2" runat="server" Visible="false" Text=" 分たつと、自動的にログアウトします。" /></p>
<asp:HiddenField ID="challenge" runat="server" Value="<%# GenerateRandomNumber %>" />
<asp:HiddenField ID="password" runat="server" />
</form>
</body>
</html>
