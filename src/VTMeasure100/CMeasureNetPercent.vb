Option Strict Off
Option Explicit On

Imports System.Drawing
Imports DravoNo

''' <summary>
''' Net percent change of the close over the last NumBars bars (Parameter 0):
''' 100 × (C[lRec] - C[lRec - NumBars]) / C[lRec - NumBars].
''' </summary>
<ComClass(CMeasureNetPercent.ClassId, CMeasureNetPercent.InterfaceId)> _
Public Class CMeasureNetPercent
    Inherits CMeasurementBase

    Private mnNumBars As Integer

    Public Overrides Function Transform(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal lRec As Integer, ByVal bCalculateMaxValue As Boolean, ByVal dLastTick As Date, ByRef fValue As Single, ByRef fGhostValue As Single) As Boolean

        Dim sNATIVESTACK As String = String.Empty

        Try

            Dim fGhostSingle As Single

            ' The number of bars looked back. It is set only through Parameter(0), so it holds
            ' that value converted to a whole number.
            If (lRec >= oDP.NumRec) OrElse (lRec < mnNumBars) Then
                Transform = False
                Exit Function
            End If

            fValue = NetPercent(oDP.ArrClose, lRec)

            If bCalculateMaxValue Then
                fGhostSingle = 0
                ' The same method fills fGhostValue for the bar BARS_BACK earlier, without asking
                ' for its own ghost value. Its result is ignored, so when that bar fails the
                ' guard, fGhostValue keeps whatever the caller passed in.
                Transform(oDP, oIndicators, lRec - BARS_BACK, False, dLastTick, fGhostValue, fGhostSingle)
            Else
                fGhostValue = 0
            End If

            Transform = True

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNATIVESTACK)
            ' When the filter accepts the exception, it is logged and the function returns False,
            ' because Transform was never set.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNATIVESTACK, False)
        End Try

    End Function

    Public Overrides Function TransformAll(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByRef afValues() As Single) As Boolean

        Dim sNATIVESTACK As String = String.Empty

        Try

            Dim afClose() As Single

            ' When NumRec equals mnNumBars, the check passes but the loop below never runs, so the
            ' result is True with every value 0.
            If oDP.NumRec < mnNumBars Then
                TransformAll = False
                Exit Function
            End If

            afClose = oDP.ArrClose
            ' ReDim makes a fresh array of zeros, so the first mnNumBars bars stay 0.
            ReDim afValues(oDP.NumRec - 1)

            For lRec As Integer = mnNumBars To oDP.NumRec - 1
                afValues(lRec) = NetPercent(afClose, lRec)
            Next

            TransformAll = True

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNATIVESTACK)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNATIVESTACK, False)
        End Try

    End Function

    Private Function NetPercent(ByVal afClose() As Single, ByVal lRec As Integer) As Single
        ' A base close of zero or less would divide by zero, so the bar reports 0.
        If afClose(lRec - mnNumBars) > 0 Then
            ' A base close of 50 and a current close of 55 give 100 × 5 / 50 = 10.
            Return 100 * (afClose(lRec) - afClose(lRec - mnNumBars)) / afClose(lRec - mnNumBars)
        End If
        Return 0
    End Function

    Public Overrides Sub Plot(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal oPlot As CSystemPlotExBase)

        Dim sNATIVESTACK As String = String.Empty

        Try

            Dim arrValues() As Single

            ' Nothing is drawn when TransformAll fails. The line starts at mnNumBars, so the
            ' leading zero bars are skipped.
            If TransformAll(oDP, oIndicators, arrValues) Then
                oPlot.PlotFullScaleAuto(arrValues, arrValues)
                oPlot.PlotFullIndicator(mnNumBars, oDP.NumRec - 1, arrValues, ColorTranslator.ToWin32(LineColor(0)), LineStyle(0), LineWidth(0), arrValues, arrValues)
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNATIVESTACK)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNATIVESTACK, False)
        End Try

    End Sub

    Public Overrides ReadOnly Property DisplayName() As String
        Get
            Return TL("Net Percent")
        End Get
    End Property

    Public Overrides Property Parameter(ByVal nParameter As Short) As Single
        Get
            ' Parameter numbers other than 0 read as 0, and writing them is ignored.
            Select Case nParameter
                Case 0
                    Parameter = mnNumBars
            End Select
        End Get
        Set(ByVal fValue As Single)
            Select Case nParameter
                Case 0
                    ' The Single is converted to Integer here, rounding to even on a half, so 10.6
                    ' becomes 11. The rounded value is also what goes to the base class.
                    mnNumBars = fValue
                    MyBase.Parameter(0) = CSng(mnNumBars)
            End Select
        End Set
    End Property

    Friend Const ClassId As String = CMeasureNetPercentClassId
    Friend Const InterfaceId As String = CMeasureNetPercentInterfaceId

End Class
