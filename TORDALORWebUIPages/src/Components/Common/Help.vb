Namespace Global.TORDALOR.Web.Components.BU.Common
    Public Class Help
        ''' <summary>The help area of a page (N of ~/HELP/indexN.html): the first digit of pid when it is 3-6, else "1".</summary>
        Public Function takeIDHelpFile(ByVal pid As Integer) As String
            Dim strArea As String = pid.ToString(Globalization.CultureInfo.InvariantCulture).TrimStart("-"c).Substring(0, 1)
            Select Case strArea
                Case "3", "4", "5", "6"
                    Return strArea
                Case Else
                    Return "1"
            End Select
        End Function
    End Class
End Namespace
