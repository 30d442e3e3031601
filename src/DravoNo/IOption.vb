#Region "Enums"

#End Region ' Enums

#Region "Structures"

#End Region ' Structures

#Region "Interface Definitions"

''' <summary>
''' Inherits IComparable so contracts can be sorted within a chain. It has no Guid attribute,
''' unlike IOptionContract.
''' </summary>
Public Interface IOption
	Inherits IComparable

	Function Clone() As IOption
	Sub CopyProperties(ByVal oSource As IOption)
	Sub ToBinary(ByVal oWriter As System.IO.BinaryWriter)
	''' <summary>
	''' Must read exactly what ToBinary writes, in the same order and types.
	''' </summary>
	Sub FromBinary(ByVal oReader As System.IO.BinaryReader)

	Property Symbol() As String
	Property OldSymbol() As String
	Property UnderlyingSymbol() As String
	''' <summary>
	''' Bracketed because Call is a Visual Basic keyword.
	''' </summary>
	Property [Call]() As Boolean
	''' <summary>
	''' Single keeps about 7 significant digits.
	''' </summary>
	Property StrikePrice() As Single
	Property ExpirationDate() As Date
	Property Unit() As Integer ' Always 1 for now
	Property IsFromRealChain() As Boolean

	''' <summary>
	''' Contract Type
	''' </summary>
	''' <remarks>Setting the type also sets the value of 'Weekly'</remarks>
	Property Type() As enuOptionType

	''' <summary>
	''' 'UNF' Regular Option
	''' </summary>
	ReadOnly Property IsRegular() As Boolean

	''' <summary>
	''' 'Q' on symbol 
	''' </summary>
	ReadOnly Property IsWeekly() As Boolean

	''' <summary>
	''' Expiration date is on March, June, Sept or Dec
	''' </summary>
	ReadOnly Property IsQuarterly() As Boolean

End Interface

#End Region ' Interface Definitions
