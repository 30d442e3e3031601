Imports DravoNo
Imports VTUtility100

''' <summary>A position's properties: its account, symbol, quantity (short below zero), entry and profit.</summary>
Public Class frmPositionOptions
    Inherits frmBase

    Public Sub New(ByVal oPosition As IPosition)
        ' Each row pairs a caption with its value as text: prices use 0.00## (12.5 shows as 12.50,
        ' at most four decimals), profit exactly two decimals, the entry date the short general
        ' date and time.
        Dim asLines(,) As String = {{"Account:", oPosition.AccountName}, {"Symbol:", oPosition.Symbol}, {"Quantity:", oPosition.AggregateQuantity.ToString()},
            {"Entry price:", oPosition.EntryPrice.ToString("0.00##")}, {"Entry date:", oPosition.EntryDate.ToString("g")},
            {"Last price:", oPosition.LastPrice.ToString("0.00##")}, {"Profit:", oPosition.CurrentPL.ToString("0.00")}}
        For i As Integer = 0 To asLines.GetLength(0) - 1
            ' Row i goes on line i, and its label is named lbl plus i, so the seven labels are
            ' lbl0 to lbl6.
            AddLine(Me, asLines(i, 0), New Label With {.Name = "lbl" & i, .Text = asLines(i, 1)}, i)
        Next
        AddButtons(Me, oPosition.Symbol, asLines.GetLength(0))
    End Sub

End Class
