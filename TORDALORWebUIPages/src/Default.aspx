<%@ Page AutoEventWireup="false" Inherits="TORDALOR.Web.UI.Pages._Default" %>
<%@ Register TagPrefix="uc" TagName="header" Src="~/UI/PageModules/Common/header.ascx" %>
<%@ Register TagPrefix="isec" Namespace="TORDALOR.Web.Components.UI.WebControls.UserMenuControl" Assembly="TORDALORWebUIPages" %>
<!DOCTYPE html>
<html>
<head>
<meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
<title>ISec <%= Session["Title"] %></title>
</head>
<body>
<form id="frmMe" runat="server">
<uc:header ID="ucHeader" runat="server" />
<isec:TORDALORUserTabCtrl ID="idTORDALORMenu" runat="server" />
<hr />
<asp:PlaceHolder ID="phContent" runat="server" />
</form>
</body>
</html>
