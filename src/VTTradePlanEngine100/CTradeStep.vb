Option Strict On
Option Explicit On

Imports System.IO
Imports DravoNo

''' <summary>
''' One step of a trade plan: its conditions, each with the orders it places and the step it leads
''' to, and when the plan reached the step. Its members are private, so callers reach it through
''' ITradeStep; the plan writes and reads it (ToBinary, FromBinary, Clone).
''' </summary>
Public Class CTradeStep
    Implements DravoNo.ITradeStep

    Private ReadOnly mlistConditions As New List(Of ITradeCondition)
    Private mbStarted As Boolean
    Private mdStartDate As Date

    Private ReadOnly Property Conditions() As List(Of ITradeCondition) Implements ITradeStep.Conditions
        Get
            Return mlistConditions
        End Get
    End Property

    Private Property Started() As Boolean Implements ITradeStep.Started
        Get
            Return mbStarted
        End Get
        Set(ByVal value As Boolean)
            mbStarted = value
        End Set
    End Property

    Private Property StartDate() As Date Implements ITradeStep.StartDate
        Get
            Return mdStartDate
        End Get
        Set(ByVal value As Date)
            mdStartDate = value
        End Set
    End Property

    ''' <summary>Whether one of the step's orders was sent to the broker.</summary>
    Private ReadOnly Property HasSubmittedOrder() As Boolean Implements ITradeStep.HasSubmittedOrder
        Get
            For Each oCondition As ITradeCondition In mlistConditions
                For Each oOrder As ITradePlanOrder In oCondition.Orders()
                    If oOrder.OrderSubmitted OrElse oOrder.OrderFilled Then Return True
                Next
            Next
            Return False
        End Get
    End Property

    Private ReadOnly Property Completed() As Boolean Implements ITradeStep.Completed
        Get
            For Each oCondition As ITradeCondition In mlistConditions
                If oCondition.Satisfied Then Return True
            Next
            Return False
        End Get
    End Property

    ''' <summary>
    ''' True when the step has a single condition with a single order, whose indexes come back
    ''' (0 and 0); otherwise False with both at -1.
    ''' </summary>
    Private Function HasOneOrderCondition(ByRef nCondition As Integer, ByRef nOrder As Integer) As Boolean Implements ITradeStep.HasOneOrderCondition
        nCondition = -1
        nOrder = -1
        If mlistConditions.Count <> 1 OrElse mlistConditions(0).Orders().Count <> 1 Then Return False
        nCondition = 0
        nOrder = 0
        Return True
    End Function

    ''' <summary>Writes the step: started, its start date, then each condition.</summary>
    Friend Sub ToBinary(ByVal oWriter As BinaryWriter)
        oWriter.Write(mbStarted)
        oWriter.Write(mdStartDate.ToOADate())
        oWriter.Write(mlistConditions.Count)
        For Each oCondition As ITradeCondition In mlistConditions
            oCondition.ToBinary(oWriter)
        Next
    End Sub

    ''' <summary>Reads what ToBinary writes; the stops and utility rebuild the conditions' stops.</summary>
    Friend Sub FromBinary(ByVal oReader As BinaryReader, ByVal colStops As SortedList, ByVal oOTUtility As IOTUtility)
        Dim nCount As Integer
        mbStarted = oReader.ReadBoolean()
        mdStartDate = Date.FromOADate(oReader.ReadDouble())
        nCount = oReader.ReadInt32()
        mlistConditions.Clear()
        For nIndex As Integer = 0 To nCount - 1
            Dim oCondition As ITradeCondition = New CTradeCondition
            oCondition.FromBinary(oReader, colStops, oOTUtility)
            mlistConditions.Add(oCondition)
        Next
    End Sub

    ''' <summary>A copy of the step with copies of its conditions (Nothing when a condition cannot be copied).</summary>
    Friend Function Clone(ByVal colStops As SortedList, ByVal oOTUtility As IOTUtility) As CTradeStep
        Dim oClone As New CTradeStep
        oClone.mbStarted = mbStarted
        oClone.mdStartDate = mdStartDate
        For Each oCondition As ITradeCondition In mlistConditions
            Dim oCopy As ITradeCondition = oCondition.Clone(colStops, oOTUtility)
            If oCopy Is Nothing Then Return Nothing
            oClone.mlistConditions.Add(oCopy)
        Next
        Return oClone
    End Function

End Class
