' Stand-in for the Access database engine (ACE OLE DB provider) behind System.Data.OleDb, which
' cannot be had off Windows: it hands the SQL to SQLite, on the file that the connection string's
' Data Source names. Only the members that the program calls.

Public Class OleDbConnection
    Private Sqlite As SqliteConnection

    Public Property ConnectionString As String

    ' Opens the file read-write and never creates it, so a missing file fails as with the real engine.
    Public Sub Open()
        Dim Parts As New Common.DbConnectionStringBuilder With {.ConnectionString = ConnectionString}
        Dim Builder As New SqliteConnectionStringBuilder With {.DataSource = CStr(Parts("Data Source")), .Mode = SqliteOpenMode.ReadWrite}
        Sqlite = New SqliteConnection(Builder.ToString())
        Sqlite.Open()
    End Sub

    Public Sub Close()
        Sqlite?.Close()
    End Sub

    Public Sub Dispose()
        Sqlite?.Dispose()
    End Sub

    Public Function CreateCommand() As OleDbCommand
        Return New OleDbCommand With {.Sqlite = Sqlite.CreateCommand()}
    End Function
End Class

Public Class OleDbCommand
    Friend Sqlite As New SqliteCommand

    Public Property CommandText As String
        Get
            Return Sqlite.CommandText
        End Get
        Set(value As String)
            Sqlite.CommandText = value
        End Set
    End Property

    Public Function ExecuteNonQuery() As Integer
        Return Sqlite.ExecuteNonQuery()
    End Function

    Public Function ExecuteReader() As OleDbDataReader
        Return New OleDbDataReader With {.Sqlite = Sqlite.ExecuteReader()}
    End Function
End Class

Public Class OleDbDataReader
    Friend Sqlite As SqliteDataReader

    Public Function Read() As Boolean
        Return Sqlite.Read()
    End Function

    Public ReadOnly Property Item(Name As String) As Object
        Get
            Return Sqlite(Name)
        End Get
    End Property

    Public Sub Close()
        Sqlite.Close()
    End Sub
End Class
