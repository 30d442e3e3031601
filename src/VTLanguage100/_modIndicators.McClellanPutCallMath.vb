' Exposes market breadth series and element-wise math operations as script functions that return
' Single or Integer arrays. Each function hands its inputs to a routine on the shared moIndicators
' object and checks the Boolean result. On success the output array goes through
' CIndicatorLib.CleanData. On failure _SetVBAFailure(True) is raised and a zero-filled array takes
' the output's place. Breadth results are sized against the shared SymbolData.NumRec, while math
' results follow the length of the input array. Every function wraps its body in the same filtered
' Catch, which logs native exception details from the filter.
Imports System.Runtime.InteropServices
Imports System.Collections.Generic
Imports System.Math

Imports DravoNo
Imports VTIndi100

Imports VTUtility100

Imports VTUtility100.VTException
Imports VTUtility100.VTMsgBox
Imports VTUtility100.VTMsgBox.frmVTMsgBox

Partial Public Module _modIndicators


#Region "   Indicators"

    ''' <summary>
    ''' Fetches the MCO breadth series for the given exchange and returns one value per bar of
    ''' SymbolData. On success the series is cleaned and padded out to SymbolData.NumRec. On failure
    ''' a zero array of that length is returned, so the script still gets a usable array.
    ''' </summary>
    <Editor.COTLanguageFunctions(), _
        Editor.CProperty("MB_MCO", "VTIndi100.CMarketBreadthMCO", "Market Breadth", _
        Editor.CProperty.enuLongsShorts.Both)> _
    Public Function MB_McClellanOscillator(ByVal nExchange As CIndicatorLibBase.enuMarketBreadthExchange) As Single()
        ' Declared before Try because a variable declared inside the Try block is not in scope in
        ' the Catch filter or the Catch body. The filter fills it, and the Catch appends it to the
        ' logged stack text.
        Dim sNative As String = String.Empty
        Try
            Dim afMcClellanOscillator() As Single
            Dim nStartIDX As Integer
            ' indMarketBreadth fills both index outputs, but neither is read again in this
            ' function.
            Dim nLastNonZeroRecord As Integer

            If moIndicators.indMarketBreadth(CIndicatorLibBase.enuMarketBreadthIndicator.MarketBreadthMCO, nExchange, _
                                                SymbolData, afMcClellanOscillator, nLastNonZeroRecord, nStartIDX) = True Then
                ' CleanData's Boolean result is ignored here. The math functions further down
                ' raise _SetVBAFailure when it returns False.
                Call CIndicatorLib.CleanData(afMcClellanOscillator)
                ' Pads only when the series is shorter than the symbol's bar count, and new
                ' elements default to 0. Example: 250 values with NumRec 260 gives ReDim Preserve
                ' (259), which keeps indices 0-249 and adds ten zeros at 250-259. A longer series
                ' is left as it is.
                If afMcClellanOscillator.Length < SymbolData.NumRec Then ReDim Preserve afMcClellanOscillator(SymbolData.NumRec - 1)
            Else
                ' The failure flag is set before the fallback array is built. The function still
                ' returns normally, so the script receives zeros rather than Nothing.
                _SetVBAFailure(True)
                ' With NumRec 0 this is ReDim (-1), which yields an empty array rather than an
                ' error.
                ReDim afMcClellanOscillator(SymbolData.NumRec - 1)
            End If

            Return afMcClellanOscillator

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNative)
            ' The filter runs before the stack unwinds, so DravoNo.modOTError.GetExceptionPointers still
            ' returns this exception's pointers at that point. When the filter returns False, the
            ' exception passes to the caller unlogged. Err.Number and Err.Description are filled
            ' from ex when the Catch is entered. After logging, the function ends without a Return
            ' and so gives Nothing to the script, not an array.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNative)

        End Try
    End Function

    ''' <summary>
    ''' Same flow as MB_McClellanOscillator, with the MSI indicator requested instead of MCO. The
    ''' result is cleaned, padded to SymbolData.NumRec, or replaced by zeros on failure.
    ''' </summary>
    <Editor.COTLanguageFunctions(), _
    Editor.CProperty("MB_MSI", "VTIndi100.CMarketBreadthMSI", "Market Breadth", _
    Editor.CProperty.enuLongsShorts.Both)> _
   Public Function MB_McClellanSummationIndex(ByVal nExchange As CIndicatorLibBase.enuMarketBreadthExchange) As Single()
        Dim sNative As String = String.Empty
        Try
            Dim afMcClellanSummationIndex() As Single
            Dim nStartIDX As Integer
            Dim nLastNonZeroRecord As Integer

            If moIndicators.indMarketBreadth(CIndicatorLibBase.enuMarketBreadthIndicator.MarketBreadthMSI, nExchange, _
                                                SymbolData, afMcClellanSummationIndex, nLastNonZeroRecord, nStartIDX) = True Then
                Call CIndicatorLib.CleanData(afMcClellanSummationIndex)
                If afMcClellanSummationIndex.Length < SymbolData.NumRec Then ReDim Preserve afMcClellanSummationIndex(SymbolData.NumRec - 1)
            Else
                _SetVBAFailure(True)
                ReDim afMcClellanSummationIndex(SymbolData.NumRec - 1)
            End If

            Return afMcClellanSummationIndex

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNative)
            ' Same filter-and-log path as MB_McClellanOscillator. On a logged exception the script
            ' gets Nothing instead of an array.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNative)

        End Try
    End Function

    ''' <summary>
    ''' Two-stage result: the PCRE breadth series is fetched first and then smoothed by
    ''' indSimpleMovAvg over nPeriods. Only the smoothed array is returned, and the raw series never
    ''' reaches the caller.
    ''' </summary>
    <Editor.COTLanguageFunctions(), _
    Editor.CProperty("MB_PCRE", "VTIndi100.CMarketBreadthPCRE", "Market Breadth", _
    Editor.CProperty.enuLongsShorts.Both)> _
   Public Function MB_PutCallRatioEquities(ByVal nPeriods As Integer) As Single()
        Dim sNative As String = String.Empty
        Try
            Dim afPutCallRatioEquities() As Single
            Dim afPutCallRatioEquitiesSMA() As Single
            Dim nStartIDX As Integer
            Dim nEndIDX As Integer

            ' No exchange parameter is taken, so the exchange is fixed at
            ' enuMarketBreadthExchange.undefined for this series.
            If moIndicators.indMarketBreadth(CIndicatorLibBase.enuMarketBreadthIndicator.MarketBreadthPCRE, _
                                                CIndicatorLibBase.enuMarketBreadthExchange.undefined, SymbolData, _
                                                afPutCallRatioEquities, nEndIDX, nStartIDX) = True Then
                ' The two indexes filled by indMarketBreadth are passed on directly, with nEndIDX
                ' in the first position and nStartIDX in the second. This is the reverse of the
                ' start-then-end order the math functions use. nPeriods is forwarded unchecked.
                If moIndicators.indSimpleMovAvg(nEndIDX, nStartIDX, afPutCallRatioEquities, nPeriods, afPutCallRatioEquitiesSMA) = True Then
                    Call CIndicatorLib.CleanData(afPutCallRatioEquitiesSMA)
                    ' Padding applies to the smoothed array, not the raw ratio series, using the
                    ' same rule as in the oscillator.
                    If afPutCallRatioEquitiesSMA.Length < SymbolData.NumRec Then ReDim Preserve afPutCallRatioEquitiesSMA(SymbolData.NumRec - 1)
                Else
                    ' Failure of the averaging step gives the same outcome as failure of the
                    ' breadth fetch below. The caller sees a zero array and the failure flag, but
                    ' cannot tell which stage failed.
                    _SetVBAFailure(True)
                    ReDim afPutCallRatioEquitiesSMA(SymbolData.NumRec - 1)
                End If
            Else
                ' Failure of the breadth fetch skips the averaging entirely. The output array is
                ' then built here from scratch.
                _SetVBAFailure(True)
                ReDim afPutCallRatioEquitiesSMA(SymbolData.NumRec - 1)
            End If

            Return afPutCallRatioEquitiesSMA

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNative)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNative)

        End Try
    End Function

    ''' <summary>
    ''' Same two-stage flow as MB_PutCallRatioEquities, with the PCRI series as the source of the
    ''' nPeriods average.
    ''' </summary>
    <Editor.COTLanguageFunctions(), _
    Editor.CProperty("MB_PCRI", "VTIndi100.CMarketBreadthPCRI", "Market Breadth", _
    Editor.CProperty.enuLongsShorts.Both)> _
   Public Function MB_PutCallRatioIndexes(ByVal nPeriods As Integer) As Single()
        Dim sNative As String = String.Empty
        Try
            Dim afPutCallRatioIndexes() As Single
            Dim afPutCallRatioIndexesSMA() As Single
            Dim nStartIDX As Integer
            Dim nEndIDX As Integer

            If moIndicators.indMarketBreadth(CIndicatorLibBase.enuMarketBreadthIndicator.MarketBreadthPCRI, _
                                                CIndicatorLibBase.enuMarketBreadthExchange.undefined, SymbolData, _
                                                afPutCallRatioIndexes, nEndIDX, nStartIDX) = True Then
                ' Index order and nPeriods forwarding match MB_PutCallRatioEquities.
                If moIndicators.indSimpleMovAvg(nEndIDX, nStartIDX, afPutCallRatioIndexes, nPeriods, afPutCallRatioIndexesSMA) = True Then
                    Call CIndicatorLib.CleanData(afPutCallRatioIndexesSMA)
                    If afPutCallRatioIndexesSMA.Length < SymbolData.NumRec Then ReDim Preserve afPutCallRatioIndexesSMA(SymbolData.NumRec - 1)
                Else
                    _SetVBAFailure(True)
                    ReDim afPutCallRatioIndexesSMA(SymbolData.NumRec - 1)
                End If
            Else
                _SetVBAFailure(True)
                ReDim afPutCallRatioIndexesSMA(SymbolData.NumRec - 1)
            End If

            Return afPutCallRatioIndexesSMA

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNative)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNative)

        End Try
    End Function

    ''' <summary>
    ''' Same two-stage flow as MB_PutCallRatioEquities, with the PCRT series as the source of the
    ''' nPeriods average.
    ''' </summary>
    <Editor.COTLanguageFunctions(), _
    Editor.CProperty("MB_PCRT", "VTIndi100.CMarketBreadthPCRT", "Market Breadth", _
    Editor.CProperty.enuLongsShorts.Both)> _
   Public Function MB_PutCallRatioTotal(ByVal nPeriods As Integer) As Single()
        Dim sNative As String = String.Empty
        Try
            Dim afPutCallRatioTotal() As Single
            Dim afPutCallRatioTotalSMA() As Single
            Dim nStartIDX As Integer
            Dim nEndIDX As Integer

            If moIndicators.indMarketBreadth(CIndicatorLibBase.enuMarketBreadthIndicator.MarketBreadthPCRT, _
                                                CIndicatorLibBase.enuMarketBreadthExchange.undefined, SymbolData, _
                                                afPutCallRatioTotal, nEndIDX, nStartIDX) = True Then
                ' Index order and nPeriods forwarding match MB_PutCallRatioEquities.
                If moIndicators.indSimpleMovAvg(nEndIDX, nStartIDX, afPutCallRatioTotal, nPeriods, afPutCallRatioTotalSMA) = True Then
                    Call CIndicatorLib.CleanData(afPutCallRatioTotalSMA)
                    If afPutCallRatioTotalSMA.Length < SymbolData.NumRec Then ReDim Preserve afPutCallRatioTotalSMA(SymbolData.NumRec - 1)
                Else
                    _SetVBAFailure(True)
                    ReDim afPutCallRatioTotalSMA(SymbolData.NumRec - 1)
                End If
            Else
                _SetVBAFailure(True)
                ReDim afPutCallRatioTotalSMA(SymbolData.NumRec - 1)
            End If

            Return afPutCallRatioTotalSMA

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNative)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNative)

        End Try
    End Function

    ''' <summary>
    ''' Takes no arguments and uses the undefined exchange. Otherwise it matches the oscillator
    ''' flow: clean, pad to SymbolData.NumRec, or return zeros on failure.
    ''' </summary>
    <Editor.COTLanguageFunctions(), _
    Editor.CProperty("MB_VIX", "VTIndi100.CMarketBreadthVIX", "Market Breadth", _
    Editor.CProperty.enuLongsShorts.Both)> _
   Public Function MB_VolatilityIndex() As Single()
        Dim sNative As String = String.Empty
        Try
            Dim afVolatilityIndex() As Single
            Dim nStartIDX As Integer
            Dim nLastNonZeroRecord As Integer

            If moIndicators.indMarketBreadth(CIndicatorLibBase.enuMarketBreadthIndicator.MarketBreadthVIX, _
                                                CIndicatorLibBase.enuMarketBreadthExchange.undefined, SymbolData, _
                                                afVolatilityIndex, nLastNonZeroRecord, nStartIDX) = True Then
                Call CIndicatorLib.CleanData(afVolatilityIndex)
                ' Pads with zeros up to SymbolData.NumRec when the series is shorter, as in the
                ' oscillator.
                If afVolatilityIndex.Length < SymbolData.NumRec Then ReDim Preserve afVolatilityIndex(SymbolData.NumRec - 1)
            Else
                _SetVBAFailure(True)
                ReDim afVolatilityIndex(SymbolData.NumRec - 1)
            End If

            Return afVolatilityIndex

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNative)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNative)

        End Try
    End Function

