Imports DravoNo

''' <summary>
''' The open positions of a symbol in the trade panel and the quick trade window, one line each
''' (symbol, quantity, entry price, current profit). A click selects a position
''' (OnPositionSelected); a click on the first line selects them all (OnPositionManagerSelected).
''' </summary>
Public Class ctlTradePositions
    Inherits DravoNo.ctlBase

    ''' <summary>
    ''' Raised from Line_Click when the clicked line's Tag holds a position, that is, for any line
    ''' except the header.
    ''' </summary>
    Public Event OnPositionSelected(ByVal oPosition As IPosition)
    ''' <summary>
    ''' Raised for the header line, whose Tag is Nothing, and passes the manager stored by the last
    ''' DisplayPositions call.
    ''' </summary>
    Public Event OnPositionManagerSelected(ByVal oPositionManager As IPositionManager)
    ''' <summary>
    ''' Raised at the end of every rebuild, so a host can resize around tlpPositions, which sizes
    ''' itself to its rows.
    ''' </summary>
    Public Event OnLayoutUpdate()

    Friend WithEvents tlpPositions As TableLayoutPanel

    Private moDataManager As IDataManager
    Private msAccount As String
    Private mnPeriodicity As enuPeriodicity
    Private mnCompression As Short
    Private moPositionManager As IPositionManager
    ''' <summary>
    ''' Counts position lines only, not the header; it is reset to 0 on every rebuild and on
    ''' Terminate.
    ''' </summary>
    Private mnNumPositions As Integer

    Public Sub New()
        tlpPositions = New TableLayoutPanel
        tlpPositions.Dock = DockStyle.Fill
        tlpPositions.AutoSize = True
        tlpPositions.ColumnCount = 1
        Me.Controls.Add(tlpPositions)
    End Sub

    Public Sub Initialize(ByVal oDataManager As IDataManager, ByVal sAccount As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
        moDataManager = oDataManager
        msAccount = sAccount
        mnPeriodicity = nPeriodicity
        mnCompression = nCompression
    End Sub

    Public ReadOnly Property NumPositions() As Integer
        Get
            Return mnNumPositions
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds the whole panel each call. Controls, row styles and RowCount are cleared, then a
    ''' manager with two positions gives three rows (header plus two) and NumPositions 2. Nothing
    ''' gives an empty panel and 0.
    ''' </summary>
    Public Sub DisplayPositions(ByVal oPositionManager As IPositionManager)
        moPositionManager = oPositionManager
        ' Layout is suspended while rows are added, so the panel lays out once on ResumeLayout
        ' instead of once per label.
        tlpPositions.SuspendLayout()
        tlpPositions.Controls.Clear()
        tlpPositions.RowStyles.Clear()
        tlpPositions.RowCount = 0
        mnNumPositions = 0
        If oPositionManager IsNot Nothing Then
            AddLine(TL("All positions in %1 (%2)", oPositionManager.Symbol, oPositionManager.AccountName), Nothing)
            For Each oPosition As IPosition In oPositionManager.Positions
                ' The profit is rounded to two decimals for display, so 12.3456 shows as 12.35.
                AddLine(TL("%1: %2 at %3, profit %4", oPosition.Symbol, oPosition.AggregateQuantity, oPosition.EntryPrice, Math.Round(oPosition.CurrentPL, 2)), oPosition)
                mnNumPositions += 1
            Next
        End If
        tlpPositions.ResumeLayout()
        RaiseEvent OnLayoutUpdate()
    End Sub

    ''' <summary>
    ''' There is no in-place update: the panel is rebuilt the same way as DisplayPositions.
    ''' </summary>
    Public Sub UpdatePosition(ByVal oPositionManager As IPositionManager)
        DisplayPositions(oPositionManager)
    End Sub

    Public Sub DisplayNoPositions()
        DisplayPositions(Nothing)
    End Sub

    Public Sub Terminate()
        moPositionManager = Nothing
        moDataManager = Nothing
        ' Row styles and RowCount are left as they are here; the next DisplayPositions resets them
        ' before adding rows.
        tlpPositions.Controls.Clear()
        mnNumPositions = 0
    End Sub

    ''' <summary>
    ''' Each call grows RowCount by one and places the label in the new last row (index RowCount -
    ''' 1). The Tag carries the position, and Nothing marks the header line.
    ''' </summary>
    Private Sub AddLine(ByVal sText As String, ByVal oPosition As IPosition)
        Dim lbl As New Label
        lbl.AutoSize = True
        lbl.Text = sText
        lbl.Tag = oPosition
        AddHandler lbl.Click, AddressOf Line_Click
        tlpPositions.RowCount += 1
        tlpPositions.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        tlpPositions.Controls.Add(lbl, 0, tlpPositions.RowCount - 1)
    End Sub

    Private Sub Line_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' TryCast yields Nothing for the header's empty Tag, which routes the click to the manager
        ' event.
        Dim oPosition As IPosition = TryCast(CType(sender, Label).Tag, IPosition)
        If oPosition Is Nothing Then
            RaiseEvent OnPositionManagerSelected(moPositionManager)
        Else
            RaiseEvent OnPositionSelected(oPosition)
        End If
    End Sub

End Class
