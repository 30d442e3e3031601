' Exposes the money flow index, several moving-average variants, adaptive and envelope averages,
' and the negative volume index to the scripting language as functions that return one Single per
' bar. Each indicator has two overloads: one reads the current symbol's arrays from SymbolData and
' forwards them, and the other takes arrays and calls the matching moIndicators routine with a
' range from 0 to the input length, then runs CIndicatorLib.CleanData over the output. When the
' routine returns False, the function calls _SetVBAFailure(True) and returns a zero-filled array
' as long as the input. A False from CleanData also sets the failure flag, but the computed array
' is still returned. MovingAverage selects one of the typed overloads from a one-letter code, and
' exceptions go through FilterNativeException before they are logged.
Option Explicit On

Imports System
Imports System.Runtime.InteropServices
Imports System.Diagnostics
Imports VTIndi100
Imports DravoNo
Imports Editor

Partial Public Module _modIndicators

#Region "Method Overloads"

#Region "Money Flow Index"

#Region "Access using acurrent symbol's data"

    ''' <summary>
    ''' Current-symbol form that uses the high, low, close and volume series; the result length
    ''' comes from the array overload it forwards to.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("MFI", "VTIndi100.CMoneyFlowIndex", "Indicator", "", "", "H,L,C,V", CProperty.enuLongsShorts.Both)> _
    Public Function MoneyFlowIndex(ByVal nPeriods As Integer) As Single()


        ' Starts empty and is handed to FilterNativeException; whatever text it holds when the
        ' Catch runs is appended to the logged stack under the native-exception heading.
        Dim sCallStack As String = String.Empty

        Try
            ' Assigning to the function name sets the return value. If an exception is caught,
            ' this assignment never completes, so the caller receives Nothing instead of an array.
            MoneyFlowIndex = MoneyFlowIndex(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, SymbolData.ArrVolume, nPeriods)
        Catch exc As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sCallStack)
            ' The Visual Basic runtime fills Err.Number and Err.Description from the caught
            ' exception, so the log gets the legacy error fields as well as the managed stack
            ' trace. Exceptions the filter rejects are not caught here and propagate to the
            ' caller.
            modOTError.LogError( _
             exc, _
             Err.Number, _
             Err.Description, _
             exc.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sCallStack, _
             False)
        End Try

    End Function

#End Region

#Region "Must input data"

    ''' <summary>
    ''' Computes the money flow index from four parallel series. Only afHigh's length is read, both
    ''' for the library range and for the fallback array. afLow, afClose and afVolume are passed
    ''' through with no length check here and are expected to line up bar for bar with afHigh.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("MFI", "VTIndi100.CMoneyFlowIndex", "Indicator", "", "", "H,L,C,V", CProperty.enuLongsShorts.Both)> _
    Public Function MoneyFlowIndex(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal afVolume() As Single, ByVal nPeriods As Integer) As Single()


        Dim sCallStack As String = String.Empty

        Try
            ' Not allocated here; it is expected to come back filled from the library call, and
            ' the failure branch allocates it explicitly.
            Dim fResult() As Single
            Dim nLowerBound As Integer = 0
            ' The upper bound is the array length itself, not the last index; for 250 bars the
            ' library receives 0 and 250.
            Dim nUpperBound As Integer = afHigh.Length
            ' True means the output array is used as returned; False sends control to the
            ' zero-filled fallback below.
            If moIndicators.indMoneyFlowIndex(nLowerBound, nUpperBound, afHigh, afLow, afClose, afVolume, nPeriods, fResult) Then
                ' CleanData runs over the whole result. If it reports False, the failure flag is
                ' raised but the library's array is still returned.
                If Not CIndicatorLib.CleanData(fResult) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' ReDim with last index afHigh.Length - 1 yields afHigh.Length zeros; for example,
                ' 250 input bars give indices 0 to 249, all 0. For an empty input the bound is -1,
                ' which produces a zero-length array instead of an error.
                ReDim fResult(afHigh.Length - 1)
            End If
            ' Both the success and fallback paths reach this assignment, so outside the Catch the
            ' result is never Nothing.
            MoneyFlowIndex = fResult
        Catch exc As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sCallStack)
            modOTError.LogError( _
             exc, _
             Err.Number, _
             Err.Description, _
             exc.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sCallStack, _
             False)
        End Try

    End Function

#End Region

#End Region

#Region "Moving Average"

#Region "Access using acurrent symbol's data"

    ''' <summary>
    ''' Current-symbol form over closing prices; sType is the same letter code the array overload
    ''' accepts. The attribute's fourth argument is the quoted text "S", the letter that the
    ''' dispatcher maps to the simple average.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("MOV", "VTIndi100.CSimpleMovAvg", "Indicator", """S""", "", "C", CProperty.enuLongsShorts.Both)> _
    Public Function MovingAverage(ByVal nPeriods As Integer, ByVal sType As String) As Single()


        Dim sCallStack As String = String.Empty

        Try
            ' Any failure inside the typed overload is already flagged and padded there, so this
            ' wrapper only adds the outer exception handling.
            MovingAverage = MovingAverage(SymbolData.ArrClose, nPeriods, sType)
        Catch exc As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sCallStack)
            modOTError.LogError( _
             exc, _
             Err.Number, _
             Err.Description, _
             exc.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sCallStack, _
             False)
        End Try

    End Function

#End Region

#Region "Must input data"

    ''' <summary>
    ''' Selects the averaging method from sType: E exponential, S simple, T triangular, W weighted,
    ''' Z zero-lag exponential, in either case. Each letter branch calls the typed array overload,
    ''' which handles its own library failure, so no result is checked here.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("MOV", "VTIndi100.CSimpleMovAvg", "Indicator", """S""", "", "C", CProperty.enuLongsShorts.Both)> _
    Public Function MovingAverage(ByVal afData() As Single, ByVal nPeriods As Integer, ByVal sType As String) As Single()


        Dim sCallStack As String = String.Empty

        Try
            ' The whole string is compared, so "EMA" or "S " matches no letter and falls to Case
            ' Else. A Nothing sType compares equal only to the empty string, so it also lands in
            ' Case Else.
            Select Case sType
                Case "E", "e"
                    MovingAverage = MovingAverageExponential(afData, nPeriods)
                Case "S", "s"
                    MovingAverage = MovingAverageSimple(afData, nPeriods)
                Case "T", "t"
                    MovingAverage = MovingAverageTriangular(afData, nPeriods)
                Case "W", "w"
                    MovingAverage = MovingAverageWeighted(afData, nPeriods)
                Case "Z", "z"
                    MovingAverage = MovingAverageZeroLagExponential(afData, nPeriods)
                Case Else
                    ' Unknown codes raise the failure flag and return zeros as long as afData, the
                    ' same shape the typed overloads return when their library call fails.
                    _SetVBAFailure(True)
                    ' If afData is Nothing, reading Length throws here after _SetVBAFailure has
                    ' already run.
                    Dim fResults(afData.Length - 1) As Single
                    MovingAverage = fResults
            End Select
        Catch exc As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sCallStack)
            modOTError.LogError( _
             exc, _
             Err.Number, _
             Err.Description, _
             exc.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sCallStack, _
             False)
        End Try

    End Function

#End Region

#End Region

#Region "Moving Average Adaptive"

#Region "Access using acurrent symbol's data"

    ''' <summary>
    ''' Current-symbol form over closes; this signature takes the efficiency, fast and slow period
    ''' counts in that order.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("AMA", "", "Indicator", "14, 14, 14", "", "C", CProperty.enuLongsShorts.Both)> _
    Public Function MovingAverageAdaptive(ByVal nEffPeriods As Integer, ByVal nFastPeriods As Integer, ByVal nSlowPeriods As Integer) As Single()


        Dim sCallStack As String = String.Empty

        Try
            ' The three period arguments are forwarded unchanged; the reordering for the library
            ' happens in the array overload.
            MovingAverageAdaptive = MovingAverageAdaptive(SymbolData.ArrClose, nEffPeriods, nFastPeriods, nSlowPeriods)
        Catch exc As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sCallStack)
            modOTError.LogError( _
             exc, _
             Err.Number, _
             Err.Description, _
             exc.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sCallStack, _
             False)
        End Try

    End Function

