Namespace Global.TORDALOR.Web.Components.UI.WebControls.UserMenuControl
    ''' <summary>A menu entry: its text, the pid it links to, and its sub entries.</summary>
    Public Class TORDALORUserTabItem
        Friend ReadOnly Text As String
        Friend ReadOnly PageID As Integer
        Friend ReadOnly SubItems As New System.Collections.Generic.List(Of TORDALORUserTabItem)

        Public Sub New(ByVal text As String, ByVal pid As Integer, ByVal parent As Object)
            Me.Text = text
            Me.PageID = pid
        End Sub

        Public Sub AddSubItem(ByVal text As String, ByVal pid As Integer)
            SubItems.Add(New TORDALORUserTabItem(text, pid, Me))
        End Sub
    End Class
End Namespace
