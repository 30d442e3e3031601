#If Not VTTOA_INDI_ONLY Then
Imports System.Runtime.InteropServices
Imports DravoNo
Imports VTIndi100
#End If

'---------------------------------------------------------------------------------------
' Module  : modIndicators
' Purpose : This module provides the function definitions for calling the 'library of
'           native indicators' within the VTLanguage DLL.  There are approximately 80
'           functions defined in this module and then expanded (in the Editor's HELP
'           COntext Window) to a including a variety of overrides (for calling the
'           indicator with different parameters or with a different base array) for
'           more than 200 different 'user calls'.
'---------------------------------------------------------------------------------------
Partial Public Module _modIndicators

#Region "indRelStrengthIndex Function"
    ''' <summary>
    ''' Relative Strength Index for the current symbol (open-source native indicator calculation 
    ''' replaces: using VB function GetRelativeStrengthIndex))
    ''' </summary>
    ''' <param name="afData">Array of floating point data on which to base this calculation.</param>
    ''' <param name="nPeriods">Periods to be used in averaging calculation.</param>
    ''' <returns>Array containing the calculated indicator data</returns>
    ''' <remarks></remarks>
    ''' <variantlist>VTLanguage
    ''' <variant target="C:\OneTick ScriptLang\OTScript\indicators.cpp">x_IND_RSI_Internal</variant></variantlist>
    <Editor.CProperty("RSI", "VTIndi100.CRelStrengthIndex", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Longs)> _
    <Editor.COTLanguageFunctions> _
    Public Function RelativeStrengthIndex(ByVal afData As System.Single(), ByVal nPeriods As Integer) As Single()
#If Not VTTOA_INDI_ONLY Then
        ' Declared before the Try so it is in scope both in the exception filter, which receives
        ' it with the exception pointers, and in the Catch body, which appends it to the logged
        ' stack text.
        Dim sStackTrace As String = String.Empty

        Try

            ' Left as Nothing here. The native call supplies the result array, and the failure
            ' branch below sizes one itself.
            Dim afValues() As Single
            Dim lStart As Integer = 0
            ' The whole input is processed, from start 0 to an end equal to the length. afData
            ' must not be Nothing, because its length is read before the native call.
            Dim lEnd As Integer = afData.Length

            ' A True result means the calculation ran. False means it did not, and afValues cannot
            ' be relied on, so the failure branch replaces it.
            If moIndicators.indRelStrengthIndex(lStart, lEnd, afData, nPeriods, afValues) Then

                ' Even when CleanData reports a problem, the array is still returned to the
                ' script. The failure flag is raised so that the error reaches the caller.
                If Not CIndicatorLib.CleanData(afValues) Then
                    'just so errors are returned
                    _modMain._SetVBAFailure(True)
                End If
            Else
                ' The failure flag is raised before the placeholder is built, so the script sees
                ' the failure even though it still gets an array back.
                _modMain._SetVBAFailure(True)
                ' Placeholder of zeros with the same length as the input, so bar indexes in the
                ' script still line up. Example: 250 input bars give indexes 0 to 249, all 0. An
                ' empty input gives ReDim afValues(-1), which is an empty array rather than an
                ' error.
                ReDim afValues(afData.Length - 1)
                'calling ReAligned caused a crash
            End If

            Return afValues

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStackTrace)
            ' The filter runs before the stack unwinds, which is why DravoNo.modOTError.GetExceptionPointers
            ' is called in the When clause rather than in this block. Exceptions the filter
            ' rejects are not caught here and travel on to the caller. Visual Basic sets
            ' Err.Number and Err.Description from ex when the Catch is entered.
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace, False)
        End Try
#End If
        ' Reached after a logged exception, or as the whole body when VTTOA_INDI_ONLY is defined.
        ' Script code therefore has to cope with Nothing as well as with a zero-filled array.
        Return Nothing
    End Function
#End Region

#Region "indRelativeVolatilityIndex functions"

#Region "indRelativeVolatilityIndex function"
    ''' <summary>
    ''' Relative Volatility Index for the current symbol (open-source native indicator calculation 
    ''' replaces: using VB function GetRVI). 
    ''' </summary>
    ''' <param name="nPeriods">Periods to be used in averaging calculation.</param>
    ''' <param name="lStdDevPeriods">Periods of the volatility measured via Std Dev.</param>
    ''' <returns>Array containing the calculated indicator data</returns>
    ''' <remarks>Uses standard deviation as input</remarks>
    ''' <variantlist name="RelativeVolatilityIndex">VTLanguage
    ''' <variant target="C:\OneTick ScriptLang\OTScript\indicators.cpp">x_IND_RX_Internal</variant>
    ''' <variant>x_Ind_RX</variant>
    ''' <variant>x_Ind_RV</variant>
    ''' <variant>x_Ind_RXSI</variant>
    ''' </variantlist>
    <Editor.COTLanguageFunctions> _
    <Editor.CProperty("RVI", "VTIndi100.CRelativeVolatilityIndex", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Longs)> _
    Public Function RelativeVolatilityIndex(ByVal nPeriods As Integer, ByVal lStdDevPeriods As Integer) As Single()
#If Not VTTOA_INDI_ONLY Then
        Dim sStackTrace As String = String.Empty

        Try

            ' The close series of the current symbol is the input. The three-argument overload has
            ' its own handler for the native call, so this one mainly covers a failure while
            ' reading the close series. An exception the inner filter declines is offered to this
            ' filter a second time.
            Return RelativeVolatilityIndex(SymbolData.ArrClose(), nPeriods, lStdDevPeriods)

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStackTrace)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace, False)
        End Try
#End If
        ' Nothing coming back from the inner overload is passed through unchanged, so this wrapper
        ' adds no placeholder of its own.
        Return Nothing
    End Function
#End Region

#Region "indRelativeVolatilityIndex function"
    ''' <summary>
    ''' Relative Volatility Index for the current symbol (open-source native indicator calculation 
    ''' replaces: using VB function GetRVI). 
    ''' </summary>
    ''' <param name="afData">Array of floating point data on which to base this calculation.</param>
    ''' <param name="nPeriods">Periods to be used in averaging calculation.</param>
    ''' <returns>Array containing the calculated indicator data</returns>
    ''' <remarks>Uses standard deviation as input</remarks>
    ''' <variantlist name="RelativeVolatilityIndex">VTLanguage
    ''' <variant target="C:\OneTick ScriptLang\OTScript\indicators.cpp">x_IND_RX_Internal</variant>
    ''' <variant>x_Ind_RX</variant>
    ''' <variant>x_Ind_RV</variant>
    ''' <variant>x_Ind_RXSI</variant>
    ''' </variantlist>
    <Editor.COTLanguageFunctions> _
    <Editor.CProperty("RVI", "VTIndi100.CRelativeVolatilityIndex", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Longs)> _
    Public Function RelativeVolatilityIndex(ByVal afData As System.Single(), ByVal nPeriods As Integer, ByVal lStdDevPeriods As Integer) As Single()
#If Not VTTOA_INDI_ONLY Then
        Dim sStackTrace As String = String.Empty

        Try

            Dim afValues() As Single
            Dim lStart As Integer = 0
            ' As in the other array overloads, the full length of afData is the range, and afData
            ' must not be Nothing.
            Dim lEnd As Integer = afData.Length

            ' nPeriods and lStdDevPeriods are passed through unchanged. Neither is range-checked
            ' here, so zero or negative values are left to the native library to accept or reject.
            If moIndicators.indRelativeVolatilityIndex(lStart, lEnd, afData, nPeriods, _
                lStdDevPeriods, afValues) Then

                ' Only the returned array is cleaned. A False result raises the failure flag but
                ' does not replace the data.
                If Not CIndicatorLib.CleanData(afValues) Then
                    'just so errors are returned
                    _modMain._SetVBAFailure(True)
                End If

            Else
                _modMain._SetVBAFailure(True)
                ' The zero-filled placeholder keeps the input length, so a failed run still
                ' returns one value per bar.
                ReDim afValues(afData.Length - 1)
                'calling ReAligned caused a crash
            End If

            Return afValues

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStackTrace)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace, False)
        End Try
