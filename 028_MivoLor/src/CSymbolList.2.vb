Option Strict On
Option Explicit On

Partial Public Class CSymbolList

    ''' <summary>
    ''' A new list: no ID, SQL, profile or rules yet, no static symbols and no start lists; the
    ''' defaults of a list type come with SetDefaultProperties.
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
        msSortOrder = "DESC"
        mcBasedOn = "M"c
        moStaticSymbols = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        maoStartListsInfo = New List(Of CStartListInfo)
    End Sub

End Class
