Imports TORDALOR.Web.Components.BU.Common.Help

Public Class header
    Inherits System.Web.UI.UserControl


#Region " Web Form Designer Generated Code "

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here


        If (Session(Resources.Resource.SessionPID) IsNot Nothing) Then
            Dim objHelp As New TORDALOR.Web.Components.BU.Common.Help
            Dim objCommon As New TORDALOR.Web.Components.BU.Common.Common
            hlHome.Text = Server.HtmlEncode(objCommon.BreakStr_Old(Session(Resources.Resource.SessionUserNameName) & " " & Resources.Resource.HeaderText.ToString & Resources.Resource.LblHomepage, 45))

            ' A non-numeric pid throws InvalidCastException here, unhandled in this method.
            Dim intPID As Integer = CInt(Request.QueryString("pid"))
            Dim idFile As String = objHelp.takeIDHelpFile(intPID)

            ' Example: idFile "12" gives "~/HELP/index12.html".
            hlHelp.NavigateUrl = "~/HELP/index"
            hlHelp.NavigateUrl += idFile
            hlHelp.NavigateUrl += ".html"
        End If
    End Sub
End Class