#End Region

#Region "Must input data"

    ''' <summary>
    ''' Adaptive moving average over afData, driven by separate efficiency, fast and slow period
    ''' counts.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("AMA", "", "Indicator", "14, 14, 14", "", "C", CProperty.enuLongsShorts.Both)> _
    Public Function MovingAverageAdaptive(ByVal afData() As Single, ByVal nEffPeriods As Integer, ByVal nFastPeriods As Integer, ByVal nSlowPeriods As Integer) As Single()


        Dim sCallStack As String = String.Empty

        Try
            Dim fResult() As Single
            Dim nLowerBound As Integer = 0
            Dim nUpperBound As Integer = afData.Length
            ' The library takes the periods as fast, slow, efficiency, which is not this
            ' function's parameter order, so keep the mapping when editing either signature. With
            ' the attribute default of 14, 14, 14 the order makes no difference, but a call with
            ' (data, 10, 2, 30) passes 2, 30, 10.
            If moIndicators.indMovingAverageAdaptive(nLowerBound, nUpperBound, afData, nFastPeriods, _
                nSlowPeriods, nEffPeriods, fResult) Then
                If Not CIndicatorLib.CleanData(fResult) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' The fallback is sized from the single input series, so the result still has one
                ' element per input bar.
                ReDim fResult(afData.Length - 1)
            End If
            MovingAverageAdaptive = fResult
        Catch exc As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sCallStack)
            modOTError.LogError( _
             exc, _
             Err.Number, _
             Err.Description, _
             exc.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sCallStack, _
             False)
        End Try

    End Function

#End Region

#End Region

#Region "Moving Average Envelope"

#Region "Lower Envelope"
#Region "Access using acurrent symbol's data"

    ''' <summary>
    ''' Current-symbol form of the lower band, built from the high and low series instead of closes.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("ENV_LOWER", "", "Indicator", "9,1,1,0", "", "H,L", CProperty.enuLongsShorts.Shorts)> _
    Public Function MovingAverageEnvelopeLower( _
     ByVal nPeriods As Integer, _
     ByVal nOffset As Integer, ByVal fPctAbove As Single, ByVal fPctBelow As Single) _
     As Single()


        Dim sCallStack As String = String.Empty

        Try
            ' Forwards all four envelope parameters unchanged; the array overload discards the
            ' upper band.
            MovingAverageEnvelopeLower = MovingAverageEnvelopeLower( _
             SymbolData.ArrHigh, SymbolData.ArrLow, _
             nPeriods, nOffset, fPctAbove, fPctBelow)
        Catch exc As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sCallStack)
            modOTError.LogError( _
             exc, _
             Err.Number, _
             Err.Description, _
             exc.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sCallStack, _
             False)
        End Try

    End Function

#End Region

#Region "Must input data"

    ''' <summary>
    ''' Returns only the lower band of the envelope that the library computes from afHigh and afLow
    ''' with the given periods, offset and percentages.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("ENV_LOWER", "", "Indicator", "9,1,1,0", "", "H,L", CProperty.enuLongsShorts.Shorts)> _
    Public Function MovingAverageEnvelopeLower( _
     ByVal afHigh() As Single, ByVal afLow() As Single, _
     ByVal nPeriods As Integer, _
     ByVal nOffset As Integer, ByVal fPctAbove As Single, ByVal fPctBelow As Single) _
     As Single()


        Dim sCallStack As String = String.Empty

        Try

            ' The library fills both bands, so both output variables must be supplied even though
            ' this function keeps only fLow and discards fHigh.
            Dim fHigh() As Single
            Dim fLow() As Single

            Dim nLowerBound As Integer = 0
            Dim nUpperBound As Integer = afHigh.Length
            ' MovingAverageEnvelopeUpper makes this same library call, so a script that asks for
            ' both bands runs the envelope computation twice on the same data.
            If moIndicators.indMovingAverageEnvelope(nLowerBound, nUpperBound, afHigh, afLow, _
                nPeriods, nOffset, fPctAbove, fPctBelow, fHigh, fLow) Then
                ' CleanData is applied only to the band that is returned.
                If Not CIndicatorLib.CleanData(fLow) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' The fallback is sized from afHigh, not afLow; for 100 high values and 90 low
                ' values the zero array has 100 elements.
                ReDim fLow(afHigh.Length - 1)
            End If
            MovingAverageEnvelopeLower = fLow
        Catch exc As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sCallStack)
            modOTError.LogError( _
             exc, _
             Err.Number, _
             Err.Description, _
             exc.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sCallStack, _
             False)
        End Try

    End Function

