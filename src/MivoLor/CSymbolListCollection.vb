Option Strict On
Option Explicit On

''' <summary>Symbol lists: a list's child lists or start lists, or the lists that GetLists gathers.</summary>
<ComClass(COS_SymbolListCollClassId, COS_SymbolListCollInterfaceId, COS_SymbolListCollEventID)>
Public Class CSymbolListCollection
    Inherits List(Of CSymbolList)

    Public Sub AddList(ByVal oList As CSymbolList)
        Add(oList)
    End Sub
End Class

''' <summary>What identifies one start list of a list (AddStartList), so that it can be found again among the lists.</summary>
Public Class CStartListInfo
    Private ReadOnly msListID As String
    Private ReadOnly msListName As String
    Private ReadOnly msProfile As String

    Public Sub New(ByVal sListID As String, ByVal sListName As String, ByVal sProfile As String)
        msListID = sListID
        msListName = sListName
        msProfile = sProfile
    End Sub

    Public ReadOnly Property ListID() As String
        Get
            Return msListID
        End Get
    End Property

    Public ReadOnly Property ListName() As String
        Get
            Return msListName
        End Get
    End Property

    Public ReadOnly Property Profile() As String
        Get
            Return msProfile
        End Get
    End Property
End Class

''' <summary>The kinds of symbol lists.</summary>
Public Enum enuListType
    enuSystemList
    enuCustomList
    enuIndustryGroupList
    enuCustomGroup
    enuStaticSymbolList
    enuPairTrader
    enuOmniVest
End Enum

''' <summary>Which timeframes of its rules a list is asked about (CSymbolList.ContainsTimeframe).</summary>
Public Enum enuTimeframeFilter
    enuAll
    enuSpecific
    enuAllEndOfDay
    enuAllIntraday
End Enum