#End If
        Return Nothing
    End Function
#End Region

#End Region

#Region "indRunningAveragePrice Functions"

#Region "indRunningAveragePrice Function - for current symbol"
    ''' <summary>
    ''' Arithmetic Running Average Price for the current symbol (open-source native indicator calculation).
    ''' </summary>
    ''' <returns>Array containing the calculated indicator data</returns>
    ''' <remarks></remarks>
    ''' <variantlist name="RunningAveragePrice">VTLanguage
    ''' <variant>x_Ind_RAP</variant>
    ''' </variantlist>
    <Editor.COTLanguageFunctions> _
    <Editor.CProperty("RAP", "VTIndi100.CRunningAveragePrice", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Longs)> _
    Public Function RunningAveragePrice() As Single()
#If Not VTTOA_INDI_ONLY Then
        Dim sStackTrace As String = String.Empty

        Try

            ' Forwards the close series of the current symbol. Exceptions from the native call are
            ' handled in the array overload, so this handler covers fetching the series.
            Return RunningAveragePrice(SymbolData.ArrClose())

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStackTrace)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace, False)
        End Try
#End If
        Return Nothing
    End Function
#End Region

#Region "RunningAveragePrice Function (based on input array)"
    ''' <summary>
    ''' Arithmetic Running Average Price for the current symbol (open-source native indicator calculation).
    ''' </summary>
    ''' <param name="afData">Array of floating point data on which to base this calculation.</param>
    ''' <returns>Array containing the calculated indicator data</returns>
    ''' <remarks></remarks>
    ''' <variantlist name="RunningAveragePrice">VTLanguage
    ''' <variant>x_Ind_RAP</variant>
    ''' </variantlist>
    <Editor.CProperty("RAP", "VTIndi100.CRunningAveragePrice", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Longs)> _
    <Editor.COTLanguageFunctions> _
    Public Function RunningAveragePrice(ByVal afData As System.Single()) As Single()
#If Not VTTOA_INDI_ONLY Then
        Dim sStackTrace As String = String.Empty

        Try

            Dim afValues() As Single
            Dim lStart As Integer = 0
            ' The range is the whole of afData. An empty array gives lEnd = 0 and, on failure, an
            ' empty placeholder.
            Dim lEnd As Integer = afData.Length

            ' This is the only indicator here with no period argument. It runs over the whole
            ' range from lStart to lEnd.
            If moIndicators.indRunningAveragePrice(lStart, lEnd, afData, afValues) Then

                If Not CIndicatorLib.CleanData(afValues) Then
                    'just so errors are returned
                    _modMain._SetVBAFailure(True)
                End If

            Else
                _modMain._SetVBAFailure(True)
                ' The placeholder length matches afData, so bar alignment is kept on failure.
                ReDim afValues(afData.Length - 1)
                'calling ReAligned caused a crash
            End If

            Return afValues

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStackTrace)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace, False)
        End Try
#End If
        Return Nothing
    End Function
#End Region

#End Region

#Region "indCorrelationNormalized Functions"

#Region "indCorrelationNormalized Function (with default reference sData2)"
    '---------------------------------------------------------------------------------------
    ' Name : indCorrelationNormalized
    ' Desc : Function to calculate the CORRNORM.
    '       Use native indicator calculation and avoid passing in data
    ' Parm : nPeriods Periods to be used in averaging calculation.
    '        sSymbol The second symbol
    ' Retn : Array containing the calculated indicator data.
    '---------------------------------------------------------------------------------------
    ''' <summary>
    ''' Normalized Correlation for the current symbol (open-source native indicator calculation 
    ''' replaces: using VB function GetCORRNORM). 
    ''' </summary>
    ''' <param name="sSymbol">The second symbol for correlation calculation.</param>
    ''' <param name="nPeriods">Periods to be used in averaging calculation.</param>
    ''' <returns>Array containing the calculated indicator data</returns>
    ''' <remarks></remarks>
    ''' <variantlist name="CorrelationNormalized">VTLanguage
    ''' <variant target="C:\OneTick ScriptLang\OTScript\indicators.cpp">x_IND_CORRNORM_Internal</variant>
    ''' <variant>x_Ind_CORRNORM</variant>
    ''' <variant>x_Ind_CORRNORMSI</variant></variantlist>
    <Editor.CProperty("CORRNORM", "VTIndi100.CCorrelationNormalized", "Indicator", "", "", "", Editor.CProperty.enuLongsShorts.Longs)> _
    <Editor.COTLanguageFunctions> _
    Public Function CorrelationNormalized(ByVal nPeriods As Integer, ByVal sSymbol As String) As Single()
#If Not VTTOA_INDI_ONLY Then
        Dim sStackTrace As String = String.Empty

        Try

            ' The public argument order is periods then symbol, but the array overload takes
            ' periods last. The current symbol's closes go first and the second symbol's closes,
            ' from GetClose, go second. A failure inside GetClose is handled by this Try, not by
            ' the array overload.
            Return CorrelationNormalized(SymbolData.ArrClose(), GetClose(sSymbol), nPeriods)

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStackTrace)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace, False)
        End Try
#End If
        Return Nothing
    End Function
#End Region

#Region "indCorrelationNormalized Function (with user-entered sData2 array)"
    '---------------------------------------------------------------------------------------
    ' Name : indCorrelationNormalized
    ' Desc : Function to calculate the CORRNORM.
    ' Parm : afData1 Array of floating point data on which to base this calculation.
    '        afData2 Array of floating point data on which to base this calculation.
    '        nPeriods Periods to be used in averaging calculation.
    ' Retn : Array containing the calculated indicator data.
    '---------------------------------------------------------------------------------------
    ''' <summary>
    ''' Normalized correlation for the current symbol
    ''' </summary>
    ''' <param name="afData1">Array of floating point data on which the first symbol's price calculation is based</param>
    ''' <param name="afData2">Array of floating point data on which the second symbol's price calculation is based</param>
    ''' <param name="nPeriods">Periods to be used in averaging calculation.</param>
    ''' <returns>Array containing the calculated indicator data</returns>
    ''' <remarks></remarks>
    ''' <variantlist>VTLanguage
    ''' <variant target="C:\OneTick ScriptLang\OTScript\indicators.cpp">x_IND_CORRNORM_Internal</variant>
    ''' <variant>x_Ind_CORRNORM</variant>
    ''' </variantlist>
    <Editor.CProperty("CORRNORM", "VTIndi100.CCorrelationNormalized", "Indicator", "", "", "", Editor.CProperty.enuLongsShorts.Longs)> _
    <Editor.COTLanguageFunctions> _
    Public Function CorrelationNormalized(ByVal afData1 As System.Single(), ByVal afData2 As System.Single(), ByVal nPeriods As Integer) As Single()
#If Not VTTOA_INDI_ONLY Then
        Dim sStackTrace As String = String.Empty

        Try


            Dim afValues() As Single
            Dim lStart As Integer = 0
            ' The range comes from afData1 alone. afData2 is not checked, so both arrays are
            ' expected to have the same length and be aligned bar for bar. Example: 500 closes
            ' against 300 closes still passes lEnd = 500.
            Dim lEnd As Integer = afData1.Length

            ' nPeriods is not checked against the array lengths here. A period longer than the
            ' data is left to the native library.
            If moIndicators.indCorrelationNormalized(lStart, lEnd, afData1, afData2, nPeriods, afValues) Then

                If Not CIndicatorLib.CleanData(afValues) Then
                    'just so errors are returned
                    _modMain._SetVBAFailure(True)
                End If

            Else
                _modMain._SetVBAFailure(True)
                ' Sized from afData1, so the placeholder matches the first series, not the second.
                ReDim afValues(afData1.Length - 1)
                'calling ReAligned caused a crash
            End If

            Return afValues

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStackTrace)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace, False)
        End Try
#End If
        Return Nothing
    End Function
#End Region

#End Region

#Region "indCorrelation Function"
    '---------------------------------------------------------------------------------------
    ' Procedure : indCorrelation
    ' DateTime  : 6/11/2003 10:43
    ' Purpose   : Function to calculate the CORR use native indicator calculations
    ' Return    : Array contains the calculated indicator data.
    '---------------------------------------------------------------------------------------
    ' Parameters :
    '       afData1 Array of floating point data of the first symbol.
    '       afData2 Array of floating point data of the second symbol.
    '       nPeriods Periods to be used in averaging calculation.
    ' Returns : Array contains the calculated indicator data.
    '---------------------------------------------------------------------------------------
    ''' <summary>
    ''' Correlation for the current symbol (open-source native indicator calculation 
    ''' replaces: using VB function GetCorrelation). 
    ''' </summary>
    ''' <param name="afData1">Array of floating point data of the first symbol.</param>
    ''' <param name="afData2">Array of floating point data of the second symbol.</param>
    ''' <param name="nPeriods">Periods to be used in averaging calculation.</param>
    ''' <returns>Array containing the calculated indicator data</returns>
    ''' <remarks></remarks>
    ''' <example></example>
    ''' <variantlist>VTLanguage
    ''' <variant>x_Ind_CORR</variant></variantlist>
    '''<variant index="2" target="C:\ONETICK\SBTOneTickServer.chm">CORR</variant>
    <Editor.CProperty("CORR", "", "Indicator", "C, GetClose(""$SPX""), 50", "", "", Editor.CProperty.enuLongsShorts.Longs)> _
    <Editor.COTLanguageFunctions> _
    Public Function Correlation(ByVal afData1 As System.Single(), ByVal afData2 As System.Single(), ByVal nPeriods As Integer) As Single()