#End Region
#End Region

#Region "Upper Envelope"
#Region "Access using acurrent symbol's data"

    ''' <summary>
    ''' Current-symbol form of the upper band; it forwards the same high and low series and
    ''' parameters as the lower-band form.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("ENV_UPPER", "", "Indicator", "9,1,1,0", "", "H,L", CProperty.enuLongsShorts.Both)> _
    Public Function MovingAverageEnvelopeUpper( _
     ByVal nPeriods As Integer, _
     ByVal nOffset As Integer, ByVal fPctAbove As Single, ByVal fPctBelow As Single) _
     As Single()


        Dim sCallStack As String = String.Empty

        Try
            MovingAverageEnvelopeUpper = MovingAverageEnvelopeUpper( _
             SymbolData.ArrHigh, SymbolData.ArrLow, _
             nPeriods, nOffset, fPctAbove, fPctBelow)
        Catch exc As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sCallStack)
            modOTError.LogError( _
             exc, _
             Err.Number, _
             Err.Description, _
             exc.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sCallStack, _
             False)
        End Try

    End Function

#End Region

#Region "Must input data"

    ''' <summary>
    ''' Mirrors MovingAverageEnvelopeLower but keeps fHigh instead of fLow. Make any change to the
    ''' library call or its arguments in both functions, so the two bands stay computed from
    ''' matching inputs.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("ENV_UPPER", "", "Indicator", "9,1,1,0", "", "H,L", CProperty.enuLongsShorts.Both)> _
    Public Function MovingAverageEnvelopeUpper( _
     ByVal afHigh() As Single, ByVal afLow() As Single, _
     ByVal nPeriods As Integer, _
     ByVal nOffset As Integer, ByVal fPctAbove As Single, ByVal fPctBelow As Single) _
     As Single()


        Dim sCallStack As String = String.Empty

        Try

            Dim fHigh() As Single
            Dim fLow() As Single

            Dim nLowerBound As Integer = 0
            Dim nUpperBound As Integer = afHigh.Length
            If moIndicators.indMovingAverageEnvelope(nLowerBound, nUpperBound, afHigh, afLow, _
                nPeriods, nOffset, fPctAbove, fPctBelow, fHigh, fLow) Then
                ' Here CleanData checks fHigh, and the unused fLow is left as the library produced
                ' it.
                If Not CIndicatorLib.CleanData(fHigh) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Sized from afHigh as in the lower-band form, so both bands have the same length
                ' when the library call fails.
                ReDim fHigh(afHigh.Length - 1)
            End If
            MovingAverageEnvelopeUpper = fHigh
        Catch exc As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sCallStack)
            modOTError.LogError( _
             exc, _
             Err.Number, _
             Err.Description, _
             exc.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sCallStack, _
             False)
        End Try

    End Function

#End Region
#End Region

#End Region

#Region "Moving Average Exponential"

#Region "Access using acurrent symbol's data"

    ''' <summary>
    ''' Current-symbol exponential average over closing prices.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("EMA", "VTIndi100.CExpMovAvg", "Indicator", "", "", "C", CProperty.enuLongsShorts.Both)> _
    Public Function MovingAverageExponential(ByVal nPeriods As Integer) As Single()


        Dim sCallStack As String = String.Empty

        Try
            MovingAverageExponential = MovingAverageExponential(SymbolData.ArrClose, nPeriods)
        Catch exc As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sCallStack)
            modOTError.LogError( _
             exc, _
             Err.Number, _
             Err.Description, _
             exc.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sCallStack, _
             False)
        End Try

    End Function

#End Region

#Region "Must input data"

    ''' <summary>
    ''' Exponential moving average over afData. The input length sets both the library range and the
    ''' length of the zero fallback.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("EMA", "VTIndi100.CExpMovAvg", "Indicator", "", "", "C", CProperty.enuLongsShorts.Both)> _
    Public Function MovingAverageExponential(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()


        Dim sCallStack As String = String.Empty

        Try
            Dim fResult() As Single
            Dim nLowerBound As Integer = 0
            Dim nUpperBound As Integer = afData.Length
            ' MovingAverage also reaches this call for codes "E" and "e", so a failure there is
            ' flagged here rather than in the dispatcher.
            If moIndicators.indExpMovAvg(nLowerBound, nUpperBound, afData, nPeriods, fResult) Then
                If Not CIndicatorLib.CleanData(fResult) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ReDim fResult(afData.Length - 1)
            End If
            MovingAverageExponential = fResult
        Catch exc As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sCallStack)
            modOTError.LogError( _
             exc, _
             Err.Number, _
             Err.Description, _
             exc.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sCallStack, _
             False)
        End Try

    End Function

