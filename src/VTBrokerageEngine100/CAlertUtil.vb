Imports DravoNo
Imports EvveRen
Imports VTUtility100

''' <summary>
''' What the alerts share: the symbol that a map alert (all symbols) stands under, the country,
''' exchange and symbol type given to alerts that have no symbol of their own, and the names of the
''' alert types.
''' </summary>
Friend NotInheritable Class CAlertUtil

    ''' <summary>The symbol of an alert on every symbol of the map.</summary>
    Friend Const AllSymbols As String = "All Symbols"

    ''' <summary>Alerts are set in the US unless their symbol says otherwise.</summary>
    Friend Const DefaultCountry As String = "US"

    Friend Const DefaultSymbolType As enuSymbolType = enuSymbolType.enuSymbolTypeStock

    ''' <summary>The setting (brokerage database, section ALERTS) that names the exchange of alerts with no symbol of their own.</summary>
    Private Const INI_ITEM_DEFAULT_EXCHANGE As String = "ClientAlertDefaultExchange"

    Private Sub New()
    End Sub

    Friend Shared ReadOnly Property DefaultExchange() As String
        Get
            Dim oINI As New CIni(CDBUtils.BrokerageDBPath(), CDBUtils.INITableName())
            Try
                Return oINI.LoadData("ALERTS", INI_ITEM_DEFAULT_EXCHANGE, String.Empty)
            Finally
                oINI.Dispose()
            End Try
        End Get
    End Property

    ''' <summary>The name shown for an alert type (a signal, pattern or indicator kind, or a quote field).</summary>
    Friend Shared Function AlertTypeName(ByVal nRTField As IAlertManager.enuAlertType) As String
        Select Case nRTField
            Case IAlertManager.enuAlertType.EnterExitSignal : Return TL("Signal")
            Case IAlertManager.enuAlertType.EnterExitSignalMap : Return TL("Signal (All Symbols)")
            Case IAlertManager.enuAlertType.EnterExitSignalGroup : Return TL("Signal (Group)")
            Case IAlertManager.enuAlertType.PatternAlert : Return TL("Pattern")
            Case IAlertManager.enuAlertType.PatternAlertMap : Return TL("Pattern (All Symbols)")
            Case IAlertManager.enuAlertType.PatternAlertGroup : Return TL("Pattern (Group)")
            Case IAlertManager.enuAlertType.IndicatorAlert : Return TL("Indicator")
            Case IAlertManager.enuAlertType.IndicatorAlertMap : Return TL("Indicator (All Symbols)")
            Case IAlertManager.enuAlertType.IndicatorAlertGroup : Return TL("Indicator (Group)")
            Case IAlertManager.enuAlertType.ALERT_rt52WeekHigh : Return TL("52 Week High")
            Case IAlertManager.enuAlertType.ALERT_rt52WeekLow : Return TL("52 Week Low")
            Case IAlertManager.enuAlertType.ALERT_rtAsk : Return TL("Ask")
            Case IAlertManager.enuAlertType.ALERT_rtAskSize : Return TL("Ask Size")
            Case IAlertManager.enuAlertType.ALERT_rtBid : Return TL("Bid")
            Case IAlertManager.enuAlertType.ALERT_rtBidSize : Return TL("Bid Size")
            Case IAlertManager.enuAlertType.ALERT_rtHigh : Return TL("High")
            Case IAlertManager.enuAlertType.ALERT_rtLast : Return TL("Last")
            Case IAlertManager.enuAlertType.ALERT_rtLow : Return TL("Low")
            Case IAlertManager.enuAlertType.ALERT_rtNet : Return TL("Net Change")
            Case IAlertManager.enuAlertType.ALERT_rtNetPct : Return TL("Net Change %")
            Case IAlertManager.enuAlertType.ALERT_rtOpen : Return TL("Open")
            Case IAlertManager.enuAlertType.ALERT_rtOpenInt : Return TL("Open Interest")
            Case IAlertManager.enuAlertType.ALERT_rtPrevClose : Return TL("Previous Close")
            Case IAlertManager.enuAlertType.ALERT_rtTradeSize : Return TL("Trade Size")
            Case IAlertManager.enuAlertType.ALERT_rtVolume : Return TL("Volume")
        End Select
        Return CInt(nRTField).ToString()
    End Function

End Class
