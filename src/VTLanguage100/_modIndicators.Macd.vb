Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.ControlChars
Imports DravoNo
Imports VTIndi100

Partial Public Module _modIndicators


    ''' <summary>
    ''' Array overload for the slope. It runs the engine over every element of afData and returns
    ''' the engine's array, or a zero array of the input's length when the engine reports failure.
    ''' nPeriods reaches the engine unchecked, so it is the engine's Boolean result that decides
    ''' whether a zero, negative or over-long period is accepted.
    ''' </summary>
    <Editor.CProperty("LNREG_SLOPE", "VTIndi100.CLinearRegressionSlope", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both)>
    <Editor.COTLanguageFunctions>
    Function LinearRegressionSlope(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()

        ' Declared before Try because a local declared inside the Try block is not in scope in the
        ' Catch clause or its When filter. The filter needs this variable to hand back the native
        ' stack for the log text.
        Dim strCallStack As String = String.Empty

        Try
            ' Starting at 0 with nEnd set to the length passes the whole series. No overload in
            ' this module offers a partial range.
            Dim nStart As Integer = 0

            ' nEnd is the element count, not the last index. Every engine call in this module uses
            ' this same convention.
            Dim nEnd As Integer = afData.Length

            ' Left as Nothing on purpose. On the success path the returned array is whatever the
            ' engine call leaves in this variable, and on the failure path ReDim creates it.
            Dim afRetval() As Single
            Dim afOutputData() As Single

            ' Unlike the other engine calls here, nPeriods comes before the data array, and a
            ' second output array follows afRetval. Keep this order if the call is edited. A
            ' Nothing afData would already have thrown at afData.Length above, so the call is only
            ' reached with a real array.
            If (moIndicators.indLinearRegressionSlope(nStart, nEnd, nPeriods, afData, afRetval, afOutputData) = True) Then
                ' A failed CleanData only flags the script. The computed values are still
                ' returned, not replaced with zeros.
                If (VTIndi100.CIndicatorLib.CleanData(afRetval) = False) Then
                    ' Within this module _SetVBAFailure is only ever called with True, and nothing
                    ' shown here clears it.
                    _SetVBAFailure(True)
                End If
            Else
                ' Engine failure: flag it and return zeros sized to the input. For 250 bars, ReDim
                ' to upper bound 249 gives 250 zeros. An empty input gives bound -1, which is a
                ' zero-length array.
                _SetVBAFailure(True)
                ReDim afRetval(afData.Length - 1)
            End If

            LinearRegressionSlope = afRetval

            Return LinearRegressionSlope


        Catch e_ As System.Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), strCallStack)
            ' The When filter runs before the stack unwinds, so native exception details can be
            ' captured into strCallStack, which is then logged. Only exceptions the filter accepts
            ' are caught here; the rest propagate. After logging, nothing has been assigned to the
            ' result, so the caller gets Nothing rather than a zero-filled array.
            Call modOTError.LogError(e_, Err.Number, Err.Description, e_.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strCallStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Histogram overload that reads the current symbol's data. It holds no logic of its own and
    ''' forwards to the array overload below, so any change to the calculation belongs there.
    ''' </summary>
    <Editor.COTLanguageFunctions>
    <Editor.CProperty("LNREG_HIST", "VTIndi100.CLinearRegressionSlopeHist", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both)>
    Function LinearRegressionSlopeHistogram(ByVal nPeriods As Integer, ByVal nMAPeriods1 As Integer, ByVal nMAPeriods2 As Integer) As Single()

        ' Same role as in every function here: filled by the exception filter and read only when
        ' building the log text.
        Dim strCallStack As String = String.Empty

        Try
            ' Runs on the current symbol's closes, the "C" series named in the attribute.
            LinearRegressionSlopeHistogram = LinearRegressionSlopeHistogram(SymbolData.ArrClose, nPeriods, nMAPeriods1, nMAPeriods2)

            Return LinearRegressionSlopeHistogram


        Catch e_ As System.Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), strCallStack)
            ' If the array overload catches and logs an exception itself, it returns Nothing, and
            ' this wrapper passes that Nothing on without logging again. This clause only sees
            ' exceptions that reach this frame and that the filter accepts.
            Call modOTError.LogError(e_, Err.Number, Err.Description, e_.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strCallStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Both histogram overloads carry identical CProperty arguments. They differ only in whether
    ''' the caller passes the series.
    ''' </summary>
    <Editor.COTLanguageFunctions>
    <Editor.CProperty("LNREG_HIST", "VTIndi100.CLinearRegressionSlopeHist", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both)>
    Function LinearRegressionSlopeHistogram(ByVal afData() As Single, ByVal nPeriods As Integer, ByVal nMAPeriods1 As Integer, ByVal nMAPeriods2 As Integer) As Single()

        Dim strCallStack As String = String.Empty

        Try
            Dim nStart As Integer = 0

            Dim nEnd As Integer = afData.Length

            Dim afRetval() As Single


            ' Argument order is range, data, then the three periods in the order received, then
            ' the output array. None of the periods is checked or reordered in this layer.
            If (moIndicators.indLinearRegressionSlopeHistogram(nStart, nEnd, afData, nPeriods, nMAPeriods1, nMAPeriods2, afRetval) = True) Then
                If (VTIndi100.CIndicatorLib.CleanData(afRetval) = False) Then
                    ' The same call is made on both failure paths, so the flag alone does not say
                    ' whether the engine or the result check failed.
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Same fallback as the slope. For example, 60 closes on a failed call give an
                ' array with bounds 0 to 59, all zero.
                ReDim afRetval(afData.Length - 1)
            End If

            LinearRegressionSlopeHistogram = afRetval

            Return LinearRegressionSlopeHistogram

        Catch e_ As System.Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), strCallStack)
            ' A caught exception here means neither the engine result nor the zero array was
            ' assigned, so the function ends with its return value still Nothing.
            Call modOTError.LogError(e_, Err.Number, Err.Description, e_.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strCallStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Lowest-low wrapper over the current symbol's lows. It adds no checks of its own, and
    ''' nPeriods is forwarded as given.
    ''' </summary>
    <Editor.COTLanguageFunctions>
    <Editor.CProperty("LLV", "VTIndi100.CLowestLow", "Indicator", "", "", "L", Editor.CProperty.enuLongsShorts.Both)>
    Function LowestLow(ByVal nPeriods As Integer) As Single()

        Dim strCallStack As String = String.Empty

        Try
            ' Runs on the current symbol's lows, matching the "L" series tag.
            LowestLow = LowestLow(SymbolData.ArrLow, nPeriods)

            Return LowestLow


        Catch e_ As System.Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), strCallStack)
            Call modOTError.LogError(e_, Err.Number, Err.Description, e_.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strCallStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Array overload that computes the lowest low over whichever series is passed. Only the
    ''' wrapper above ties it to lows.
    ''' </summary>
    <Editor.CProperty("LLV", "VTIndi100.CLowestLow", "Indicator", "", "", "L", Editor.CProperty.enuLongsShorts.Both)>
    <Editor.COTLanguageFunctions>
    Function LowestLow(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()

        Dim strCallStack As String = String.Empty

        Try
            Dim nStart As Integer = 0

            Dim nEnd As Integer = afData.Length

            Dim afRetval() As Single


            ' Here the data array comes before nPeriods, the reverse of the slope call. Each
            ' engine routine has its own order, so check it per call rather than copying from a
            ' neighbour.
            If (moIndicators.indLowestLow(nStart, nEnd, afData, nPeriods, afRetval) = True) Then
                If (VTIndi100.CIndicatorLib.CleanData(afRetval) = False) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Zero array sized to the input, so a caller indexing the result by bar still gets
                ' one element per input bar on failure.
                ReDim afRetval(afData.Length - 1)
            End If

            LowestLow = afRetval

            Return LowestLow


        Catch e_ As System.Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), strCallStack)
            ' As in the other array overloads, an exception caught here returns Nothing rather
            ' than a zero array. Callers that index the result must allow for that.
            Call modOTError.LogError(e_, Err.Number, Err.Description, e_.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strCallStack, False)
        End Try
    End Function

    ''' <summary>
    ''' MACD-line wrapper on closes. Both periods are forwarded unchanged to the array overload.
    ''' </summary>
    <Editor.COTLanguageFunctions>
    <Editor.CProperty("MACD", "VTIndi100.CMACD", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both)>
    Function MovingAverageConvergenceDivergence(ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()

        Dim strCallStack As String = String.Empty

        Try
            ' Runs on closes. The attribute gives no default periods, so the script must supply
            ' both.
            MovingAverageConvergenceDivergence = MovingAverageConvergenceDivergence(SymbolData.ArrClose, nPeriods1, nPeriods2)

            Return MovingAverageConvergenceDivergence


        Catch e_ As System.Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), strCallStack)
            Call modOTError.LogError(e_, Err.Number, Err.Description, e_.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strCallStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Array overload for the MACD line. The trigger function further down calls indMACD directly
    ''' rather than this overload, so changes made here do not reach the trigger.
    ''' </summary>
    <Editor.CProperty("MACD", "VTIndi100.CMACD", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both)>
    <Editor.COTLanguageFunctions>
    Function MovingAverageConvergenceDivergence(ByVal afData() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()

        Dim strCallStack As String = String.Empty

        Try
            Dim nStart As Integer = 0

            Dim nEnd As Integer = afData.Length
            Dim afRetval() As Single

            ' nPeriods1 and nPeriods2 are passed in the order received. This layer neither checks
            ' nor swaps them, so a call with 26 and 12 reaches the engine exactly as given.
            If (moIndicators.indMACD(nStart, nEnd, afData, nPeriods1, nPeriods2, afRetval) = True) Then
                If (VTIndi100.CIndicatorLib.CleanData(afRetval) = False) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' On failure the result still has one element per input value, e.g. 250 closes
                ' give 250 zeros.
                ReDim afRetval(afData.Length - 1)
            End If

            MovingAverageConvergenceDivergence = afRetval

            Return MovingAverageConvergenceDivergence


        Catch e_ As System.Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), strCallStack)
            ' Exceptions caught here leave the result as Nothing, unlike an engine failure, which
            ' yields zeros.
            Call modOTError.LogError(e_, Err.Number, Err.Description, e_.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strCallStack, False)
        End Try
    End Function

    ''' <summary>
    ''' The attribute supplies "12,26,9" as defaults, taken in order as nPeriods1, nPeriods2 and
    ''' nPeriods3.
    ''' </summary>
    <Editor.CProperty("MACD_Trigger", "", "Indicator", "12,26,9", "", "C", Editor.CProperty.enuLongsShorts.Both)>
    <Editor.COTLanguageFunctions>
    Function MovingAverageConvergenceDivergenceTrigger(ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByVal nPeriods3 As Integer) As Single()

        Dim strCallStack As String = String.Empty

        Try
            ' Forwards the closes with the three periods unchanged. With the attribute defaults
            ' that is 12, 26 and 9. As the array overload shows, 12 and 26 feed the MACD stage and
            ' 9 feeds the exponential smoothing stage.
            MovingAverageConvergenceDivergenceTrigger = MovingAverageConvergenceDivergenceTrigger(SymbolData.ArrClose, nPeriods1, nPeriods2, nPeriods3)

            Return MovingAverageConvergenceDivergenceTrigger


        Catch e_ As System.Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), strCallStack)
            ' If the array overload has already caught and logged, the Nothing it returns passes
            ' through here with no second log entry.
            Call modOTError.LogError(e_, Err.Number, Err.Description, e_.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strCallStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Builds the trigger line by chaining two engine calls rather than calling one combined
    ''' routine. It is the only function in this module with two engine stages.
    ''' </summary>
    <Editor.CProperty("MACD_Trigger", "", "Indicator", "12,26,9", "", "C", Editor.CProperty.enuLongsShorts.Both)>
    <Editor.COTLanguageFunctions>
    Function MovingAverageConvergenceDivergenceTrigger(ByVal afData() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByVal nPeriods3 As Integer) As Single()

        Dim strCallStack As String = String.Empty

        Try
            Dim nStart As Integer = 0

            Dim nEnd As Integer = afData.Length
            ' Intermediate MACD line. It is filled by the first stage and used only as the input
            ' to the second, never returned.
            Dim afMACD() As Single
            ' Only the second stage writes here. The first stage's output never becomes the result
            ' directly.
            Dim afRetval() As Single

            ' Two stages. First the MACD line from nPeriods1 and nPeriods2, then indExpMovAvg over
            ' that line with nPeriods3. The second stage runs over afMACD's own length, which need
            ' not equal afData's.
            If (moIndicators.indMACD(nStart, nEnd, afData, nPeriods1, nPeriods2, afMACD) = True) Then
                ' The second stage uses the same whole-series convention as the first: start 0,
                ' end equal to the element count of its own input.
                If (moIndicators.indExpMovAvg(0, afMACD.Length, afMACD, nPeriods3, afRetval) = True) Then
                    ' As elsewhere, a failed CleanData only raises the flag. The smoothed values
                    ' are still returned.
                    If (VTIndi100.CIndicatorLib.CleanData(afRetval) = False) Then
                        _SetVBAFailure(True)
                    End If

                    MovingAverageConvergenceDivergenceTrigger = afRetval

                    ' The result is already assigned, so Exit Function returns it and skips the
                    ' failure path below.
                    Exit Function
                End If
            End If

            ' Reached when either stage fails. The zero array takes afData's length, not afMACD's.
            _SetVBAFailure(True)
            ' Worked case: with 250 closes, if indMACD succeeds but indExpMovAvg fails, the result
            ' is 250 zeros and afMACD is discarded. The flag is raised once, the same as when the
            ' first stage fails.
            ReDim afRetval(afData.Length - 1)

            MovingAverageConvergenceDivergenceTrigger = afRetval

            ' The success path never gets here because of the Exit Function above. Only the
            ' failure path returns through this line.
            Return MovingAverageConvergenceDivergenceTrigger


        Catch e_ As System.Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), strCallStack)
            ' A caught exception in either stage skips both the result assignment and the zero
            ' fallback, so the caller receives Nothing.
            Call modOTError.LogError(e_, Err.Number, Err.Description, e_.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strCallStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Crossover-count wrapper on closes. nPeriods and nLookBack are forwarded unchanged, with no
    ''' check that the look-back is at least the period.
    ''' </summary>
    <Editor.CProperty("MA_XOCOUNT", "", "Indicator", "14,100", "", "C", Editor.CProperty.enuLongsShorts.Both)>
    <Editor.COTLanguageFunctions>
    Function MACrossOverCount(ByVal nPeriods As Integer, ByVal nLookBack As Integer) As Single()

        Dim strCallStack As String = String.Empty

        Try
            ' All four crossover-count entry points end in the array overload of MAXoverCount. The
            ' two names therefore give the same result under the one MA_XOCOUNT tag, with defaults
            ' "14,100" for nPeriods and nLookBack.
            MACrossOverCount = MAXoverCount(SymbolData.ArrClose, nPeriods, nLookBack)

            Return MACrossOverCount


        Catch e_ As System.Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), strCallStack)
            Call modOTError.LogError(e_, Err.Number, Err.Description, e_.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strCallStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Array overload taking a caller-supplied series. It has no zero-array fallback of its own and
    ''' relies on the one in MAXoverCount.
    ''' </summary>
    <Editor.CProperty("MA_XOCOUNT", "", "Indicator", "14,100", "", "C", Editor.CProperty.enuLongsShorts.Both)>
    <Editor.COTLanguageFunctions>
    Function MACrossOverCount(ByVal afData() As Single, ByVal nPeriods As Integer, ByVal nLookBack As Integer) As Single()

        Dim strCallStack As String = String.Empty

        Try
            ' The caller's array is passed straight through, so its length sets the result length
            ' here as well.
            MACrossOverCount = MAXoverCount(afData, nPeriods, nLookBack)

            ' Returns exactly what MAXoverCount produced, whether that is the engine's array, the
            ' zero array or Nothing.
            Return MACrossOverCount


        Catch e_ As System.Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), strCallStack)
            Call modOTError.LogError(e_, Err.Number, Err.Description, e_.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strCallStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Alias wrapper whose effect equals the parameter-only MACrossOverCount, since both end in the
    ''' same array overload with the closes.
    ''' </summary>
    <Editor.CProperty("MA_XOCOUNT", "", "Indicator", "14,100", "", "C", Editor.CProperty.enuLongsShorts.Both)>
    <Editor.COTLanguageFunctions>
    Function MAXoverCount(ByVal nPeriods As Integer, ByVal nLookBack As Integer) As Single()

        Dim strCallStack As String = String.Empty

        Try
            MAXoverCount = MAXoverCount(SymbolData.ArrClose, nPeriods, nLookBack)

            Return MAXoverCount


        Catch e_ As System.Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), strCallStack)
            Call modOTError.LogError(e_, Err.Number, Err.Description, e_.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strCallStack, False)
        End Try
    End Function

    ''' <summary>
    ''' The engine-calling overload for every crossover-count entry point. nLookBack is passed right
    ''' after nPeriods and before the output.
    ''' </summary>
    <Editor.COTLanguageFunctions>
    <Editor.CProperty("MA_XOCOUNT", "", "Indicator", "14,100", "", "C", Editor.CProperty.enuLongsShorts.Both)>
    Function MAXoverCount(ByVal afData() As Single, ByVal nPeriods As Integer, ByVal nLookBack As Integer) As Single()

        Dim strCallStack As String = String.Empty

        Try
            Dim nStart As Integer = 0

            Dim nEnd As Integer = afData.Length

            Dim afRetval() As Single


            ' Only this overload calls the engine. Changing it changes MACrossOverCount as well.
            If (moIndicators.indMACrossOverCount(nStart, nEnd, afData, nPeriods, nLookBack, afRetval) = True) Then
                If (VTIndi100.CIndicatorLib.CleanData(afRetval) = False) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' The fallback length follows afData, so every one of the four entry points gets
                ' one zero per input value on failure.
                ReDim afRetval(afData.Length - 1)
            End If

            MAXoverCount = afRetval

            Return MAXoverCount


        Catch e_ As System.Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), strCallStack)
            Call modOTError.LogError(e_, Err.Number, Err.Description, e_.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strCallStack, False)
        End Try
    End Function

    ''' <summary>
    ''' MACD histogram wrapper on closes. It forwards the three periods in the order received.
    ''' </summary>
    <Editor.COTLanguageFunctions>
    <Editor.CProperty("MACD_HIST", "VTIndi100.CMACDHistogram", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both)>
    Function MovingAverageConvergenceDivergenceHistogram(ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByVal nPeriods3 As Integer) As Single()

        Dim strCallStack As String = String.Empty

        Try
            ' Runs on closes. The three periods go to the engine unchanged; no defaults are given
            ' in the attribute.
            MovingAverageConvergenceDivergenceHistogram = MovingAverageConvergenceDivergenceHistogram(SymbolData.ArrClose, nPeriods1, nPeriods2, nPeriods3)

            Return MovingAverageConvergenceDivergenceHistogram


        Catch e_ As System.Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), strCallStack)
            Call modOTError.LogError(e_, Err.Number, Err.Description, e_.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strCallStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Asks the engine for the histogram in a single call. Unlike the trigger, there is no
    ''' intermediate MACD array here, so only one failure point exists besides the result check.
    ''' </summary>
    <Editor.COTLanguageFunctions>
    <Editor.CProperty("MACD_HIST", "VTIndi100.CMACDHistogram", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both)>
    Function MovingAverageConvergenceDivergenceHistogram(ByVal afData() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByVal nPeriods3 As Integer) As Single()

        Dim strCallStack As String = String.Empty

        Try
            Dim nStart As Integer = 0

            Dim nEnd As Integer = afData.Length

            Dim afRetval() As Single


            ' Range, data, the three periods in order, then the output array. This is the same
            ' order as the trigger's inputs, but the work is done inside one engine routine.
            If (moIndicators.indMACDHistogram(nStart, nEnd, afData, nPeriods1, nPeriods2, nPeriods3, afRetval) = True) Then
                If (VTIndi100.CIndicatorLib.CleanData(afRetval) = False) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Failure yields one zero per input value, matching the other single-series
                ' overloads.
                ReDim afRetval(afData.Length - 1)
            End If

            MovingAverageConvergenceDivergenceHistogram = afRetval

            Return MovingAverageConvergenceDivergenceHistogram


        Catch e_ As System.Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), strCallStack)
            Call modOTError.LogError(e_, Err.Number, Err.Description, e_.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strCallStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Takes no parameters at all. It reads three series from the current symbol and passes them
    ''' on.
    ''' </summary>
    <Editor.CProperty("MAFI", "VTIndi100.CMarketFacilitationIndex", "Indicator", "", "", "H,L,V", Editor.CProperty.enuLongsShorts.Both)>
    <Editor.COTLanguageFunctions>
    Function MarketFacilitationIndex() As Single()

        Dim strCallStack As String = String.Empty

        Try
            ' High, low and volume are passed in the order the attribute lists them ("H,L,V").
            MarketFacilitationIndex = MarketFacilitationIndex(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrVolume)

            Return MarketFacilitationIndex


        Catch e_ As System.Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), strCallStack)
            Call modOTError.LogError(e_, Err.Number, Err.Description, e_.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strCallStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Has no period argument. The engine gets only the range and the three series.
    ''' </summary>
    <Editor.COTLanguageFunctions>
    <Editor.CProperty("MAFI", "VTIndi100.CMarketFacilitationIndex", "Indicator", "", "", "H,L,V", Editor.CProperty.enuLongsShorts.Both)>
    Function MarketFacilitationIndex(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afVolume() As Single) As Single()

        Dim strCallStack As String = String.Empty

        Try
            Dim nStart As Integer = 0
            ' The range is taken from afHigh alone. afLow and afVolume are not length-checked
            ' here, so callers should pass series at least as long as afHigh.
            Dim nEnd As Integer = afHigh.Length

            Dim afRetval() As Single

            ' Series order in the call is high, low, volume. afLow and afVolume are both Single()
            ' arrays, so swapping them would still compile. The order must be kept by hand.
            If (moIndicators.indMarketFacilitationIndex(nStart, nEnd, afHigh, afLow, afVolume, afRetval) = True) Then
                If (VTIndi100.CIndicatorLib.CleanData(afRetval) = False) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' The zero array on failure is sized from afHigh, consistent with nEnd above.
                ReDim afRetval(afHigh.Length - 1)
            End If

            MarketFacilitationIndex = afRetval

            Return MarketFacilitationIndex


        Catch e_ As System.Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), strCallStack)
            ' A Nothing afHigh throws at afHigh.Length before the engine call. Whether that is
            ' logged here or propagates depends on the filter.
            Call modOTError.LogError(e_, Err.Number, Err.Description, e_.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strCallStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Mass-index wrapper over the current symbol's high and low. Both periods are forwarded
    ''' unchanged.
    ''' </summary>
    <Editor.CProperty("MASSI", "VTIndi100.CMassIndex", "Indicator", "", "", "H,L", Editor.CProperty.enuLongsShorts.Both)>
    <Editor.COTLanguageFunctions>
    Function MassIndex(ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()

        Dim strCallStack As String = String.Empty

        Try
            ' High and low of the current symbol, matching the "H,L" tag.
            MassIndex = MassIndex(SymbolData.ArrHigh, SymbolData.ArrLow, nPeriods1, nPeriods2)

            Return MassIndex


        Catch e_ As System.Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), strCallStack)
            Call modOTError.LogError(e_, Err.Number, Err.Description, e_.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strCallStack, False)
        End Try
    End Function

    <Editor.CProperty("MASSI", "VTIndi100.CMassIndex", "Indicator", "", "", "H,L", Editor.CProperty.enuLongsShorts.Both)>
    <Editor.COTLanguageFunctions>
    Function MassIndex(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()

        Dim strCallStack As String = String.Empty

        Try
            Dim nStart As Integer = 0

            ' As with the facilitation index, only afHigh sets the range, and afLow is not checked
            ' against it.
            Dim nEnd As Integer = afHigh.Length

            Dim afRetval() As Single


            ' afHigh and afLow share a type, so their order in this call is not enforced by the
            ' compiler. Periods follow the two series, then the output.
            If (moIndicators.indMassIndex(nStart, nEnd, afHigh, afLow, nPeriods1, nPeriods2, afRetval) = True) Then
                If (VTIndi100.CIndicatorLib.CleanData(afRetval) = False) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' The zero array is sized from afHigh, so a shorter afLow does not change the
                ' result's length.
                ReDim afRetval(afHigh.Length - 1)
            End If

            MassIndex = afRetval

            Return MassIndex


        Catch e_ As System.Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), strCallStack)
            ' As elsewhere, a caught exception returns Nothing, not a zero array sized from
            ' afHigh.
            Call modOTError.LogError(e_, Err.Number, Err.Description, e_.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strCallStack, False)
        End Try
    End Function

    <Editor.COTLanguageFunctions>
    <Editor.CProperty("MP", "VTIndi100.CMedianPrice", "Indicator", "", "", "H,L", Editor.CProperty.enuLongsShorts.Both)>
    Function MedianPrice() As Single()

        Dim strCallStack As String = String.Empty

        Try
            ' High and low of the current symbol, matching the "H,L" tag.
            MedianPrice = MedianPrice(SymbolData.ArrHigh, SymbolData.ArrLow)

            Return MedianPrice


        Catch e_ As System.Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), strCallStack)
            Call modOTError.LogError(e_, Err.Number, Err.Description, e_.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strCallStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Median price takes no period. The result depends only on the two series over the whole
    ''' range.
    ''' </summary>
    <Editor.COTLanguageFunctions>
    <Editor.CProperty("MP", "VTIndi100.CMedianPrice", "Indicator", "", "", "H,L", Editor.CProperty.enuLongsShorts.Both)>
    Function MedianPrice(ByVal afHigh() As Single, ByVal afLow() As Single) As Single()

        Dim strCallStack As String = String.Empty

        Try
            Dim nStart As Integer = 0

            ' The range comes from afHigh only. afLow is expected to cover the same bars.
            Dim nEnd As Integer = afHigh.Length

            Dim afRetval() As Single


            ' Same high-then-low order as the mass index. Swapping the arguments would compile
            ' because both are Single() arrays.
            If (moIndicators.indMedianPrice(nStart, nEnd, afHigh, afLow, afRetval) = True) Then
                If (VTIndi100.CIndicatorLib.CleanData(afRetval) = False) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Worked case: 40 highs give 40 zeros on failure, whatever the length of afLow.
                ReDim afRetval(afHigh.Length - 1)
            End If

            MedianPrice = afRetval

            Return MedianPrice


        Catch e_ As System.Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), strCallStack)
            Call modOTError.LogError(e_, Err.Number, Err.Description, e_.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strCallStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Momentum wrapper on closes. nPeriods is forwarded as given.
    ''' </summary>
    <Editor.CProperty("MOM", "VTIndi100.CMomentum", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both)>
    <Editor.COTLanguageFunctions>
    Function Momentum(ByVal nPeriods As Integer) As Single()

        Dim strCallStack As String = String.Empty

        Try
            ' Runs on closes, the "C" series named in the attribute.
            Momentum = Momentum(SymbolData.ArrClose, nPeriods)

            Return Momentum


        Catch e_ As System.Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), strCallStack)
            Call modOTError.LogError(e_, Err.Number, Err.Description, e_.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strCallStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Although the parameter is named afClose, any series can be passed. Only the wrapper above
    ''' ties it to closes.
    ''' </summary>
    <Editor.COTLanguageFunctions>
    <Editor.CProperty("MOM", "VTIndi100.CMomentum", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both)>
    Function Momentum(ByVal afClose() As Single, ByVal nPeriods As Integer) As Single()

        Dim strCallStack As String = String.Empty

        Try
            Dim nStart As Integer = 0

            Dim nEnd As Integer = afClose.Length

            Dim afRetval() As Single


            ' Data comes before nPeriods, then the output array, as in the lowest-low call.
            If (moIndicators.indMomentum(nStart, nEnd, afClose, nPeriods, afRetval) = True) Then
                If (VTIndi100.CIndicatorLib.CleanData(afRetval) = False) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' On failure the zero array matches afClose's length. For example, 100 closes give
                ' 100 zeros and an empty series gives an empty array.
                ReDim afRetval(afClose.Length - 1)
            End If

            Momentum = afRetval

            Return Momentum


        Catch e_ As System.Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), strCallStack)
            ' The final catch behaves like the others: logging only, with the result left as
            ' Nothing.
            Call modOTError.LogError(e_, Err.Number, Err.Description, e_.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strCallStack, False)
        End Try
    End Function

End Module
