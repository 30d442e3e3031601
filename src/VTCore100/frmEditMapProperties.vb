' Editor for map display settings: colours, opacities, signal colours, shapes and display options.
' Each handler writes its change straight into the shared goTransform and goUserInterface objects,
' then rebuilds and re-renders the world so the user sees a live preview before saving. mbDirty
' records unsaved edits and mbOK records a confirmed save. Together they decide whether closing
' asks for confirmation and whether FormClosed reloads the stored preferences to undo the
' previews. The Reset button offers preset skins that overwrite many settings at once.
Option Strict Off
Option Explicit On

Imports DravoNo
Imports DravoNo.modMain
Imports DravoNo.modFile
Imports DravoNo.modLocalize
Imports VTPatternEngine100.modMain
Imports VTProcess100.modMain
Imports VTUtility100
Imports VTUtility100.modUtilityMain

Partial Public Class frmEditMapProperties
    Inherits DravoNo.frmBase

    ''' <summary>
    ''' Setup work is delegated to Initialize, the same routine every skin handler calls after
    ''' applying its preset.
    ''' </summary>
    Private Sub frmEditMapProperties_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' Starts empty and is handed to the exception filter; whatever text it holds afterwards is
        ' appended to the logged stack trace.
        Dim pstrMiniDump As String = String.Empty

        Try
            Initialize()

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), pstrMiniDump)
            ' This catch runs only when FilterNativeException returns True; otherwise the
            ' exception keeps propagating. The filter runs before the stack unwinds, so it sees
            ' the native context at the point of failure.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & pstrMiniDump, True)
        End Try

    End Sub


    Private Sub frmEditMapProperties_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Dim pstrMiniDump As String = String.Empty

        Try
            ' Only a close the user starts (the window's close box or Me.Close from the buttons)
            ' can trigger the prompt; other close reasons pass straight through.
            Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
            Dim iRC As MsgBoxResult

            ' Three conditions must all hold: there are unsaved preview changes, OK did not
            ' already confirm them, and the user started the close.
            If mbDirty AndAlso Not mbOK AndAlso UnloadMode = System.Windows.Forms.CloseReason.UserClosing Then
                iRC = MsgBox(TL("Cancel your changes?"), MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, TL("Cancel?"))
                ' Any answer other than Yes cancels the close, so the form stays open with its
                ' previews intact.
                If iRC <> MsgBoxResult.Yes Then
                    ' Cancelling here also stops FormClosed from running, so the revert below does
                    ' not happen.
                    eventArgs.Cancel = True
                End If
            End If

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), pstrMiniDump)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & pstrMiniDump, True)
        End Try

    End Sub


    Private Sub frmEditMapProperties_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Dim pstrMiniDump As String = String.Empty

        Try
            ' Debug colouring is switched on by the colour and saturation handlers while picking;
            ' it is cleared on every close, saved or not.
            goUserInterface.DisplayDebugColors = False
            ' Without OK, every live preview written into goTransform and goUserInterface is
            ' thrown away by reloading the stored preferences. The reloads come first so that the
            ' translate colours and the rebuilt world use the restored values.
            If Not mbOK Then
                ' The transform preferences are reloaded with goSecurity.AuthorizedRT passed in,
                ' as the stored settings are read elsewhere.
                goTransform.LoadUserPreferences(goSecurity.AuthorizedRT)
                goUserInterface.LoadUserPreferences()
                UpdateTranslateColors()
                ' Passing True forces a full rebuild, because colours and saturation feed into the
                ' world geometry and are not applied by Render alone.
                goWorld.UpdateWorld(True)
                goUserInterface.Render()
            End If

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), pstrMiniDump)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & pstrMiniDump, True)
        End Try

    End Sub


    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        Dim pstrMiniDump As String = String.Empty

        Try
            ' An invalid form leaves the dialog open with nothing saved and mbOK unchanged.
            If Not ValidateForm Then GoTo EventExitSub
            ' mbOK is set before Close so that FormClosing skips the cancel prompt and FormClosed
            ' skips the revert of the previews being saved.
            mbOK = True
            SaveSettings()
            Me.Close()

