' Lets the user edit the map's display settings (opacity, lighting, colours, grid, labels,
' signals, background image, group spacing and sector limits) and see each change at once. Every
' handler follows the same path: ignore the event while mbInitializing is True, validate the
' input, set mbDirty, write the value into the shared goUserInterface settings (or goTransform for
' saturation), and then redraw. Settings that change the layout or world colours call
' goWorld.UpdateWorld(True) before goUserInterface.Render(); settings that only affect drawing go
' straight to Render. Each handler sends errors through the same modOTError filter-and-log block,
' so failures are logged rather than raised to the form.
#Region "Imports"
Imports System.Runtime.InteropServices
Imports VTUtility100.CUtility
Imports VTUtility100
Imports VTProcess100
Imports DravoNo

#End Region

#Region "frmEditMapProperties"

Partial Public Class frmEditMapProperties
    Inherits DravoNo.frmBase

#Region "Member Variables"

#End Region

#Region "Screen Variables"

#End Region

#Region "Screen Events"

    Private Sub hscBodyColorMultiplier_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles hscBodyColorMultiplier.Scroll
        ' Buffer for native stack text. It is passed to the exception filter, and LogError appends
        ' it to the managed stack trace.
        Dim gsSTACK_TRACE As String = String.Empty

        Try

            'Initializing, don't respond
            If mbInitializing = True Then
                ' Code that sets control values while mbInitializing is True raises these events
                ' too. Leaving here stops those loads from setting mbDirty or redrawing.
                Exit Sub
            End If

            ' Every handler sets mbDirty right before it writes a setting, so the flag is raised
            ' only for input that passed the checks above it.
            mbDirty = True

            ' UpdateTranslateColors runs both before and after the saturation change, with debug
            ' colours switched on in between. The same sequence is repeated in both roof handlers,
            ' so keep all three handlers in step when changing this order.
            Call UpdateTranslateColors()
            goUserInterface.DisplayDebugColors = True
            ' Both bars' values are always sent together, so moving either bar re-applies the
            ' other bar's current value as well.
            goTransform.SetSaturation(Me.hscBodyColorMultiplier.Value, Me.hscRoofColorMultiplier.Value)
            Call UpdateTranslateColors()
            ' The world is rebuilt before Render so the redraw uses the new colours rather than
            ' the ones cached from the last build.
            goWorld.UpdateWorld(True)
            goUserInterface.Render()

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), gsSTACK_TRACE)
            ' This runs only when FilterNativeException returns True. A When filter runs before
            ' the stack unwinds, which is what lets it read the exception pointers; any exception
            ' the filter rejects is not caught here and passes to the caller.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & gsSTACK_TRACE, True)
        End Try
    End Sub
    ''' <summary>
    ''' ValueChanged and Scroll both apply this setting. A drag raises Scroll and then ValueChanged,
    ''' so the work can run twice for one move.
    ''' </summary>
    Private Sub hscGroupOpaqueness_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles hscGroupOpaqueness.ValueChanged
        Dim gsSTACK_TRACE As String = String.Empty

        Try
            'Initializing, don't respond
            If mbInitializing = True Then
                Exit Sub
            End If

            mbDirty = True
            ' The bar's integer value becomes a fraction, for example 75 / 100.0F = 0.75. Dividing
            ' by a Single literal keeps the result floating-point instead of integer-divided.
            goUserInterface.GroupOpaqueness = (Me.hscGroupOpaqueness.Value / 100.0F)

            ' Group opacity is rebuilt through UpdateWorld, unlike control and floor opacity,
            ' which only redraw.
            goWorld.UpdateWorld(True)
            goUserInterface.Render()

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), gsSTACK_TRACE)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & gsSTACK_TRACE, True)
        End Try
    End Sub
    ''' <summary>
    ''' Inside Scroll the bar's Value has not yet taken e.NewValue, so this reads the previous
    ''' position; the ValueChanged handler that follows applies the new one.
    ''' </summary>
    Private Sub hscGroupOpaqueness_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles hscGroupOpaqueness.Scroll
        Dim gsSTACK_TRACE As String = String.Empty

        Try
            'Initializing, don't respond
            If mbInitializing = True Then
                Exit Sub
            End If

            mbDirty = True
            goUserInterface.GroupOpaqueness = (Me.hscGroupOpaqueness.Value / 100.0F)

            goWorld.UpdateWorld(True)
            goUserInterface.Render()

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), gsSTACK_TRACE)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & gsSTACK_TRACE, True)
        End Try
    End Sub

    Private Sub hscChartOpaqueness_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles hscChartOpaqueness.ValueChanged
        Dim gsSTACK_TRACE As String = String.Empty

        Try
            'Initializing, don't respond
            If mbInitializing = True Then
                Exit Sub
            End If

            mbDirty = True
            ' Same scaling as group opacity, for example 40 gives 0.4, and this setting also needs
            ' the world rebuilt.
            goUserInterface.ChartBookOpaqueness = (Me.hscChartOpaqueness.Value / 100.0F)

            goWorld.UpdateWorld(True)
            goUserInterface.Render()

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), gsSTACK_TRACE)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & gsSTACK_TRACE, True)
        End Try
    End Sub
    Private Sub hscChartOpaqueness_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles hscChartOpaqueness.Scroll
        Dim gsSTACK_TRACE As String = String.Empty

        Try
            'Initializing, don't respond
            If mbInitializing = True Then
                Exit Sub
            End If

            mbDirty = True
            goUserInterface.ChartBookOpaqueness = (Me.hscChartOpaqueness.Value / 100.0F)

            goWorld.UpdateWorld(True)
            goUserInterface.Render()

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), gsSTACK_TRACE)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & gsSTACK_TRACE, True)
        End Try
    End Sub

    ''' <summary>
    ''' Check box Click is not raised when code sets Checked, so the check boxes need no
    ''' mbInitializing guard. In WinForms, Checked already holds the new state when Click runs.
    ''' </summary>
    Private Sub chkShowGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowGrid.Click
        Dim gsSTACK_TRACE As String = String.Empty

        Try
            mbDirty = True

            ' Only Render is needed: the grid is a display flag, not part of the world layout.
            goUserInterface.DisplayWorldGrid = Me.chkShowGrid.Checked
            goUserInterface.Render()

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), gsSTACK_TRACE)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & gsSTACK_TRACE, True)
        End Try
    End Sub
    Private Sub chkGroupNames_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGroupNames.Click
        Dim gsSTACK_TRACE As String = String.Empty

        Try

            mbDirty = True

            goUserInterface.TextVisible = Me.chkGroupNames.Checked
            goUserInterface.Render()

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), gsSTACK_TRACE)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & gsSTACK_TRACE, True)
        End Try
    End Sub
    Private Sub chkDisplaySymbolInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDisplaySymbolInfo.Click
        Dim gsSTACK_TRACE As String = String.Empty

        Try

            mbDirty = True

            goUserInterface.MouseInfoEnabled = Me.chkDisplaySymbolInfo.Checked
            goUserInterface.Render()

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), gsSTACK_TRACE)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & gsSTACK_TRACE, True)
        End Try
    End Sub
    Private Sub chkAutoSortPlateCylinders_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoSortPlateCylinders.Click
        Dim gsSTACK_TRACE As String = String.Empty

        Try

            ' The setting always stores the opposite of the box. mbDirty and a redraw follow only
            ' when the box ends up unchecked, so checking the box changes the setting silently.
            goUserInterface.AutoSortPlateCylinders = Not Me.chkAutoSortPlateCylinders.Checked
            If Me.chkAutoSortPlateCylinders.Checked = False Then

                mbDirty = True

                goUserInterface.Render()
            End If


        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), gsSTACK_TRACE)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & gsSTACK_TRACE, True)
        End Try
    End Sub
    Private Sub chkDisplayTooltips_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDisplayTooltips.Click
        Dim gsSTACK_TRACE As String = String.Empty

        Try

            mbDirty = True

            goUserInterface.DisplayTooltips = Me.chkDisplayTooltips.Checked
            goUserInterface.Render()


        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), gsSTACK_TRACE)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & gsSTACK_TRACE, True)
        End Try
    End Sub


    Private Sub chkDisplayExitSignals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDisplayExitSignals.Click
        Dim gsSTACK_TRACE As String = String.Empty

        Try

            mbDirty = True

            goUserInterface.DisplayExitSignals = Me.chkDisplayExitSignals.Checked
            goUserInterface.Render()


        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), gsSTACK_TRACE)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & gsSTACK_TRACE, True)
        End Try
    End Sub
    Private Sub chkDisplayInTradeSignals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDisplayInTradeSignals.Click
        Dim gsSTACK_TRACE As String = String.Empty

        Try

            mbDirty = True

            goUserInterface.DisplayInTradeSignals = Me.chkDisplayInTradeSignals.Checked
            goUserInterface.Render()


        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), gsSTACK_TRACE)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & gsSTACK_TRACE, True)
        End Try
    End Sub
    Private Sub chkDisplayNewSignals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDisplayNewSignals.Click
        Dim gsSTACK_TRACE As String = String.Empty

        Try

            mbDirty = True

            goUserInterface.DisplayNewSignals = Me.chkDisplayNewSignals.Checked
            goUserInterface.Render()

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), gsSTACK_TRACE)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & gsSTACK_TRACE, True)
        End Try
    End Sub
    Private Sub chkDisplayReinforcedSignals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDisplayReinforcedSignals.Click
        Dim gsSTACK_TRACE As String = String.Empty

        Try

            mbDirty = True

            goUserInterface.DisplayReinforcedSignals = Me.chkDisplayReinforcedSignals.Checked
            goUserInterface.Render()

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), gsSTACK_TRACE)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & gsSTACK_TRACE, True)
        End Try
    End Sub


    ''' <summary>
    ''' Runs on every keystroke, so part-typed values are simply ignored until the text parses.
    ''' </summary>
    Private Sub txtNumBlinkSeconds_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNumBlinkSeconds.TextChanged
        Dim gsSTACK_TRACE As String = String.Empty

        Try
            'Initializing, don't respond
            If mbInitializing = True Then
                Exit Sub
            End If


            'If not numeric - exit
            If Not IsNumeric(Me.txtNumBlinkSeconds.Text) Then
                ' Empty text and text such as "-" fail IsNumeric and leave the setting as it was.
                Exit Sub
            End If

            'changes are only recorded when the value is numeric
            If CType(Me.txtNumBlinkSeconds.Text, Single) < 0.0F Then
                'cannot be less than 0
                Exit Sub
            End If


            mbDirty = True
            ' The text is tested as a Single but stored as an Integer, so fractions are rounded to
            ' the nearest even number: "2.5" gives 2, "3.5" gives 4, and "0.4" passes the check
            ' and stores 0.
            goUserInterface.NumBlinkSeconds = CType(Me.txtNumBlinkSeconds.Text, Integer)

            goUserInterface.Render()

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), gsSTACK_TRACE)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & gsSTACK_TRACE, True)
        End Try
    End Sub

    ''' <summary>
    ''' Same sequence as hscBodyColorMultiplier_Scroll. Both bars' values are read here because
    ''' SetSaturation takes the pair.
    ''' </summary>
    Private Sub hscRoofColorMultiplier_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles hscRoofColorMultiplier.ValueChanged
        Dim gsSTACK_TRACE As String = String.Empty

        Try

            'Initializing, don't respond
            If mbInitializing = True Then
                Exit Sub
            End If

            mbDirty = True

            Call UpdateTranslateColors()
            goUserInterface.DisplayDebugColors = True
            goTransform.SetSaturation(Me.hscBodyColorMultiplier.Value, Me.hscRoofColorMultiplier.Value)
            Call UpdateTranslateColors()
            goWorld.UpdateWorld(True)
            goUserInterface.Render()

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), gsSTACK_TRACE)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & gsSTACK_TRACE, True)
        End Try
    End Sub
    ''' <summary>
    ''' During Scroll, Me.hscRoofColorMultiplier.Value is still the previous position, as noted for
    ''' the spacing bars below.
    ''' </summary>
    Private Sub hscRoofColorMultiplier_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles hscRoofColorMultiplier.Scroll
        Dim gsSTACK_TRACE As String = String.Empty

        Try

            'Initializing, don't respond
            If mbInitializing = True Then
                Exit Sub
            End If

            mbDirty = True

            Call UpdateTranslateColors()
            goUserInterface.DisplayDebugColors = True
            goTransform.SetSaturation(Me.hscBodyColorMultiplier.Value, Me.hscRoofColorMultiplier.Value)
            Call UpdateTranslateColors()
            goWorld.UpdateWorld(True)
            goUserInterface.Render()

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), gsSTACK_TRACE)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & gsSTACK_TRACE, True)
        End Try
    End Sub

    ''' <summary>
    ''' Control opacity is drawing-only, so it skips UpdateWorld.
    ''' </summary>
    Private Sub hscControlOpaqueness_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles hscControlOpaqueness.ValueChanged
        Dim gsSTACK_TRACE As String = String.Empty

        Try
            'Initializing, don't respond
            If mbInitializing = True Then
                Exit Sub
            End If

            mbDirty = True

            ' For example, a value of 100 gives 1.0 and 0 gives 0.0.
            goUserInterface.Opaqueness = (Me.hscControlOpaqueness.Value / 100.0F)

            goUserInterface.Render()

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), gsSTACK_TRACE)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & gsSTACK_TRACE, True)
        End Try
    End Sub
    Private Sub hscControlOpaqueness_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles hscControlOpaqueness.Scroll
        Dim gsSTACK_TRACE As String = String.Empty

        Try
            'Initializing, don't respond
            If mbInitializing = True Then
                Exit Sub
            End If

            mbDirty = True

            goUserInterface.Opaqueness = (Me.hscControlOpaqueness.Value / 100.0F)

            goUserInterface.Render()

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), gsSTACK_TRACE)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & gsSTACK_TRACE, True)
        End Try
    End Sub

    Private Sub hscFloorOpaqueness_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles hscFloorOpaqueness.ValueChanged
        Dim gsSTACK_TRACE As String = String.Empty

        Try
            'Initializing, don't respond
            If mbInitializing = True Then
                Exit Sub
            End If

            mbDirty = True
            ' The floor maps to PlaneOpaqueness and, like control opacity, needs only a redraw.
            goUserInterface.PlaneOpaqueness = (Me.hscFloorOpaqueness.Value / 100.0F)

            goUserInterface.Render()

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), gsSTACK_TRACE)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & gsSTACK_TRACE, True)
        End Try
    End Sub
    Private Sub hscFloorOpaqueness_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles hscFloorOpaqueness.Scroll
        Dim gsSTACK_TRACE As String = String.Empty

        Try
            'Initializing, don't respond
            If mbInitializing = True Then
                Exit Sub
            End If

            mbDirty = True
            goUserInterface.PlaneOpaqueness = (Me.hscFloorOpaqueness.Value / 100.0F)

            goUserInterface.Render()

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), gsSTACK_TRACE)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & gsSTACK_TRACE, True)
        End Try
    End Sub


    ''' <summary>
    ''' The bar value becomes a grey colour: the same byte is used for all three colour channels.
    ''' </summary>
    Private Sub hscAmbientLight_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles hscAmbientLight.ValueChanged
        Dim gsSTACK_TRACE As String = String.Empty

        Try
            Dim sAmbient As String

            'Initializing, don't respond
            If mbInitializing = True Then
                Exit Sub
            End If

            ' The length test chooses "" or "0" so the hex text has two digits. For example, Value
            ' 10 gives Hex "A", length 1, so the result is "0A"; Value 200 gives "C8" unchanged.
            sAmbient = TIIf(Len(Hex(Me.hscAmbientLight.Value)) = 2, "", "0") & Hex(Me.hscAmbientLight.Value)
            ' With "0A" the string becomes "&H000A0A0A": a zero top byte followed by three equal
            ' bytes.
            sAmbient = "&H00" & sAmbient & sAmbient & sAmbient

            mbDirty = True
            ' Converting a string to Integer in VB accepts the "&H" prefix, so "&H000A0A0A"
            ' becomes 10*65536 + 10*256 + 10 = 657930.
            goUserInterface.D3DAmbientLight = CType(sAmbient, Integer)

            goUserInterface.Render()

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), gsSTACK_TRACE)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & gsSTACK_TRACE, True)
        End Try
    End Sub
    ''' <summary>
    ''' Same computation as the ValueChanged handler, but it reads Value, which during Scroll has
    ''' not yet moved to e.NewValue.
    ''' </summary>
    Private Sub hscAmbientLight_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles hscAmbientLight.Scroll
        Dim gsSTACK_TRACE As String = String.Empty

        Try
            Dim sAmbient As String

            'Initializing, don't respond
            If mbInitializing = True Then
                Exit Sub
            End If

            sAmbient = TIIf(Len(Hex(Me.hscAmbientLight.Value)) = 2, "", "0") & Hex(Me.hscAmbientLight.Value)
            sAmbient = "&H00" & sAmbient & sAmbient & sAmbient

            mbDirty = True
            goUserInterface.D3DAmbientLight = CType(sAmbient, Integer)

            goUserInterface.Render()


        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), gsSTACK_TRACE)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & gsSTACK_TRACE, True)
        End Try
    End Sub

    Private Sub cmdFloorColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFloorColor.Click
        Dim gsSTACK_TRACE As String = String.Empty

        Try
            Dim lColor As Integer
            Dim sColor As String
            Dim cColor As Color
            Dim lBlue As Byte
            Dim lGreen As Byte
            Dim lRed As Byte

            ' The plane colour comes back as separate red, green and blue bytes.
            goUserInterface.PlaneGetColor(lRed, lGreen, lBlue)

            ' The bytes are packed as blue, green, red from high to low. For example, red &H12,
            ' green &H34 and blue &H56 give "&H00563412", each byte padded to two hex digits the
            ' same way as the ambient light.
            sColor = "&H00" & TIIf(Len(Hex(lBlue)) = 2, "", "0") & Hex(lBlue) & TIIf(Len(Hex(lGreen)) = 2, "", "0") & Hex(lGreen) & TIIf(Len(Hex(lRed)) = 2, "", "0") & Hex(lRed)
            lColor = CType(sColor, Integer)
            ' The packed value goes through ReverseColor before Color.FromArgb builds the colour
            ' the picker starts from.
            cColor = Color.FromArgb(ReverseColor(lColor))

            ' Nothing changes unless PickColor returns True.
            If PickColor(cColor) = True Then
                mbDirty = True
                Me.lblFloorColor.BackColor = cColor
                ' Masking with &HFFFFFF drops the top byte, leaving the same blue-green-red layout
                ' built above.
                lColor = ReverseColor(cColor.ToArgb()) And &HFFFFFF
                ' The value is unpacked by division: with &H563412, \65536 gives &H56 (blue),
                ' (\256) Mod 256 gives &H34 (green), and Mod 256 gives &H12 (red).
                lBlue = (lColor \ 65536) Mod 256
                lGreen = (lColor \ 256) Mod 256
                lRed = (lColor \ 1) Mod 256

                goUserInterface.PlaneSetColor(lRed, lGreen, lBlue)
            End If


        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), gsSTACK_TRACE)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & gsSTACK_TRACE, True)
        End Try
    End Sub
    Private Sub cmdTextColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTextColor.Click
        Dim gsSTACK_TRACE As String = String.Empty

        Try
            ' The top byte of TextColor is cleared before conversion, so only the three colour
            ' bytes reach the picker.
            Dim cColor As Color = Color.FromArgb(ReverseColor(goUserInterface.TextColor And &HFFFFFF))
            If PickColor(cColor) = True Then
                mbDirty = True
                Me.lblTextColor.BackColor = cColor
                ' Or &HFF000000 sets the top byte to FF on the way back, whatever the picker
                ' returned there.
                goUserInterface.TextColor = ReverseColor(cColor.ToArgb()) Or &HFF000000
                goUserInterface.Render()
            End If


        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), gsSTACK_TRACE)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & gsSTACK_TRACE, True)
        End Try
    End Sub


    ''' <summary>
    ''' The colour buttons of the map's settings, each like cmdTextColor: the picked colour goes to
    ''' its setting and swatch, and the map is drawn again.
    ''' </summary>
    Private Sub cmdSettingColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBackgroundColor.Click, cmdControlColor.Click, cmdControlTextColor.Click, cmdGridColor.Click, cmdSectorBodyColor.Click, cmdSectorColor.Click, cmdSectorTextColor.Click
        Dim gsSTACK_TRACE As String = String.Empty

        Try
            ' Select Case True tests each case in order and runs only the first one where sender
            ' matches. Any other sender runs no case and falls through to Render.
            Select Case True
                Case sender Is Me.cmdBackgroundColor : PickSettingColor(goUserInterface.BackgroundColor, Me.lblBackgroundColor)
                Case sender Is Me.cmdControlColor : PickSettingColor(goUserInterface.ControlColor, Me.lblControlColor)
                Case sender Is Me.cmdControlTextColor : PickSettingColor(goUserInterface.ControlTextColor, Me.lblControlTextColor)
                Case sender Is Me.cmdGridColor : PickSettingColor(goUserInterface.GridColor, Me.lblGridColor)
                Case sender Is Me.cmdSectorBodyColor : PickSettingColor(goUserInterface.SectorBodyColor, Me.lblSectorBodyColor)
                Case sender Is Me.cmdSectorColor : PickSettingColor(goUserInterface.SectorColor, Me.lblSectorColor)
                Case sender Is Me.cmdSectorTextColor : PickSettingColor(goUserInterface.SectorTextColor, Me.lblSectorTextColor)
            End Select
            ' Render runs for every click, whether or not a colour was picked.
            goUserInterface.Render()

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), gsSTACK_TRACE)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & gsSTACK_TRACE, True)
        End Try
    End Sub
    ''' <summary>OpenFileDialog1 picks the background image, which the map shows from then on.</summary>
    Private Sub cmdBackgroundImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBackgroundImage.Click
        Dim gsSTACK_TRACE As String = String.Empty

        Try
            ' The dialog opens on the current image path, so a cancelled dialog leaves everything
            ' as it was.
            Me.OpenFileDialog1.FileName = goUserInterface.BackgroundImage
            If Me.OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                mbDirty = True
                goUserInterface.BackgroundImage = Me.OpenFileDialog1.FileName
                ' Choosing an image also switches the image on and selects the fixed layout
                ' option, whatever was selected before.
                goUserInterface.BackgroundImageEnabled = True
                Me.optBackgroundImageFixed.Checked = True
                ' The label shows only the file name; the tooltip carries the full path.
                Me.lblBackgroundImage.Text = System.IO.Path.GetFileName(goUserInterface.BackgroundImage)
                Me.ToolTip1.SetToolTip(Me.lblBackgroundImage, goUserInterface.BackgroundImage)
                goUserInterface.Render()
            End If

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), gsSTACK_TRACE)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & gsSTACK_TRACE, True)
        End Try
    End Sub
    ''' <summary>
    ''' The spacing of the groups changes the layout, so the world is laid out again. Inside Scroll
    ''' the bar's Value has not yet taken e.NewValue, so that is the value taken.
    ''' </summary>
    Private Sub hscGroupSpacing_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles hscGroupSpacingX.Scroll, hscGroupSpacingY.Scroll
        Dim gsSTACK_TRACE As String = String.Empty

        Try
            'Initializing, don't respond
            If mbInitializing = True Then
                Exit Sub
            End If

            mbDirty = True
            ' Any sender other than hscGroupSpacingX is treated as the Y bar; both bars are wired
            ' to this one handler.
            If sender Is Me.hscGroupSpacingX Then
                goUserInterface.GroupSpacingX = e.NewValue
            Else
                goUserInterface.GroupSpacingY = e.NewValue
            End If

            goWorld.UpdateWorld(True)
            goUserInterface.Render()

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), gsSTACK_TRACE)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & gsSTACK_TRACE, True)
        End Try
    End Sub
    Private Sub hscMaxRadius_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles hscMaxRadius.ValueChanged
        Dim gsSTACK_TRACE As String = String.Empty

        Try
            'Initializing, don't respond
            If mbInitializing = True Then
                Exit Sub
            End If

            mbDirty = True
            ' The bar's raw value is stored as the radius, with no scaling, and the world is
            ' rebuilt because the radius changes the layout.
            goUserInterface.MaxRadius = Me.hscMaxRadius.Value

            goWorld.UpdateWorld(True)
            goUserInterface.Render()

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), gsSTACK_TRACE)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & gsSTACK_TRACE, True)
        End Try
    End Sub
    ''' <summary>The limits of the sectors' rows and columns, taken only when they are a number of 1 or more.</summary>
    Private Sub txtMaxRowsColumns_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMaxRows.TextChanged, txtMaxColumns.TextChanged
        Dim gsSTACK_TRACE As String = String.Empty

        Try
            ' The sender is cast to a TextBox so one handler serves both the rows box and the
            ' columns box.
            Dim txtLimit As System.Windows.Forms.TextBox = CType(sender, System.Windows.Forms.TextBox)
            'Initializing, don't respond
            If mbInitializing = True Then
                Exit Sub
            End If

            'If not numeric - exit
            If Not IsNumeric(txtLimit.Text) Then
                ' Empty or part-typed text leaves the current limit in place.
                Exit Sub
            End If

            'changes are only recorded when the value is numeric
            If CType(txtLimit.Text, Single) < 1.0F Then
                'cannot be less than 1
                Exit Sub
            End If

            mbDirty = True
            If txtLimit Is Me.txtMaxRows Then
                ' As with the blink seconds, the text is checked as a Single and then rounded when
                ' stored: "1.5" stores 2. A number too large for Integer passes the checks and
                ' raises OverflowException here, which goes to the same filter.
                goUserInterface.SectorMaxRows = CType(txtLimit.Text, Integer)
            Else
                goUserInterface.SectorMaxCols = CType(txtLimit.Text, Integer)
            End If

            ' A new row or column limit changes the sector layout, so the world is rebuilt before
            ' the redraw.
            goWorld.UpdateWorld(True)
            goUserInterface.Render()

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), gsSTACK_TRACE)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & gsSTACK_TRACE, True)
        End Try
    End Sub

#End Region

End Class

#End Region
