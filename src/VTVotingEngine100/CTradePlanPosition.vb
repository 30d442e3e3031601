' Carries one position's values for a trade plan as plain public fields with no methods, so
' keeping them consistent falls to whatever code fills them.
Imports DravoNo

Friend Class CTradePlanPosition
	Public sSymbol As String
	Public sCountry As String
	Public sExchange As String
	Public nSymbolType As enuSymbolType
	Public oSymbolX As CSymbolX
	Public oProfitData As IProfitData
	Public LegId As Integer
	Public nOrderClass As IOrder.enuOrderClass
	Public fClosableQuantity As Single
	Public fPrevOrderPrice As Single
	Public fLastOrderPrice As Single
	Public fUnderlyerAtEntry As Single
	Public nLastOrderRec As Integer
	''' <summary>
	''' These four Single arrays start as Nothing, and the code that fills them decides their
	''' length.
	''' </summary>
	Public afReturnNet As Single()
	Public afReturnGross As Single()
	Public afTimeWidth As Single()
	Public afAmountInvested As Single()
	Public nNumPlanExits As Integer
	Public nExpirationRec As Integer
	Public dEntryPrice As Double
	Public nNumOrders As Integer
End Class
