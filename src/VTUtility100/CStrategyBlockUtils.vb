Imports DravoNo

''' <summary>Helpers that strategy blocks share to read one series in terms of another.</summary>
Public Class CStrategyBlockUtils

    ''' <summary>
    ''' The record of oDPTo that matches record nRec of oDPFrom by date: the last bar with that date,
    ''' or, with bPrior, the last bar before it (bNext: the first bar after it). -1 when there is
    ''' none.
    ''' </summary>
    Public Shared Function ConvertRecord(ByVal oDPFrom As COTDPBase, ByVal oDPTo As COTDPBase, ByVal nRec As Integer, ByVal bPrior As Boolean, ByVal bNext As Boolean) As Integer
        If nRec < 0 OrElse nRec >= oDPFrom.NumRec Then Return -1
        Dim dDate As Date = oDPFrom.Date(nRec)
        ' The last bar at or before the date.
        Dim nIndex As Integer = oDPTo.FindRecordByDate(dDate)
        If bPrior OrElse (nIndex >= 0 AndAlso oDPTo.Date(nIndex) = dDate) Then Return nIndex
        If bNext AndAlso nIndex + 1 < oDPTo.NumRec Then Return nIndex + 1
        Return -1
    End Function

End Class