#End Region

#End Region

#Region "Moving Average Simple"

#Region "Access using acurrent symbol's data"

    ''' <summary>
    ''' Current-symbol simple average over closing prices.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("SMA", "VTIndi100.CSimpleMovAvg", "Indicator", "", "", "C", CProperty.enuLongsShorts.Both)> _
    Public Function MovingAverageSimple(ByVal nPeriods As Integer) As Single()


        Dim sCallStack As String = String.Empty

        Try
            MovingAverageSimple = MovingAverageSimple(SymbolData.ArrClose, nPeriods)
        Catch exc As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sCallStack)
            modOTError.LogError( _
             exc, _
             Err.Number, _
             Err.Description, _
             exc.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sCallStack, _
             False)
        End Try

    End Function

#End Region

#Region "Must input data"

    ''' <summary>
    ''' Simple moving average over afData; MovingAverage routes "S" and "s" here.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("SMA", "VTIndi100.CSimpleMovAvg", "Indicator", "", "", "C", CProperty.enuLongsShorts.Both)> _
    Public Function MovingAverageSimple(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()


        Dim sCallStack As String = String.Empty

        Try
            Dim fResult() As Single
            Dim nLowerBound As Integer = 0
            Dim nUpperBound As Integer = afData.Length
            ' For an empty afData the library receives bounds 0 and 0. If it returns False, the
            ' fallback ReDim to index -1 returns an empty array.
            If moIndicators.indSimpleMovAvg(nLowerBound, nUpperBound, afData, nPeriods, fResult) Then
                If Not CIndicatorLib.CleanData(fResult) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ReDim fResult(afData.Length - 1)
            End If
            MovingAverageSimple = fResult
        Catch exc As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sCallStack)
            modOTError.LogError( _
             exc, _
             Err.Number, _
             Err.Description, _
             exc.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sCallStack, _
             False)
        End Try

    End Function

