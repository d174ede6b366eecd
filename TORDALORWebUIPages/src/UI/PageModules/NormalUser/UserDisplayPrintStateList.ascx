<%@ Control AutoEventWireup="false" Inherits="TORDALOR.Web.UI.Pages.UI_PageModules_NormalUser_UserDisplayPrintStateList" %>
