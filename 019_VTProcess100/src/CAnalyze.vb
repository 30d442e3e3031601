Imports DravoNo

''' <summary>
''' The analysis of one symbol, handed out by CAnalyzeServer. The analysis engine that computes
''' signals is not among the program's parts: a symbol has no signal until one is computed, and
''' GetSignalInfo reports none.
''' </summary>
<ComClass(CAnalyzeClassID, CAnalyzeInterfaceID)> _
Public Class CAnalyze

    ''' <summary>Same form as DravoNo.IAnalyze.GetSignalInfo.</summary>
    Public Sub GetSignalInfo(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal bDSS As Boolean, _
            ByRef lSignalCurrent As Integer, ByRef nCurrentAdv As Short, ByRef lBarsInTrade As Integer, _
            ByRef lSignalPreviousBar As Integer, ByRef nPreviousAdv As Short, ByRef nSignalCurrentUnMasked As Integer, _
            ByRef nSignalPreviousUnMasked As Integer, ByRef sStrategy As String, _
            ByRef nEnumSignalCurrent As enuSignals, ByRef nEnumSignalpreviousBar As enuSignals)
        lSignalCurrent = 0
        nCurrentAdv = 0
        lBarsInTrade = 0
        lSignalPreviousBar = 0
        nPreviousAdv = 0
        nSignalCurrentUnMasked = 0
        nSignalPreviousUnMasked = 0
        sStrategy = String.Empty
        nEnumSignalCurrent = enuSignals.enuSignalsNone
        nEnumSignalpreviousBar = enuSignals.enuSignalsNone
    End Sub

End Class
