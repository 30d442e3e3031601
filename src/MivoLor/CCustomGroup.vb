Option Strict On
Option Explicit On

Imports System.IO
Imports DravoNo

''' <summary>A named group of symbols of a custom-group file (CCustomGroupManager).</summary>
<ComClass(CCustomGroupClassId, CCustomGroupInterfaceId, CCustomGroupEventID)>
Public Class CCustomGroup
    Private msName As String = ""
    Private ReadOnly mcolSymbols As New List(Of CNSSymbol)

    Public Sub New()
    End Sub

    Public Sub New(ByVal sName As String)
        msName = sName
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return msName
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return mcolSymbols.Count
        End Get
    End Property

    Public Sub AddSymbol(ByVal oSymbol As CNSSymbol)
        mcolSymbols.Add(oSymbol)
    End Sub

    ''' <summary>The group's symbols, in the order they were added; returns their number.</summary>
    Public Function GetSymbols(ByRef aoSymbols() As CNSSymbol) As Integer
        aoSymbols = mcolSymbols.ToArray
        Return aoSymbols.Length
    End Function
End Class

''' <summary>
''' The custom groups of one file (a static list's symbols under "My Symbols"): a text file with a
''' "Count=N" line (the number of symbols), then each group as "[Name]" followed by one line per
''' symbol: symbol, country, exchange and type separated by tabs.
''' </summary>
<ComClass(CCustomGroupManagerClassId, CCustomGroupManagerInterfaceId, CCustomGroupManagerEventID)>
Public Class CCustomGroupManager
    Private msPath As String = ""
    Private ReadOnly mcolGroups As New Dictionary(Of String, CCustomGroup)(StringComparer.OrdinalIgnoreCase)
    Private mnSymbolsCount As Integer

    ''' <summary>Reads the groups of the file; a missing file has none.</summary>
    Public Sub Initialize(ByVal sPath As String)
        msPath = sPath
        mcolGroups.Clear()
        mnSymbolsCount = 0
        If Not File.Exists(sPath) Then Exit Sub
        Dim oGroup As CCustomGroup = Nothing
        For Each sLine As String In File.ReadAllLines(sPath)
            If sLine.StartsWith("[") AndAlso sLine.EndsWith("]") Then
                Dim sName As String = sLine.Substring(1, sLine.Length - 2)
                oGroup = New CCustomGroup(sName)
                mcolGroups(sName) = oGroup
            ElseIf sLine.StartsWith("Count=") Then
                mnSymbolsCount = CInt(sLine.Substring(6))
            ElseIf oGroup IsNot Nothing AndAlso sLine.Length > 0 Then
                Dim asParts() As String = sLine.Split(ControlChars.Tab)
                If asParts.Length = 4 Then oGroup.AddSymbol(New CNSSymbol(asParts(0), asParts(1), asParts(2), CType(CInt(asParts(3)), enuSymbolType)))
            End If
        Next
    End Sub

    ''' <summary>The groups by name.</summary>
    Public ReadOnly Property Groups() As Dictionary(Of String, CCustomGroup)
        Get
            Return mcolGroups
        End Get
    End Property

    ''' <summary>The number of symbols in all groups when it was last counted (UpdateSymbolsCount) or read.</summary>
    Public ReadOnly Property SymbolsCount() As Integer
        Get
            Return mnSymbolsCount
        End Get
    End Property

    Public Function GroupExists(ByVal sKey As String) As Boolean
        Return mcolGroups.ContainsKey(sKey)
    End Function

    Public Function AddGroup(ByVal sKey As String, ByVal sName As String) As CCustomGroup
        Dim oGroup As New CCustomGroup(sName)
        mcolGroups.Add(sKey, oGroup)
        Return oGroup
    End Function

    ''' <summary>Removes every group; with bSave the file is written at once (then holding none).</summary>
    Public Sub RemoveAllGroups(ByVal bSave As Boolean)
        mcolGroups.Clear()
        If bSave Then Save()
    End Sub

    ''' <summary>Counts the symbols of all groups and writes the count with the groups.</summary>
    Public Sub UpdateSymbolsCount()
        mnSymbolsCount = mcolGroups.Values.Sum(Function(o) o.Count)
        Save()
    End Sub

    Public Sub Save()
        Dim colLines As New List(Of String)
        Dim aoSymbols() As CNSSymbol = Nothing
        mnSymbolsCount = mcolGroups.Values.Sum(Function(o) o.Count)
        colLines.Add("Count=" & mnSymbolsCount.ToString)
        For Each oGroup As CCustomGroup In mcolGroups.Values
            colLines.Add("[" & oGroup.Name & "]")
            oGroup.GetSymbols(aoSymbols)
            For Each oSymbol As CNSSymbol In aoSymbols
                colLines.Add(String.Join(ControlChars.Tab, oSymbol.Symbol, oSymbol.Country, oSymbol.Exchange, CInt(oSymbol.SymbolType).ToString))
            Next
        Next
        Directory.CreateDirectory(Path.GetDirectoryName(msPath))
        File.WriteAllLines(msPath, colLines.ToArray)
    End Sub
End Class
