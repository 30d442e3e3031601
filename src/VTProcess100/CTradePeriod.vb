Imports DravoNo

''' <summary>
''' The trading session of a series' exchange (CDP.TradePeriod): the regular session, Monday to
''' Friday from 9:30 to 16:00 (a time of midnight stands for a whole day's bar), in the series'
''' periodicity and compression.
''' </summary>
Public Class CTradePeriod
    Implements INSTradePeriodPC

    Private Shared ReadOnly mtOpen As New TimeSpan(9, 30, 0)
    Private Shared ReadOnly mtClose As New TimeSpan(16, 0, 0)
    Private ReadOnly moDP As CNSDPBase

    Friend Sub New(ByVal oDP As CNSDPBase)
        moDP = oDP
    End Sub

    Public ReadOnly Property Exchange() As String Implements INSTradePeriodPC.Exchange
        Get
            Return moDP.Exchange
        End Get
    End Property

    ''' <summary>A weekday, and a time within the session (or a day's bar).</summary>
    Public Function InSession(ByVal dDate As Date) As Boolean Implements INSTradePeriodPC.InSession
        If Not IsValidDate(dDate) Then Return False
        Return dDate.TimeOfDay = TimeSpan.Zero OrElse (dDate.TimeOfDay >= mtOpen AndAlso dDate.TimeOfDay <= mtClose)
    End Function

    ''' <summary>The exchange trades on weekdays.</summary>
    Public Function IsValidDate(ByVal dDate As Date) As Boolean Implements INSTradePeriodPC.IsValidDate
        Return dDate.DayOfWeek <> DayOfWeek.Saturday AndAlso dDate.DayOfWeek <> DayOfWeek.Sunday
    End Function

    ''' <summary>The trading day a time belongs to.</summary>
    Public Function MakeTradeDate(ByVal dDate As Date) As Date Implements INSTradePeriodPC.MakeTradeDate
        Return dDate.Date
    End Function

    ''' <summary>The close of the day's session.</summary>
    Public Function MakeCloseDate(ByVal dDate As Date) As Date Implements INSTradePeriodPC.MakeCloseDate
        Return dDate.Date.Add(mtClose)
    End Function

    Public Function ConvertDateToTBO(ByVal dDate As Date) As Integer Implements INSTradePeriodPC.ConvertDateToTBO
        Return moDP.ConvertDateToTBO(dDate, moDP.Periodicity, moDP.Compression)
    End Function

End Class
