' Builds the event-administration page: a form for one event (title, active and latest flags,
' date, image upload, type, rich-text detail) above a paged grid listing events, all inside the
' master page's content area. The constructor fills shared static fields once, and
' FrameworkInitialize then installs the string resource before __BuildControlTree nests pnlMain,
' pnlForm, the form fields and the grid. Each __BuildControl method creates one control, stores it
' in the matching inherited field so CP_Events code can reach it, and returns it for its parent to
' add. Grid cells bind through Eval and some read values back through __ExtractValues methods.
' Paging, delete, select and row-bound handling come from the CP_Events base class.
Imports System.Collections.Specialized
Imports System.Globalization
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
''' <summary>
''' Page class for ~/ControlPanel/Events.aspx; it inherits its control fields and grid event
''' handlers from CP_Events and only builds and wires the control tree.
''' </summary>
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class controlpanel_events_aspx
    Inherits CP_Events

    ''' <summary>
    ''' Shared by every instance in the process: it is set True after the first constructor has
    ''' loaded the string resource and dependency list, so later instances skip that work and reuse
    ''' the two fields below.
    ''' </summary>
    Private Shared __initialized As Boolean
    ''' <summary>
    ''' Holds the page's string resource. FrameworkInitialize hands it to each instance so that
    ''' CreateResourceBasedLiteralControl can cut static markup slices out of it by offset and
    ''' length.
    ''' </summary>
    Private Shared __stringResource As Object
    ''' <summary>
    ''' Wrapped form of the six file paths the page depends on; FrameworkInitialize attaches it to
    ''' every instance.
    ''' </summary>
    Private Shared __fileDependencies As Object

    <DebuggerNonUserCode()>
    Public Sub New()
        ' Sets the page's application-relative path on each instance; the same path is also the
        ' first entry of the dependency list built below.
        Me.AppRelativeVirtualPath = "~/ControlPanel/Events.aspx"
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            ' VB array bounds are inclusive, so (5) gives six slots, indexes 0 to 5. Adding a
            ' dependency means raising this bound as well as adding an assignment.
            Dim dependencies(5) As String
            dependencies(0) = "~/ControlPanel/Events.aspx"
            dependencies(1) = "~/ControlPanel/MainMenuCSS.ascx"
            dependencies(2) = "~/ControlPanel/MainMenuCSS.ascx.vb"
            dependencies(3) = "~/ControlPanel/mstmain.master"
            dependencies(4) = "~/ControlPanel/mstmain.master.vb"
            dependencies(5) = "~/ControlPanel/Events.aspx.vb"
            ' Wrapped once here and reused by AddWrappedFileDependencies in FrameworkInitialize,
            ' so the list is not rebuilt per request.
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            ' The flag is set only after both shared fields are filled, so an instance that sees
            ' it True finds both of them assigned.
            __initialized = True
        End If
        ' ScriptTimeout is measured in seconds and is set on every instance: 30000000 / 86400 is
        ' about 347 days of allowed execution for requests to this page.
        Me.Server.ScriptTimeout = 30000000
    End Sub

    ''' <summary>
    ''' Returning False stops the framework from hooking up handlers by method name, such as
    ''' Page_Load. Every event this page handles has to be attached explicitly, as the grid builder
    ''' does with AddHandler.
    ''' </summary>
    Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Builder pattern used throughout: create the control, assign it to the inherited field, apply
    ''' the stylesheet theme skin, then set the ID and properties. Properties set after the skin
    ''' override the skin's values.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControllblError() As Label
        Dim ctrl As New Label()
        lblError = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblError"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhidEventID() As HiddenField
        ' Hidden fields here get no skin call and no text; their values are set and read elsewhere
        ' in the page's code.
        Dim ctrl As New HiddenField()
        hidEventID = ctrl
        ctrl.ID = "hidEventID"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllbl_EventTitle() As Label
        Dim ctrl As New Label()
        lbl_EventTitle = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lbl_EventTitle"
        ctrl.Text = "Event Title"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtEventTitle() As TextBox
        Dim ctrl As New TextBox()
        txtEventTitle = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "txtEventTitle"
        ctrl.Enabled = True
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlrfvEventTitle() As RequiredFieldValidator
        ' A RequiredFieldValidator fails when the trimmed input equals InitialValue. With an empty
        ' InitialValue, a title made only of spaces is rejected. Dynamic display reserves no space
        ' until the "*" marker shows.
        Dim ctrl As New RequiredFieldValidator()
        rfvEventTitle = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "rfvEventTitle"
        ctrl.ControlToValidate = "txtEventTitle"
        ctrl.Display = ValidatorDisplay.Dynamic
        ctrl.ErrorMessage = "*"
        ctrl.InitialValue = ""
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllbl_IsActive() As Label
        Dim ctrl As New Label()
        lbl_IsActive = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lbl_IsActive"
        ctrl.Text = "IsActive"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlchkIsActive() As CheckBox
        Dim ctrl As New CheckBox()
        chkIsActive = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "chkIsActive"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlchkIsLatest() As CheckBox
        Dim ctrl As New CheckBox()
        chkIsLatest = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "chkIsLatest"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtDate() As TextBox
        Dim ctrl As New TextBox()
        txtDate = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "txtDate"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlrfv_date() As RequiredFieldValidator
        ' Leaves InitialValue at its default, so txtDate only has to be non-blank. Nothing here
        ' checks that the text is a valid date.
        Dim ctrl As New RequiredFieldValidator()
        rfv_date = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "rfv_date"
        ctrl.ControlToValidate = "txtDate"
        ctrl.Display = ValidatorDisplay.Dynamic
        ctrl.ErrorMessage = "*"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlfluImage() As FileUpload
        ' This upload control is built inside the UpdatePanel's content template, not directly
        ' under the page, so TemplateControl is set explicitly to tie it to this page. It is 300
        ' pixels wide.
        Dim ctrl As New FileUpload()
        fluImage = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "fluImage"
        ctrl.Width = New Unit(300.0, UnitType.Pixel)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control2(ByVal __ctrl As Control)
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            "))
        Dim upload As FileUpload = __BuildControlfluImage()
        parser.AddParsedSubObject(upload)
        parser.AddParsedSubObject(New LiteralControl("         " & vbCrLf & "                        "))
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control4() As PostBackTrigger
        Dim trigger As New PostBackTrigger()
        ' Resolved by ID when the panel registers its triggers; btnSave sits outside this panel in
        ' pnlForm, so renaming that button means changing this ID too.
        trigger.ControlID = "btnSave"
        Return trigger
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control3(ByVal __ctrl As UpdatePanelTriggerCollection)
        Dim trigger As PostBackTrigger = __BuildControl__control4()
        __ctrl.Add(trigger)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlUpdatePanelMaster() As UpdatePanel
        ' The panel wraps only the file upload; the rest of the form posts normally.
        Dim ctrl As New UpdatePanel()
        UpdatePanelMaster = ctrl
        ctrl.ContentTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control2))
        ctrl.ID = "UpdatePanelMaster"
        ' Always mode refreshes this panel's content on every asynchronous postback on the page,
        ' not only on ones its own triggers raise.
        ctrl.UpdateMode = UpdatePanelUpdateMode.Always
        __BuildControl__control3(ctrl.Triggers)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control6() As ListItem
        Dim item As New ListItem()
        item.Value = "-1"
        item.Selected = True
        item.Text = "- Select Type -"
        Return item
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control7() As ListItem
        Dim item As New ListItem()
        item.Value = "Event"
        item.Text = "Event"
        Return item
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control8() As ListItem
        Dim item As New ListItem()
        item.Value = "Exhibition"
        item.Text = "Exhibition"
        Return item
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control5(ByVal __ctrl As ListItemCollection)
        Dim selectItem As ListItem = __BuildControl__control6()
        __ctrl.Add(selectItem)
        Dim eventItem As ListItem = __BuildControl__control7()
        __ctrl.Add(eventItem)
        Dim exhibitionItem As ListItem = __BuildControl__control8()
        __ctrl.Add(exhibitionItem)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlddlType() As DropDownList
        Dim ctrl As New DropDownList()
        ddlType = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "ddlType"
        ' Keeps the three static items when the list is data bound later; with False, a DataBind
        ' would clear them before adding the bound items.
        ctrl.AppendDataBoundItems = True
        __BuildControl__control5(ctrl.Items)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlval_Type() As RequiredFieldValidator
        Dim ctrl As New RequiredFieldValidator()
        val_Type = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "val_Type"
        ' Checks ddlType's selected value, not its text, against InitialValue below.
        ctrl.ControlToValidate = "ddlType"
        ctrl.ErrorMessage = "*"
        ' Must match the placeholder's value "-1"; if either value changes alone, the placeholder
        ' would count as a valid choice.
        ctrl.InitialValue = "-1"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllbl_EventDetail() As Label
        Dim ctrl As New Label()
        lbl_EventDetail = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lbl_EventDetail"
        ctrl.Text = "Event Detail"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtEventDetail() As AjaxControlToolkit.HTMLEditor.Editor
        Dim editor As New AjaxControlToolkit.HTMLEditor.Editor()
        txtEventDetail = editor
        editor.ApplyStyleSheetSkin(Me)
        editor.ID = "txtEventDetail"
        editor.Height = New Unit(250.0, UnitType.Pixel)
        editor.Width = New Unit(100.0, UnitType.Percentage)
        Return editor
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlrfvEventDetail() As RequiredFieldValidator
        Dim ctrl As New RequiredFieldValidator()
        ' Validates the editor by its ID, with the same blank-means-missing rule and "*" marker as
        ' the title validator.
        rfvEventDetail = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "rfvEventDetail"
        ctrl.ControlToValidate = "txtEventDetail"
        ctrl.Display = ValidatorDisplay.Dynamic
        ctrl.ErrorMessage = "*"
        ctrl.InitialValue = ""
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnSave() As Button
        Dim ctrl As New Button()
        btnSave = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btnSave"
        ctrl.Text = "Save"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnBack() As Button
        ' CausesValidation is not turned off here, so Back is also subject to the form's
        ' validators, unlike lnkDelete in the grid.
        Dim ctrl As New Button()
        btnBack = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "btnBack"
        ctrl.Text = "Back"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhidImage() As HiddenField
        Dim ctrl As New HiddenField()
        hidImage = ctrl
        ctrl.ID = "hidImage"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control12() As Label
        Dim ctrl As New Label()
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblEventTitle"
        AddHandler ctrl.DataBinding, AddressOf __DataBinding__control12
        Return ctrl
    End Function

    ''' <summary>
    ''' Runs when each row's template DataBinds. GetDataItem returns the current row's data item;
    ''' when there is none, the label keeps whatever text it had.
    ''' </summary>
    Public Sub __DataBinding__control12(ByVal sender As Object, ByVal e As EventArgs)
        Dim target As Label = DirectCast(sender, Label)
        If Me.Page.GetDataItem() IsNot Nothing Then
            ' Eval reads the EventTitle member of the row's item. Convert.ToString turns Nothing
            ' and DBNull into an empty string, so a missing title renders as a blank cell.
            target.Text = Convert.ToString(Me.Eval("EventTitle"), CultureInfo.CurrentCulture)
        End If
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control11(ByVal __ctrl As Control)
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
        Dim titleLabel As Label = __BuildControl__control12()
        parser.AddParsedSubObject(titleLabel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
    End Sub

    <DebuggerNonUserCode()>
    Public Function __ExtractValues__control11(ByVal __container As Control) As IOrderedDictionary
        Dim titleLabel As Label = DirectCast(__container.FindControl("lblEventTitle"), Label)
        Dim values As New OrderedDictionary()
        If titleLabel IsNot Nothing Then
            values("EventTitle") = titleLabel.Text
        End If
        Return values
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control13(ByVal __ctrl As TableItemStyle)
        __ctrl.HorizontalAlign = HorizontalAlign.Center
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control10() As TemplateField
        Dim field As New TemplateField()
        ' Pairs the build method, which creates the cell's controls, with the extract method,
        ' which reads them back; the header is centered by __BuildControl__control13.
        field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control11), New ExtractTemplateValuesMethod(AddressOf __ExtractValues__control11))
        field.HeaderText = "EventTitle"
        __BuildControl__control13(field.HeaderStyle)
        Return field
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control16() As Label
        Dim ctrl As New Label()
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblEventDetail"
        AddHandler ctrl.DataBinding, AddressOf __DataBinding__control16
        Return ctrl
    End Function

    Public Sub __DataBinding__control16(ByVal sender As Object, ByVal e As EventArgs)
        Dim target As Label = DirectCast(sender, Label)
        If Me.Page.GetDataItem() IsNot Nothing Then
            target.Text = Convert.ToString(Me.Eval("EventDetail"), CultureInfo.CurrentCulture)
        End If
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control17() As HiddenField
        Dim ctrl As New HiddenField()
        ' Hidden per-row field that carries the row's EventID alongside the detail label, so
        ' handlers can tell which event a row shows without showing the ID.
        ctrl.TemplateControl = Me
        ctrl.ID = "hidID"
        AddHandler ctrl.DataBinding, AddressOf __DataBinding__control17
        Return ctrl
    End Function

    Public Sub __DataBinding__control17(ByVal sender As Object, ByVal e As EventArgs)
        Dim target As HiddenField = DirectCast(sender, HiddenField)
        If Me.Page.GetDataItem() IsNot Nothing Then
            ' Same null guard as the other bound fields: the ID is written only when the row has a
            ' data item.
            target.Value = Convert.ToString(Me.Eval("EventID"), CultureInfo.CurrentCulture)
        End If
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control15(ByVal __ctrl As Control)
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
        Dim detailLabel As Label = __BuildControl__control16()
        parser.AddParsedSubObject(detailLabel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
        Dim idField As HiddenField = __BuildControl__control17()
        parser.AddParsedSubObject(idField)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
    End Sub

    <DebuggerNonUserCode()>
    Public Function __ExtractValues__control15(ByVal __container As Control) As IOrderedDictionary
        Dim detailLabel As Label = DirectCast(__container.FindControl("lblEventDetail"), Label)
        Dim idField As HiddenField = DirectCast(__container.FindControl("hidID"), HiddenField)
        Dim values As New OrderedDictionary()
        If detailLabel IsNot Nothing Then
            values("EventDetail") = detailLabel.Text
        End If
        If idField IsNot Nothing Then
            values("EventID") = idField.Value
        End If
        Return values
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control18(ByVal __ctrl As TableItemStyle)
        __ctrl.HorizontalAlign = HorizontalAlign.Center
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control14() As TemplateField
        Dim field As New TemplateField()
        ' The detail column's template holds both the detail label and the hidden ID, so the
        ' extract method above can return both.
        field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control15), New ExtractTemplateValuesMethod(AddressOf __ExtractValues__control15))
        field.HeaderText = "EventDetail"
        __BuildControl__control18(field.HeaderStyle)
        Return field
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control21() As Label
        Dim ctrl As New Label()
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lblEventDate"
        AddHandler ctrl.DataBinding, AddressOf __DataBinding__control21
        Return ctrl
    End Function

    ''' <summary>
    ''' Unlike the other bound cells, this handler has no GetDataItem check, so it evaluates
    ''' EventDate on every DataBinding call.
    ''' </summary>
    Public Sub __DataBinding__control21(ByVal sender As Object, ByVal e As EventArgs)
        Dim target As Label = DirectCast(sender, Label)
        ' Eval applies the format through String.Format. Day 5 of month 3 renders as "05/03/" plus
        ' the four-digit year. In a custom format, "/" is the current culture's date separator, so
        ' a culture that uses "." gives "05.03." instead.
        target.Text = Convert.ToString(Me.Eval("EventDate", "{0:dd/MM/yyyy}"), CultureInfo.CurrentCulture)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control20(ByVal __ctrl As Control)
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
        Dim dateLabel As Label = __BuildControl__control21()
        parser.AddParsedSubObject(dateLabel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control22(ByVal __ctrl As TableItemStyle)
        __ctrl.HorizontalAlign = HorizontalAlign.Center
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control19() As TemplateField
        Dim field As New TemplateField()
        ' Nothing is passed as the extractor, so the date column contributes no values when the
        ' grid reads row values back.
        field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control20), Nothing)
        field.HeaderText = "EventDate"
        __BuildControl__control22(field.HeaderStyle)
        Return field
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control25() As Image
        ' Fixed 50 by 50 pixel thumbnail, whatever the stored image's real size.
        Dim ctrl As New Image()
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "ImgEventImage"
        ctrl.Width = New Unit(50.0, UnitType.Pixel)
        ctrl.Height = New Unit(50.0, UnitType.Pixel)
        AddHandler ctrl.DataBinding, AddressOf __DataBinding__control25
        Return ctrl
    End Function

    Public Sub __DataBinding__control25(ByVal sender As Object, ByVal e As EventArgs)
        Dim target As Image = DirectCast(sender, Image)
        ' The URL is relative to the page's folder. From /ControlPanel/Events.aspx,
        ' "../EventImages/a.jpg" resolves to /EventImages/a.jpg at the application root, so moving
        ' the page changes where images are looked up.
        target.ImageUrl = "../EventImages/" & Me.Eval("EventImage")
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control24(ByVal __ctrl As Control)
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        &nbsp;"))
        Dim eventImage As Image = __BuildControl__control25()
        parser.AddParsedSubObject(eventImage)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control26(ByVal __ctrl As TableItemStyle)
        ' The image column centers both its header and its cells.
        __ctrl.HorizontalAlign = HorizontalAlign.Center
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control27(ByVal __ctrl As TableItemStyle)
        __ctrl.HorizontalAlign = HorizontalAlign.Center
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control23() As TemplateField
        Dim field As New TemplateField()
        field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control24), Nothing)
        field.HeaderText = "Image"
        __BuildControl__control26(field.HeaderStyle)
        __BuildControl__control27(field.ItemStyle)
        Return field
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control30() As CheckBox
        Dim ctrl As New CheckBox()
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "chkIsActive"
        ctrl.Enabled = False
        AddHandler ctrl.DataBinding, AddressOf __DataBinding__control30
        Return ctrl
    End Function

    Public Sub __DataBinding__control30(ByVal sender As Object, ByVal e As EventArgs)
        Dim target As CheckBox = DirectCast(sender, CheckBox)
        If Me.Page.GetDataItem() IsNot Nothing Then
            ' CBool needs a value it can convert. It throws InvalidCastException for values such
            ' as DBNull, so IsActive must be a non-null Boolean-compatible value when a data item
            ' exists.
            target.Checked = CBool(Me.Eval("IsActive"))
        End If
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control29(ByVal __ctrl As Control)
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
        Dim activeBox As CheckBox = __BuildControl__control30()
        parser.AddParsedSubObject(activeBox)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
    End Sub

    <DebuggerNonUserCode()>
    Public Function __ExtractValues__control29(ByVal __container As Control) As IOrderedDictionary
        ' FindControl searches only this row's container, so it returns the grid's read-only
        ' checkbox, never the form's chkIsActive field.
        Dim activeBox As CheckBox = DirectCast(__container.FindControl("chkIsActive"), CheckBox)
        Dim values As New OrderedDictionary()
        If activeBox IsNot Nothing Then
            ' Stored as a Boolean, not text, unlike the label-based extractors.
            values("IsActive") = activeBox.Checked
        End If
        Return values
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control31(ByVal __ctrl As TableItemStyle)
        __ctrl.HorizontalAlign = HorizontalAlign.Center
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control32(ByVal __ctrl As TableItemStyle)
        __ctrl.HorizontalAlign = HorizontalAlign.Center
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control28() As TemplateField
        Dim field As New TemplateField()
        field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control29), New ExtractTemplateValuesMethod(AddressOf __ExtractValues__control29))
        field.HeaderText = "IsActive"
        __BuildControl__control31(field.HeaderStyle)
        __BuildControl__control32(field.ItemStyle)
        Return field
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control35() As CheckBox
        Dim ctrl As New CheckBox()
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "chkIsLatest"
        ' Display-only, like the IsActive column. It reads IsLatest under the same convertibility
        ' rule.
        ctrl.Enabled = False
        AddHandler ctrl.DataBinding, AddressOf __DataBinding__control35
        Return ctrl
    End Function

    Public Sub __DataBinding__control35(ByVal sender As Object, ByVal e As EventArgs)
        Dim target As CheckBox = DirectCast(sender, CheckBox)
        If Me.Page.GetDataItem() IsNot Nothing Then
            target.Checked = CBool(Me.Eval("IsLatest"))
        End If
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control34(ByVal __ctrl As Control)
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
        Dim latestBox As CheckBox = __BuildControl__control35()
        parser.AddParsedSubObject(latestBox)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
    End Sub

    <DebuggerNonUserCode()>
    Public Function __ExtractValues__control34(ByVal __container As Control) As IOrderedDictionary
        ' Reads back IsLatest from the row's own checkbox; the key is omitted when the checkbox is
        ' not found.
        Dim latestBox As CheckBox = DirectCast(__container.FindControl("chkIsLatest"), CheckBox)
        Dim values As New OrderedDictionary()
        If latestBox IsNot Nothing Then
            values("IsLatest") = latestBox.Checked
        End If
        Return values
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control36(ByVal __ctrl As TableItemStyle)
        __ctrl.HorizontalAlign = HorizontalAlign.Center
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control37(ByVal __ctrl As TableItemStyle)
        __ctrl.HorizontalAlign = HorizontalAlign.Center
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control33() As TemplateField
        Dim field As New TemplateField()
        field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control34), New ExtractTemplateValuesMethod(AddressOf __ExtractValues__control34))
        field.HeaderText = "IsLatest"
        __BuildControl__control36(field.HeaderStyle)
        __BuildControl__control37(field.ItemStyle)
        Return field
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control40() As HtmlInputButton
        Dim ctrl As New HtmlInputButton()
        ctrl.TemplateControl = Me
        ctrl.ID = "lnkAttachment"
        ' Set through IAttributeAccessor, so type and class are written straight into the rendered
        ' tag.
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
        ctrl.Value = "Add Images"
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "btn")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control39(ByVal __ctrl As Control)
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
        Dim attachmentButton As HtmlInputButton = __BuildControl__control40()
        parser.AddParsedSubObject(attachmentButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control38() As TemplateField
        Dim field As New TemplateField()
        field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control39), Nothing)
        Return field
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control42(ByVal __ctrl As TableItemStyle)
        __ctrl.HorizontalAlign = HorizontalAlign.Center
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control41() As CommandField
        Dim field As New CommandField()
        field.SelectText = "Edit"
        field.ShowSelectButton = True
        __BuildControl__control42(field.ItemStyle)
        Return field
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control45() As LinkButton
        Dim ctrl As New LinkButton()
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lnkDelete"
        ' Validation is skipped so a row can be deleted even while the form above holds blank or
        ' invalid fields.
        ctrl.CausesValidation = False
        ' "Delete" is a command name GridView recognizes. Clicking the link raises RowDeleting,
        ' which the grid builder wires to gvwtblEvents_RowDeleting.
        ctrl.CommandName = "Delete"
        ctrl.Text = "Delete"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control44(ByVal __ctrl As Control)
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
        Dim deleteButton As LinkButton = __BuildControl__control45()
        parser.AddParsedSubObject(deleteButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    "))
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control46(ByVal __ctrl As TableItemStyle)
        __ctrl.HorizontalAlign = HorizontalAlign.Center
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control43() As TemplateField
        Dim field As New TemplateField()
        field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control44), Nothing)
        ' The delete column has no header cell text; only its items are centered.
        field.ShowHeader = False
        __BuildControl__control46(field.ItemStyle)
        Return field
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control9(ByVal __ctrl As DataControlFieldCollection)
        Dim titleField As TemplateField = __BuildControl__control10()
        __ctrl.Add(titleField)
        Dim detailField As TemplateField = __BuildControl__control14()
        __ctrl.Add(detailField)
        Dim dateField As TemplateField = __BuildControl__control19()
        __ctrl.Add(dateField)
        Dim imageField As TemplateField = __BuildControl__control23()
        __ctrl.Add(imageField)
        Dim activeField As TemplateField = __BuildControl__control28()
        __ctrl.Add(activeField)
        Dim latestField As TemplateField = __BuildControl__control33()
        __ctrl.Add(latestField)
        Dim attachmentField As TemplateField = __BuildControl__control38()
        __ctrl.Add(attachmentField)
        Dim editField As CommandField = __BuildControl__control41()
        __ctrl.Add(editField)
        Dim deleteField As TemplateField = __BuildControl__control43()
        __ctrl.Add(deleteField)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlgvwtblEvents() As GridView
        ' The grid is added to pnlForm, so hiding pnlForm hides the list as well as the form.
        Dim ctrl As New GridView()
        gvwtblEvents = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "gvwtblEvents"
        ctrl.AllowPaging = True
        ' With autogeneration off, only the nine columns built above appear, whatever the bound
        ' data contains.
        ctrl.AutoGenerateColumns = False
        ctrl.Width = New Unit(100.0, UnitType.Percentage)
        __BuildControl__control9(ctrl.Columns)
        ' GridView throws when paging is enabled without a data source control and
        ' PageIndexChanging has no handler, so this wiring is required alongside AllowPaging.
        AddHandler ctrl.PageIndexChanging, AddressOf gvwtblEvents_PageIndexChanging
        AddHandler ctrl.RowDeleting, AddressOf gvwtblEvents_RowDeleting
        AddHandler ctrl.SelectedIndexChanged, AddressOf gvwtblEvents_SelectedIndexChanged
        ' Handlers are attached by hand because SupportAutoEvents returns False. All four methods
        ' come from the CP_Events base class.
        AddHandler ctrl.RowDataBound, AddressOf gvwtblEvents_RowDataBound
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlpnlForm() As Panel
        Dim ctrl As New Panel()
        pnlForm = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "pnlForm"
        ' Written as a raw attribute through IAttributeAccessor, not set through the GroupText
        ' property.
        CType(ctrl, IAttributeAccessor).SetAttribute("GroupText", "")
        ctrl.Width = New Unit(100.0, UnitType.Percentage)
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            &nbsp;<table cellpadding=""3"" cellspacing=""3"" style=""width: 100%; text-align: left"">" & vbCrLf & "                <tr>" & vbCrLf & "                    <td colspan=""2"" style=""text-align: center"">" & vbCrLf & "                        "))
        Dim errorLabel As Label = __BuildControllblError()
        parser.AddParsedSubObject(errorLabel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    </td>" & vbCrLf & "                </tr>" & vbCrLf & "                <tr>" & vbCrLf & "                    <td colspan=""2"">" & vbCrLf & "                        "))
        Dim eventIdField As HiddenField = __BuildControlhidEventID()
        parser.AddParsedSubObject(eventIdField)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    </td>" & vbCrLf & "                </tr>" & vbCrLf & "                <tr>" & vbCrLf & "                    <td>" & vbCrLf & "                        "))
        Dim titleLabel As Label = __BuildControllbl_EventTitle()
        parser.AddParsedSubObject(titleLabel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    </td>" & vbCrLf & "                    <td>" & vbCrLf & "                        "))
        Dim titleBox As TextBox = __BuildControltxtEventTitle()
        parser.AddParsedSubObject(titleBox)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        &nbsp;"))
        Dim titleValidator As RequiredFieldValidator = __BuildControlrfvEventTitle()
        parser.AddParsedSubObject(titleValidator)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    </td>" & vbCrLf & "                </tr>" & vbCrLf & "                <tr>" & vbCrLf & "                    <td>" & vbCrLf & "                        "))
        Dim activeLabel As Label = __BuildControllbl_IsActive()
        parser.AddParsedSubObject(activeLabel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    </td>" & vbCrLf & "                    <td>" & vbCrLf & "                        "))
        Dim activeBox As CheckBox = __BuildControlchkIsActive()
        parser.AddParsedSubObject(activeBox)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    </td>" & vbCrLf & "                </tr>" & vbCrLf & "                <tr>" & vbCrLf & "                    <td>" & vbCrLf & "                        Is Latest?" & vbCrLf & "                    </td>" & vbCrLf & "                    <td>" & vbCrLf & "                        "))
        Dim latestBox As CheckBox = __BuildControlchkIsLatest()
        parser.AddParsedSubObject(latestBox)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    </td>" & vbCrLf & "                </tr>" & vbCrLf & "                <tr>" & vbCrLf & "                    <td>" & vbCrLf & "                        Event Date" & vbCrLf & "                    </td>" & vbCrLf & "                    <td>" & vbCrLf & "                        "))
        Dim dateBox As TextBox = __BuildControltxtDate()
        parser.AddParsedSubObject(dateBox)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        &nbsp;"))
        Dim dateValidator As RequiredFieldValidator = __BuildControlrfv_date()
        parser.AddParsedSubObject(dateValidator)
        ' Inserts a stretch of static markup taken from the string resource at the given offset
        ' and length, between the date validator and the upload panel; changing the resource means
        ' changing these offsets too.
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 260, True))
        ' The image upload sits inside this panel, so its PostBackTrigger governs how Save posts
        ' the file.
        Dim uploadPanel As UpdatePanel = __BuildControlUpdatePanelMaster()
        parser.AddParsedSubObject(uploadPanel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                      " & vbCrLf & "                    </td>" & vbCrLf & "                </tr>" & vbCrLf & "                <tr>" & vbCrLf & "                    <td>" & vbCrLf & "                        Type" & vbCrLf & "                    </td>" & vbCrLf & "                    <td>" & vbCrLf & "                        "))
        Dim typeList As DropDownList = __BuildControlddlType()
        parser.AddParsedSubObject(typeList)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        Dim typeValidator As RequiredFieldValidator = __BuildControlval_Type()
        parser.AddParsedSubObject(typeValidator)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    </td>" & vbCrLf & "                </tr>" & vbCrLf & "                <tr>" & vbCrLf & "                    <td>" & vbCrLf & "                        "))
        Dim detailLabel As Label = __BuildControllbl_EventDetail()
        parser.AddParsedSubObject(detailLabel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    </td>                    " & vbCrLf & "                </tr>" & vbCrLf & "                <tr>" & vbCrLf & "                    <td colspan=""2"">" & vbCrLf & "                        " & vbCrLf & "                         " & vbCrLf & "                          "))
        Dim detailEditor As AjaxControlToolkit.HTMLEditor.Editor = __BuildControltxtEventDetail()
        parser.AddParsedSubObject(detailEditor)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                  </td>" & vbCrLf & "                </tr>                " & vbCrLf & "                <tr>" & vbCrLf & "                    <td>" & vbCrLf & "                        <td>" & vbCrLf & "                        &nbsp;"))
        Dim detailValidator As RequiredFieldValidator = __BuildControlrfvEventDetail()
        parser.AddParsedSubObject(detailValidator)
        ' Another resource slice, placed between the detail validator and the Save button.
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(260, 275, True))
        Dim saveButton As Button = __BuildControlbtnSave()
        parser.AddParsedSubObject(saveButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        &nbsp;"))
        Dim backButton As Button = __BuildControlbtnBack()
        parser.AddParsedSubObject(backButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    </td>" & vbCrLf & "                </tr>" & vbCrLf & "                <tr>" & vbCrLf & "                    <td>" & vbCrLf & "                        "))
        Dim imageField As HiddenField = __BuildControlhidImage()
        parser.AddParsedSubObject(imageField)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    </td>" & vbCrLf & "                </tr>" & vbCrLf & "                <tr>" & vbCrLf & "                    <td colspan=""2"">" & vbCrLf & "                        "))
        Dim eventsGrid As GridView = __BuildControlgvwtblEvents()
        parser.AddParsedSubObject(eventsGrid)
        ' Final resource slice after the grid, which closes the table markup opened in this panel.
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(535, 366, True))
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhidFormMode() As HiddenField
        Dim ctrl As New HiddenField()
        ' Sits in pnlMain beside pnlForm, not inside it, so it still renders and keeps its value
        ' when pnlForm is hidden.
        hidFormMode = ctrl
        ctrl.ID = "hidFormMode"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlpnlMain() As Panel
        Dim ctrl As New Panel()
        pnlMain = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "pnlMain"
        CType(ctrl, IAttributeAccessor).SetAttribute("GroupText", "")
        ctrl.Width = New Unit(100.0, UnitType.Percentage)
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
        Dim formPanel As Panel = __BuildControlpnlForm()
        parser.AddParsedSubObject(formPanel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
        Dim formModeField As HiddenField = __BuildControlhidFormMode()
        parser.AddParsedSubObject(formModeField)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControlContent1(ByVal __ctrl As Control)
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(901, 303, True))
        Dim mainPanel As Panel = __BuildControlpnlMain()
        parser.AddParsedSubObject(mainPanel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf))
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As controlpanel_events_aspx)
        ' Assigned here, during FrameworkInitialize and therefore before PreInit, which is the
        ' last point a page's master can be set.
        __ctrl.MasterPageFile = "~/ControlPanel/mstmain.master"
        __ctrl.Title = "Sample Traders Admim Panel"
        ' Culture is initialized before the content template is registered, so CurrentCulture,
        ' used by Convert.ToString and the date format above, is already set when rows bind.
        Me.InitializeCulture()
        ' The key must equal the ContentPlaceHolder ID in mstmain.master; otherwise the content
        ' has no placeholder to fill.
        Me.AddContentTemplate("ContentPlaceHolder1", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent1)))
    End Sub

    <DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        ' The base call comes first. The string resource pointer must be set before the tree is
        ' built, because CreateResourceBasedLiteralControl reads from it during
        ' __BuildControlTree.
        MyBase.FrameworkInitialize()
        Me.SetStringResourcePointer(__stringResource, 0)
        __BuildControlTree(Me)
        ' Attaches the shared dependency list, so edits to any of the six listed files are picked
        ' up for this page.
        Me.AddWrappedFileDependencies(__fileDependencies)
    End Sub

    <DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        ' Returns a fixed value identifying this page type.
        Return 62404147
    End Function

    <DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        ' Passes the request straight to the base page's processing, which drives the page life
        ' cycle.
        MyBase.ProcessRequest(context)
    End Sub

End Class
End Namespace
