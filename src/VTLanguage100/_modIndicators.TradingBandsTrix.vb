' Wraps calculations from the shared moIndicators object as language functions that return one
' Single value per bar. Most indicators come in two overloads. One takes only its settings, reads
' the high, low or close arrays from SymbolData and forwards them. The other takes explicit
' arrays, calls the matching moIndicators routine from index 0, runs CIndicatorLib.CleanData on
' the output and returns it. A failed calculation or clean-up is reported through
' _SetVBAFailure(True) instead of an exception, and a failed calculation still yields a
' zero-filled array as long as the input. Exceptions accepted by FilterNativeException are logged
' and the function returns Nothing.
Imports DravoNo.modOTError
Imports DravoNo.preferences
Imports DravoNo.utility

Imports VTUtility100.utility

Partial Public Module _modIndicators

    ''' <summary>
    ''' Array-only entry point for the time series forecast over afData with window nPeriods. The
    ''' "C" data list in its CProperty matches the single series it takes.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("TSF", "VTIndi100.CTimeSeriesForecast", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function TimeSeriesForecast(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()
        Const msProcName As String = "TimeSeriesForecast"

        ' Not allocated here. The moIndicators call is relied on to fill it on success, and the
        ' failure branch allocates it with ReDim.
        Dim afTimeSeriesForecast() As Single

        ' Passed to FilterNativeException and then appended to the logged text. Starting it empty
        ' means that section of the log is blank if it is never changed.
        Dim sDebug As String

        'Initialize the debug string to empty
        sDebug = String.Empty

        ' An exception reaches the Catch only if FilterNativeException, evaluated as a When filter
        ' before the stack unwinds, returns True; otherwise it propagates to the caller. A Nothing
        ' afData fails on its Length read and takes this path. A caught exception is logged with
        ' LogError and the function returns Nothing, because the return value was never assigned.
        Try
            Dim nStart As Integer
            Dim nEnd As Integer

            nStart = 0
            ' The routine gets the bounds 0 and afData.Length - 1, the index of the last bar. For
            ' 100 values it is given 0 and 99.
            nEnd = afData.Length - 1

            'Perform the indictor calculation
            If moIndicators.indTimeSeriesForecast(nStart, nEnd, nPeriods, afData, afTimeSeriesForecast) Then
                ' The calculation succeeded. CleanData is run on the output, and a False result is
                ' reported through _SetVBAFailure while the same array is still returned as the
                ' function value.
                If Not VTIndi100.CIndicatorLib.CleanData(afTimeSeriesForecast) Then
                    _SetVBAFailure(True)
                End If
            Else
                ' The calculation reported failure, so the output array cannot be relied on and is
                ' re-created below.
                _SetVBAFailure(True)
                ' ReDim gives afData.Length zeros, so a caller indexing by bar still finds a value
                ' for every bar. With an empty input, ReDim to -1 yields an empty array rather
                ' than Nothing.
                ReDim afTimeSeriesForecast(afData.Length - 1)
            End If

            'Set the function return value
            TimeSeriesForecast = afTimeSeriesForecast

        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sDebug)

            'Handle the error that we encountered
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sDebug, False)

        End Try

    End Function

    ''' <summary>
    ''' Reads the high and low series from the current SymbolData and forwards them, with the same
    ''' period and percent, to the array overload below.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("TB_LOWER", "VTIndi100.CPriceEnvelopes", "Indicator", "", "", "H,L", Editor.CProperty.enuLongsShorts.Longs)> _
    Public Function TradingBandLower(ByVal nPeriods As Integer, ByVal fPercent As Integer) As Single()
        Const msProcName As String = "TradingBandLower"

        'Initialize the debug string to empty
        Dim sDebug As String = String.Empty

        ' The array overload handles its own errors, so this Try mainly covers the
        ' SymbolData.ArrHigh and ArrLow calls made before it is entered. A caught exception leaves
        ' the result Nothing.
        Try
            'Call the function
            Return TradingBandLower(SymbolData.ArrHigh(), SymbolData.ArrLow(), nPeriods, fPercent)
        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sDebug)

            'Handle the error that we encountered
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sDebug, False)

        End Try

    End Function

    ''' <summary>
    ''' Computes price envelopes and returns only the lower band. indPriceEnvelopes fills both bands
    ''' in one call, and afBandUpper only receives the other half before it is discarded. fPercent
    ''' is an Integer and is passed through unchanged.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("TB_LOWER", "VTIndi100.CPriceEnvelopes", "Indicator", "", "", "H,L", Editor.CProperty.enuLongsShorts.Longs)> _
    Public Function TradingBandLower(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal nPeriods As Integer, ByVal fPercent As Integer) As Single()
        Const msProcName As String = "TradingBandLower"

        ' Both output arrays are declared because the envelope routine takes an upper and a lower
        ' band in the same call.
        Dim afBandUpper() As Single
        Dim afBandLower() As Single

        Dim sDebug As String

        'Initialize the debug string to empty
        sDebug = String.Empty

        Try
            Dim nStart As Integer
            Dim nEnd As Integer

            nStart = 0
            ' Here the end bound is afHigh.Length itself, one past the last index. For 100 bars
            ' the routine is given 0 and 100.
            nEnd = afHigh.Length

            'Perform the indictor calculation
            If moIndicators.indPriceEnvelopes(nStart, nEnd, afHigh, afLow, nPeriods, fPercent, afBandUpper, afBandLower) Then
                ' Only the lower band goes through CleanData. The upper band is neither checked
                ' nor returned.
                If Not VTIndi100.CIndicatorLib.CleanData(afBandLower) Then
                    _SetVBAFailure(True)
                End If
            Else
                ' On failure the lower band is rebuilt as zeros sized from afHigh, so the result
                ' length follows the high series even if afLow has a different length.
                _SetVBAFailure(True)
                ReDim afBandLower(afHigh.Length - 1)
            End If

            'Set the function return value
            TradingBandLower = afBandLower

        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sDebug)

            'Handle the error that we encountered
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sDebug, False)

        End Try

    End Function

    ''' <summary>
    ''' Same forwarding as the lower-band wrapper, taking highs and lows from SymbolData. Its
    ''' CProperty marks it enuLongsShorts.Shorts, where the lower band is marked Longs.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("TB_UPPER", "VTIndi100.CPriceEnvelopes", "Indicator", "", "", "H,L", Editor.CProperty.enuLongsShorts.Shorts)> _
    Public Function TradingBandUpper(ByVal nPeriods As Integer, ByVal fPercent As Integer) As Single()
        Const msProcName As String = "TradingBandUpper"

        'Initialize the debug string to empty
        Dim sDebug As String = String.Empty

        ' Return sits inside the Try, so a caught exception falls through to End Function with the
        ' result still Nothing.
        Try
            'Call the function
            Return TradingBandUpper(SymbolData.ArrHigh(), SymbolData.ArrLow(), nPeriods, fPercent)
        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sDebug)

            'Handle the error that we encountered
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sDebug, False)

        End Try

    End Function

    ''' <summary>
    ''' Mirror of the lower-band overload. It makes the same indPriceEnvelopes call, returns
    ''' afBandUpper and discards afBandLower. A script that asks for both bands therefore runs the
    ''' envelope calculation once per band.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("TB_UPPER", "VTIndi100.CPriceEnvelopes", "Indicator", "", "", "H,L", Editor.CProperty.enuLongsShorts.Shorts)> _
    Public Function TradingBandUpper(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal nPeriods As Integer, ByVal fPercent As Integer) As Single()
        Const msProcName As String = "TradingBandUpper"

        Dim afBandUpper() As Single
        Dim afBandLower() As Single

        Dim sDebug As String

        'Initialize the debug string to empty
        sDebug = String.Empty

        Try
            Dim nStart As Integer
            Dim nEnd As Integer

            nStart = 0
            ' The end bound is afHigh.Length, as in the lower-band overload, so both bands are
            ' computed over the same range.
            nEnd = afHigh.Length

            'Perform the indictor calculation
            If moIndicators.indPriceEnvelopes(nStart, nEnd, afHigh, afLow, nPeriods, fPercent, afBandUpper, afBandLower) Then
                ' CleanData is applied only to the upper band, the one returned.
                If Not VTIndi100.CIndicatorLib.CleanData(afBandUpper) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Zero-filled fallback sized from afHigh, with one element per high value.
                ReDim afBandUpper(afHigh.Length - 1)
            End If

            'Set the function return value
            TradingBandUpper = afBandUpper

        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sDebug)

            'Handle the error that we encountered
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sDebug, False)

        End Try

    End Function

    ''' <summary>
    ''' Feeds the high, low and close series from SymbolData to the array overload, passing both
    ''' period settings in the order given.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("TRCI", "VTIndi100.CTradingChannelIndex", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function TradingChannelIndex(ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()
        Const msProcName As String = "TradingChannelIndex"

        'Initialize the debug string to empty
        Dim sDebug As String = String.Empty

        Try
            'Call the function
            Return TradingChannelIndex(SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose(), nPeriods1, nPeriods2)
        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sDebug)

            'Handle the error that we encountered
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sDebug, False)

        End Try

    End Function

    <Editor.CProperty("TRCI", "VTIndi100.CTradingChannelIndex", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Both)> _
    <Editor.COTLanguageFunctions()> _
    Public Function TradingChannelIndex(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()
        Const msProcName As String = "TradingChannelIndex"

        Dim afTradingChannelIndex() As Single

        Dim sDebug As String

        'Initialize the debug string to empty
        sDebug = String.Empty

        Try
            Dim nStart As Integer
            Dim nEnd As Integer

            nStart = 0
            ' For 250 bars the routine is given 0 and 250.
            nEnd = afHigh.Length

            'Perform the indictor calculation
            If moIndicators.indTradingChannelIndex(nStart, nEnd, afHigh, afLow, afClose, nPeriods1, nPeriods2, afTradingChannelIndex) Then
                ' A False result from CleanData is reported, but the cleaned array is still
                ' returned.
                If Not VTIndi100.CIndicatorLib.CleanData(afTradingChannelIndex) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' The fallback is sized from afHigh even though close prices are also inputs.
                ReDim afTradingChannelIndex(afHigh.Length - 1)
            End If

            'Set the function return value
            TradingChannelIndex = afTradingChannelIndex

        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sDebug)

            'Handle the error that we encountered
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sDebug, False)

        End Try

    End Function

    ''' <summary>
    ''' Takes no settings. The result depends only on the current symbol's highs and lows.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("TRA", "VTIndi100.CTradingRange", "Indicator", "", "", "H,L", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function TradingRange() As Single()
        Const msProcName As String = "TradingRange"

        'Initialize the debug string to empty
        Dim sDebug As String = String.Empty

        ' Any exception from reading SymbolData or from the overload that passes the filter is
        ' logged here, and Nothing is returned.
        Try
            'Call the function
            Return TradingRange(SymbolData.ArrHigh(), SymbolData.ArrLow())
        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sDebug)

            'Handle the error that we encountered
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sDebug, False)

        End Try

    End Function

    <Editor.CProperty("TRA", "VTIndi100.CTradingRange", "Indicator", "", "", "H,L", Editor.CProperty.enuLongsShorts.Both)> _
    <Editor.COTLanguageFunctions()> _
    Public Function TradingRange(ByVal afHigh() As Single, ByVal afLow() As Single) As Single()
        Const msProcName As String = "TradingRange"

        Dim afTradingRange() As Single

        Dim sDebug As String

        'Initialize the debug string to empty
        sDebug = String.Empty

        Try
            Dim nStart As Integer
            Dim nEnd As Integer

            nStart = 0
            ' End bound is afHigh.Length. For 60 bars the call gets 0 and 60.
            nEnd = afHigh.Length

            'Perform the indictor calculation
            If moIndicators.indTradingRange(nStart, nEnd, afHigh, afLow, afTradingRange) Then
                ' A CleanData failure is reported but does not replace the result.
                If Not VTIndi100.CIndicatorLib.CleanData(afTradingRange) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Zeros sized from afHigh, so an empty high array gives an empty result.
                ReDim afTradingRange(afHigh.Length - 1)
            End If

            'Set the function return value
            TradingRange = afTradingRange

        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sDebug)

            'Handle the error that we encountered
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sDebug, False)

        End Try

    End Function

    <Editor.CProperty("TRC", "VTIndi100.CTradingRangeToClose", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Both)> _
    <Editor.COTLanguageFunctions()> _
    Public Function TradingRangeToClose() As Single()
        Const msProcName As String = "TradingRangeToClose"

        'Initialize the debug string to empty
        Dim sDebug As String = String.Empty

        Try
            'Call the function
            Return TradingRangeToClose(SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose())
        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sDebug)

            'Handle the error that we encountered
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sDebug, False)

        End Try

    End Function

    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("TRC", "VTIndi100.CTradingRangeToClose", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function TradingRangeToClose( _
            ByVal afHigh() As Single, _
            ByVal afLow() As Single, _
            ByVal afClose() As Single) As Single()

        Const msProcName As String = "TradingRangeToClose"

        Dim afTradingRangeToClose() As Single

        Dim sDebug As String

        'Initialize the debug string to empty
        sDebug = String.Empty

        Try
            Dim nStart As Integer
            Dim nEnd As Integer

            nStart = 0
            ' Only afHigh sets the range. afLow and afClose are passed as they are, without a
            ' length check here.
            nEnd = afHigh.Length

            'Perform the indictor calculation
            If moIndicators.indTradingRangeToClose(nStart, nEnd, _
                    afHigh, afLow, afClose, afTradingRangeToClose) Then

                ' The result is returned even when CleanData reports a problem; the problem is
                ' signalled only through _SetVBAFailure.
                If Not VTIndi100.CIndicatorLib.CleanData(afTradingRangeToClose) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Fallback of afHigh.Length zeros after a failed calculation.
                ReDim afTradingRangeToClose(afHigh.Length - 1)
            End If

            'Set the function return value
            TradingRangeToClose = afTradingRangeToClose

        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sDebug)

            'Handle the error that we encountered
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sDebug, False)

        End Try

    End Function

    <Editor.CProperty("TRII", "VTIndi100.CTrendIntensityIndex", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both)> _
    <Editor.COTLanguageFunctions()> _
    Public Function TrendIntensityIndex(ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()
        Const msProcName As String = "TrendIntensityIndex"

        'Initialize the debug string to empty
        Dim sDebug As String = String.Empty

        Try
            'Call the function
            Return TrendIntensityIndex(SymbolData.ArrClose(), nPeriods1, nPeriods2)
        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sDebug)

            'Handle the error that we encountered
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sDebug, False)

        End Try

    End Function

    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("TRII", "VTIndi100.CTrendIntensityIndex", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function TrendIntensityIndex(ByVal afData() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()
        Const msProcName As String = "TrendIntensityIndex"

        Dim afTrendIntensityIndex() As Single

        Dim sDebug As String

        'Initialize the debug string to empty
        sDebug = String.Empty

        Try
            Dim nStart As Integer
            Dim nEnd As Integer

            nStart = 0
            ' TimeSeriesForecast passes Length - 1, but this overload passes the full length. For
            ' 100 closes the call gets 0 and 100.
            nEnd = afData.Length

            'Perform the indictor calculation
            If moIndicators.indTrendIntensityIndex(nStart, nEnd, afData, nPeriods1, nPeriods2, afTrendIntensityIndex) Then
                ' A CleanData failure is flagged, and the array is kept as the return value.
                If Not VTIndi100.CIndicatorLib.CleanData(afTrendIntensityIndex) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Zero-filled result with one element per input value.
                ReDim afTrendIntensityIndex(afData.Length - 1)
            End If

            'Set the function return value
            TrendIntensityIndex = afTrendIntensityIndex

        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sDebug)

            'Handle the error that we encountered
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sDebug, False)

        End Try

    End Function

    <Editor.CProperty("TRIX", "VTIndi100.CTrix", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both)> _
    <Editor.COTLanguageFunctions()> _
    Public Function TripleExponentialAverage(ByVal nPeriods As Integer) As Single()
        Const msProcName As String = "TripleExponentialAverage"

        'Initialize the debug string to empty
        Dim sDebug As String = String.Empty

        Try
            'Call the function
            Return TripleExponentialAverage(SymbolData.ArrClose(), nPeriods)
        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sDebug)

            'Handle the error that we encountered
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sDebug, False)

        End Try

    End Function

    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("TRIX", "VTIndi100.CTrix", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function TripleExponentialAverage(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()
        Const msProcName As String = "TripleExponentialAverage"

        Dim afTripleExponentialAverage() As Single

        Dim sDebug As String

        'Initialize the debug string to empty
        sDebug = String.Empty

        Try
            Dim nStart As Integer
            Dim nEnd As Integer

            nStart = 0
            ' End bound is afData.Length. For 30 closes the routine is given 0 and 30.
            nEnd = afData.Length

            'Perform the indictor calculation
            If moIndicators.indTrix(nStart, nEnd, afData, nPeriods, afTripleExponentialAverage) Then
                ' CleanData runs only after a successful calculation, so a failed calculation is
                ' never cleaned.
                If Not VTIndi100.CIndicatorLib.CleanData(afTripleExponentialAverage) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Rebuilds the output as afData.Length zeros.
                ReDim afTripleExponentialAverage(afData.Length - 1)
            End If

            'Set the function return value
            TripleExponentialAverage = afTripleExponentialAverage

        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sDebug)

            'Handle the error that we encountered
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sDebug, False)

        End Try

    End Function

    <Editor.CProperty("TRIX_MOM", "VTIndi100.CTrixMomentum", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both)> _
    <Editor.COTLanguageFunctions()> _
    Public Function TrixMomentum(ByVal nPeriods As Integer) As Single()
        Const msProcName As String = "TrixMomentum"

        'Initialize the debug string to empty
        Dim sDebug As String = String.Empty

        Try
            'Call the function
            Return TrixMomentum(SymbolData.ArrClose(), nPeriods)
        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sDebug)

            'Handle the error that we encountered
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sDebug, False)

        End Try

    End Function

    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("TRIX_MOM", "VTIndi100.CTrixMomentum", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function TrixMomentum(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()
        Const msProcName As String = "TrixMomentum"

        Dim afTrixMomentum() As Single

        Dim sDebug As String

        'Initialize the debug string to empty
        sDebug = String.Empty

        Try
            Dim nStart As Integer
            Dim nEnd As Integer

            nStart = 0
            ' End bound is afData.Length, one past the last index.
            nEnd = afData.Length

            'Perform the indictor calculation
            If moIndicators.indTrixMomentum(nStart, nEnd, afData, nPeriods, afTrixMomentum) Then
                ' Failure from CleanData is reported without discarding the result.
                If Not VTIndi100.CIndicatorLib.CleanData(afTrixMomentum) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Zeros sized to the input when indTrixMomentum returns False.
                ReDim afTrixMomentum(afData.Length - 1)
            End If

            'Set the function return value
            TrixMomentum = afTrixMomentum

        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sDebug)

            'Handle the error that we encountered
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sDebug, False)

        End Try

    End Function

    <Editor.CProperty("TYPICAL", "VTIndi100.CTypicalPrice", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Both)> _
    <Editor.COTLanguageFunctions()> _
    Public Function TypicalPrice() As Single()
        Const msProcName As String = "TypicalPrice"

        'Initialize the debug string to empty
        Dim sDebug As String = String.Empty

        Try
            'Call the function
            Return TypicalPrice(SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose())
        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sDebug)

            'Handle the error that we encountered
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sDebug, False)

        End Try

    End Function

    <Editor.CProperty("TYPICAL", "VTIndi100.CTypicalPrice", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Both)> _
    <Editor.COTLanguageFunctions()> _
    Public Function TypicalPrice(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single) As Single()
        Const msProcName As String = "TypicalPrice"

        Dim afTypicalPrice() As Single

        Dim sDebug As String

        'Initialize the debug string to empty
        sDebug = String.Empty

        Try
            Dim nStart As Integer
            Dim nEnd As Integer

            nStart = 0
            ' Only afHigh's length sets the range passed to indTypicalPrice.
            nEnd = afHigh.Length

            'Perform the indictor calculation
            If moIndicators.indTypicalPrice(nStart, nEnd, afHigh, afLow, afClose, afTypicalPrice) Then
                ' The cleaned array is returned even if CleanData returns False.
                If Not VTIndi100.CIndicatorLib.CleanData(afTypicalPrice) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Fallback sized from afHigh, one zero per bar.
                ReDim afTypicalPrice(afHigh.Length - 1)
            End If

            'Set the function return value
            TypicalPrice = afTypicalPrice

        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sDebug)

            'Handle the error that we encountered
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sDebug, False)

        End Try

    End Function

    <Editor.CProperty("ULT", "VTIndi100.CUltimateOscillator", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Both)> _
    <Editor.COTLanguageFunctions()> _
    Public Function UltimateOscillator(ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByVal nPeriods3 As Integer) As Single()
        Const msProcName As String = "UltimateOscillator"

        'Initialize the debug string to empty
        Dim sDebug As String = String.Empty

        Try
            'Call the function
            Return UltimateOscillator(SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose(), nPeriods1, nPeriods2, nPeriods3)
        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sDebug)

            'Handle the error that we encountered
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sDebug, False)

        End Try

    End Function

    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("ULT", "VTIndi100.CUltimateOscillator", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function UltimateOscillator(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByVal nPeriods3 As Integer) As Single()
        Const msProcName As String = "UltimateOscillator"

        Dim afUltimateOscillator() As Single

        Dim sDebug As String

        'Initialize the debug string to empty
        sDebug = String.Empty

        Try
            Dim nStart As Integer
            Dim nEnd As Integer

            nStart = 0
            ' End bound is afHigh.Length. For 500 bars the call gets 0 and 500.
            nEnd = afHigh.Length

            'Perform the indictor calculation
            If moIndicators.indUltimateOscillator(nStart, nEnd, afHigh, afLow, afClose, nPeriods1, nPeriods2, nPeriods3, afUltimateOscillator) Then
                ' A CleanData failure is flagged, and the output is still returned.
                If Not VTIndi100.CIndicatorLib.CleanData(afUltimateOscillator) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Zero-filled result sized from afHigh when the calculation fails.
                ReDim afUltimateOscillator(afHigh.Length - 1)
            End If

            'Set the function return value
            UltimateOscillator = afUltimateOscillator

        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sDebug)

            'Handle the error that we encountered
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sDebug, False)

        End Try

    End Function

    <Editor.CProperty("VHF", "VTIndi100.CVerticalHorizontalFilter", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both)> _
    <Editor.COTLanguageFunctions()> _
    Public Function VerticalHorizontalFilter(ByVal nPeriods As Integer) As Single()
        Const msProcName As String = "VerticalHorizontalFilter"

        'Initialize the debug string to empty
        Dim sDebug As String = String.Empty

        ' A caught exception from the data read or the forwarded call is logged, and the result is
        ' left Nothing.
        Try
            'Call the function
            Return VerticalHorizontalFilter(SymbolData.ArrClose(), nPeriods)
        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sDebug)

            'Handle the error that we encountered
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sDebug, False)

        End Try

    End Function

End Module
