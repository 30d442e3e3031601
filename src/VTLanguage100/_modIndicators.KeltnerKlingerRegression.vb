Option Strict Off
Option Explicit On

Imports VTIndi100
Imports DravoNo
Imports Editor

Partial Public Module _modIndicators

#Region "G"
    ''' <summary>Gap Counter Down, Percent
    ''' <para>Category: Indicator</para>
    ''' <para>ID: GAP_DOWN</para></summary>
    ''' <param name="nPeriods"></param>
    ''' <param name="fValue"></param>
    ''' <param name="enuUnits"></param>
    ''' <param name="nATRPeriods"></param>
    ''' <returns>Y[]</returns>
    ''' <remarks>
    ''' <para>Returns a gap defined as the difference between the close of the previous day and the open of the current day that is greater
    ''' than the user-specified amount, which can be specified as a value (like 5.00), a percent (like 1.05%), or an multiple of the 
    ''' Average True Range (like 0.35 ATRs). A gap is confirmed when the open of the current day is higher for an upside gap, sometimes 
    ''' accompanied by price closing higher. A gap is confirmed when price closes in the direction of the gap.</para>
    ''' <para>INPUTS:
    ''' <list type="bullet">
    ''' <item>Periods - number of consecutive periods to count</item>
    ''' <item>Minimum Open - specifies the minimum value by which the close of the previous day can be different from the open of the current day and still be 
    ''' considered a gap. For an upside gap, the open of the current day must be higher than the close of the previous day plus this amount, sometimes
    ''' accompanied by price closing above the close of the previous day, in order for an upside gap to be confirmed. For a downside gap, the open
    ''' of the current day must be lower than the close of the previous day minus this amount, sometimes accompanied by price closing below the close
    ''' of the previous day, in order for a downside gap to be confirmed.</item>
    ''' <item>Units - specifies the units for the Minimum Open value. The following list shows the supported units:
    ''' <list type="number">
    ''' <item>Value - price units</item>
    ''' <item>Percent - percent of the close of the previous day</item>
    ''' <item>ATR - multiple of the Average True Range (ATR) of the previous day</item>
    '''  </list></item>
    ''' <item>ATR Periods - specifies the number of periods used to calculate the Average True Range.</item> 
    ''' </list></para>
    ''' </remarks>
    <CProperty("GAP_DOWN", "", "Indicator", "50,2,3,14", "", "O,H,L,C", CProperty.enuLongsShorts.Both)> <COTLanguageFunctions()> Public Function GapCounterDown(ByVal nPeriods As Integer, ByVal fValue As Single, ByVal enuUnits As enuPriceUnit, ByVal nATRPeriods As Integer) As Single()
        ' This is declared outside the Try because locals declared inside a Try block are out of
        ' scope in its Catch filter and handler, and both use this string.
        Dim sCallStack As String = String.Empty
        Try
            ' The current symbol's open, high, low and close arrays are read inside this Try, so a
            ' fault while fetching them is logged here rather than in the array overload.
            GapCounterDown = GapCounterDown(SymbolData.ArrOpen, SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, nPeriods, fValue, enuUnits, nATRPeriods)
        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sCallStack)
            ' This runs only when FilterNativeException returns True; otherwise the exception
            ' passes on to the caller. The filter runs before the stack unwinds, so the exception
            ' pointers still describe the fault. The function result is never assigned on this
            ' path, so the caller gets Nothing rather than an array.
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sCallStack, False)
        End Try
    End Function


    ''' <summary>Gap Counter Down, Percent
    ''' <para>Category: Indicator</para>
    ''' <para>ID: GAP_DOWN</para></summary>
    ''' <param name="afOpen"></param>
    ''' <param name="afHigh"></param>
    ''' <param name="afLow"></param>
    ''' <param name="afClose"></param>
    ''' <param name="nPeriods"></param>
    ''' <param name="fValue"></param>
    ''' <param name="enuUnits"></param>
    ''' <param name="nATRPeriods"></param>
    ''' <returns>Y[]</returns>
    ''' <remarks>
    ''' <para>Returns a gap defined as the difference between the close of the previous day and the open of the current day that is greater
    ''' than the user-specified amount, which can be specified as a value (like 5.00), a percent (like 1.05%), or an multiple of the 
    ''' Average True Range (like 0.35 ATRs). A gap is confirmed when the open of the current day is higher for an upside gap, sometimes 
    ''' accompanied by price closing higher. A gap is confirmed when price closes in the direction of the gap.</para>
    ''' <para>INPUTS:
    ''' <list type="bullet">
    ''' <item>Periods - number of consecutive periods to count</item>
    ''' <item>Minimum Open - specifies the minimum value by which the close of the previous day can be different from the open of the current day and still be 
    ''' considered a gap. For an upside gap, the open of the current day must be higher than the close of the previous day plus this amount, sometimes
    ''' accompanied by price closing above the close of the previous day, in order for an upside gap to be confirmed. For a downside gap, the open
    ''' of the current day must be lower than the close of the previous day minus this amount, sometimes accompanied by price closing below the close
    ''' of the previous day, in order for a downside gap to be confirmed.</item>
    ''' <item>Units - specifies the units for the Minimum Open value. The following list shows the supported units:
    ''' <list type="number">
    ''' <item>Value - price units</item>
    ''' <item>Percent - percent of the close of the previous day</item>
    ''' <item>ATR - multiple of the Average True Range (ATR) of the previous day</item>
    '''  </list></item>
    ''' <item>ATR Periods - specifies the number of periods used to calculate the Average True Range.</item> 
    ''' </list></para>
    ''' </remarks>
    <COTLanguageFunctions(), CProperty("GAP_DOWN", "", "Indicator", "50,2,3,14", "", "O,H,L,C", CProperty.enuLongsShorts.Both)> Public Function GapCounterDown(ByVal afOpen() As Single, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, _
                                                                       ByVal nPeriods As Integer, ByVal fValue As Single, ByVal enuUnits As enuPriceUnit, ByVal nATRPeriods As Integer) As Single()

        Dim sCallStack As String = String.Empty
        Try
            Dim nStartIndex As Integer
            Dim nStopIndex As Integer
            Dim bGapUp As Boolean
            Dim bPercentIsPrice As Boolean
            Dim afGap() As Single

            nStartIndex = 0
            ' afOpen alone sets the range and the size of the fallback array. The high, low and
            ' close arrays are not measured here, so they should hold the same number of bars.
            nStopIndex = afOpen.Length
            ' False selects downside gaps in the shared gap counter.
            bGapUp = False
            bPercentIsPrice = True

            ' indGapCounter fills afGap. A True result means the library computed the series;
            ' False leads to the zero-filled fallback below.
            If moIndicators.indGapCounter(nStartIndex, nStopIndex, afOpen, afHigh, afLow, afClose, nPeriods, fValue, enuUnits, _
                                               nATRPeriods, bGapUp, bPercentIsPrice, afGap) Then

                ' If cleaning fails, the script is flagged as failed but the computed values are
                ' still returned. Callers cannot tell a cleaning failure from a clean result by
                ' the array alone.
                If CIndicatorLib.CleanData(afGap) = False Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ' On failure the caller still gets an array of zeros, one per bar, so it can index
                ' it the same way as real output. With zero bars, ReDim (0 To -1) gives an empty
                ' array rather than an error.
                ReDim afGap(0 To afOpen.Length - 1)
            End If

            ' The result always has afOpen.Length entries unless an exception was caught.
            GapCounterDown = afGap


        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sCallStack)
            ' After a logged exception GapCounterDown returns Nothing, because the result was
            ' never assigned.
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sCallStack, False)
        End Try
    End Function

    ''' <summary>Gap Counter Up, Percent
    ''' <para>Category: Indicator</para>
    ''' <para>ID: GAP_UP</para></summary>
    ''' <param name="nPeriods"></param>
    ''' <param name="fValue"></param>
    ''' <param name="enuUnits"></param>
    ''' <param name="nATRPeriods"></param>
    ''' <returns>Y[]</returns>
    ''' <remarks>
    ''' <para>Returns a gap defined as the difference between the close of the previous day and the open of the current day that is less
    ''' than the user-specified amount, which can be specified as a value (like 5.00), a percent (like 1.05%), or a multiple of the 
    ''' Average True Range (like 0.35 ATRs). A gap is confirmed when the open of the current day is higher for an upside gap, sometimes 
    ''' accompanied by price closing higher. A gap is confirmed when price closes in the direction of the gap.</para>
    ''' <para>INPUTS:
    ''' <list type="bullet">
    ''' <item>Periods - number of consecutive periods to count</item>
    ''' <item>Minimum Open - specifies the minimum value by which the close of the previous day can be different from the open of the current day and still be 
    ''' considered a gap. For an upside gap, the open of the current day must be higher than the close of the previous day plus this amount, sometimes
    ''' accompanied by price closing above the close of the previous day, in order for an upside gap to be confirmed. For a downside gap, the open
    ''' of the current day must be lower than the close of the previous day minus this amount, sometimes accompanied by price closing below the close
    ''' of the previous day, in order for a downside gap to be confirmed.</item>
    ''' <item>Units - specifies the units for the Minimum Open value. The following list shows the supported units:
    ''' <list type="number">
    ''' <item>Value - price units</item>
    ''' <item>Percent - percent of the close of the previous day</item>
    ''' <item>ATR - multiple of the Average True Range (ATR) of the previous day</item>
    '''  </list></item>
    ''' <item>ATR Periods - specifies the number of periods used to calculate the Average True Range.</item> 
    ''' </list></para>
    ''' </remarks>
    <CProperty("GAP_UP", "", "Indicator", "50,2,3,14", "", "O,H,L,C", CProperty.enuLongsShorts.Both), COTLanguageFunctions()> Public Function GapCounterUp(ByVal nPeriods As Integer, ByVal fValue As Single, ByVal enuUnits As enuPriceUnit, ByVal nATRPeriods As Integer) As Single()
        Dim sCallStack As String = String.Empty
        Try
            ' Fetching the current symbol's price arrays happens inside this Try, so a fault there
            ' is logged at this level.
            GapCounterUp = GapCounterUp(SymbolData.ArrOpen, SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, nPeriods, fValue, enuUnits, nATRPeriods)
        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sCallStack)
            ' If the array overload caught its own exception, it returned Nothing, and that
            ' Nothing passes straight through here.
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sCallStack, False)
        End Try
    End Function

    ''' <summary>Gap Counter Up, Percent
    ''' <para>Category: Indicator</para>
    ''' <para>ID: GAP_UP</para></summary>
    ''' <param name="afOpen"></param>
    ''' <param name="afHigh"></param>
    ''' <param name="afLow"></param>
    ''' <param name="afClose"></param>
    ''' <param name="nPeriods"></param>
    ''' <param name="fValue"></param>
    ''' <param name="enuUnits"></param>
    ''' <param name="nATRPeriods"></param>
    ''' <returns>Y[]</returns>
    ''' <remarks>
    ''' <para>Returns a gap defined as the difference between the close of the previous day and the open of the current day that is less
    ''' than the user-specified amount, which can be specified as a value (like 5.00), a percent (like 1.05%), or a multiple of the 
    ''' Average True Range (like 0.35 ATRs). A gap is confirmed when the open of the current day is higher for an upside gap, sometimes 
    ''' accompanied by price closing higher. A gap is confirmed when price closes in the direction of the gap.</para>
    ''' <para>INPUTS:
    ''' <list type="bullet">
    ''' <item>Periods - number of consecutive periods to count</item>
    ''' <item>Minimum Open - specifies the minimum value by which the close of the previous day can be different from the open of the current day and still be 
    ''' considered a gap. For an upside gap, the open of the current day must be higher than the close of the previous day plus this amount, sometimes
    ''' accompanied by price closing above the close of the previous day, in order for an upside gap to be confirmed. For a downside gap, the open
    ''' of the current day must be lower than the close of the previous day minus this amount, sometimes accompanied by price closing below the close
    ''' of the previous day, in order for a downside gap to be confirmed.</item>
    ''' <item>Units - specifies the units for the Minimum Open value. The following list shows the supported units:
    ''' <list type="number">
    ''' <item>Value - price units</item>
    ''' <item>Percent - percent of the close of the previous day</item>
    ''' <item>ATR - multiple of the Average True Range (ATR) of the previous day</item>
    '''  </list></item>
    ''' <item>ATR Periods - specifies the number of periods used to calculate the Average True Range.</item> 
    ''' </list></para>
    ''' </remarks>
    <CProperty("GAP_UP", "", "Indicator", "50,2,3,14", "", "O,H,L,C", CProperty.enuLongsShorts.Both), COTLanguageFunctions()> Public Function GapCounterUp(ByVal afOpen() As Single, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, _
                                                                     ByVal nPeriods As Integer, ByVal fValue As Single, ByVal enuUnits As enuPriceUnit, ByVal nATRPeriods As Integer) As Single()
        Dim sCallStack As String = String.Empty
        Try
            Dim bGapUp As Boolean
            Dim bPercentIsPrice As Boolean
            Dim afGap() As Single

            ' True selects upside gaps in the shared gap counter.
            bGapUp = True
            bPercentIsPrice = False

            ' The range is 0 to afOpen.Length, the same as GapCounterDown. afOpen alone sets the
            ' range and the fallback size.
            If moIndicators.indGapCounter(0, afOpen.Length, afOpen, afHigh, afLow, afClose, nPeriods, fValue, enuUnits, _
                                               nATRPeriods, bGapUp, bPercentIsPrice, afGap) Then

                ' A cleaning failure flags the script, but afGap is still returned with its
                ' computed values.
                If CIndicatorLib.CleanData(afGap) = False Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ' The fallback is zeros, one per bar of afOpen. An empty afOpen gives an empty
                ' array.
                ReDim afGap(0 To afOpen.Length - 1)
            End If

            GapCounterUp = afGap

        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sCallStack)
            ' Because no value was assigned, the caller receives Nothing after a logged exception.
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sCallStack, False)
        End Try
    End Function

    ''' <summary>Highest High
    ''' <para>Category: Indicator</para>
    ''' <para>ID: HHV</para></summary>
    ''' <param name="nPeriods"></param>
    ''' <returns>Y[]</returns>
    ''' <remarks>
    ''' <para>Returns the highest high for the specified number of periods. It looks in the past Y number of periods from the current 
    ''' bar (including the current bar) and returns the highest value. It will look back fewer periods if there is not enough data 
    ''' available yet (near the beginning of the chart).</para>
    ''' <para>INPUTS:
    ''' <list type="bullet">
    ''' <item>Highs - price values to plot</item>
    ''' <item>Periods - number of periods to trace back</item>
    ''' </list>
    ''' </para>
    ''' </remarks>
    <CProperty("HHV", "VTIndi100.CHighestHigh", "Indicator", "", "", "H", CProperty.enuLongsShorts.Both), COTLanguageFunctions()> Public Function HighestHigh(ByVal nPeriods As Integer) As Single()
        Dim sCallStack As String = String.Empty
        Try
            ' Only the high prices of the current symbol are used.
            HighestHigh = HighestHigh(SymbolData.ArrHigh, nPeriods)
        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sCallStack)
            ' The result is Nothing if an exception was logged here or in the array overload.
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sCallStack, False)
        End Try
    End Function

    ''' <summary>Highest High
    ''' <para>Category: Indicator</para>
    ''' <para>ID: HHV</para></summary>
    ''' <param name="afData"></param>
    ''' <param name="nPeriods"></param>
    ''' <returns>Y[]</returns>
    ''' <remarks>
    ''' <para>Returns the highest high for the specified number of periods. It looks in the past Y number of periods from the current 
    ''' bar (including the current bar) and returns the highest value. It will look back fewer periods if there is not enough data 
    ''' available yet (near the beginning of the chart).</para>
    ''' <para>INPUTS:
    ''' <list type="bullet">
    ''' <item>Highs - price values to plot</item>
    ''' <item>Periods - number of periods to trace back</item>
    ''' </list>
    ''' </para>
    ''' </remarks>
    <CProperty("HHV", "VTIndi100.CHighestHigh", "Indicator", "", "", "H", CProperty.enuLongsShorts.Both), COTLanguageFunctions()> Public Function HighestHigh(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()
        Dim sCallStack As String = String.Empty
        Try
            Dim nStartIndex As Integer
            Dim nStopIndex As Integer
            Dim afHighestHigh() As Single

            nStartIndex = 0
            ' The stop index is the array length; for example, 250 bars pass the range 0 to 250.
            nStopIndex = afData.Length

            ' The library fills afHighestHigh. On False no values are trusted and the zero
            ' fallback below is used.
            If moIndicators.indHighestHigh(nStartIndex, nStopIndex, afData, nPeriods, afHighestHigh) Then
                ' If cleaning fails, the script is flagged, but the cleaned array is still the
                ' return value.
                If CIndicatorLib.CleanData(afHighestHigh) = False Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ' The zero-filled fallback keeps one entry per input bar, so the output always
                ' lines up with afData.
                ReDim afHighestHigh(0 To afData.Length - 1)
            End If

            HighestHigh = afHighestHigh

        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sCallStack)
            ' After a logged exception HighestHigh returns Nothing instead of an array.
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sCallStack, False)
        End Try
    End Function

#End Region

#Region "I"
    ''' <summary>Inertia
    ''' <para>Category: Indicator</para>
    ''' <para>ID: INERTIA</para></summary>
    ''' <param name="nRVIPeriods"></param>
    ''' <param name="nStdDevs"></param>
    ''' <param name="nMovAvgPeriods"></param>
    ''' <returns>Y[]</returns>
    ''' <remarks>
    ''' <para> Inertia measures the historical confidence in a trend by correlating the Relative Volatility Index (a measure of the difference 
    ''' of the standard deviation of price movement above a moving average for time period compared to price movement below the moving average for
    ''' a given time period) to a smoothing moving average of the same. It uses ease of movement as a confirmation of the continuation of 
    ''' a trend. When Inertia is above a user-defined level, such as 10 or 20, the trend is defined to be going to continue; when it drops 
    ''' below the user-defined level, this indicates the end of a trend or congestion region.</para> 
    ''' <para>
    ''' INPUTS:
    ''' <list type="bullet">
    ''' <item>High - high price values</item>
    ''' <item>Low - low price values</item>
    ''' <item>Relative Volatility Index Periods - number of periods to use in the calculation of the Relative Volatility Index</item>
    ''' <item>Standard Deviations - number of standard deviations to expand the moving average before a value is counted in the 
    ''' RVI</item>
    ''' <item>Moving Average Periods - the number of periods to average together for the Moving Average Periods value. In this case, the 
    ''' Moving Average Periods defines how smooth the Inertia will be.</item>
    ''' </list>
    ''' </para>
    ''' </remarks>
    <CProperty("INERTIA", "VTIndi100.CInertia", "Indicator", "", "", "H,L", CProperty.enuLongsShorts.Both), COTLanguageFunctions()> Public Function Inertia(ByVal nRVIPeriods As Integer, ByVal nStdDevs As Integer, ByVal nMovAvgPeriods As Integer) As Single()
        Dim sCallStack As String = String.Empty
        Try
            ' The current symbol's highs and lows are passed; Inertia takes no close or volume.
            Inertia = Inertia(SymbolData.ArrHigh, SymbolData.ArrLow, nRVIPeriods, nStdDevs, nMovAvgPeriods)
        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sCallStack)
            ' A Nothing result from the array overload is passed on unchanged.
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sCallStack, False)
        End Try
    End Function

    ''' <summary>Inertia
    ''' <para>Category: Indicator</para>
    ''' <para>ID: INERTIA</para></summary>
    ''' <param name="afHigh"></param>
    ''' <param name="afLow"></param>
    ''' <param name="nRVIPeriods"></param>
    ''' <param name="nStdDevs"></param>
    ''' <param name="nMovAvgPeriods"></param>
    ''' <returns>Y[]</returns>
    ''' <remarks>
    ''' <para> Inertia measures the historical confidence in a trend by correlating the Relative Volatility Index (a measure of the difference 
    ''' of the standard deviation of price movement above a moving average for time period compared to price movement below the moving average for
    ''' a given time period) to a smoothing moving average of the same. It uses ease of movement as a confirmation of the continuation of 
    ''' a trend. When Inertia is above a user-defined level, such as 10 or 20, the trend is defined to be going to continue; when it drops 
    ''' below the user-defined level, this indicates the end of a trend or congestion region.</para> 
    ''' <para>
    ''' INPUTS:
    ''' <list type="bullet">
    ''' <item>High - high price values</item>
    ''' <item>Low - low price values</item>
    ''' <item>Relative Volatility Index Periods - number of periods to use in the calculation of the Relative Volatility Index</item>
    ''' <item>Standard Deviations - number of standard deviations to expand the moving average before a value is counted in the 
    ''' RVI</item>
    ''' <item>Moving Average Periods - the number of periods to average together for the Moving Average Periods value. In this case, the 
    ''' Moving Average Periods defines how smooth the Inertia will be.</item>
    ''' </list>
    ''' </para>
    ''' </remarks>
    <CProperty("INERTIA", "VTIndi100.CInertia", "Indicator", "", "", "H,L", CProperty.enuLongsShorts.Both), COTLanguageFunctions()> Public Function Inertia(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal nRVIPeriods As Integer, ByVal nStdDevs As Integer, ByVal nMovAvgPeriods As Integer) As Single()
        Dim sCallStack As String = String.Empty
        Try
            Dim nStartIndex As Integer
            Dim nStopIndex As Integer
            Dim afInertia() As Single

            nStartIndex = 0
            ' afHigh sets the range and the fallback size; afLow is not measured, so it should
            ' hold the same number of bars.
            nStopIndex = afHigh.Length

            ' nStdDevs is an Integer here, so fractional standard-deviation multiples cannot be
            ' passed through this function.
            If moIndicators.indInertia(nStartIndex, nStopIndex, afHigh, afLow, nRVIPeriods, nStdDevs, nMovAvgPeriods, afInertia) Then
                ' A cleaning failure flags the script but still returns afInertia.
                If CIndicatorLib.CleanData(afInertia) = False Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ' The fallback array holds zeros, one per bar of afHigh.
                ReDim afInertia(0 To afHigh.Length - 1)
            End If

            Inertia = afInertia

        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sCallStack)
            ' Inertia returns Nothing when this handler runs, because the result was never
            ' assigned.
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sCallStack, False)
        End Try
    End Function

#End Region

#Region "K"
    ''' <summary>Keltner Channel Lower
    ''' <para>Category: Indicator</para>
    ''' <para>ID: KLT_LOWER</para></summary>
    ''' <param name="nPeriods"></param>
    ''' <returns>Y[]</returns>
    ''' <remarks>
    ''' <para> Keltner Channel Lower creates a band below Linda Bradford Raschke’s modification of the Keltner Channel that includes two 
    ''' Exponential Moving Averages (EMAs) (one of the Highs and one of the Lows after adjusting for Highs and Lows relative to a Linear
    '''  Regression Curve). Usually these bands alert you to short-term tops and bottoms, or reversals, and represent reversal zones. </para> 
    ''' <para>
    ''' INPUTS:
    ''' <list type="bullet">
    ''' <item>High - high price values to plot</item>
    ''' <item>Low - low price values to plot</item>
    ''' <item>Close - Close values</item>
    ''' </list>
    ''' </para>
    ''' </remarks>
    <CProperty("KLT_LOWER", "VTIndi100.CKeltnerChannel", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.Shorts), COTLanguageFunctions()> Public Function KeltnerChannelLower(ByVal nPeriods As Integer) As Single()
        Dim sCallStack As String = String.Empty
        Try
            ' The current symbol's high, low and close arrays are all passed even though only the
            ' lower band is kept.
            KeltnerChannelLower = KeltnerChannelLower(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, nPeriods)
        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sCallStack)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sCallStack, False)
        End Try
    End Function

    ''' <summary>Keltner Channel Lower
    ''' <para>Category: Indicator</para>
    ''' <para>ID: KLT_LOWER</para></summary>
    ''' <param name="afHigh"></param>
    ''' <param name="afLow"></param>
    ''' <param name="afClose"></param>
    ''' <param name="nPeriods"></param>
    ''' <returns>Y[]</returns>
    ''' <remarks>
    ''' <para> Keltner Channel Lower creates a band below Linda Bradford Raschke’s modification of the Keltner Channel that includes two 
    ''' Exponential Moving Averages (EMAs) (one of the Highs and one of the Lows after adjusting for Highs and Lows relative to a Linear 
    ''' Regression Curve). Usually these bands alert you to short-term tops and bottoms, or reversals, and represent reversal zones. </para> 
    ''' <para>
    ''' INPUTS:
    ''' <list type="bullet">
    ''' <item>High - high price values to plot</item>
    ''' <item>Low - low price values to plot</item>
    ''' <item>Close - Close values</item>
    ''' </list>
    ''' </para>
    ''' </remarks>
    <CProperty("KLT_LOWER", "VTIndi100.CKeltnerChannel", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.Shorts), COTLanguageFunctions()> Public Function KeltnerChannelLower(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nPeriods As Integer) As Single()
        Dim sCallStack As String = String.Empty
        Try
            Dim nStartIndex As Integer
            Dim nStopIndex As Integer
            Dim afUpper() As Single
            Dim afLower() As Single

            nStartIndex = 0
            ' afHigh alone sets the range and the fallback size; afLow and afClose are not
            ' measured here.
            nStopIndex = afHigh.Length

            ' One call fills both the upper and lower bands. Only afLower is cleaned and returned,
            ' so fetching both bands runs the channel calculation twice.
            If moIndicators.indKeltnerChannel(nStartIndex, nStopIndex, afHigh, afLow, afClose, nPeriods, afUpper, afLower) Then
                ' Only the lower band is cleaned, since it is the only one returned.
                If CIndicatorLib.CleanData(afLower) = False Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ' On failure the lower band becomes zeros, one per bar of afHigh.
                ReDim afLower(0 To afHigh.Length - 1)
            End If

            KeltnerChannelLower = afLower

        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sCallStack)
            ' After a logged exception the lower band is Nothing, not a zero array.
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sCallStack, False)
        End Try
    End Function

    ''' <summary>Keltner Channel Upper
    ''' <para>Category: Indicator</para>
    ''' <para>ID: KLT_UPPER</para></summary>
    ''' <param name="nPeriods"></param>
    ''' <returns>Y[]</returns>
    ''' <remarks>
    ''' <para> Keltner Channel Upper creates a band above the Keltner Channel, the upper counterpart of Keltner Channel Lower.
    ''' Usually these bands alert you to short-term tops and bottoms, or reversals, and represent reversal zones. </para> 
    ''' <para>
    ''' INPUTS:
    ''' <list type="bullet">
    ''' <item>High - high price values to plot</item>
    ''' <item>Low - low price values to plot</item>
    ''' <item>Close - Close values</item>
    ''' </list>
    ''' </para>
    ''' </remarks>
    <COTLanguageFunctions(), CProperty("KLT_UPPER", "VTIndi100.CKeltnerChannel", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.Longs)> Public Function KeltnerChannelUpper(ByVal nPeriods As Integer) As Single()
        Dim sCallStack As String = String.Empty
        Try
            ' This is the same source data as KeltnerChannelLower; the two differ only in which
            ' band is kept.
            KeltnerChannelUpper = KeltnerChannelUpper(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, nPeriods)
        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sCallStack)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sCallStack, False)
        End Try
    End Function

    ''' <summary>Keltner Channel Upper
    ''' <para>Category: Indicator</para>
    ''' <para>ID: KLT_UPPER</para></summary>
    ''' <param name="afHigh"></param>
    ''' <param name="afLow"></param>
    ''' <param name="afClose"></param>
    ''' <param name="nPeriods"></param>
    ''' <returns>Y[]</returns>
    ''' <remarks>
    ''' <para> Keltner Channel Upper creates a band above the Keltner Channel, the upper counterpart of Keltner Channel Lower.
    ''' Usually these bands alert you to short-term tops and bottoms, or reversals, and represent reversal zones. </para> 
    ''' <para>
    ''' INPUTS:
    ''' <list type="bullet">
    ''' <item>High - high price values to plot</item>
    ''' <item>Low - low price values to plot</item>
    ''' <item>Close - Close values</item>
    ''' </list>
    ''' </para>
    ''' </remarks>
    <CProperty("KLT_UPPER", "VTIndi100.CKeltnerChannel", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.Longs), COTLanguageFunctions()> Public Function KeltnerChannelUpper(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nPeriods As Integer) As Single()
        Dim sCallStack As String = String.Empty
        Try
            Dim nStartIndex As Integer
            Dim nStopIndex As Integer
            Dim afUpper() As Single
            Dim afLower() As Single

            nStartIndex = 0
            ' The range runs from 0 to afHigh.Length, the same as the lower band, so both bands
            ' cover the same bars.
            nStopIndex = afHigh.Length

            ' This is the same call as in KeltnerChannelLower. Here only afUpper is cleaned and
            ' returned, and afLower is dropped.
            If moIndicators.indKeltnerChannel(nStartIndex, nStopIndex, afHigh, afLow, afClose, nPeriods, afUpper, afLower) Then
                ' Only afUpper is cleaned; the discarded afLower is left as the library returned
                ' it.
                If CIndicatorLib.CleanData(afUpper) = False Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ' The zero fallback is sized from afHigh, matching the lower band's fallback.
                ReDim afUpper(0 To afHigh.Length - 1)
            End If

            KeltnerChannelUpper = afUpper

        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sCallStack)
            ' The upper band is Nothing after a logged exception.
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sCallStack, False)
        End Try
    End Function


    ''' <summary>Klinger Volume Oscillator
    ''' <para>Category: Indicator</para>
    ''' <para>ID: KVO</para></summary>
    ''' <param name="nPeriods"></param>
    ''' <returns>Y[]</returns>
    ''' <remarks>
    ''' <para> The Klinger Volume Oscillator is a volume-based indicator that is designed to predict price reversals in a market by comparing 
    ''' volume to price movement.</para> 
    ''' <para>
    ''' INPUTS:
    ''' <list type="bullet">
    ''' <item>High - high price values to plot</item>
    ''' <item>Low - low price values to plot</item>
    ''' <item>Close - Close values</item>
    ''' <item>Volume - Volume values</item>
    ''' </list>
    ''' </para>
    ''' </remarks>
    <CProperty("KVO", "VTIndi100.CKlingerOscillator", "Indicator", "", "", "H,L,C,V", CProperty.enuLongsShorts.Both), COTLanguageFunctions()> Public Function KlingerOscillator(ByVal nPeriods As Integer) As Single()
        Dim sCallStack As String = String.Empty
        Try
            ' Volume is passed alongside high, low and close; the oscillator cannot be computed
            ' from price alone.
            KlingerOscillator = KlingerOscillator(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, SymbolData.ArrVolume, nPeriods)
        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sCallStack)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sCallStack, False)
        End Try
    End Function

    ''' <summary>Klinger Volume Oscillator
    ''' <para>Category: Indicator</para>
    ''' <para>ID: KVO</para></summary>
    ''' <param name="afHigh"></param>
    ''' <param name="afLow"></param>
    ''' <param name="afClose"></param>
    ''' <param name="afVolume"></param>
    ''' <param name="nPeriods"></param>
    ''' <returns>Y[]</returns>
    ''' <remarks>
    ''' <para> The Klinger Volume Oscillator is a volume-based indicator that is designed to predict price reversals in a market by comparing 
    ''' volume to price movement.</para> 
    ''' <para>
    ''' INPUTS:
    ''' <list type="bullet">
    ''' <item>High - high price values to plot</item>
    ''' <item>Low - low price values to plot</item>
    ''' <item>Close - Close values</item>
    ''' <item>Volume - Volume values</item>
    ''' </list>
    ''' </para>
    ''' </remarks>
    <CProperty("KVO", "VTIndi100.CKlingerOscillator", "Indicator", "", "", "H,L,C,V", CProperty.enuLongsShorts.Both), COTLanguageFunctions()> Public Function KlingerOscillator(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal afVolume() As Single, _
                                    ByVal nPeriods As Integer) As Single()
        Dim sCallStack As String = String.Empty
        Try
            Dim nStartIndex As Integer
            ' Unlike the other indicators, the range and the fallback size here come from afClose
            ' rather than afHigh.
            Dim nStopIndex As Integer
            Dim afKVO() As Single
            Dim afKVOTrigger() As Single

            nStartIndex = 0
            ' The stop index here is the last index (Length - 1), not the length. With 100 bars
            ' the library gets 0 to 99, while the other indicators in this module pass 0 to 100.
            nStopIndex = afClose.Length - 1

            ' In this library call nPeriods comes before the price arrays, unlike the other
            ' indicators here. One call fills both the oscillator and its trigger, and this
            ' function keeps only afKVO.
            If moIndicators.indKlingerOscillator(nStartIndex, nStopIndex, nPeriods, afHigh, afLow, afClose, afVolume, afKVO, afKVOTrigger) Then
                ' Only afKVO is cleaned, because the trigger is not returned from this function.
                If CIndicatorLib.CleanData(afKVO) = False Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ' The fallback length is afClose.Length, one zero per bar, even though the stop
                ' index passed was one less.
                ReDim afKVO(0 To afClose.Length - 1)
            End If

            KlingerOscillator = afKVO

        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sCallStack)
            ' KlingerOscillator returns Nothing after a logged exception.
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sCallStack, False)
        End Try
    End Function

    ''' <summary>Klinger Volume Oscillator Trigger
    ''' <para>Category: Indicator</para>
    ''' <para>ID: KVO_TRIGGER</para></summary>
    ''' <param name="nPeriods"></param>
    ''' <returns>Y[]</returns>
    ''' <remarks>
    ''' <para> The Klinger Volume Oscillator is a volume-based indicator that is designed to predict price reversals in a market by comparing 
    ''' volume to price movement.</para> 
    ''' <para>
    ''' INPUTS:
    ''' <list type="bullet">
    ''' <item>High - high price values to plot</item>
    ''' <item>Low - low price values to plot</item>
    ''' <item>Close - Close values</item>
    ''' <item>Volume - Volume values</item>
    ''' </list>
    ''' </para>
    ''' </remarks>
    <CProperty("KVO_TRIGGER", "VTIndi100.CKlingerOscillator", "Indicator", "", "", "H,L,C,V", CProperty.enuLongsShorts.Both), COTLanguageFunctions()> Public Function KlingerOscillatorTrigger(ByVal nPeriods As Integer) As Single()
        Dim sCallStack As String = String.Empty
        Try
            ' This reads the same four arrays as KlingerOscillator; only the returned series
            ' differs.
            KlingerOscillatorTrigger = KlingerOscillatorTrigger(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, SymbolData.ArrVolume, nPeriods)
        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sCallStack)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sCallStack, False)
        End Try
    End Function

    ''' <summary>Klinger Volume Oscillator Trigger
    ''' <para>Category: Indicator</para>
    ''' <para>ID: KVO_TRIGGER</para></summary>
    ''' <param name="afHigh"></param>
    ''' <param name="afLow"></param>
    ''' <param name="afClose"></param>
    ''' <param name="afVolume"></param>
    ''' <param name="nPeriods"></param>
    ''' <returns>Y[]</returns>
    ''' <remarks>
    ''' <para> The Klinger Volume Oscillator is a volume-based indicator that is designed to predict price reversals in a market by comparing 
    ''' volume to price movement.</para> 
    ''' <para>
    ''' INPUTS:
    ''' <list type="bullet">
    ''' <item>High - high price values to plot</item>
    ''' <item>Low - low price values to plot</item>
    ''' <item>Close - Close values</item>
    ''' <item>Volume - Volume values</item>
    ''' </list>
    ''' </para>
    ''' </remarks>
    <CProperty("KVO_TRIGGER", "VTIndi100.CKlingerOscillator", "Indicator", "", "", "H,L,C,V", CProperty.enuLongsShorts.Both), COTLanguageFunctions()> Public Function KlingerOscillatorTrigger(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal afVolume() As Single, _
                                                                           ByVal nPeriods As Integer) As Single()
        Dim sCallStack As String = String.Empty
        Try
            Dim nStartIndex As Integer
            Dim nStopIndex As Integer
            Dim afKVO() As Single
            Dim afKVOTrigger() As Single

            nStartIndex = 0
            ' The stop index is Length - 1, matching KlingerOscillator. With 100 bars this passes
            ' 0 to 99, not 0 to 100.
            nStopIndex = afClose.Length - 1

            ' This is the same call as in KlingerOscillator, so the oscillator is computed here
            ' too. Only afKVOTrigger is kept, and afKVO is dropped.
            If moIndicators.indKlingerOscillator(nStartIndex, nStopIndex, nPeriods, afHigh, afLow, afClose, afVolume, afKVO, afKVOTrigger) Then
                ' Only the trigger is cleaned and returned.
                If CIndicatorLib.CleanData(afKVOTrigger) = False Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ' The fallback is one zero per bar of afClose, the same length as the oscillator's
                ' fallback.
                ReDim afKVOTrigger(0 To afClose.Length - 1)
            End If

            KlingerOscillatorTrigger = afKVOTrigger

        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sCallStack)
            ' The trigger is Nothing after a logged exception.
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sCallStack, False)
        End Try
    End Function

#End Region

#Region "L"
    ''' <summary>Linear Regression Curve
    ''' <para>Category: Indicator</para>
    ''' <para>ID: LNREG</para></summary>
    ''' <param name="nPeriods"></param>
    ''' <returns>Y[]</returns>
    ''' <remarks>
    ''' <para>The Linear Regression Curve represents the last point in the linear regression calculation. The 
    ''' calculation may include results from many bars in the past and creates a line that closely fits price for 
    ''' the intended period when connected to other bars through the same calculation of the varying number of bars 
    ''' in the past. When price is above the Linear Regression Curve, buying pressure exists; when price is below the 
    ''' Linear Regression Curve, selling pressure exists. Note: A Linear Regression Curve transforms a basic Linear 
    ''' Regression Line to a point on a Linear Regression Line. The points on the Regression Line could be viewed as 
    ''' forming the Regression Curve. This is the function that is used to calculate the regression line itself. </para> 
    ''' <para>INPUTS:
    ''' <list type="bullet">
    ''' <item>Close - data values to plot (typically the close)</item>
    ''' <item>Periods - number of periods to trace back</item>
    ''' </list>
    ''' </para>
    ''' </remarks>
    <CProperty("LNREG", "VTIndi100.CLinearRegressionCurve", "Indicator", "", "", "C", CProperty.enuLongsShorts.Both), COTLanguageFunctions()> Public Function LinearRegressionCurve(ByVal nPeriods As Integer) As Single()
        Dim sCallStack As String = String.Empty
        Try
            ' Only closing prices of the current symbol feed the curve.
            LinearRegressionCurve = LinearRegressionCurve(SymbolData.ArrClose, nPeriods)
        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sCallStack)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sCallStack, False)
        End Try
    End Function

    ''' <summary>Linear Regression Curve
    ''' <para>Category: Indicator</para>
    ''' <para>ID: LNREG</para></summary>
    ''' <param name="afData"></param>
    ''' <param name="nPeriods"></param>
    ''' <returns>Y[]</returns>
    ''' <remarks>
    ''' <para>The Linear Regression Curve represents the last point in the linear regression calculation. The 
    ''' calculation may include results from many bars in the past and creates a line that closely fits price for 
    ''' the intended period when connected to other bars through the same calculation of the varying number of bars 
    ''' in the past. When price is above the Linear Regression Curve, buying pressure exists; when price is below the 
    ''' Linear Regression Curve, selling pressure exists. Note: A Linear Regression Curve transforms a basic Linear 
    ''' Regression Line to a point on a Linear Regression Line. The points on the Regression Line could be viewed as 
    ''' forming the Regression Curve. This is the function that is used to calculate the regression line itself. </para> 
    ''' <para>INPUTS:
    ''' <list type="bullet">
    ''' <item>Close - data values to plot (typically the close)</item>
    ''' <item>Periods - number of periods to trace back</item>
    ''' </list>
    ''' </para>
    ''' </remarks>
    <CProperty("LNREG", "VTIndi100.CLinearRegressionCurve", "Indicator", "", "", "C", CProperty.enuLongsShorts.Both), COTLanguageFunctions()> Public Function LinearRegressionCurve(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()
        Dim sCallStack As String = String.Empty
        Try
            Dim nStartIndex As Integer
            Dim nStopIndex As Integer
            Dim afLinearRegressionCurve() As Single

            nStartIndex = 0
            ' The stop index equals the number of bars; for example, 500 closes pass the range 0
            ' to 500.
            nStopIndex = afData.Length

            ' The library fills afLinearRegressionCurve; on False the zero fallback below replaces
            ' it.
            If moIndicators.indLinearRegressionCurve(nStartIndex, nStopIndex, afData, nPeriods, afLinearRegressionCurve) Then
                ' A cleaning failure flags the script, but the curve is still returned.
                If CIndicatorLib.CleanData(afLinearRegressionCurve) = False Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ' The zero fallback keeps the curve the same length as afData, and an empty afData
                ' yields an empty array.
                ReDim afLinearRegressionCurve(0 To afData.Length - 1)
            End If

            LinearRegressionCurve = afLinearRegressionCurve

        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sCallStack)
            ' The curve is Nothing after a logged exception.
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sCallStack, False)
        End Try
    End Function

    ''' <summary>Linear Regression Line
    ''' <para>Category: Indicator</para>
    ''' <para>ID: LNREG_LINE</para></summary>
    ''' <param name="nPeriods"></param>
    ''' <returns>Y[]</returns>
    ''' <remarks> 
    ''' <para> The Linear Regression Line is a straight line representing the Linear Regression Curve through the data that 
    ''' minimizes the vertical distance of each bar in the plot from the line itself.</para> 
    ''' <para>
    ''' INPUTS:
    ''' <list type="bullet">
    ''' <item>Close - data values to plot</item>
    ''' <item>Periods - number of periods to plot. When it is set to three, for example, the plot starts at the third available 
    ''' data point, and each succeeding data point is filled using the previous two data points (for a total of three).</item>
    ''' </list>
    ''' </para>
    ''' </remarks>
    <CProperty("LNREG_LINE", "VTIndi100.CLinearRegressionLine", "Indicator", "", "", "C", CProperty.enuLongsShorts.Both), COTLanguageFunctions()> Public Function LinearRegressionLine(ByVal nPeriods As Integer) As Single()
        Dim sCallStack As String = String.Empty
        Try
            ' This is built from closes only, the same as the curve.
            LinearRegressionLine = LinearRegressionLine(SymbolData.ArrClose, nPeriods)
        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sCallStack)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sCallStack, False)
        End Try
    End Function

    ''' <summary>Linear Regression Line
    ''' <para>Category: Indicator</para>
    ''' <para>ID: LNREG_LINE</para></summary>
    ''' <param name="afData"></param>
    ''' <param name="nPeriods"></param>
    ''' <returns>Y[]</returns>
    ''' <remarks> 
    ''' <para> The Linear Regression Line is a straight line representing the Linear Regression Curve through the data that 
    ''' minimizes the vertical distance of each bar in the plot from the line itself.</para> 
    ''' <para>
    ''' INPUTS:
    ''' <list type="bullet">
    ''' <item>Close - data values to plot</item>
    ''' <item>Periods - number of periods to plot. When it is set to three, for example, the plot starts at the third available 
    ''' data point, and each succeeding data point is filled using the previous two data points (for a total of three).</item>
    ''' </list>
    ''' </para>
    ''' </remarks>
    <CProperty("LNREG_LINE", "VTIndi100.CLinearRegressionLine", "Indicator", "", "", "C", CProperty.enuLongsShorts.Both), COTLanguageFunctions()> Public Function LinearRegressionLine(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()
        Dim sCallStack As String = String.Empty
        Try
            Dim nStartIndex As Integer
            Dim nStopIndex As Integer
            Dim afLinearRegressionLine() As Single

            nStartIndex = 0
            ' The range is 0 to afData.Length, the same as the curve, so line and curve cover the
            ' same bars.
            nStopIndex = afData.Length

            ' The library fills afLinearRegressionLine; on False the zero fallback is returned
            ' instead.
            If moIndicators.indLinearRegressionLine(nStartIndex, nStopIndex, afData, nPeriods, afLinearRegressionLine) Then
                ' If cleaning fails, the script is flagged, yet the computed line is still the
                ' return value.
                If CIndicatorLib.CleanData(afLinearRegressionLine) = False Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ' The fallback holds zeros, one per input bar.
                ReDim afLinearRegressionLine(0 To afData.Length - 1)
            End If

            LinearRegressionLine = afLinearRegressionLine

        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sCallStack)
            ' The line is Nothing after a logged exception.
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sCallStack, False)
        End Try
    End Function

    ''' <summary>Linear Regression Slope
    ''' <para>Category: Indicator</para>
    ''' <para>ID: LNREG_SLOPE</para></summary>
    ''' <param name="nPeriods"></param>
    ''' <returns>R[]</returns>
    ''' <remarks>
    ''' <para>The Linear Regression Slope measures volatility in the form of variations about the Linear Regression Line. 
    ''' It depicts the direction and slope of a Linear Regression Line by measuring from one point to the next. If the 
    ''' Linear Regression Slope is positive, the Linear Regression Line is upward sloping, buying pressure exists. If the 
    ''' Linear Regression Slope is negative, the Linear Regression Line is downward sloping, selling pressure exists. A large 
    ''' slope could indicate overbought or oversold conditions.</para><para>INPUTS:
    ''' <list type="bullet">
    ''' <item>Close - data values to plot (typically the close)</item>
    ''' <item>Periods - number of periods to plot</item>
    ''' </list>
    ''' </para>
    ''' </remarks>
    <CProperty("LNREG_SLOPE", "VTIndi100.CLinearRegressionSlope", "Indicator", "", "", "C", CProperty.enuLongsShorts.Both), COTLanguageFunctions()> Public Function LinearRegressionSlope(ByVal nPeriods As Integer) As Single()
        Dim sCallStack As String = String.Empty
        Try
            ' Only closing prices of the current symbol are passed to the array overload.
            LinearRegressionSlope = LinearRegressionSlope(SymbolData.ArrClose, nPeriods)
        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sCallStack)
            ' Whatever the array overload returns, including Nothing after its own logged
            ' exception, is passed on unchanged.
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sCallStack, False)
        End Try
    End Function

#End Region

End Module
