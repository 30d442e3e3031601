Option Strict On
Option Explicit On

''' <summary>
''' Listeners receive vote, pattern and throttle callbacks. NotifyThrottle carries no arguments,
''' so any symbol detail has to be looked up by the listener itself.
''' </summary>
<System.Runtime.InteropServices.Guid("13334F63-ECF3-4523-9935-59D48F643A04")> _
Public Interface INSAnalyzeNotify


	ReadOnly Property Name() As String


	''' <summary>
	''' Each signal arrives twice, as an Integer and as enuSignals, for both current and
	''' previous. The OP values and the Short advance values are separate parameters.
	''' </summary>
	Sub NotifyVote(ByVal sSymbol As String, _
			 ByVal sCountry As String, _
			 ByVal sExchange As String, _
			 ByVal nSymbolType As enuSymbolType, _
			 ByVal nPeriodicity As enuPeriodicity, _
			 ByVal nCompression As Short, _
			 ByVal sProfile As String, _
			 ByVal sStrategy As String, _
			 ByVal nCurrentSignal As Integer, _
			 ByVal nCurrentAdv As Short, _
			 ByVal nPreviousSignal As Integer, _
			 ByVal nPreviousAdv As Short, _
			 ByVal nCurrentSignalOP As Integer, _
			 ByVal nPreviousSignalOP As Integer, _
			 ByVal nCurrentSignalEnum As enuSignals, _
			 ByVal nPrevSignalEnum As enuSignals)


	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	' Pattern
	' Triggered when a pattern is discovered
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Sub NotifyPattern( _
	ByVal sSymbol As String, _
	ByVal sCountry As String, _
	ByVal sExchange As String, _
	ByVal nSymbolType As enuSymbolType, _
	ByVal nPeriodicity As enuPeriodicity, _
	ByVal nCompression As Short, _
	ByVal sProfile As String, ByRef tPatternInfo() As TypePatternInfo)


	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	' Throttle
	' Triggered when the Delay between symbol Selection and reanalysis 
	' Has expired. This is typically for Filtering module level Notifications;
	' specify  if aymbolinformation is needed
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

	Sub NotifyThrottle()

End Interface
