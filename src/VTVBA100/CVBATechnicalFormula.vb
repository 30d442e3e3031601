Imports DravoNo
Imports VTVBA100.VBABase

''' <summary>
''' A compiled technical scan rule, found by its name: a symbol passes when the formula holds on
''' its last bar.
''' </summary>
Public Class CVBATechnicalFormula
    Implements IDisposable

    Private moFormula As CFormulaBase

    Public Sub New(ByVal sName As String)
        Dim oType As Type = CIDE.FindFormula(sName)
        If oType IsNot Nothing Then moFormula = CType(Activator.CreateInstance(oType), CFormulaBase)
    End Sub

    ''' <summary>
    ''' True when the formula is compiled and holds on the last bar of oDP (and no language function
    ''' it calls failed).
    ''' </summary>
    Public Function Evaluate(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase) As Boolean
        If moFormula Is Nothing Then Return False
        Dim oSeries As CSeries = moFormula.Evaluate(oDP, oIndicators, Nothing, Nothing)
        Return oSeries.Count > 0 AndAlso oSeries(oSeries.Count - 1) <> 0 AndAlso Not VTLanguage100._modMain._GetVBAFailure()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        moFormula = Nothing
    End Sub
End Class
