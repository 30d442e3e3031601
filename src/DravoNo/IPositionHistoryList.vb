' Contract for an index-addressed list of historical positions. AddPosition returns an Integer,
' IndexOfPosition maps a position to an index, and RemovePositionAt and the default Position
' property work by index. The Positions and PositionsByAccount overloads also accept a closed
' date.
Imports System.Runtime.InteropServices

<Guid("10FAED27-DDBA-41CE-9BD7-D2C865EA666F")> _
Public Interface IPositionHistoryList

    Sub ClearPositions()
    Function AddPosition(ByVal oHistPosition As IPosition) As Integer
    Sub RemovePosition(ByVal oHistPosition As IPosition)
    Sub RemovePositionAt(ByVal nIndex As Integer)
    Function IndexOfPosition(ByVal oHistPosition As IPosition) As Integer
    Function PositionsByAccount(ByVal sAccountName As String) As IPosition()
    Function PositionsByAccount(ByVal sAccountName As String, ByVal dClosedDate As Date) As IPosition()

    Default Property Position(ByVal nIndex As Integer) As IPosition
    ReadOnly Property Positions(ByVal dClosedDate As Date) As IPosition()
    ReadOnly Property Positions() As IPosition()
    ReadOnly Property NumPositions() As Integer

End Interface
