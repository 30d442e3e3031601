''' <summary>
''' Event data that pairs a named formula with a previous name string.
''' </summary>
Public Class NamedFormulaEventArgs
    Inherits System.EventArgs

    Public NamedFormula As CNamedFormula
    Public OldName As String
End Class