#End Region

#End Region

#Region "Moving Average Triangular"

#Region "Access using acurrent symbol's data"

    ''' <summary>
    ''' Current-symbol triangular average over closing prices.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("TMA", "VTIndi100.CTriangularMovingAverage", "Indicator", "", "", "C", CProperty.enuLongsShorts.Both)> _
    Public Function MovingAverageTriangular(ByVal nPeriods As Integer) As Single()


        Dim sCallStack As String = String.Empty

        Try
            MovingAverageTriangular = MovingAverageTriangular(SymbolData.ArrClose, nPeriods)
        Catch exc As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sCallStack)
            modOTError.LogError( _
             exc, _
             Err.Number, _
             Err.Description, _
             exc.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sCallStack, _
             False)
        End Try

    End Function

#End Region

#Region "Must input data"

    ''' <summary>
    ''' Triangular moving average over afData, reached from MovingAverage for "T" and "t".
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("TMA", "VTIndi100.CTriangularMovingAverage", "Indicator", "", "", "C", CProperty.enuLongsShorts.Both)> _
    Public Function MovingAverageTriangular(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()


        Dim sCallStack As String = String.Empty

        Try
            Dim fResults() As Single
            Dim nLowerBound As Integer = 0
            Dim nUpperBound As Integer = afData.Length
            ' The output variable here is fResults. The success check, CleanData step and zero
            ' fallback follow the same sequence as the other single-series overloads.
            If moIndicators.indTriangularMovingAverage(nLowerBound, nUpperBound, afData, _
                         nPeriods, fResults) Then
                If Not CIndicatorLib.CleanData(fResults) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ReDim fResults(afData.Length - 1)
            End If
            MovingAverageTriangular = fResults
        Catch exc As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sCallStack)
            modOTError.LogError( _
             exc, _
             Err.Number, _
             Err.Description, _
             exc.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sCallStack, _
             False)
        End Try

    End Function

#End Region

#End Region

#Region "Moving Average Weighted"

#Region "Access using acurrent symbol's data"

    ''' <summary>
    ''' Current-symbol weighted average over closing prices.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("WMA", "VTIndi100.CWeightedMovAvg", "Indicator", "", "", "C", CProperty.enuLongsShorts.Both)> _
    Public Function MovingAverageWeighted(ByVal nPeriods As Integer) As Single()


        Dim sCallStack As String = String.Empty

        Try
            MovingAverageWeighted = MovingAverageWeighted(SymbolData.ArrClose, nPeriods)
        Catch exc As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sCallStack)
            modOTError.LogError( _
             exc, _
             Err.Number, _
             Err.Description, _
             exc.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sCallStack, _
             False)
        End Try

    End Function

