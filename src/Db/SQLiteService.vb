Namespace Db
Public Class SQLiteService
    Private _conn As Mono.Data.Sqlite.SqliteConnection

    Public Sub New(ByVal dbFile As String)
        'Open the database file, creating it when missing
        _conn = New Mono.Data.Sqlite.SqliteConnection("Data Source=" & dbFile)
        _conn.Open()
    End Sub

    Public Function Retrieve1V(ByVal sql As String) As String
        'The first column of the first row as text, "" when there is none
        Using cmd As New Mono.Data.Sqlite.SqliteCommand(sql, _conn)
            Dim value As Object = cmd.ExecuteScalar()
            If value Is Nothing OrElse IsDBNull(value) Then Return ""
            Return value.ToString
        End Using
    End Function

    Public Function Count(ByVal table As String, ByVal condition As String) As Integer
        'The number of rows of table that meet condition
        Return CInt(Retrieve1V("SELECT COUNT(*) FROM " & table & " WHERE " & condition))
    End Function

    Public Sub Modify(ByVal sql As String)
        'Run the statement(s)
        Using cmd As New Mono.Data.Sqlite.SqliteCommand(sql, _conn)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

End Class
End Namespace
