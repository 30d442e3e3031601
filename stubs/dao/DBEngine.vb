' Stand-in for DAO 3.6's DBEngine (the COM engine object and its DBEngineClass): opens and
' creates the program's database files, which are SQLite files here.
Namespace dao

    Public Interface DBEngine
        Function OpenDatabase(ByVal Name As String, Optional ByVal Options As Object = Nothing, Optional ByVal [ReadOnly] As Object = Nothing, Optional ByVal Connect As Object = Nothing) As Database
        Function CreateDatabase(ByVal Name As String, ByVal Locale As String, Optional ByVal [Option] As Object = Nothing) As Database
    End Interface

    Public Class DBEngineClass
        Implements DBEngine

        ''' <summary>Opens an existing database file; a missing file is an error, as in DAO.</summary>
        Public Function OpenDatabase(ByVal Name As String, Optional ByVal Options As Object = Nothing, Optional ByVal [ReadOnly] As Object = Nothing, Optional ByVal Connect As Object = Nothing) As Database Implements DBEngine.OpenDatabase
            If Not IO.File.Exists(LocalPath(Name)) Then Throw New IO.FileNotFoundException("Could not find file '" & Name & "'.", Name)
            Return New Database(Name)
        End Function

        ''' <summary>Creates a new, empty database file; an existing file is an error, as in DAO.</summary>
        Public Function CreateDatabase(ByVal Name As String, ByVal Locale As String, Optional ByVal [Option] As Object = Nothing) As Database Implements DBEngine.CreateDatabase
            If IO.File.Exists(LocalPath(Name)) Then Throw New IO.IOException("Database already exists: " & Name)
            Dim oDB As New Database(Name)
            ' Opening the connection creates the file.
            Dim oConnection = oDB.Connection
            Return oDB
        End Function

        ''' <summary>The program writes Windows paths; SQLite opens them with the local separator.</summary>
        Friend Shared Function LocalPath(ByVal sName As String) As String
            Return sName.Replace("\"c, IO.Path.DirectorySeparatorChar)
        End Function

    End Class

End Namespace
