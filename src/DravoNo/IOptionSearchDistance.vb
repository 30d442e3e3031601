' Declares a rule between two legs, Leg1 and Leg2, that bounds how far apart their strikes and
' expirations may be with Integer minimums and maximums; it serializes to binary.
#Region "Structures"

#End Region ' Structures

#Region "Interface Definitions"

<System.Runtime.InteropServices.Guid("F3B2D062-1CE9-4E63-9296-BCDD5A68BCD4")> _
Public Interface IOptionSearchDistance
	Sub ToBinary(ByVal oWriter As System.IO.BinaryWriter)
	Sub FromBinary(ByVal oReader As System.IO.BinaryReader)
	Overloads Function CompareTo(ByVal oDistance As IOptionSearchDistance) As Integer

	Property Leg1() As Integer
	Property Leg2() As Integer

	Property MinStrikeDistance() As Integer
	Property MinExpirationDistance() As Integer
	Property MaxStrikeDistance() As Integer
	Property MaxExpirationDistance() As Integer
End Interface

#End Region ' Interface Definitions
