Imports DravoNo
Imports VTVBA100.VBABase

''' <summary>
''' A compiled Boolean formula (a trade-plan rule), found by the path it was compiled from
''' (AppPath\VBA\TypeN\PROJECT\NAME) or by its name, evaluated bar by bar.
''' </summary>
Public Class CVBAFuncBool
    Implements IDisposable

    Private moFormula As CFormulaBase

    Public Sub New(ByVal sPath As String)
        Dim oType As Type = CIDE.FindFormula(sPath)
        If oType IsNot Nothing Then moFormula = CType(Activator.CreateInstance(oType), CFormulaBase)
    End Sub

    ''' <summary>
    ''' Whether the formula was compiled and can be evaluated.
    ''' </summary>
    Public ReadOnly Property Compiled() As Boolean
        Get
            Return moFormula IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' abResult gets one flag per bar of oDP (NumRec), set for the bars nStart to nEnd; False when
    ''' the formula is not compiled or a language function it calls failed.
    ''' </summary>
    Public Function GetBooleanData(ByVal oDP As CNSDPBase, ByVal nStart As Integer, ByVal nEnd As Integer, ByVal oIndicators As CIndicatorLibBase, _
                                   ByVal anLongScore() As Short, ByVal anShortScore() As Short, ByRef abResult() As Boolean) As Boolean
        If moFormula Is Nothing Then Return False
        Dim oSeries As CSeries = moFormula.Evaluate(oDP, oIndicators, anLongScore, anShortScore)
        ReDim abResult(oSeries.Count - 1)
        For nBar As Integer = nStart To nEnd
            abResult(nBar) = oSeries(nBar) <> 0
        Next
        Return Not VTLanguage100._modMain._GetVBAFailure()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        moFormula = Nothing
    End Sub
End Class
