Namespace Global.TORDALOR.Web.Components.BU.Common
    Public Class Common
        ' Encoding of the DB columns and agents: Shift_JIS, or UTF-8 where the runtime lacks code page 932.
        Private Shared ReadOnly encDB As System.Text.Encoding = GetDBEncoding()

        Private Shared Function GetDBEncoding() As System.Text.Encoding
            Try
                Return System.Text.Encoding.GetEncoding(932)
            Catch ex As Exception
                Return System.Text.Encoding.UTF8
            End Try
        End Function

        Public Function ErrorException() As String
            Return Resources.Resource.ERROR11
        End Function

        ''' <summary>True when value is a non-negative Integer written with the digits 0-9 only.</summary>
        Public Function CheckIsNumber(ByVal value As String) As Boolean
            Dim intValue As Integer
            Return Integer.TryParse(value, Globalization.NumberStyles.None, Globalization.CultureInfo.InvariantCulture, intValue)
        End Function

        ''' <summary>The longest start of value that takes at most maxBytes bytes; a character is never split.</summary>
        Public Function CutStringLimitBytes(ByVal value As String, ByVal maxBytes As Integer) As String
            If value Is Nothing OrElse encDB.GetByteCount(value) <= maxBytes Then Return value
            Dim i As Integer = 0
            Dim intBytes As Integer = 0
            While i < value.Length
                Dim intLen As Integer = If(Char.IsHighSurrogate(value(i)) AndAlso i + 1 < value.Length, 2, 1)
                intBytes += encDB.GetByteCount(value.Substring(i, intLen))
                If intBytes > maxBytes Then Exit While
                i += intLen
            End While
            Return value.Substring(0, i)
        End Function

        ''' <summary>Breaks the text after every length characters.</summary>
        Public Function BreakStr_Old(ByVal value As Object, ByVal length As Integer) As String
            Return InsertBreaks(Convert.ToString(value), length, False)
        End Function

        ''' <summary>Breaks only runs of more than length characters without white space.</summary>
        Public Function BreakStr(ByVal value As Object, ByVal length As Integer) As String
            Return InsertBreaks(Convert.ToString(value), length, True)
        End Function

        ' The break is vbCrLf: callers HTML-encode the result (and may turn spaces into &nbsp;), which
        ' keeps line breaks, and the browser may wrap there.
        Private Shared Function InsertBreaks(ByVal text As String, ByVal length As Integer, ByVal perWord As Boolean) As String
            If length <= 0 Then Return text
            Dim sb As New System.Text.StringBuilder
            Dim intRun As Integer = 0
            For Each c As Char In text
                If perWord AndAlso Char.IsWhiteSpace(c) Then
                    intRun = 0
                ElseIf intRun >= length AndAlso Not Char.IsLowSurrogate(c) Then
                    sb.Append(vbCrLf)
                    intRun = 1
                Else
                    intRun += 1
                End If
                sb.Append(c)
            Next
            Return sb.ToString
        End Function
    End Class
End Namespace