EventExitSub:
            Exit Sub

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), pstrMiniDump)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & pstrMiniDump, True)
        End Try

    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

        Dim pstrMiniDump As String = String.Empty

        Try
            ' Only closes; the unsaved-change prompt and the revert of previews happen in
            ' FormClosing and FormClosed.
            Me.Close()

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), pstrMiniDump)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & pstrMiniDump, True)
        End Try

    End Sub


    Private Sub cmdReset_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdReset.Click

        Dim pstrMiniDump As String = String.Empty

        Try
            ' The skins menu opens at the button's bottom-left corner (x 0, y equal to its
            ' height), just below it.
            mnuSkins.Show(cmdReset, 0, cmdReset.Height)

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), pstrMiniDump)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & pstrMiniDump, True)
        End Try

    End Sub


    ''' <summary>
    ''' Applies the default preset directly to the shared objects and checkboxes. It then recomputes
    ''' translate colours, runs Initialize and marks the form dirty. Until OK, this is still only a
    ''' preview that closing reverts.
    ''' </summary>
    Private Sub mnuSkinDefault_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSkinDefault.Click

        Dim pstrMiniDump As String = String.Empty

        Try
            goTransform.ColorUp = &HFF00FF00
            goTransform.ColorMedian = &HFFC0C0C0
            goTransform.ColorDown = &HFF0000FF
            goTransform.ColorHighLight = &HFFFF0000
            ' Both saturation multipliers are set to 500, matching the two values the scrollbar
            ' handler passes from the body and roof sliders.
            goTransform.SetSaturation(500, 500)
            ' DisplayWorldGrid is assigned again further down; the later True is the value that
            ' remains.
            goUserInterface.DisplayWorldGrid = False
            goUserInterface.D3DAmbientLight = &H404040
            goUserInterface.PlaneSetColor(255, 255, 255)
            goUserInterface.TextColor = &HFF000000
            goUserInterface.SectorTextColor = &HFFFFFFFF
            goUserInterface.BackgroundColor = &HFFFFFFFF
            goUserInterface.GridColor = &HFF303030
            goUserInterface.ControlColor = &HFFFFFFFF
            goUserInterface.ControlTextColor = &HFF000000
            goUserInterface.SectorTextColor = &HFFFFFFFF
            goUserInterface.LongSignalColor = &HFF00FF00
            goUserInterface.ShortSignalColor = &HFF0000FF
            ' Opacities are Single fractions; here the map is mostly opaque and the plane fully
            ' transparent.
            goUserInterface.Opaqueness = 0.8!
            goUserInterface.PlaneOpaqueness = 0.0!
            goUserInterface.GroupOpaqueness = 0.2!
            goUserInterface.ChartBookOpaqueness = 0.8!
            chkGroupNames.Checked = False
            chkDisplayTooltips.Checked = True
            chkDisplaySymbolInfo.Checked = True
            chkShowGrid.Checked = True
            goUserInterface.DisplayWorldGrid = True
            goUserInterface.BackgroundImageEnabled = True
            chkDisplayNewSignals.Checked = True
            chkDisplayReinforcedSignals.Checked = False
            chkDisplayInTradeSignals.Checked = False
            chkDisplayExitSignals.Checked = False
            ' Blink seconds and shapes are assigned as control text, not list indexes, so the
            ' strings must match the entries the form reads back.
            txtNumBlinkSeconds.Text = "60"
            cmbCylinderShape.Text = "Cylinder"
            cmbGroupShape.Text = "Cylinder"
            cmbControlLook.Text = "Classic"
            ' The translate colours are recomputed after all four transform colours and the
            ' saturation change, so they reflect the whole preset.
            UpdateTranslateColors()
            Initialize()
            ' mbDirty is set last, so whatever Initialize does, the preset counts as an unsaved
            ' change and Cancel will prompt and revert it.
            mbDirty = True

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), pstrMiniDump)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & pstrMiniDump, True)
        End Try

    End Sub

    ''' <summary>
    ''' Same sequence as the default skin, with darker text, tinted background and controls, and no
    ''' background image. The plane opacity here is 0.8 rather than 0.
    ''' </summary>
    Private Sub mnuSkinClassic_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSkinClassic.Click

        Dim pstrMiniDump As String = String.Empty

        Try
            goTransform.ColorUp = &HFF00FF00
            goTransform.ColorMedian = &HFFC0C0C0
            goTransform.ColorDown = &HFF0000FF
            goTransform.ColorHighLight = &HFFFF0000
            goTransform.SetSaturation(500, 500)
            goUserInterface.D3DAmbientLight = &H404040
            goUserInterface.PlaneSetColor(255, 255, 255)
            goUserInterface.TextColor = &HFF800000
            goUserInterface.BackgroundColor = &HFFDCDCF0
            goUserInterface.GridColor = &HFF303030
            goUserInterface.ControlColor = &HFFA0A0A0
            goUserInterface.ControlTextColor = &HFF000000
            goUserInterface.SectorTextColor = &HFFFFFFFF
            goUserInterface.LongSignalColor = &HFF00FF00
            goUserInterface.ShortSignalColor = &HFF0000FF
            goUserInterface.Opaqueness = 0.45!
            goUserInterface.PlaneOpaqueness = 0.8!
            goUserInterface.GroupOpaqueness = 0.2!
            goUserInterface.ChartBookOpaqueness = 0.8!
            chkGroupNames.Checked = False
            chkDisplayTooltips.Checked = True
            chkDisplaySymbolInfo.Checked = True
            chkShowGrid.Checked = True
            goUserInterface.DisplayWorldGrid = True
            goUserInterface.BackgroundImageEnabled = False
            chkDisplayNewSignals.Checked = True
            chkDisplayReinforcedSignals.Checked = False
            chkDisplayInTradeSignals.Checked = False
            chkDisplayExitSignals.Checked = False
            txtNumBlinkSeconds.Text = "60"
            cmbCylinderShape.Text = "Cylinder"
            cmbGroupShape.Text = "Cylinder"
            cmbControlLook.Text = "Classic"
            UpdateTranslateColors()
            Initialize()
            mbDirty = True

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), pstrMiniDump)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & pstrMiniDump, True)
        End Try

    End Sub

    ''' <summary>
    ''' The dark preset: a black plane, background and controls with grey text, and brighter ambient
    ''' light. It uses square cylinders, hexagonal groups and the Stealth control look.
    ''' </summary>
    Private Sub mnuSkinStealth_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSkinStealth.Click

        Dim pstrMiniDump As String = String.Empty

        Try
            goTransform.ColorUp = &HFF00FF00
            goTransform.ColorMedian = &HFFC0C0C0
            goTransform.ColorDown = &HFF0000FF
            goTransform.ColorHighLight = &HFFFF0000
            goTransform.SetSaturation(500, 500)
            ' This ambient value carries no alpha byte, unlike the colours around it, as in every
            ' preset.
            goUserInterface.D3DAmbientLight = &H606060
            goUserInterface.PlaneSetColor(0, 0, 0)
            goUserInterface.TextColor = &HFF808080
            goUserInterface.BackgroundColor = &HFF000000
            goUserInterface.ControlColor = &HFF000000
            goUserInterface.ControlTextColor = &HFF808080
            goUserInterface.SectorTextColor = &HFFC0C0C0
            goUserInterface.GridColor = &HFF303030
            goUserInterface.LongSignalColor = &HFF00FF00
            goUserInterface.ShortSignalColor = &HFF0000FF
            goUserInterface.Opaqueness = 0.25!
            goUserInterface.PlaneOpaqueness = 0.5!
            goUserInterface.GroupOpaqueness = 0.3!
            goUserInterface.ChartBookOpaqueness = 0.5!
            chkGroupNames.Checked = False
            chkDisplayTooltips.Checked = True
            chkDisplaySymbolInfo.Checked = True
            chkShowGrid.Checked = True
            goUserInterface.DisplayWorldGrid = True
            goUserInterface.BackgroundImageEnabled = False
            chkDisplayNewSignals.Checked = True
            chkDisplayReinforcedSignals.Checked = False
            chkDisplayInTradeSignals.Checked = False
            chkDisplayExitSignals.Checked = False
            txtNumBlinkSeconds.Text = "60"
            cmbCylinderShape.Text = "Square"
            cmbGroupShape.Text = "Hexagon"
            cmbControlLook.Text = "Stealth"
            UpdateTranslateColors()
            Initialize()
            mbDirty = True

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), pstrMiniDump)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & pstrMiniDump, True)
        End Try

    End Sub


    ''' <summary>
    ''' The light preset: the strongest ambient light and a white background with an image. It uses
    ''' square shapes for both cylinders and groups and the Modern control look.
    ''' </summary>
    Private Sub mnuSkinLight_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSkinLight.Click

        Dim pstrMiniDump As String = String.Empty

        Try
            goTransform.ColorUp = &HFF00FF00
            goTransform.ColorMedian = &HFFC0C0C0
            goTransform.ColorDown = &HFF0000FF
            goTransform.ColorHighLight = &HFFFF0000
            goTransform.SetSaturation(500, 500)
            goUserInterface.DisplayWorldGrid = True
            goUserInterface.D3DAmbientLight = &H9B9B9B
            goUserInterface.PlaneSetColor(255, 255, 255)
            goUserInterface.TextColor = &HFF800000
            goUserInterface.BackgroundColor = &HFFFFFFFF
            goUserInterface.GridColor = &HFF303030
            goUserInterface.ControlColor = &HFFC0C0C0
            goUserInterface.ControlTextColor = &HFF000000
            goUserInterface.SectorTextColor = &HFFFFFFFF
            goUserInterface.LongSignalColor = &HFF00FF00
            goUserInterface.ShortSignalColor = &HFF0000FF
            goUserInterface.Opaqueness = 0.45!
            goUserInterface.PlaneOpaqueness = 0.75!
            goUserInterface.GroupOpaqueness = 0.2!
            goUserInterface.ChartBookOpaqueness = 0.65!
            chkGroupNames.Checked = False
            chkDisplayTooltips.Checked = True
            chkDisplaySymbolInfo.Checked = True
            chkShowGrid.Checked = True
            goUserInterface.DisplayWorldGrid = True
            goUserInterface.BackgroundImageEnabled = True
            chkDisplayNewSignals.Checked = True
            chkDisplayReinforcedSignals.Checked = False
            chkDisplayInTradeSignals.Checked = False
            chkDisplayExitSignals.Checked = False
            txtNumBlinkSeconds.Text = "60"
            cmbCylinderShape.Text = "Square"
            cmbGroupShape.Text = "Square"
            cmbControlLook.Text = "Modern"
            UpdateTranslateColors()
            Initialize()
            mbDirty = True

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), pstrMiniDump)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & pstrMiniDump, True)
        End Try

    End Sub


    Private Sub cmdLongSignalColor_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLongSignalColor.Click

        Dim pstrMiniDump As String = String.Empty

        Try
            Dim sColor As System.Drawing.Color
            ' The stored colour is masked to its low 24 bits with And 16777215 (&HFFFFFF),
            ' dropping the alpha byte. It is then passed through ReverseColor before being turned
            ' into a .NET Color for the picker.
            sColor = System.Drawing.Color.FromArgb(CUtility.ReverseColor(goUserInterface.LongSignalColor And 16777215))
            ' PickColor returns True when the user picked a colour; sColor then holds the new
            ' choice, and on False nothing changes.
            If PickColor(sColor) Then
                mbDirty = True
                lblLongSignalColor.BackColor = sColor
                ' The conversion is reversed for storage, and Or &HFF000000 forces the top byte to
                ' FF. For example, a reversed value of &H00123456 is stored as &HFF123456, so the
                ' signal colour is always fully opaque.
                goUserInterface.LongSignalColor = CUtility.ReverseColor(sColor.ToArgb) Or &HFF000000
                ' Signal colours are baked into the world, so it is rebuilt and re-rendered to
                ' preview the change.
                goWorld.UpdateWorld(True)
                goUserInterface.Render()
            End If

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), pstrMiniDump)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & pstrMiniDump, True)
        End Try

    End Sub

    Private Sub cmdShortSignalColor_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdShortSignalColor.Click

        Dim pstrMiniDump As String = String.Empty

        Try
            Dim sColor As System.Drawing.Color
            ' Mirrors the long-signal handler: mask the alpha off, convert for the picker, and on
            ' a pick store it reversed with alpha forced to FF.
            sColor = System.Drawing.Color.FromArgb(CUtility.ReverseColor(goUserInterface.ShortSignalColor And 16777215))
            If PickColor(sColor) Then
                mbDirty = True
                lblShortSignalColor.BackColor = sColor
                goUserInterface.ShortSignalColor = CUtility.ReverseColor(sColor.ToArgb) Or &HFF000000
                goWorld.UpdateWorld(True)
                goUserInterface.Render()
            End If

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), pstrMiniDump)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & pstrMiniDump, True)
        End Try

    End Sub


    Private Sub cmdUpColor_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUpColor.Click

        Dim pstrMiniDump As String = String.Empty

        Try
            Dim sColor As System.Drawing.Color
            ' Before the picker opens, the translate colours are refreshed and the world is
            ' rendered in debug colours, so the user picks against that view.
            UpdateTranslateColors()
            goUserInterface.DisplayDebugColors = True
            goUserInterface.Render()
            ' Unlike the signal colours, transform colours go through ReverseColor without masking
            ' the alpha byte, on the way in and on the way out.
            sColor = System.Drawing.Color.FromArgb(CUtility.ReverseColor(goTransform.ColorUp))
            If PickColor(sColor) Then
                mbDirty = True
                lblUpColor.BackColor = sColor
                goTransform.ColorUp = CUtility.ReverseColor(sColor.ToArgb)
                ' The translate colours must be recomputed from the new ColorUp before
                ' UpdateWorld, or the rebuild would use the old mapping.
                UpdateTranslateColors()
                ' A busy cursor covers the full rebuild and render, which can take noticeable
                ' time.
                goMouse.Busy()
                goWorld.UpdateWorld(True)
                goUserInterface.Render()
                goMouse.Done()
            End If

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), pstrMiniDump)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & pstrMiniDump, True)
        End Try

    End Sub

    Private Sub cmdMedianColor_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMedianColor.Click

        Dim pstrMiniDump As String = String.Empty

        Try
            Dim sColor As System.Drawing.Color
            UpdateTranslateColors()
            goUserInterface.DisplayDebugColors = True
            goUserInterface.Render()
            ' Same flow as the up colour, applied to the median colour.
            sColor = System.Drawing.Color.FromArgb(CUtility.ReverseColor(goTransform.ColorMedian))
            If PickColor(sColor) Then
                mbDirty = True
                lblMedianColor.BackColor = sColor
                goTransform.ColorMedian = CUtility.ReverseColor(sColor.ToArgb)
                UpdateTranslateColors()
                goMouse.Busy()
                goWorld.UpdateWorld(True)
                goUserInterface.Render()
                goMouse.Done()
            End If

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), pstrMiniDump)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & pstrMiniDump, True)
        End Try

    End Sub


    Private Sub cmdDownColor_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDownColor.Click

        Dim pstrMiniDump As String = String.Empty

        Try
            Dim sColor As System.Drawing.Color
            UpdateTranslateColors()
            goUserInterface.DisplayDebugColors = True
            goUserInterface.Render()
            ' Same flow as the up colour, applied to the down colour.
            sColor = System.Drawing.Color.FromArgb(CUtility.ReverseColor(goTransform.ColorDown))
            If PickColor(sColor) Then
                mbDirty = True
                lblDownColor.BackColor = sColor
                goTransform.ColorDown = CUtility.ReverseColor(sColor.ToArgb)
                UpdateTranslateColors()
                goMouse.Busy()
                goWorld.UpdateWorld(True)
                goUserInterface.Render()
                goMouse.Done()
            End If

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), pstrMiniDump)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & pstrMiniDump, True)
        End Try

    End Sub


    Private Sub cmdHighlightColor_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHighlightColor.Click

        Dim pstrMiniDump As String = String.Empty

        Try
            Dim sColor As System.Drawing.Color
            ' The highlight colour is only stored. Nothing is rebuilt or rendered here, and the
            ' translate colours are not refreshed, so the change shows on a later render.
            sColor = System.Drawing.Color.FromArgb(CUtility.ReverseColor(goTransform.ColorHighLight))
            If PickColor(sColor) Then
                mbDirty = True
                lblHighLightColor.BackColor = sColor
                goTransform.ColorHighLight = CUtility.ReverseColor(sColor.ToArgb)
            End If

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), pstrMiniDump)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & pstrMiniDump, True)
        End Try

    End Sub

    Private Sub hscBodyColorMultiplier_ValueChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles hscBodyColorMultiplier.ValueChanged

        Dim pstrMiniDump As String = String.Empty

        Try
            ' The guard stops programmatic value changes made while mbInitializing is set from
            ' marking the form dirty or triggering a rebuild.
            If mbInitializing Then GoTo EventExitSub
            mbDirty = True
            UpdateTranslateColors()
            goUserInterface.DisplayDebugColors = True
            ' Both slider values are passed each time, so moving the body slider also reapplies
            ' the roof slider's current value. The presets reset both to 500.
            goTransform.SetSaturation(hscBodyColorMultiplier.Value, hscRoofColorMultiplier.Value)
            ' The translate colours are computed again after SetSaturation, so the rebuild below
            ' uses the new saturation rather than the values from before the call.
            UpdateTranslateColors()
            ' A full rebuild is forced, because saturation changes affect world colours and Render
            ' alone would not apply them.
            goWorld.UpdateWorld(True)
            goUserInterface.Render()

EventExitSub:
            Exit Sub

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), pstrMiniDump)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & pstrMiniDump, True)
        End Try

    End Sub
End Class
