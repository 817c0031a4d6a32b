Imports System.Configuration
Imports System.Data
Imports Npgsql

''' <summary>
''' Data layer of the events page on PostgreSQL. The page opens Connection and sets Transaction
''' around a save or a delete; every command runs inside that transaction until the page drops it after commit.
''' </summary>
Public Class BO_Events
    ''' <summary>
    ''' The connection string named "ConnectionString" is read when the object is built, but nothing
    ''' here opens the connection. ExecuteNonQuery needs it open. A data adapter's Fill opens a
    ''' closed connection itself and closes it again.
    ''' </summary>
    Public Connection As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("ConnectionString").ConnectionString)
    ''' <summary>
    ''' This stays Nothing outside a save or a delete. Command passes it on as it is, so reads made
    ''' then run without any transaction.
    ''' </summary>
    Public Transaction As NpgsqlTransaction
    ''' <summary>
    ''' The adapter keeps a reference back to this object rather than copies of its fields. A
    ''' Connection or Transaction set after construction is therefore seen by the next command.
    ''' </summary>
    Public tblEvents As tblEventsAdapter

    Public Sub New()
        tblEvents = New tblEventsAdapter(Me)
    End Sub

    Public Class tblEventsAdapter
        ''' <summary>
        ''' The four reads share this column list, so each returns a table of the same shape.
        ''' InsertRow's column order is the same.
        ''' </summary>
        Private Const SelectColumns As String = "SELECT EventID, EventTitle, EventDetail, EventDate, IsActive, CompanyID, EventImage, Type, IsLatest FROM tblEvents"
        Private ReadOnly owner As BO_Events

        Public Sub New(owner As BO_Events)
            Me.owner = owner
        End Sub

        ' The values become the parameters @p0, @p1, ... in their order; Nothing goes in as NULL.
        Private Function Command(sql As String, ParamArray values() As Object) As NpgsqlCommand
            ' Connection and Transaction are read from the owner each time a command is built. A
            ' command made after the page sets Transaction joins it, and one made after the page
            ' drops it does not.
            Dim cmd As New NpgsqlCommand(sql, owner.Connection, owner.Transaction)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("p" & i, If(values(i), DBNull.Value))
            Next
            Return cmd
        End Function

        Private Function Fill(sql As String, ParamArray values() As Object) As DataTable
            Dim table As New DataTable
            ' Reads also go through Command, so a duplicate or image check made during a save sees
            ' the rows that save has already written in its transaction.
            Using adapter As New NpgsqlDataAdapter(Command(sql, values))
                adapter.Fill(table)
            End Using
            Return table
        End Function

        Public Function GetData() As DataTable
            ' Sorting by EventID gives the grid a stable order, ascending by key.
            Return Fill(SelectColumns & " ORDER BY EventID")
        End Function

        Public Function GetDatabyKey(EventID As Int64) As DataTable
            ' The result is an empty table when no event has that key.
            Return Fill(SelectColumns & " WHERE EventID = @p0", EventID)
        End Function

        Public Function CheckDuplicate(EventTitle As String) As DataTable
            ' PostgreSQL's = on text compares exactly. "Fair" and "fair", or a title with a
            ' trailing space, do not count as duplicates.
            Return Fill(SelectColumns & " WHERE EventTitle = @p0", EventTitle)
        End Function

        Public Function CheckDuplicate(EventTitle As String, EventID As Int64) As DataTable
            ' The event being edited is left out, so saving it under its own title passes. Event 2
            ' "Expo" saved as "Expo" finds no row. Saved as "Fair", it finds event 1.
            Return Fill(SelectColumns & " WHERE EventTitle = @p0 AND EventID <> @p1", EventTitle, EventID)
        End Function

        Public Function InsertRow(EventID As Int64, EventTitle As String, EventDetail As String, EventDate As DateTime, IsActive As Boolean, CompanyID As Integer, EventImage As String, Type As String, IsLatest As Boolean) As Integer
            ' The caller supplies EventID, since nothing here generates it. The result is the
            ' number of rows inserted.
            Return Command("INSERT INTO tblEvents (EventID, EventTitle, EventDetail, EventDate, IsActive, CompanyID, EventImage, Type, IsLatest) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8)",
                           EventID, EventTitle, EventDetail, EventDate, IsActive, CompanyID, EventImage, Type, IsLatest).ExecuteNonQuery()
        End Function

        Public Function UpdateRow(EventID As Int64, EventTitle As String, EventDetail As String, EventDate As DateTime, IsActive As Boolean, CompanyID As Integer, EventImage As String, Type As String, IsLatest As Boolean, Original_EventID As Int64) As Integer
            ' The row is found by Original_EventID (@p9), and its key is set to EventID. When the
            ' two are equal, the key stays as it was. The result is the number of rows changed, 0
            ' when no row has the original key.
            Return Command("UPDATE tblEvents SET EventID = @p0, EventTitle = @p1, EventDetail = @p2, EventDate = @p3, IsActive = @p4, CompanyID = @p5, EventImage = @p6, Type = @p7, IsLatest = @p8 WHERE EventID = @p9",
                           EventID, EventTitle, EventDetail, EventDate, IsActive, CompanyID, EventImage, Type, IsLatest, Original_EventID).ExecuteNonQuery()
        End Function

        ' An event may be deleted while no images are stored for it (AddEventImages.aspx stores them).
        Public Function CheckDelete(ByRef message As String, EventID As Int64) As Boolean
            ' A single row in tblEventImages for this event is enough to refuse the delete. The
            ' message is left untouched when True is returned.
            If Fill("SELECT EventImageID FROM tblEventImages WHERE EventID = @p0", EventID).Rows.Count > 0 Then
                message = "This event has images and cannot be deleted"
                Return False
            End If
            Return True
        End Function

        Public Function DeleteRow(EventID As Int64) As Integer
            ' The delete does not look at tblEventImages, so that check is CheckDelete's job. The
            ' result is 0 when the key is absent.
            Return Command("DELETE FROM tblEvents WHERE EventID = @p0", EventID).ExecuteNonQuery()
        End Function
    End Class
End Class
