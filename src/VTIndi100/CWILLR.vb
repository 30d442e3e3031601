Option Strict Off
Option Explicit On

''' <summary>
''' Oscillator computed by oIndicators.indWillR from high, low and close. It is drawn on its own
''' scale with fixed levels at -20 and -80.
''' </summary>
Public NotInheritable Class CWILLR
    Inherits DravoNo.CIndicatorBase

    ''' <summary>
    ''' Nothing is drawn when the indicator call returns False.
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
        Dim sSrcFile As String = "WILLR"
        ' Passed to the exception filter and appended to the logged stack under its own heading.
        Dim sNativeExceptionInfo As String = String.Empty

        ' Read only after the indicator call reports success. The period reaches that call through
        ' CInt, which rounds half to even: 14.6 gives 15, and 2.5 gives 2.
        Dim afIndValues() As Single

        ' The catch runs only when the filter returns True. Any other exception leaves this
        ' routine and reaches the caller.
        Try

            'Local declarations -----------------------------------------
            Dim anLevelCoords(1) As Single             'Fixed levels "Y" coordinates
            ' Entries with the same index belong together: anLevelCoords(i) is labelled
            ' asScaleLabels(i).
            Dim asScaleLabels(1) As String             'Fixed levels labels

            'Calculate the indicator values -----------------------------
            If oIndicators.indWillR(0, oDP.NumRec, oDP.ArrHigh, oDP.ArrLow, oDP.ArrClose, CInt(mafParamValue(0)), afIndValues) Then

                'Plot the indicator -----------------------------------------
                oPlot.PlotFullIndicator(0, oDP.NumRec - 1, afIndValues, manLineColor(0), manLineStyle(0), manLineWidth(0), afIndValues, afIndValues)

                'Plot the levels --------------------------------------------
                anLevelCoords(1) = -80  'level #1 for y-core
                ' A level and its label are separate values. Changing one level means changing its
                ' coordinate and its label string.
                anLevelCoords(0) = -20  'level #2 for y-core
                asScaleLabels(1) = "-80"    'level #1 label
                asScaleLabels(0) = "-20"    'level #2 label

                'Plot the indicator on a custom scale -----------------------
                oPlot.PlotFullScaleCustom(2, anLevelCoords, asScaleLabels, afIndValues, afIndValues, False, oPlot.Palette(DravoNo.enuPCDPalette.pcdaSYSTEMDEFAULT))

            End If

        Catch exError As System.Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeExceptionInfo)

            'Data will get logged with inner exception(s)
            DravoNo.modOTError.LogError(exError, Err.Number, Err.Description, exError.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)

        End Try

    End Sub

    ''' <summary>
    ''' The result is True only after every check passes. It stays False on a rejected value or a
    ''' caught exception.
    ''' </summary>
    Public Overrides Function ValidParameters( _
                ByRef sErrorDescription As String) As Boolean
        '----------------------------------------------------------------------------
        'DESCRIPTION:   Override of parameter validation function.  Default is that
        '               all parameters are "ok".
        '----------------------------------------------------------------------------
        '----------------------------------------------------------------------------
        Dim sSrcFile As String = "WILLR"
        Dim sNativeExceptionInfo As String = String.Empty

        ' Periods under 2 are rejected. The check uses the raw Single, so 1.9 is refused even
        ' though CInt would round it to 2.
        Try

            'Check the parameters -----------------------------------------------
            If mafParamValue(0) < 2 Then
                sErrorDescription = "Periods cannot be less than two (2)."
                ' Leaving here keeps the return value False, with the reason in sErrorDescription.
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
    ''' Long and short entries are filtered on one shared series.
    ''' </summary>
    Public Overrides Function GetEntryFilterData(ByVal oDP As DravoNo.CNSDPBase, ByVal oIndicators As DravoNo.CIndicatorLibBase, ByRef afLongIndicator() As Single, ByRef afShortIndicator() As Single, ByRef bSeperateArrays As Boolean) As Boolean
        '----------------------------------------------------------------------------
        'DESCRIPTION:   Calculates the indicator values used as entry filter data.
        '----------------------------------------------------------------------------
        '----------------------------------------------------------------------------
        Dim sSrcFile As String = "WILLR"
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            'Calculate the indicator values -----------------------------
            GetEntryFilterData = oIndicators.indWillR(0, oDP.NumRec, oDP.ArrHigh, oDP.ArrLow, oDP.ArrClose, CInt(mafParamValue(0)), afLongIndicator)

            ' This assigns the same array reference, not a copy. A change made through either
            ' parameter shows in both.
            If GetEntryFilterData Then
                'short entries use the same values.
                afShortIndicator = afLongIndicator
            End If

            ' This is set even when the calculation returns False. It is skipped only if an
            ' exception is caught first.
            bSeperateArrays = False

        Catch exError As System.Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeExceptionInfo)

            'Data will get logged with inner exception(s)
            DravoNo.modOTError.LogError(exError, Err.Number, Err.Description, exError.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)

        End Try

    End Function

End Class
