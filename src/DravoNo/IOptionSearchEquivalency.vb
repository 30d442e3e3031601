' Declares a rule relating leg pair A, LegA1 and LegA2, to leg pair B, LegB1 and LegB2, through a
' comparison operator; it serializes to binary and has a typed CompareTo.
#Region "Structures"

#End Region ' Structures

#Region "Interface Definitions"

<System.Runtime.InteropServices.Guid("04FDFADE-ED8F-4CC8-B194-BDAA925E4EBD")> _
Public Interface IOptionSearchEquivalency
	Sub ToBinary(ByVal oWriter As System.IO.BinaryWriter)
	Sub FromBinary(ByVal oReader As System.IO.BinaryReader)
	Overloads Function CompareTo(ByVal oEquivalency As IOptionSearchEquivalency) As Integer

	''' <summary>
	''' The base members run 0 to 4 in order from less to greater, so enuLess is 0 and enuGreater is
	''' 4; EQ, GT, GTE, LT and LTE are aliases of those same values.
	''' </summary>
	<System.Runtime.InteropServices.Guid("0ADBC39F-12D2-44AE-83E4-57D01FB16095")> _
	Enum enuLegOperator
		enuLess
		enuLessOrEqual
		enuEqual
		enuGreaterOrEqual
		enuGreater
		' Names the other parts use for the members above
		EQ = enuEqual
		GT = enuGreater
		GTE = enuGreaterOrEqual
		LT = enuLess
		LTE = enuLessOrEqual
	End Enum

	Property LegA1() As Integer
	Property LegA2() As Integer

	Property LegB1() As Integer
	Property LegB2() As Integer

	Property LegOperator() As enuLegOperator
End Interface

#End Region ' Interface Definitions
