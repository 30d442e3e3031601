' Exposes chart indicators to the scripting language as functions that return one Single value per
' bar. Most indicators come in pairs: an overload without series arguments pulls the current
' symbol's arrays from SymbolData and forwards them to an overload that takes arrays explicitly.
' That overload calls the matching routine on the shared moIndicators object over the range
' starting at index 0. On success the output goes through CIndicatorLib.CleanData, and if either
' the routine or CleanData reports False, _SetVBAFailure(True) is raised. A failed routine is
' replaced by an all-zero array as long as the input, and native exceptions accepted by
' FilterNativeException are logged instead of thrown.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports DravoNo
Imports DravoNo.modOTError
Imports VTIndi100

Imports DravoNo.CIndicatorLibBase
Partial Public Module _modIndicators

#Region "Beta"
    ''' <summary>
    ''' Provides basic information about a commodity's risk relative to the market.
    ''' </summary>
    ''' <param name="afData">Primary data array.</param>
    ''' <param name="nPeriods">Number of periods for the calculation.</param>
    ''' <param name="sRefSymbol">String to represent the name of a reference symbol.</param>
    ''' <returns>Beta</returns>
    <Editor.CProperty("BETA", "VTIndi100.CBeta", "Indicator", "", "", "", Editor.CProperty.enuLongsShorts.Longs), Editor.COTLanguageFunctions()> Public Function Beta(ByVal afData() As Single, ByVal nPeriods As Integer, ByVal sRefSymbol As String) As Single()
        ' Beta compares afData against the reference symbol's closes, which GetClose(sRefSymbol)
        ' fetches at call time, and passes both series to indBeta along with the period count.
        ' sNAMessage starts empty so the logged text has a defined value even if the filter adds
        ' nothing to it.
        Dim sNAMessage As String = String.Empty
        Try
            ' The range starts at the first bar and the end is the array length, so 250 bars give
            ' start 0 and end 250.
            Const nStartIndex As Integer = 0
            Dim nEndIndex As Integer = afData.Length
            ' The array is left unallocated here. On success, the array returned is whatever
            ' indBeta placed in afResult.
            Dim afResult() As Single
            ' The True test checks the routine's own success report. The reference closes go in as
            ' the second data series, after the primary data.
            If moIndicators.indBeta(nStartIndex, nEndIndex, nPeriods, afData, GetClose(sRefSymbol), afResult) = True Then
                ' CleanData runs on the finished output. A False from it only raises the failure
                ' flag, and the array is still returned to the script as it stands.
                If CIndicatorLib.CleanData(afResult) = False Then
                    _SetVBAFailure(True)
                End If
            Else
                ' A failed calculation still gives the caller one value per bar. ReDim to
                ' afData.Length - 1 creates indices 0 through Length - 1, so 250 input bars give
                ' 250 zeros.
                _SetVBAFailure(True)
                ReDim afResult(afData.Length - 1)
            End If
            Return (afResult)
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNAMessage)
            ' The VB runtime sets Err.Number and Err.Description from the caught exception. The
            ' filter's native details are appended to the managed stack trace after a blank line,
            ' and the final False is passed through to LogError as given.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNAMessage, False)
        End Try
    End Function


#End Region

#Region "Bollinger Band Lower"
    ''' <summary>
    ''' Provides the lower boundary for a pair of average price bands.
    ''' </summary>
    <Editor.CProperty("BOL_LOWER", "VTIndi100.CBollingerBands", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Shorts), Editor.COTLanguageFunctions()> Public Function BollingerBandLower(ByVal nPeriods As Integer, ByVal fDeviations As Single) As Single()
        ' Uses the current symbol's closes as the data series, which matches the C listed in the
        ' attribute. nPeriods and fDeviations pass through unchanged.
        Dim sNAMessage As String = String.Empty
        Try
            ' Overload resolution picks the array version because the first argument is a Single
            ' array. The array version then does all the computing, cleanup and failure flagging.
            Return (BollingerBandLower(SymbolData.ArrClose(), nPeriods, fDeviations))
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNAMessage)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNAMessage, False)
        End Try
    End Function

    ''' <summary>
    ''' Provides the lower boundary for a pair of average price bands.
    ''' </summary>
    <Editor.CProperty("BOL_LOWER", "VTIndi100.CBollingerBands", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Shorts), Editor.COTLanguageFunctions()> Public Function BollingerBandLower(ByVal afData() As Single, ByVal nPeriods As Integer, ByVal fDeviations As Single) As Single()
        Dim sNAMessage As String = String.Empty
        Try
            Const nStartIndex As Integer = 0
            Dim nEndIndex As Integer = afData.Length

            ' indBollingerBands fills all four outputs in one call, but this wrapper keeps only
            ' the lower band. The middle and upper wrappers below repeat the same call to keep
            ' theirs, so asking for all three bands runs the calculation three times.
            Dim afUpper() As Single, afMiddle() As Single, afBandWidth() As Single, afLower() As Single

            ' The argument order differs from indBeta: the data comes before the period count,
            ' followed by the deviation multiplier and then the outputs in the order upper,
            ' middle, band width, lower.
            If moIndicators.indBollingerBands(nStartIndex, nEndIndex, afData, nPeriods, fDeviations, afUpper, afMiddle, afBandWidth, afLower) = True Then
                ' Only the band being returned is cleaned; the other three outputs are discarded
                ' as the routine left them.
                If CIndicatorLib.CleanData(afLower) = False Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' The zero-filled fallback is sized from the input, so 120 closes give 120 zeros
                ' and scripts that index by bar still line up.
                ReDim afLower(afData.Length - 1)
            End If

            Return (afLower)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNAMessage)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNAMessage, False)
        End Try
    End Function

#End Region

#Region "Bollinger Band Middle"

    ''' <summary>
    ''' Provides the middle line for a pair of average price bands.
    ''' </summary>
    <Editor.CProperty("BOL_MIDDLE", "VTIndi100.CBollingerBands", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both), Editor.COTLanguageFunctions()> Public Function BollingerBandMiddle(ByVal nPeriods As Integer, ByVal fDeviations As Single) As Single()
        ' Has the same shape as the lower-band pair, reading closes to match the attribute's C.
        ' fDeviations is passed through because the shared band call requires it.
        Dim sNAMessage As String = String.Empty
        Try
            Return (BollingerBandMiddle(SymbolData.ArrClose(), nPeriods, fDeviations))
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNAMessage)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNAMessage, False)
        End Try
    End Function

    ''' <summary>
    ''' Provides the middle line for a pair of average price bands.
    ''' </summary>
    <Editor.CProperty("BOL_MIDDLE", "VTIndi100.CBollingerBands", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both), Editor.COTLanguageFunctions()> Public Function BollingerBandMiddle(ByVal afData() As Single, ByVal nPeriods As Integer, ByVal fDeviations As Single) As Single()
        Dim sNAMessage As String = String.Empty
        Try
            Const nStartIndex As Integer = 0
            Dim nEndIndex As Integer = afData.Length

            Dim afUpper() As Single, afMiddle() As Single, afBandWidth() As Single, afLower() As Single

            ' This is the identical call made by the lower and upper wrappers; every output except
            ' afMiddle is dropped when the function returns.
            If moIndicators.indBollingerBands(nStartIndex, nEndIndex, afData, nPeriods, fDeviations, afUpper, afMiddle, afBandWidth, afLower) = True Then
                ' Cleanup and failure flagging apply to afMiddle alone, so a problem in another
                ' output has no effect here.
                If CIndicatorLib.CleanData(afMiddle) = False Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' The fallback is an all-zero array with one entry per input bar.
                ReDim afMiddle(afData.Length - 1)
            End If

            Return (afMiddle)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNAMessage)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNAMessage, False)
        End Try
    End Function

#End Region

#Region "Bollinger Band Upper"

    ''' <summary>
    ''' Provides the upper boundary for a pair of average price bands.
    ''' </summary>
    <Editor.CProperty("BOL_UPPER", "VTIndi100.CBollingerBands", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Longs), Editor.COTLanguageFunctions()> Public Function BollingerBandUpper(ByVal nPeriods As Integer, ByVal fDeviations As Single) As Single()
        ' Pulls the closes and forwards both band parameters, just as the lower and middle
        ' variants do.
        Dim sNAMessage As String = String.Empty
        Try
            Return (BollingerBandUpper(SymbolData.ArrClose(), nPeriods, fDeviations))
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNAMessage)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNAMessage, False)
        End Try
    End Function

    ''' <summary>
    ''' Provides the upper boundary for a pair of average price bands.
    ''' </summary>
    <Editor.CProperty("BOL_UPPER", "VTIndi100.CBollingerBands", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Longs), Editor.COTLanguageFunctions()> Public Function BollingerBandUpper(ByVal afData() As Single, ByVal nPeriods As Integer, ByVal fDeviations As Single) As Single()
        Dim sNAMessage As String = String.Empty
        Try
            Const nStartIndex As Integer = 0
            Dim nEndIndex As Integer = afData.Length

            Dim afUpper() As Single, afMiddle() As Single, afBandWidth() As Single, afLower() As Single

            ' The same four-output call as above; only afUpper survives past this function.
            If moIndicators.indBollingerBands(nStartIndex, nEndIndex, afData, nPeriods, fDeviations, afUpper, afMiddle, afBandWidth, afLower) = True Then
                ' Cleaning is limited to the upper band that is returned.
                If CIndicatorLib.CleanData(afUpper) = False Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' On failure, afUpper gets one zero per input bar, so 80 closes give 80 zeros.
                ReDim afUpper(afData.Length - 1)
            End If

            Return (afUpper)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNAMessage)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNAMessage, False)
        End Try
    End Function
#End Region

#Region "Bull Power"
    ''' <summary>
    ''' Provides a comparison of the commodity price to its EMA.
    ''' </summary>
    <Editor.CProperty("BULL", "VTIndi100.CBullPower", "Indicator", "", "", "H,C", Editor.CProperty.enuLongsShorts.Longs), Editor.COTLanguageFunctions()> Public Function BullPower(ByVal nPeriods As Integer) As Single()
        ' Reads the high and close series of the current symbol, matching the H,C in the
        ' attribute, and passes them in that order.
        Dim sNAMessage As String = String.Empty
        Try
            Return (BullPower(SymbolData.ArrHigh(), SymbolData.ArrClose(), nPeriods))
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNAMessage)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNAMessage, False)
        End Try
    End Function

    ''' <summary>
    ''' Provides a comparison of the commodity price to its EMA.
    ''' </summary>
    <Editor.CProperty("BULL", "VTIndi100.CBullPower", "Indicator", "", "", "H,C", Editor.CProperty.enuLongsShorts.Longs), Editor.COTLanguageFunctions()> Public Function BullPower(ByVal afHigh() As Single, ByVal afClose() As Single, ByVal nPeriods As Integer) As Single()
        Dim sNAMessage As String = String.Empty
        Try
            Const nStartIndex As Integer = 0
            ' Both the end index and the fallback size come from afHigh alone, so afClose must
            ' have the same bar count. With 200 highs, the call covers start 0 to end 200.
            Dim nEndIndex As Integer = afHigh.Length
            Dim afResult() As Single
            ' For this routine the period count comes after the data arrays, unlike indBeta.
            ' Argument order must therefore match each routine individually rather than follow a
            ' common pattern.
            If moIndicators.indBullPower(nStartIndex, nEndIndex, afHigh, afClose, nPeriods, afResult) = True Then
                If CIndicatorLib.CleanData(afResult) = False Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' The fallback is sized from afHigh, the same array that fixes the calculation
                ' range.
                ReDim afResult(afHigh.Length - 1)
            End If
            Return (afResult)
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNAMessage)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNAMessage, False)
        End Try
    End Function


#End Region

#Region "Chaikin Money Flow"
    ''' <summary>
    ''' Provides the money flow volume in the given period.
    ''' </summary>
    ''' <param name="nPeriods">Number of periods for the calculation.</param>
    <Editor.CProperty("CHMF", "VTIndi100.CChaikinMoneyFlow", "Indicator", "", "", "H,L,C,V", Editor.CProperty.enuLongsShorts.Longs), Editor.COTLanguageFunctions()> Public Function ChaikinMoneyFlow(ByVal nPeriods As Integer) As Single()
        ' Pulls four series in the order high, low, close, volume. That is the order the array
        ' overload expects and the order of H,L,C,V in the attribute.
        Dim sNAMessage As String = String.Empty
        Try
            Return (ChaikinMoneyFlow(SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose(), SymbolData.ArrVolume(), nPeriods))
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNAMessage)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNAMessage, False)
        End Try
    End Function

    ''' <summary>
    ''' Provides the money flow volume in the given period.
    ''' </summary>
    ''' <param name="nPeriods">Number of periods for the calculation.</param>
    <Editor.CProperty("CHMF", "VTIndi100.CChaikinMoneyFlow", "Indicator", "", "", "H,L,C,V", Editor.CProperty.enuLongsShorts.Longs), Editor.COTLanguageFunctions()> Public Function ChaikinMoneyFlow(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal afVolume() As Single, ByVal nPeriods As Integer) As Single()
        Dim sNAMessage As String = String.Empty
        Try
            Const nStartIndex As Integer = 0
            ' The length is taken from afHigh, so the low, close and volume arrays must line up
            ' with it bar for bar.
            Dim nEndIndex As Integer = afHigh.Length
            Dim afResult() As Single
            ' For this routine nPeriods comes before the four series, which differs from BullPower
            ' and the Bollinger call.
            If moIndicators.indChaikinMoneyFlow(nStartIndex, nEndIndex, nPeriods, afHigh, afLow, afClose, afVolume, afResult) = True Then
                If CIndicatorLib.CleanData(afResult) = False Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' The zero fallback takes its length from afHigh, so 300 bars give 300 zeros.
                ReDim afResult(afHigh.Length - 1)
            End If
            Return (afResult)
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNAMessage)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNAMessage, False)
        End Try
    End Function

#End Region

#Region "Chaikin Osc"
    ''' <summary>
    ''' Provides the difference between each stock's 3 and 10 day averages.
    ''' </summary>
    <Editor.CProperty("CHOSC", "VTIndi100.CChaikinOsc", "Indicator", "", "", "H,L,C,V", Editor.CProperty.enuLongsShorts.Longs), Editor.COTLanguageFunctions()> Public Function ChaikinOscillator() As Single()
        ' Takes no period argument, so scripts cannot choose any averaging lengths. Only the four
        ' price and volume series are supplied.
        Dim sNAMessage As String = String.Empty
        Try
            Return (ChaikinOscillator(SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose(), SymbolData.ArrVolume()))
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNAMessage)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNAMessage, False)
        End Try
    End Function

    ''' <summary>
    ''' Provides the difference between each stock's 3 and 10 day averages.
    ''' </summary>
    <Editor.CProperty("CHOSC", "VTIndi100.CChaikinOsc", "Indicator", "", "", "H,L,C,V", Editor.CProperty.enuLongsShorts.Longs), Editor.COTLanguageFunctions()> Public Function ChaikinOscillator(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal afVolume() As Single) As Single()
        Dim sNAMessage As String = String.Empty
        Try
            Const nStartIndex As Integer = 0
            Dim nEndIndex As Integer = afHigh.Length
            Dim afResult() As Single
            ' No period is passed, so the result depends only on the four series and the range.
            If moIndicators.indChaikinOsc(nStartIndex, nEndIndex, afHigh, afLow, afClose, afVolume, afResult) = True Then
                If CIndicatorLib.CleanData(afResult) = False Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' This fallback follows the same rule as the other wrappers: one zero per bar of
                ' afHigh.
                ReDim afResult(afHigh.Length - 1)
            End If
            Return (afResult)
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNAMessage)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNAMessage, False)
        End Try
    End Function

#End Region

#Region "Chaikin Volatility"
    ''' <summary>
    ''' Provides the seasonal variations of a commodity, with 10 as the average values.
    ''' </summary>
    ''' <param name="nPeriods">Number of periods for the calculation.</param>
    <Editor.CProperty("CHVTY", "VTIndi100.CChaikinVolatility", "Indicator", "", "", "H,L", Editor.CProperty.enuLongsShorts.Longs), Editor.COTLanguageFunctions()> Public Function ChaikinVolatility(ByVal nPeriods As Integer) As Single()
        ' Only the high and low series are needed, matching H,L in the attribute, with the period
        ' count passed through.
        Dim sNAMessage As String = String.Empty
        Try
            Return (ChaikinVolatility(SymbolData.ArrHigh(), SymbolData.ArrLow(), nPeriods))
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNAMessage)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNAMessage, False)
        End Try
    End Function

    ''' <summary>
    ''' Provides the seasonal variations of a commodity, with 10 as the average values.
    ''' </summary>
    ''' <param name="nPeriods">Number of periods for the calculation.</param>
    <Editor.CProperty("CHVTY", "VTIndi100.CChaikinVolatility", "Indicator", "", "", "H,L", Editor.CProperty.enuLongsShorts.Longs), Editor.COTLanguageFunctions()> Public Function ChaikinVolatility(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal nPeriods As Integer) As Single()
        Dim sNAMessage As String = String.Empty
        Try
            Const nStartIndex As Integer = 0
            Dim nEndIndex As Integer = afHigh.Length
            Dim afResult() As Single
            ' Here the period count follows the two series; the output array is the last argument,
            ' as in every routine in this module.
            If moIndicators.indChaikinVolatility(nStartIndex, nEndIndex, afHigh, afLow, nPeriods, afResult) = True Then
                If CIndicatorLib.CleanData(afResult) = False Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' A failed call yields zeros sized from afHigh.
                ReDim afResult(afHigh.Length - 1)
            End If
            Return (afResult)
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNAMessage)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNAMessage, False)
        End Try
    End Function

#End Region

#Region "Chande Momentum Oscillator"
    ''' <summary>
    ''' Provides a measure of the price momentum, showing the percent of up and 
    ''' down changes in price relative to the total change in prices.
    ''' </summary>
    <Editor.CProperty("CMO", "VTIndi100.CChandeMomentum", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Longs), Editor.COTLanguageFunctions()> Public Function ChandeMomentumOscillator(ByVal nPeriods As Integer) As Single()
        ' Feeds the current symbol's closes to the array overload along with nPeriods.
        Dim sNAMessage As String = String.Empty
        Try
            Return (ChandeMomentumOscillator(SymbolData.ArrClose(), nPeriods))
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNAMessage)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNAMessage, False)
        End Try
    End Function

    ''' <summary>
    ''' Provides a measure of the price momentum, showing the percent of up and 
    ''' down changes in price relative to the total change in prices.
    ''' </summary>
    <Editor.CProperty("CMO", "VTIndi100.CChandeMomentum", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Longs), Editor.COTLanguageFunctions()> Public Function ChandeMomentumOscillator(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()
        Dim sNAMessage As String = String.Empty
        Try
            Const nStartIndex As Integer = 0
            ' Unlike the other wrappers in this module, the end index here is the last valid index
            ' rather than the length, so 100 closes give start 0 and end 99. The zero-filled
            ' fallback below still uses the full length.
            Dim nEndIndex As Integer = afData.Length - 1
            Dim afResult() As Single
            ' nPeriods comes before the data array for this routine, the same order indBeta uses.
            If moIndicators.indChandeMomentumOscillator(nStartIndex, nEndIndex, nPeriods, afData, afResult) = True Then
                If CIndicatorLib.CleanData(afResult) = False Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' The fallback has afData.Length entries, independent of the end index passed
                ' above.
                ReDim afResult(afData.Length - 1)
            End If
            Return (afResult)
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNAMessage)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNAMessage, False)
        End Try
    End Function


#End Region

#Region "Choppiness"
    ''' <summary>
    ''' Provides a measure of the market movement that is difficult to 
    ''' forecast, whether or not it is trending.
    ''' </summary>
    <Editor.CProperty("CHP", "VTIndi100.CChoppiness", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Longs), Editor.COTLanguageFunctions()> Public Function Choppiness(ByVal nPeriods As Integer) As Single()
        ' Supplies high, low and close in that order, matching H,L,C in the attribute, plus the
        ' period count.
        Dim sNAMessage As String = String.Empty
        Try
            Return (Choppiness(SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose(), nPeriods))
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNAMessage)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNAMessage, False)
        End Try
    End Function

    ''' <summary>
    ''' Provides a measure of the market movement that is difficult to 
    ''' forecast, whether or not it is trending.
    ''' </summary>
    <Editor.CProperty("CHP", "VTIndi100.CChoppiness", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Longs), Editor.COTLanguageFunctions()> Public Function Choppiness(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nPeriods As Integer) As Single()
        Dim sNAMessage As String = String.Empty
        Try
            Const nStartIndex As Integer = 0
            ' The range end and fallback size both come from afHigh, so the low and close arrays
            ' must be at least as long for the bars to correspond.
            Dim nEndIndex As Integer = afHigh.Length
            Dim afResult() As Single
            ' The three series come first and the period count follows, the same layout indCCI
            ' uses below.
            If moIndicators.indChoppiness(nStartIndex, nEndIndex, afHigh, afLow, afClose, nPeriods, afResult) = True Then
                If CIndicatorLib.CleanData(afResult) = False Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' One zero per high on failure.
                ReDim afResult(afHigh.Length - 1)
            End If
            Return (afResult)
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNAMessage)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNAMessage, False)
        End Try
    End Function


#End Region

#Region "CCI"
    ''' <summary>
    ''' Provides a comparison between the current price and the 
    ''' average price over a given period of time.
    ''' </summary>
    <Editor.CProperty("CCI", "VTIndi100.CCCI", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Longs), Editor.COTLanguageFunctions()> Public Function CommodityChannelIndex(ByVal nPeriods As Integer) As Single()
        ' Reads high, low and close from the current symbol and forwards them with nPeriods to the
        ' array overload.
        Dim sNAMessage As String = String.Empty
        Try
            Return (CommodityChannelIndex(SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose(), nPeriods))
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNAMessage)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNAMessage, False)
        End Try
    End Function

    ''' <summary>
    ''' Provides a comparison between the current price and the 
    ''' average price over a given period of time.
    ''' </summary>
    <Editor.CProperty("CCI", "VTIndi100.CCCI", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Longs), Editor.COTLanguageFunctions()> Public Function CommodityChannelIndex(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nPeriods As Integer) As Single()
        Dim sNAMessage As String = String.Empty
        Try
            Const nStartIndex As Integer = 0
            ' As with the other multi-series wrappers, afHigh alone decides the length, so 150
            ' highs give start 0 and end 150.
            Dim nEndIndex As Integer = afHigh.Length
            Dim afResult() As Single
            ' The argument layout is series then period then output, identical to indChoppiness.
            If moIndicators.indCCI(nStartIndex, nEndIndex, afHigh, afLow, afClose, nPeriods, afResult) = True Then
                If CIndicatorLib.CleanData(afResult) = False Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' The zero fallback keeps the result aligned with the input bars.
                ReDim afResult(afHigh.Length - 1)
            End If
            Return (afResult)
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNAMessage)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNAMessage, False)
        End Try
    End Function

#End Region

#Region "Commodity Selection Index"
    ''' <summary>
    ''' Provides a market timing indicator designed to show which markets 
    ''' best fit the trader's personality.
    ''' </summary>
    <Editor.CProperty("CSI", "VTIndi100.CCommoditySelectionIndex", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Longs), Editor.COTLanguageFunctions()> Public Function CommoditySelectionIndex(ByVal nPeriods As Integer, ByVal fCommission As Single) As Single()
        ' Forwards the current symbol's high, low and close, matching H,L,C in the attribute,
        ' together with nPeriods and fCommission to the array overload of the same name. This
        ' overload does no cleanup or failure flagging of its own.
        Dim sNAMessage As String = String.Empty
        Try
            Return (CommoditySelectionIndex(SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose(), nPeriods, fCommission))
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNAMessage)
            ' Logging matches every other wrapper: if this handler runs, nothing is returned and
            ' the caller gets Nothing.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNAMessage, False)
        End Try
    End Function

#End Region


End Module
