' Declares a comparable notice for one symbol at a given periodicity, compression and date,
' carrying profit and loss stop levels as Doubles and an Acknowledged flag.
#Region "Structures"

#End Region ' Structures

#Region "Interface Definitions"

<System.Runtime.InteropServices.Guid("B4C93539-4B53-4701-A8BA-8A96F0734E65")> _
Public Interface IOrderNotification
	Inherits IComparable

	' All DateTime values are kept in LOCAL TIME !!!
	Property AccountName() As String
	Property Symbol() As String
	Property Country() As String
	Property Exchange() As String
	Property SymbolType() As enuSymbolType
	Property Periodicity() As enuPeriodicity
	Property Compression() As Short
	Property [Date]() As Date
	Property ProfitStopLevel() As Double
	Property LossStopLevel() As Double
	Property Acknowledged() As Boolean
End Interface

#End Region ' Interface Definitions
