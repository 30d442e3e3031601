' Stand-in for the product's web service client (COTWeb), outside code that can't be had here:
' the program tells the product's web site when a live broker executes an order. This records
' each such report (time, customer, broker, account) in this process instead of sending it.
Public Class COTWeb
    Implements IDisposable

    ''' <summary>A report of an executed order.</summary>
    Public Structure TypeOrderExecution
        Dim dDate As Date
        Dim nCustNum As Integer
        Dim sBroker As String
        Dim sAccount As String
    End Structure

    Private ReadOnly mcolExecutions As New List(Of TypeOrderExecution)

    Public ReadOnly Property Executions() As List(Of TypeOrderExecution)
        Get
            Return New List(Of TypeOrderExecution)(mcolExecutions)
        End Get
    End Property

    Public Sub SetOrderExecution(ByVal dDate As Date, ByVal nCustNum As Integer, ByVal sBroker As String, ByVal sAccount As String)
        Dim tExecution As TypeOrderExecution
        tExecution.dDate = dDate
        tExecution.nCustNum = nCustNum
        tExecution.sBroker = sBroker
        tExecution.sAccount = sAccount
        mcolExecutions.Add(tExecution)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mcolExecutions.Clear()
    End Sub

End Class
