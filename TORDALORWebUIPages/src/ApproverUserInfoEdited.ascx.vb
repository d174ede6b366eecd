' Lets a session with an allowed role see the user-info change completion control, which is loaded
' from the configured path after page type 2 is stored in session, while other roles go to page 1.
Imports TORDALOR.Web.Components.BU.Common
Public Class ApproverUserInfoEdited
    Inherits System.Web.UI.UserControl

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            'Put user code to initialize the page here
            Select Case CChar(Session(Resources.Resource.SessionRoleName))

                Case "2", "3", "6", "7"

                    Session(Resources.Resource.SessionPageTypeID) = 2

                    Dim UserDetail As Control = Me.LoadControl(Resources.Resource.PathOfChangeUserInfoComp)
                    Me.Controls.Add(UserDetail)

                Case Else
                    Response.Redirect("default.aspx?pid=1", False)
                    Exit Sub

            End Select


        Catch ex As Exception

        End Try

    End Sub

End Class
