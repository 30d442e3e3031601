' Stand-in for DAO 3.6's Database (Microsoft DAO is COM and Windows-only). A database file of
' the program, kept as an SQLite file and opened through DBEngine; the members that the program
' calls. Jet SQL is passed to SQLite as it is (SQLite reads [bracketed] names) except for the
' forms that SQLite does not read, which JetToSqlite rewrites.
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace dao

    Public Class Database
        Implements IDisposable

        Private ReadOnly msName As String
        Private moConnection As SqliteConnection

        Public Sub New(ByVal sName As String)
            msName = sName
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return msName
            End Get
        End Property

        Friend ReadOnly Property Connection() As SqliteConnection
            Get
                If moConnection Is Nothing Then
                    moConnection = New SqliteConnection("Data Source=" & DBEngineClass.LocalPath(msName) & ";Version=3")
                    moConnection.Open()
                End If
                Return moConnection
            End Get
        End Property

        ''' <summary>Runs an action query; returns the number of rows it touched.</summary>
        Public Function Execute(ByVal Query As String, Optional ByVal Options As Object = Nothing) As Integer
            Using oCmd As New SqliteCommand(JetToSqlite(Query), Connection)
                Return oCmd.ExecuteNonQuery()
            End Using
        End Function

        Public Function OpenRecordset(ByVal Name As String, Optional ByVal Type As Object = Nothing, Optional ByVal Options As Object = Nothing, Optional ByVal LockEdit As Object = Nothing) As Recordset
            Dim sSQL As String = Name
            ' A bare table name opens the whole table.
            If Not Regex.IsMatch(sSQL, "^\s*(SELECT|TRANSFORM|PARAMETERS)\b", RegexOptions.IgnoreCase) Then
                sSQL = "SELECT * FROM [" & sSQL.Trim("[]".ToCharArray()) & "]"
            End If
            Return New Recordset(Me, JetToSqlite(sSQL), Name)
        End Function

        Public Sub Close()
            If Not moConnection Is Nothing Then
                moConnection.Close()
                moConnection.Dispose()
                moConnection = Nothing
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        ''' <summary>
        ''' The Jet forms that the program's statements use and SQLite would refuse or misread:
        ''' "DELETE * FROM", the IMAGE and MEMO column types, which SQLite would give numeric
        ''' affinity (the other Jet types get the right one from their names), and the wildcards of
        ''' a Like pattern.
        ''' </summary>
        Friend Shared Function JetToSqlite(ByVal sSQL As String) As String
            sSQL = Regex.Replace(sSQL, "^\s*DELETE\s+\*\s+FROM\b", "DELETE FROM", RegexOptions.IgnoreCase)
            sSQL = Regex.Replace(sSQL, "\bIMAGE\b(?=\s*[,)])", "BLOB", RegexOptions.IgnoreCase)
            sSQL = Regex.Replace(sSQL, "\bMEMO\b(?=\s*[,)])", "TEXT", RegexOptions.IgnoreCase)
            ' Jet's Like wildcards * and ? are SQLite's % and _.
            sSQL = Regex.Replace(sSQL, "(\bLike\s+')([^']*)'", Function(m) m.Groups(1).Value & m.Groups(2).Value.Replace("*"c, "%"c).Replace("?"c, "_"c) & "'", RegexOptions.IgnoreCase)
            Return sSQL
        End Function

    End Class

End Namespace
