Imports DravoNo
Imports VTUtility100

''' <summary>A clock's properties: its indicator's periods and the levels of its overbought and oversold zones.</summary>
Public Class frmEditClockOptions
    Inherits frmBase

    ''' <summary>
    ''' Fills three spin boxes from the clock when the form is built and writes them back only when
    ''' SaveSettings is called, so the clock stays unchanged until then.
    ''' </summary>
    Private ReadOnly moClock As CClock
    Private ReadOnly nudPeriods As NumericUpDown
    Private ReadOnly nudUpper As NumericUpDown
    Private ReadOnly nudLower As NumericUpDown

    Public Sub New(ByVal oClock As CClock)
        moClock = oClock
        ' Setting Value outside Minimum..Maximum throws, so a clock whose Periods lies outside 2
        ' to 500 makes construction fail.
        nudPeriods = AddLine(Me, "Periods:", New NumericUpDown With {.Name = "nudPeriods", .Minimum = 2, .Maximum = 500, .Value = oClock.Periods}, 0)
        ' Minimum defaults to 0, so both levels are kept within 0 to 100 with one decimal.
        nudUpper = AddLine(Me, "Overbought at:", New NumericUpDown With {.Name = "nudUpper", .Maximum = 100, .DecimalPlaces = 1, .Value = CDec(oClock.Upper)}, 1)
        nudLower = AddLine(Me, "Oversold at:", New NumericUpDown With {.Name = "nudLower", .Maximum = 100, .DecimalPlaces = 1, .Value = CDec(oClock.Lower)}, 2)
        AddButtons(Me, oClock.Name, 3)
    End Sub

    ''' <summary>The clock takes the options given.</summary>
    Public Sub SaveSettings()
        moClock.Periods = CInt(nudPeriods.Value)
        moClock.Upper = CSng(nudUpper.Value)
        moClock.Lower = CSng(nudLower.Value)
    End Sub

End Class
