<%@ Page AutoEventWireup="false" Inherits="TORDALOR.Web.UI.Pages.logout" %>
<!DOCTYPE html>
<html>
<head>
<meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
<title>ISec ログアウト</title>
</head>
<body>
<form id="frmTimeout" runat="server">
<p><asp:Label ID="lblM1" runat="server" Text="ログアウトしました。" /></p>
<p><asp:HyperLink ID="hlM2" runat="server" NavigateUrl="~/UI/Pages/login.aspx" Text="ログイン画面へ" /></p>
</form>
</body>
</html>
