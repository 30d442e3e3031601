Imports DravoNo
Imports VTVBA100.VBABase

''' <summary>
''' A compiled numeric formula (a scan's sort rule), found by its name, evaluated bar by bar.
''' </summary>
Public Class CVBAFuncFloat
    Implements IDisposable

    Private moFormula As CFormulaBase

    Public Sub New(ByVal sName As String)
        Dim oType As Type = CIDE.FindFormula(sName)
        If oType IsNot Nothing Then moFormula = CType(Activator.CreateInstance(oType), CFormulaBase)
    End Sub

    ''' <summary>
    ''' afResult gets one value per bar of oDP; False when the formula is not compiled or a language
    ''' function it calls failed.
    ''' </summary>
    Public Function GetFloatData(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByRef afResult() As Single) As Boolean
        If moFormula Is Nothing Then Return False
        afResult = moFormula.Evaluate(oDP, oIndicators, Nothing, Nothing).Values
        Return Not VTLanguage100._modMain._GetVBAFailure()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        moFormula = Nothing
    End Sub
End Class
