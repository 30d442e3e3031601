' Exposes indicator functions to the script language and returns one Single array per call.
' Overloads without an array argument read a series from SymbolData and hand it to the array
' overload. The array overloads call moIndicators routines over the whole array, starting at index
' 0. Output goes through CIndicatorLib.CleanData. When a computation fails, _SetVBAFailure(True)
' is raised and a zero-filled array sized to the bar series is returned instead. Seasonality and
' COT functions run only for commodity futures and use shared filter objects, while market-breadth
' functions pad exchange-wide series to SymbolData.NumRec.
#Region "Imports"
Imports System
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms


Imports DravoNo
Imports VTIndi100
Imports Editor
#End Region

Partial Public Module _modIndicators
    'Indicator Library

#Region "Oscillators and Indicators"
    'Added December 9th, 2004
    '
    'Williams Percent R
    <CProperty("WILR", "VTIndi100.CWILLR", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.Both), COTLanguageFunctions()> Public Function WilliamsPercentR(ByVal nPeriods As Integer) As Single()
        ' strStack starts empty and is handed to FilterNativeException. Whatever text it holds
        ' when the handler runs is appended to the logged message.
        Dim strStack As String = String.Empty

        Try
            ' Forwards the current symbol's high, low and close series to the array overload, so
            ' both overloads share one computation path and the same failure handling.
            Return WilliamsPercentR(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, nPeriods)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strStack)

            ' The filter runs before the stack unwinds, which is why DravoNo.modOTError.GetExceptionPointers
            ' still describes the faulting exception at that point. Only exceptions the filter
            ' accepts are logged here. Any other exception propagates to the script caller
            ' unlogged.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStack, False)

        End Try

        ' Reached only after a logged exception, because the Try block returns on every other
        ' path. The script then receives Nothing instead of an array.
        Return Nothing

    End Function

    ''' <summary>
    ''' Array overload, usable on any three series. All three arrays are read from index 0 for
    ''' afHigh.Length elements, so afLow and afClose need at least as many elements as afHigh.
    ''' </summary>
    <CProperty("WILR", "VTIndi100.CWILLR", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.Both), COTLanguageFunctions()> Public Function WilliamsPercentR(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, _
                                                                                                                               ByVal nPeriods As Integer) As Single()
        Dim strStack As String = String.Empty

        Try

            ' Filled by indWillR through its last argument. On a failed call it is replaced below
            ' before being returned.
            Dim afOutput() As Single
            Dim nStart As Integer = 0
            ' Start 0 with a count of the full length means the indicator covers every bar, not a
            ' trailing window.
            Dim nCount As Integer = afHigh.Length

            ' A False return raises the script failure flag and substitutes zeros of the input
            ' length. For example, 300 bars gives 300 zeros at indices 0 to 299, so callers still
            ' get one value per bar.
            If Not moIndicators.indWillR(nStart, nCount, afHigh, afLow, afClose, nPeriods, afOutput) Then
                _SetVBAFailure(True)
                ReDim afOutput(afHigh.Length - 1)
                Return afOutput
            Else
                ' CleanData runs only on real output. A False result raises the failure flag, but
                ' the cleaned array is still returned rather than replaced with zeros.
                If Not CIndicatorLib.CleanData(afOutput) Then _SetVBAFailure(True)
                Return afOutput
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strStack)

            ' The log entry joins the managed stack trace with the native stack text collected by
            ' the filter, separated by a blank line and a fixed heading. Falling out of the Try
            ' leaves the function's default return value, Nothing.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStack, False)

        End Try
    End Function


    'Maximum
    <CProperty("MAX", "", "Indicator", "250", "", "H", CProperty.enuLongsShorts.Both), COTLanguageFunctions()> Public Function Maximum(ByVal nDaysBack As Integer) As Single()
        Dim strStack As String = String.Empty

        Try

            Dim afData() As Single
            ' Reads the close series and defers to the array overload, which holds all of the
            ' failure logic.
            afData = Maximum(SymbolData.ArrClose, nDaysBack)
            Return afData

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strStack)

            ' Logged exceptions end the call with Nothing, because no Return follows the handler.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStack, False)

        End Try
    End Function

    ''' <summary>
    ''' Unlike indWillR, indMovingMaximum hands back its result as the function value, and Nothing
    ''' is the failure signal tested below.
    ''' </summary>
    <CProperty("MAX", "", "Indicator", "250", "", "H", CProperty.enuLongsShorts.Both), COTLanguageFunctions()> Public Function Maximum(ByVal afData() As Single, ByVal nDaysBack As Integer) As Single()
        Dim strStack As String = String.Empty

        Try

            Dim nStart, nCount As Integer
            Dim afOutput() As Single
            nStart = 0
            nCount = afData.Length
            afOutput = moIndicators.indMovingMaximum(nStart, nCount, nDaysBack, afData)
            ' On the Nothing case, a zero array sized to the input is returned. For example, a
            ' 250-element afData yields 250 zeros, and the failure flag is set.
            If afOutput Is Nothing Then
                ReDim afOutput(afData.Length - 1)
                _SetVBAFailure(True)
            ElseIf Not CIndicatorLib.CleanData(afOutput) Then
                _SetVBAFailure(True)
            End If
            Return afOutput

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strStack)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStack, False)

        End Try
    End Function

    'Minimum
    <CProperty("MIN", "", "Indicator", "250", "", "L", CProperty.enuLongsShorts.Both), COTLanguageFunctions()> Public Function Minimum(ByVal nDaysBack As Integer) As Single()
        Dim strStack As String = String.Empty

        Try

            Dim afData() As Single
            ' Uses the close series, like Maximum, and relies on the array overload for failure
            ' handling.
            afData = Minimum(SymbolData.ArrClose, nDaysBack)
            Return afData

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strStack)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStack, False)

        End Try
    End Function

    <CProperty("MIN", "", "Indicator", "250", "", "L", CProperty.enuLongsShorts.Both), COTLanguageFunctions()> Public Function Minimum(ByVal afData() As Single, ByVal nDaysBack As Integer) As Single()
        Dim strStack As String = String.Empty

        Try

            Dim nStart, nCount As Integer
            Dim afOutput() As Single
            nStart = 0
            nCount = afData.Length
            ' Same shape as Maximum. Here the flag is raised before the ReDim, and that order does
            ' not change the returned array.
            afOutput = moIndicators.indMovingMinimum(nStart, nCount, nDaysBack, afData)
            If afOutput Is Nothing Then
                _SetVBAFailure(True)
                ReDim afOutput(afData.Length - 1)
            ElseIf Not CIndicatorLib.CleanData(afOutput) Then
                _SetVBAFailure(True)
            End If
            Return afOutput

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strStack)

            ' Any exception the filter rejects propagates to the script caller unlogged.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStack, False)

        End Try
    End Function

    'Average
    <CProperty("AVG", "VTIndi100.CSimpleMovAvg", "Indicator", "", "", "C", CProperty.enuLongsShorts.Both), COTLanguageFunctions()> Public Function Average(ByVal nDaysBack As Integer) As Single()
        Dim strStack As String = String.Empty

        Try

            Dim afData() As Single
            ' Averages the close series for the given look-back through the array overload.
            afData = Average(SymbolData.ArrClose, nDaysBack)
            Return afData

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strStack)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStack, False)

        End Try
    End Function

    <CProperty("AVG", "VTIndi100.CSimpleMovAvg", "Indicator", "", "", "C", CProperty.enuLongsShorts.Both), COTLanguageFunctions()> Public Function Average(ByVal afData() As Single, ByVal nDaysBack As Integer) As Single()
        Dim strStack As String = String.Empty

        Try

            ' The result from MovingAverageSimple is passed through unchanged. No CleanData call
            ' and no failure flag are applied at this level.
            Dim afResult() As Single = MovingAverageSimple(afData, nDaysBack)
            Return afResult

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strStack)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStack, False)

        End Try
    End Function

    ''' <summary>
    ''' Takes no arguments. Its input is SymbolData plus the shared moSeasonality and moIndicators
    ''' objects.
    ''' </summary>
    <CProperty("SEAFUT", "VTIndi100.CSeasonalityIndicator", "Indicator", "", "", "", CProperty.enuLongsShorts.Both), COTLanguageFunctions()> Public Function SeasonalityFutures() As Single()
        Dim strStack As String = String.Empty

        Try

            ' afValue and bFilter only satisfy GetEntryFilterData's output arguments and are not
            ' used afterwards; only afFiltered is returned.
            Dim afFiltered(), afValue() As Single, bFilter As Boolean
            ' AndAlso short-circuits, so GetEntryFilterData is never called for a symbol type
            ' other than commodity futures. Those symbols go straight to the failure path.
            If _
                SymbolData.SymbolType = DravoNo.enuSymbolType.CommodityFutures AndAlso _
                moSeasonality.GetEntryFilterData(SymbolData, moIndicators, afFiltered, afValue, bFilter) _
            Then
                ' CleanData's result is not checked here, so a False return does not flag failure.
                CIndicatorLib.CleanData(afFiltered)
            Else
                _SetVBAFailure(True)
                ' The failure array is sized from ArrHigh.Length, one zero per bar of the current
                ' symbol.
                ReDim afFiltered(SymbolData.ArrHigh.Length - 1)
            End If

            Return afFiltered

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strStack)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStack, False)

        End Try
    End Function
    '
    'End Added December 9th, 2004


    '
    '******** Added July 27th, 2005
    '
    <CProperty("COT_INDEX", "VTIndi100.CCOTIndex", "Indicator", "", "", "", CProperty.enuLongsShorts.Both), COTLanguageFunctions()> _
    Public Function COTIndex(ByVal nPeriods As Integer) As Single()
        Dim strStack As String = String.Empty

        Try

            Dim afFiltered(), afValue() As Single, bFilter As Boolean

            ' The period is stored in moCOTIndex's first parameter before the data request, and
            ' GetEntryFilterData then runs with it. moCOTIndex is not local, so the value remains
            ' set until the next COTIndex call overwrites it.
            moCOTIndex.ParameterValue(0) = nPeriods

            If _
                SymbolData.SymbolType = DravoNo.enuSymbolType.CommodityFutures AndAlso _
                moCOTIndex.GetEntryFilterData(SymbolData, moIndicators, afFiltered, afValue, bFilter) _
            Then
                ' As with the seasonality function, the CleanData result is ignored once the
                ' filter data was obtained.
                CIndicatorLib.CleanData(afFiltered)
            Else
                _SetVBAFailure(True)
                ReDim afFiltered(SymbolData.ArrHigh.Length - 1)
            End If

            Return afFiltered

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strStack)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStack, False)

        End Try
    End Function
    '
    '******** Added June 26th, 2005
    '
    <CProperty("COT_NET", "VTIndi100.CCOTNetLongs", "Indicator", "", "", "", CProperty.enuLongsShorts.Both), COTLanguageFunctions()> _
    Public Function COTNetLongs() As Single()
        Dim strStack As String = String.Empty

        Try

            Dim afFiltered(), afValue() As Single, bFilter As Boolean

            ' Uses the same commodity-futures gate as COTIndex, but there is no parameter to set
            ' before moNetLongs is queried.
            If _
                SymbolData.SymbolType = DravoNo.enuSymbolType.CommodityFutures AndAlso _
                moNetLongs.GetEntryFilterData(SymbolData, moIndicators, afFiltered, afValue, bFilter) _
            Then
                CIndicatorLib.CleanData(afFiltered)
            Else
                _SetVBAFailure(True)
                ' Non-futures symbols and failed requests both end here with a zero array of the
                ' bar count.
                ReDim afFiltered(SymbolData.ArrHigh.Length - 1)
            End If

            Return afFiltered

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strStack)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStack, False)

        End Try
    End Function
    '
    '
    'Market Breadth A/D 
    <CProperty("MB_AD", "VTIndi100.CMarketBreadthAD", "Market Breadth", "", "", "", CProperty.enuLongsShorts.Both), COTLanguageFunctions()> _
    Public Function MB_AdvanceDeclineLine(ByVal nExchange As DravoNo.CIndicatorLibBase.enuMarketBreadthExchange) As Single()
        Dim strStack As String = String.Empty

        Try


            Dim afResult() As Single
            Dim nNumUsed, nStart As Integer
            ' The first argument selects which breadth series indMarketBreadth builds for the
            ' chosen exchange. nStart and nNumUsed come back as outputs but are not used in this
            ' function.
            If moIndicators.indMarketBreadth(DravoNo.CIndicatorLibBase.enuMarketBreadthIndicator.AdvanceDeclineLine, nExchange, SymbolData, afResult, nStart, nNumUsed) Then
                CIndicatorLib.CleanData(afResult)
                ' Pads a short breadth series with trailing zeros to the symbol's record count.
                ' For example, NumRec 500 and 480 values leaves indices 480 to 499 at zero. An
                ' array already NumRec long or longer is left as is.
                If afResult.Length < SymbolData.NumRec Then
                    ReDim Preserve afResult(SymbolData.NumRec - 1)
                End If
            Else
                _SetVBAFailure(True)
                ' The failure array is sized from NumRec, not from ArrHigh.Length as in the
                ' futures functions.
                afResult = New Single(SymbolData.NumRec - 1) {}
            End If
            Return afResult

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strStack)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStack, False)

        End Try
    End Function

    'Market Breadth > 50 DMA
    <CProperty("MB_50MA", "VTIndi100.CMarketBreadth50", "Market Breadth", "", "", "", CProperty.enuLongsShorts.Both), COTLanguageFunctions()> _
    Public Function MB_Above50MA(ByVal nExchange As DravoNo.CIndicatorLibBase.enuMarketBreadthExchange) As Single()
        Dim strStack As String = String.Empty

        Try


            Dim afResult() As Single
            Dim nNumUsed, nStart As Integer
            ' Same flow as MB_AdvanceDeclineLine; only the requested series, OverMA50, differs.
            If moIndicators.indMarketBreadth(DravoNo.CIndicatorLibBase.enuMarketBreadthIndicator.OverMA50, nExchange, SymbolData, afResult, nStart, nNumUsed) Then
                CIndicatorLib.CleanData(afResult)
                If afResult.Length < SymbolData.NumRec Then
                    ReDim Preserve afResult(SymbolData.NumRec - 1)
                End If
            Else
                _SetVBAFailure(True)
                afResult = New Single(SymbolData.NumRec - 1) {}
            End If
            Return afResult

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strStack)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStack, False)

        End Try
    End Function

    'Market Breadth > 150 DMA
    <CProperty("MB_150MA", "VTIndi100.CMarketBreadth150", "Market Breadth", "", "", "", CProperty.enuLongsShorts.Both), COTLanguageFunctions()> _
    Public Function MB_Above150MA(ByVal nExchange As DravoNo.CIndicatorLibBase.enuMarketBreadthExchange) As Single()
        Dim strStack As String = String.Empty

        Try

            Dim afResult() As Single

            Dim nNumUsed, nStart As Integer
            ' Requests the OverMA150 series; the padding and failure handling match the other
            ' breadth functions.
            If moIndicators.indMarketBreadth(DravoNo.CIndicatorLibBase.enuMarketBreadthIndicator.OverMA150, nExchange, SymbolData, afResult, nStart, nNumUsed) Then
                CIndicatorLib.CleanData(afResult)
                If afResult.Length < SymbolData.NumRec Then
                    ReDim Preserve afResult(SymbolData.NumRec - 1)
                End If
            Else
                _SetVBAFailure(True)
                afResult = New Single(SymbolData.NumRec - 1) {}
            End If
            Return afResult

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strStack)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStack, False)

        End Try

    End Function


    'Market Breadth > 200 DMA
    <CProperty("MB_200MA", "VTIndi100.CMarketBreadth200", "Market Breadth", "", "", "", CProperty.enuLongsShorts.Both), COTLanguageFunctions()> _
    Public Function MB_Above200MA(ByVal nExchange As DravoNo.CIndicatorLibBase.enuMarketBreadthExchange) As Single()
        Dim strStack As String = String.Empty

        Try

            Dim afResult() As Single
            Dim nNumUsed, nStart As Integer
            ' Requests the OverMA200 series.
            If moIndicators.indMarketBreadth(DravoNo.CIndicatorLibBase.enuMarketBreadthIndicator.OverMA200, nExchange, SymbolData, afResult, nStart, nNumUsed) Then

                CIndicatorLib.CleanData(afResult)
                If afResult.Length < SymbolData.NumRec Then
                    ReDim Preserve afResult(SymbolData.NumRec - 1)
                End If
            Else
                _SetVBAFailure(True)
                afResult = New Single(SymbolData.NumRec - 1) {}
            End If
            Return afResult

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strStack)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStack, False)

        End Try

    End Function

    'Market Breadth High Low Ratio 2 Week
    <CProperty("MB_HL2WK", "VTIndi100.CMarketBreadth2W", "Market Breadth", "", "", "", CProperty.enuLongsShorts.Both), COTLanguageFunctions()> _
    Public Function MB_HighLowRatio2Week(ByVal nExchange As DravoNo.CIndicatorLibBase.enuMarketBreadthExchange) As Single()
        Dim strStack As String = String.Empty

        Try

            Dim afResult() As Single
            Dim nNumUsed, nStart As Integer
            ' Requests the combined two-week high/low ratio for the exchange.
            If _
                moIndicators.indMarketBreadth( _
                    DravoNo.CIndicatorLibBase.enuMarketBreadthIndicator.CombinedHighLowRatio2Week, nExchange, SymbolData, _
                    afResult, nStart, nNumUsed) _
            Then
                CIndicatorLib.CleanData(afResult)
                If afResult.Length < SymbolData.NumRec Then
                    ReDim Preserve afResult(SymbolData.NumRec - 1)
                End If
            Else
                _SetVBAFailure(True)
                afResult = New Single(SymbolData.NumRec - 1) {}
            End If
            Return afResult

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strStack)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStack, False)

        End Try
    End Function

    'Market Breadth High Low Ratio 4 Week
    <CProperty("MB_HL4WK", "VTIndi100.CMarketBreadth4W", "Market Breadth", "", "", "", CProperty.enuLongsShorts.Both), COTLanguageFunctions()> _
    Public Function MB_HighLowRatio4Week(ByVal nExchange As DravoNo.CIndicatorLibBase.enuMarketBreadthExchange) As Single()
        Dim strStack As String = String.Empty

        Try


            Dim afResult() As Single
            Dim nNumUsed, nStart As Integer
            ' Identical to the two-week version apart from the CombinedHighLowRatio4Week selector.
            If _
                moIndicators.indMarketBreadth( _
                    DravoNo.CIndicatorLibBase.enuMarketBreadthIndicator.CombinedHighLowRatio4Week, nExchange, SymbolData, _
                    afResult, nStart, nNumUsed) _
            Then
                CIndicatorLib.CleanData(afResult)
                If afResult.Length < SymbolData.NumRec Then
                    ReDim Preserve afResult(SymbolData.NumRec - 1)
                End If
            Else
                _SetVBAFailure(True)
                afResult = New Single(SymbolData.NumRec - 1) {}
            End If
            Return afResult

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strStack)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStack, False)

        End Try
    End Function

    'Market Breadth Trader's Index (TRIN)
    <CProperty("MB_TRIN", "VTIndi100.CMarketBreadthARMS", "Market Breadth", "", "", "", CProperty.enuLongsShorts.Both), COTLanguageFunctions()> _
    Public Function MB_TradersIndex(ByVal nExchange As DravoNo.CIndicatorLibBase.enuMarketBreadthExchange, ByVal nPeriods As Integer) As Single()
        Dim strStack As String = String.Empty

        Try

            Dim afMarketBreadth(), afResult() As Single
            Dim nNumUsed, nStart As Integer
            ' Two stages. The ArmsIndex series is fetched first, then averaged over nPeriods using
            ' the nStart and nNumUsed values returned by the first call, so only the used span is
            ' averaged. AndAlso skips the average when the fetch fails, and a failure in either
            ' stage yields the zero array.
            If _
                moIndicators.indMarketBreadth( _
                    DravoNo.CIndicatorLibBase.enuMarketBreadthIndicator.ArmsIndex, nExchange, SymbolData, afMarketBreadth, _
                    nStart, nNumUsed) AndAlso _
                moIndicators.indSimpleMovAvg(nStart, nNumUsed, afMarketBreadth, nPeriods, afResult) _
            Then
                ' CleanData and the padding act on the averaged series, not on the raw breadth
                ' data.
                CIndicatorLib.CleanData(afResult)
                If afResult.Length < SymbolData.NumRec Then
                    ReDim Preserve afResult(SymbolData.NumRec - 1)
                End If
            Else
                _SetVBAFailure(True)
                afResult = New Single(SymbolData.NumRec - 1) {}
            End If
            Return afResult

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strStack)

            ' Native exceptions from either stage are caught and logged here.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStack, False)

        End Try
    End Function

    'Market Breadth BPI
    <CProperty("MB_BPI", "VTIndi100.CMarketBreadthBPI", "Market Breadth", "", "", "", CProperty.enuLongsShorts.Both), COTLanguageFunctions()> _
    Public Function MB_BullishPercentIndex(ByVal nExchange As DravoNo.CIndicatorLibBase.enuMarketBreadthExchange) As Single()
        Dim strStack As String = String.Empty

        Try


            Dim afResult() As Single
            Dim nNumUsed, nStart As Integer
            ' Requests the BullishPercent series and follows the same clean, pad or zero-fill
            ' flow.
            If moIndicators.indMarketBreadth(DravoNo.CIndicatorLibBase.enuMarketBreadthIndicator.BullishPercent, nExchange, SymbolData, afResult, nStart, nNumUsed) Then
                CIndicatorLib.CleanData(afResult)
                If afResult.Length < SymbolData.NumRec Then
                    ReDim Preserve afResult(SymbolData.NumRec - 1)
                End If
            Else
                _SetVBAFailure(True)
                afResult = New Single(SymbolData.NumRec - 1) {}
            End If
            Return afResult

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strStack)

            ' Like the other breadth functions, this returns Nothing after a logged exception, so
            ' scripts can receive either a padded array or Nothing.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStack, False)

        End Try
    End Function
#End Region

End Module
