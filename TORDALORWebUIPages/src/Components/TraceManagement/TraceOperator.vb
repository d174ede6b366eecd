Namespace Global.TORDALOR.Web.Components.BU.TraceManagement
    ''' <summary>Collects one method call (name, times, variables, exception flag) for the trace file.</summary>
    Public Class TraceOperator
        ''' <summary>
        ''' Left False unless the caller sets it, typically in its Catch block, before calling
        ''' ExportMethodInfo.
        ''' </summary>
        Public InException As Boolean
        Private strMethodName As String
        Private dtStart, dtEnd As Date
        ''' <summary>
        ''' Accumulates one line per AddVariable call, in call order; it is never cleared, so one
        ''' instance serves one method call.
        ''' </summary>
        Private ReadOnly sbVariables As New System.Text.StringBuilder

        Public Sub AddMethodName(ByVal name As String)
            strMethodName = name
        End Sub

        Public Sub AddStartDateTime(ByVal value As Date)
            dtStart = value
        End Sub

        Public Sub AddEndDateTime(ByVal value As Date)
            dtEnd = value
        End Sub

        ''' <summary>
        ''' Nothing becomes the word "Nothing". An array is listed element by element, so an Integer
        ''' array of 1 and 2 gives "{1, 2}", with a Nothing element shown as empty. Anything else
        ''' uses ToString.
        ''' </summary>
        Public Sub AddVariable(ByVal name As String, ByVal value As Object)
            Dim strValue As String
            If value Is Nothing Then
                strValue = "Nothing"
            ElseIf TypeOf value Is Array Then
                Dim items As New System.Collections.Generic.List(Of String)
                For Each o As Object In CType(value, Array)
                    items.Add(Convert.ToString(o))
                Next
                strValue = "{" & String.Join(", ", items) & "}"
            Else
                strValue = value.ToString
            End If
            ' Each variable goes on its own tab-indented line under the record's header line.
            sbVariables.Append(Environment.NewLine & vbTab & name & " = " & strValue)
        End Sub

        Public Sub ExportMethodInfo()
            ' Both flags are needed: tracing may be on in config while Initial failed to create
            ' the folder, and then nothing is written.
            If Not (TraceLog.blnIsEnable AndAlso TraceLog.blnCreated) Then Return
            Const fmt As String = "yyyy/MM/dd HH:mm:ss.fff"
            ' Start and End use the same invariant format as the record's own time stamp.
            ' InException is appended as True or False.
            TraceLog.ExportLogInfo(strMethodName & " Start: " & dtStart.ToString(fmt, Globalization.CultureInfo.InvariantCulture) & _
                " End: " & dtEnd.ToString(fmt, Globalization.CultureInfo.InvariantCulture) & " InException: " & InException & sbVariables.ToString)
        End Sub
    End Class
End Namespace