#If Not VTTOA_INDI_ONLY Then
        Dim sStackTrace As String = String.Empty

        Try

            Dim afValues() As Single
            Dim lStart As Integer = 0
            ' As in CorrelationNormalized, only afData1 sets the range and the placeholder length.
            ' The two series must be aligned by the caller.
            Dim lEnd As Integer = afData1.Length

            ' The call order is first series, second series, then periods. Swapping afData1 and
            ' afData2 also changes which array decides lEnd.
            If moIndicators.indCorrelation(lStart, lEnd, afData1, afData2, nPeriods, afValues) Then

                If Not CIndicatorLib.CleanData(afValues) Then
                    'just so errors are returned
                    _modMain._SetVBAFailure(True)
                End If

            Else
                _modMain._SetVBAFailure(True)
                ' The placeholder follows afData1 even when afData2 has a different length.
                ReDim afValues(afData1.Length - 1)
                'calling ReAligned caused a crash
            End If

            Return afValues

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStackTrace)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace, False)
        End Try
#End If
        Return Nothing
    End Function
#End Region

#Region "indCoVariance Function"
    '---------------------------------------------------------------------------------------
    ' Name : indCoVariance
    ' Desc : Function to calculate the COV.
    ' Parm : afData1 Array of floating point data of the first symbol.
    '        afData2 Array of floating point data of the second symbol.
    '        nPeriods Periods to be used in averaging calculation.
    ' Retn : Array containing the calculated indicator data.
    '---------------------------------------------------------------------------------------
    ''' <summary>
    ''' CoVariance for the current symbol (open-source native indicator calculation 
    ''' replaces: using VB function GetCoVariance). 
    ''' </summary>
    ''' <param name="afData1">Array of floating point data of the first symbol.</param>
    ''' <param name="afData2">Array of floating point data of the second symbol.</param>
    ''' <param name="nPeriods">Periods to be used in averaging calculation.</param>
    ''' <returns>Array containing the calculated indicator data</returns>
    ''' <remarks></remarks>
    ''' <variantlist name="CoVariance">VTLanguage
    ''' <variant>x_Ind_COV</variant></variantlist>
    <Editor.CProperty("COV", "", "Indicator", "C, C, 50", "", "", Editor.CProperty.enuLongsShorts.Longs)> _
    <Editor.COTLanguageFunctions> _
    Public Function CoVariance(ByVal afData1 As System.Single(), ByVal afData2 As System.Single(), ByVal nPeriods As Integer) As Single()
#If Not VTTOA_INDI_ONLY Then
        Dim sStackTrace As String = String.Empty

        Try

            Dim afValues() As Single
            Dim lStart As Integer = 0
            ' afData1 alone sets lEnd. The editor default "C, C, 50" passes the same series twice,
            ' which satisfies the equal-length rule.
            Dim lEnd As Integer = afData1.Length

            ' The argument order matches Correlation, so the two functions can be swapped in a
            ' script without reordering arguments.
            If moIndicators.indCoVariance(lStart, lEnd, afData1, afData2, nPeriods, _
                afValues) Then

                If Not CIndicatorLib.CleanData(afValues) Then
                    'just so errors are returned
                    _modMain._SetVBAFailure(True)
                End If

            Else
                _modMain._SetVBAFailure(True)
                ' The zero-filled placeholder has afData1's length.
                ReDim afValues(afData1.Length - 1)
                'calling ReAligned caused a crash
            End If

            Return afValues

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStackTrace)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace, False)
        End Try
#End If
        Return Nothing
    End Function
#End Region

#Region "indStandardDev Functions"

#Region "indStandardDev Function"
    '---------------------------------------------------------------------------------------
    ' Procedure : indStandardDev
    ' DateTime  : 6/11/2003 10:43
    ' Purpose   : Function To calculate the standard Deviation use native indicator calculations
    '             and avoid passing in data
    ' Return    : Array containing the calculated indicator data.
    '---------------------------------------------------------------------------------------
    ' Parameters :
    '       nPeriods Periods to be used in averaging calculation.
    ' Returns : Array containing the calculated indicator data.
    '---------------------------------------------------------------------------------------
    ''' <summary>
    ''' Standard Deviation for the current symbol (open-source native indicator calculation 
    ''' replaces: using VB function GetStandardDeviation). 
    ''' </summary>
    ''' <param name="nPeriods">Periods to be used in averaging calculation.</param>
    ''' <returns>Array contains the calculated indicator data.</returns>
    ''' <remarks></remarks>
    ''' <variantlist name="StandardDev">VTLanguage
    ''' <variant target="C:\OneTick ScriptLang\OTScript\indicators.cpp">x_IND_STDDEV_Internal</variant>
    ''' <variant>x_Ind_STD</variant>
    ''' </variantlist>
    <Editor.CProperty("STD", "VTIndi100.CStandardDev", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Longs)> _
    <Editor.COTLanguageFunctions> _
    Public Function StandardDeviation(ByVal nPeriods As Integer) As Single()
