' Computes and shows a 3D implied-volatility surface over strikes around the at-the-money level
' and days to expiry, using the call or put model coefficients stored for the selected bar. The
' moneyness-segment and day text boxes are validated, then turned into grid size and spacing, and
' each cell is a quadratic in time-scaled log-moneyness capped at 1. A timer animates the view by
' moving the selected bar forward one record per tick until the last record, and a scroll bar sets
' the tick rate. Mouse drags rotate the chart from the angles captured at mouse down. Call/put and
' grid-field changes refresh the form through UpdateFormFields once initialization has finished
' and data is loaded.
Imports DravoNo
Imports DravoNo.modLocalize
Imports VTUtility100.modOptionsUtils

Partial Public Class ctlOptionFinder
  Inherits DravoNo.ctlBase

  Public Delegate Sub OnCancelEventHandler()
  Public Delegate Sub OnTradeEventHandler(ByVal oTradePlan As ITradePlan, ByVal bCopyLong As Boolean)
  ''' <summary>
  ''' OnTradeEventHandler and OnTradePlanEventHandler have identical signatures but are distinct
  ''' delegate types, so they cannot be used in place of each other.
  ''' </summary>
  Public Delegate Sub OnTradePlanEventHandler(ByVal oTradePlan As ITradePlan, ByVal bCopyLong As Boolean)

  ''' <summary>
  ''' Fills the 3D chart with a grid of (2 * segments + 2) strikes by (day segments + 1) expiries,
  ''' so strikes run from segments increments below the relative at-the-money strike to one
  ''' increment more above it.
  ''' </summary>
  Private Sub BuildDataset()
    Dim oGrid As C1.Win.C1Chart3D.Chart3DDataSetGrid
    Dim nMoneynessSegs As Integer
    Dim tParams As TypeIVParams
    Dim nX As Integer
    Dim nY As Integer
    Dim sLogX As Single
    Dim sDScale As Single
    Dim sTempY As Single
    Dim sStrike As Single
    Dim sStrikeIncrement As Single
    Dim sStartStrike As Single
    Dim sDayIncrement As Single
    Dim nMinDays As Integer
    Dim sAtTheMoneyPriceRelative As Single
    ' Read from the selected bar before validation runs, so mnVolatilityBar must already be a
    ' valid index into moDP.
    Dim sAtTheMoneyPrice As Single = moDP.Close(mnVolatilityBar)
    Dim arrFortyFiveDayVSX(,) As Single


    sAtTheMoneyPriceRelative = 0
    sStrikeIncrement = 0

    If ValidateVolatilityViewer() = False Then Return

    ' These fallbacks only apply if parsing fails after ValidateVolatilityViewer has passed, and
    ' they keep every count at 1 or more.
    Try
      nMoneynessSegs = Math.Max(CInt(txtMoneynessSegs.Text), 1)
    Catch ex As Exception
      nMoneynessSegs = 1
    End Try
    Try
      nMinDays = Math.Max(1, CInt(txtMinDays.Text))
    Catch ex As Exception
      nMinDays = 1
    End Try
    Try
      ' Day spacing is the min-to-max range split into day segments, but never under one day; for
      ' example min 10, max 100 and 9 segments give 10, so the rows cover 10, 20 ... 100 days.
      sDScale = Math.Max(1.0F, CInt(CInt(txtMaxDays.Text) - CInt(txtMinDays.Text)) / CInt(txtDaySeg.Text))
    Catch ex As Exception
      sDScale = 1.0F
    End Try

    c1cVolatility3D.ChartArea.View.TextRotation = C1.Win.C1Chart3D.TextRotationEnum.Rotate270
    ' The Z range 0 to 1 matches the cap applied to each cell further down.
    c1cVolatility3D.ChartArea.AxisZ.Min = 0
    c1cVolatility3D.ChartArea.AxisZ.Max = 1
    c1cVolatility3D.ChartGroups(0).Contour.IsZoned = True
    c1cVolatility3D.ChartGroups(0).Contour.IsContoured = True
    c1cVolatility3D.ChartGroups(0).Contour.NumLevels = 40

    CalculateBaseStrikeAndIncrement(sAtTheMoneyPrice, optCall.Checked, True, sAtTheMoneyPriceRelative, sStrikeIncrement)
    ' Keep the lowest strike above zero so the log-moneyness stays defined.
    If sStrikeIncrement > 0 Then nMoneynessSegs = Math.Max(0, Math.Min(nMoneynessSegs, CInt(Math.Ceiling(sAtTheMoneyPriceRelative / sStrikeIncrement)) - 1))
    ' Example: a relative at-the-money strike of 100, an increment of 5 and 3 segments give a
    ' start of 85 and strikes 85 to 120. Asking for 25 segments is clamped to ceil(100/5) - 1 =
    ' 19, which gives a start of 5.
    sStartStrike = sAtTheMoneyPriceRelative - nMoneynessSegs * sStrikeIncrement

    ReDim arrFortyFiveDayVSX(0 To 2 * nMoneynessSegs + 1, 0 To CInt(txtDaySeg.Text))

    ' The call or put option button chooses which set of fitted coefficients shapes the surface.
    If optCall.Checked = True Then
      tParams = maoArrOptionParams(mnVolatilityBar).tParamsCalls
    Else
      tParams = maoArrOptionParams(mnVolatilityBar).tParamsPuts
    End If
    For nX = 0 To 2 * nMoneynessSegs + 1
      sStrike = sAtTheMoneyPriceRelative + (nX - nMoneynessSegs) * sStrikeIncrement
      For nY = 0 To CInt(txtDaySeg.Text)

        ' Log-moneyness uses the real closing price against the grid strike, so the at-the-money
        ' column is 0 only when the price falls exactly on a strike.
        sLogX = Math.Log(sAtTheMoneyPrice / sStrike)
        sTempY = nMinDays + nY * sDScale

        ' scale down sTempY to years on a 360-day basis
        sTempY /= 360.0F

        ' Dividing by the square root of time in years makes moneyness comparable across expiries;
        ' at 45 days T is 0.125, so the divisor is about 0.354.
        sLogX = sLogX / Math.Sqrt(sTempY)

        ' At zero moneyness only IVC + IVD * T remains, so that column traces the term structure
        ' alone.
        arrFortyFiveDayVSX(nX, nY) = tParams.IVA * sLogX * sLogX + _
                                     tParams.IVB * sLogX + _
                                     tParams.IVC + _
                                     tParams.IVD * sTempY + _
                                     tParams.IVE * sLogX * sTempY

        arrFortyFiveDayVSX(nX, nY) = Math.Min(arrFortyFiveDayVSX(nX, nY), 1)

      Next
    Next
    ' The grid origin and steps, start strike and min days by strike increment and day spacing,
    ' have to match how the array was filled, or the axes will mislabel the cells.
    oGrid = New C1.Win.C1Chart3D.Chart3DDataSetGrid(sStartStrike, nMinDays, sStrikeIncrement, sDScale, arrFortyFiveDayVSX)
    oGrid.Hole = -123456            'NO HOLE
    c1cVolatility3D.ChartGroups(0).ChartData.SetGrid = oGrid
    c1cVolatility3D.ChartArea.AxisZ.Max = 1

  End Sub

  Private Sub cmdAnimateVolatility_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnimateVolatility.Click
    Dim sErrorDescription As String = String.Empty

    Try

      ' A second click while playing stops the timer and resets the caption, so one button both
      ' starts and stops the animation.
      If mbAnimationPlaying = True Then
        cmdAnimateVolatility.Text = "Animate"
        mbAnimationPlaying = False
        Timer1.Stop()
        Exit Sub
      End If

      If ValidateVolatilityViewer() = False Then Exit Sub

      cmdAnimateVolatility.Text = "Stop"
      Timer1.Start()
      mbAnimationPlaying = True

    Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sErrorDescription)
      modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorDescription, True)
    End Try
  End Sub

  Private Sub ProcessTimer() Handles Timer1.Tick
    Dim sErrorDescription As String = String.Empty

    Try

      If mbAnimationPlaying = True Then
        ' Each tick moves one record forward; at the last record the bar is held there and
        ' PerformClick reuses the stop path in the click handler, yet this final bar is still
        ' shown below.
        mnVolatilityBar = mnVolatilityBar + 1
        If mnVolatilityBar > moDP.NumRec - 1 Then
          mnVolatilityBar = moDP.NumRec - 1
          cmdAnimateVolatility.PerformClick()
        End If

        mdVolatilityDate = moDP.ArrDate(mnVolatilityBar)

        UpdateFormFields()
      End If

    Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sErrorDescription)
      modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorDescription, True)
    End Try
  End Sub

  Private Sub FramesPerSec_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles sbAnimationSpeed.Scroll
    Dim sErrorDescription As String = String.Empty

    Try

      'It takes speed, measured in frames per second, and returns the time Interval in 1000ths of a second.
      Timer1.Interval = CInt((1000 / sbAnimationSpeed.Value))

    Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sErrorDescription)
      modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorDescription, True)
    End Try
  End Sub

  ''' <summary>
  ''' Switching between the option buttons raises CheckedChanged on both of them, so this can run
  ''' twice for a single switch.
  ''' </summary>
  Private Sub optCallPut_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCall.CheckedChanged, optPut.CheckedChanged
    Dim sErrorDescription As String = String.Empty

    Try

      ' Skipped while the control is still initializing or before a data provider is set, because
      ' UpdateFormFields depends on that state.
      If mbInit = True Then Exit Sub
      If moDP Is Nothing Then Exit Sub
      UpdateFormFields()

    Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sErrorDescription)
      modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorDescription, True)
    End Try
  End Sub

  Private Sub c1cVolatility3D_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles c1cVolatility3D.MouseDown
    Dim sErrorDescription As String = String.Empty

    Try

      ' The press point and the current rotation are kept so each drag is measured from where it
      ' started, not added up across mouse moves.
      mn3dChartMouseDownX = e.X
      mn3dChartMouseDownY = e.Y
      mn3dChartRotZ = c1cVolatility3D.ChartArea.View.RotationZ
      mn3dChartRotXY = c1cVolatility3D.ChartArea.View.RotationX
      mb3dChartButtonDepressed = True


    Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sErrorDescription)
      modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorDescription, True)
    End Try
  End Sub

  Private Sub c1cVolatility3D_MouseDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles c1cVolatility3D.MouseMove
    Dim sErrorDescription As String = String.Empty

    Try
      If mb3dChartButtonDepressed = True Then
        AdjustChart(e.X - mn3dChartMouseDownX, e.Y - mn3dChartMouseDownY)
      End If

    Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sErrorDescription)
      modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorDescription, True)
    End Try
  End Sub

  ''' <summary>
  ''' Rotation changes by half the pixel offset; for example a 40-pixel move to the right lowers
  ''' RotationZ by 20 from its value at mouse down, and vertical movement changes RotationX the same
  ''' way.
  ''' </summary>
  Private Sub AdjustChart(ByVal RotationTicks As Integer, ByVal ZTicks As Integer)
    c1cVolatility3D.ChartArea.View.RotationZ = CInt(mn3dChartRotZ - (RotationTicks / 2))
    c1cVolatility3D.ChartArea.View.RotationX = CInt(mn3dChartRotXY - (ZTicks / 2))
  End Sub

  Private Sub c1cVolatility3D_MouseUp() Handles c1cVolatility3D.MouseUp
    Dim sErrorDescription As String = String.Empty

    Try

      mb3dChartButtonDepressed = False

    Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sErrorDescription)
      modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorDescription, True)
    End Try
  End Sub

  ''' <summary>
  ''' Leaving the chart also ends the drag, so moving back over it without a new press does not
  ''' rotate it.
  ''' </summary>
  Private Sub c1cVolatility3D_MouseLeft() Handles c1cVolatility3D.MouseLeave
    Dim sErrorDescription As String = String.Empty

    Try

      mb3dChartButtonDepressed = False

    Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sErrorDescription)
      modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorDescription, True)
    End Try
  End Sub

  ''' <summary>
  ''' Each failed check shows a message and exits with the default False, so only the first invalid
  ''' field is reported; max days is not compared with min days here.
  ''' </summary>
  Private Function ValidateVolatilityViewer() As Boolean

    If IsNumeric(Trim(txtMoneynessSegs.Text)) = False OrElse CInt(txtMoneynessSegs.Text) < 1 Then
      MsgBox(TL("Moneyness Segments value must be a positive numeric value!"), MsgBoxStyle.Exclamation, "Volatility Viewer")
      Exit Function
    End If

    If IsNumeric(Trim(txtMinDays.Text)) = False OrElse CInt(txtMinDays.Text) < 1 Then
      MsgBox(TL("Min Days value must be a positive numeric value!"), MsgBoxStyle.Exclamation, "Volatility Viewer")
      Exit Function
    End If

    If IsNumeric(Trim(txtMaxDays.Text)) = False OrElse CInt(txtMaxDays.Text) < 1 Then
      MsgBox(TL("Max Days value must be a positive numeric value!"), MsgBoxStyle.Exclamation, "Volatility Viewer")
      Exit Function
    End If

    If IsNumeric(Trim(txtDaySeg.Text)) = False OrElse CInt(txtDaySeg.Text) < 1 Then
      MsgBox(TL("Day Segments value must be a positive numeric value!"), MsgBoxStyle.Exclamation, "Volatility Viewer")
      Exit Function
    End If

    Return True
  End Function

  ''' <summary>
  ''' Leaving any of the four grid fields triggers a refresh under the same guards as the call/put
  ''' handler.
  ''' </summary>
  Private Sub txtVolatilityLeave_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMoneynessSegs.Leave, txtMinDays.Leave, txtMaxDays.Leave, txtDaySeg.Leave
    Dim sErrorDescription As String = String.Empty

    Try

      If mbInit = True Then Exit Sub
      If moDP Is Nothing Then Exit Sub
      UpdateFormFields()

    Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sErrorDescription)
      modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorDescription, True)
    End Try
  End Sub

End Class
