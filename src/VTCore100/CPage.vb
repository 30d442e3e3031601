''' <summary>
''' A page of the chart book: a name and the charts on it, each at its place. While the page is
''' shown (the book's current page) its charts are open in the main window.
''' </summary>
Public Class CPage

    Public Property Name() As String
    Private ReadOnly mcolCharts As New List(Of CChart)
    Private moWindow As Form

    ''' <summary>The page's charts changed (the user closed one).</summary>
    Public Event Changed(ByVal oPage As CPage)

    Public Sub New(ByVal sName As String)
        Name = sName
    End Sub

    Public ReadOnly Property Charts() As List(Of CChart)
        Get
            Return New List(Of CChart)(mcolCharts)
        End Get
    End Property

    ''' <summary>True while the page's charts are open in the main window.</summary>
    Public ReadOnly Property Shown() As Boolean
        Get
            Return moWindow IsNot Nothing
        End Get
    End Property

    ''' <summary>Puts the chart on the page; on a shown page it opens.</summary>
    Public Sub AddChart(ByVal oChart As CChart)
        mcolCharts.Add(oChart)
        AddHandler oChart.ClosedByUser, AddressOf Chart_ClosedByUser
        If moWindow IsNot Nothing Then oChart.Open(moWindow)
    End Sub

    ''' <summary>Takes the chart off the page and closes it.</summary>
    Public Sub RemoveChart(ByVal oChart As CChart)
        If Not mcolCharts.Remove(oChart) Then Return
        RemoveHandler oChart.ClosedByUser, AddressOf Chart_ClosedByUser
        oChart.Close()
    End Sub

    Private Sub Chart_ClosedByUser(ByVal oChart As CChart)
        RemoveChart(oChart)
        RaiseEvent Changed(Me)
    End Sub

    ''' <summary>Opens the page's charts in oMainWindow.</summary>
    Public Sub Show(ByVal oMainWindow As Form)
        moWindow = oMainWindow
        For Each oChart As CChart In mcolCharts
            oChart.Open(oMainWindow)
        Next
    End Sub

    ''' <summary>Closes the page's charts; they stay on it.</summary>
    Public Sub Hide()
        moWindow = Nothing
        For Each oChart As CChart In mcolCharts
            oChart.Close()
        Next
    End Sub

    ''' <summary>A new page named sName with the same charts at the same places, without their drawing objects.</summary>
    Public Function CopyLayout(ByVal sName As String) As CPage
        CopyLayout = New CPage(sName)
        For Each oChart As CChart In mcolCharts
            CopyLayout.AddChart(oChart.CopyLayout())
        Next
    End Function

End Class