#If Not VTTOA_INDI_ONLY Then
        Dim sStackTrace As String = String.Empty

        Try

            ' Forwards the close series and the period count. The array overload's own handler
            ' covers the native call, and Nothing from it is passed straight back.
            Return StandardDeviation(SymbolData.ArrClose(), nPeriods)

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStackTrace)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace, False)
        End Try
#End If
        Return Nothing
    End Function
#End Region

#Region "indStandardDev Function"
    '---------------------------------------------------------------------------------------
    ' Procedure : indStandardDev
    ' DateTime  : 6/27/2002 13:43
    ' Purpose   : Function To calculate the standard Deviation
    ' Return    : Array containing the calculated indcator data.
    '---------------------------------------------------------------------------------------
    ' Parameters :
    '       afData Array of floating point data on which to base this calculation.
    '       nPeriods Periods to be used in averaging calculation.
    ' Returns : Array containing the calculated indcator data.
    '---------------------------------------------------------------------------------------
    ''' <summary>
    ''' Standard Deviation for the current symbol (open-source native indicator calculation 
    ''' replaces: using VB function GetStandardDeviation). 
    ''' </summary>
    ''' <param name="afData">Array of floating point data on which to base this calculation.</param>
    ''' <param name="nPeriods">Periods to be used in averaging calculation.</param>
    ''' <returns>Array containing the calculated indicator data</returns>
    ''' <remarks></remarks>
    ''' <variantlist name="StandardDev">VTLanguage
    ''' <variant target="C:\OneTick ScriptLang\OTScript\indicators.cpp">x_IND_STDDEV_Internal</variant>
    ''' <variant>x_Ind_STD</variant>
    ''' </variantlist>
    <Editor.CProperty("STD", "VTIndi100.CStandardDev", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Longs)> _
    <Editor.COTLanguageFunctions> _
    Public Function StandardDeviation(ByVal afData As System.Single(), ByVal nPeriods As Integer) As Single()
#If Not VTTOA_INDI_ONLY Then
        Dim sStackTrace As String = String.Empty

        Try

            Dim afValues() As Single
            Dim lStart As Integer = 0
            ' The whole of afData is the range. afData must not be Nothing, because its length is
            ' read first.
            Dim lEnd As Integer = afData.Length

            ' The native method name is indStdDev, not the function name. A rename on either side
            ' has to keep this call in step.
            If moIndicators.indStdDev(lStart, lEnd, afData, nPeriods, afValues) Then

                If Not CIndicatorLib.CleanData(afValues) Then
                    'just so errors are returned
                    _modMain._SetVBAFailure(True)
                End If

            Else
                _modMain._SetVBAFailure(True)
                ' On failure the script still gets one zero per input bar.
                ReDim afValues(afData.Length - 1)
                'calling ReAligned caused a crash
            End If

            Return afValues

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStackTrace)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace, False)
        End Try
#End If
        Return Nothing
    End Function
#End Region

#End Region

#Region "indStandardErrorBandLower Functions"

