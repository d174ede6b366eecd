' Lets a session with an allowed role open the user-info change screen. It first marks page type 2
' in session, then loads the control at the configured path into this one, and other roles go to
' page 1.
Imports TORDALOR.Web.Components.BU.Common
Public Class ApproverUserInfoEdit
    Inherits System.Web.UI.UserControl

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            'Put user code to initialize the page here
            Select Case CChar(Session(Resources.Resource.SessionRoleName))

                Case "2", "3", "6", "7"

                    Dim SelectedSerialNo As String = ""
                    Session(Resources.Resource.SessionPageTypeID) = 2

                    SelectedSerialNo = Request.QueryString(Resources.Resource.SessionSelectedSerialNo)
                    ' A missing or empty query value keeps whatever serial number the session
                    ' already holds.
                    If SelectedSerialNo <> "" Then
                        Session(Resources.Resource.SessionSelectedSerialNo) = SelectedSerialNo
                    End If

                    Dim UserTop As Control = Me.LoadControl(Resources.Resource.PathOfChangeUserInfoTop)
                    Me.Controls.Add(UserTop)

                Case Else
                    Response.Redirect("default.aspx?pid=1", False)
                    Exit Sub

            End Select

        Catch ex As Exception

        End Try

    End Sub

End Class
