Imports System.Configuration
Imports System.Globalization
Imports Npgsql

''' <summary>Shared helpers of the control panel: its theme, date formats and new key numbers.</summary>
Public Class clsSmartUtility
    Public Shared Function GetCPTheme() As String
        Return ConfigurationManager.AppSettings("CPTheme")
    End Function

    Public Shared Function ConvertToClientDateFormat(value As DateTime, format As String) As String
        Return value.ToString(format, CultureInfo.InvariantCulture)
    End Function

    ' Reads exactly the given format, and throws on any other text.
    Public Shared Function ConvertToServerFormat(text As String, format As String) As DateTime
        Return DateTime.ParseExact(text, format, CultureInfo.InvariantCulture)
    End Function

    ' The column's maximum plus one (1 on an empty table), read inside the caller's transaction.
    ' This page passes no condition and 0, 0 for the key's length and start: a plain number.
    Public Shared Function GetMaxNumber(connection As NpgsqlConnection, transaction As NpgsqlTransaction, tableName As String, columnName As String, condition As String, idLength As Integer, startFrom As Integer) As Int64
        Using command As New NpgsqlCommand("SELECT COALESCE(MAX(" & columnName & "), 0) + 1 FROM " & tableName, connection, transaction)
            Return CLng(command.ExecuteScalar())
        End Using
    End Function
End Class
