Option Strict On
Option Explicit On

Imports DravoNo

Partial Public Module _modMain

    ''' <summary>
    ''' Closes of another symbol, one per bar of SymbolData and aligned to its dates. A symbol
    ''' starting with "$" is an index.
    ''' </summary>
    Public Function GetClose(ByVal sSymbol As String) As Single()
        Dim nType As enuSymbolType = If(sSymbol.StartsWith("$"), enuSymbolType.enuSymbolTypeIndex, SymbolData.SymbolType)
        Return moDataCache.GetData(SymbolData, sSymbol, SymbolData.Country, String.Empty, nType, VTUtility100.CCustomDataCache.enuField.enuFieldLast)
    End Function

    Private ReadOnly moDataCache As New VTUtility100.CCustomDataCache

End Module
