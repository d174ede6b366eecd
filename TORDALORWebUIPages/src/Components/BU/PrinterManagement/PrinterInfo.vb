Namespace Global.TORDALOR.Web.Components.BU.PrinterManagement
    ''' <summary>
    ''' Two flags; a new instance has both False.
    ''' </summary>
    Public Class PrinterInfo
        Public Property Printable As Boolean
        Public Property Limitation As Boolean
    End Class
End Namespace
