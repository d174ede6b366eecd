Namespace Global.TORDALOR.Web.Components.BU.Common
    ''' <summary>
    ''' All four public methods go through FormatValue, differing only in the output pattern and in
    ''' what they return for input that is not a date.
    ''' </summary>
    Public Class FormatDateTime
        ' Returned by ConvertStr for empty or invalid input (IsDate is False for it).
        Private Const EmptyDateTime As String = "0000/00/00 00:00:00"

        ''' <summary>Any date-time (Date or text in the server culture or invariant/ISO form) as "yyyy/MM/dd HH:mm:ss".</summary>
        Public Function ConvertStr(ByVal value As Object) As String
            Return FormatValue(value, "yyyy/MM/dd HH:mm:ss", EmptyDateTime)
        End Function

        Public Function FormatDate(ByVal value As Object) As String
            Return FormatValue(value, "yyyy/MM/dd", "")
        End Function

        Public Function FormatTime(ByVal value As Object) As String
            ' FormatTime("7:08") parses as that time on the current day and returns "07:08:00"; an
            ' unparsable value gives an empty string, not EmptyDateTime.
            Return FormatValue(value, "HH:mm:ss", "")
        End Function

        Public Function FormatDateStr(ByVal value As Object) As String
            Return FormatValue(value, "yyyy/MM/dd", "")
        End Function

        Private Shared Function FormatValue(ByVal value As Object, ByVal format As String, ByVal invalid As String) As String
            Dim dtValue As Date
            ' Nothing becomes an empty string through Convert.ToString, which neither parse
            ' accepts, so it falls to invalid.
            If TypeOf value Is Date Then
                dtValue = CDate(value)
            ElseIf Not Date.TryParse(Convert.ToString(value).Trim, Globalization.CultureInfo.CurrentCulture, Globalization.DateTimeStyles.None, dtValue) _
                AndAlso Not Date.TryParse(Convert.ToString(value).Trim, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dtValue) Then
                Return invalid
            End If
            ' The invariant culture keeps '/' and ':' literal, whatever separators the server
            ' culture uses.
            Return dtValue.ToString(format, Globalization.CultureInfo.InvariantCulture)
        End Function
    End Class
End Namespace
