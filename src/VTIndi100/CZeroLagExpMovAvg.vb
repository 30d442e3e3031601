Option Strict Off
Option Explicit On

''' <summary>
''' Moving average of closes from indZeroLagExponentialMovingAverage, drawn over prices with no
''' fixed levels.
''' </summary>
Public NotInheritable Class CZeroLagExpMovAvg
    Inherits DravoNo.CIndicatorBase

    ''' <summary>
    ''' Only closing prices are used. PlotPriceIndicator draws on the price scale, so no custom
    ''' scale or level arrays are built.
    ''' </summary>
    Public Overrides Sub Plot( _
            ByVal oDP As DravoNo.CNSDPBase, _
            ByVal oIndicators As DravoNo.CIndicatorLibBase, _
            ByVal oPlot As DravoNo.CSystemPlotExBase, _
            ByVal oSignals As DravoNo.CVoteLineBase)
        '----------------------------------------------------------------------------
        'DESCRIPTION:   This routine calculates the given indicator with the given
        '               parameters and then plots it regardless of whether it is a
        '               price study or on it's own scale.
        '----------------------------------------------------------------------------
        '----------------------------------------------------------------------------
        Dim sSrcFile As String = "ZeroLagExpMovAvg"
        ' Passed to the exception filter and logged under the native stack heading.
        Dim sNativeExceptionInfo As String = String.Empty


        ' Read only when the indicator call returns True. The period reaches that call through
        ' CInt, so 3.5 gives 4 and 4.5 gives 4.
        Dim afIndValues() As Single

        'let's protect this code from the rare nativeException
        Try

            'Calculate the indicator values -----------------------------
            If oIndicators.indZeroLagExponentialMovingAverage(0, oDP.NumRec, oDP.ArrClose, CInt(mafParamValue(0)), afIndValues) Then

                'Plot the indicator -----------------------------------------
                oPlot.PlotPriceIndicator(0, oDP.NumRec - 1, afIndValues, manLineColor(0), manLineStyle(0), manLineWidth(0))

            End If


        Catch exError As System.Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeExceptionInfo)

            'Data will get logged with inner exception(s)
            DravoNo.modOTError.LogError(exError, Err.Number, Err.Description, exError.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)

        End Try

    End Sub

    ''' <summary>
    ''' The minimum period is 1 here, lower than the oscillator's 2. A value of 0.6 is rejected,
    ''' although CInt would round it to 1.
    ''' </summary>
    Public Overrides Function ValidParameters(ByRef sErrorDescription As String) As Boolean
        '----------------------------------------------------------------------------
        'DESCRIPTION:   Override of parameter validation function.  Default is that
        '               all parameters are "ok".
        '----------------------------------------------------------------------------
        '----------------------------------------------------------------------------
        Dim sSrcFile As String = "ZeroLagExpMovAvg"
        Dim sNativeExceptionInfo As String = String.Empty

        ' The result stays False on a rejected value or a caught exception, because it is set True
        ' only at the end.
        Try

            'Check the parameters -----------------------------------------------
            If mafParamValue(0) < 1 Then
                sErrorDescription = "Periods cannot be less than one (1)."
                Exit Function
            End If

            'All parameters ok
            ValidParameters = True

        Catch exError As System.Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeExceptionInfo)

            'Data will get logged with inner exception(s)
            DravoNo.modOTError.LogError(exError, Err.Number, Err.Description, exError.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)

        End Try

    End Function

    ''' <summary>
    ''' Long and short entries use the same moving-average series.
    ''' </summary>
    Public Overrides Function GetEntryFilterData(ByVal oDP As DravoNo.CNSDPBase, ByVal oIndicators As DravoNo.CIndicatorLibBase, ByRef afLongIndicator() As Single, ByRef afShortIndicator() As Single, ByRef bSeperateArrays As Boolean) As Boolean
        '----------------------------------------------------------------------------
        'DESCRIPTION:   Calculates the indicator values used as entry filter data.
        '----------------------------------------------------------------------------
        '----------------------------------------------------------------------------
        Dim sSrcFile As String = "ZeroLagExpMovAvg"
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            'Calculate the indicator values -----------------------------
            GetEntryFilterData = oIndicators.indZeroLagExponentialMovingAverage(0, oDP.NumRec, oDP.ArrClose, CInt(mafParamValue(0)), afLongIndicator)

            ' Both parameters end up referring to one array, so writing through one changes what
            ' the other returns.
            If GetEntryFilterData Then
                'short entries use the same values.
                afShortIndicator = afLongIndicator
            End If

            ' This is set even when the calculation fails. It is not reached if an exception is
            ' caught before it.
            bSeperateArrays = False

        Catch exError As System.Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeExceptionInfo)

            'Data will get logged with inner exception(s)
            DravoNo.modOTError.LogError(exError, Err.Number, Err.Description, exError.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)

        End Try

    End Function


End Class
