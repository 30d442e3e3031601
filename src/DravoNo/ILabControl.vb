''' <summary>
''' Declares the control surface for a lab session on an account: start it with a date and capital,
''' continue it, advance bars for a periodicity and compression, show account, position, order and
''' notification views, and end it. It inherits IDisposable and exposes a broker client.
''' </summary>
<System.Runtime.InteropServices.Guid("6001FA7D-D77B-4821-B09C-8795BC74EA7E")> _
Public Interface ILabControl
    Inherits IDisposable

    Sub StartLabSession(ByVal sAccountName As String, _
    ByVal dStartDate As Date, _
    ByVal dStartingCapital As Double)

    Sub ContinueLabSession()

    Sub EndLabSession()


    Sub AdvanceBar(ByVal nPeriodicity As enuPeriodicity, _
                   ByVal nCompression As Short)


    Sub ShowAccountInfo() ' Must be a call-back
    Sub ShowPositionInfo()
    Sub ShowOrderInfo()   ' Get a list of open orders
    Sub ShowNotifications()

    Sub EnableEliteAccount(ByVal nEliteAccountId As Integer, _
                           ByVal sEliteAccountName As String)

    'IFoaBrokerClient for Broker Integration
    ReadOnly Property Client() As IBrokerClient

End Interface
