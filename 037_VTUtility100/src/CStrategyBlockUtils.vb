Imports DravoNo

''' <summary>Helpers that strategy blocks share to read one series in terms of another.</summary>
Public Class CStrategyBlockUtils

    ''' <summary>
    ''' The record of oDPTo that matches record nRec of oDPFrom by date: the bar with that date,
    ''' or, with bPrior, the last bar before it (bNext: the first bar after it). -1 when there is
    ''' none.
    ''' </summary>
    Public Shared Function ConvertRecord(ByVal oDPFrom As COTDPBase, ByVal oDPTo As COTDPBase, ByVal nRec As Integer, ByVal bPrior As Boolean, ByVal bNext As Boolean) As Integer
        If nRec < 0 OrElse nRec >= oDPFrom.NumRec OrElse oDPTo.NumRec = 0 Then Return -1
        Dim adDates() As Date = oDPTo.ArrDate
        Dim nIndex As Integer = Array.BinarySearch(adDates, 0, oDPTo.NumRec, oDPFrom.Date(nRec))
        If nIndex >= 0 Then Return nIndex
        nIndex = Not nIndex
        If bPrior Then Return nIndex - 1
        If bNext AndAlso nIndex < oDPTo.NumRec Then Return nIndex
        Return -1
    End Function

End Class
