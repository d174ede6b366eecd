<%@ Application Inherits="ASP.global_asax" ClassName="App_global" %>
