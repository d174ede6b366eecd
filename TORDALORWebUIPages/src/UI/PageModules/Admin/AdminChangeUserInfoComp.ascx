<%@ Control AutoEventWireup="false" Inherits="TORDALOR.Web.UI.Pages.AdminChangeUserInfoComp" %>
