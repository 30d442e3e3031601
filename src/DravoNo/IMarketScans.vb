''' <summary>
''' No Guid attribute is set here, so COM sees a generated interface identity for this type.
''' </summary>
Public Interface IMarketScans

	
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	' returns true if MarketScans is installed on this machine 
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Function IsInstalled() As Boolean

	
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	' returns true if MarketScans is currently running
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Function IsRunning() As Boolean


	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	' gets the currently saved lists as defined in marketscans.mdb
	' will launch marketscans if necessary
	' returns num lists found
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Function GetLists(ByRef asListsNames() As String, _
	ByRef asListsIds() As String) As Integer

	''' <summary>
	''' Returns a count and fills aoSymbols by reference. A list is addressed by one of the
	''' string IDs that GetLists returns in asListsIds.
	''' </summary>
	Function GetListSymbols(ByVal sListId As String, ByRef aoSymbols() As tSymbol) As Integer

End Interface
