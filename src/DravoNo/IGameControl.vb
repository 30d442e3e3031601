' Declares the control surface for a game session. A session starts with a date, starting capital,
' a default quantity and an automatic trade-plan execution flag. Callers can then query account
' values, open information views and end the session. It inherits IDisposable, so a Using block
' can release it.
Option Strict On
Option Explicit On

<System.Runtime.InteropServices.Guid("5343DC14-DF79-4D5C-8F29-F51EA7789C03")> _
Public Interface IGameControl
    Inherits IDisposable
    Sub StartGameSession(ByVal dGameDate As Date, _
                        ByVal dStartingCapital As Double, _
                        ByVal fQuantity As Single, _
                        ByVal bAutoTPExecution As Boolean)
    Sub EndGameSession()
    Sub MakeDeposit(ByVal dDeposit As Double)
    ''' <summary>
    ''' All five results come back through ByRef arguments. Callers must pass variables, because an
    ''' expression argument gets a temporary copy and the value is lost.
    ''' </summary>
    Sub GetAccountValues(ByRef dCash As Double, _
                            ByRef dLongs As Double, _
                            ByRef dShorts As Double, _
                            ByRef dMargin As Double, _
                            ByRef dEquity As Double)
    Sub ShowEndResults(ByVal sSymbol As String, _
                       ByVal sCountry As String, _
                       ByVal sExchange As String, _
                       ByVal nSymbolType As enuSymbolType)
    Sub ShowAccountInfo()
    Sub ShowPositionInfo()
    Sub ShowOrderInfo()
    Sub ShowNotifications()
    Property AutoTPExecution() As Boolean
    Property DefaultQuantity() As Single
    ReadOnly Property GameModeAccountName() As String

    ReadOnly Property Client() As IBrokerClient

End Interface
