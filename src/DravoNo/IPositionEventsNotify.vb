' Callback contract for a position listener. It gets separate notices when open positions are
' added, removed, updated or have their profit and loss updated, and when history entries are
' added, removed or updated.
Imports System.Runtime.InteropServices

<Guid("8C54E5A5-CCCD-4D89-B5E4-CC4C734E805E")> _
Public Interface IPositionEventsNotify

    Sub PositionAdded(ByVal oPosition As IPosition)
    Sub PositionRemoved(ByVal oPosition As IPosition)
    Sub PositionUpdated(ByVal oPosition As IPosition)
    Sub PositionUpdatedPL(ByVal oPosition As IPosition)
    Sub PositionHistoryAdded(ByVal oPosition As IPosition)
    Sub PositionHistoryRemoved(ByVal oPosition As IPosition)
    Sub PositionHistoryUpdated(ByVal oPosition As IPosition)

    ReadOnly Property Name() As String
End Interface