#Region "indStandardErrorBandLower Function - for current symbol"
    ''' <summary>
    ''' Lower Standard Error Band for the current symbol (open-source native indicator calculation 
    ''' replaces: using VB function GetSeBandLower).
    ''' </summary>
    ''' <param name="nLRPeriods">Length of linear regression curve in periods</param>
    ''' <param name="nSmoothingPeriods">Length of smoothing indicator in periods</param>
    ''' <param name="nOffset">Number of periods to shift the indicator</param>
    ''' <returns>Array containing the calculated indicator data</returns>
    ''' <remarks></remarks>
    ''' <example> Dim afChannelLower() As Single = StandardErrorBandLower(14, 3, 0)</example>
    ''' <variantlist name="StandardErrorBandLower">VTLanguage
    ''' <variant target="C:\OneTick ScriptLang\OTScript\indicators.cpp">x_IND_STDERRBND_Internal 
    ''' All channel boundaries are calculated at once and the wanted one returned</variant>
    ''' <variant>x_Ind_SEB_LOWER</variant>
    ''' <variant>x_Ind_SEB_UPPER</variant>
    ''' <variant>x_Ind_SEB_MIDDLE</variant>
    ''' <variant index="3">x_Ind_SEB_MIDDLESI</variant>
    ''' <variant index="4">x_Ind_SEB_UPPERSI</variant>
    ''' <variant index="5">x_Ind_SEB_LOWERSI</variant></variantlist>
    <Editor.CProperty("SEB_LOWER", "", "Indicator", "14, 14, 0", "", "C", Editor.CProperty.enuLongsShorts.Shorts)> _
    <Editor.COTLanguageFunctions> _
    Public Function StandardErrorBandLower(ByVal nLRPeriods As Integer, ByVal nSmoothingPeriods As Integer, ByVal nOffset As Integer) As Single()
#If Not VTTOA_INDI_ONLY Then
        Dim sStackTrace As String = String.Empty

        Try

            ' Uses the close series of the current symbol. Each band function computes all three
            ' bands, so calling lower, middle and upper separately runs the native calculation
            ' three times.
            Return StandardErrorBandLower(SymbolData.ArrClose(), nLRPeriods, nSmoothingPeriods, nOffset)

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStackTrace)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace, False)
        End Try
#End If
        Return Nothing
    End Function
#End Region

#Region "indStandardErrorBandLower Function - generic"
    ''' <summary>
    ''' Lower Standard Error Band Channel around an array of input data (open-source native indicator calculation 
    ''' replaces: using VB function GetSeBandLower).
    ''' </summary>
    ''' <param name="afData">Array of floating point data on which to base this calculation.</param>
    ''' <param name="nLRPeriods">Length of linear regression curve in periods</param>
    ''' <param name="nSmoothingPeriods">Length of smoothing indicator in periods</param>
    ''' <param name="nOffset">Number of periods to shift the indicator</param>
    ''' <returns>Array containing the calculated indicator data</returns>
    ''' <remarks></remarks>
    ''' <example> Dim afChannelLower() As Single = StandardErrorBandLower(5, 14, 3, 0)</example>
    ''' <variantlist name="StandardErrorBandLower">VTLanguage
    ''' <variant target="C:\OneTick ScriptLang\OTScript\indicators.cpp">x_IND_STDERRBND_Internal 
    ''' All channel boundaries are calculated at once and the wanted one returned</variant>
    ''' <variant>x_Ind_SEB_LOWER</variant>
    ''' <variant>x_Ind_SEB_UPPER</variant>
    ''' <variant>x_Ind_SEB_MIDDLE</variant>
    ''' <variant index="3">x_Ind_SEB_MIDDLESI</variant>
    ''' <variant index="4">x_Ind_SEB_UPPERSI</variant>
    ''' <variant index="5">x_Ind_SEB_LOWERSI</variant></variantlist>
    <Editor.CProperty("SEB_LOWER", "", "Indicator", "14, 14, 0", "", "C", Editor.CProperty.enuLongsShorts.Shorts)> _
    <Editor.COTLanguageFunctions> _
    Public Function StandardErrorBandLower(ByVal afData As System.Single(), ByVal nLRPeriods As Integer, ByVal nSmoothingPeriods As Integer, ByVal nOffset As Integer) As Single()
#If Not VTTOA_INDI_ONLY Then
        Dim sStackTrace As String = String.Empty

        Try

            Dim afChannelLower() As Single
            Dim afMid() As Single
            Dim afUpper() As Single
            Dim lStart As Integer = 0
            ' The range is the whole of afData, and the same rule applies to the middle and upper
            ' band overloads.
            Dim lEnd As Integer = afData.Length

            ' One call fills the lower, middle and upper bands together. This overload keeps only
            ' the lower band, and only that array goes through CleanData. nOffset is handed to the
            ' native library, so no shift is applied on this side.
            If moIndicators.indStandardErrorBands(lStart, lEnd, afData, nLRPeriods, _
                 nSmoothingPeriods, nOffset, afChannelLower, afMid, _
                afUpper) Then

                'Offset has already been dealt with in most case

                If Not CIndicatorLib.CleanData(afChannelLower) Then
                    'just so errors are returned
                    _modMain._SetVBAFailure(True)
                End If
            Else
                _modMain._SetVBAFailure(True)
                ' Only the lower band gets a placeholder. The other two output arrays are not used
                ' after a failure.
                ReDim afChannelLower(afData.Length - 1)
                'calling ReAligned caused a crash
            End If

            Return afChannelLower

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStackTrace)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace, False)
        End Try
#End If
        Return Nothing
    End Function
#End Region

#End Region

#Region "indStandardErrorBandMid functions"

#Region "indStandardErrorBand Function for current symbol"
    '---------------------------------------------------------------------------------------
    ' Procedure : indStandardErrorBandMid
    ' DateTime  : 6/11/2003 10:43
    ' Purpose   : Function to calculate the standard error band mid
    '             use native indicator calculations and avoid passing in data
    ' Return    : Array containing the calculated indicator data.
    '---------------------------------------------------------------------------------------
    ' Parameters :
    '       nLRPeriods Length of linear regression curve in periods
    '       nSmoothingPeriods Length of smoothing indicator in periods
    '       nOffset Number of periods to shift the indicator
    ' Returns : Array containing the calculated indicator data.
    ' Note : For x=0, standard error band mid value is same as LR value
    '        otherwise the centerline is built as SMA of LR
    '---------------------------------------------------------------------------------------
    ''' <summary>
    ''' Middle Standard Error Band for the current symbol (open-source native indicator calculation 
    ''' replaces: using VB function GetSeBandMid). 
    ''' </summary>
    ''' <param name="nLRPeriods">Length of linear regression curve in periods</param>
    ''' <param name="nSmoothingPeriods">Length of smoothing indicator in periods</param>
    ''' <param name="nOffset">Number of periods to shift the indicator</param>
    ''' <returns>Array containing the calculated indicator data</returns>
    ''' <remarks>For x=0, standard error band mid value is same as LR value - otherwise the centerline is built as SMA of LR. 
    ''' (Mid band is equal to LR function with same period and available as LR indicator function)
    ''' </remarks>
    ''' <example>Format: X = StandardErrorBandMid(int nLRPeriods, int nSmoothingPeriods, int nOffset)<br />
    ''' X = StandardErrorBandMid(14, 14, 0)</example>
    ''' <variantlist name="StandardErrorBandMid">VTLanguage
    ''' <variant target="C:\OneTick ScriptLang\OTScript\indicators.cpp">x_IND_STDERRBND_Internal 
    ''' All channel boundaries are calculated at once and the wanted one returned</variant>
    ''' <variant>x_Ind_SEB_LOWER</variant>
    ''' <variant>x_Ind_SEB_UPPER</variant>
    ''' <variant>x_Ind_SEB_MIDDLE</variant>
    ''' <variant index="3">x_Ind_SEB_MIDDLESI</variant>
    ''' <variant index="4">x_Ind_SEB_UPPERSI</variant>
    ''' <variant index="5">x_Ind_SEB_LOWERSI</variant></variantlist>
    <Editor.CProperty("SEB_MIDDLE", "", "Indicator", "14, 14, 0", "", "C", Editor.CProperty.enuLongsShorts.Longs)> _
    <Editor.COTLanguageFunctions> _
    Public Function StandardErrorBandMid(ByVal nLRPeriods As Integer, ByVal nSmoothingPeriods As Integer, ByVal nOffset As Integer) As Single()
#If Not VTTOA_INDI_ONLY Then
        Dim sStackTrace As String = String.Empty

        Try

            ' Forwards the close series with the three band parameters in the same order as the
            ' array overload.
            Return StandardErrorBandMid(SymbolData.ArrClose(), nLRPeriods, nSmoothingPeriods, nOffset)

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStackTrace)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace, False)
        End Try
#End If
        Return Nothing
    End Function
#End Region

#Region "indStandardErrorBand Function generic array"
    '---------------------------------------------------------------------------------------
    ' Procedure : indStandardErrorBandMid
    ' DateTime  : 6/27/2002 13:43
    ' Purpose   : Function to calculate the standard error band mid
    ' Return    : Array containing the calculated indicator data.
    '---------------------------------------------------------------------------------------
    ' Parameters :
    '       afData Array of floating point data on which to base this calculation.
    '       nLRPeriods Length of linear regression curve in periods
    '       nSmoothingPeriods Length of smoothing indicator in periods
    '       nOffset Number of periods to shift the indicator
    ' Returns : Array containing the calculated indicator data.
    ''' <summary>
    ''' Middle Standard Error Band Channel around an array of input data (open-source native indicator calculation 
    ''' replaces: using VB function GetSeBandMid). 
    ''' </summary>
    ''' <param name="afData">Array of floating point data on which to base this calculation.</param>
    ''' <param name="nLRPeriods">Length of linear regression curve in periods</param>
    ''' <param name="nSmoothingPeriods">Length of smoothing indicator in periods</param>
    ''' <param name="nOffset">Number of periods to shift the indicator</param>
    ''' <returns>Array containing the calculated indicator data</returns>
    ''' <remarks>For x=0, standard error band mid value is same as LR value - otherwise the centerline is built as SMA of LR. 
    ''' (Mid band is equal to LR function with same period and available as LR indicator function)</remarks>
    ''' <example>Format: X = StandardErrorBandMid(afData(), nLRPeriods, nSmoothingPeriods, nOffset)<br />
    ''' X = StandardErrorBandMid(standardCloseSeries(), 14, 3, 0)</example>
    ''' <variantlist name="StandardErrorBandMid">VTLanguage
    ''' <variant target="C:\OneTick ScriptLang\OTScript\indicators.cpp">x_IND_STDERRBND_Internal 
    ''' All channel boundaries are calculated at once and the wanted one returned</variant>
    ''' <variant>x_Ind_SEB_LOWER</variant>
    ''' <variant>x_Ind_SEB_UPPER</variant>
    ''' <variant>x_Ind_SEB_MIDDLE</variant>
    ''' <variant index="3">x_Ind_SEB_MIDDLESI</variant>
    ''' <variant index="4">x_Ind_SEB_UPPERSI</variant>
    ''' <variant index="5">x_Ind_SEB_LOWERSI</variant></variantlist>
    <Editor.CProperty("SEB_MIDDLE", "", "Indicator", "14, 14, 0", "", "C", Editor.CProperty.enuLongsShorts.Longs)> _
    <Editor.COTLanguageFunctions> _
    Public Function StandardErrorBandMid(ByVal afData As System.Single(), ByVal nLRPeriods As Integer, ByVal nSmoothingPeriods As Integer, ByVal nOffset As Integer) As Single()
#If Not VTTOA_INDI_ONLY Then
        Dim sStackTrace As String = String.Empty

        Try

            Dim afChannelLower() As Single
            Dim afMid() As Single
            Dim afUpper() As Single
            Dim lStart As Integer = 0
            Dim lEnd As Integer = afData.Length

            ' Same three-band call as the lower and upper functions. Here only the middle band is
            ' cleaned and returned, and the lower and upper arrays are dropped.
            If moIndicators.indStandardErrorBands(lStart, lEnd, afData, nLRPeriods, _
                nSmoothingPeriods, nOffset, afChannelLower, afMid, _
                afUpper) Then

                'Offset has already been dealt with in most case

                If Not CIndicatorLib.CleanData(afMid) Then
                    'just so errors are returned
                    _modMain._SetVBAFailure(True)
                End If

            Else
                _modMain._SetVBAFailure(True)
                ' The placeholder for the middle band has afData's length, the same as for the
                ' other bands.
                ReDim afMid(afData.Length - 1)
                'calling ReAligned caused a crash
            End If

            ' afChannelLower and afUpper are discarded here. Only the middle band leaves this
            ' function.
            Return afMid

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStackTrace)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace, False)
        End Try
#End If
        Return Nothing
    End Function
#End Region

#End Region

#Region "indStandardErrorBandUpper Functions"

#Region "indStandardErrorBandUpper Function - for current symbol"
    ''' <summary>
    ''' Upper Standard Error Band for the current symbol (open-source native indicator calculation 
    ''' replaces: using VB function GetSeBandUpper). 
    ''' </summary>
    ''' <param name="nLRPeriods">Length of linear regression curve in periods</param>
    ''' <param name="nSmoothingPeriods">Length of smoothing indicator in periods</param>
    ''' <param name="nOffset">Number of periods to shift the indicator</param>
    ''' <returns>Array containing the calculated indicator data</returns>
    ''' <example>Format: X = StandardErrorBandUpper(int nLRPeriods, int nSmoothingPeriods, int nOffset)<br />
    ''' X = StandardErrorBandUpper(14, 14, 0)</example>
    ''' <variantlist name="StandardErrorBandUpper">VTLanguage
    ''' <variant target="C:\OneTick ScriptLang\OTScript\indicators.cpp">x_IND_STDERRBND_Internal 
    ''' All channel boundaries are calculated at once and the wanted one returned</variant>
    ''' <variant>x_Ind_SEB_LOWER</variant>
    ''' <variant>x_Ind_SEB_UPPER</variant>
    ''' <variant>x_Ind_SEB_MIDDLE</variant>
    ''' <variant index="3">x_Ind_SEB_MIDDLESI</variant>
    ''' <variant index="4">x_Ind_SEB_UPPERSI</variant>
    ''' <variant index="5">x_Ind_SEB_LOWERSI</variant></variantlist>
    <Editor.CProperty("SEB_UPPER", "", "Indicator", "14, 14, 0", "", "C", Editor.CProperty.enuLongsShorts.Shorts)> _
    <Editor.COTLanguageFunctions> _
    Public Function StandardErrorBandUpper(ByVal nLRPeriods As Integer, ByVal nSmoothingPeriods As Integer, ByVal nOffset As Integer) As Single()