#End Region

#Region "   MATH"

    ''' <summary>
    ''' Runs indAbsoluteValue over every element of afData. Unlike the breadth functions, the result
    ''' is never padded to SymbolData.NumRec. Its length is whatever the indicator routine produced,
    ''' and the fallback is sized to the input.
    ''' </summary>
    <Editor.COTLanguageFunctions(), _
    Editor.CProperty("ABS", "", "Math", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function Absolute(ByVal afData() As Single) As Single()
        Dim sNative As String = String.Empty
        Try
            Dim afResult() As Single
            Dim nEndIdx, nStartIdx As Integer
            ' The range always spans the whole input. Example: a 100-element afData gives start 0
            ' and end 99. An empty array gives end -1, and a Nothing array raises at .Length and
            ' goes to the Catch filter.
            nStartIdx = 0
            nEndIdx = afData.Length - 1

            If moIndicators.indAbsoluteValue(nStartIdx, nEndIdx, afData, afResult) = True Then
                ' A False from CleanData sets the failure flag, but the array is still returned as
                ' CleanData left it.
                If CIndicatorLib.CleanData(afResult) = False Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' The fallback matches the input length. Example: 100 inputs give 100 zeros, and
                ' an empty input gives an empty array via ReDim (-1).
                ReDim afResult(afData.Length - 1)
            End If

            Return afResult

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNative)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNative)

        End Try
    End Function

    ''' <summary>
    ''' Follows the Absolute pattern with indACoSine: whole-range call, CleanData check, input-sized
    ''' zero fallback.
    ''' </summary>
    <Editor.COTLanguageFunctions(), _
     Editor.CProperty("ACOS", "", "Math", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function Acosine(ByVal afData() As Single) As Single()
        Dim sNative As String = String.Empty
        Try
            Dim afResult() As Single
            Dim nEndIdx, nStartIdx As Integer
            nStartIdx = 0
            nEndIdx = afData.Length - 1

            If moIndicators.indACoSine(nStartIdx, nEndIdx, afData, afResult) = True Then
                If CIndicatorLib.CleanData(afResult) = False Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Zero fallback sized to afData, not to SymbolData.NumRec.
                ReDim afResult(afData.Length - 1)
            End If

            Return afResult

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNative)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNative)

        End Try
    End Function

    ''' <summary>
    ''' Follows the Absolute pattern with indASine.
    ''' </summary>
    <Editor.COTLanguageFunctions(), _
    Editor.CProperty("ASIN", "", "Math", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function Asine(ByVal afData() As Single) As Single()
        Dim sNative As String = String.Empty
        Try
            Dim afResult() As Single
            Dim nEndIdx, nStartIdx As Integer
            nStartIdx = 0
            nEndIdx = afData.Length - 1

            If moIndicators.indASine(nStartIdx, nEndIdx, afData, afResult) = True Then
                If CIndicatorLib.CleanData(afResult) = False Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Zero fallback sized to afData.
                ReDim afResult(afData.Length - 1)
            End If

            Return afResult

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNative)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNative)

        End Try
    End Function

    ''' <summary>
    ''' Follows the Absolute pattern with indATan.
    ''' </summary>
    <Editor.COTLanguageFunctions(), _
     Editor.CProperty("ATAN", "", "Math", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function Atangent(ByVal afData() As Single) As Single()
        Dim sNative As String = String.Empty
        Try
            Dim afResult() As Single
            Dim nStartIdx, nEndIdx As Integer

            nStartIdx = 0
            nEndIdx = afData.Length - 1

            If moIndicators.indATan(nStartIdx, nEndIdx, afData, afResult) = True Then
                If CIndicatorLib.CleanData(afResult) = False Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ReDim afResult(afData.Length - 1)
            End If

            Return afResult

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNative)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNative)

        End Try
    End Function

    ''' <summary>
    ''' Two-input form that follows the Absolute pattern with indATan2. Both arrays go to the
    ''' routine together, and the caller gets one result array.
    ''' </summary>
    <Editor.COTLanguageFunctions(), _
     Editor.CProperty("ATAN2", "", "Math", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function Atangent2(ByVal afData1() As Single, ByVal afData2() As Single) As Single()
        Dim sNative As String = String.Empty
        Try
            Dim afResult() As Single
            Dim nEndIdx, nStartIdx As Integer

            nStartIdx = 0
            ' The end index comes from afData1 alone, and afData2's length is not compared here.
            ' Example: afData1 of 50 and afData2 of 40 still gives end index 49.
            nEndIdx = afData1.Length - 1
            If moIndicators.indATan2(nStartIdx, nEndIdx, afData1, afData2, afResult) = True Then
                If CIndicatorLib.CleanData(afResult) = False Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' The fallback is also sized from afData1, so its length matches the range given
                ' to indATan2.
                ReDim afResult(afData1.Length - 1)
            End If

            Return afResult

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNative)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNative)

        End Try
    End Function

    ''' <summary>
    ''' Follows the Absolute pattern with indCoSine.
    ''' </summary>
    <Editor.COTLanguageFunctions(), _
    Editor.CProperty("COS", "", "Math", Editor.CProperty.enuLongsShorts.Both)> _
   Public Function CoSine(ByVal afData() As Single) As Single()
        Dim sNative As String = String.Empty
        Try
            Dim afResult() As Single
            Dim nEndIdx, nStartIdx As Integer
            nStartIdx = 0
            nEndIdx = afData.Length - 1
            If moIndicators.indCoSine(nStartIdx, nEndIdx, afData, afResult) = True Then
                If CIndicatorLib.CleanData(afResult) = False Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Zero fallback sized to afData.
                ReDim afResult(afData.Length - 1)
            End If

            Return afResult

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNative)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNative)

        End Try
    End Function

    ''' <summary>
    ''' Follows the Absolute pattern with indCoSineH.
    ''' </summary>
    <Editor.COTLanguageFunctions(), _
     Editor.CProperty("COSH", "", "Math", Editor.CProperty.enuLongsShorts.Both)> _
   Public Function CoSineH(ByVal afData() As Single) As Single()
        Dim sNative As String = String.Empty
        Try
            Dim afResult() As Single
            Dim nEndIdx, nStartIdx As Integer
            nStartIdx = 0
            nEndIdx = afData.Length - 1
            If moIndicators.indCoSineH(nStartIdx, nEndIdx, afData, afResult) = True Then
                If CIndicatorLib.CleanData(afResult) = False Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Zero fallback sized to afData.
                ReDim afResult(afData.Length - 1)
            End If

            Return afResult

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNative)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNative)

        End Try
    End Function

    ''' <summary>
    ''' Parameterless form that runs the cumulative sum over the closing prices from SymbolData.
    ''' </summary>
    <Editor.COTLanguageFunctions(), _
    Editor.CProperty("CUMSUM", "", "Math", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function CumulativeSum() As Single()
        ' * Uses SymbolData.ArrClose
        Dim sNative As String = String.Empty
        Try
            ' Overload resolution by argument count sends this to CumulativeSum(afData), so it is
            ' not a recursive call. Assigning to the function name sets the return value. An
            ' exception logged inside that overload yields Nothing here.
            CumulativeSum = CumulativeSum(SymbolData.ArrClose())

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNative)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNative)

        End Try
    End Function

    ''' <summary>
    ''' Runs indCumulativeSum over the whole input, with the same CleanData check and input-sized
    ''' fallback as Absolute. Shares the CUMSUM attribute name with the parameterless overload.
    ''' </summary>
    <Editor.COTLanguageFunctions(), _
    Editor.CProperty("CUMSUM", "", "Math", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function CumulativeSum(ByVal afData() As Single) As Single()
        Dim sNative As String = String.Empty
        Try
            Dim afCumulativeSum() As Single
            Dim nStartIDX As Integer, nEndIDX As Integer

            nStartIDX = 0
            nEndIDX = afData.Length - 1
            If moIndicators.indCumulativeSum(nStartIDX, nEndIDX, afData, afCumulativeSum) = True Then
                If CIndicatorLib.CleanData(afCumulativeSum) = False Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Zero fallback sized to afData.
                ReDim afCumulativeSum(afData.Length - 1)
            End If

            Return afCumulativeSum

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNative)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNative)

        End Try
    End Function

    ''' <summary>
    ''' Follows the Absolute pattern with indExponential.
    ''' </summary>
    <Editor.COTLanguageFunctions(), _
    Editor.CProperty("EXP", "", "Math", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function Exponential(ByVal afData() As Single) As Single()
        Dim sNative As String = String.Empty
        Try
            Dim afResult() As Single
            Dim nStartIDX As Integer, nEndIDX As Integer

            nStartIDX = 0
            nEndIDX = afData.Length - 1
            If moIndicators.indExponential(nStartIDX, nEndIDX, afData, afResult) = True Then
                If CIndicatorLib.CleanData(afResult) = False Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Zero fallback sized to afData.
                ReDim afResult(afData.Length - 1)
            End If

            Return afResult

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNative)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNative)

        End Try
    End Function

    ''' <summary>
    ''' Follows the Absolute pattern with indFracPortion.
    ''' </summary>
    <Editor.COTLanguageFunctions(), _
     Editor.CProperty("FRAC", "", "Math", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function Fraction(ByVal afData() As Single) As Single()
        Dim sNative As String = String.Empty
        Try
            Dim afResult() As Single
            Dim nStartIDX As Integer, nEndIDX As Integer

            nStartIDX = 0
            nEndIDX = afData.Length - 1
            If moIndicators.indFracPortion(nStartIDX, nEndIDX, afData, afResult) = True Then
                If CIndicatorLib.CleanData(afResult) = False Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Zero fallback sized to afData.
                ReDim afResult(afData.Length - 1)
            End If

            Return afResult

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNative)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNative)

        End Try
    End Function

    ''' <summary>
    ''' Returns an Integer array instead of Single. Apart from the result type, it runs the same
    ''' whole-range call and input-sized fallback as the other math functions.
    ''' </summary>
    <Editor.COTLanguageFunctions(), _
    Editor.CProperty("INT", "", "Math", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function GetInt(ByVal afData() As Single) As Integer()
        Dim sNative As String = String.Empty
        Try
            Dim anResult() As Integer
            Dim nStartIDX As Integer, nEndIDX As Integer

            nStartIDX = 0
            nEndIDX = afData.Length - 1
            ' The success branch does nothing, so the Integer array goes back as indInteger filled
            ' it. No CleanData pass is made on it.
            If moIndicators.indInteger(nStartIDX, nEndIDX, afData, anResult) = True Then
            Else
                _SetVBAFailure(True)
                ' On failure the result is an Integer array of zeros with one element per input
                ' value.
                ReDim anResult(afData.Length - 1)
            End If

            Return anResult

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNative)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNative)

        End Try
    End Function

    ''' <summary>
    ''' Follows the Absolute pattern with indLog.
    ''' </summary>
    <Editor.COTLanguageFunctions(), _
    Editor.CProperty("LOG", "", "Math", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function Logarithm(ByVal afData() As Single) As Single()
        Dim sNative As String = String.Empty
        Try
            Dim afResult() As Single
            Dim nStartIDX As Integer, nEndIDX As Integer
            nStartIDX = 0
            nEndIDX = afData.Length - 1
            If moIndicators.indLog(nStartIDX, nEndIDX, afData, afResult) = True Then
                If CIndicatorLib.CleanData(afResult) = False Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Zero fallback sized to afData.
                ReDim afResult(afData.Length - 1)
            End If

            Return afResult

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNative)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNative)

        End Try
    End Function

    ''' <summary>
    ''' Follows the Absolute pattern with indLog10.
    ''' </summary>
    <Editor.COTLanguageFunctions(), _
    Editor.CProperty("LOG10", "", "Math", Editor.CProperty.enuLongsShorts.Both)> _
   Public Function Logarithm10(ByVal afData() As Single) As Single()
        Dim sNative As String = String.Empty
        Try
            Dim afResult() As Single
            Dim nStartIDX As Integer, nEndIDX As Integer
            nStartIDX = 0
            nEndIDX = afData.Length - 1
            If moIndicators.indLog10(nStartIDX, nEndIDX, afData, afResult) = True Then
                If CIndicatorLib.CleanData(afResult) = False Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Zero fallback sized to afData, as in every math function in this module.
                ReDim afResult(afData.Length - 1)
            End If

            Return afResult

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNative)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNative)

        End Try
    End Function

#End Region

End Module
