Imports System.Data
Imports System.IO
Imports System.Text.RegularExpressions
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Each test drives the started site (the README's start command) and checks the database behind it.
Public Class EventsPageTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets a fresh HttpClient and a fresh
    ''' session.
    ''' </summary>
    Private ReadOnly page As New EventsPage()

    Public Sub New()
        ' This runs before every test. Emptying the three tables makes new keys and the log start
        ' from nothing. Parallelization is off so one test's truncate cannot run during another
        ' test.
        EventsPage.Query("TRUNCATE tblEvents, tblEventImages, tblActivityLog")
    End Sub

    ''' <summary>
    ''' The detail is HTML-encoded the same way the editor's hidden field posts it. Naming btnSave
    ''' posts it as the clicked button. The date is written day first.
    ''' </summary>
    Private Function Saved(title As String, [date] As String, Optional detail As String = "<b>Fair</b>") As Dictionary(Of String, String)
        Return New Dictionary(Of String, String) From {
            {"txtEventTitle", title}, {"chkIsActive", "on"}, {"txtDate", [date]}, {"ddlType", "Event"},
            {"txtEventDetail", Net.WebUtility.HtmlEncode(detail)}, {"btnSave", "Save"}}
    End Function

    Private Shared Function Events() As DataTable
        Return EventsPage.Query("SELECT * FROM tblEvents ORDER BY EventID")
    End Function

    Private Shared Function LoggedActions() As Integer()
        ' Ordering by LogID gives the actions in the order they were logged, ready to compare with
        ' an expected array.
        Return EventsPage.Query("SELECT ActionTypeID FROM tblActivityLog ORDER BY LogID").Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0))).ToArray()
    End Function

    <Fact>
    Public Sub Opens_in_add_mode_with_the_grid_of_the_events()
        ' One event has an image and one does not, so the grid's image column is tested both ways.
        EventsPage.AddEvent(5, "Fair", "fair.png")
        EventsPage.AddEvent(6, "Expo")
        page.Open()
        Assert.Matches("<legend>\s*Add\s*</legend>", page.Html)
        Assert.Equal("ADD", page.Field("hidFormMode"))
        Assert.Contains("App_Themes/ControlPanel/ControlPanel.css", page.Html)
        Assert.Contains("<textarea id=""ctl00_ContentPlaceHolder1_txtEventDetail""", page.Html)
        Assert.Contains("Event Image", page.Html)
        Assert.Equal(2, Regex.Matches(page.Html, "_lblEventTitle_\d+"">").Count)
        ' The grid writes the date day first, so event 5 starts with "05".
        Assert.Contains(">05/03/2026<", page.Html)
        Assert.Contains("<i>Expo</i>", page.Html)
        Assert.Contains("src=""../EventImages/fair.png""", page.Html)
    End Sub

    <Fact>
    Public Sub Add_saves_the_event_with_its_image_scaled_and_logs_it()
        EventsPage.AddEvent(4, "Expo")
        page.Open()
        page.Submit(Saved("Fair", "05/03/2026"), File.ReadAllBytes(Path.Combine(EventsPage.Root, "tests", "sample.png")))
        ' Rows are sorted by key, and event 4 already exists, so Rows(1) is the new event. Its key
        ' 5 is the maximum, 4, plus one.
        Dim added = Events().Rows(1)
        Assert.Equal(5L, CLng(added("EventID")))
        Assert.Equal("<b>Fair</b>", CStr(added("EventDetail")))
        Assert.Equal(New DateTime(2026, 3, 5), CDate(added("EventDate")))
        Assert.True(CBool(added("IsActive")))
        Assert.EndsWith("sample.png", CStr(added("EventImage")))
        Dim image = File.ReadAllBytes(Path.Combine(EventsPage.Root, "src", "EventImages", added("EventImage")))
        ' In a PNG, bytes 18 and 19 are the low half of the big-endian width in the header. This
        ' reads the width the saved image was scaled to.
        Assert.Equal(110, image(18) * 256 + image(19))
        ' The single log row is the add.
        Assert.Equal({2}, LoggedActions())
        Assert.Equal("ADD", page.Field("hidFormMode"))
        Assert.Contains(">Fair<", page.Html)
    End Sub

    <Fact>
    Public Sub A_title_that_another_event_has_is_refused_on_add_and_on_update()
        EventsPage.AddEvent(1, "Fair")
        EventsPage.AddEvent(2, "Expo")
        page.Open()
        page.Submit(Saved("Fair", "05/03/2026"))
        Assert.Equal("This event already exists", page.Message())
        ' Event 2 is loaded, and then saving it as "Fair" clashes with event 1.
        page.Open("?ID=2")
        page.Submit(Saved("Fair", "05/03/2026"))
        Assert.Equal("This event already exists", page.Message())
        Assert.Equal({"Fair", "Expo"}, Events().Rows.Cast(Of DataRow).Select(Function(r) r("EventTitle")))
        ' Neither refused save wrote a log row.
        Assert.Empty(LoggedActions())
        page.Open("?ID=2")
        ' Saving event 2 under its own title passes the duplicate check.
        page.Submit(Saved("Expo", "01/04/2026"))
        Assert.Equal(New DateTime(2026, 4, 1), CDate(Events().Rows(1)("EventDate")))
    End Sub

    <Fact>
    Public Sub The_grid_Edit_link_loads_the_event_in_update_mode()
        EventsPage.AddEvent(1, "Fair")
        EventsPage.AddEvent(2, "Expo")
        page.Open()
        ' The row index starts at zero, so "Select$1" picks the second row, event 2.
        page.PostBack("gvwtblEvents", "Select$1")
        Assert.Matches("<legend>\s*Update\s*</legend>", page.Html)
        Assert.Equal("UPDATE", page.Field("hidFormMode"))
        Assert.Equal("2", page.Field("hidEventID"))
        Assert.Equal("Expo", page.Field("txtEventTitle"))
        Assert.Equal("02/03/2026", page.Field("txtDate"))
    End Sub

    <Fact>
    Public Sub The_ID_in_the_address_loads_an_event_saved_without_an_image()
        EventsPage.AddEvent(7, "Fair")
        page.Open("?ID=7")
        Assert.Equal("UPDATE", page.Field("hidFormMode"))
        Assert.Equal("Fair", page.Field("txtEventTitle"))
        Assert.Equal("07/03/2026", page.Field("txtDate"))
        Assert.Equal("Event", page.Field("ddlType"))
        ' The detail is written into the textarea HTML-encoded.
        Assert.Contains("&lt;i&gt;Fair&lt;/i&gt;</textarea>", page.Html)
    End Sub

    <Fact>
    Public Sub An_update_keeps_the_old_image_unless_a_new_file_comes()
        EventsPage.AddEvent(3, "Fair", "old.png")
        page.Open("?ID=3")
        ' No file is posted, so the stored image name must stay "old.png".
        page.Submit(Saved("Fair 2", "09/03/2026"))
        Assert.Equal("Fair 2", CStr(Events().Rows(0)("EventTitle")))
        Assert.Equal(New DateTime(2026, 3, 9), CDate(Events().Rows(0)("EventDate")))
        Assert.Equal("old.png", CStr(Events().Rows(0)("EventImage")))
        page.Open("?ID=3")
        page.Submit(Saved("Fair 2", "09/03/2026"), File.ReadAllBytes(Path.Combine(EventsPage.Root, "tests", "sample.png")))
        Assert.EndsWith("sample.png", CStr(Events().Rows(0)("EventImage")))
        ' There were two updates, each logged as action 3.
        Assert.Equal({3, 3}, LoggedActions())
    End Sub

    <Fact>
    Public Sub A_date_not_written_day_month_year_shows_the_error_and_saves_nothing()
        page.Open()
        ' The ISO form does not match the day-first format, so parsing throws and the page shows
        ' an error.
        page.Submit(Saved("Fair", "2026-03-05"))
        Assert.NotEqual("", page.Message())
        Assert.Equal(0, Events().Rows.Count)
        Assert.Empty(LoggedActions())
    End Sub

    <Fact>
    Public Sub Delete_removes_the_event_and_logs_it_unless_the_event_has_images()
        EventsPage.AddEvent(1, "Fair")
        EventsPage.AddEvent(2, "Expo")
        EventsPage.Query("INSERT INTO tblEventImages (EventID, EventImage) VALUES (2, 'stand.png')")
        page.Open()
        ' The grid's first data row is named ctl02, since ctl01 is the header, so this deletes
        ' event 1.
        page.PostBack("gvwtblEvents$ctl02$lnkDelete")
        Assert.Equal("Data Deleted successfully!", page.Message())
        Assert.Equal({2L}, Events().Rows.Cast(Of DataRow).Select(Function(r) r("EventID")))
        Assert.DoesNotContain(">Fair<", page.Html)
        Assert.Equal({4}, LoggedActions())
        ' After the first delete, ctl02 is event 2. Event 2 has an image, so the delete is refused
        ' and the log stays the same.
        page.PostBack("gvwtblEvents$ctl02$lnkDelete")
        Assert.Equal("This event has images and cannot be deleted", page.Message())
        Assert.Equal(1, Events().Rows.Count)
        Assert.Equal({4}, LoggedActions())
    End Sub

    <Fact>
    Public Sub The_pager_shows_the_eleventh_event_on_page_two()
        ' Eleven events push the last one onto the second page of the grid.
        For id As Integer = 1 To 11
            EventsPage.AddEvent(id, "Event " & id)
        Next
        page.Open()
        Assert.DoesNotContain(">Event 11<", page.Html)
        page.PostBack("gvwtblEvents", "Page$2")
        Assert.Contains(">Event 11<", page.Html)
        ' The closing "<" keeps ">Event 10<" from matching.
        Assert.DoesNotContain(">Event 1<", page.Html)
    End Sub

    <Fact>
    Public Sub Back_goes_to_the_referring_page_in_update_mode_and_to_Default_in_add_mode()
        EventsPage.AddEvent(1, "Fair")
        ' The referrer is kept in hidPageName, so Back in update mode redirects there with a 302.
        page.Open("?ID=1", "http://127.0.0.1:8080/ControlPanel/EventList.aspx")
        page.Submit(New Dictionary(Of String, String) From {{"btnBack", "Back"}})
        Assert.Equal("http://127.0.0.1:8080/ControlPanel/EventList.aspx", page.Response.Headers.Location.OriginalString)
        page.Open()
        page.Submit(New Dictionary(Of String, String) From {{"btnBack", "Back"}})
        Assert.EndsWith("/ControlPanel/Default.aspx", page.Response.Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub Each_row_Add_Images_button_opens_the_images_page_for_its_event()
        EventsPage.AddEvent(5, "Fair")
        page.Open()
        ' The row's key is passed to addImages. The single quotes come out HTML-encoded as &#39;.
        Assert.Contains("onclick=""addImages(&#39;5&#39;,&#39;AddEventImages.aspx&#39;)""", page.Html)
        Assert.Contains("function addImages(id, page) {", page.Html)
        Assert.Contains("window.open(page + '?ID=' + id", page.Html)
    End Sub
End Class
