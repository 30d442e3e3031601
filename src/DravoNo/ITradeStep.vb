Imports System.Runtime.InteropServices

''' <summary>One step of a trade plan: its conditions (each with its orders), and when it started.</summary>
<Guid(ITradeStep_GUID)> _
Public Interface ITradeStep

    ReadOnly Property Conditions() As List(Of ITradeCondition)
    Property Started() As Boolean
    Property StartDate() As Date
    ReadOnly Property HasSubmittedOrder() As Boolean
    ''' <summary>Whether the plan has gone through the step: one of its conditions was satisfied.</summary>
    ReadOnly Property Completed() As Boolean
    Function HasOneOrderCondition(ByRef nCondition As Integer, ByRef nOrder As Integer) As Boolean

End Interface
