''' <summary>
''' Event data for a formula: its text, description and dirty flag, plus the symbol, period and
''' trading-session settings.
''' </summary>
Public Class FormulaBuilderEventArgs
    Inherits System.EventArgs

    Public FormulaText As String
    Public Description As String
    Public IsDirty As Boolean
    Public Symbol As String
    Public Timeframe As VTUtility100.CPeriod
    Public UseCurrentSessionOnly As Boolean
    Public TradingSession As DravoNo.enuTradingSession
End Class
