Imports Mono.Data.Sqlite

''' <summary>
''' An ADO.NET connection to one of the program's database files, opened from a Jet connection
''' string (FormatDSNJET). The database files are SQLite files (as for the dao stand-in), so the
''' connection is an SQLite one.
''' </summary>
Public Class CADOConnection

    Private moConnection As SqliteConnection

    Public Shared Function FormatDSNJET(ByVal sPath As String) As String
        Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sPath
    End Function

    Public Sub Open(ByVal sConnectionString As String)
        moConnection = New SqliteConnection(SqliteConnectionString(sConnectionString))
        moConnection.Open()
    End Sub

    Public ReadOnly Property Connection() As Common.DbConnection
        Get
            Return moConnection
        End Get
    End Property

    ''' <summary>Runs an action query; returns the number of rows it touched.</summary>
    Public Function ExecuteNonQuery(ByVal sSQL As String) As Integer
        Using oCommand As New SqliteCommand(sSQL, moConnection)
            Return oCommand.ExecuteNonQuery()
        End Using
    End Function

    Public Sub Close()
        If moConnection IsNot Nothing Then
            moConnection.Close()
            moConnection.Dispose()
            moConnection = Nothing
        End If
    End Sub

End Class
