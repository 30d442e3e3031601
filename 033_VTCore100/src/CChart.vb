Imports DravoNo

''' <summary>
''' A chart of one symbol's bars: the template it draws with and how many periods its dates are
''' shifted by (AdjustDateOffset, for a chart whose bars are offset from the data's dates).
''' </summary>
Public Class CChart

    Public Property Template() As CChartTemplate = New CChartTemplate

    Public Property AdjustDateOffset() As Integer

End Class
