'=================================================================
' Stand-in for the rich text editor control that the page's question dialog uses. No package of
' the editor is served, so this is a plain multi-line text box with the members the page calls.
' Its text is taken as typed, HTML included (web.config turns request validation off).
'-----------------------------------------------------------------
Namespace CKEditor.NET
    Public Class CKEditorControl
        Inherits System.Web.UI.WebControls.TextBox

        Public Sub New()
            TextMode = System.Web.UI.WebControls.TextBoxMode.MultiLine
        End Sub

        ' Folder of the editor's scripts; the stand-in has none to load.
        Public Property BasePath As String

        ' A multi-line text box writes a line break after its opening tag; written without the
        ' indent that follows it, the text posts back as it was.
        Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
            RenderBeginTag(writer)
            writer.Write(vbLf & System.Web.HttpUtility.HtmlEncode(Text))
            RenderEndTag(writer)
        End Sub
    End Class
End Namespace
