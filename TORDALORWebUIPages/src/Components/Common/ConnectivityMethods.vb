Namespace Global.TORDALOR.Web.Components.BU.Common
    Public Class ConnectivityMethods
        ''' <summary>An unread reader over the XML posted by an agent (no DTD, no external resources).</summary>
        Public Shared Function ReceiveXMLFromClient(ByVal request As System.Web.HttpRequest) As System.Xml.XmlReader
            Dim settings As New System.Xml.XmlReaderSettings
            settings.IgnoreWhitespace = True
            settings.IgnoreComments = True
            settings.XmlResolver = Nothing
            settings.DtdProcessing = System.Xml.DtdProcessing.Prohibit
            Return System.Xml.XmlReader.Create(request.InputStream, settings)
        End Function
    End Class
End Namespace
