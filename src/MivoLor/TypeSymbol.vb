Option Strict On
Option Explicit On

Imports DravoNo

''' <summary>
''' A symbol as the library's databases and history files know it: the symbol, its country,
''' exchange and type, with its name and the sector, group and sub-group it is classified in.
''' </summary>
Public Structure TypeSymbol
    Public sSymbol As String
    Public sCountry As String
    Public sExchange As String
    Public nType As enuSymbolType
    Public sName As String
    Public sSector As String
    Public sGroup As String
    Public sSubGroup As String

    Public Sub New(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nType As enuSymbolType)
        Me.sSymbol = sSymbol
        Me.sCountry = sCountry
        Me.sExchange = sExchange
        Me.nType = nType
        sName = ""
        sSector = ""
        sGroup = ""
        sSubGroup = ""
    End Sub

    ''' <summary>The same symbol as the program's other parts pass it (DravoNo.tSymbol).</summary>
    Public Function ToOTSymbol() As tSymbol
        Dim tOT As tSymbol
        tOT.sSymbol = sSymbol
        tOT.sCountry = sCountry
        tOT.sExchange = sExchange
        tOT.nSymbolType = nType
        tOT.sName = sName
        tOT.sSector = sSector
        tOT.sGroup = sGroup
        tOT.sSubGroup = sSubGroup
        Return tOT
    End Function

    Public Sub FromOTSymbol(ByVal tOT As tSymbol)
        sSymbol = tOT.sSymbol
        sCountry = tOT.sCountry
        sExchange = tOT.sExchange
        nType = tOT.nSymbolType
        sName = tOT.sName
        sSector = tOT.sSector
        sGroup = tOT.sGroup
        sSubGroup = tOT.sSubGroup
    End Sub

    ''' <summary>The key under which the library keeps what belongs to one symbol.</summary>
    Friend ReadOnly Property Key() As String
        Get
            Return sSymbol & "|" & sCountry & "|" & sExchange & "|" & CInt(nType).ToString
        End Get
    End Property
End Structure
