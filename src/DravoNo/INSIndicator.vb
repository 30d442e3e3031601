Option Strict On
Option Explicit On

''' <summary>
''' The Guid fixes this interface's COM identity, so changing it breaks clients built against
''' the old value. Parameters written without ByVal or ByRef are passed ByVal in VB.NET. Only
''' GetEntryFilterData's two arrays and its flag come back by reference.
''' </summary>
<System.Runtime.InteropServices.Guid("A8E4E8C3-B02C-4C7E-AC04-12C7AEA03BC5")> _
Public Interface INSIndicator


	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	' Property: IndicatorType
	'
	' Purpose:  Tells if the Plot of this indicator is VOLATILE or STATIC
	'
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	ReadOnly Property IndicatorType() As enuIndicatorType


	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	' Sub:      Plot
	'
	' Purpose:  Called Once or Repeatedly (See IndicatorType).
	'           This is the call that Draws an Indidcator in a Custom Graph
	'
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Sub Plot( _
	oDP As INSDP, _
	oIndicators As INSIndicatorLib, _
	oPlot As IOTSystemPlot, _
	oSignals As INSVoteLine)


	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	' Function:  GetEntryFilterData
	'
	' Purpose:   Gets the Raw Indicator value to be used by the Vote System (OPTION)
	'
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Function GetEntryFilterData( _
	oDP As INSDP, _
	oIndicators As INSIndicatorLib, _
	ByRef afLongIndicator() As Single, _
	ByRef afShortIndicator() As Single, _
	ByRef bSeperateArrays As Boolean) As Boolean

End Interface
