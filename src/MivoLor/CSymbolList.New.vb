Option Strict On
Option Explicit On

Partial Public Class CSymbolList

    ''' <summary>
    ''' A new list: empty texts (no ID, SQL, profile or sort order yet), no rules, no static
    ''' symbols and no start lists; the defaults of a list type come with SetDefaultProperties.
    ''' </summary>
    Public Sub New()
        Me.New("")
    End Sub

    Public Sub New(ByVal sListName As String)
        msListName = sListName
        msListID = ""
        msFolderID = ""
        msFolderLookupID = ""
        msParentListID = ""
        msDescription = ""
        msProfile = ""
        msScript = ""
        msSortCriteria = ""
        msSQLText = ""
        msTemplate = ""
        msSortOrder = ""
        moStaticSymbols = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        maoStartListsInfo = New List(Of CStartListInfo)
    End Sub

End Class
