Imports System.Data.OleDb
Imports System.Globalization
Imports System.IO
Imports System.Runtime.CompilerServices
Imports Mono.Data.Sqlite

''' <summary>
''' Helpers for the program's database files and the SQL written to them. The database files are
''' SQLite files (as for the dao stand-in).
''' </summary>
Public Module modDBUtils

    ''' <summary>A number as SQL and URLs want it: '.' for the decimal point whatever the locale.</summary>
    Public Function NumericToUS(ByVal vValue As Object) As String
        Return Convert.ToString(vValue, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Shrinks a database file to the space its data takes.</summary>
    Public Sub DBCompact(ByVal sPath As String)
        Using oConnection As New SqliteConnection(SqliteConnectionString(sPath))
            oConnection.Open()
            Using oCommand As New SqliteCommand("VACUUM", oConnection)
                oCommand.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The OLE DB schema rowset of a database file's tables (OleDbSchemaGuid.Tables): one row a table
    ''' with TABLE_NAME and TABLE_TYPE, "TABLE" for the program's tables and "SYSTEM TABLE" for
    ''' SQLite's own. The fourth restriction, where given, keeps one type.
    ''' </summary>
    <Extension()>
    Public Function GetOleDbSchemaTable(ByVal oConnection As Common.DbConnection, ByVal gSchema As Guid, ByVal aRestrictions As Object()) As DataTable
        If gSchema <> OleDbSchemaGuid.Tables Then Throw New ArgumentException("Only the tables' schema can be read.", "gSchema")
        Dim dtSchema As New DataTable("Tables")
        dtSchema.Columns.Add("TABLE_NAME", GetType(String))
        dtSchema.Columns.Add("TABLE_TYPE", GetType(String))
        Dim sType As String = If(aRestrictions IsNot Nothing AndAlso aRestrictions.Length > 3, TryCast(aRestrictions(3), String), Nothing)
        Using oCommand As Common.DbCommand = oConnection.CreateCommand()
            oCommand.CommandText = "SELECT name FROM sqlite_master WHERE type = 'table'"
            Using oReader As Common.DbDataReader = oCommand.ExecuteReader()
                While oReader.Read()
                    Dim sName As String = oReader.GetString(0)
                    Dim sTableType As String = If(sName.StartsWith("sqlite_", StringComparison.OrdinalIgnoreCase), "SYSTEM TABLE", "TABLE")
                    If sType Is Nothing OrElse String.Equals(sType, sTableType, StringComparison.OrdinalIgnoreCase) Then dtSchema.Rows.Add(sName, sTableType)
                End While
            End Using
        End Using
        Return dtSchema
    End Function

    ''' <summary>
    ''' The SQLite connection string of a database file named by a Windows path or by a Jet
    ''' connection string ("Provider=...;Data Source=path"); the file must exist, as for Jet.
    ''' </summary>
    Friend Function SqliteConnectionString(ByVal sPathOrConnectionString As String) As String
        Dim sPath As String = sPathOrConnectionString
        For Each sPart As String In sPathOrConnectionString.Split(";"c)
            Dim nEq As Integer = sPart.IndexOf("="c)
            If nEq > 0 AndAlso String.Compare(sPart.Substring(0, nEq).Trim(), "Data Source", StringComparison.OrdinalIgnoreCase) = 0 Then sPath = sPart.Substring(nEq + 1).Trim()
        Next
        Return "Data Source=" & sPath.Replace("\"c, Path.DirectorySeparatorChar) & ";Version=3;FailIfMissing=True"
    End Function

End Module
