Namespace Global.TORDALOR.Web.Components.UI.Template
    ''' <summary>The page module (virtual path of the .ascx) of a pid, from ~/App_Data/ContentTemplate.xml.</summary>
    Public Class ContentTemplate
        Public Property ContentModule As String
        Private Shared mapModules As System.Collections.Generic.Dictionary(Of Integer, String)

        ''' <summary>Throws KeyNotFoundException for a pid that is not in the map.</summary>
        Public Shared Function GetTemplateByID(ByVal pageID As Integer) As ContentTemplate
            If mapModules Is Nothing Then mapModules = LoadModules()
            Return New ContentTemplate With {.ContentModule = mapModules(pageID)}
        End Function

        Private Shared Function LoadModules() As System.Collections.Generic.Dictionary(Of Integer, String)
            Dim doc As New System.Xml.XmlDocument
            doc.Load(System.Web.Hosting.HostingEnvironment.MapPath("~/App_Data/ContentTemplate.xml"))
            Dim map As New System.Collections.Generic.Dictionary(Of Integer, String)
            For Each node As System.Xml.XmlElement In doc.SelectNodes("/ContentTemplates/Template")
                map(CInt(node.GetAttribute("pid"))) = node.GetAttribute("module")
            Next
            Return map
        End Function
    End Class
End Namespace
