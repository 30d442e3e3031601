#Region "Enums"

#End Region ' Enums

#Region "Structures"

#End Region ' Structures

#Region "Interface Definitions"

''' <summary>
''' COM-visible through this Guid. UpdateOptionable also has an asynchronous Begin and End pair.
''' </summary>
<System.Runtime.InteropServices.Guid("10F3B97A-B90C-41CC-9D27-AA17CB4E2906")> _
Public Interface IOptionsDataManager
	''' <summary>
	''' Read-only state flag; this interface declares no setter for it.
	''' </summary>
	ReadOnly Property Busy() As Boolean

	' Checks the options databases; Terminate releases what the manager holds
	Sub Initialize(ByVal sDatabasePath As String)
	Sub Terminate()

	' Base entry point of this object. It will download the Options snapshot
	Function UpdateOptionsData(ByVal hWnd As Integer, ByVal bShowProgress As Boolean, ByVal bForce As Boolean) As Boolean

	' Common entry point to return an initialized IOptionable object
	Function LoadOptionable(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, _
					ByVal nSymbolType As enuSymbolType) As IOptionable
	''' <summary>
	''' bChain and bModeledData choose which parts to update. BeginUpdateOptionable has no
	''' bForce.
	''' </summary>
	Function UpdateOptionable(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, _
					ByVal nSymbolType As enuSymbolType, ByVal bChain As Boolean, ByVal bModeledData As Boolean, _
					ByVal bForce As Boolean) As Boolean
	''' <summary>
	''' Returns a Date, not a success flag.
	''' </summary>
	Function OptionableLastUpdated(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, _
					ByVal nSymbolType As enuSymbolType) As Date

	' Async version of UpdateOptionable
	Function BeginUpdateOptionable(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, _
					ByVal nSymbolType As enuSymbolType, ByVal bChain As Boolean, ByVal bModeledData As Boolean, _
					ByVal oState As Object, ByVal oCallback As AsyncCallback) As IAsyncResult

	''' <summary>
	''' End Invoke method for the BeginMethod call
	''' </summary>
	''' <param name="oResult">The IAsyncResult used for doing the end invoke</param>
	''' <remarks>The EndInvoke method does nothing in this case</remarks>
	Sub EndUpdateOptionable(ByVal oResult As IAsyncResult)

	' Sorts OptionableData chain for symbol using default sorting method
	Sub Sort(ByVal sSymbol As String, ByVal fStock As Single, ByVal oComparer As System.Collections.IComparer, ByVal bForceSort As Boolean)

End Interface

#End Region ' Interface Definitions
