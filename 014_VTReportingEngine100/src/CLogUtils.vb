Imports DravoNo

''' <summary>
''' Writes lines to the program's log (DravoNo.modOTError) no more often than each line asks:
''' FREQ_60SECS logs the same text at most once in 60 seconds.
''' </summary>
Public Class CLogUtils

    Public Enum enuLogFrequency
        FREQ_60SECS
    End Enum

    Private Shared ReadOnly mcolLastLogged As New Dictionary(Of String, Date)

    Public Shared Sub LogIt(ByVal sMessage As String, ByVal nFrequency As enuLogFrequency)
        Dim dLast As Date
        SyncLock mcolLastLogged
            If nFrequency = enuLogFrequency.FREQ_60SECS AndAlso mcolLastLogged.TryGetValue(sMessage, dLast) _
                    AndAlso Now.Subtract(dLast).TotalSeconds < 60 Then
                Exit Sub
            End If
            mcolLastLogged(sMessage) = Now
        End SyncLock
        modOTError.Log(sMessage)
    End Sub

End Class