#If Not VTTOA_INDI_ONLY Then
        Dim sStackTrace As String = String.Empty

        Try

            ' Forwards the close series. The inner overload handles the native call and returns
            ' either the cleaned upper band, a zero placeholder or Nothing.
            Return StandardErrorBandUpper(SymbolData.ArrClose(), nLRPeriods, nSmoothingPeriods, nOffset)

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStackTrace)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace, False)
        End Try
#End If
        Return Nothing
    End Function
#End Region

#Region "indStandardErrorBandUpper Function generic array"
    ''' <summary>
    ''' Upper Standard Error Band Channel around an array of input data (open-source native indicator calculation 
    ''' replaces: using VB function GetSeBandUpper). 
    ''' </summary>
    ''' <param name="afData">Array of floating point data on which to base this calculation.</param>
    ''' <param name="nLRPeriods">Length of linear regression curve in periods</param>
    ''' <param name="nSmoothingPeriods">Length of smoothing indicator in periods</param>
    ''' <param name="nOffset">Number of periods to shift the indicator</param>
    ''' <returns>Array containing the calculated indicator data</returns>
    ''' <example>Format: X = StandardErrorBandUpper(afData(), nLRPeriods, nSmoothingPeriods, nOffset)<br />
    ''' X = StandardErrorBandUpper(standardCloseSeries(), 14, 3, 0)</example>
    ''' <variantlist name="StandardErrorBandUpper">VTLanguage
    ''' <variant target="C:\OneTick ScriptLang\OTScript\indicators.cpp">x_IND_STDERRBND_Internal 
    ''' All channel boundaries are calculated at once and the wanted one returned</variant>
    ''' <variant>x_Ind_SEB_LOWER</variant>
    ''' <variant>x_Ind_SEB_UPPER</variant>
    ''' <variant>x_Ind_SEB_MIDDLE</variant>
    ''' <variant index="3">x_Ind_SEB_MIDDLESI</variant>
    ''' <variant index="4">x_Ind_SEB_UPPERSI</variant>
    ''' <variant index="5">x_Ind_SEB_LOWERSI</variant></variantlist>
    <Editor.CProperty("SEB_UPPER", "", "Indicator", "14, 14, 0", "", "C", Editor.CProperty.enuLongsShorts.Shorts)> _
    <Editor.COTLanguageFunctions> _
    Public Function StandardErrorBandUpper(ByVal afData As System.Single(), ByVal nLRPeriods As Integer, ByVal nSmoothingPeriods As Integer, ByVal nOffset As Integer) As Single()
#If Not VTTOA_INDI_ONLY Then
        Dim sStackTrace As String = String.Empty

        Try

            Dim afChannelLower() As Single
            Dim afMid() As Single
            Dim afUpper() As Single
            Dim lStart As Integer = 0
            Dim lEnd As Integer = afData.Length

            ' Same three-band call again. Only afUpper is cleaned and returned, so a problem in
            ' the other two bands is never reported by this function.
            If moIndicators.indStandardErrorBands(lStart, lEnd, afData, nLRPeriods, _
                nSmoothingPeriods, nOffset, afChannelLower, afMid, _
                afUpper) Then

                'Offset has already been dealt with in most cases

                If Not CIndicatorLib.CleanData(afUpper) Then
                    'just so errors are returned
                    _modMain._SetVBAFailure(True)
                End If

            Else
                _modMain._SetVBAFailure(True)
                ' The zero placeholder keeps bar alignment with the input.
                ReDim afUpper(afData.Length - 1)
                'calling ReAligned caused a crash
            End If

            Return afUpper

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStackTrace)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace, False)
        End Try