#End Region

#Region "Must input data"

    ''' <summary>
    ''' Weighted moving average over afData, reached from MovingAverage for "W" and "w".
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("WMA", "VTIndi100.CWeightedMovAvg", "Indicator", "", "", "C", CProperty.enuLongsShorts.Both)> _
    Public Function MovingAverageWeighted(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()


        Dim sCallStack As String = String.Empty

        Try
            Dim fResult() As Single
            Dim nLowerBound As Integer = 0
            Dim nUpperBound As Integer = afData.Length
            ' nPeriods is passed through without any range check here, so a zero or negative count
            ' is left for the library to accept or reject through its return value.
            If moIndicators.indWeightedMovAvg(nLowerBound, nUpperBound, afData, nPeriods, fResult) Then
                If Not CIndicatorLib.CleanData(fResult) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ReDim fResult(afData.Length - 1)
            End If
            MovingAverageWeighted = fResult
        Catch exc As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sCallStack)
            modOTError.LogError( _
             exc, _
             Err.Number, _
             Err.Description, _
             exc.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sCallStack, _
             False)
        End Try

    End Function

#End Region

#End Region

#Region "Moving Average Zero Lag Exponential"

#Region "Access using acurrent symbol's data"

    ''' <summary>
    ''' Current-symbol zero-lag exponential average over closing prices.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("ZMA", "VTIndi100.CZeroLagExpMovAvg", "Indicator", "", "", "C", CProperty.enuLongsShorts.Both)> _
    Public Function MovingAverageZeroLagExponential(ByVal nPeriods As Integer) As Single()


        Dim sCallStack As String = String.Empty

        Try
            MovingAverageZeroLagExponential = MovingAverageZeroLagExponential(SymbolData.ArrClose, nPeriods)
        Catch exc As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sCallStack)
            modOTError.LogError( _
             exc, _
             Err.Number, _
             Err.Description, _
             exc.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sCallStack, _
             False)
        End Try

    End Function

#End Region

#Region "Must input data"

    ''' <summary>
    ''' Zero-lag exponential moving average over afData, reached from MovingAverage for "Z" and "z".
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("ZMA", "VTIndi100.CZeroLagExpMovAvg", "Indicator", "", "", "C", CProperty.enuLongsShorts.Both)> _
    Public Function MovingAverageZeroLagExponential(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()


        Dim sCallStack As String = String.Empty

        Try
            Dim fResult() As Single
            Dim nLowerBound As Integer = 0
            Dim nUpperBound As Integer = afData.Length
            ' On success the array comes straight from the library after CleanData, so its length
            ' is whatever the library produced; only the fallback is guaranteed to match
            ' afData.Length.
            If moIndicators.indZeroLagExponentialMovingAverage(nLowerBound, nUpperBound, afData, nPeriods, fResult) Then
                If Not CIndicatorLib.CleanData(fResult) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ReDim fResult(afData.Length - 1)
            End If
            MovingAverageZeroLagExponential = fResult
        Catch exc As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sCallStack)
            modOTError.LogError( _
             exc, _
             Err.Number, _
             Err.Description, _
             exc.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sCallStack, _
             False)
        End Try

    End Function

#End Region

#End Region

#Region "Negative Volume Index"

#Region "Access using acurrent symbol's data"

    ''' <summary>
    ''' Negative volume index for the current symbol, from its closing prices and volumes; it takes
    ''' no period parameter.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("NVI", "VTIndi100.CNegVolIndex", "Indicator", "", "", "C,V", CProperty.enuLongsShorts.Both)> _
    Public Function NegativeVolumeIndex() As Single()


        Dim sCallStack As String = String.Empty

        Try
            ' Forwards to the NegativeVolumeIndex overload that takes close and volume arrays, so
            ' failure flagging and result length are decided there, and this wrapper adds only the
            ' exception handling.
            NegativeVolumeIndex = _modIndicators.NegativeVolumeIndex(SymbolData.ArrClose, SymbolData.ArrVolume)
        Catch exc As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sCallStack)
            modOTError.LogError( _
             exc, _
             Err.Number, _
             Err.Description, _
             exc.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sCallStack, _
             False)
        End Try

    End Function

#End Region

#End Region

#End Region

End Module
