' Stand-in for AjaxControlToolkit's HTMLEditor.Editor, which NuGet does not serve here: a plain
' text area for the HTML. Its text is posted HTML-encoded in a hidden field, as the real editor
' posts its content, so HTML typed into it passes request validation and becomes Content.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace AjaxControlToolkit.HTMLEditor
    <ValidationProperty("Content")>
    Public Class Editor
        Inherits WebControl
        Implements IPostBackDataHandler

        Public Property Content As String = ""

        Protected Overrides ReadOnly Property TagKey As HtmlTextWriterTag
            Get
                Return HtmlTextWriterTag.Textarea
            End Get
        End Property

        Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
            MyBase.AddAttributesToRender(writer)
            writer.AddAttribute("oninput", "document.getElementById('" & ClientID & "_Content').value = " &
                "this.value.replace(/&/g, '&amp;').replace(/</g, '&lt;').replace(/>/g, '&gt;');")
        End Sub

        Protected Overrides Sub RenderContents(writer As HtmlTextWriter)
            writer.Write(HttpUtility.HtmlEncode(Content))
        End Sub

        Protected Overrides Sub Render(writer As HtmlTextWriter)
            MyBase.Render(writer)
            writer.AddAttribute(HtmlTextWriterAttribute.Type, "hidden")
            writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID & "_Content")
            writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
            writer.AddAttribute(HtmlTextWriterAttribute.Value, HttpUtility.HtmlEncode(HttpUtility.HtmlEncode(Content)), False)
            writer.RenderBeginTag(HtmlTextWriterTag.Input)
            writer.RenderEndTag()
        End Sub

        Public Function LoadPostData(postDataKey As String, postCollection As Collections.Specialized.NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            Content = HttpUtility.HtmlDecode(postCollection(postDataKey))
            Return False
        End Function

        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
        End Sub
    End Class
End Namespace
