' Exposes volume-based and price-momentum indicators as script-callable functions, each a thin
' wrapper over a calculation method on moIndicators. Most indicators come in pairs: a short
' overload reads the current symbol's series from SymbolData and forwards them to a long overload
' that takes explicit arrays. Every long overload asks for the full range, from index 0 to the
' input length, and runs CleanData on the result. It raises the failure flag through
' _SetVBAFailure when either the calculation or CleanData reports False, and substitutes a
' zero-filled array of the input's length when the calculation itself fails. Exceptions accepted
' by the native-exception filter are logged with combined managed and native stack text. The
' module compiles only when IsNotProject is not defined.
#If Not IsNotProject Then
Partial Public Module _modIndicators


#Region " Functions "

    ''' <summary>This function returns the Negative Volume Index's values.</summary>
    <Editor.COTLanguageFunctions(), Editor.CProperty("NVI", "VTIndi100.CNegVolIndex", "Indicator", "", "", "C,V", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function NegativeVolumeIndex(ByVal afClose() As Single, ByVal afVolume() As Single) As Single()
        ' Declared outside the Try so that the Catch filter can write into it and the Catch body
        ' can read it afterwards; the empty start gives the log text a defined value.
        Dim sStackInfo As String = String.Empty
        ' Receives the output of indNegVolumeIndex. The same array is checked by CleanData,
        ' replaced on failure, and finally handed back through afData.
        Dim afReturn() As Single
        ' Kept apart from afReturn so the return value is set only after the whole Try body has
        ' finished; an exception caught before that point leaves it Nothing.
        Dim afData() As Single
        Try
            Dim nStartIndex As Integer = 0, nEndIndex As Integer = 0
            ' nEndIndex is the array length, one past the last valid index, so the request covers
            ' every bar; for 500 closes the range is 0 to 500. afVolume is taken to be aligned
            ' with afClose, because only the close length is used.
            nStartIndex = 0 : nEndIndex = afClose.Length
            ' A True result means afReturn holds the calculated series; False sends control to the
            ' fallback branch.
            If moIndicators.indNegVolumeIndex(nStartIndex, nEndIndex, _
                                              afClose, afVolume, afReturn) Then
                ' Only CleanData's boolean is checked. When it returns False, the failure flag is
                ' raised, but afReturn is still returned in whatever state the call left it.
                If Not VTIndi100.CIndicatorLib.CleanData(afReturn) Then
                    ' None of the functions here ever call _SetVBAFailure with False, so these
                    ' functions only raise the flag and never clear it.
                    _SetVBAFailure(True)
                End If
            Else
                ' Marks the run as failed before building a substitute result, so callers can tell
                ' the zeros that follow from real indicator values.
                _SetVBAFailure(True)
                ' ReDim without Preserve builds a new array of afClose.Length elements, all 0
                ' because Single defaults to zero, so callers still get one value per bar. With
                ' 500 closes this gives indexes 0 to 499; an empty input gives ReDim afReturn(-1),
                ' a zero-length array.
                ReDim afReturn(afClose.Length - 1)
            End If
            afData = afReturn
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStackInfo)
            ' The filter runs FilterNativeException before the stack unwinds, while
            ' DravoNo.modOTError.GetExceptionPointers still describes this exception, and writes its details
            ' into sStackInfo. Exceptions the filter rejects are not caught here and go on to the
            ' caller.
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackInfo, False)
        End Try
        ' Returns the cleaned result, the zero-filled fallback, or Nothing when a caught exception
        ' cut the Try body short.
        Return afData
    End Function

    ''' <summary>This function returns the On Balance Volume values.</summary>
    <Editor.COTLanguageFunctions(), Editor.CProperty("OBV", "VTIndi100.COnBalanceVolume", "Indicator", "", "", "C,V", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function OnBalanceVolume() As Single()
        Dim sStackInfo As String = String.Empty
        Dim afData() As Single
        Try
            ' Reads the current symbol's close and volume series from SymbolData and leaves all
            ' calculation, cleaning and failure handling to the two-array overload.
            afData = OnBalanceVolume(SymbolData.ArrClose, SymbolData.ArrVolume)
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStackInfo)
            ' Err.Number and Err.Description come from the VB Err object, which reflects the
            ' exception caught here. The logged text joins the managed stack trace with the native
            ' details the filter collected.
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackInfo, False)
        End Try
        ' Exceptions the inner overload's filter accepts are logged there and do not reach this
        ' Catch. This one therefore sees exceptions raised while reading SymbolData, or ones the
        ' inner filter let pass.
        Return afData
    End Function

    ''' <summary>This function returns the On Balance Volume values.</summary>
    <Editor.COTLanguageFunctions(), Editor.CProperty("OBV", "VTIndi100.COnBalanceVolume", "Indicator", "", "", "C,V", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function OnBalanceVolume(ByVal afClose() As Single, ByVal afVolume() As Single) As Single()
        Dim sStackInfo As String = String.Empty
        Dim afReturn() As Single
        Dim afData() As Single
        Try
            Dim nStartIndex As Integer = 0, nEndIndex As Integer = 0
            ' Follows the same full-range convention as the negative volume index: start at 0, end
            ' at the close count, with volume treated as aligned with close.
            nStartIndex = 0 : nEndIndex = afClose.Length
            ' indOnBalanceVol takes the same argument layout as indNegVolumeIndex: the range, then
            ' close, then volume, then the output array.
            If moIndicators.indOnBalanceVol(nStartIndex, nEndIndex, _
                                              afClose, afVolume, afReturn) Then
                If Not VTIndi100.CIndicatorLib.CleanData(afReturn) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' The fallback is sized from afClose, matching the range end, so the result length
                ' equals the close count whether or not the calculation succeeded.
                ReDim afReturn(afClose.Length - 1)
            End If
            afData = afReturn
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStackInfo)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackInfo, False)
        End Try
        Return afData
    End Function

    ''' <summary>This function returns the Parabolic SAR's values.</summary>
    <Editor.COTLanguageFunctions(), Editor.CProperty("SAR", "VTIndi100.CParabolicSAR", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function ParabolicSAR(ByVal fSARStep As Single, ByVal fSARMax As Single) As Single()
        Dim sStackInfo As String = String.Empty
        Dim afData() As Single
        Try
            ' fSARStep and fSARMax are passed through unchanged; no range check happens at this
            ' level, so any validation of the step against the maximum rests with indParabolicSAR.
            afData = ParabolicSAR(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, fSARStep, fSARMax)
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStackInfo)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackInfo, False)
        End Try
        Return afData
    End Function

    ''' <summary>This function returns the Parabolic SAR's values.</summary>
    <Editor.COTLanguageFunctions(), Editor.CProperty("SAR", "VTIndi100.CParabolicSAR", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function ParabolicSAR(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal fSARStep As Single, ByVal fSARMax As Single) As Single()
        Dim sStackInfo As String = String.Empty
        Dim afReturn() As Single
        Dim afData() As Single
        Try
            Dim nStartIndex As Integer = 0, nEndIndex As Integer = 0
            ' Only afHigh's length sets the range and the fallback size, so afLow and afClose are
            ' taken to be aligned bar for bar with the high series.
            nStartIndex = 0 : nEndIndex = afHigh.Length
            ' The step and maximum follow the three price arrays and come before the output array;
            ' reordering them here would silently swap their meaning.
            If moIndicators.indParabolicSAR(nStartIndex, nEndIndex, _
                                              afHigh, afLow, afClose, fSARStep, fSARMax, afReturn) Then
                If Not VTIndi100.CIndicatorLib.CleanData(afReturn) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' The fallback has afHigh.Length zeros, matching the range passed to the
                ' calculation.
                ReDim afReturn(afHigh.Length - 1)
            End If
            afData = afReturn
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStackInfo)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackInfo, False)
        End Try
        Return afData
    End Function

    ''' <summary>This function returns the Percentage Volume Oscillator's values.</summary>
    <Editor.COTLanguageFunctions(), Editor.CProperty("PCTVOL", "VTIndi100.CPercVolOscillator", "Indicator", "", "", "V", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function PercentageVolumeOscillator(ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()
        Dim sStackInfo As String = String.Empty
        Dim afData() As Single
        Try
            ' Only volume is needed. The two period counts are forwarded in the same order, so
            ' swapping them at a call site changes which one the calculation treats as first.
            afData = PercentageVolumeOscillator(SymbolData.ArrVolume, nPeriods1, nPeriods2)
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStackInfo)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackInfo, False)
        End Try
        Return afData
    End Function

    ''' <summary>This function returns the Percentage Volume Oscillator's values.</summary>
    <Editor.CProperty("PCTVOL", "VTIndi100.CPercVolOscillator", "Indicator", "", "", "V", Editor.CProperty.enuLongsShorts.Both), _
        Editor.COTLanguageFunctions()> _
    Public Function PercentageVolumeOscillator(ByVal afVolume() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()
        Dim sStackInfo As String = String.Empty
        Dim afReturn() As Single
        Dim afData() As Single
        Try
            Dim nStartIndex As Integer = 0, nEndIndex As Integer = 0
            ' Volume alone defines both the requested range and the fallback length.
            nStartIndex = 0 : nEndIndex = afVolume.Length
            ' No check here relates nPeriods1 to nPeriods2 or to the series length. A period
            ' longer than the data is left to the calculation to accept or reject, and a rejection
            ' ends in the zero-filled fallback.
            If moIndicators.indPercentageVolumeOscillator(nStartIndex, nEndIndex, _
                                              afVolume, nPeriods1, nPeriods2, afReturn) Then
                If Not VTIndi100.CIndicatorLib.CleanData(afReturn) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ReDim afReturn(afVolume.Length - 1)
            End If
            afData = afReturn
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStackInfo)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackInfo, False)
        End Try
        Return afData
    End Function

    ''' <summary>This function returns the Positive Volume Index's values.</summary>
    <Editor.COTLanguageFunctions(), Editor.CProperty("PVI", "VTIndi100.CPosVolIndex", "Indicator", "", "", "C,V", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function PositiveVolumeIndex() As Single()
        Dim sStackInfo As String = String.Empty
        Dim afData() As Single
        Try
            ' Uses the same inputs as the negative volume index: the current symbol's closes and
            ' volumes.
            afData = PositiveVolumeIndex(SymbolData.ArrClose, SymbolData.ArrVolume)
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStackInfo)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackInfo, False)
        End Try
        Return afData
    End Function

    ''' <summary>This function returns the Positive Volume Index's values.</summary>
    <Editor.CProperty("PVI", "VTIndi100.CPosVolIndex", "Indicator", "", "", "C,V", Editor.CProperty.enuLongsShorts.Both), _
        Editor.COTLanguageFunctions()> _
    Public Function PositiveVolumeIndex(ByVal afClose() As Single, ByVal afVolume() As Single) As Single()
        Dim sStackInfo As String = String.Empty
        Dim afReturn() As Single
        Dim afData() As Single
        Try
            Dim nStartIndex As Integer = 0, nEndIndex As Integer = 0
            nStartIndex = 0 : nEndIndex = afClose.Length
            ' indPosVolumeIndex has the same argument layout as indNegVolumeIndex, so the two
            ' volume-index functions differ only in the calculation they call.
            If moIndicators.indPosVolumeIndex(nStartIndex, nEndIndex, _
                                              afClose, afVolume, afReturn) Then
                If Not VTIndi100.CIndicatorLib.CleanData(afReturn) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ReDim afReturn(afClose.Length - 1)
            End If
            afData = afReturn
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStackInfo)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackInfo, False)
        End Try
        Return afData
    End Function

    ''' <summary>This function returns the PriceOscillator's values.</summary>
    <Editor.CProperty("PRO", "VTIndi100.CPriceOscillator", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both), _
     Editor.COTLanguageFunctions()> _
   Public Function PriceOscillator(ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()
        Dim sStackInfo As String = String.Empty
        Dim afData() As Single
        Try
            ' Applies the oscillator to the current symbol's closes, keeping the caller's period
            ' order.
            afData = PriceOscillator(SymbolData.ArrClose, nPeriods1, nPeriods2)
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStackInfo)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackInfo, False)
        End Try
        Return afData
    End Function

    ''' <summary>This function returns the PriceOscillator's values.</summary>
    <Editor.COTLanguageFunctions(), Editor.CProperty("PRO", "VTIndi100.CPriceOscillator", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function PriceOscillator(ByVal afData() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()
        Dim sStackInfo As String = String.Empty
        Dim afReturn() As Single
        ' In this function the input is named afData and the result afValues, the reverse of the
        ' volume functions above. A change here must keep the return on afValues, not on the input
        ' array.
        Dim afValues() As Single
        Try
            Dim nStartIndex As Integer = 0, nEndIndex As Integer = 0
            ' The range end comes from the input array itself, so any series of closes or other
            ' prices can be passed in.
            nStartIndex = 0 : nEndIndex = afData.Length
            If moIndicators.indPriceOscillator(nStartIndex, nEndIndex, _
                                              afData, nPeriods1, nPeriods2, afReturn) Then
                If Not VTIndi100.CIndicatorLib.CleanData(afReturn) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' On failure the zero-filled substitute matches the input length, so a 300-bar
                ' input still yields 300 values.
                ReDim afReturn(afData.Length - 1)
            End If
            afValues = afReturn
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStackInfo)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackInfo, False)
        End Try
        Return afValues
    End Function

    ''' <summary>This function returns the Price Rate of Change's values.</summary>
    <Editor.COTLanguageFunctions(), Editor.CProperty("ROC", "VTIndi100.CPriceRateChange", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both)> _
        Public Function PriceRateOfChange(ByVal nPeriods As Integer) As Single()
        Dim sStackInfo As String = String.Empty
        Dim afData() As Single
        Try
            ' Computes the rate of change over the current symbol's closes with a single period
            ' count.
            afData = PriceRateOfChange(SymbolData.ArrClose, nPeriods)
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStackInfo)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackInfo, False)
        End Try
        Return afData
    End Function

    ''' <summary>This function returns the Price Rate of Change's values.</summary>
    <Editor.COTLanguageFunctions(), Editor.CProperty("ROC", "VTIndi100.CPriceRateChange", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both)> _
        Public Function PriceRateOfChange(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()
        Dim sStackInfo As String = String.Empty
        Dim afReturn() As Single
        Dim afValues() As Single
        Try
            Dim nStartIndex As Integer = 0, nEndIndex As Integer = 0
            nStartIndex = 0 : nEndIndex = afData.Length
            ' Only one period count is passed. For a period of 10 on 300 closes the request still
            ' spans 0 to 300, and the content of the earliest bars is decided by
            ' indPriceRateOfChange and CleanData, not here.
            If moIndicators.indPriceRateOfChange(nStartIndex, nEndIndex, _
                                              afData, nPeriods, afReturn) Then
                If Not VTIndi100.CIndicatorLib.CleanData(afReturn) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ReDim afReturn(afData.Length - 1)
            End If
            afValues = afReturn
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStackInfo)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackInfo, False)
        End Try
        Return afValues
    End Function

    ''' <summary>This function returns the Random Walk High values.</summary>
    <Editor.COTLanguageFunctions(), Editor.CProperty("RWI_HIGH", "VTIndi100.CRandomWalk", "Indicator", _
    "", "", "H,L,C", _
    Editor.CProperty.enuLongsShorts.Longs)> Public Function RandomWalkHigh(ByVal nLBMin As Integer, ByVal nLBMax As Integer) As Single()
        Dim sStackInfo As String = String.Empty
        Dim afData() As Single
        Try
            ' The attribute marks this form for longs; it uses the same three price series and
            ' lookback bounds as RandomWalkLow.
            afData = RandomWalkHigh(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, nLBMin, nLBMax)
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStackInfo)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackInfo, False)
        End Try
        Return afData
    End Function

    ''' <summary>This function returns the Random Walk High values.</summary>
    <Editor.COTLanguageFunctions(), Editor.CProperty("RWI_HIGH", "VTIndi100.CRandomWalk", "Indicator", _
       "", "", "H,L,C", _
       Editor.CProperty.enuLongsShorts.Longs)> _
        Public Function RandomWalkHigh(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nLBMin As Integer, ByVal nLBMax As Integer) As Single()
        Dim sStackInfo As String = String.Empty
        ' indRandomWalk fills three outputs in one call; this function returns only afRWHigh and
        ' discards afRWLow and afValues.
        Dim afRWHigh() As Single
        Dim afRWLow() As Single
        Dim afValues() As Single
        Dim afData() As Single
        Try
            Dim nStartIndex As Integer = 0, nEndIndex As Integer = 0
            nStartIndex = 0 : nEndIndex = afHigh.Length
            ' nLBMin and nLBMax are forwarded unchecked, so a minimum above the maximum reaches
            ' indRandomWalk as given.
            If moIndicators.indRandomWalk(nStartIndex, nEndIndex, _
                                              afHigh, afLow, afClose, nLBMin, nLBMax, _
                                              afRWHigh, afRWLow, afValues) Then
                ' Only the high series is cleaned and checked, because it is the only one
                ' returned; a problem confined to afRWLow does not raise the failure flag here.
                If Not VTIndi100.CIndicatorLib.CleanData(afRWHigh) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Only afRWHigh is resized on failure, since the other two outputs are never read
                ' in this function.
                ReDim afRWHigh(afHigh.Length - 1)
            End If
            afData = afRWHigh
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStackInfo)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackInfo, False)
        End Try
        Return afData
    End Function

    ''' <summary>This function returns the Random Walk Low values.</summary>
    <Editor.COTLanguageFunctions(), Editor.CProperty("RWI_LOW", "VTIndi100.CRandomWalk", "Indicator", _
    "", "", "H,L,C", _
    Editor.CProperty.enuLongsShorts.Shorts)> Public Function RandomWalkLow(ByVal nLBMin As Integer, ByVal nLBMax As Integer) As Single()
        Dim sStackInfo As String = String.Empty
        Dim afData() As Single
        Try
            ' Takes the same inputs as RandomWalkHigh, so calling both runs indRandomWalk twice
            ' over the same data; this form is marked for shorts rather than longs.
            afData = RandomWalkLow(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, nLBMin, nLBMax)
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStackInfo)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackInfo, False)
        End Try
        Return afData
    End Function

    ''' <summary>This function returns the Random Walk Low values.</summary>
     <Editor.CProperty("RWI_LOW", "VTIndi100.CRandomWalk", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Shorts), _
        Editor.COTLanguageFunctions()> _
    Public Function RandomWalkLow(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nLBMin As Integer, ByVal nLBMax As Integer) As Single()
        Dim sStackInfo As String = String.Empty
        Dim afRWHigh() As Single
        Dim afRWLow() As Single
        Dim afValues() As Single
        Dim afData() As Single
        Try
            Dim nStartIndex As Integer = 0, nEndIndex As Integer = 0
            nStartIndex = 0 : nEndIndex = afHigh.Length
            If moIndicators.indRandomWalk(nStartIndex, nEndIndex, _
                                              afHigh, afLow, afClose, nLBMin, nLBMax, _
                                              afRWHigh, afRWLow, afValues) Then
                ' Cleans and checks only the low series, the mirror of the high function; afRWHigh
                ' and afValues are dropped.
                If Not VTIndi100.CIndicatorLib.CleanData(afRWLow) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' The fallback is sized from afHigh, as in the calculation range, even though the
                ' low series is the one being returned.
                ReDim afRWLow(afHigh.Length - 1)
            End If
            afData = afRWLow
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStackInfo)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackInfo, False)
        End Try
        Return afData
    End Function

    ''' <summary>This function returns the Relative Strength's values.</summary>
    <Editor.COTLanguageFunctions(), Editor.CProperty("RS", "VTIndi100.CRelativeStrength", "Indicator", "", "", "", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function RelativeStrength(ByVal nPeriods As Integer, ByVal sRefSymbol As String) As Single()
        Dim sStackInfo As String = String.Empty
        Dim afData() As Single
        Try
            ' Passes the current symbol's closes as the series to compare against the closes of
            ' sRefSymbol.
            afData = RelativeStrength(SymbolData.ArrClose, nPeriods, sRefSymbol)
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStackInfo)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackInfo, False)
        End Try
        Return afData
    End Function

    ''' <summary>This function returns the Relative Strength's values.</summary>
    <Editor.COTLanguageFunctions(), Editor.CProperty("RS", "VTIndi100.CRelativeStrength", "Indicator", "", "", "", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function RelativeStrength(ByVal afData() As Single, ByVal nPeriods As Integer, ByVal sRefSymbol As String) As Single()
        Dim sStackInfo As String = String.Empty
        Dim afReturn() As Single
        Dim afValues() As Single
        Try
            Dim nStartIndex As Integer = 0, nEndIndex As Integer = 0
            ' The range comes from afData alone. The reference closes from GetClose are passed
            ' without a length check here, so any alignment between the two series is handled
            ' inside indRelativeStrength.
            nStartIndex = 0 : nEndIndex = afData.Length
            ' This overload fixes the unit to PointsValue. GetClose runs inside the Try on every
            ' call, so a failed lookup of sRefSymbol goes through the same exception filter.
            If moIndicators.indRelativeStrength(nStartIndex, nEndIndex, _
                                              nPeriods, DravoNo.enuUnitType.PointsValue, afData, GetClose(sRefSymbol), afReturn) Then
                If Not VTIndi100.CIndicatorLib.CleanData(afReturn) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ReDim afReturn(afData.Length - 1)
            End If
            afValues = afReturn
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStackInfo)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackInfo, False)
        End Try
        Return afValues
    End Function

    ''' <summary>This function returns the Relative Strength's values.</summary>
    <Editor.COTLanguageFunctions(), Editor.CProperty("RS", "VTIndi100.CRelativeStrength", "Indicator", _
        """$SPX""", "", "", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function RelativeStrength(ByVal nPeriods As Integer, ByVal sRefSymbol As String, ByVal nUnit As DravoNo.enuUnitType) As Single()
        Dim sStackInfo As String = String.Empty
        Dim afData() As Single
        Try
            ' Forwards nUnit unchanged; calling the two-argument form is equivalent to calling
            ' this one with enuUnitType.PointsValue.
            afData = RelativeStrength(SymbolData.ArrClose, nPeriods, sRefSymbol, nUnit)
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStackInfo)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackInfo, False)
        End Try
        Return afData
    End Function

    ''' <summary>This function returns the Relative Strength's values.</summary>
    <Editor.CProperty("RS", "VTIndi100.CRelativeStrength", "Indicator", _
        """$SPX""", "", "", Editor.CProperty.enuLongsShorts.Both), _
        Editor.COTLanguageFunctions()> _
    Public Function RelativeStrength(ByVal afData() As Single, ByVal nPeriods As Integer, ByVal sRefSymbol As String, ByVal nUnit As DravoNo.enuUnitType) As Single()
        Dim sStackInfo As String = String.Empty
        Dim afReturn() As Single
        Dim afValues() As Single
        Try
            Dim nStartIndex As Integer = 0, nEndIndex As Integer = 0
            nStartIndex = 0 : nEndIndex = afData.Length
            ' nUnit is passed straight through with no validation, so any enum value reaches
            ' indRelativeStrength as given; otherwise this body matches the fixed-unit overload.
            If moIndicators.indRelativeStrength(nStartIndex, nEndIndex, _
                                              nPeriods, nUnit, afData, GetClose(sRefSymbol), afReturn) Then
                If Not VTIndi100.CIndicatorLib.CleanData(afReturn) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' The substitute array takes afData's length, not that of the reference series.
                ReDim afReturn(afData.Length - 1)
            End If
            afValues = afReturn
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStackInfo)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackInfo, False)
        End Try
        Return afValues
    End Function

    ''' <summary>This function returns the Relative Strength Index's values.</summary>
    <Editor.CProperty("RSI", "VTIndi100.CRelStrengthIndex", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both), _
        Editor.COTLanguageFunctions()> _
    Public Function RelativeStrengthIndex(ByVal nPeriods As Integer) As Single()
        Dim sStackInfo As String = String.Empty
        Dim afData() As Single
        Try
            ' Forwards the current symbol's closes and nPeriods to RelativeStrengthIndex(afData,
            ' nPeriods); this wrapper adds only exception logging around that call.
            afData = RelativeStrengthIndex(SymbolData.ArrClose, nPeriods)
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStackInfo)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackInfo, False)
        End Try
        ' Returns Nothing if a caught exception prevented the assignment above; otherwise it
        ' returns the forwarded result.
        Return afData
    End Function

#End Region

End Module
#End If
