#Region "Imports"

Imports System
Imports System.Web.UI.WebControls
Imports TORDALOR.Web.Components.UI.WebControls
Imports TORDALOR.Web.Components.UI.WebControls.UserMenuControl
Imports TORDALOR.Web.Components.BU.ConfigFileManagement
Imports TORDALOR.Web.Components.UI.Template
Imports TORDALOR.Web.Components.UI.Template.XML
Imports TORDALOR.Web.Components.BU.RegistryKeyManagement
Imports TORDALOR.Web.Components.BU.TraceManagement
Imports Resources
#End Region

Partial Public Class _Default
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

#Region "Properties variable"
    ''' <summary>
    ''' Acts as the application's entry page: it checks a run-mode registry key, sends users without
    ''' a complete session to the login page, and otherwise loads the content module chosen by the
    ''' "pid" query value and builds the tab menu that the user's role allows. A TraceOperator
    ''' records the start time, variables and end time, and is exported both on the authenticated
    ''' path and in the outer exception handler.
    ''' </summary>
    Private strUserSerialNo As String = ""
    ''' <summary>
    ''' Stays empty in this page, while strUserSerialNo is filled from the session on the
    ''' authenticated path.
    ''' </summary>
    Private strRolesOfAUser As String = ""
#End Region

#Region " Web Form Designer Generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

#End Region

#Region "Event Handlers"

    ''' <summary>
    ''' Loads the content module for the requested pid and builds the menu for the user's role.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '----------Declare Trace Object----------------
        Dim objTrace As New TraceOperator
        Try
            '----------Add value into Trace Object------
            objTrace.AddStartDateTime(Now())
            objTrace.AddMethodName("Default - Page_Load()")
            objTrace.InException = False

            ' A run-mode value of 3 sends every request to the error page before any session
            ' check.
            If LimitationOfPrintingKeys.ReadKey(Resource.RunModeKeyName) = 3 Then
                ' Redirect with False does not end the response, so Exit Sub is what stops the
                ' rest of Page_Load from running.
                Response.Redirect("UI/Pages/ErrorPage.aspx", False)
                Exit Sub
            End If
            '----------------------------------------
            If Not (Session(Resource.SessionSerialNoName) <> "" And Session(Resource.SessionRoleName) <> "" And Session(Resource.SessionUserNameName) <> "") Then

                ' Only requests that carry a pid get the logout or timeout error codes, and a
                ' request without a pid goes to the plain login page.
                If Not Request.QueryString("pid") = "" Then

                    If Session(Resource.SessionLogout) Then
                        Response.Redirect("UI/Pages/login.aspx?Error=logout", False)
                    Else
                        Try
                            ' A request with no Cookie header goes to the plain login page. A
                            ' header that mentions ASP.NET_SESSIONID, in any letter case, is
                            ' treated as an expired session. A header without that name causes no
                            ' redirect here.
                            Dim strCookie As String = Request.Headers("Cookie")

                            If Not strCookie Is Nothing Then

                                If strCookie.ToUpper.IndexOf("ASP.NET_SESSIONID") >= 0 Then
                                    Response.Redirect("UI/Pages/login.aspx?Error=timeout", False)
                                End If

                            Else
                                Response.Redirect("UI/Pages/login.aspx", False)
                            End If
                        Catch expExceptiom As Exception
                            'Redirect user to login page
                            Response.Redirect("UI/Pages/login.aspx?Error=timeout", False)
                        End Try

                    End If

                Else
                    Response.Redirect("UI/Pages/login.aspx", False)
                    Exit Sub
                End If


            Else

                ' Get User ID and Role of user
                strUserSerialNo = Session(Resource.SessionSerialNoName)

                ' Converting the role string to Char keeps only its first character, and the menu
                ' checks below use that character.
                Dim chrRole As Char = CType(Session(Resource.SessionRoleName), Char)
                ' Write variable to Trace Object
                objTrace.AddVariable("pid", Request.QueryString("pid"))
                objTrace.AddVariable("strUserSerialNo", strUserSerialNo)
                objTrace.AddVariable("chrRole", chrRole)
                Dim objContentTemplate As New ContentTemplate
                ' Try to load corresponding control base on pid
                Dim ctlToAdd As System.Web.UI.Control

                Try
                    ' CType to Char tests only the first character of pid, but the whole pid is
                    ' converted to Integer. For example, "41" loads template 41, while "4a" passes
                    ' the digit test, fails the Integer conversion and falls to template 0 in the
                    ' Catch.
                    If Not Request.QueryString("pid") = "" And Char.IsNumber(CType(Request.QueryString("pid"), Char)) Then
                        ctlToAdd = LoadControl(ContentTemplate.GetTemplateByID(CType(Request.QueryString("pid"), Integer)).ContentModule)
                        ' control Title of page
                        Dim strPID As String = Left(Request.QueryString("pid"), 1)
                        ' The title depends on pid's first digit, which matches the tab ids built
                        ' below: 41 and 42 come under tab 4 (UserTitle), 51 and 52 under tab 5,
                        ' and 61 to 66 under tab 6.
                        Select Case strPID
                            Case "1"
                                Session("Title") = ""
                            Case "2"
                                Session("Title") = ""
                            Case "3"
                                Session("Title") = "| " & Resource.CommonTitle
                            Case "4"
                                Session("Title") = "| " & Resource.UserTitle
                            Case "5"
                                Session("Title") = "| " & Resource.ApproverTitle
                            Case "6"
                                Session("Title") = "| " & Resource.AdminTitle
                            Case Else
                                Session("Title") = ""
                        End Select
                        ' The full pid string is stored, not just its first digit.
                        Session(Resource.SessionPID) = Request.QueryString("pid")
                    Else
                        ' A missing or non-numeric pid loads template 1.
                        ctlToAdd = LoadControl(ContentTemplate.GetTemplateByID(1).ContentModule)
                        Session("Title") = ""

                    End If

                Catch expExceptiom As Exception
                    ' A failure in the lookup or the control load, whether in the If or in the
                    ' Else, loads template 0 instead.
                    ctlToAdd = LoadControl(ContentTemplate.GetTemplateByID(0).ContentModule)

                End Try
                ' Exactly one content control is added to the placeholder on each authenticated
                ' request.
                phContent.Controls.Add(ctlToAdd)

                ' Add tabItem and load control into place holder
                ' Add first item
                idTORDALORMenu.Items.Add(New TORDALORUserTabItem("ISec", 1, Nothing))
                ' The role digit works like a set of bit flags. Values 4 to 7 show the user tab,
                ' 2, 3, 6 and 7 show the approver tab, and 1, 3, 5 and 7 show the admin tab. For
                ' example, "5" (4+1) shows the user and admin tabs, and "7" shows all three. Any
                ' other character shows only the "ISec" tab.
                Dim objMainItem As TORDALOR.Web.Components.UI.WebControls.UserMenuControl.TORDALORUserTabItem

                ' Add Main Item Menu
                If CType(chrRole, String) = "4" Or
                    CType(chrRole, String) = "5" Or
                    CType(chrRole, String) = "6" Or
                    CType(chrRole, String) = "7" Then

                    objMainItem = New TORDALORUserTabItem(Resource.UserMainMenu, 4, Nothing)
                    objMainItem.AddSubItem(Resource.UserSubMenu1, 41)
                    objMainItem.AddSubItem(Resource.UserSubMenu2, 42)
                    idTORDALORMenu.Items.Add(objMainItem)

                End If
                If CType(chrRole, String) = "2" Or
                    CType(chrRole, String) = "3" Or
                    CType(chrRole, String) = "6" Or
                    CType(chrRole, String) = "7" Then

                    objMainItem = New TORDALORUserTabItem(Resource.ApproverMainMenu, 5, Nothing)
                    objMainItem.AddSubItem(Resource.ApproverSubMenu1, 51)
                    objMainItem.AddSubItem(Resource.ApproverSubMenu2, 52)
                    ' add setting printer
                    If ReadLimitationConfigFile.LUPKeyValue Then
                        ' When LUPKeyValue is true, sub-item 65 can appear under both the approver
                        ' tab and the admin tab.
                        objMainItem.AddSubItem(Resource.AdminSubMenuPrinter, 65)
                    End If
                    idTORDALORMenu.Items.Add(objMainItem)
                End If
                If CType(chrRole, String) = "1" Or
                    CType(chrRole, String) = "3" Or
                    CType(chrRole, String) = "5" Or
                    CType(chrRole, String) = "7" Then

                    objMainItem = New TORDALORUserTabItem(Resource.AdminMainMenu, 6, Nothing)
                    objMainItem.AddSubItem(Resource.AdminSubMenu1, 61)
                    objMainItem.AddSubItem(Resource.AdminSubMenu2, 62)
                    ' add setting printer for admin
                    If ReadLimitationConfigFile.LUPKeyValue Then
                        objMainItem.AddSubItem(Resource.AdminSubMenuPrinter, 65)
                    End If
                    ' The LDAP sub-item appears only when LDAP authentication is enabled in the
                    ' config file.
                    If ReadConfigFile.LDAPAuthKeyValue Then
                        objMainItem.AddSubItem(Resource.AdminSubMenuLDAP, 66)
                    End If
                    objMainItem.AddSubItem(Resource.AdminSubMenu3, 63)
                    objMainItem.AddSubItem(Resource.AdminSubMenu4, 64)
                    idTORDALORMenu.Items.Add(objMainItem)

                End If
                ' The trace is exported here only on the authenticated path. The redirect-to-login
                ' branches above export nothing unless an exception reaches the outer handler.
                objTrace.AddEndDateTime(Now())
                objTrace.ExportMethodInfo()

            End If
        Catch ex As Exception
            ' Because the redirect does not end the response, the trace lines after it still run.
            Response.Redirect("UI/Pages/login.aspx", False)
            objTrace.InException = True
            objTrace.AddEndDateTime(Now())
            objTrace.ExportMethodInfo()
        End Try

    End Sub

    ''' <summary>
    ''' InitializeComponent is empty, so this handler has no effect beyond the call.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

End Class
