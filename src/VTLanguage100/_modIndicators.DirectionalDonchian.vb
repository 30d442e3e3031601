' Exposes price indicators to the scripting language as functions that return one Single per bar.
' Each indicator comes in two overloads. One reads the current symbol's open, high, low, close or
' volume arrays from SymbolData and forwards them. The other takes explicit arrays and calls the
' matching moIndicators routine. A successful result goes through CIndicatorLib.CleanData, and a
' failed call or failed cleaning raises the shared failure flag through _SetVBAFailure. A failed
' call also yields a zero-filled array as long as the input, and native exceptions accepted by the
' filter are logged, after which the function returns Nothing.
Imports Microsoft.VisualBasic
Imports System.Math
Imports DravoNo
Imports VTIndi100
Imports VTUtility100
Imports System.Collections.Generic

Partial Public Module _modIndicators


#Region " Method definitions "

    ''' <summary>
    ''' Commodity Selection Index, computed only for futures symbols because the routine also needs
    ''' the symbol's Margin and PriceFactor. Those two values are read from the symbol object rather
    ''' than passed in by the caller. There is no parameterless overload here, so scripts must
    ''' supply the "H,L,C" arrays themselves, in that order.
    ''' </summary>
    <Editor.CProperty("CSI", "VTIndi100.CCommoditySelectionIndex", "Indicator", "", "", _
        "H,L,C", Editor.CProperty.enuLongsShorts.Both)> _
    <Editor.COTLanguageFunctions()> _
    Public Function CommoditySelectionIndex(ByVal afHigh() As Single, _
            ByVal afLow() As Single, _
            ByVal afClose() As Single, _
            ByVal nPeriods As Integer, _
            ByVal fCommission As Single) As Single()

        ' Declared outside the Try so that the exception filter and the Catch body share it.
        ' Whatever the filter leaves in it is appended to the log entry under the native stack
        ' heading, and it stays empty if nothing is written.
        Dim sNativeStackTrace As String = String.Empty
        Try
            Dim nBegIdx As Integer = 0
            ' The end index is the array length rather than the last index. Both the failure
            ' fallback and the result length are taken from afHigh.
            Dim nEndIdx As Integer = afHigh.Length
            Dim afCSI() As Single

            ' SymbolData is converted with CType to IOTDP only to obtain the symbol object, and
            ' CType throws if SymbolData does not implement that interface.
            Dim tdp As DravoNo.IOTDP = CType(SymbolData, DravoNo.IOTDP)
            Dim symbol As DravoNo.INSSymbol = tdp.GetSymbolObject()
            ' AndAlso short-circuits here. For any non-futures symbol the indicator routine is
            ' never called and control goes straight to the failure branch. For a futures symbol
            ' the routine receives the symbol's Margin and PriceFactor together with nPeriods and
            ' fCommission.
            If SymbolData.SymbolType = enuSymbolType.FuturesSymbol AndAlso moIndicators.indCommoditySelectionIndex(nBegIdx, nEndIdx, afHigh, afLow, afClose, _
                    symbol.Margin, symbol.PriceFactor, nPeriods, fCommission, afCSI) Then
                ' A True return from the routine is not enough on its own: if CleanData reports
                ' failure, the flag is raised but afCSI is still returned to the caller.
                If Not CIndicatorLib.CleanData(afCSI) Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ' ReDim makes a new array of afHigh.Length elements, all 0, so callers always get
                ' a series matching the input bar count. For example, 250 highs in give 250 zeros
                ' out.
                ReDim afCSI(afHigh.Length - 1)
            End If
            ' The symbol object is released on both the success and failure paths, after Margin
            ' and PriceFactor have been read, and before the result is returned.
            symbol.Dispose()
            Return afCSI

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)
            ' Err.Number and Err.Description are recorded together with the managed and native
            ' stacks. An exception that the filter rejects is not caught here and propagates to
            ' the calling script.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStackTrace, False)
        End Try

    End Function

    ''' <summary>
    ''' Runs the oscillator on the current symbol's closes, matching the "C" series named in the
    ''' attribute.
    ''' </summary>
    <Editor.CProperty("DPO", "VTIndi100.CDetrendedPriceOscillator", "Indicator", "", "", "C", _
        Editor.CProperty.enuLongsShorts.Both)> _
    <Editor.COTLanguageFunctions()> _
    Public Function DetrendedPriceOscillator(ByVal nPeriods As Integer) As Single()


        Dim sNativeStackTrace As String = String.Empty
        Try
            Return DetrendedPriceOscillator(SymbolData.ArrClose(), nPeriods)

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStackTrace, False)
        End Try

    End Function

    ''' <summary>
    ''' Accepts any Single series, so a script can detrend something other than closes. The
    ''' attribute is identical to the parameterless form's.
    ''' </summary>
    <Editor.CProperty("DPO", "VTIndi100.CDetrendedPriceOscillator", "Indicator", "", "", "C", _
        Editor.CProperty.enuLongsShorts.Both)> _
    <Editor.COTLanguageFunctions()> _
    Public Function DetrendedPriceOscillator(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()

        Dim sNativeStackTrace As String = String.Empty
        Try
            Dim nBegIdx As Integer = 0
            ' For this routine the end passed is Length, not Length - 1.
            Dim nEndIdx As Integer = afData.Length
            Dim afDPO() As Single

            ' afDPO is declared without a size. On success its contents come from the routine; on
            ' failure it is reallocated below, so the Return never relies on a size set here.
            If moIndicators.indDetrendedPriceOscillator(nBegIdx, nEndIdx, afData, nPeriods, afDPO) Then
                If Not CIndicatorLib.CleanData(afDPO) Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ' Zero-filled fallback sized from afData, following the same rule as the other
                ' wrappers.
                ReDim afDPO(afData.Length - 1)
            End If
            Return afDPO

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStackTrace, False)
        End Try

    End Function

    ''' <summary>
    ''' Minus directional index for the current symbol, built from its high, low and close arrays in
    ''' the order the "H,L,C" attribute lists them.
    ''' </summary>
    <Editor.CProperty("DI_MINUS", "VTIndi100.CDirectionalIndexMinus", "Indicator", "", "", _
        "H,L,C", Editor.CProperty.enuLongsShorts.Both)> _
    <Editor.COTLanguageFunctions()> _
    Public Function DirectionalIndexMinus(ByVal nPeriods As Integer) As Single()

        Dim sNativeStackTrace As String = String.Empty
        Try
            Return DirectionalIndexMinus(SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose(), nPeriods)

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStackTrace, False)
        End Try

    End Function

    <Editor.CProperty("DI_MINUS", "VTIndi100.CDirectionalIndexMinus", "Indicator", "", "", _
            "H,L,C", Editor.CProperty.enuLongsShorts.Both)> _
    <Editor.COTLanguageFunctions()> _
    Public Function DirectionalIndexMinus(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, _
            ByVal nPeriods As Integer) As Single()

        Dim sNativeStackTrace As String = String.Empty
        Try
            Dim nBegIdx As Integer = 0
            ' Here the end index is the last valid position, Length - 1, whereas several other
            ' wrappers in this module pass Length. For a 100-bar series this sends 0 and 99.
            Dim nEndIdx As Integer = afHigh.Length - 1
            Dim afDImi() As Single

            ' For this routine nPeriods comes before the price arrays, unlike the Commodity
            ' Selection Index and detrended oscillator routines, where it follows them.
            If moIndicators.indDirectionalIndexMinus(nBegIdx, nEndIdx, nPeriods, afHigh, afLow, afClose, afDImi) Then
                If Not CIndicatorLib.CleanData(afDImi) Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ReDim afDImi(afHigh.Length - 1)
            End If
            Return afDImi

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStackTrace, False)
        End Try

    End Function

    ''' <summary>
    ''' Plus directional index, the counterpart of DirectionalIndexMinus, with the same inputs and
    ''' the same shape of result.
    ''' </summary>
    <Editor.CProperty("DI_PLUS", "VTIndi100.CDirectionalIndexPlus", "Indicator", "", "", _
        "H,L,C", Editor.CProperty.enuLongsShorts.Both)> _
    <Editor.COTLanguageFunctions()> _
    Public Function DirectionalIndexPlus(ByVal nPeriods As Integer) As Single()

        Dim sNativeStackTrace As String = String.Empty
        Try
            Return DirectionalIndexPlus(SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose(), nPeriods)

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStackTrace, False)
        End Try

    End Function

    <Editor.CProperty("DI_PLUS", "VTIndi100.CDirectionalIndexPlus", "Indicator", "", "", _
            "H,L,C", Editor.CProperty.enuLongsShorts.Both)> _
    <Editor.COTLanguageFunctions()> _
    Public Function DirectionalIndexPlus(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, _
            ByVal nPeriods As Integer) As Single()

        Dim sNativeStackTrace As String = String.Empty
        Try
            Dim nBegIdx As Integer = 0
            ' Uses the same Length - 1 end index and the same nPeriods-first argument order as the
            ' minus index.
            Dim nEndIdx As Integer = afHigh.Length - 1
            Dim afDIpl() As Single

            If moIndicators.indDirectionalIndexPlus(nBegIdx, nEndIdx, nPeriods, afHigh, afLow, afClose, afDIpl) Then
                If Not CIndicatorLib.CleanData(afDIpl) Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ReDim afDIpl(afHigh.Length - 1)
            End If
            Return afDIpl

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStackTrace, False)
        End Try

    End Function


    ''' <summary>
    ''' Upper Donchian band for the current symbol. The attribute marks it with Shorts, while the
    ''' lower band is marked with Longs.
    ''' </summary>
    <Editor.CProperty("DC_UPPER", "VTIndi100.CDonchianChannels", "Indicator", "", "", _
        "H,L", Editor.CProperty.enuLongsShorts.Shorts)> _
    <Editor.COTLanguageFunctions()> _
    Public Function DonchianChannelUpper(ByVal nPeriods As Integer, ByVal nOffset As Integer) As Single()

        Dim sNativeStackTrace As String = String.Empty
        Try
            Return DonchianChannelUpper(SymbolData.ArrHigh(), SymbolData.ArrLow(), nPeriods, nOffset)

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStackTrace, False)
        End Try

    End Function

    ''' <summary>
    ''' A single call to indDonchianChannels produces both bands. This overload keeps the upper one
    ''' and discards the lower, so a script that asks for both bands runs the computation twice.
    ''' </summary>
    <Editor.CProperty("DC_UPPER", "VTIndi100.CDonchianChannels", "Indicator", "", "", _
        "H,L", Editor.CProperty.enuLongsShorts.Shorts)> _
    <Editor.COTLanguageFunctions()> _
    Public Function DonchianChannelUpper(ByVal afHigh() As Single, _
            ByVal afLow() As Single, ByVal nPeriods As Integer, ByVal nOffset As Integer) As Single()

        Dim sNativeStackTrace As String = String.Empty
        Try
            Dim nBegIdx As Integer = 0
            Dim nEndIdx As Integer = afHigh.Length
            Dim afDCUp(), afDCDn() As Single

            ' nPeriods and nOffset are forwarded unchanged after the two arrays, and the end index
            ' is Length.
            If moIndicators.indDonchianChannels(nBegIdx, nEndIdx, afHigh, afLow, nPeriods, nOffset, afDCUp, afDCDn) Then
                If Not CIndicatorLib.CleanData(afDCUp) Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ReDim afDCUp(afHigh.Length - 1)
            End If
            Return afDCUp

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStackTrace, False)
        End Try

    End Function


    ''' <summary>
    ''' Lower Donchian band. It still reads highs as well as lows because the shared channel routine
    ''' takes both.
    ''' </summary>
    <Editor.CProperty("DC_LOWER", "VTIndi100.CDonchianChannels", "Indicator", "", "", _
        "H,L", Editor.CProperty.enuLongsShorts.Longs)> _
    <Editor.COTLanguageFunctions()> _
    Public Function DonchianChannelLower(ByVal nPeriods As Integer, ByVal nOffset As Integer) As Single()

        Dim sNativeStackTrace As String = String.Empty
        Try
            Return DonchianChannelLower(SymbolData.ArrHigh(), SymbolData.ArrLow(), nPeriods, nOffset)

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStackTrace, False)
        End Try

    End Function

    <Editor.CProperty("DC_LOWER", "VTIndi100.CDonchianChannels", "Indicator", "", "", _
            "H,L", Editor.CProperty.enuLongsShorts.Longs)> _
    <Editor.COTLanguageFunctions()> _
    Public Function DonchianChannelLower(ByVal afHigh() As Single, _
            ByVal afLow() As Single, ByVal nPeriods As Integer, ByVal nOffset As Integer) As Single()

        Dim sNativeStackTrace As String = String.Empty
        Try
            Dim nBegIdx As Integer = 0
            Dim nEndIdx As Integer = afHigh.Length
            Dim afDCup(), afDCLo() As Single

            If moIndicators.indDonchianChannels(nBegIdx, nEndIdx, afHigh, afLow, nPeriods, nOffset, afDCup, afDCLo) Then
                ' Cleaning and the failure check apply only to afDCLo, the band that is returned;
                ' afDCup is computed and then dropped.
                If Not CIndicatorLib.CleanData(afDCLo) Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ReDim afDCLo(afHigh.Length - 1)
            End If
            Return afDCLo

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStackTrace, False)
        End Try

    End Function

    ''' <summary>
    ''' Ease of movement computed from the current symbol's highs, lows and volume, matching the
    ''' "H,L,V" series in the attribute.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("EOM", "VTIndi100.CEaseofMovement", "Indicator", "", "", _
        "H,L,V", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function EaseOfMovement(ByVal nPeriods As Integer) As Single()

        Dim sNativeStackTrace As String = String.Empty
        Try
            Return EaseOfMovement(SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrVolume(), nPeriods)

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStackTrace, False)
        End Try

    End Function

    ''' <summary>
    ''' Takes volume as a Single array alongside highs and lows. The result length and the fallback
    ''' length both follow afHigh.
    ''' </summary>
    <Editor.CProperty("EOM", "VTIndi100.CEaseofMovement", "Indicator", "", "", _
        "H,L,V", Editor.CProperty.enuLongsShorts.Both)> _
    <Editor.COTLanguageFunctions()> _
    Public Function EaseOfMovement(ByVal afHigh() As Single, ByVal afLow() As Single, _
            ByVal afVolume() As Single, ByVal nPeriods As Integer) As Single()

        Dim sNativeStackTrace As String = String.Empty
        Try
            Dim nBegIdx As Integer = 0
            Dim nEndIdx As Integer = afHigh.Length
            Dim afEOM() As Single

            ' In this call nPeriods follows the three arrays, and the end index passed is Length.
            If moIndicators.indEaseOfMovement(nBegIdx, nEndIdx, afHigh, afLow, afVolume, nPeriods, afEOM) Then
                If Not CIndicatorLib.CleanData(afEOM) Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ReDim afEOM(afHigh.Length - 1)
            End If
            Return afEOM

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStackTrace, False)
        End Try

    End Function

    ''' <summary>
    ''' Force index has no period argument at this level; it is computed from closes and volume
    ''' alone, the "C,V" series in the attribute.
    ''' </summary>
    <Editor.CProperty("FORCE", "VTIndi100.CForceIndex", "Indicator", "", "", _
         "C,V", Editor.CProperty.enuLongsShorts.Both)> _
     <Editor.COTLanguageFunctions()> _
     Public Function ForceIndex() As Single()

        Dim sNativeStackTrace As String = String.Empty
        Try
            Return ForceIndex(SymbolData.ArrClose(), SymbolData.ArrVolume())

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStackTrace, False)
        End Try

    End Function

    ''' <summary>
    ''' Both the end index and the zero-filled fallback are sized from afClose, not afVolume.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("FORCE", "VTIndi100.CForceIndex", "Indicator", "", "", _
            "C,V", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function ForceIndex(ByVal afClose() As Single, ByVal afVolume() As Single) As Single()

        Dim sNativeStackTrace As String = String.Empty
        Try
            Dim nBegIdx As Integer = 0
            Dim nEndIdx As Integer = afClose.Length
            Dim afFOR() As Single

            ' No period is passed to the routine, only the range and the two input arrays.
            If moIndicators.indForceIndex(nBegIdx, nEndIdx, afClose, afVolume, afFOR) Then
                If Not CIndicatorLib.CleanData(afFOR) Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ReDim afFOR(afClose.Length - 1)
            End If
            Return afFOR

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStackTrace, False)
        End Try

    End Function

    ''' <summary>
    ''' Main line of the forecast oscillator on the current symbol's closes. nPeriods1 and nPeriods2
    ''' are passed through unchanged to the array overload.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("FOSC", "VTIndi100.CForecastOscillator", "Indicator", "", "", _
        "C", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function ForecastOscillator(ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()

        Dim sNativeStackTrace As String = String.Empty
        Try
            Return ForecastOscillator(SymbolData.ArrClose(), nPeriods1, nPeriods2)

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStackTrace, False)
        End Try

    End Function

    <Editor.CProperty("FOSC", "VTIndi100.CForecastOscillator", "Indicator", "", "", _
            "C", Editor.CProperty.enuLongsShorts.Both)> _
    <Editor.COTLanguageFunctions()> _
    Public Function ForecastOscillator(ByVal afData() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()

        Dim sNativeStackTrace As String = String.Empty
        Try
            Dim nBegIdx As Integer = 0
            ' The end index is Length - 1, the same convention as the directional indices.
            Dim nEndIdx As Integer = afData.Length - 1
            Dim afFOS(), afTrig() As Single

            ' The routine fills the oscillator and its trigger line in a single call, with both
            ' periods before the data array. This overload returns afFOS and ignores afTrig.
            If moIndicators.indForecastOscillator(nBegIdx, nEndIdx, nPeriods1, nPeriods2, afData, afFOS, afTrig) Then
                If Not CIndicatorLib.CleanData(afFOS) Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ReDim afFOS(afData.Length - 1)
            End If
            Return afFOS

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStackTrace, False)
        End Try

    End Function

    ''' <summary>
    ''' Trigger line of the forecast oscillator. It reruns the full computation and keeps the second
    ''' output instead of the first.
    ''' </summary>
    <Editor.CProperty("FOSC_TRIGGER", "VTIndi100.CForecastOscillator", "Indicator", "", "", _
        "C", Editor.CProperty.enuLongsShorts.Both)> _
 <Editor.COTLanguageFunctions()> _
    Public Function ForecastOscillatorTrigger(ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()

        Dim sNativeStackTrace As String = String.Empty
        Try
            Return ForecastOscillatorTrigger(SymbolData.ArrClose(), nPeriods1, nPeriods2)

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStackTrace, False)
        End Try

    End Function

    <Editor.CProperty("FOSC_TRIGGER", "VTIndi100.CForecastOscillator", "Indicator", "", "", _
           "C", Editor.CProperty.enuLongsShorts.Both)> _
    <Editor.COTLanguageFunctions()> _
    Public Function ForecastOscillatorTrigger(ByVal afData() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()

        Dim sNativeStackTrace As String = String.Empty
        Try
            Dim nBegIdx As Integer = 0
            Dim nEndIdx As Integer = afData.Length - 1
            Dim afFOS(), afTrig() As Single

            If moIndicators.indForecastOscillator(nBegIdx, nEndIdx, nPeriods1, nPeriods2, afData, afFOS, afTrig) Then
                ' Only afTrig is cleaned, and only afTrig is zero-filled on failure, because it is
                ' the series returned.
                If Not CIndicatorLib.CleanData(afTrig) Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ReDim afTrig(afData.Length - 1)
            End If
            Return afTrig

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStackTrace, False)
        End Try

    End Function

    ''' <summary>
    ''' Gap counter on the current symbol's open, high, low and close. nPeriods, fValue, enuUnits
    ''' and nATRPeriods are forwarded untouched. Unlike the other attributes in this module, this
    ''' one fills its fourth argument with "50,2,3,14" and leaves the class name empty.
    ''' </summary>
    <Editor.CProperty("GAP", "", "Indicator", _
          "50,2,3,14", "", "O,H,L,C", Editor.CProperty.enuLongsShorts.Both)> _
     <Editor.COTLanguageFunctions()> _
     Public Function GapCounter(ByVal nPeriods As Integer, ByVal fValue As Single, ByVal enuUnits As enuPriceUnit, _
            ByVal nATRPeriods As Integer) As Single()

        Dim sNativeStackTrace As String = String.Empty
        Try
            Return GapCounter(SymbolData.ArrOpen(), SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose(), nPeriods, fValue, enuUnits, nATRPeriods)

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStackTrace, False)
        End Try

    End Function

    <Editor.CProperty("GAP", "", "Indicator", _
        "50,2,3,14", "", "O,H,L,C", Editor.CProperty.enuLongsShorts.Both)> _
    <Editor.COTLanguageFunctions()> _
    Public Function GapCounter(ByVal afOpen() As Single, ByVal afHigh() As Single, ByVal afLow() As Single, _
            ByVal afClose() As Single, ByVal nPeriods As Integer, ByVal fValue As Single, ByVal enuUnits As enuPriceUnit, _
            ByVal nATRPeriods As Integer) As Single()

        Dim sNativeStackTrace As String = String.Empty
        Try
            Dim nBegIdx As Integer = 0
            Dim nEndIdx As Integer = afOpen.Length
            ' Both flags are fixed at True and cannot be set from either GapCounter overload. Any
            ' value the routine might write back to them is never read afterwards.
            Dim bBullGap As Boolean = True
            Dim bBearGap As Boolean = True
            Dim afGaps() As Single

            ' The end index, the result length and the fallback all follow afOpen, the first
            ' array, whereas the other wrappers size from high, close or the data series. For
            ' example, 300 opens give 300 zeros out on failure.
            If moIndicators.indGapCounter(nBegIdx, nEndIdx, afOpen, afHigh, afLow, afClose, nPeriods, fValue, enuUnits, nATRPeriods, bBullGap, bBearGap, afGaps) Then
                If Not CIndicatorLib.CleanData(afGaps) Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ReDim afGaps(afOpen.Length - 1)
            End If
            Return afGaps

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStackTrace, False)
        End Try

    End Function

#End Region

End Module
