''' <summary>
''' The plot a system or indicator draws into. Every Plot… call is kept as a CPlotItem in Plots, in
''' the order made, so that the host (or a test) can read back what was plotted and draw it.
''' </summary>
Public MustInherit Class CSystemPlotBase

    ''' <summary>One plot call: its kind, the records it covers, its values, colour, style and width.</summary>
    Public Class CPlotItem
        Public Kind As String
        Public StartRec As Integer
        Public EndRec As Integer
        Public Values() As Single
        Public ScaleHigh() As Single
        Public ScaleLow() As Single
        Public Levels() As Single
        Public Labels() As String
        Public Color As Integer
        Public Style As enuLineStyle
        Public Width As Integer
    End Class

    Protected mcolPlots As New List(Of CPlotItem)
    Protected manPalette(System.Enum.GetValues(GetType(enuPCDPalette)).Length - 1) As Integer
    Private msName As String = String.Empty
    Private msProgID As String = String.Empty

    Public ReadOnly Property Plots() As List(Of CPlotItem)
        Get
            Return mcolPlots
        End Get
    End Property

    Public Property Name() As String
        Get
            Return msName
        End Get
        Set(ByVal value As String)
            msName = value
        End Set
    End Property

    Public Property ProgID() As String
        Get
            Return msProgID
        End Get
        Set(ByVal value As String)
            msProgID = value
        End Set
    End Property

    ''' <summary>The colour (Win32 RGB) the chart uses for a palette entry.</summary>
    Public Property Palette(ByVal nIndex As enuPCDPalette) As Integer
        Get
            Return manPalette(nIndex)
        End Get
        Set(ByVal value As Integer)
            manPalette(nIndex) = value
        End Set
    End Property

    Protected Function AddPlot(ByVal sKind As String, ByVal nStartRec As Integer, ByVal nEndRec As Integer, ByVal afValues() As Single, _
                               ByVal nColor As Integer, ByVal nStyle As enuLineStyle, ByVal nWidth As Integer) As CPlotItem
        Dim oItem As New CPlotItem
        oItem.Kind = sKind
        oItem.StartRec = nStartRec
        oItem.EndRec = nEndRec
        oItem.Values = afValues
        oItem.Color = nColor
        oItem.Style = nStyle
        oItem.Width = nWidth
        mcolPlots.Add(oItem)
        Return oItem
    End Function

    ''' <summary>A line over the price bars, records nStartRec to nEndRec.</summary>
    Public Overridable Sub PlotPriceIndicator(ByVal nStartRec As Integer, ByVal nEndRec As Integer, ByVal afValues() As Single, _
                                              ByVal nColor As Integer, ByVal nStyle As enuLineStyle, ByVal nWidth As Integer)
        AddPlot("PriceIndicator", nStartRec, nEndRec, afValues, nColor, nStyle, nWidth)
    End Sub

    ''' <summary>A line in the indicator's own pane; afScaleHigh/afScaleLow give the values its scale must hold.</summary>
    Public Overridable Sub PlotFullIndicator(ByVal nStartRec As Integer, ByVal nEndRec As Integer, ByVal afValues() As Single, _
                                             ByVal nColor As Integer, ByVal nStyle As enuLineStyle, ByVal nWidth As Integer, _
                                             ByVal afScaleHigh() As Single, ByVal afScaleLow() As Single)
        Dim oItem As CPlotItem = AddPlot("FullIndicator", nStartRec, nEndRec, afValues, nColor, nStyle, nWidth)
        oItem.ScaleHigh = afScaleHigh
        oItem.ScaleLow = afScaleLow
    End Sub

    ''' <summary>The indicator pane's scale, fitted to the values.</summary>
    Public Overridable Sub PlotFullScaleAuto(ByVal afScaleHigh() As Single, ByVal afScaleLow() As Single)
        Dim oItem As CPlotItem = AddPlot("FullScaleAuto", 0, 0, Nothing, 0, enuLineStyle.enuLineStyleSolid, 1)
        oItem.ScaleHigh = afScaleHigh
        oItem.ScaleLow = afScaleLow
    End Sub

    ''' <summary>The indicator pane's scale with nNumLevels fixed levels, each with its label.</summary>
    Public Overridable Sub PlotFullScaleCustom(ByVal nNumLevels As Integer, ByVal afLevels() As Single, ByVal asLabels() As String, _
                                               ByVal afScaleHigh() As Single, ByVal afScaleLow() As Single, _
                                               ByVal bAutoScale As Boolean, ByVal nColor As Integer)
        Dim oItem As CPlotItem = AddPlot("FullScaleCustom", 0, nNumLevels - 1, Nothing, nColor, enuLineStyle.enuLineStyleSolid, 1)
        oItem.Levels = afLevels
        oItem.Labels = asLabels
        oItem.ScaleHigh = afScaleHigh
        oItem.ScaleLow = afScaleLow
    End Sub

    ''' <summary>A vertical mark on record nRec from fLow to fHigh.</summary>
    Public Overridable Sub PlotPriceVerticalMarker(ByVal nRec As Integer, ByVal fHigh As Single, ByVal fLow As Single, _
                                                   ByVal nColor As Integer, ByVal nStyle As enuLineStyle, ByVal nWidth As Integer)
        AddPlot("PriceVerticalMarker", nRec, nRec, New Single() {fHigh, fLow}, nColor, nStyle, nWidth)
    End Sub

End Class
