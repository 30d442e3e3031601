' Draws a roughly 90-day chart of historical and implied volatility for one symbol, with a
' draggable triangle on the right edge that lets the user choose a volatility level. Initialize
' loads daily data and fills the volatility arrays through CalculateIV, then DetermineScales
' builds a value scale and a pixel scale that painting and mouse handling share. Mouse down
' hit-tests the triangle, mouse move and mouse up convert the pointer back into a volatility
' value, and each change is reported as a fraction relative to the latest implied volatility
' through IVPercentChanged.
Imports DravoNo
Imports DravoNo.modLocalize
Imports DravoNo.modAPI
Imports VTIndi100
Imports VTUtility100.CUtility
Imports VTUtility100.modUtilityMain
Imports EvveRen
Imports VTBrokerageUI100
Imports System.Runtime.InteropServices
Imports VTBrokerageUI100.RoundControls


Friend Class ctlVolatilitySlider

    ''' <summary>
    ''' fIVPercent is (slider − latest IV) / latest IV; bFinal is False during a drag and True on
    ''' mouse up or reset.
    ''' </summary>
    Public Event IVPercentChanged(ByVal fIVPercent As Single, ByVal bFinal As Boolean)

    Private Const OFFSET As Integer = 5
    Private Const TEXTHEIGHT As Integer = 15

    Private Const SLIDERSIZEX As Integer = 10
    Private Const SLIDERSIZEY As Integer = 14

    Private moDP As COTDPBase
    Private moOTUtility As IOTUtility

    ''' <summary>
    ''' Inclusive record range of the charted window; the arrays below are indexed by record number,
    ''' not by position in the window.
    ''' </summary>
    Private mnLeftRec As Integer, mnRightRec As Integer

    Private mafIV() As Single
    Private mafHistIV() As Single

    ''' <summary>
    ''' Pixel rectangle of the plot area; mtUserScale is the matching rectangle in record index and
    ''' volatility units.
    ''' </summary>
    Private mtDevScale As tScale
    Private mtUserScale As tScale

    Private mfMin As Single
    Private mfMax As Single
    Private mbClicked As Boolean
    ''' <summary>
    ''' Distance from the triangle's centre to where it was grabbed, so dragging does not make the
    ''' triangle jump to the pointer.
    ''' </summary>
    Private mfMouseOffsetY As Single

    ''' <summary>
    ''' Slider level in volatility units, kept between mfMin and mfMax while dragging.
    ''' </summary>
    Private mfSlider As Single

    Friend Sub Initialize(ByVal oDP As COTDPBase, ByVal oUtility As IOTUtility)

        moDP = oDP
        moOTUtility = oUtility

        Me.ToolTip1.SetToolTip(Me.cmdReset, TL("Reset the slider back to the current volatility"))

        ' The volatility series are built from daily bars with compression 1, so any other data
        ' provider is swapped for its daily form.
        If moDP.Periodicity <> enuPeriodicity.Daily OrElse moDP.Compression <> 1 Then
            moDP = moDP.GetDP(enuDPConfirmation.Unconfirmed, enuPeriodicity.Daily, 1)
        End If

        Dim nRec As Integer
        ' In replay-style modes the chart ends at the current simulated time, and the control is
        ' disabled when no bar matches that date; otherwise it ends at the last bar.
        If goGlobals.Mode = enuMode.MarketView Or goGlobals.Mode = enuMode.TradingSimulation Then
            nRec = moDP.FindRecordByDate(goGlobals.OT_Now)
            Me.Enabled = (nRec >= 0)
            If nRec < 0 Then nRec = 0
        Else
            nRec = moDP.NumRec - 1
        End If

        CalculateIV(nRec)
        DetermineScales()

        Me.Refresh()

    End Sub

    Private Sub CalculateIV(ByVal nRec As Integer)

        Dim oIndi As New VTIndi100.CIndicatorLib
        Dim dtLeftDate As Date

        If moDP Is Nothing Then Exit Sub
        If moDP.NumRec <= 0 Then Exit Sub

        'Determine the left record:
        dtLeftDate = moDP.Date(nRec).AddDays(-90)
        mnLeftRec = moDP.FindRecordByDate(dtLeftDate)
        If mnLeftRec < 0 Then mnLeftRec = 0
        mnRightRec = nRec

        ReDim mafIV(nRec)
        ReDim mafHistIV(nRec)

        'Determine the historical volatility for that period:
        oIndi.indHistoricalVolatility(mnLeftRec, moDP.NumRec - 1, moDP.ArrClose, mafHistIV)

        'Determine the implied volatility for that period
        Dim nPos As Integer
        ' Implied volatility is looked up per bar date, and the slider starts at the latest value.
        For nPos = mnLeftRec To mnRightRec
            mafIV(nPos) = moDP.OptionData.ImpliedVolatilityUnderlier(moDP.Date(nPos))
        Next

        mfSlider = mafIV(mnRightRec)

    End Sub

    Private Sub DetermineScales()

        If mafIV Is Nothing Then Exit Sub
        If moDP Is Nothing Then Exit Sub
        If moDP.NumRec <= 0 Then Exit Sub

        mtDevScale.fOriginX = OFFSET
        mtDevScale.fOriginY = 20
        ' The plot leaves 20 pixels at the top for month labels, 45 extra at the bottom for the
        ' legend, and space on the right for the triangle.
        mtDevScale.fWidth = Me.Width - SLIDERSIZEX - TEXTHEIGHT
        mtDevScale.fHeight = Me.Height - SLIDERSIZEX - 45

        mfMin = mafIV(mnLeftRec)
        mfMax = mafIV(mnLeftRec)
        Dim nPos As Integer
        ' The range covers both series so that neither line is clipped.
        For nPos = mnLeftRec To mnRightRec
            If mafIV(nPos) > mfMax Then mfMax = mafIV(nPos)
            If mafIV(nPos) < mfMin Then mfMin = mafIV(nPos)
            If mafHistIV(nPos) > mfMax Then mfMax = mafHistIV(nPos)
            If mafHistIV(nPos) < mfMin Then mfMin = mafHistIV(nPos)
        Next

        ' Each side is padded by 10% of the spread; mfMin uses the already widened mfMax, so min
        ' 0.20 and max 0.40 give mfMax 0.42 and mfMin 0.178.
        mfMax = mfMax + 0.1! * (mfMax - mfMin)
        mfMin = mfMin - 0.1! * (mfMax - mfMin)

        If mfMin < 0 Then mfMin = 0

        mtUserScale.fOriginX = mnLeftRec
        ' The origin is the top value and the height is negative, so larger volatility is drawn
        ' higher.
        mtUserScale.fOriginY = mfMax
        mtUserScale.fWidth = mnRightRec - mnLeftRec
        mtUserScale.fHeight = mfMin - mfMax

    End Sub

    Private Sub DrawCurves(ByVal oGraphics As Graphics)

        Dim pntMoney() As PointF, nPos As Integer
        Dim sName As String
        Dim oPen As Pen, oSize As SizeF
        Dim dtMajor As Date
        Dim fX As Single, fY As Single, fYSlider As Single

        fY = 0

        If mafIV Is Nothing Then Exit Sub
        If moDP Is Nothing Then Exit Sub
        If moDP.NumRec <= 0 Then Exit Sub
        ' At least two bars are needed so each line has two points.
        If mnRightRec - mnLeftRec < 1 Then Exit Sub

        'Draw historical volatility
        ReDim pntMoney(mnRightRec - mnLeftRec)
        For nPos = mnLeftRec To mnRightRec
            ScaleCoordinates(mtUserScale, False, mtDevScale, False, nPos, mafHistIV(nPos), pntMoney(nPos - mnLeftRec).X, pntMoney(nPos - mnLeftRec).Y)
        Next
        oGraphics.DrawLines(Pens.Blue, pntMoney)

        sName = TL("Historical Vol.")
        ' The legend sits below the plot, with a 20-pixel line sample at mid-text height followed
        ' by its label.
        oGraphics.DrawLine(Pens.Blue, mtDevScale.fOriginX, mtDevScale.fOriginY + mtDevScale.fHeight + 2 + 15 + 7, mtDevScale.fOriginX + 20, mtDevScale.fOriginY + mtDevScale.fHeight + 2 + 15 + 7)
        oSize = oGraphics.MeasureString(sName, Me.Font)
        oGraphics.DrawString(sName, Me.Font, Brushes.Black, mtDevScale.fOriginX + 22, mtDevScale.fOriginY + mtDevScale.fHeight + 2 + 15)

        'Draw implied volatility:
        oPen = New Pen(Color.Blue, 2)
        ReDim pntMoney(mnRightRec - mnLeftRec)
        For nPos = mnLeftRec To mnRightRec
            ScaleCoordinates(mtUserScale, False, mtDevScale, False, nPos, mafIV(nPos), pntMoney(nPos - mnLeftRec).X, pntMoney(nPos - mnLeftRec).Y)
        Next
        oGraphics.DrawLines(oPen, pntMoney)

        sName = TL("Implied Vol.")
        ' The implied-volatility legend entry is placed after the width of the historical label
        ' measured above.
        oGraphics.DrawLine(oPen, mtDevScale.fOriginX + 22 + oSize.Width + 5, mtDevScale.fOriginY + mtDevScale.fHeight + 2 + 15 + 7, mtDevScale.fOriginX + 22 + oSize.Width + 5 + 20, mtDevScale.fOriginY + mtDevScale.fHeight + 2 + 15 + 7)
        oGraphics.DrawString(sName, Me.Font, Brushes.Black, mtDevScale.fOriginX + 22 + oSize.Width + 5 + 22, mtDevScale.fOriginY + mtDevScale.fHeight + 2 + 15)
        oPen.Dispose()

        'Draw the axes
        dtMajor = moDP.Date(mnLeftRec)
        For nPos = mnLeftRec To mnRightRec
            ' A month label and a vertical grid line are drawn at the first bar of each new month;
            ' the starting month gets none.
            If moDP.Date(nPos).Month <> dtMajor.Month Then
                dtMajor = moDP.Date(nPos)
                sName = Format(moDP.Date(nPos), "MMM")
                ScaleCoordinates(mtUserScale, False, mtDevScale, False, nPos, 0, fX, 0)
                oSize = oGraphics.MeasureString(sName, Me.Font)
                oGraphics.DrawString(sName, Me.Font, Brushes.Black, fX - oSize.Width / 2, 5)
                oGraphics.DrawLine(Pens.Black, fX, mtDevScale.fOriginY, fX, mtDevScale.fOriginY + mtDevScale.fHeight)
            End If
        Next nPos

        ' The padded maximum and minimum are printed as axis labels at their own heights.
        sName = Format(mfMax, "0.000")
        ScaleCoordinates(mtUserScale, False, mtDevScale, False, 0, mfMax, 0, fY)
        oGraphics.DrawString(sName, Me.Font, Brushes.Black, mtDevScale.fWidth - mtDevScale.fOriginX - 2, fY - Me.Font.GetHeight / 2)

        sName = Format(mfMin, "0.000")
        ScaleCoordinates(mtUserScale, False, mtDevScale, False, 0, mfMin, 0, fY)
        oGraphics.DrawString(sName, Me.Font, Brushes.Black, mtDevScale.fWidth - mtDevScale.fOriginX - 2, fY - Me.Font.GetHeight / 2)

        ScaleCoordinates(mtUserScale, False, mtDevScale, False, 0, mfSlider, 0, fYSlider)
        ' The triangle's height is rounded to whole pixels, matching the hit test in mouse down.
        fYSlider = CInt(fYSlider)
        fX = mtDevScale.fOriginX + mtDevScale.fWidth + 4
        Using path As New System.Drawing.Drawing2D.GraphicsPath()
            ' The triangle points left at the slider level, is 10 pixels wide and 14 pixels tall.
            path.AddLine(fX, fYSlider, fX + 10, fYSlider + 7)
            path.AddLine(fX + 10, fYSlider + 7, fX + 10, fYSlider - 7)
            path.CloseFigure()
            oGraphics.FillPath(Brushes.Beige, path)
            oGraphics.DrawPath(Pens.Black, path)
        End Using

    End Sub

    Private Sub UpdateProfitCurves()

        Dim fIV As Single, oCalc As CCalculationsBase

        'Get the IV percent based on the slider level
        fIV = (mfSlider - mafIV(mnRightRec)) / mafIV(mnRightRec)

        oCalc = moDP.GetDPCalculation(enuDPCalculationType.ImpliedVolatility, enuTerm.None, Nothing)
        ' The fraction is stored as the first parameter of the data provider's implied-volatility
        ' calculation before the symbol's chart is redrawn.
        oCalc.ParameterValue(0) = fIV

        'Refresh the chart:
        moOTUtility.RefreshChart(moDP.Symbol, moDP.Country, moDP.Exchange, moDP.SymbolType)

    End Sub

    Private Sub ctlProfitCurves_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        Dim sErrorString As String = String.Empty
        Try
            ' Resizing changes the pixel scale, so it is rebuilt before repainting.
            DetermineScales()
            Me.Refresh()
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sErrorString)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sErrorString, True)
        End Try
    End Sub

    Private Sub ctlProfitCurves_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim sErrorString As String = String.Empty
        Try
            DrawCurves(e.Graphics)
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sErrorString)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sErrorString, True)
        End Try
    End Sub

    Private Sub ctlVolatilitySlider_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        Dim sErrorString As String = String.Empty
        Try

            Dim fX As Single, fY As Single

            mbClicked = False

            ScaleCoordinates(mtUserScale, False, mtDevScale, False, 0, mfSlider, 0, fY)
            fY = CInt(fY)
            fX = mtDevScale.fOriginX + mtDevScale.fWidth + 4
            ' A drag only starts when the press falls inside the triangle's bounding box, 10
            ' pixels wide and 7 pixels above or below its centre.
            If e.X < fX OrElse e.X > fX + 10 Then Exit Sub
            If e.Y < fY - 7 OrElse e.Y > fY + 7 Then Exit Sub

            ' The offset is measured against the unrounded position so the first move keeps the
            ' slider in place.
            ScaleCoordinates(mtUserScale, False, mtDevScale, False, 0, mfSlider, 0, fY)
            mfMouseOffsetY = e.Y - fY
            mbClicked = True

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sErrorString)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sErrorString, True)
        End Try
    End Sub

    Private Sub ctlVolatilitySlider_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove

        Dim sErrorString As String = String.Empty
        Dim fIVPercent As Single

        Try

            If mbClicked = False Then Exit Sub

            ' The pointer height, less the grab offset, is converted back into volatility units.
            ScaleCoordinates(mtDevScale, False, mtUserScale, False, e.X, e.Y - mfMouseOffsetY, 0, mfSlider)
            ' Clamped to the padded chart range: mtUserScale.fOriginY is mfMax and fOriginY plus
            ' fHeight is mfMin.
            If mfSlider > mtUserScale.fOriginY Then mfSlider = mtUserScale.fOriginY
            If mfSlider < mtUserScale.fOriginY + mtUserScale.fHeight Then mfSlider = mtUserScale.fOriginY + mtUserScale.fHeight
            Me.Refresh()

            ' Raised on every move with bFinal False, so listeners can preview without committing.
            fIVPercent = (mfSlider - mafIV(mnRightRec)) / mafIV(mnRightRec)
            RaiseEvent IVPercentChanged(fIVPercent, False)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sErrorString)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sErrorString, True)
        End Try
    End Sub

    Private Sub ctlVolatilitySlider_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp

        Dim sErrorString As String = String.Empty
        Dim fIVPercent As Single

        Try

            If mbClicked = False Then Exit Sub
            ' The flag is cleared first so later moves stop dragging even if the code below
            ' throws.
            mbClicked = False

            ScaleCoordinates(mtDevScale, False, mtUserScale, False, e.X, e.Y - mfMouseOffsetY, 0, mfSlider)
            If mfSlider > mtUserScale.fOriginY Then mfSlider = mtUserScale.fOriginY
            If mfSlider < mtUserScale.fOriginY + mtUserScale.fHeight Then mfSlider = mtUserScale.fOriginY + mtUserScale.fHeight
            Me.Refresh()

            fIVPercent = (mfSlider - mafIV(mnRightRec)) / mafIV(mnRightRec)
            RaiseEvent IVPercentChanged(fIVPercent, True)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sErrorString)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sErrorString, True)
        End Try
    End Sub

    Private Sub cmdReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReset.Click
        Dim sErrorString As String = String.Empty
        Dim fIVPercent As Single
        Try
            ' Reset puts the slider back on the latest implied volatility, so the reported
            ' fraction is zero and is sent as final.
            mfSlider = mafIV(mnRightRec)
            Me.Refresh()
            fIVPercent = (mfSlider - mafIV(mnRightRec)) / mafIV(mnRightRec)
            RaiseEvent IVPercentChanged(fIVPercent, True)
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sErrorString)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sErrorString, True)
        End Try
    End Sub

End Class
