Imports System.Data.SqlClient
Imports System.Data
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' Page for listing, adding, editing and deleting event records. The hidden field hidFormMode holds
''' "ADD" or "UPDATE" across postbacks, and that value decides which branch DisplaytblEvents and
''' SavetblEvents take.
''' </summary>
Public Class CP_Events
    Inherits HRAPage

    ''' <summary>
    ''' Data access for tblEvents goes through this object, along with the Connection and
    ''' Transaction that btnSave_Click and gvwtblEvents_RowDeleting open and begin before they
    ''' write.
    ''' </summary>
    Dim BOMaster As New BO_Events
    ''' <summary>
    ''' Filled only in update mode, with the row fetched for the requested key.
    ''' </summary>
    Dim dtMaster As DataTable
    ''' <summary>
    ''' Set to 1 by InitForm on every request and passed to InsertRow and UpdateRow.
    ''' </summary>
    Dim CompanyID
    Dim UserName As String
    Dim UserID As Int64
    Dim defIDLength As Integer
    ''' <summary>
    ''' Set to the grid row's hidID in RowDeleting, then passed to CheckDelete and DeleteRow.
    ''' </summary>
    Dim TranID

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return Context.Profile
        End Get
    End Property
    Protected ReadOnly Property ApplicationInstance() As System.Web.HttpApplication
        Get
            Return Context.ApplicationInstance
        End Get
    End Property

    Private _imageResize As New clsGeneralFunctions
    ''' <summary>
    ''' Width passed to ResizeFromStream for each uploaded event image.
    ''' </summary>
    Private _max_width As Integer = 110

    Protected Sub Page_PreInit(sender As Object, e As System.EventArgs) Handles Me.PreInit
        ' The theme has to be set in PreInit, because ASP.NET rejects a Theme assignment once that
        ' stage has passed.
        Me.Page.Theme = clsSmartUtility.GetCPTheme()
    End Sub


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'Prevent the browser from cahing when back button is clicked
        Response.Cache.SetCacheability(HttpCacheability.NoCache)
        Try
            ' Runs on every request, postbacks included, so lblError is cleared and UserName and
            ' CompanyID are set before any control event handler runs.
            InitForm()
            ' A query-string ID selects update mode. The mode is set only on first load, and the
            ' hidden field carries it across later postbacks.
            If Request.QueryString("ID") IsNot Nothing Then
                If IsPostBack = False Then
                    hidFormMode.Value = "UPDATE"
                    DisplaytblEvents(Request.QueryString("ID"))
                End If
            Else
                If IsPostBack = False Then
                    hidFormMode.Value = "ADD"
                    DisplaytblEvents()
                End If
            End If
            ' Load runs before control events, so the grid is bound here on every request, and
            ' handlers that change data call FillGrid again after their change.
            FillGrid()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub


    Private Sub InitForm()
        lblError.Text = ""
        defIDLength = 3
        UserName = Session("UserName")
        CompanyID = 1
    End Sub


    Private Sub FillGrid()
        Dim dt As DataTable

        dt = BOMaster.tblEvents.GetData
        gvwtblEvents.DataSource = dt
        gvwtblEvents.DataBind()
    End Sub
    Protected Sub gvwtblEvents_PageIndexChanging(sender As Object, e As System.Web.UI.WebControls.GridViewPageEventArgs)
        ' The new page index must be set before rebinding, or the grid shows the old page again.
        gvwtblEvents.PageIndex = e.NewPageIndex
        FillGrid()
    End Sub

    ''' <summary>
    ''' sysID is used only in update mode. With ?ID=5 on first load, GetDatabyKey(5) fills the form
    ''' from row 0. With no matching row the fields stay blank, but the panel still reads "Update".
    ''' </summary>
    Private Sub DisplaytblEvents(Optional ByVal sysID As Int64 = 0)
        If hidFormMode.Value.ToString.ToUpper = "ADD" Then
            pnlForm.GroupingText = "Add"
        Else
            pnlForm.GroupingText = "Update"
            dtMaster = BOMaster.tblEvents.GetDatabyKey(sysID)
            If dtMaster.Rows.Count > 0 Then
                hidEventID.Value = dtMaster.Rows(0)("EventID")
                txtEventTitle.Text = dtMaster.Rows(0)("EventTitle")
                txtEventDetail.Content = dtMaster.Rows(0)("EventDetail")
                ' Keeps the stored image name so that an update with no new upload reuses it in
                ' SavetblEvents.
                hidImage.Value = dtMaster.Rows(0)("EventImage").ToString


                chkIsActive.Checked = dtMaster.Rows(0)("IsActive")
                ' Shown as dd/MM/yyyy, the same pattern SavetblEvents uses to parse the date back,
                ' so the two must change together.
                txtDate.Text = clsSmartUtility.ConvertToClientDateFormat(dtMaster.Rows(0)("EventDate"), "dd/MM/yyyy")
                chkIsLatest.Checked = dtMaster.Rows(0)("IsLatest")
                ddlType.SelectedValue = dtMaster.Rows(0)("Type")

            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True on every call as written, so btnSave_Click always goes on to SavetblEvents.
    ''' Returning False here skips the save.
    ''' </summary>
    Private Function FormValidate() As Boolean
        Dim blnValid As Boolean = True
        'Return true if validate succeed
        Return blnValid
    End Function


    Protected Sub btnBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBack.Click
        'Back to last page
        If hidFormMode.Value.ToUpper = "ADD" Then
            Response.Redirect("Default.aspx")
        Else
            Response.Redirect(hidPageName.Value)
        End If
    End Sub

    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            ' The transaction is begun before SavetblEvents so that GetMaxNumber and the insert or
            ' update run inside it.
            BOMaster.Connection.Open()
            BOMaster.Transaction = BOMaster.Connection.BeginTransaction
            lblError.Text = " "

            If FormValidate() = True Then
                SavetblEvents()
                BOMaster.Transaction.Commit()
                ' Clearing the transaction after commit keeps the catch block from rolling it back
                ' if UpdateLog or FillGrid throws later.
                BOMaster.Transaction = Nothing
                lblError.Text = "Data saved successfully!"
                UpdateLog()
                ClearMastertblEvents()
                If BOMaster.Connection.State = ConnectionState.Open Then
                    BOMaster.Connection.Close()
                End If
                FillGrid()
            End If
        Catch ex As Exception
            ' Rolls back only while a transaction is still pending. Every error, including the
            ' duplicate-title exception, is shown in lblError rather than rethrown.
            If BOMaster.Connection.State = ConnectionState.Open AndAlso BOMaster.Transaction IsNot Nothing Then
                BOMaster.Transaction.Rollback()
            End If
            lblError.Text = ex.Message
        Finally
            If BOMaster.Connection.State = ConnectionState.Open Then
                BOMaster.Connection.Close()
            End If
        End Try
    End Sub

    Private Sub SavetblEvents()
        Dim EventID = hidEventID.Value
        Dim EventImage As String
        Dim EventTitle As String = txtEventTitle.Text
        Dim EventDetail As String = txtEventDetail.Content
        Dim EventDate As DateTime = clsSmartUtility.ConvertToServerFormat(Me.txtDate.Text, "dd/MM/yyyy")
        Dim IsActive As Boolean
        Dim IsLatest As Boolean
        Dim Type As String
        IsActive = chkIsActive.Checked()
        IsLatest = chkIsLatest.Checked()
        Type = ddlType.SelectedValue.ToString


        Dim dtMasterCheck As DataTable = New DataTable
        If hidFormMode.Value.ToString.ToUpper = "ADD" Then


            ' In add mode with no upload, EventImage stays Nothing and is inserted that way.
            If fluImage.HasFile Then
                EventImage = fluImage.PostedFile.FileName
                ' Drops any client path before the last backslash, so "C:\pics\a.jpg" becomes
                ' "a.jpg". GetFileName then removes any remaining directory part.
                EventImage = Mid(EventImage, InStrRev(EventImage, "\") + 1, Len(EventImage))
                EventImage = System.IO.Path.GetFileName(EventImage)
                ' The time parts are joined with no zero padding, so month 3, day 7 and hour 9
                ' contribute "379" before the original name.
                EventImage = Now.Year & Now.Month & Now.Day & Now.Hour & Now.Minute & Now.Second & EventImage
                ' Writes the resized bytes into the EventImages folder one level above this page,
                ' capped at _max_width.
                _imageResize.ResizeFromStream(Server.MapPath("../EventImages/" + EventImage), _max_width, fluImage.FileBytes)
            End If

        ElseIf hidFormMode.Value.ToString.ToUpper = "UPDATE" Then
            If fluImage.HasFile Then
                EventImage = fluImage.PostedFile.FileName
                EventImage = Mid(EventImage, InStrRev(EventImage, "\") + 1, Len(EventImage))
                EventImage = System.IO.Path.GetFileName(EventImage)
                EventImage = Now.Year & Now.Month & Now.Day & Now.Hour & Now.Minute & Now.Second & EventImage
                _imageResize.ResizeFromStream(Server.MapPath("../EventImages/" + EventImage), _max_width, fluImage.FileBytes)

            Else
                ' No new upload on update keeps the name shown in hidImage.
                EventImage = hidImage.Value
            End If
        End If

        If hidFormMode.Value.ToString.ToUpper = "ADD" Then
            ' Any row returned for the title aborts the save with an exception, which
            ' btnSave_Click turns into a rollback and a message.
            dtMasterCheck = BOMaster.tblEvents.CheckDuplicate(EventTitle)

            If dtMasterCheck.Rows.Count > 0 Then
                Throw New Exception("This event already exists")
            Else
            End If
        ElseIf hidFormMode.Value.ToString.ToUpper = "UPDATE" Then
            ' Update mode also passes the current EventID to the duplicate check.
            dtMasterCheck = BOMaster.tblEvents.CheckDuplicate(EventTitle, EventID)

            If dtMasterCheck.Rows.Count > 0 Then
                Throw New Exception("This event already exists")
            Else
            End If
        End If

        If hidFormMode.Value.ToString.ToUpper = "ADD" Then
            ' The new key comes from GetMaxNumber on the same connection and transaction as the
            ' insert that follows.
            EventID = clsSmartUtility.GetMaxNumber(BOMaster.Connection, BOMaster.Transaction, "tblEvents", "EventID", Nothing, 0, 0)
            ' ActionTypeID is 2 for insert, 3 for update and 4 for delete, and it is set before
            ' UpdateLog runs.
            ActionTypeID = 2
            BOMaster.tblEvents.InsertRow(EventID, EventTitle, EventDetail, EventDate, IsActive, CompanyID, EventImage, Type, IsLatest)
        End If
        If hidFormMode.Value.ToString.ToUpper = "UPDATE" Then
            ActionTypeID = 3


            ' EventID is passed twice: first among the new values, and last as the key of the row
            ' to update.
            BOMaster.tblEvents.UpdateRow(EventID, EventTitle, EventDetail, EventDate, IsActive, CompanyID, EventImage, Type, IsLatest, EventID)
        End If
    End Sub

    Protected Sub gvwtblEvents_SelectedIndexChanged(sender As Object, e As EventArgs)
        Dim ID As Int64
        ' The row's hidID is converted to Int64 implicitly, so a non-numeric value throws here.
        ID = CType(CType(sender, GridView).SelectedRow.FindControl("hidID"), HiddenField).Value
        hidFormMode.Value = "UPDATE"
        ' Switching to update mode makes the next save update this record, using the key stored in
        ' hidEventID.
        DisplaytblEvents(ID)
    End Sub
    Protected Sub gvwtblEvents_RowDeleting(sender As Object, e As GridViewDeleteEventArgs)
        Dim ErrorMessage As String
        Dim row As GridViewRow
        Dim strParams As String = " "
        row = gvwtblEvents.Rows(e.RowIndex)
        ' The key is read before the try block, so a missing hidID control is not caught by it.
        TranID = CType(row.FindControl("hidID"), HiddenField).Value
        strParams = TranID
        Try
            ' CheckDelete runs before the connection is opened. On False it supplies the message,
            ' which the outer catch shows.
            If BOMaster.tblEvents.CheckDelete(ErrorMessage, TranID) = False Then
                Throw New Exception(ErrorMessage)
            End If
            BOMaster.Connection.Open()
            BOMaster.Transaction = BOMaster.Connection.BeginTransaction
            Try
                ActionTypeID = 4
                BOMaster.tblEvents.DeleteRow(TranID)
                BOMaster.Transaction.Commit()
                BOMaster.Transaction = Nothing
                lblError.Text = "Data Deleted successfully!"
                ' For key 12 the log description becomes "ID=12;".
                strLogDesc = "ID=" & strParams & ";"
                UpdateLog()
                ' Cancelling stops the grid's own delete handling, since the row was already
                ' removed through DeleteRow. FillGrid then rebinds the grid.
                e.Cancel = True

                FillGrid()
            Catch ex As Exception
                lblError.Text = ex.Message
                If BOMaster.Connection.State = ConnectionState.Open AndAlso BOMaster.Transaction IsNot Nothing Then
                    BOMaster.Transaction.Rollback()
                End If
            Finally
                If BOMaster.Connection.State = ConnectionState.Open Then
                    BOMaster.Connection.Close()
                End If
            End Try

        Catch ex As Exception
            ' Shows errors from CheckDelete and from opening the connection, which the inner
            ' handler does not cover.
            lblError.Text = ex.Message
        End Try


    End Sub

    ''' <summary>
    ''' Resets the form to add mode after a save. hidImage and txtDate are not cleared here.
    ''' </summary>
    Private Sub ClearMastertblEvents()

        hidEventID.Value = ""
        txtEventTitle.Text = ""
        txtEventDetail.Content = ""
        chkIsActive.Checked = False
        chkIsLatest.Checked = False
        hidFormMode.Value = "ADD"
        pnlForm.GroupingText = "ADD"
        ' "-1" must be one of ddlType's values, or setting SelectedValue throws.
        ddlType.SelectedValue = "-1"
        InitForm()
    End Sub
    Protected Sub gvwtblEvents_RowDataBound(sender As Object, e As GridViewRowEventArgs)
        ' Only data rows contain lnkAttachment, so header and footer rows are skipped.
        If e.Row.RowType = DataControlRowType.DataRow Then
            Dim btn As HtmlControls.HtmlInputButton = CType(e.Row.FindControl("lnkAttachment"), HtmlControls.HtmlInputButton)
            ' The button calls the client-side addImages with this row's EventID and the page
            ' name. lnkAttachment must be an HtmlInputButton, or the cast fails.
            btn.Attributes.Add("onclick", "addImages('" & e.Row.DataItem("EventID") & "','AddEventImages.aspx')")
        End If
    End Sub
End Class
