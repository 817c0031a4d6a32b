Imports System.Data
Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Npgsql
Imports Xunit

' Drives the started site over HTTP as a browser does: it keeps the session cookie and posts the
' page's form back with the fields that the page rendered. Shared members reach the database.
Public Class EventsPage
    ''' <summary>
    ''' The site must already be running at this address before the tests start.
    ''' </summary>
    Public Const Address As String = "http://127.0.0.1:8080/ControlPanel/Events.aspx"
    ''' <summary>
    ''' This is the naming prefix of the master page's content placeholder. A short control name
    ''' such as "txtDate" is posted under it.
    ''' </summary>
    Public Const Prefix As String = "ctl00$ContentPlaceHolder1$"
    ''' <summary>
    ''' The path climbs four folders from the test binaries to the repository root. It depends on
    ''' the build output sitting three folders below the test project.
    ''' </summary>
    Public Shared ReadOnly Root As String = Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "..", "..", "..", ".."))
    ''' <summary>
    ''' The connection string comes from the site's own web.config, so the tests read and write the
    ''' same database the site uses. The first "add" element named ConnectionString is taken.
    ''' </summary>
    Private Shared ReadOnly ConnectionString As String = XDocument.Load(Path.Combine(Root, "src", "web.config")).Descendants("add").First(Function(e) e.@name = "ConnectionString").@connectionString

    ''' <summary>
    ''' Redirects are not followed, so a test can read the Location header of a 302 reply.
    ''' </summary>
    Private ReadOnly client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False})
    Public Response As HttpResponseMessage
    Public Html As String

    Public Sub Open(Optional query As String = "", Optional referrer As String = Nothing)
        Dim request As New HttpRequestMessage(HttpMethod.Get, Address & query)
        ' A referrer makes Request.UrlReferrer non-null, and HRAPage stores it in hidPageName on
        ' this first GET.
        If referrer IsNot Nothing Then request.Headers.Referrer = New Uri(referrer)
        Send(request)
    End Sub

    ' Posts the form back with these fields changed: a short name is a control of the page's
    ' content, a name starting with __ is the form's own, and Nothing leaves the field out.
    Public Sub Submit(changes As Dictionary(Of String, String), Optional image As Byte() = Nothing)
        Dim form As New MultipartFormDataContent()
        ' The post starts from every field the page rendered, including __VIEWSTATE and
        ' __EVENTVALIDATION. This lets the postback pass the page's checks as a browser's would.
        Dim fields = RenderedFields()
        For Each change In changes
            fields(If(change.Key.StartsWith("__"), change.Key, Prefix & change.Key)) = change.Value
        Next
        ' Fields set to Nothing are left out, which is how a browser posts an unchecked checkbox.
        For Each posted In fields.Where(Function(f) f.Value IsNot Nothing)
            form.Add(New StringContent(posted.Value), posted.Key)
        Next
        If image IsNot Nothing Then form.Add(New ByteArrayContent(image), Prefix & "fluImage", "sample.png")
        ' FormAction keeps the action's query string, such as "?ID=2", so the page stays in the
        ' mode it was opened in.
        Send(New HttpRequestMessage(HttpMethod.Post, Address & FormAction()) With {.Content = form})
    End Sub

    Public Sub PostBack(target As String, Optional argument As String = "")
        ' This imitates __doPostBack. The target is the control's full unique name, and the
        ' argument is passed as it is, so "Select$1" picks the grid's second row.
        Submit(New Dictionary(Of String, String) From {{"__EVENTTARGET", Prefix & target}, {"__EVENTARGUMENT", argument}})
    End Sub

    ' The text of the page's error label, or the value of a field.
    Public Function Message() As String
        ' The match stops at the first "<" after the label's id. The result is empty when the
        ' label is absent.
        Return WebUtility.HtmlDecode(Regex.Match(Html, "id=""ctl00_ContentPlaceHolder1_lblError"">([^<]*)<").Groups(1).Value).Trim()
    End Function

    Public Function Field(name As String) As String
        ' This throws KeyNotFoundException when the page rendered no such field.
        Return RenderedFields()(Prefix & name)
    End Function

    Private Function FormAction() As String
        ' Only the query part of the action is captured, or an empty string when there is none.
        ' The path is always Address.
        Return WebUtility.HtmlDecode(Regex.Match(Html, "<form [^>]*action=""[^""?]*(\?[^""]*)?""").Groups(1).Value)
    End Function

    Private Function RenderedFields() As Dictionary(Of String, String)
        Dim fields As New Dictionary(Of String, String)
        For Each tag As Match In Regex.Matches(Html, "<input [^>]*>")
            Dim type = Attribute(tag.Value, "type"), name = Attribute(tag.Value, "name")
            ' Buttons are skipped so that only the one a test names in changes is posted, the way
            ' a browser posts just the clicked button. File inputs and disabled inputs are skipped
            ' as well.
            If name Is Nothing OrElse {"submit", "button", "file"}.Contains(type) OrElse tag.Value.Contains("disabled=") Then Continue For
            If type = "checkbox" Then
                ' A checked box posts "on", the value a browser sends for a checkbox that has no
                ' value attribute.
                fields(name) = If(tag.Value.Contains("checked="), "on", Nothing)
            Else
                fields(name) = If(Attribute(tag.Value, "value"), "")
            End If
        Next
        ' Each list takes the value of the option that ASP.NET writes as selected="selected".
        For Each list As Match In Regex.Matches(Html, "<select name=""([^""]+)""[\s\S]*?<option selected=""selected"" value=""([^""]*)""")
            fields(WebUtility.HtmlDecode(list.Groups(1).Value)) = WebUtility.HtmlDecode(list.Groups(2).Value)
        Next
        Return fields
    End Function

    Private Shared Function Attribute(tag As String, name As String) As String
        ' The leading space stops "name" from also matching attributes such as "data-name".
        Dim found = Regex.Match(tag, " " & name & "=""([^""]*)""")
        Return If(found.Success, WebUtility.HtmlDecode(found.Groups(1).Value), Nothing)
    End Function

    Private Sub Send(request As HttpRequestMessage)
        ' The handler's default cookie container keeps the session cookie from reply to reply.
        Response = client.Send(request)
        Html = Response.Content.ReadAsStringAsync().Result
        ' Only 200 and 302 are accepted. On any other status the failure message is the returned
        ' page, which shows the server's error.
        Assert.True(Response.StatusCode = HttpStatusCode.OK OrElse Response.StatusCode = HttpStatusCode.Found, Html)
    End Sub

    Public Shared Function Query(sql As String, ParamArray values() As Object) As DataTable
        ' Each query opens its own connection and commits as soon as it runs, so the site sees the
        ' rows straight away.
        Using connection As New NpgsqlConnection(ConnectionString), command As New NpgsqlCommand(sql, connection)
            For i As Integer = 0 To values.Length - 1
                command.Parameters.AddWithValue("p" & i, If(values(i), DBNull.Value))
            Next
            connection.Open()
            Dim table As New DataTable
            ' Load is used so that statements without rows, such as TRUNCATE or INSERT, also run
            ' and return an empty table.
            table.Load(command.ExecuteReader())
            Return table
        End Using
    End Function

    Public Shared Sub AddEvent(id As Integer, title As String, Optional image As String = Nothing)
        ' The insert lists no columns, so the values follow tblEvents' column order, the same
        ' order as the data layer's column list. The detail is the title in italics. The id
        ' becomes the day of the month, so an id past 31 throws.
        Query("INSERT INTO tblEvents VALUES (@p0, @p1, @p2, @p3, true, 1, @p4, 'Event', false)", id, title, "<i>" & title & "</i>", New DateTime(2026, 3, id), image)
    End Sub
End Class
