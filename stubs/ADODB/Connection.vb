' Stand-in for ADODB (Microsoft ActiveX Data Objects, COM and Windows-only): a Connection to one of
' the program's database files, which are SQLite files here as for the dao stand-in. The Jet
' connection string's "Data Source=" names the file. Only the members that the program calls.
Imports System.Runtime.CompilerServices
Imports Mono.Data.Sqlite

<Assembly: InternalsVisibleTo("ADOX")>

Namespace ADODB

    Public Enum DataTypeEnum
        adDate = 7
        adBoolean = 11
    End Enum

    Public Class Connection
        Private msConnectionString As String = ""
        Friend moSqlite As SqliteConnection

        Public Property ConnectionString() As String
            Get
                Return msConnectionString
            End Get
            Set(ByVal Value As String)
                msConnectionString = Value
            End Set
        End Property

        Public Sub Open(Optional ByVal ConnectionString As String = "", Optional ByVal UserID As String = "", Optional ByVal Password As String = "", Optional ByVal Options As Integer = -1)
            If ConnectionString <> "" Then msConnectionString = ConnectionString
            ' The program writes Windows paths; SQLite opens them with the local separator, as in the dao stand-in.
            moSqlite = New SqliteConnection("Data Source=" & DataSource(msConnectionString).Replace("\"c, IO.Path.DirectorySeparatorChar) & ";Version=3")
            moSqlite.Open()
        End Sub

        Public Sub Close()
            If moSqlite IsNot Nothing Then moSqlite.Close()
            moSqlite = Nothing
        End Sub

        ' The value of "Data Source=" in a connection string such as
        ' "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=C:\x\VelmeVik.vtd".
        Private Shared Function DataSource(ByVal sConnectionString As String) As String
            For Each sPart As String In sConnectionString.Split(";"c)
                Dim nEq As Integer = sPart.IndexOf("="c)
                If nEq > 0 AndAlso String.Compare(sPart.Substring(0, nEq).Trim(), "Data Source", StringComparison.OrdinalIgnoreCase) = 0 Then
                    Return sPart.Substring(nEq + 1).Trim()
                End If
            Next
            Return sConnectionString
        End Function
    End Class

End Namespace
