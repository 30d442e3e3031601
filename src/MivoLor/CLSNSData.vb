Option Strict On
Option Explicit On

Imports DravoNo

''' <summary>
''' The library's own data format as the program's load/save formats know it
''' (goGlobals.goLSNSData): installed when the program's country has its symbol database.
''' </summary>
<ComClass(CLSNSDataClassId, CLSNSDataInterfaceId)>
Public Class CLSNSData
    Implements INSLoadSave

    ''' <summary>
    ''' Whether the symbol database of the type is installed for the program's country; with
    ''' bCheckData also whether the type has any history.
    ''' </summary>
    Public Function IsInstalled(ByVal nSymbolType As enuSymbolType, ByVal bCheckData As Boolean) As Boolean Implements INSLoadSave.IsInstalled
        If goDBCD Is Nothing OrElse goDBCD.GetSymbolsDatabase(GlobalCountry(), nSymbolType) Is Nothing Then Return False
        If Not bCheckData Then Return True
        Return New CFileDatabase() {goDBCD, goDBUpdates}.Any(Function(oDB) HasHistory(oDB, nSymbolType))
    End Function

    Private Shared Function HasHistory(ByVal oDB As CFileDatabase, ByVal nSymbolType As enuSymbolType) As Boolean
        If oDB Is Nothing Then Return False
        Dim sPath As String = oDB.GetHistoryPath(New TypeSymbol("", GlobalCountry(), "", nSymbolType))
        Return IO.Directory.Exists(sPath) AndAlso IO.Directory.GetFiles(sPath, "*.hst").Length > 0
    End Function

End Class
