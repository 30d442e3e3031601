' Declares a contract that builds SQL filter text for static lists, scan lists and positions, with
' the first two reading a DAO profile database, and reports ETF families and categories.
Imports System.Windows.Forms

#Region "Enums"

#End Region ' Enums

#Region "Structures"

#End Region ' Structures

#Region "Interface Definitions"

<System.Runtime.InteropServices.Guid("33398C20-B903-4219-8572-CCE23ECBA57F")> _
Public Interface IOmniScans
	Function GetStaticListsAnalyzedSQL(ByVal dbProfile As dao.Database) As String
	Function GetScanListsAnalyzedSQL(ByVal dbProfile As dao.Database) As String
	Function GetPositionsAnalyzedSQL() As String
	''' <summary>
	''' Returns the filter text, and sets bStaticList and bListExists through ByRef.
	''' </summary>
	Function GetListFilter(ByVal sListID As String, ByVal bAnalyzedOnly As Boolean, ByRef bStaticList As Boolean, _
					ByRef bListExists As Boolean) As String

	ReadOnly Property ETFDataReady() As Boolean
	''' <summary>
	''' The ID and name arrays are parallel, and the return value is their entry count.
	''' </summary>
	Function GetETFFamilies(ByRef anETFFamilyIDs() As Integer, ByRef asETFFamilyNames() As String) As Integer
	Function GetETFCategories(ByRef anETFCategoryIDs() As Integer, ByRef asETFCategoryNames() As String) As Integer
End Interface

#End Region ' Interface Definitions
