''' <summary>
''' A formula saved under a name in the formula library ("Criteria Library"), the object that
''' NamedFormulaEventArgs hands on.
''' </summary>
Public Class CNamedFormula
    Public Name As String
    Public FormulaText As String
    Public Description As String
End Class
