Imports System.Drawing
Imports System.IO
Imports DravoNo
Imports VTCore100
Imports VTUtility100

''' <summary>The chart book and its charts, over the program's data manager, and the graphs drawn on a chart.</summary>
Public Class ChartTests
    Implements IDisposable

    Private ReadOnly msFolder As String = Path.Combine(Path.GetTempPath(), "ChartTests" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        File.Delete(Path.Combine(modAppUtils.AppPath, "VelmeVik.otd"))
        Directory.CreateDirectory(msFolder)
        File.WriteAllLines(Path.Combine(msFolder, "IBM.csv"), {"2024-01-10,,100,104,99,103,1000", "2024-01-11,,103,105,101,102,1000", "2024-01-12,,102,106,100,105,1000"})
        VTProcess100.modMain.goDataServer = New VTProcess100.CDataServer(msFolder)
        VTProcess100.modMain.goDPMgr = New VTProcess100.CDPMgr(VTProcess100.modMain.goDataServer, New VTProcess100.CSymbolMgr)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(msFolder, True)
    End Sub

    ''' <summary>Bars made here: daily, from Monday 8 January 2024.</summary>
    Private Class CBars
        Inherits COTDPBase

        Public Sub New(ByVal afHigh() As Single, ByVal afLow() As Single)
            Symbol = "TEST"
            Dim adDate() As Date = Enumerable.Range(0, afHigh.Length).Select(Function(i) #1/8/2024#.AddDays(i)).ToArray()
            SetBars(adDate, afLow, afHigh, afLow, afHigh, afHigh)
        End Sub
    End Class

    ''' <summary>The columns of the chart's bitmap where the bars' colour is, from top to bottom, in column nX.</summary>
    Private Shared Function Rows(ByVal oImage As Bitmap, ByVal nX As Integer, ByVal oColor As Color) As List(Of Integer)
        Return Enumerable.Range(0, oImage.Height).Where(Function(y) oImage.GetPixel(nX, y).ToArgb() = oColor.ToArgb()).ToList()
    End Function

    Private Shared Function Column(ByVal oChart As CChart, ByVal nRec As Integer) As Integer
        Dim fX, fY As Single
        CScaling.ConvertCoordinates(oChart.UserScales(enuScaleTypes.enuScaleDevice), True, oChart.Data.TBO(nRec), 0, fX, fY)
        Return CInt(fX)
    End Function

    <Fact>
    Public Sub APageWithAChartAndItsNameComeBackInANewBook()
        Dim oBook As New CBook
        Dim oPage As CPage = oBook.NewPage()
        Dim oChart As CChart = oBook.AddChart("IBM")
        Assert.Equal(3, oChart.Data.NumRec)
        Dim oRectangle As New VTGraphs100.CDrawRectangle
        oRectangle.SetProperties(VTGraphs100.enuOPProperties.Date1, #1/10/2024#)
        oRectangle.SetProperties(VTGraphs100.enuOPProperties.Value1, 100.0!)
        oChart.AddGraph(oRectangle, enuPCDChartZone.enuChartZonePricePlot)
        oBook.RenamePage(oPage, "Tech")
        Assert.Null(oBook.AddChart("XYZ"))

        oBook = New CBook
        oBook.Load()
        Assert.Equal("Tech", oBook.CurrentPage.Name)
        oChart = oBook.CurrentPage.Charts.Single()
        Assert.Equal("IBM", oChart.Symbol)
        Assert.Equal(enuPeriodicity.enuPeriodDaily, oChart.Periodicity)
        Assert.Equal(#1/10/2024#, oChart.Graphs.Single().GetProperties(VTGraphs100.enuOPProperties.Date1))

        oBook.CopyLayout()
        oBook.DeletePage(oBook.Pages(0))
        oBook = New CBook
        oBook.Load()
        Assert.Equal("IBM", oBook.CurrentPage.Charts.Single().Symbol)
        Assert.Empty(oBook.CurrentPage.Charts.Single().Graphs)
    End Sub

    ''' <summary>
    ''' Highs 110, 105, 100 and lows 100, 90, 95 take the prices 89 to 111 (a margin of 5%) onto the
    ''' 220 rows between the title (18 rows) and the date scale (20 rows) of a chart 258 high: 10
    ''' rows a point, the price 111 on row 18.
    ''' </summary>
    <Fact>
    Public Sub ABarsHighAndLowAreOnTheirPixelRows()
        Dim oChart As New CChart(New CBars({110, 105, 100}, {100, 90, 95}))
        Using oImage As Bitmap = oChart.Render(New Size(300, 258))
            Dim anRows As List(Of Integer) = Rows(oImage, Column(oChart, 0), Color.DarkGreen)
            Assert.Equal(18 + 10, anRows.First())
            Assert.Equal(18 + 110, anRows.Last())
            anRows = Rows(oImage, Column(oChart, 1), Color.DarkGreen)
            Assert.Equal(18 + 60, anRows.First())
            Assert.Equal(18 + 210, anRows.Last())
        End Using
    End Sub

    ''' <summary>A rectangle from the first bar at 95 to the third at 105 (rows 178 and 78), then dragged one bar right and 20 rows up by its top edge.</summary>
    <Fact>
    Public Sub ADrawingObjectsLinesAreWhereItsBarsLieAndMoveWithTheMouse()
        Dim oChart As New CChart(New CBars({110, 105, 100, 100}, {100, 90, 95, 95}))
        Dim oRectangle As New VTGraphs100.CDrawRectangle
        oRectangle.SetProperties(VTGraphs100.enuOPProperties.Date1, #1/8/2024#)
        oRectangle.SetProperties(VTGraphs100.enuOPProperties.Value1, 95.0!)
        oRectangle.SetProperties(VTGraphs100.enuOPProperties.Date2, #1/10/2024#)
        oRectangle.SetProperties(VTGraphs100.enuOPProperties.Value2, 105.0!)
        oChart.AddGraph(oRectangle, enuPCDChartZone.enuChartZonePricePlot)
        Using oImage As Bitmap = oChart.Render(New Size(300, 258))
            Dim nLeft As Integer = Column(oChart, 0), nRight As Integer = Column(oChart, 2)
            Assert.Equal({78, 178}, Rows(oImage, (nLeft + nRight) \ 2, Color.Black).Where(Function(y) y > 18 AndAlso y < 238))
            Assert.Equal(Enumerable.Range(78, 101), Rows(oImage, nLeft, Color.Black).Where(Function(y) y > 18 AndAlso y < 238))
            Assert.Equal(Enumerable.Range(78, 101), Rows(oImage, nRight, Color.Black).Where(Function(y) y > 18 AndAlso y < 238))

            Dim nMiddle As Integer = Column(oChart, 1), nBar As Integer = Column(oChart, 1) - nLeft
            Assert.False(oChart.MouseDown(MouseButtons.Left, Keys.None, nMiddle, 120))
            Assert.True(oChart.MouseDown(MouseButtons.Left, Keys.None, nMiddle, 78))
            Assert.True(oChart.MouseMove(MouseButtons.Left, Keys.None, nMiddle + nBar, 58))
            Assert.True(oChart.MouseUp(MouseButtons.Left, Keys.None, nMiddle + nBar, 58))
        End Using
        Assert.Equal(#1/9/2024#, oRectangle.GetProperties(VTGraphs100.enuOPProperties.Date1))
        Assert.Equal(#1/11/2024#, oRectangle.GetProperties(VTGraphs100.enuOPProperties.Date2))
        Assert.Equal(107.0!, CSng(oRectangle.GetProperties(VTGraphs100.enuOPProperties.Value2)), 3)
        Assert.Equal(97.0!, CSng(oRectangle.GetProperties(VTGraphs100.enuOPProperties.Value1)), 3)
    End Sub

End Class
