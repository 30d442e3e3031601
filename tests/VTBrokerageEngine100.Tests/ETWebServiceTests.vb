' Drives the ETWebService SOAP client against an in-process ETWebServiceHost that loads its users
' and strategies from ETWebServiceServer.xml and listens on a free loopback port. One test runs a
' single conversation in order: a failed login, then a new strategy, then a publisher's position
' and order, then reading both back as a subscriber, then checking the publisher's positions
' against a broker's list. Each step relies on the server state left by the steps before it, so
' the asserts cannot be reordered or split into separate tests without seeding that state again.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports ETWebServiceServer
Imports VTBrokerageEngine100.ETWebService

''' <summary>The ETWebService client against the stand-in server on 127.0.0.1 (its endpoint from the config file).</summary>
Public Class ETWebServiceTests

    ''' <summary>
    ''' Port 0 lets the operating system pick an unused loopback port. The listener is stopped at
    ''' once so that the host can bind the same number.
    ''' </summary>
    Private Shared Function FreePort() As Integer
        Dim oListener As New TcpListener(IPAddress.Loopback, 0)
        oListener.Start()
        Dim nPort As Integer = CType(oListener.LocalEndpoint, IPEndPoint).Port
        oListener.Stop()
        Return nPort
    End Function

    <Fact>
    Public Sub StrategyPositionsAndSubscriptionsMakeTheRoundTrip()
        Using oHost As New ETWebServiceHost
            ' The XML file is copied next to the test assembly. The strategy that already exists
            ' before Swing is added (Trend-Daily) comes from what this file seeds.
            oHost.Load(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ETWebServiceServer.xml")))
            oHost.Start(FreePort())
            ' The endpoint name selects the binding from the config file, and the host's address
            ' points the client at the port chosen above.
            Dim oClient As New ETWebServiceSoapClient("ETWebServiceSoap", oHost.Address)
            Try
                Dim sError As String = Nothing
                ' A wrong password fails and fills sError with the server's message. The same
                ' ByRef sError is reused by every later call.
                Assert.False(oClient.NewStrategy("publisher", "wrong", "Swing", sError))
                Assert.Equal("Invalid user ID or password.", sError)

                ' Swing is added through the Elite Trader call. GetStrategyNames then lists it
                ' after the strategy already present, and a later NewStrategy for 'swing' is
                ' refused.
                Assert.True(oClient.EliteTraderNewStrategy("publisher", "publisher", "Swing", sError))
                Dim nCount As Integer, lIDs As ArrayOfInt = Nothing, lNames As ArrayOfString = Nothing
                Assert.True(oClient.GetStrategyNames("publisher", "publisher", nCount, lIDs, lNames, sError))
                Assert.Equal({"Trend-Daily", "Swing"}, lNames.ToArray())
                Assert.False(oClient.NewStrategy("publisher", "publisher", "swing", sError))

                Dim dEntry As Date = #3/2/2015#
                ' Saves an open IBM position (exit date Date.MinValue) for strategy 1 of broker
                ' account Paper/ACC1. The subscriber's attempt to save MSFT is refused, so IBM is
                ' the only position on the server.
                Assert.True(oClient.SavePosition("publisher", "publisher", 1, "Paper", "ACC1", "IBM", 1, "US", "NYSE", 3, dEntry, Date.MinValue,
                    150.5, 0, 10000, 100, 0, 0, 150.5, 12.5, 0, sError))
                Assert.True(oClient.SaveOrder("publisher", "publisher", 1, "Paper", "ACC1", "O-1", "IBM", 1, "US", "NYSE", False, 10000, dEntry,
                    1, 1, 1, 3, 4, 100, 0, 0, 0, 1, dEntry, 150.5, "", sError))
                Assert.False(oClient.SavePosition("subscriber", "subscriber", 1, "Paper", "ACC1", "MSFT", 1, "US", "NYSE", 3, dEntry, Date.MinValue,
                    40, 0, 10000, 100, 0, 0, 40, 0, 0, sError))

                ' The subscriber sees the publisher's open position and its order.
                Dim lPositions As ETPosition() = Nothing, lOrders As ETOrder() = Nothing
                ' The positions query uses a date one day after entry and still returns the open
                ' IBM position. The orders query uses a date one day before entry and returns O-1.
                Assert.True(oClient.SubscribedOpenPositions("subscriber", "subscriber", #3/3/2015#, lPositions, sError))
                Assert.Equal("IBM", lPositions.Single().Symbol)
                Assert.Equal(150.5, lPositions.Single().EntryPrice)
                Assert.True(oClient.SubscribedOpenPositionOrders("subscriber", "subscriber", #3/1/2015#, lOrders, sError))
                Assert.Equal("O-1", lOrders.Single().OrderNumber)

                ' The client's broker has no IBM: the server's position is abandoned; its MSFT is lost to the server.
                Dim oMSFT As New ETPosition With {.Symbol = "MSFT", .SymbolType = 1, .Country = "US", .Exchange = "NYSE", .CloseableQuantity = 10}
                Dim lAbandoned As ETPosition() = Nothing, lLost As ETPosition() = Nothing
                ' The client reports holding only MSFT. IBM, held by the server but absent from
                ' the list, comes back as abandoned. MSFT, in the list but unknown to the server,
                ' comes back from LostOpenPositions.
                Assert.True(oClient.VerifyOpenPositions("publisher", "publisher", 1, "Paper", "ACC1", {oMSFT}, lAbandoned, sError))
                Assert.Equal("IBM", lAbandoned.Single().Symbol)
                Assert.True(oClient.LostOpenPositions("publisher", "publisher", 1, "Paper", "ACC1", {oMSFT}, lLost, sError))
                Assert.Equal("MSFT", lLost.Single().Symbol)
            Finally
                ' Abort tears the channel down without a close handshake, so cleanup does not
                ' throw if the channel faulted. Using then disposes the host.
                oClient.Abort()
            End Try
        End Using
    End Sub

End Class
