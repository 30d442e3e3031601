Imports DravoNo
Imports VTUtility100

''' <summary>New Clock: the symbol of a new leading-indicator clock, its indicator and periods.</summary>
Public Class frmAddLeadingIndicator
    Inherits frmBase

    Private ReadOnly txtSymbol As TextBox
    Private ReadOnly cmbIndicator As ComboBox
    Private ReadOnly nudPeriods As NumericUpDown

    Public Sub New(ByVal sSymbol As String)
        txtSymbol = AddLine(Me, "Symbol:", New TextBox With {.Name = "txtSymbol", .Text = sSymbol}, 0)
        cmbIndicator = AddLine(Me, "Indicator:", New ComboBox With {.Name = "cmbIndicator", .DropDownStyle = ComboBoxStyle.DropDownList}, 1)
        ' The list holds the indicator enum's names in the order of their values; Clock casts the
        ' chosen index back to the indicator.
        cmbIndicator.Items.AddRange([Enum].GetNames(GetType(CClock.enuClockIndicator)))
        ' Choosing the first entry keeps SelectedIndex from being -1 when Clock reads it.
        cmbIndicator.SelectedIndex = 0
        ' Periods run from 2 to 500 and start at 14; Clock takes the value as an Integer.
        nudPeriods = AddLine(Me, "Periods:", New NumericUpDown With {.Name = "nudPeriods", .Minimum = 2, .Maximum = 500, .Value = 14}, 2)
        AddButtons(Me, "New Clock", 3)
    End Sub

    ''' <summary>The clock given; Nothing without a symbol.</summary>
    Public Function Clock() As CClock
        ' A symbol of only spaces counts as none; otherwise the trimmed text becomes the clock's
        ' symbol.
        If txtSymbol.Text.Trim().Length = 0 Then Return Nothing
        Return New CClock With {.Symbol = txtSymbol.Text.Trim(), .Indicator = CType(cmbIndicator.SelectedIndex, CClock.enuClockIndicator), .Periods = CInt(nudPeriods.Value)}
    End Function

End Class