#End If
        Return Nothing
    End Function
#End Region

#End Region

#Region "indStochastic Function"
    '---------------------------------------------------------------------------------------
    ' Procedure : indStochastic
    ' DateTime  : 6/27/2002 13:43
    ' Purpose   : Function to calculate the stochastics
    ' Return    : Array containing the calculated stochastics %K (D) data.
    '---------------------------------------------------------------------------------------
    ' Parameters :
    '       nPeriodK (14) First smoothing length of a Stochastics oscillator.
    '       nPeriodKslow (3) Length of slow %K stream, smoothing factor of a slow Stochastics oscillator.
    '       nPeriodD (3) Second Smoothing length of a Stochastics oscillator.
    ' Returns : Array containing the calculated Stochastics %K (D) data.
    '---------------------------------------------------------------------------------------
    ''' <summary>
    ''' Stochastic Oscillator indicator (open-source native indicator calculation 
    ''' replaces: using VB function GetStochastic). 
    ''' </summary>
    ''' <param name="nPeriodK">First smoothing length of a Stochastic oscillator.</param>
    ''' <param name="nPeriodKslow">Length of slow %K stream, smoothing factor of a slow Stochastic oscillator</param>
    ''' <param name="nPeriodD">Second smoothing length of a Stochastic oscillator.</param>
    ''' <returns>Array containing the calculated Stochastic %K (D) data</returns>
    ''' <remarks></remarks>
    ''' <example>Format: X = Stochastics(intPeriodK, intPeriodKslow, intPeriodD)<br />
    ''' X = Stochastics(14, 3, 3)</example>
    ''' <variantlist name="Stochastics">VTLanguage
    ''' <variant target="C:\OneTick ScriptLang\OTScript\indicators.cpp">x_IND_STOD_Internal</variant>
    ''' <variant>x_Ind_STO</variant>
    ''' </variantlist>
    <Editor.CProperty("STO", "VTIndi100.CStochastics", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Longs)> _
    <Editor.COTLanguageFunctions> _
    Public Function Stochastics(ByVal nPeriodK As Integer, ByVal nPeriodKslow As Integer, ByVal nPeriodD As Integer) As Single()
#If Not VTTOA_INDI_ONLY Then
        Dim sStackTrace As String = String.Empty

        Try

            ' High, low and close are all read from the current symbol, so they share one bar
            ' count. They are evaluated in that order before the call.
            Return Stochastics(SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose(), nPeriodK, nPeriodKslow, nPeriodD)

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStackTrace)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace, False)
        End Try
#End If
        Return Nothing
    End Function
#End Region

#Region "indStochastic Function"
    '---------------------------------------------------------------------------------------
    ' Procedure : indStochastic
    ' DateTime  : 6/27/2002 13:43
    ' Purpose   : Function to calculate the stochastics
    ' Return    : Array containing the calculated stochastics %K (D) data.
    '---------------------------------------------------------------------------------------
    ' Parameters :
    '       afHigh Array of high data on which to base this calculation.
    '       afLow Array of low data on which to base this calculation.
    '       afClose Array of close data on which to base this calculation.
    '       nPeriodK (14) First smoothing length of a Stochastics oscillator.
    '       nPeriodKslow (3) Length of slow %K stream, smoothing factor of a slow Stochastics oscillator.
    '       nPeriodD (3) Second Smoothing length of a Stochastics oscillator.
    ' Returns : Array containing the calculated Stochastics %K (D) data.
    '---------------------------------------------------------------------------------------
    ''' <summary>
    ''' Stochastic Oscillator indicator (open-source native indicator calculation 
    ''' replaces: using VB function GetStochastic). 
    ''' </summary>
    ''' <param name="afHigh">Array of floating point data on which to base the high calculation.</param>
    ''' <param name="afLow">Array of floating point data on which to base the low calculation.</param>
    ''' <param name="afClose">Array of floating point data on which to base the close calculation.</param>
    ''' <param name="nPeriodK">First smoothing length of a Stochastic oscillator.</param>
    ''' <param name="nPeriodKslow">Length of slow %K stream, smoothing factor of a slow Stochastic oscillator</param>
    ''' <param name="nPeriodD">Second smoothing length of a Stochastic oscillator.</param>
    ''' <returns>Array containing the calculated Stochastic %K (D) data</returns>
    ''' <remarks></remarks>
    ''' <example>Format: X = Stochastics(afHigh(), afLow(), afClose(), intPeriodK, intPeriodKslow, intPeriodD)<br />
    ''' X = Stochastics(standardHighSeries(), standardLowSeries(), standardCloseSeries(), 14, 3, 3)</example>
    ''' <variantlist name="Stochastics">VTLanguage
    ''' <variant target="C:\OneTick ScriptLang\OTScript\indicators.cpp">x_IND_STOD_Internal</variant>
    ''' <variant>x_Ind_STO</variant>
    ''' </variantlist>
    <Editor.CProperty("STO", "VTIndi100.CStochastics", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Longs)> _
    <Editor.COTLanguageFunctions> _
    Public Function Stochastics(ByVal afHigh As System.Single(), ByVal afLow As System.Single(), ByVal afClose As System.Single(), ByVal nPeriodK As Integer, ByVal nPeriodKslow As Integer, ByVal nPeriodD As Integer) As Single()
#If Not VTTOA_INDI_ONLY Then
        Dim sStackTrace As String = String.Empty

        Try

            Dim afKslow() As Single
            Dim afD() As Single
            Dim lStart As Integer = 0
            ' The range is taken from afHigh. afLow and afClose are not checked, so all three must
            ' have the same length.
            Dim lEnd As Integer = afHigh.Length

            ' indStochastic fills two output streams, passed in the order afD then afKslow. This
            ' overload returns the first of them. StochasticDPerc makes the same call with the
            ' same order and returns the second, so the two functions differ only in which stream
            ' they keep.
            If moIndicators.indStochastic(lStart, lEnd, afHigh, afLow, afClose, nPeriodK, _
                 nPeriodKslow, nPeriodD, afD, afKslow) Then

                ' Only the returned stream is cleaned. afKslow is filled but never cleaned or
                ' returned here.
                If Not CIndicatorLib.CleanData(afD) Then
                    'just so errors are returned
                    _modMain._SetVBAFailure(True)
                End If

            Else
                _modMain._SetVBAFailure(True)
                ' Sized from afHigh, so the placeholder length follows the high series.
                ReDim afD(afHigh.Length - 1)
            End If

            Return afD
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStackTrace)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace, False)
        End Try
#End If
        Return Nothing
    End Function
#End Region

#Region "indStochasticDPerc functions"

#Region "indStochasticDPerc function"
    '---------------------------------------------------------------------------------------
    ' Procedure : indStochasticDP
    ' DateTime  : 6/11/2003 10:43
    ' Purpose   : Function to calculate the stochastics d (a.k.a. %K) oscillator using
    '             native indicator calculation
    ' Return    : Array containing the calculated stochastics % D data.
    '---------------------------------------------------------------------------------------
    ' Parameters :
    '       lPeriodK (14) First smoothing length of a Stochastics oscillator.
    '       lPeriodKslow (3) Length of slow %K stream, smoothing factor of a slow Stochastics oscillator.
    '       lPeriodD (3) Second Smoothing length of a Stochastics oscillator.
    ' Returns : Array containing the calculated stochastics %D data.
    '---------------------------------------------------------------------------------------
    ''' <summary>
    ''' Slow Stochastic Oscillator (%K) for the current security using open-source
    ''' native indicator calculation. 
    ''' </summary>
    ''' <param name="lPeriodK">First smoothing length of a Stochastic oscillator.</param>
    ''' <param name="lPeriodKslow">Length of slow %K stream, smoothing factor of a slow Stochastic oscillator.</param>
    ''' <param name="lPeriodD">Second smoothing length of a Stochastic oscillator.</param>
    ''' <returns>Array containing the calculated % Stochastic %D data</returns>
    ''' <remarks></remarks>
    ''' <example>Format: X = StochasticDPerc(intPeriodK, intPeriodKslow, intPeriodD)<br />
    ''' X = StochasticDPerc(14, 3, 3)</example>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("STO_D", "VTIndi100.CStochastics", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Longs)> _
    Public Function StochasticDPerc(ByVal lPeriodK As Integer, ByVal lPeriodKslow As Integer, ByVal lPeriodD As Integer) As Single()
