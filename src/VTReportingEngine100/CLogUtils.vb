Imports DravoNo

''' <summary>
''' Writes lines to the program's log (DravoNo.modOTError) no more often than each line asks:
''' FREQ_60SECS logs the same text at most once in 60 seconds, OncePerDay once a day, One_Time once
''' a run; the others log every time.
''' </summary>
Public Class CLogUtils

    Public Enum enuLogFrequency
        FREQ_60SECS
        LF_ALWAYS
        enuAlways = LF_ALWAYS
        enuLogAlways = LF_ALWAYS
        Every = LF_ALWAYS
        enuDetailed
        OncePerDay
        One_Time
    End Enum

    Private Shared ReadOnly mcolLastLogged As New Dictionary(Of String, Date)

    Public Shared Sub LogIt(ByVal sMessage As String, ByVal nFrequency As enuLogFrequency)
        Dim dLast As Date
        SyncLock mcolLastLogged
            If mcolLastLogged.TryGetValue(sMessage, dLast) Then
                Select Case nFrequency
                    Case enuLogFrequency.FREQ_60SECS
                        If Now.Subtract(dLast).TotalSeconds < 60 Then Exit Sub
                    Case enuLogFrequency.OncePerDay
                        If dLast.Date = Today Then Exit Sub
                    Case enuLogFrequency.One_Time
                        Exit Sub
                End Select
            End If
            mcolLastLogged(sMessage) = Now
        End SyncLock
        modOTError.Log(sMessage)
    End Sub

End Class
