' Declares read access to one option contract's market snapshot, greeks and dated history; only
' Contract can be set. Current values are parameterless read-only properties, while each Hist
' property takes a CNSDPBase and a record index, so history values are read through that object.
#Region "Enums"

#End Region ' Enums

#Region "Structures"

#End Region ' Structures

#Region "Interface Definitions"

<System.Runtime.InteropServices.Guid("15CF3725-5D53-4299-A0B7-F4C77997FD7C")> _
Public Interface IOptionContract
	Property Contract() As IOption

	ReadOnly Property Bid() As Single
	ReadOnly Property Ask() As Single
	ReadOnly Property Open() As Single
	ReadOnly Property High() As Single
	ReadOnly Property Low() As Single
	ReadOnly Property Last() As Single
	ReadOnly Property PrevClose() As Single
	ReadOnly Property Change() As Single
	ReadOnly Property ChangePct() As Single
	' Note - Volumes can be fractional, because the VendorSum function
	'  in OmniData returns averages
	ReadOnly Property Volume() As Single
	ReadOnly Property PrevVolume() As Single
	ReadOnly Property OpenInterest() As Single
	ReadOnly Property IV() As Single
	ReadOnly Property Delta() As Single
	ReadOnly Property Theta() As Single
	ReadOnly Property Vega() As Single
	ReadOnly Property Gamma() As Single
	ReadOnly Property [Date]() As Date

	''' <summary>
	''' Each Hist property takes the same pair of arguments: oDp supplies the data and nRec chooses
	''' which of its records to read.
	''' </summary>
	ReadOnly Property HistClose(ByVal oDp As CNSDPBase, ByVal nRec As Integer) As Single
	ReadOnly Property HistOpen(ByVal oDp As CNSDPBase, ByVal nRec As Integer) As Single
	ReadOnly Property HistHigh(ByVal oDp As CNSDPBase, ByVal nRec As Integer) As Single
	ReadOnly Property HistLow(ByVal oDp As CNSDPBase, ByVal nRec As Integer) As Single
	ReadOnly Property HistIV(ByVal oDp As CNSDPBase, ByVal nRec As Integer) As Single
	ReadOnly Property HistInterest(ByVal oDp As CNSDPBase, ByVal nRec As Integer) As Single
	ReadOnly Property HistDelta(ByVal oDp As CNSDPBase, ByVal nRec As Integer) As Single
	ReadOnly Property HistGamma(ByVal oDp As CNSDPBase, ByVal nRec As Integer) As Single
	ReadOnly Property HistTheta(ByVal oDp As CNSDPBase, ByVal nRec As Integer) As Single

	''' <summary>
	''' Because this is the Default property, contract(oDp) reads TheoreticalLast without naming it.
	''' </summary>
	Default ReadOnly Property TheoreticalLast(ByVal oDp As CNSDPBase) As Single
End Interface

#End Region ' Interface Definitions