#If Not VTTOA_INDI_ONLY Then
        Dim sStackTrace As String = String.Empty

        Try

            ' Forwards high, low and close of the current symbol with the three periods unchanged.
            Return StochasticDPerc(SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose(), _
                lPeriodK, lPeriodKslow, lPeriodD)

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStackTrace)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace, False)
        End Try
#End If
        Return Nothing
    End Function
#End Region

#Region "indStochasticDPerc function"
    '---------------------------------------------------------------------------------------
    ' Procedure : indStochasticDP
    ' DateTime  : 6/11/2003 10:43
    ' Purpose   : Function to calculate the stochastics d (a.k.a. %K) oscillator using
    '             open-source native indicator calculation
    ' Return    : Array containing the calculated stochastics %D data.
    '---------------------------------------------------------------------------------------
    ' Parameters :
    '       afHigh Array of high data on which to base this calculation.
    '       afLow Array of low data on which to base this calculation.
    '       afClose Array of close data on which to base this calculation.
    '       lPeriodK (14) First smoothing length of a Stochastics oscillator.
    '       lPeriodKslow (3) Length of slow %K stream, smoothing factor of a slow Stochastics oscillator.
    '       lPeriodD (3) Second Smoothing length of a Stochastics oscillator.
    ' Returns : Array containing the calculated stochastics %D data.
    '---------------------------------------------------------------------------------------
    ''' <summary>
    ''' Slow Stochastic Oscillator (%K) responding to an array of input data using
    ''' open-source native indicator calculation. 
    ''' </summary>
    ''' <param name="afHigh">Array of floating point data on which to base the high calculation.</param>
    ''' <param name="afLow">Array of floating point data on which to base the low calculation.</param>
    ''' <param name="afClose">Array of floating point data on which to base the close calculation.</param>
    ''' <param name="lPeriodK">First smoothing length of a Stochastic oscillator.</param>
    ''' <param name="lPeriodKslow">Length of slow %K stream, smoothing factor of a slow Stochastic oscillator.</param>
    ''' <param name="lPeriodD">Second smoothing length of a Stochastic oscillator.</param>
    ''' <returns>Array containing the calculated % Slow Stochastic %K (%D) data.</returns>
    ''' <remarks></remarks>
    ''' <example>Format: X = StochasticDPerc(afHigh(), afLow(), afClose(), intPeriodK, intPeriodKslow, intPeriodD)<br />
    ''' X = StochasticDPerc(standardHighSeries(), standardLowSeries(), standardCloseSeries(), 14, 3, 3)</example>
    ''' <variantlist name="StochasticDPerc">VTLanguage
    ''' <variant target="C:\OneTick ScriptLang\OTScript\indicators.cpp">x_IND_STO_D_Internal</variant>
    ''' <variant>x_Ind_STO_D</variant>
    ''' </variantlist>
    <Editor.CProperty("STO_D", "VTIndi100.CStochastics", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Longs)> _
    <Editor.COTLanguageFunctions> _
    Public Function StochasticDPerc(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal lPeriodK As Integer, ByVal lPeriodKslow As Integer, ByVal lPeriodD As Integer) As Single()
#If Not VTTOA_INDI_ONLY Then
        Dim sStackTrace As String = String.Empty

        Try

            Dim afKslow() As Single
            Dim afD() As Single
            Dim lStart As Integer = 0
            ' As in Stochastics, afHigh alone sets the range, so the three input arrays must be of
            ' equal length.
            Dim lEnd As Integer = afHigh.Length

            ' This is the same call and argument order as in Stochastics. The only difference is
            ' that this overload keeps the stream passed in the afKslow position.
            If moIndicators.indStochastic(lStart, lEnd, afHigh, afLow, afClose, lPeriodK, lPeriodKslow, lPeriodD, afD, afKslow) Then

                ' afD is filled but discarded, and only afKslow is cleaned.
                If Not CIndicatorLib.CleanData(afKslow) Then
                    'just so errors are returned
                    _modMain._SetVBAFailure(True)
                End If

            Else
                _modMain._SetVBAFailure(True)
                ' Zero placeholder sized from afHigh, as in Stochastics.
                ReDim afKslow(afHigh.Length - 1)
            End If

            Return afKslow

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStackTrace)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace, False)
        End Try
#End If
        Return Nothing
    End Function
#End Region

#End Region

#Region "indTimeSeriesForecast"
    '---------------------------------------------------------------------------------------
    ''' <summary>
    ''' Forecasting the next value using least squares estimates for the current
    ''' security using open-source native indicator calculation. 
    ''' </summary>
    ''' <param name="nPeriods">Periods to be used in averaging calculation.</param>
    ''' <returns>Array containing the calculated indicator data.</returns>
    ''' <remarks></remarks>
    ''' <example></example>
    ''' <variantlist name="TimeSeriesForecast">VTLanguage
    ''' <variant>x_Ind_TSF</variant></variantlist>
    <Editor.CProperty("TSF", "VTIndi100.CTimeSeriesForecast", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Longs)> _
    <Editor.COTLanguageFunctions()> _
    Public Function TimeSeriesForecast(ByVal nPeriods As Integer) As Single()
#If Not VTTOA_INDI_ONLY Then
        Dim sStackTrace As String = String.Empty

        Try

            ' Forwards the close series and nPeriods to the array overload. Whatever that overload
            ' returns, including Nothing, comes straight back.
            Return TimeSeriesForecast(SymbolData.ArrClose(), nPeriods)

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStackTrace)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace, False)
        End Try
#End If
        Return Nothing
    End Function
#End Region

End Module
