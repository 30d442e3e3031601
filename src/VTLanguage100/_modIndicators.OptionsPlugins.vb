Option Strict Off
Option Explicit On

Imports DravoNo
Imports DravoNo.modIndicators
Imports DravoNo.modUtilities

Imports Editor
Imports Editor.CProperty

Imports System.Collections
Imports System.Collections.Generic
Imports System.Runtime.InteropServices

Imports DravoNo.ReadOnlyDoubleArray
Imports DravoNo.ReadOnlyDateArray

Imports System.Windows.Forms.Application
Imports DravoNo.modColors
Imports DravoNo.PipeMsg

Imports VTUtility100._modAppConstants

Imports VTIndicators100.modTritonUtilities

Imports VTLanguage100.modFormulas
Imports VTLanguage100.modApplicationContext


Imports VTLanguage100.modUserFunctions

Partial Public Module _modIndicators


    '---Property Editor Hack - add functions below to get them in the formula editor function browser
    <CProperty("WT_LH", "VTWaveTrader100.CDevLastHigh", "Plugins", "", "", "", enuLongsShorts.Longs), _
     COTLanguageFunctions()> Function WT_LH(ByVal fSensitivity As Single, _
                                            ByVal nATRPeriods As Integer, _
                                            ByVal nCount As Integer) As Single()

        ' Every function in this module follows one pattern: pack the formula arguments into a
        ' Single array, ask PluginData for the series, and log native failures. sException is
        ' handed to the filter, and the Catch body appends it to the logged stack text.
        Dim sException As String = ""
        ' The When filter runs before the stack unwinds. That is the only point at which
        ' DravoNo.modOTError.GetExceptionPointers still describes the faulting exception, so moving that call
        ' into the Catch body would lose it. If FilterNativeException returns False, the exception
        ' is not caught here and goes on to the caller unlogged.
        Try

            ' The values reach the plugin by position only, with no names. Their order must match
            ' what the plugin reads, so reordering the VB parameters without reordering this array
            ' silently changes what each value means. Integer arguments widen to Single, which
            ' holds whole numbers exactly only up to 16,777,216.
            Return PluginData("WaveTrader Last High", True, New Single() {fSensitivity, nATRPeriods, nCount})

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sException)
            ' VB fills Err from the exception on entering a Catch, so Err.Number and
            ' Err.Description describe ex here. After logging, control falls out of the Function
            ' with no Return, so the caller gets Nothing rather than an array and has to allow for
            ' it.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sException, False)
        End Try

    End Function

    '---Property Editor Hack - add functions below to get them in the formula editor function browser
    <CProperty("WT_LL", "VTWaveTrader100.CDevLastLow", "Plugins", "", "", "", enuLongsShorts.Longs), _
     COTLanguageFunctions()> Function WT_LL(ByVal fSensitivity As Single, _
                                            ByVal nATRPeriods As Integer, _
                                            ByVal nCount As Integer) As Single()

        Dim sException As String = ""
        Try
            ' Same three values in the same order as WT_LH; only the plugin name differs.
            Return PluginData("WaveTrader Last Low", True, New Single() {fSensitivity, nATRPeriods, nCount})

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sException)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sException, False)
        End Try

    End Function
    '---Property Editor Hack - add functions below to get them in the formula editor function browser
    <CProperty("WT_ZZ", "VTWaveTrader100.CWTZigZag", "Plugins", "", "", "", enuLongsShorts.Longs), _
     COTLanguageFunctions()> Function WT_ZZ(ByVal fSensitivity As Single, _
                                            ByVal nATRPeriods As Integer) As Single()

        Dim sException As String = ""
        Try
            ' WT_ZZ takes no count, so the array holds two values rather than three. The
            ' sensitivity stays first, as in WT_LH and WT_LL.
            Return PluginData("WaveTrader ZigZag", True, New Single() {fSensitivity, nATRPeriods})

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sException)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sException, False)
        End Try

    End Function

    '---Property Editor Hack - add functions below to get them in the formula editor function browser
    <CProperty("VFO", "VTVolumeSystemsTwo100.CVolumeFlowOscillator", "Plugins", "", "", "", enuLongsShorts.Longs), _
     COTLanguageFunctions()> Function VFO(ByVal nPeriods As Integer, _
                                          ByVal nSmoothing As Integer) As Single()

        Dim sException As String = ""
        Try
            ' The period count goes first and the smoothing second. Both are Integers widened to
            ' Single.
            Return PluginData("Volume Flow Oscillator", True, New Single() {nPeriods, _
                                                                            nSmoothing})
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sException)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sException, False)
        End Try

    End Function

    '---Property Editor Hack - add functions below to get them in the formula editor function browser
    <CProperty("VHI", "VTVolumeSystemsTwo100.CVolumeHeatIndicator", "Plugins", "", "", "", enuLongsShorts.Longs), _
     COTLanguageFunctions()> Function VHI(ByVal nPeriods As Integer, _
                                          ByVal nSmoothing As Integer, _
                                          ByVal fBandwidth As Single) As Single()

        Dim sException As String = ""
        Try
            ' The plugin receives four values although the formula takes three. The fourth is
            ' always 0 and cannot be set from a formula.
            Return PluginData("Volume Heat Indicator", True, New Single() {nPeriods, _
                                                                           nSmoothing, _
                                                                           fBandwidth, _
                                                                           0})
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sException)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sException, False)
        End Try

    End Function

    '---Property Editor Hack - add functions below to get them in the formula editor function browser
    <CProperty("VWMA", "VTVolumeSystemsTwo100.CVolWeightedMA", "Plugins", "", "", "", enuLongsShorts.Longs), _
     COTLanguageFunctions()> Function VWMA(ByVal nPeriods As Integer) As Single()

        Dim sException As String = ""
        Try
            ' The plugin gets a one-element array holding only the period count.
            Return PluginData("Volume Weighted Moving Average", True, New Single() {nPeriods})

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sException)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sException, False)
        End Try

    End Function

    '---Property Editor Hack - add functions below to get them in the formula editor function browser
    <CProperty("VWMACD", "VTVolumeSystemsTwo100.CVolWeightedMACD", "Plugins", "", "", "", enuLongsShorts.Longs), _
     COTLanguageFunctions()> Function VWMACD(ByVal nShortPeriods As Integer, _
                                              ByVal nLongPeriods As Integer) As Single()

        Dim sException As String = ""
        Try
            ' The short and long periods are not compared or checked here. They reach the plugin
            ' in this order exactly as the formula supplied them.
            Return PluginData("Volume Weighted MACD", True, New Single() {nShortPeriods, _
                                                                          nLongPeriods})
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sException)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sException, False)
        End Try

    End Function

    '---Property Editor Hack - add functions below to get them in the formula editor function browser
    <CProperty("G_CBL", "VTGuppyTwo100.CGuppyCBL", "Plugins", "", "", "", enuLongsShorts.Longs), _
     COTLanguageFunctions()> Function GuppyCBL(ByVal nCount As Integer) As Single()

        Dim sException As String = ""
        Try
            ' The name in the CProperty attribute is G_CBL while the VB function is GuppyCBL. The
            ' two are set separately, so renaming one does not rename the other.
            Return PluginData("Guppy CBL", True, New Single() {nCount})

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sException)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sException, False)
        End Try

    End Function

    '---Property Editor Hack - add functions below to get them in the formula editor function browser
    <CProperty("CALLVAL", "VTOptionSupportTwo100.CCallValue", "Plugins", "", "Call Value", "", enuLongsShorts.Longs), _
     COTLanguageFunctions()> Function CallValue(ByVal bInTheMoney As Boolean, _
                                                ByVal nStrike As Integer, _
                                                ByVal nExpiration As Integer, _
                                                ByVal nRoll As Integer) As Single()

        Dim sException As String = ""
        Try
            ' CInt(True) is -1 in VB and CInt(False) is 0, so the plugin sees -1.0 or 0.0 for the
            ' in-the-money flag, never 1.0. Whole strike and expiration values above 16,777,216
            ' lose precision once stored as Single; for example 16,777,217 arrives as 16,777,216.
            Return PluginData("Call Value", True, New Single() {CInt(bInTheMoney), _
                                                                  nStrike, _
                                                                  nExpiration, _
                                                                  nRoll})
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sException)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sException, False)
        End Try

    End Function

    '---Property Editor Hack - add functions below to get them in the formula editor function browser
    <CProperty("PUTTH", "VTOptionSupportTwo100.CTheoreticalPut", "Plugins", "", "Theoretical Put", "", enuLongsShorts.Longs), _
     COTLanguageFunctions()> Function TheoreticalPut(ByVal nDaysToExpiration As Integer) As Single()

        Dim sException As String = ""
        Try
            ' The day count is the only value passed. Its sign and range are not checked here.
            Return PluginData("Theoretical Put", True, New Single() {nDaysToExpiration})

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sException)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sException, False)
        End Try

    End Function

    '---Property Editor Hack - add functions below to get them in the formula editor function browser
    <CProperty("CALLTH", "VTOptionSupportTwo100.CTheoreticalCall", "Plugins", "", "Theoretical Call", "", enuLongsShorts.Longs), _
     COTLanguageFunctions()> Function TheoreticalCall(ByVal nDaysToExpiration As Integer) As Single()

        Dim sException As String = ""
        Try
            ' Same single-value layout as TheoreticalPut; only the plugin name differs.
            Return PluginData("Theoretical Call", True, New Single() {nDaysToExpiration})

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sException)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sException, False)
        End Try

    End Function

    '---Property Editor Hack - add functions below to get them in the formula editor function browser
    <CProperty("PUTVAL", "VTOptionSupportTwo100.CPutValue", "Plugins", "", "Put Value", "", enuLongsShorts.Longs), _
     COTLanguageFunctions()> Function PutValue(ByVal bInTheMoney As Boolean, _
                                               ByVal nStrike As Integer, _
                                               ByVal nExpiration As Integer, _
                                               ByVal nRoll As Integer) As Single()

        Dim sException As String = ""
        Try
            ' The flag is encoded the same way as in CallValue, so True arrives as -1.0.
            Return PluginData("Put Value", True, New Single() {CInt(bInTheMoney), _
                                                               nStrike, _
                                                               nExpiration, _
                                                               nRoll})
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sException)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sException, False)
        End Try

    End Function

    '---Property Editor Hack - add functions below to get them in the formula editor function browser
    <CProperty("IMPVOL", "VTOptionSupportTwo100.CImpliedVolatility", "Plugins", "", "Implied Volatility", "", enuLongsShorts.Longs), _
     COTLanguageFunctions()> Function ImpliedVolatility() As Single()

        Dim sException As String = ""
        Try
            ' No parameter array is passed, so this call relies on PluginData accepting the
            ' two-argument form. The plugin gets no settings from the formula. The other
            ' option-data functions below follow the same form.
            Return PluginData("Implied Volatility", True)

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sException)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sException, False)
        End Try

    End Function

    '---Property Editor Hack - add functions below to get them in the formula editor function browser
    <CProperty("HISTVOL", "VTOptionSupportTwo100.CHistoricalVolatility", "Plugins", "", "Historical Volatility", "", enuLongsShorts.Longs), _
     COTLanguageFunctions()> Function HistoricalVolatility() As Single()

        Dim sException As String = ""
        Try
            Return PluginData("Historical Volatility", True)

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sException)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sException, False)
        End Try

    End Function

    '---Property Editor Hack - add functions below to get them in the formula editor function browser
    <CProperty("CALLV", "VTOptionSupportTwo100.CCallVolume", "Plugins", "", "Call Volume", "", enuLongsShorts.Longs), _
     COTLanguageFunctions()> Function CallVolume() As Single()

        Dim sException As String = ""
        Try
            Return PluginData("Call Volume", True)

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sException)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sException, False)
        End Try

    End Function

    '---Property Editor Hack - add functions below to get them in the formula editor function browser
    <CProperty("PUTV", "VTOptionSupportTwo100.CPutVolume", "Plugins", "", "Put Volume", "", enuLongsShorts.Longs), _
     COTLanguageFunctions()> Function PutVolume() As Single()

        Dim sException As String = ""
        Try
            Return PluginData("Put Volume", True)

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sException)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sException, False)
        End Try

    End Function

    '---Property Editor Hack - add functions below to get them in the formula editor function browser
    <CProperty("CALLOI", "VTOptionSupportTwo100.CCallOI", "Plugins", "", "Call Open Interest", "", enuLongsShorts.Longs), _
     COTLanguageFunctions()> Function CallOpenInterest() As Single()

        Dim sException As String = ""
        Try
            Return PluginData("Call Open Interest", True)
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sException)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sException, False)
        End Try

    End Function

    '---Property Editor Hack - add functions below to get them in the formula editor function browser
    <CProperty("PUTOI", "VTOptionSupportTwo100.CPutOI", "Plugins", "", "Put Open Interest", "", enuLongsShorts.Longs), _
     COTLanguageFunctions()> Function PutOpenInterest() As Single()

        Dim sException As String = ""
        Try
            Return PluginData("Put Open Interest", True)

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sException)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sException, False)
        End Try

    End Function

    '---Property Editor Hack - add functions below to get them in the formula editor function browser
    <CProperty("PCRATIO", "VTOptionSupportTwo100.CPutCallRatio", "Plugins", "", "Put Call Ratio", "", enuLongsShorts.Longs), _
     COTLanguageFunctions()> Function PutCallRatio() As Single()

        Dim sException As String = ""
        Try
            Return PluginData("Put Call Ratio", True)
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sException)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sException, False)
        End Try

    End Function

    '---Property Editor Hack - add functions below to get them in the formula editor function browser
    <CProperty("AADX", "VTAdvancedCycleTrader100.CAdaptADX", "Plugins", "", "", "", enuLongsShorts.Longs), _
     COTLanguageFunctions()> Function AADX(ByVal nMinPeriods As Integer, _
                                            ByVal nMaxPeriods As Integer) As Single()

        Dim sException As String = ""
        Try
            ' Nothing here checks that nMinPeriods is at most nMaxPeriods, or that either is
            ' positive. A swapped or zero pair reaches the plugin exactly as given.
            Return PluginData("Adaptive ADX", True, New Single() {nMinPeriods, _
                                                                  nMaxPeriods})

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sException)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sException, False)
        End Try

    End Function

    '---Property Editor Hack - add functions below to get them in the formula editor function browser
    <CProperty("ABOL_Upper", "VTAdvancedCycleTrader100.CAdaptBollingerBands", "Plugins", "", "", "", enuLongsShorts.Longs), _
     COTLanguageFunctions()> Function ABOL_Upper(ByVal nMinPeriods As Integer, _
                                                 ByVal nMaxPeriods As Integer, _
                                                 ByVal fDeviation As Single) As Single()

        Dim sException As String = ""
        Try
            ' ABOL_Upper and ABOL_Lower call the same plugin with the same three values. The True
            ' here versus the False in ABOL_Lower is the only difference between them.
            Return PluginData("Adaptive Bollinger Bands", True, New Single() {nMinPeriods, _
                                                                              nMaxPeriods, _
                                                                              fDeviation})
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sException)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sException, False)
        End Try

    End Function

    '---Property Editor Hack - add functions below to get them in the formula editor function browser
    <CProperty("ABOL_Lower", "VTAdvancedCycleTrader100.CAdaptBollingerBands", "Plugins", "", "", "", enuLongsShorts.Longs), _
     COTLanguageFunctions()> Function ABOL_Lower(ByVal nMinPeriods As Integer, _
                                                 ByVal nMaxPeriods As Integer, _
                                                 ByVal fDeviation As Single) As Single()

        Dim sException As String = ""
        Try
            ' False is what separates this from ABOL_Upper, so keep the two argument arrays in
            ' step when changing either one.
            Return PluginData("Adaptive Bollinger Bands", False, New Single() {nMinPeriods, _
                                                                               nMaxPeriods, _
                                                                               fDeviation})
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sException)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sException, False)
        End Try

    End Function

    '---Property Editor Hack - add functions below to get them in the formula editor function browser
    <CProperty("ACCI", "VTAdvancedCycleTrader100.CAdaptCCI", "Plugins", "", "", "", enuLongsShorts.Longs), _
     COTLanguageFunctions()> Function ACCI(ByVal nMinPeriods As Integer, _
                                            ByVal nMaxPeriods As Integer) As Single()

        Dim sException As String = ""
        Try
            ' Same two leading values as AADX, with the same lack of checks on their order.
            Return PluginData("Adaptive CCI", True, New Single() {nMinPeriods, _
                                                                  nMaxPeriods})
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sException)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sException, False)
        End Try

    End Function

    '---Property Editor Hack - add functions below to get them in the formula editor function browser
    <CProperty("ARSI", "VTAdvancedCycleTrader100.CAdaptRelStrengthIndex", "Plugins", "", "", "", enuLongsShorts.Longs), _
     COTLanguageFunctions()> Function ARSI(ByVal nMinPeriods As Integer, _
                                           ByVal nMaxPeriods As Integer) As Single()

        Dim sException As String = ""
        Try
            ' Same two leading values as AADX and ACCI.
            Return PluginData("Adaptive RSI", True, New Single() {nMinPeriods, _
                                                                  nMaxPeriods})
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sException)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sException, False)
        End Try

    End Function

    '---Property Editor Hack - add functions below to get them in the formula editor function browser
    <CProperty("MMI", "VTAdvancedCycleTrader100.CMarketMode", "Plugins", "", "", "", enuLongsShorts.Longs), _
     COTLanguageFunctions()> Function MMI(ByVal nMinPeriods As Integer, _
                                          ByVal nMaxPeriods As Integer, _
                                          ByVal fTrendLevel As Single, _
                                          ByVal nSmoothing As Integer) As Single()


        Dim sException As String = ""
        ' MMI shares the first two values with the other adaptive functions. fTrendLevel, the only
        ' fractional value, comes third and nSmoothing last, so the array holds four values.
        Try
            'Adaptive ADX, Adaptive Bollinger Bands, Adaptive CCI
            'Adaptive RSI, Market Mode

            Return PluginData("Market Mode", True, New Single() {nMinPeriods, _
                                                                 nMaxPeriods, _
                                                                 fTrendLevel, _
                                                                 nSmoothing})
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sException)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sException, False)
        End Try

    End Function



End Module
