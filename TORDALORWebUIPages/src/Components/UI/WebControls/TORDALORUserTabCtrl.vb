Namespace Global.TORDALOR.Web.Components.UI.WebControls.UserMenuControl
    ''' <summary>The menu: a list of links default.aspx?pid=N, each top item with its sub items in a nested list.</summary>
    Public Class TORDALORUserTabCtrl
        Inherits System.Web.UI.WebControls.WebControl

        ''' <summary>
        ''' Filled by the page through Items before rendering; the same list object is returned, so
        ''' callers add to it directly.
        ''' </summary>
        Private ReadOnly listItems As New System.Collections.Generic.List(Of TORDALORUserTabItem)

        Public ReadOnly Property Items As System.Collections.Generic.List(Of TORDALORUserTabItem)
            Get
                Return listItems
            End Get
        End Property

        ''' <summary>
        ''' Makes WebControl emit the outer &lt;ul&gt; itself, with the control's own attributes,
        ''' around whatever RenderContents writes.
        ''' </summary>
        Protected Overrides ReadOnly Property TagKey As HtmlTextWriterTag
            Get
                Return HtmlTextWriterTag.Ul
            End Get
        End Property

        Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
            RenderItems(writer, listItems)
        End Sub

        ''' <summary>
        ''' Recurses one level per nesting. A top item "A" (pid 6) with sub item "B" (pid 61)
        ''' renders &lt;li&gt;&lt;a
        ''' href="default.aspx?pid=6"&gt;A&lt;/a&gt;&lt;ul&gt;&lt;li&gt;&lt;a
        ''' href="default.aspx?pid=61"&gt;B&lt;/a&gt;&lt;/li&gt;&lt;/ul&gt;&lt;/li&gt;.
        ''' </summary>
        Private Shared Sub RenderItems(ByVal writer As HtmlTextWriter, ByVal list As System.Collections.Generic.List(Of TORDALORUserTabItem))
            For Each item As TORDALORUserTabItem In list
                writer.RenderBeginTag(HtmlTextWriterTag.Li)
                ' AddAttribute attaches to the next RenderBeginTag, so it must precede the <a>.
                ' PageID is an Integer, so the href needs no encoding.
                writer.AddAttribute(HtmlTextWriterAttribute.Href, "default.aspx?pid=" & item.PageID)
                writer.RenderBeginTag(HtmlTextWriterTag.A)
                ' The text is HTML-encoded, so menu captions containing < or & display literally.
                writer.Write(System.Web.HttpUtility.HtmlEncode(item.Text))
                writer.RenderEndTag()
                ' An empty <ul> is never written for items without sub items.
                If item.SubItems.Count > 0 Then
                    writer.RenderBeginTag(HtmlTextWriterTag.Ul)
                    RenderItems(writer, item.SubItems)
                    writer.RenderEndTag()
                End If
                ' Closes the <li> only after the nested list, so sub items sit inside their
                ' parent's list item.
                writer.RenderEndTag()
            Next
        End Sub
    End Class
End Namespace
