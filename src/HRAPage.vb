Imports System.Configuration
Imports System.Web.SessionState
Imports System.Web.UI.WebControls
Imports Npgsql

''' <summary>
''' Base page of the control-panel pages: session state, the address the user came from
''' (hidPageName) and the activity log that each save and delete writes.
''' </summary>
Public Class HRAPage
    Inherits System.Web.UI.Page
    Implements IRequiresSessionState

    ''' <summary>
    ''' Whatever value the derived page sets before calling UpdateLog is written as it is. The tests
    ''' see 2 after an add, 3 after an update and 4 after a delete.
    ''' </summary>
    Protected ActionTypeID As Integer
    Protected strLogDesc As String = " "
    Protected hidPageName As New HiddenField With {.ID = "hidPageName"}

    Protected Overrides Sub OnInit(e As EventArgs)
        MyBase.OnInit(e)
        ' The field joins the form during OnInit, before post data is loaded. That way its posted
        ' value comes back on each postback.
        Form.Controls.Add(hidPageName)
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        ' The referrer is stored only on the first GET. A postback's referrer is the page itself
        ' and would overwrite the address the user came from.
        If Not IsPostBack AndAlso Request.UrlReferrer IsNot Nothing Then
            hidPageName.Value = Request.UrlReferrer.ToString
        End If
        MyBase.OnLoad(e)
    End Sub

    Protected Sub UpdateLog()
        ' The log uses its own connection, outside the data layer's transaction. Its row is
        ' committed by itself as soon as the insert runs.
        Using connection As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("ConnectionString").ConnectionString)
            connection.Open()
            Dim command As New NpgsqlCommand("INSERT INTO tblActivityLog (ActionTypeID, LogDesc, UserName, PageName) VALUES (@ActionTypeID, @LogDesc, @UserName, @PageName)", connection)
            command.Parameters.AddWithValue("ActionTypeID", ActionTypeID)
            command.Parameters.AddWithValue("LogDesc", strLogDesc)
            ' With no UserName in the session, the log row gets NULL.
            command.Parameters.AddWithValue("UserName", If(Session("UserName"), DBNull.Value))
            command.Parameters.AddWithValue("PageName", Request.Path)
            command.ExecuteNonQuery()
        End Using
    End Sub
End Class
