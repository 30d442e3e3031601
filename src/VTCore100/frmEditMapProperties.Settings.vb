' Loads the map's display settings from goUserInterface and goTransform into this form's controls,
' lets the user pick colours, checks the typed numbers and writes the remaining choices back.
' Initialize fills each tab while mbInitializing is True and ends with mbDirty cleared;
' PickSettingColor sets mbDirty when a colour is accepted. Colour settings are held as integers
' and shown on label swatches by passing them through ReverseColor and forcing the alpha byte to
' FF. One ColorDialog1 serves every pick, and its custom colours are loaded from and saved to the
' same INI file beside the application. SaveSettings stores the preferences and calls
' goWorld.UpdateWorld, and TranslateForm sets every caption and tooltip through TL.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Imports DravoNo
Imports DravoNo.modLocalize
Imports DravoNo.enuSectorPlacement
Imports VTProcess100.modMain

Imports VTUtility100
Imports VTUtility100.CUtility
Imports VTUtility100.modAppUtils
Imports VTUtility100.modUtility
Imports VTUtility100.modFileIO

Imports VTVotingEngine100.modVotingEngine

Partial Public Class frmEditMapProperties
    Inherits DravoNo.frmBase

    '************************************************************************************************************

    '************************************************************************************************************

    Private Sub Initialize()

        Dim lnRedValue As Byte
        Dim lnGreenValue As Byte
        Dim lnBlueValue As Byte
        Dim lnBodyColorMult As Integer
        Dim lnRoofColorMult As Integer
        Dim lsHexColor As String

        Dim loIni As CIni

        ' mbInitializing stays True while the controls are filled, and the Finally resets it even
        ' when a step throws, for example a scroll bar Value outside its Minimum to Maximum range;
        ' in that case mbDirty keeps its earlier value.
        mbInitializing = True
        Try
            ' The custom colours saved by PickColor after each accepted pick are loaded into the
            ' dialog here, so they survive between sessions; the INI object is disposed straight
            ' after.
            loIni = New CIni(AppPath() & "\" & "VelmeVik.otd", "INI")
            loIni.LoadColorDialogCustomColors(ColorDialog1)
            loIni.Dispose()

            '+++ Transformation Colors Setting Tab +++
            lblUpColor.Text = ""
            lblMedianColor.Text = ""
            lblDownColor.Text = ""
            lblHighLightColor.Text = ""

            ' ORing &HFF000000 sets the alpha byte that Color.FromArgb reads from the top of the
            ' integer, so every swatch is fully opaque, whatever the stored colour's top byte
            ' holds.
            lblUpColor.BackColor = Color.FromArgb( _
               ReverseColor(goTransform.ColorUp) Or _
               &HFF000000)
            lblMedianColor.BackColor = Color.FromArgb( _
               ReverseColor(goTransform.ColorMedian) Or _
               &HFF000000)
            lblDownColor.BackColor = Color.FromArgb( _
               ReverseColor(goTransform.ColorDown) Or _
               &HFF000000)
            lblHighLightColor.BackColor = Color.FromArgb( _
               ReverseColor(goTransform.ColorHighLight) Or _
               &HFF000000)
            ' GetSaturation fills both multipliers through its ByRef arguments, and they go
            ' straight to the scroll bars.
            goTransform.GetSaturation(lnBodyColorMult, lnRoofColorMult)
            hscBodyColorMultiplier.Value = lnBodyColorMult
            hscRoofColorMultiplier.Value = lnRoofColorMult

            '+++ Color Settings Tab +++
            lblFloorColor.Text = ""
            lblTextColor.Text = ""
            lblControlColor.Text = ""
            lblControlTextColor.Text = ""
            lblBackgroundColor.Text = ""
            lblGridColor.Text = ""
            lblSectorColor.Text = ""
            lblSectorTextColor.Text = ""
            lblSectorBodyColor.Text = ""
            lblLongSignalColor.Text = ""
            lblShortSignalColor.Text = ""

            ' Opaqueness values are fractions scaled to the scroll bar's whole numbers: 0.75
            ' becomes 75. CInt rounds halves to even, so 0.125 becomes 12.
            hscControlOpaqueness.Value = CInt(goUserInterface.Opaqueness * 100)
            hscFloorOpaqueness.Value = CInt(goUserInterface.PlaneOpaqueness * 100)
            hscGroupOpaqueness.Value = CInt(goUserInterface.GroupOpaqueness * 100)
            hscChartOpaqueness.Value = CInt(goUserInterface.ChartBookOpaqueness * 100)
            ' Only the low byte of the ambient light value is kept, so the scroll bar gets 0 to
            ' 255.
            hscAmbientLight.Value = CInt(goUserInterface.D3DAmbientLight And &HFF)

            ' The plane colour comes back as three separate bytes, filled in the argument order
            ' shown.
            goUserInterface.PlaneGetColor(lnGreenValue, lnBlueValue, lnRedValue)

            ' The bytes are joined into a hex literal string, each padded to two digits: red 10,
            ' blue 255, green 3 give "&H000AFF03". CInt reads the "&H" prefix as hex, and the
            ' result goes through ReverseColor like the other swatches.
            lsHexColor = "&H00" & _
               TIIf(Len(Hex(lnRedValue)) = 2, "", "0") & Hex(lnRedValue) & _
               TIIf(Len(Hex(lnBlueValue)) = 2, "", "0") & Hex(lnBlueValue) & _
               TIIf(Len(Hex(lnGreenValue)) = 2, "", "0") & Hex(lnGreenValue)

            lblFloorColor.BackColor = Color.FromArgb( _
               ReverseColor(CInt(lsHexColor)) Or _
               &HFF000000)
            lblTextColor.BackColor = Color.FromArgb( _
               ReverseColor(goUserInterface.TextColor) Or _
               &HFF000000)
            lblControlColor.BackColor = Color.FromArgb( _
               ReverseColor(goUserInterface.ControlColor) Or _
               &HFF000000)
            lblControlTextColor.BackColor = Color.FromArgb( _
               ReverseColor(goUserInterface.ControlTextColor) Or _
               &HFF000000)
            lblBackgroundColor.BackColor = Color.FromArgb( _
               ReverseColor(goUserInterface.BackgroundColor) Or _
               &HFF000000)
            lblGridColor.BackColor = Color.FromArgb( _
               ReverseColor(goUserInterface.GridColor) Or _
               &HFF000000)
            lblSectorColor.BackColor = Color.FromArgb( _
               ReverseColor(goUserInterface.SectorColor) Or _
               &HFF000000)
            lblSectorBodyColor.BackColor = Color.FromArgb( _
               ReverseColor(goUserInterface.SectorBodyColor) Or _
               &HFF000000)
            lblSectorTextColor.BackColor = Color.FromArgb( _
               ReverseColor(goUserInterface.SectorTextColor) Or _
               &HFF000000)
            lblLongSignalColor.BackColor = Color.FromArgb( _
               ReverseColor(goUserInterface.LongSignalColor) Or _
               &HFF000000)
            lblShortSignalColor.BackColor = Color.FromArgb( _
               ReverseColor(goUserInterface.ShortSignalColor) Or _
               &HFF000000)

            cmbCylinderShape.Text = GetShapeText(goUserInterface.CylinderShape)
            cmbGroupShape.Text = GetShapeText(goUserInterface.GroupShape)

            ' An empty texture name shows as "Classic". Otherwise the first character is dropped,
            ' which is the backslash that SaveSettings puts in front of the chosen name.
            If goUserInterface.ControlTexture.Length = 0 Then
                cmbControlLook.Text = "Classic"
            Else
                cmbControlLook.Text = goUserInterface.ControlTexture.Substring(1)
            End If

            If goUserInterface.BackgroundImageEnabled Then
                optBackgroundImageFixed.Checked = True
            Else
                optBackgroundImageNone.Checked = True
            End If
            lblBackgroundImage.Text = System.IO.Path.GetFileName(goUserInterface.BackgroundImage)
            ToolTip1.SetToolTip(lblBackgroundImage, goUserInterface.BackgroundImage)

            chkGroupNames.Checked = goUserInterface.TextVisible
            chkDisplayTooltips.Checked = goUserInterface.DisplayTooltips
            chkDisplaySymbolInfo.Checked = goUserInterface.MouseInfoEnabled
            chkShowGrid.Checked = goUserInterface.DisplayWorldGrid
            ' The checkbox is the inverse of the setting. Checked means auto-sort is off, matching
            ' its "Disable" caption.
            chkAutoSortPlateCylinders.Checked = (goUserInterface.AutoSortPlateCylinders = False)

            chkDisplayNewSignals.Checked = goUserInterface.DisplayNewSignals
            chkDisplayReinforcedSignals.Checked = goUserInterface.DisplayReinforcedSignals
            chkDisplayInTradeSignals.Checked = goUserInterface.DisplayInTradeSignals
            chkDisplayExitSignals.Checked = goUserInterface.DisplayExitSignals
            txtNumBlinkSeconds.Text = goUserInterface.NumBlinkSeconds.ToString
            hscMaxRadius.Value = CInt(goUserInterface.MaxRadius)
            hscGroupSpacingX.Value = CInt(goUserInterface.GroupSpacingX)
            hscGroupSpacingY.Value = CInt(goUserInterface.GroupSpacingY)

            ' There is no Case Else, so any other value leaves the option buttons as they were.
            ' SaveSettings then stores Auto unless MaxColumns or MaxRows is checked.
            Select Case goUserInterface.SectorPlacement

                Case DravoNo.enuSectorPlacement.enuSectorPlacementAuto
                    optSectorPlacementAuto.Checked = True

                Case DravoNo.enuSectorPlacement.enuSectorPlacementMaxColumns
                    optSectorPlacementMaxColumns.Checked = True

                Case DravoNo.enuSectorPlacement.enuSectorPlacementMaxRows
                    optSectorPlacementMaxRows.Checked = True

            End Select
            txtMaxRows.Text = goUserInterface.SectorMaxRows.ToString
            txtMaxColumns.Text = goUserInterface.SectorMaxCols.ToString

            ' Filling the controls is not a user change, so the form starts clean.
            mbDirty = False
        Finally
            mbInitializing = False
        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when the dialog ends with OK, and only then is oColor overwritten. On any
    ''' other result the function reaches its end and returns False. The dialog's custom colours are
    ''' written to the INI file after each accepted pick, so the next Initialize loads them.
    ''' </summary>
    Private Function PickColor(ByRef oColor As Drawing.Color) As Boolean

        ColorDialog1.Color = oColor

        If ColorDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            oColor = ColorDialog1.Color
            With New CIni(AppPath() & "\VelmeVik.otd", "Ini")
                .SaveColorDialogCustomColors(ColorDialog1)
                .Dispose()
            End With
            Return True
        End If

    End Function

    ''' <summary>
    ''' The continuous colour bar that goTransform calculates is passed in the Colors array to
    ''' goUserInterface.
    ''' </summary>
    Private Sub UpdateTranslateColors()
        Dim Colors() As Integer

        goTransform.CalculateContinuousColorBar(True, Colors)
        goUserInterface.SetTranslateColors(Colors)

    End Sub

    ''' <summary>
    ''' Lets the user pick a colour for a setting of the map (nColor, &amp;HAABBGGRR) like
    ''' cmdTextColor does: on OK the swatch shows it, the setting takes it fully opaque and the
    ''' form is dirty.
    ''' </summary>
    Private Sub PickSettingColor(ByRef nColor As Integer, ByVal lblSwatch As System.Windows.Forms.Label)
        ' The top byte is masked off before the reversal: &HFF0000FF becomes &H0000FF, so the
        ' dialog opens on the stored colour without its alpha.
        Dim cColor As Color = Color.FromArgb(ReverseColor(nColor And &HFFFFFF))
        If PickColor(cColor) = True Then
            mbDirty = True
            lblSwatch.BackColor = cColor
            ' The dialog's colour is reversed back into the stored layout and written through the
            ' ByRef argument with the alpha byte forced to FF.
            nColor = ReverseColor(cColor.ToArgb()) Or &HFF000000
        End If
    End Sub

    ''' <summary>
    ''' The numbers typed in must be numbers: the blink seconds 0 or more, the row and column limits
    ''' 1 or more. The first that isn't is named to the user and gets the focus.
    ''' </summary>
    Private Function ValidateForm() As Boolean
        ' The boxes are checked in this order, and the loop returns at the first failure, so only
        ' one message is shown.
        For Each txtNumber As System.Windows.Forms.TextBox In New System.Windows.Forms.TextBox() {txtNumBlinkSeconds, txtMaxRows, txtMaxColumns}
            ' Blink seconds may be 0, while the row and column limits must be at least 1.
            Dim fLeast As Single = If(txtNumber Is txtNumBlinkSeconds, 0.0F, 1.0F)
            ' OrElse skips the conversion when the text is not numeric. The comparison is made as
            ' a Single, so "1.5" passes for rows, while "0.5" fails.
            If Not IsNumeric(txtNumber.Text) OrElse CType(txtNumber.Text, Single) < fLeast Then
                MsgBox(TL("Please enter a number of %1 or more.", fLeast), MsgBoxStyle.Exclamation, Me.Text)
                txtNumber.Focus()
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Takes the choices that have no handler of their own (the shapes, the control look, the
    ''' background image and the sectors' placement) and keeps every setting of the map for the
    ''' next start, the transform colours under the licence's real-time answer as the reload on
    ''' Cancel reads them.
    ''' </summary>
    Private Sub SaveSettings()
        ' The shapes go through GetShapeFromText, the counterpart of the GetShapeText calls in
        ' Initialize.
        goUserInterface.CylinderShape = GetShapeFromText(cmbCylinderShape.Text)
        goUserInterface.GroupShape = GetShapeFromText(cmbGroupShape.Text)
        ' The backslash prefix is what Initialize strips with Substring(1). Choosing "Classic" is
        ' stored as "\Classic", not as an empty string.
        goUserInterface.ControlTexture = "\" & cmbControlLook.Text
        goUserInterface.BackgroundImageEnabled = optBackgroundImageFixed.Checked
        If optSectorPlacementMaxColumns.Checked Then
            goUserInterface.SectorPlacement = enuSectorPlacementMaxColumns
        ElseIf optSectorPlacementMaxRows.Checked Then
            goUserInterface.SectorPlacement = enuSectorPlacementMaxRows
        Else
            goUserInterface.SectorPlacement = enuSectorPlacementAuto
        End If

        ' Both objects store their preferences only after every field above is assigned, and the
        ' world is updated last with the stored values in place.
        goUserInterface.SaveUserPreferences()
        goTransform.SaveUserPreferences(goSecurity.AuthorizedRT)
        goWorld.UpdateWorld(True)
    End Sub

    ''' <summary>
    ''' Captions and tooltips go through TL, so they show in the current language. Ampersands mark
    ''' the keyboard access letters.
    ''' </summary>
    Protected Overrides Sub TranslateForm()
        Me.Text = TL("Map Properties")

        cmdOK.Text = TL("&OK")
        cmdCancel.Text = TL("&Cancel")
        cmdReset.Text = TL("&Set Colors")

        ToolTip1.SetToolTip(cmdOK, TL("Accept all the changes."))
        ToolTip1.SetToolTip(cmdCancel, TL("Cancel all changes."))
        ToolTip1.SetToolTip(cmdReset, TL("Restore all settings to default values."))


        '+++ Transformation Colors Tab +++
        fraTransformColors.Text = TL("Transformation Colors:")

        lblUp.Text = TL("Up Color:")
        lblMedian.Text = TL("Median Color:")
        lblDown.Text = TL("Down Color:")
        lblHighlight.Text = TL("HighLight Color:")
        lblBodySaturation.Text = TL("Body Saturation:")
        lblRoofSaturation.Text = TL("Roof Saturation:")

        ToolTip1.SetToolTip(cmdUpColor, _
            TL("Modifies the color indicating 'up'."))
        ToolTip1.SetToolTip(cmdMedianColor, _
            TL("Modifies the color indicating 'neutral'."))
        ToolTip1.SetToolTip(cmdDownColor, _
            TL("Modifies the color indicating 'down'."))
        ToolTip1.SetToolTip(cmdHighlightColor, _
            TL("Modifies the highlight color."))

        '+++ Color Settings Tab +++
        fraColorSettings.Text = TL("Color Settings")

        lblControlOpaqueness.Text = TL("Control Opaqueness:")
        lblFloorOpaqueness.Text = TL("Floor Opaqueness:")
        lblGroupOpaqueness.Text = TL("Group Opaqueness:")
        lblChartOpaqueness.Text = TL("Chart Opaqueness:")
        lblAmbientLight.Text = TL("Ambient Light:")
        lblFloor.Text = TL("Floor Color:")
        lblText.Text = TL("Text Color:")

        ToolTip1.SetToolTip(cmdFloorColor, _
            TL("Modifies the floor color."))
        ToolTip1.SetToolTip(cmdTextColor, _
            TL("Modifies the text color, used to display group names."))

        '+++ Display Options +++
        fraDisplayOptions.Text = TL("Display Options")

        chkShowGrid.Text = TL("Display World &Grid.")
        chkGroupNames.Text = TL("Display Group &Names in the world.")
        chkDisplaySymbolInfo.Text = TL("Display &Symbol information on mouse over.")
        chkDisplayTooltips.Text = TL("Display &Tooltips.")
        ' The caption states the inverse of AutoSortPlateCylinders, matching how Initialize fills
        ' this checkbox.
        chkAutoSortPlateCylinders.Text = TL("Disable &auto-sort of plate cylinders.")

        ToolTip1.SetToolTip(chkGroupNames, _
            TL("Display group names in the world, or not."))
        ToolTip1.SetToolTip(chkDisplayTooltips, _
            TL("Display tooltips, or not."))
        ToolTip1.SetToolTip(chkDisplaySymbolInfo, _
            TL("Display symbol information when the mouse hoovers over a cylinder."))
        ToolTip1.SetToolTip(chkShowGrid, _
            TL("Display a grid in the world, or not."))
        ToolTip1.SetToolTip(chkAutoSortPlateCylinders, _
            TL("Disabling this option will turn off the automatic sorting of the cylinders on all the plates within the map."))

        '+++ Signals Option +++
        fraSignalOptions.Text = TL("Signal Options")

        chkDisplayNewSignals.Text = TL("Display New &Long/Short signals.")
        chkDisplayReinforcedSignals.Text = TL("Display Rein&forced signals.")
        chkDisplayInTradeSignals.Text = TL("Display &InTrade signals.")
        chkDisplayExitSignals.Text = TL("Display &Exit signals.")

        ToolTip1.SetToolTip(chkDisplayNewSignals, _
            TL("Display Long/Short signals in the world, or not."))
        ToolTip1.SetToolTip(chkDisplayReinforcedSignals, _
            TL("Display Reinforced signals in the world, or not."))
        ToolTip1.SetToolTip(chkDisplayInTradeSignals, _
            TL("Display In Trade signals in the world, or not."))
        ToolTip1.SetToolTip(chkDisplayExitSignals, _
            TL("Display Exit signals in the world, or not."))
        ' The number typed in this box is checked by ValidateForm, which requires 0 or more.
        ToolTip1.SetToolTip(txtNumBlinkSeconds, _
            TL("Enter for how many seconds new long/short signals blink in the world."))

    End Sub

End Class
