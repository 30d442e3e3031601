' Dialog for creating or editing an alert: it picks a signal, pattern or indicator alert for a
' single symbol, a named group or all symbols, and collects what should happen when the alert
' fires. A caller runs one of the Initialize overloads, and may follow with InitRegularAlert or
' InitTrendlineAlert. When the dialog closes with OK, the caller reads the result through
' GetValues. The mbMap and mbGroup flags combine with the alert-type option buttons to decide
' mnRTField, while the change handlers keep mnSignalType and mnSignalDirection in step with the
' signal checkboxes and direction radios. User defaults round-trip through the ALERTS section of
' an INI store kept with the brokerage database. Each handler's Try lets FilterNativeException
' fill sNativeInfo, and only exceptions that filter accepts are logged with the native stack
' appended.
Option Strict Off
Option Explicit On
Imports EvveRen
Imports DravoNo
Imports VTUtility100
Imports VTVBA100
Imports VTPatternEngine100
Imports System.IO
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports DravoNo.modLocalize

Friend Class frmEditAlert
    Inherits DravoNo.frmBase

    ''' <summary>
    ''' Key names inside the ALERTS INI section, shared by LoadUserDefaults (read with defaults) and
    ''' SaveUserDefaults (write), so both sides must use the same constant for a setting to
    ''' round-trip.
    ''' </summary>
    Private Const INI_SECT_ALERTS As String = "ALERTS"
    Private Const INI_ITEM_RTFIELD As String = "RTField"
    Private Const INI_ITEM_DIRECTION_BELOW As String = "DirectionBelow"
    Private Const INI_ITEM_PLAY_SOUND As String = "Play Sound"
    Private Const INI_ITEM_PLAY_TIMES As String = "PlayTimes"
    Private Const INI_ITEM_MESSAGE_BOX As String = "Message Box"
    Private Const INI_ITEM_SHOWALERTLIST As String = "Show Alert List"
    Private Const INI_ITEM_WAV_FILE As String = "WAV File"
    Private Const INI_ITEM_GTC As String = "GTC"
    Private Const INI_ITEM_SIG_TYPE As String = "SignalType"
    Private Const INI_ITEM_SIG_DIRECTION As String = "SignalDirection"
    Private Const INI_ITEM_SIG_ACTIVE As String = "SignalAlwaysActive"
    Private Const INI_ITEM_PATTERNS As String = "Patterns"
    Private Const INI_ITEM_TIMEOUT As String = "Timeout"
    Private Const INI_ITEM_SHOW_CHART As String = "ShowChart"
    Private Const INI_ITEM_LONG_INDICATOR As String = "LongIndicator"
    Private Const INI_ITEM_SHORT_INDICATOR As String = "ShortIndicator"
    Private Const INI_ITEM_STRATEGY As String = "Strategy"

    ''' <summary>
    ''' Created in code rather than by the designer, so Load has to position it by hand; it takes
    ''' over the direction list's place when a signal or pattern type hides the value fields.
    ''' </summary>
    Private WithEvents ctlCmbPC As New VTBrokerageEngine100.ctlCmbPC
    ''' <summary>
    ''' Alert ID written back by GetValues; it stays -1 for a new alert and only InitData replaces
    ''' it with the ID of the alert being edited.
    ''' </summary>
    Private mnID As Integer
    ''' <summary>
    ''' The alert type that GetValues stores, always one of nine values: signal, pattern or
    ''' indicator, each in a single-symbol, Map (all symbols) or Group variant chosen from mbMap and
    ''' mbGroup.
    ''' </summary>
    Private mnRTField As IAlertManager.enuAlertType
    ''' <summary>
    ''' Trendline geometry is only filled by InitTrendlineAlert or InitData, and GetValues uses it
    ''' only while mbTrendline is True (the prices are copied either way).
    ''' </summary>
    Private mbTrendline As Boolean
    Private mdX1 As Date
    Private mfY1 As Single
    Private mdX2 As Date
    Private mfY2 As Single
    Private mnTrendlinePeriodicity As enuPeriodicity
    Private mnTrendlineCompression As Short
    Private mdTrendlineCreateDate As Date
    Private msSymbol As String
    Private msGroup As String
    ''' <summary>
    ''' Parallel arrays: entry j of manPeriods pairs with entry j of manCompressions when
    ''' SetPCForSignalField builds the periodicity choices, so manCompressions must be at least as
    ''' long as manPeriods.
    ''' </summary>
    Private manPeriods() As enuPeriodicity
    Private manCompressions() As Short
    Private moOTUtility As IOTUtility
    ''' <summary>
    ''' Pattern grid source with Enabled, Pattern and ShortName columns; ShortName is the value
    ''' persisted in alerts and INI, Pattern is only shown.
    ''' </summary>
    Private mdtPatterns As DataTable
    Private mdvPatterns As DataView
    ''' <summary>
    ''' Mode flags set by Initialize; at most one is True. mbMap means all symbols, mbGroup means
    ''' msGroup names the target, neither means msSymbol.
    ''' </summary>
    Private mbMap As Boolean
    Private mbGroup As Boolean

    ''' <summary>
    ''' False until Load completes and briefly cleared while code changes the WAV selection, so the
    ''' selection handler does not play a sample during setup.
    ''' </summary>
    Private mbLoaded As Boolean

    ''' <summary>
    ''' Index-parallel to lstRTField items: item i in the list is the alert type at position i here.
    ''' </summary>
    Private mcolRTFields As ArrayList
    Private mbAlwaysActive As Boolean
    ''' <summary>
    ''' Bit set of enuSignalEvents flags rebuilt from the five signal checkboxes by
    ''' SignalTypeChecked.
    ''' </summary>
    Private mnSignalType As Integer    'long-short etc
    Private mnSignalDirection As enuSignalAlertDirections   'both, long, or short

    Friend Sub New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub InitializeNSComponents()
        ' Sizes the code-created periodicity/compression combo from the placeholder label laid out
        ' in the designer.
        ctlCmbPC.SetControlSize(lblctlCmbPC)
    End Sub

    Protected Overrides Sub TranslateForm()
        Me.Text = TL("Edit Alert")
        lblItem.Text = TL("Item")
        lblDirection.Text = TL("Direction")
        lblValue.Text = TL("Value")
        chkPlaySound.Text = TL("Play Sound")
        chkMsgBox.Text = TL("Show Message Box with Symbol")
        chkAlertList.Text = TL("Show Alert List")
        optDay.Text = TL("Day")
        optGTC.Text = TL("GTC")
        cmdSetDefaults.Text = TL("Set &Defaults")
        cmdCancel.Text = TL("&Cancel")
        cmdSave.Text = TL("&Save")
        chkAlwaysActive.Text = TL("Always Active")
        chkSignalEntry.Text = TL("Entry")
        chkSignalPending.Text = TL("Pending")
        chkSignalExit.Text = TL("Exit")
        chkSignalPendingExit.Text = TL("Pending Exit")
        chkSignalReinforced.Text = TL("Reinforced")
        optBoth.Text = TL("Both")
        optLong.Text = TL("Long")
        optShort.Text = TL("Short")
        fraActions.Text = TL("Actions")
        fraSignalDirection.Text = TL("Signal Alert Direction")
        fraSignalTypes.Text = TL("Signal Alert")
        ToolTip1.SetToolTip(chkAlwaysActive, TL("New signal alert will be always active"))
    End Sub

    ''' <summary>
    ''' Restores the saved window position and then rearranges the layout: the combo first sits
    ''' exactly over lstDirection and is then right-aligned with Save, Set Defaults moves out of the
    ''' Actions frame onto the Save row, and the frame shrinks to end 15 pixels below chkShowChart.
    ''' </summary>
    Private Sub frmEditAlert_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '
        ' Init the form
        '
        Dim sNativeInfo As String = String.Empty
        Try
            Dim oINI As CIni
            oINI = New CIni(CDBUtils.BrokerageDBPath(), "INI")

            'Position the ctlCmbPC control
            ctlCmbPC.Left = lstDirection.Left
            ctlCmbPC.Top = lstDirection.Top
            ctlCmbPC.Width = lstDirection.Width
            ctlCmbPC.Height = lstDirection.Height

            oINI.RestoreFormPosition(Me, DesktopLocation, Size)
            oINI.Dispose()

            ' The alert-list action is hidden; its check state is still read and written as bit 4
            ' of AlertType.
            chkAlertList.Visible = False
            fraActions.Controls.Remove(Me.cmdSetDefaults)
            Me.Controls.Add(Me.cmdSetDefaults)
            Me.cmdSetDefaults.Top = Me.cmdSave.Top
            Me.fraActions.Height = Me.chkShowChart.Bottom + 15
            Me.ctlCmbPC.Left = Me.cmdSave.Right - Me.ctlCmbPC.Width

            ' Set last so that WAV selections made by Initialize earlier do not trigger a sound
            ' preview.
            mbLoaded = True
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Plays a preview by reusing the Test button handler, which builds the file path from the
    ''' visible list text.
    ''' </summary>
    Private Sub lstWAVFile_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstWAVFile.SelectedIndexChanged
        '
        ' Play a sound sample when sound selection is changed.
        '
        Dim sNativeInfo As String = String.Empty
        Try
            ' Skips the preview while the form is being filled or while cmdBrowseWAV_Click changes
            ' the selection in code.
            If Not mbLoaded Then Exit Sub
            cmdTestWAV_Click(Nothing, Nothing)
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub frmEditAlert_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        '
        ' Save the position of the form
        '
        Dim sNativeInfo As String = String.Empty
        Try
            Dim oINI As CIni
            oINI = New CIni(CDBUtils.BrokerageDBPath(), "INI")
            ' Position is saved on every close, OK or Cancel, and restored in Load from the same
            ' store.
            oINI.SaveFormPosition(Me)
            oINI.Dispose()
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub chkPlaySound_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPlaySound.CheckedChanged
        '
        ' Enable/disable related controls
        '
        Dim sNativeInfo As String = String.Empty
        Try
            ' Repeat count controls only make sense with sound on; ValidateData likewise checks
            ' the count only when both Play Sound and Repeat are ticked.
            chkRepeat.Enabled = chkPlaySound.Checked
            txtRepeatTimes.Enabled = chkPlaySound.Checked
            lblTimes.Enabled = chkPlaySound.Checked
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub chkMsgBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMsgBox.CheckedChanged
        '
        ' Enable/disable related controls
        '
        Dim sNativeInfo As String = String.Empty
        Try
            ' Auto-close applies only to the message box; ValidateData checks the timeout only
            ' when both boxes are ticked.
            chkAutoClose.Enabled = chkMsgBox.Checked
            txtTimeout.Enabled = chkMsgBox.Checked
            lblSeconds.Enabled = chkMsgBox.Checked
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the frame that matches the chosen alert type and recomputes mnRTField from that choice
    ''' and the mode flags; for example, with mbGroup True and Pattern chosen, mnRTField becomes
    ''' PatternAlertGroup.
    ''' </summary>
    Private Sub optAlertType_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optIndicator.CheckedChanged, optPattern.CheckedChanged, optSignal.CheckedChanged
        'handles all optAlertType CheckedChanged events
        '
        ' Enable/disable panel/field when one of the "Alert Type" radio options are selected
        '
        Dim sNativeInfo As String = String.Empty
        Try
            ' Only one of the three option buttons is checked at a time, so exactly one frame
            ' stays visible.
            fraSignalTypes.Visible = optSignal.Checked
            fraPatternAlert.Visible = optPattern.Checked
            fraIndicatorAlert.Visible = optIndicator.Checked

            If optSignal.Checked Then
                If mbMap Then
                    mnRTField = IAlertManager.enuAlertType.EnterExitSignalMap 'init the mnRTField chosen by user
                ElseIf mbGroup Then
                    mnRTField = IAlertManager.enuAlertType.EnterExitSignalGroup
                Else
                    mnRTField = IAlertManager.enuAlertType.EnterExitSignal
                End If
                ' Rebuilds mnSignalType from the current checkboxes so that switching back to
                ' Signal picks up their state.
                SignalTypeChecked(Nothing, Nothing)
            ElseIf optPattern.Checked Then
                ' Pattern and indicator frames are moved into the signal frame's slot so that
                ' whichever is visible occupies the same spot.
                fraPatternAlert.Left = fraSignalTypes.Left
                If mbMap Then
                    mnRTField = IAlertManager.enuAlertType.PatternAlertMap 'init the mnRTField chosen by user
                ElseIf mbGroup Then
                    mnRTField = IAlertManager.enuAlertType.PatternAlertGroup
                Else
                    mnRTField = IAlertManager.enuAlertType.PatternAlert
                End If
            ElseIf optIndicator.Checked Then
                fraIndicatorAlert.Left = fraSignalTypes.Left
                If mbMap Then
                    mnRTField = IAlertManager.enuAlertType.IndicatorAlertMap
                ElseIf mbGroup Then
                    mnRTField = IAlertManager.enuAlertType.IndicatorAlertGroup
                Else
                    mnRTField = IAlertManager.enuAlertType.IndicatorAlert
                End If
            End If
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Writes to the DataTable rather than the grid; the grid is bound through mdvPatterns and
    ''' shows the change.
    ''' </summary>
    Private Sub cmdSelectAllPatterns_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectAllPatterns.Click
        '
        ' Select all patterns in the Patterns grid
        '
        Dim sNativeInfo As String = String.Empty
        Try
            Dim nRow As Integer

            For nRow = 0 To mdtPatterns.Rows.Count - 1
                mdtPatterns.Rows(nRow)("Enabled") = True
            Next nRow
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub cmdClearAllPatterns_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClearAllPatterns.Click
        '
        ' Deselect all patterns in the Patterns grid
        '
        Dim sNativeInfo As String = String.Empty
        Try
            Dim nRow As Integer

            For nRow = 0 To mdtPatterns.Rows.Count - 1
                mdtPatterns.Rows(nRow)("Enabled") = False
            Next nRow
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the direction/value inputs only for types that need a threshold, and swaps in the
    ''' periodicity combo for signal and pattern types. For example, PatternAlert hides the value
    ''' fields and shows ctlCmbPC, while PatternAlertMap also hides the symbol entry because it
    ''' applies to all symbols.
    ''' </summary>
    Private Sub lstRTField_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstRTField.SelectedValueChanged
        '
        ' If the RTField requires a value, let the user enter it
        '
        Dim sNativeInfo As String = String.Empty
        Try
            ' Runs while the list is being filled or cleared, so an empty selection or a
            ' not-yet-built mcolRTFields is ignored.
            If lstRTField.SelectedIndex = -1 Then Exit Sub

            If mcolRTFields Is Nothing Then Exit Sub

            Dim bShowValue As Boolean
            Dim nRTField As IAlertManager.enuAlertType = mcolRTFields.Item(lstRTField.SelectedIndex)
            bShowValue = Not CheckRTFieldForSignalAndPattern(nRTField, False)

            lstDirection.Visible = bShowValue
            lblDirection.Visible = bShowValue
            txtValue.Visible = bShowValue
            lblValue.Visible = bShowValue

            ' In Map or Group mode the symbol is shown as a fixed label instead of the text box.
            If mbMap OrElse mbGroup Then
                lblSymbol.Visible = Not CheckRTFieldForSignalAndPattern(nRTField, True)
            Else
                txtSymbol.Visible = Not CheckRTFieldForSignalAndPattern(nRTField, True)
                lblSymbol.Visible = False
            End If

            If Not bShowValue Then
                ' Rebuilds the combo before showing it so it lists the caller's periodicities with
                ' the current choice kept.
                SetPCForSignalField()
            End If

            ctlCmbPC.Visible = Not bShowValue
            SignalRelatedControls(nRTField)
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Signal-type and direction frames are enabled only for single-symbol and Map signal alerts;
    ''' Always Active shows only for a single-symbol signal alert.
    ''' </summary>
    Private Sub SignalRelatedControls(ByVal nRTField As IAlertManager.enuAlertType)
        If nRTField = IAlertManager.enuAlertType.EnterExitSignal OrElse nRTField = IAlertManager.enuAlertType.EnterExitSignalMap Then
            SignalControls(True)
        Else
            SignalControls(False)
        End If

        chkAlwaysActive.Visible = (nRTField = IAlertManager.enuAlertType.EnterExitSignal)
    End Sub

    ''' <summary>
    ''' Rebuilds the periodicity/compression list from the caller's arrays while keeping the current
    ''' selection: the selection is captured before ResetCollection and passed back to Init
    ''' afterwards.
    ''' </summary>
    Private Sub SetPCForSignalField()
        Dim j As Integer
        Dim oPeriod As CPeriod
        Dim esignalPeriod As enuPeriodicity
        Dim esignalcomp As Integer
        esignalPeriod = ctlCmbPC.Periodicity
        esignalcomp = ctlCmbPC.Compression

        ctlCmbPC.ResetCollection()

        For j = 0 To (manPeriods.Length - 1)
            oPeriod = New CPeriod(manPeriods(j), manCompressions(j))
            ctlCmbPC.AddPeriodicityCompression(oPeriod)
        Next j
        ' Read-only list with long names and an "all" entry; these options are set before Init so
        ' they apply to the rebuilt list.
        ctlCmbPC.Editable = False
        ctlCmbPC.Short = False
        ctlCmbPC.ShowAll = True

        ctlCmbPC.Init(esignalPeriod, esignalcomp)
    End Sub

    Private Sub cmdSetDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSetDefaults.Click
        '
        ' Save user default
        '
        Dim sNativeInfo As String = String.Empty
        Try
            ' Validation runs first so that SaveUserDefaults' integer conversions see only text
            ' ValidateData has accepted.
            If Not ValidateData() Then Exit Sub
            SaveUserDefaults()
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        '
        ' Close the form Canceling changes
        '
        Dim sNativeInfo As String = String.Empty
        Try
            DialogResult = Windows.Forms.DialogResult.Cancel
            Close()
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        '
        ' Close the form
        '
        Dim sNativeInfo As String = String.Empty
        Try
            ' On a validation failure ValidateData has already told the user why, and the dialog
            ' stays open for correction.
            If ValidateData() Then
                DialogResult = Windows.Forms.DialogResult.OK
                Close()
            End If
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a sound picked in frmAlertSounds to the list, or selects it if already present
    ''' (compared case-insensitively), without playing a preview.
    ''' </summary>
    Private Sub cmdBrowseWAV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseWAV.Click
        '
        ' Browse additional wav files
        '
        Dim sNativeInfo As String = String.Empty
        Try
            Dim oForm As frmAlertSounds
            Dim sValue As String
            Dim nItem As Integer

            oForm = New frmAlertSounds
            sValue = ""
            oForm.Initialize()
            If oForm.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
            oForm.GetValue(sValue)
            If sValue.Length = 0 Then Exit Sub

            'See if the path is already in the list
            For nItem = 0 To lstWAVFile.Items.Count - 1
                If StrComp(lstWAVFile.Items(nItem), sValue, vbTextCompare) = 0 Then
                    'Set selection and quit
                    mbLoaded = False
                    lstWAVFile.SelectedIndex = nItem
                    mbLoaded = True
                    Exit Sub
                End If
            Next nItem
            'Not in the list yet: add it and select it
            mbLoaded = False
            ' Items.Add returns the new item's index, which is selected immediately.
            lstWAVFile.SelectedIndex = lstWAVFile.Items.Add(sValue)
            mbLoaded = True
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub cmdTestWAV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTestWAV.Click
        '
        ' Play the WAV file
        '
        Dim sNativeInfo As String = String.Empty
        Try
            ' List entries hold file names without extension under the application's WAV folder,
            ' so the path and ".wav" are rebuilt here; for example, entry "chime" plays
            ' WAV\chime.wav.
            CUtility.PlaySound(AppPath() & "\WAV\" & lstWAVFile.Text & ".wav")
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub cmdShortFormula_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdShortFormula.Click
        '
        ' Launch the Formula Builder for short alert condition
        '
        Dim sNativeInfo As String = String.Empty
        Try
            EditCondition(False)
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    Private Sub cmdLongFormula_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLongFormula.Click
        '
        ' Launch the Formula Builder for long alert condition
        '
        Dim sNativeInfo As String = String.Empty
        Try
            EditCondition(True)
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Set-up for a new alert: a non-empty group selects Group mode, an empty symbol with no group
    ''' selects Map mode, otherwise the alert is for sSymbol. For example, sSymbol "" and sGroup ""
    ''' give mbMap True. Defaults then come from the INI.
    ''' </summary>
    Friend Sub Initialize(ByVal sSymbol As String, ByVal sGroup As String, ByVal anPeriods() As enuPeriodicity, ByVal anCompressions() As Short, ByVal oOTUtility As IOTUtility)
        '
        ' Initialize the form
        '
        msSymbol = sSymbol
        msGroup = sGroup
        manPeriods = anPeriods
        manCompressions = anCompressions
        moOTUtility = oOTUtility

        If msGroup.Length > 0 OrElse msSymbol.Length = 0 Then
            If msGroup.Length = 0 Then
                mbMap = True
            Else
                mbGroup = True
            End If
        End If

        ' The order matters: the pattern rows must exist before LoadUserDefaults ticks saved
        ' patterns, and the combo boxes must be filled before defaults select items in them.
        mnID = -1
        DisplayPatterns()
        InitializeComboBoxes()
        LoadUserDefaults()

    End Sub

    ''' <summary>
    ''' Set-up for editing an existing alert: the mode comes from the alert's RTField, where a Group
    ''' type takes the group name from the alert's Symbol and a single-symbol type takes it as
    ''' msSymbol.
    ''' </summary>
    Friend Sub Initialize(ByVal oAlert As CVTAlert, ByVal anPeriods() As enuPeriodicity, ByVal anCompressions() As Short, ByVal oOTUtility As IOTUtility)
        '
        ' Initialize the form
        '
        If oAlert.RTField = IAlertManager.enuAlertType.EnterExitSignalMap OrElse oAlert.RTField = IAlertManager.enuAlertType.PatternAlertMap OrElse oAlert.RTField = IAlertManager.enuAlertType.IndicatorAlertMap Then
            mbMap = True
        ElseIf oAlert.RTField = IAlertManager.enuAlertType.EnterExitSignalGroup OrElse oAlert.RTField = IAlertManager.enuAlertType.PatternAlertGroup OrElse oAlert.RTField = IAlertManager.enuAlertType.IndicatorAlertGroup Then
            mbGroup = True
            msGroup = oAlert.Symbol
        Else
            msSymbol = oAlert.Symbol
        End If
        manPeriods = anPeriods
        manCompressions = anCompressions
        moOTUtility = oOTUtility

        ' Reset here and then overwritten by InitData with the alert's own ID.
        mnID = -1
        DisplayPatterns()
        InitializeComboBoxes()
        InitData(oAlert)

    End Sub

    ''' <summary>
    ''' Rebuilds the pattern table and its sorted view from the pattern manager's enabled patterns,
    ''' with every row unticked; InitData or SetDataOnForm ticks rows later by ShortName.
    ''' </summary>
    Private Sub DisplayPatterns()
        Dim tChartPatterns() As CPatternSettings
        Dim nItem As Integer
        Dim dtTemp As DataTable
        Dim dvTemp As DataView
        dtTemp = mdtPatterns
        dvTemp = mdvPatterns
        mdtPatterns = New DataTable
        mdvPatterns = New DataView(mdtPatterns)
        mdtPatterns.Columns.Add("Enabled", System.Type.GetType("System.Boolean"))
        mdtPatterns.Columns.Add("Pattern", System.Type.GetType("System.String"))
        mdtPatterns.Columns.Add("ShortName", System.Type.GetType("System.String"))
        ' ShortName stays in the table for matching and saving but is hidden in the grid; Pattern
        ' is read-only so only the Enabled column can be edited.
        tdbPatterns.Splits(0).DisplayColumns("Pattern").Locked = True
        tdbPatterns.Splits(0).DisplayColumns("ShortName").Visible = False
        tdbPatterns.Splits(0).DisplayColumns("ShortName").Width = 0

        '
        ' Populate pattern grid whether the alert type panel is visible or not
        '
        mdtPatterns.BeginLoadData()

        tChartPatterns = goPatternMgr.GetEnabledPatternInfo()
        If Not tChartPatterns Is Nothing Then
            For nItem = 0 To tChartPatterns.Length - 1
                mdtPatterns.Rows.Add(New Object() {False, tChartPatterns(nItem).Pattern.Name, tChartPatterns(nItem).Pattern.ShortName})
            Next
        End If

        mdtPatterns.EndLoadData()

        ' The view sorts by display name and the grid's own sorting is off, so the row order stays
        ' the one set by the view.
        mdvPatterns.Sort = "Pattern" & " " & "ASC"
        tdbPatterns.AllowSort = False
        tdbPatterns.SetDataBinding(mdvPatterns, "", True)

    End Sub

    ''' <summary>
    ''' Copies an existing alert into the fields and controls; a Nothing alert leaves the form
    ''' unchanged.
    ''' </summary>
    Friend Sub InitData(ByVal oAlert As IAlert)
        Dim j As Integer
        Dim nType As Integer
        Dim oFile As System.IO.FileInfo
        '
        ' Populate form controls based on the passed alert
        '
        If oAlert Is Nothing Then Exit Sub

        mnID = oAlert.AlertID
        mnRTField = oAlert.RTField
        mbTrendline = oAlert.Trendline
        mnTrendlinePeriodicity = oAlert.Periodicity
        mnTrendlineCompression = oAlert.Compression
        mdX1 = oAlert.TrendlineDate1
        mdX2 = oAlert.TrendlineDate2
        mfY1 = oAlert.TrendlinePrice1
        mfY2 = oAlert.TrendlinePrice2
        mdTrendlineCreateDate = oAlert.DateCreated

        ' Signal settings go in before the option buttons, because checking an option raises
        ' optAlertType_CheckedChanged, which recomputes mnRTField from the option and the mode
        ' flags Initialize already set.
        chkAlwaysActive.Checked = oAlert.AlertAlwaysActive
        mnSignalDirection = oAlert.AlertSignalDirection
        mnSignalType = oAlert.AlertSignalType
        SetSignalAlertDirection()
        SetSignalAlertType(mnSignalType)
        optSignal.Checked = (mnRTField = IAlertManager.enuAlertType.EnterExitSignal OrElse mnRTField = IAlertManager.enuAlertType.EnterExitSignalMap OrElse mnRTField = IAlertManager.enuAlertType.EnterExitSignalGroup)
        optPattern.Checked = (mnRTField = IAlertManager.enuAlertType.PatternAlert OrElse mnRTField = IAlertManager.enuAlertType.PatternAlertMap OrElse mnRTField = IAlertManager.enuAlertType.PatternAlertGroup)
        optIndicator.Checked = (mnRTField = IAlertManager.enuAlertType.IndicatorAlert OrElse mnRTField = IAlertManager.enuAlertType.IndicatorAlertMap OrElse mnRTField = IAlertManager.enuAlertType.IndicatorAlertGroup)

        txtLongIndicator.Text = oAlert.LongIndicator
        txtShortIndicator.Text = oAlert.ShortIndicator
        chkShowChart.Checked = oAlert.ShowChart
        txtRepeatTimes.Text = oAlert.PlayTimes.ToString()
        ' The repeat box is ticked only for counts above one, and auto-close only for a positive
        ' timeout, matching how SaveUserDefaults and SetDataOnForm encode the unticked state.
        chkRepeat.Checked = oAlert.PlayTimes > 1
        chkAutoClose.Checked = oAlert.Timeout > 0
        txtTimeout.Text = oAlert.Timeout.ToString

        '
        ' See if WAV file still exists and set it in the combo box
        '
        oFile = New System.IO.FileInfo((AppPath() & "\WAV\").Trim & oAlert.WAVPath & ".wav")
        If oFile.Exists Then
            For j = 0 To lstWAVFile.Items.Count - 1
                If StrComp(lstWAVFile.Items(j), oAlert.WAVPath, CompareMethod.Text) = 0 Then
                    lstWAVFile.SelectedIndex = j
                End If
            Next j
        End If

        '
        ' Init patterns
        '
        If Not oAlert.AlertPatterns Is Nothing Then 'patterns grid filled in display patterns
            For j = 0 To mdtPatterns.Rows.Count - 1
                If oAlert.AlertPatterns.Contains(CStr(mdtPatterns.Rows(j)("ShortName"))) Then
                    mdtPatterns.Rows(j).Item("Enabled") = True
                End If
            Next j
        End If

        For j = 0 To lstStrategies.Items.Count - 1
            ' Strategy names are matched case-sensitively, unlike WAV names; a name that is no
            ' longer in the list leaves All Strategies selected.
            If StrComp(lstStrategies.Items(j).ToString, oAlert.Strategy, CompareMethod.Binary) = 0 Then
                lstStrategies.SelectedIndex = j
            End If
        Next j
        txtSymbol.Text = goGlobals.DisplaySymbol(oAlert.Symbol)
        optDay.Checked = Not oAlert.GTC
        optGTC.Checked = oAlert.GTC
        ' Index 0 is "At or Below" and index 1 is "At or Above", the order InitializeComboBoxes
        ' adds them.
        lstDirection.SelectedIndex = IIf(oAlert.DirectionBelow, 0, 1)
        ' Trendline alerts show the word Trendline and lock the value, since their level comes
        ' from the stored line.
        txtValue.Text = IIf(mbTrendline, "Trendline", oAlert.Limit)
        txtValue.Enabled = Not mbTrendline
        ' AlertType packs the three actions as bits: 1 for sound, 2 for message box, 4 for alert
        ' list. For example, 5 ticks Play Sound (5 Mod 2 = 1), leaves Message Box clear ((5 \ 2)
        ' Mod 2 = 0) and ticks Alert List ((5 \ 4) Mod 2 = 1).
        nType = oAlert.AlertType
        chkPlaySound.CheckState = nType Mod 2
        chkMsgBox.CheckState = (nType \ 2) Mod 2
        chkAlertList.CheckState = (nType \ 4) Mod 2

        ctlCmbPC.PeriodicityCompression(oAlert.Periodicity, oAlert.Compression)

    End Sub

    ''' <summary>
    ''' Fills in a plain price alert; the all-symbols marker leaves the symbol box untouched, and a
    ''' non-positive price leaves the value empty.
    ''' </summary>
    Friend Sub InitRegularAlert(ByVal sSymbol As String, ByVal fPrice As Single)
        '
        ' Initialize a form for a regular non-trendline alert
        '

        mnID = -1 '//Invalid value, use default
        mbTrendline = False
        If StrComp(sSymbol, CAlertUtil.AllSymbols, CompareMethod.Text) <> 0 Then
            txtSymbol.Text = goGlobals.DisplaySymbol(sSymbol)
        End If

        If fPrice > 0 Then
            txtValue.Text = Format(fPrice)
            ' Pre-selects the value so typing replaces it.
            txtValue.SelectionStart = 0
            txtValue.SelectionLength = 10
        Else
            txtValue.Text = ""
        End If

        ' Trendline fields are cleared so GetValues does not carry values from an earlier
        ' trendline into a regular alert.
        mdX1 = Nothing    '//trendline point
        mfY1 = 0
        mdX2 = Nothing    '//trendline point
        mfY2 = 0
        mnTrendlinePeriodicity = enuPeriodicity.None  '//trendline periodicity
        mnTrendlineCompression = 0   '//trendline compression
        mdTrendlineCreateDate = Now  '//trendline creation date or date created

    End Sub

    ''' <summary>
    ''' Fills in an alert tied to a drawn trendline; GetValues later uses the stored periodicity,
    ''' compression and create date in place of the combo for non-signal, non-pattern types.
    ''' </summary>
    Friend Sub InitTrendlineAlert(ByVal sSymbol As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal dCreateDate As DateTime, ByVal dX1 As DateTime, ByVal fY1 As Single, ByVal dX2 As Date, ByVal fY2 As Single, ByVal bPriceAbove As Boolean)
        '
        ' Initialize form for a trendline alert
        '
        mbTrendline = True
        mdX1 = dX1   'trendline point
        mfY1 = fY1
        mdX2 = dX2   'trendline point
        mfY2 = fY2
        mnTrendlinePeriodicity = nPeriodicity  'trendline periodicity
        mnTrendlineCompression = nCompression  'trendline compression
        mdTrendlineCreateDate = dCreateDate     'trendline creation date or date created

        ' Only the above case changes the direction; otherwise the current selection stays.
        If bPriceAbove Then
            lstDirection.SelectedIndex = 1
        End If
        txtSymbol.Text = goGlobals.DisplaySymbol(sSymbol)
        txtValue.Text = "Trendline"
        txtValue.Enabled = Not mbTrendline

    End Sub

    ''' <summary>
    ''' Writes the form's state into oAlert, creating a new CVTAlert when the caller passes Nothing;
    ''' because it is ByRef, the caller receives that new object. The symbol info and trendline
    ''' fields are set through CVTAlert, so a passed alert must be that class.
    ''' </summary>
    Friend Sub GetValues(ByRef oAlert As IAlert)
        Dim j As Integer
        Dim s() As String
        Dim nCount As Integer
        Dim sSymbol As INSSymbol

        '
        ' Get values from controls into the Alert
        '
        If oAlert Is Nothing Then oAlert = New CVTAlert

        oAlert.AlertID = mnID
        oAlert.RTField = mnRTField

        ' For types that are not Map signal/pattern types, the symbol depends on the mode: the
        ' entered symbol looked up through moOTUtility, the all-symbols marker for Map, or the
        ' group name for Group. Map signal/pattern types always use the all-symbols marker.
        If Not CheckRTFieldForSignalAndPattern(oAlert.RTField, True) Then
            If Not mbMap AndAlso Not mbGroup Then
                moOTUtility.GetSymbolInfo(goGlobals.NativeSymbol(txtSymbol.Text), "", sSymbol)
                DirectCast(oAlert, CVTAlert).SetAlertSymbolInfo(sSymbol.Symbol, sSymbol.Country, sSymbol.Exchange, sSymbol.SymbolType)
            ElseIf mbMap Then
                DirectCast(oAlert, CVTAlert).SetAlertSymbolInfo(CAlertUtil.AllSymbols, CAlertUtil.DefaultCountry, CAlertUtil.DefaultExchange, CAlertUtil.DefaultSymbolType)
            Else
                DirectCast(oAlert, CVTAlert).SetAlertSymbolInfo(msGroup, CAlertUtil.DefaultCountry, CAlertUtil.DefaultExchange, CAlertUtil.DefaultSymbolType)
            End If
            oAlert.AlertAlwaysActive = chkAlwaysActive.Checked
            oAlert.AlertSignalDirection = mnSignalDirection
            oAlert.AlertSignalType = mnSignalType
        Else
            DirectCast(oAlert, CVTAlert).SetAlertSymbolInfo(CAlertUtil.AllSymbols, CAlertUtil.DefaultCountry, CAlertUtil.DefaultExchange, CAlertUtil.DefaultSymbolType)
            oAlert.AlertAlwaysActive = chkAlwaysActive.Checked
            oAlert.AlertSignalDirection = mnSignalDirection
            oAlert.AlertSignalType = mnSignalType
        End If

        '
        ' Add special alert patterns
        '
        For j = 0 To mdtPatterns.Rows.Count - 1
            If mdtPatterns.Rows(j)("Enabled") Then
                ReDim Preserve s(nCount)
                s(nCount) = mdtPatterns.Rows(j)("ShortName")
                nCount = nCount + 1
            End If
        Next
        oAlert.AlertPatterns = s  '//Reference to list of patterns.

        ' Count and timeout are taken from the text boxes even when their checkboxes are unticked;
        ' the text-to-number conversion relies on Option Strict Off.
        oAlert.PlayTimes = txtRepeatTimes.Text
        oAlert.Timeout = txtTimeout.Text
        oAlert.ShowChart = chkShowChart.Checked
        oAlert.LongIndicator = txtLongIndicator.Text
        oAlert.ShortIndicator = txtShortIndicator.Text

        oAlert.Status = IAlertManager.enuAlertStatus.Active 'Make sure this gets SET to active for new or edited alerts

        ' Non-numeric text, such as the word Trendline, stores a zero limit.
        If IsNumeric(txtValue.Text) Then
            oAlert.Limit = CSng(txtValue.Text)
        Else
            oAlert.Limit = 0
        End If

        oAlert.DirectionBelow = (lstDirection.SelectedIndex = 0)
        oAlert.GTC = optGTC.Checked
        oAlert.DateCreated = Now

        ' Rebuilds the action bitmask that InitData decodes: Checked counts as 1, so sound and
        ' alert list ticked gives 1 + 0 + 4 = 5.
        oAlert.AlertType = chkPlaySound.CheckState + 2 * chkMsgBox.CheckState + 4 * chkAlertList.CheckState
        oAlert.WAVPath = lstWAVFile.Text
        ' A saved alert starts with its hit record reset.
        oAlert.DateHit = #1/1/1970#
        oAlert.RTValueHit = 0
        '
        ' If the RTField requires a value, let the user enter it
        '
        If CheckRTFieldForSignalAndPattern(oAlert.RTField, False) Then
            oAlert.Periodicity = ctlCmbPC.Periodicity
            oAlert.Compression = ctlCmbPC.Compression
            oAlert.Trendline = False
        Else
            If mbTrendline Then
                oAlert.Periodicity = mnTrendlinePeriodicity
                oAlert.Compression = mnTrendlineCompression
                oAlert.Trendline = mbTrendline
                oAlert.DateCreated = mdTrendlineCreateDate
            Else
                oAlert.Periodicity = ctlCmbPC.Periodicity
                oAlert.Compression = ctlCmbPC.Compression
                oAlert.Trendline = mbTrendline
            End If
        End If

        ' Trendline dates are kept only for trendline alerts; other alerts get a fixed time
        ' literal.
        oAlert.TrendlineDate1 = CDate(IIf(mbTrendline, mdX1, #12:00:00 PM#))
        oAlert.TrendlineDate2 = CDate(IIf(mbTrendline, mdX2, #12:00:00 PM#))
        oAlert.TrendlinePrice1 = mfY1
        oAlert.TrendlinePrice2 = mfY2

        ' Index 0 is All Strategies, which leaves the alert's Strategy unchanged.
        If lstStrategies.SelectedIndex > 0 Then
            oAlert.Strategy = lstStrategies.SelectedItem.ToString
        End If
    End Sub

    ''' <summary>
    ''' Fills the direction, strategy, WAV and alert-type lists and hides the item/direction/value
    ''' controls, which lstRTField_SelectedValueChanged may show again later.
    ''' </summary>
    Private Sub InitializeComboBoxes()
        Dim j As Integer
        Dim nNumStrategies As Integer
        Dim astrStrategyNames() As String
        Dim nRTField As IAlertManager.enuAlertType
        Dim bAuthRT As Boolean
        Dim oFile As System.IO.FileInfo
        Dim oDir As DirectoryInfo
        '
        ' Init the controls
        '
        oDir = New DirectoryInfo((AppPath() & "\WAV\").Trim)
        bAuthRT = goSecurity.AuthorizedRT


        lstDirection.Items.Clear()
        ' In Map or Group mode the symbol text box is replaced by a label naming either all
        ' symbols or the group.
        If mbMap OrElse mbGroup Then
            txtSymbol.Visible = False '//symbol
            lblSymbol.Top = txtSymbol.Top + 4
            If mbMap Then
                lblSymbol.Text = CAlertUtil.AllSymbols
            Else
                lblSymbol.Text = msGroup
            End If
        End If

        lstRTField.Visible = False '//data item and direction
        lblItem.Visible = False
        lstDirection.Visible = False
        lblDirection.Visible = False

        lblValue.Visible = False '//value
        txtValue.Visible = False

        chkAlwaysActive.Visible = Not (mbMap OrElse mbGroup)

        lstDirection.Items.Add(("At or Below (<=)"))
        lstDirection.Items.Add(("At or Above (>=)"))

        lstStrategies.Items.Clear()
        lstStrategies.Items.Add(("All Strategies"))
        ' GetStrategyNames returns how many names it placed in the array, and only that many are
        ' added after the All Strategies entry.
        nNumStrategies = goVote.GetStrategyNames(astrStrategyNames)
        For j = 0 To nNumStrategies - 1
            lstStrategies.Items.Add(astrStrategyNames(j))
        Next j
        lstStrategies.SelectedIndex = 0

        SetPCForSignalField()

        For Each oFile In oDir.GetFiles("*.wav")
            ' Strips the four-character ".wav" extension, so "alarm.wav" is listed as "alarm";
            ' cmdTestWAV_Click and InitData add it back.
            lstWAVFile.Items.Add((oFile.Name.Substring(0, oFile.Name.Length - 4)))
        Next oFile

        lstRTField.Items.Clear()
        ' Built after lstRTField is cleared; each type added here lines up by index with the
        ' display name added below it.
        mcolRTFields = New ArrayList
        mcolRTFields.Add(IAlertManager.enuAlertType.EnterExitSignalMap)
        mcolRTFields.Add(IAlertManager.enuAlertType.PatternAlertMap)
        mcolRTFields.Add(IAlertManager.enuAlertType.EnterExitSignal)
        mcolRTFields.Add(IAlertManager.enuAlertType.PatternAlert)

        For Each nRTField In mcolRTFields
            lstRTField.Items.Add(CAlertUtil.AlertTypeName(nRTField))
        Next

    End Sub

    ''' <summary>
    ''' Reads saved defaults, each with a fallback when missing, and applies them through
    ''' SetDataOnForm. The three signal settings go straight into fields because SetDataOnForm reads
    ''' them from there.
    ''' </summary>
    Private Sub LoadUserDefaults()
        Dim oINI As CIni
        Dim bDirectionBelow As Boolean
        Dim bPlaySound As Boolean
        Dim bMsgBox As Boolean
        Dim bAlertlist As Boolean
        Dim bGTC As Boolean
        Dim nRTField As IAlertManager.enuAlertType
        Dim sWAVFile As String
        Dim nPlayTimes As Integer
        Dim sPatterns As String
        Dim nTimeout As Integer
        Dim bShowChart As Boolean
        Dim sLongIndicator As String
        Dim sShortIndicator As String
        Dim sStrategy As String

        '
        ' Load INI settings
        '
        oINI = New CIni(CDBUtils.BrokerageDBPath(), "INI")
        ' The fallbacks for a fresh install are: direction below, sound and message box on, one
        ' play, GTC, a single-symbol signal alert, both directions and pending-entry signals.
        bDirectionBelow = oINI.LoadData(INI_SECT_ALERTS, INI_ITEM_DIRECTION_BELOW, True)
        bPlaySound = oINI.LoadData(INI_SECT_ALERTS, INI_ITEM_PLAY_SOUND, True)
        nPlayTimes = oINI.LoadData(INI_SECT_ALERTS, INI_ITEM_PLAY_TIMES, 1)
        bMsgBox = oINI.LoadData(INI_SECT_ALERTS, INI_ITEM_MESSAGE_BOX, True)
        bAlertlist = oINI.LoadData(INI_SECT_ALERTS, INI_ITEM_SHOWALERTLIST, False)
        bGTC = oINI.LoadData(INI_SECT_ALERTS, INI_ITEM_GTC, True)
        nRTField = oINI.LoadData(INI_SECT_ALERTS, INI_ITEM_RTFIELD, CInt(IAlertManager.enuAlertType.EnterExitSignal))

        mnSignalDirection = oINI.LoadData(INI_SECT_ALERTS, INI_ITEM_SIG_DIRECTION, CInt(enuSignalAlertDirections.Both))
        mbAlwaysActive = oINI.LoadData(INI_SECT_ALERTS, INI_ITEM_SIG_ACTIVE, False)
        mnSignalType = oINI.LoadData(INI_SECT_ALERTS, INI_ITEM_SIG_TYPE, CInt(enuSignalEvents.PendingEntry))

        sWAVFile = oINI.LoadData(INI_SECT_ALERTS, INI_ITEM_WAV_FILE, "")
        sPatterns = oINI.LoadData(INI_SECT_ALERTS, INI_ITEM_PATTERNS, "")
        nTimeout = oINI.LoadData(INI_SECT_ALERTS, INI_ITEM_TIMEOUT, 0)
        bShowChart = oINI.LoadData(INI_SECT_ALERTS, INI_ITEM_SHOW_CHART, False)
        sLongIndicator = oINI.LoadData(INI_SECT_ALERTS, INI_ITEM_LONG_INDICATOR, "")
        sShortIndicator = oINI.LoadData(INI_SECT_ALERTS, INI_ITEM_SHORT_INDICATOR, "")
        sStrategy = oINI.LoadData(INI_SECT_ALERTS, INI_ITEM_STRATEGY, "")

        oINI.Dispose()

        '
        ' Set values on the form
        '
        SetDataOnForm(nRTField, bDirectionBelow, bGTC, _
                      sWAVFile, _
                      bPlaySound, nPlayTimes, bMsgBox, bAlertlist, _
                      sPatterns, nTimeout, bShowChart, _
                      sLongIndicator, sShortIndicator, sStrategy)
    End Sub

    ''' <summary>
    ''' Saves the current choices as the defaults LoadUserDefaults reads back.
    ''' </summary>
    Private Sub SaveUserDefaults()
        Dim oINI As CIni
        Dim nItem As Integer
        Dim sPattern As String
        '
        ' Save INI settings
        '
        oINI = New CIni(CDBUtils.BrokerageDBPath(), "INI")

        ' Only the base single-symbol type is stored; SetDataOnForm converts it to the Map or
        ' Group variant for the mode in use.
        If optSignal.Checked Then
            oINI.SaveData(INI_SECT_ALERTS, INI_ITEM_RTFIELD, CInt(IAlertManager.enuAlertType.EnterExitSignal))
        ElseIf optPattern.Checked Then
            oINI.SaveData(INI_SECT_ALERTS, INI_ITEM_RTFIELD, CInt(IAlertManager.enuAlertType.PatternAlert))
        ElseIf optIndicator.Checked Then
            oINI.SaveData(INI_SECT_ALERTS, INI_ITEM_RTFIELD, CInt(IAlertManager.enuAlertType.IndicatorAlert))
        End If
        oINI.SaveData(INI_SECT_ALERTS, INI_ITEM_PLAY_SOUND, chkPlaySound.Checked)
        oINI.SaveData(INI_SECT_ALERTS, INI_ITEM_MESSAGE_BOX, chkMsgBox.Checked)

        oINI.SaveData(INI_SECT_ALERTS, INI_ITEM_SIG_ACTIVE, chkAlwaysActive.Checked)
        oINI.SaveData(INI_SECT_ALERTS, INI_ITEM_SIG_DIRECTION, CInt(mnSignalDirection))
        oINI.SaveData(INI_SECT_ALERTS, INI_ITEM_SIG_TYPE, mnSignalType)

        '
        ' Save special pattern configuration
        '
        sPattern = ""
        ' Joins ticked ShortNames with commas and then drops the trailing comma, so ticks on A and
        ' B give "A,B" for SetDataOnForm to split.
        For nItem = 0 To mdtPatterns.Rows.Count - 1
            If mdtPatterns.Rows(nItem).Item("Enabled") Then
                sPattern = sPattern & mdtPatterns.Rows(nItem).Item("ShortName")
                sPattern = sPattern & ","
            End If
        Next nItem

        ' Remove trailing comma
        If sPattern.Length > 0 Then sPattern = sPattern.Substring(0, sPattern.Length - 1)
        oINI.SaveData(INI_SECT_ALERTS, INI_ITEM_PATTERNS, sPattern)

        ' Stores the selected list entry, which is a file name without extension.
        oINI.SaveData(INI_SECT_ALERTS, INI_ITEM_WAV_FILE, CStr(lstWAVFile.Items(lstWAVFile.SelectedIndex)))
        ' An unticked box is saved as 1 play and 0 timeout, the values SetDataOnForm reads back as
        ' unticked.
        oINI.SaveData(INI_SECT_ALERTS, INI_ITEM_PLAY_TIMES, If(chkRepeat.Checked, CInt(txtRepeatTimes.Text), 1))
        oINI.SaveData(INI_SECT_ALERTS, INI_ITEM_GTC, optGTC.Checked)
        oINI.SaveData(INI_SECT_ALERTS, INI_ITEM_TIMEOUT, If(chkAutoClose.Checked, CInt(txtTimeout.Text), 0))
        oINI.SaveData(INI_SECT_ALERTS, INI_ITEM_SHOW_CHART, chkShowChart.Checked)
        oINI.SaveData(INI_SECT_ALERTS, INI_ITEM_LONG_INDICATOR, txtLongIndicator.Text)
        oINI.SaveData(INI_SECT_ALERTS, INI_ITEM_SHORT_INDICATOR, txtShortIndicator.Text)
        oINI.SaveData(INI_SECT_ALERTS, INI_ITEM_STRATEGY, CStr(IIf(lstStrategies.SelectedIndex > 0, lstStrategies.SelectedItem.ToString, "")))
        oINI.Dispose()

    End Sub

    ''' <summary>
    ''' Applies a set of defaults to the controls, turns the saved base type into its Map or Group
    ''' variant, and ticks the saved patterns and sound.
    ''' </summary>
    Private Sub SetDataOnForm(ByVal nRTField As IAlertManager.enuAlertType, ByVal bDirectionBelow As Boolean, ByVal bGTC As Boolean, ByVal sWAVFile As String, ByVal bPlaySound As Boolean, ByVal nPlayTimes As Integer, ByVal bMsgBox As Boolean, ByVal bAlertlist As Boolean, ByVal sPatterns As String, ByVal nTimeout As Integer, ByVal bShowChart As Boolean, ByVal sLongIndicator As String, ByVal sShortIndicator As String, ByVal sStrategy As String)
        Dim sPatternList() As String
        Dim nItem As Integer
        '
        ' Set values on the form
        '
        lstDirection.SelectedIndex = IIf(bDirectionBelow, 0, 1)

        SetSignalAlertDirection()
        SetSignalAlertType(mnSignalType)
        chkAlwaysActive.Checked = mbAlwaysActive

        optSignal.Checked = (nRTField = IAlertManager.enuAlertType.EnterExitSignal OrElse nRTField = IAlertManager.enuAlertType.EnterExitSignalMap OrElse nRTField = IAlertManager.enuAlertType.EnterExitSignalGroup)
        optPattern.Checked = (nRTField = IAlertManager.enuAlertType.PatternAlert OrElse nRTField = IAlertManager.enuAlertType.PatternAlertMap OrElse nRTField = IAlertManager.enuAlertType.PatternAlertGroup)
        optIndicator.Checked = (nRTField = IAlertManager.enuAlertType.IndicatorAlert OrElse nRTField = IAlertManager.enuAlertType.IndicatorAlertMap OrElse nRTField = IAlertManager.enuAlertType.IndicatorAlertGroup)
        optDay.Checked = Not bGTC
        optGTC.Checked = bGTC
        chkPlaySound.Checked = bPlaySound
        chkMsgBox.Checked = bMsgBox
        chkAlertList.Checked = bAlertlist

        ' The option buttons' handler may already have set mnRTField; it is set again here from
        ' the saved type and then mapped to the mode. For example, a saved PatternAlert becomes
        ' PatternAlertMap in Map mode.
        mnRTField = nRTField    'init the nRTField chosen by the user
        'set it as a Map alert if the case.
        If mbMap Then
            If mnRTField = IAlertManager.enuAlertType.EnterExitSignal Then
                mnRTField = IAlertManager.enuAlertType.EnterExitSignalMap
            ElseIf mnRTField = IAlertManager.enuAlertType.PatternAlert Then
                mnRTField = IAlertManager.enuAlertType.PatternAlertMap
            ElseIf nRTField = IAlertManager.enuAlertType.IndicatorAlert Then
                mnRTField = IAlertManager.enuAlertType.IndicatorAlertMap
            End If
        ElseIf mbGroup Then
            If mnRTField = IAlertManager.enuAlertType.EnterExitSignal Then
                mnRTField = IAlertManager.enuAlertType.EnterExitSignalGroup
            ElseIf mnRTField = IAlertManager.enuAlertType.PatternAlert Then
                mnRTField = IAlertManager.enuAlertType.PatternAlertGroup
            ElseIf mnRTField = IAlertManager.enuAlertType.IndicatorAlert Then
                mnRTField = IAlertManager.enuAlertType.IndicatorAlertGroup
            End If
        End If

        ' Refreshes signal-related controls only if a data item is selected in lstRTField.
        If lstRTField.SelectedIndex >= 0 Then
            SignalRelatedControls(CType(mcolRTFields(lstRTField.SelectedIndex), IAlertManager.enuAlertType))
        End If

        ' Falls back to the first sound when the saved name is absent; a case-insensitive match
        ' overrides it.
        If lstWAVFile.Items.Count > 0 Then lstWAVFile.SelectedIndex = 0
        For nItem = 0 To lstWAVFile.Items.Count - 1
            If StrComp(lstWAVFile.Items(nItem), sWAVFile, CompareMethod.Text) = 0 Then
                lstWAVFile.SelectedIndex = nItem
            End If
        Next nItem

        ' Only a count above one ticks Repeat, so the INI default of 1 leaves it unticked.
        chkRepeat.Checked = nPlayTimes > 1
        txtRepeatTimes.Text = nPlayTimes.ToString

        ' Split returns at least one element, so the Nothing check never skips the loop; rows are
        ' ticked on an exact ShortName match.
        sPatternList = sPatterns.Split(",".ToCharArray)
        If sPatternList IsNot Nothing Then
            For nItem = 0 To mdtPatterns.Rows.Count - 1
                If sPatternList.Contains(CStr(mdtPatterns.Rows(nItem)("ShortName"))) Then
                    mdtPatterns.Rows(nItem)("Enabled") = True
                End If
            Next nItem
        End If

        chkAutoClose.Checked = nTimeout > 0
        txtTimeout.Text = nTimeout.ToString

        chkShowChart.Checked = bShowChart
        txtLongIndicator.Text = sLongIndicator
        txtShortIndicator.Text = sShortIndicator
        ' Exact match by name; an unknown strategy leaves the current selection.
        nItem = lstStrategies.FindStringExact(sStrategy)
        If nItem >= 0 Then lstStrategies.SelectedIndex = nItem
    End Sub

    ''' <summary>
    ''' Returns True only when every check passes; each failure shows a message and returns False,
    ''' as Exit Function leaves the default result.
    ''' </summary>
    Private Function ValidateData() As Boolean
        Const MSG_TITLE As String = "Alert"
        Dim sSymbol As INSSymbol
        Dim sErrors As String
        Dim bSuccess As Boolean
        '
        ' Make sure the data is entered appropriately
        '
        If Not mbMap AndAlso Not mbGroup AndAlso Not CheckRTFieldForSignalAndPattern(mnRTField, True) Then
            moOTUtility.GetSymbolInfo(goGlobals.NativeSymbol(txtSymbol.Text), "", sSymbol)
            If sSymbol Is Nothing Then
                MsgBox(TL("The symbol '%1' is not in the database! Make" & vbCrLf & "sure you've entered the correct symbol.", txtSymbol.Text), CType(vbInformation + vbOKOnly, MsgBoxStyle), TL("Invalid Symbol"))
                Exit Function
            End If
        End If

        If mnRTField = IAlertManager.enuAlertType.IndicatorAlert OrElse mnRTField = IAlertManager.enuAlertType.IndicatorAlertMap OrElse mnRTField = IAlertManager.enuAlertType.IndicatorAlertGroup Then
            ' The long formula is required unless the direction is Short, and the short formula
            ' unless it is Long, so Both requires both.
            If Not optShort.Checked Then
                If txtLongIndicator.Text.Length = 0 Then

                    MsgBox(TL("Please enter a Long Condition Formula, or select Short Alert Direction."), CType(vbInformation + vbOKOnly, MsgBoxStyle), TL("Invalid Long Condition"))

                    Exit Function
                Else
                    ' The formula is turned into a one-line "Return ..." script (line breaks
                    ' become spaces) and compiled in the temporary project. The script is deleted
                    ' before and after so no stale copy affects the compile or remains afterwards.
                    CIDE.DeleteProjectScripts(enuVBACompileProject.TempProject, MSG_TITLE)
                    CIDE.SaveScript(enumVBAScriptType.Formula, MSG_TITLE, MSG_TITLE, "Return " & txtLongIndicator.Text.Replace(vbCrLf, " ").Trim, True)
                    bSuccess = CIDE.GetInstance.Compile(enuVBACompileProject.TempProject, MSG_TITLE, False, False, False, False, Nothing, sErrors)
                    ' Only a failed compile that reports error text blocks saving; a failure with
                    ' no message passes.
                    If Not bSuccess AndAlso sErrors IsNot Nothing AndAlso sErrors.Trim.Length > 0 Then
                        MsgBox(TL("Long Condition compiling errors: %1", vbCrLf & sErrors & vbCrLf), CType(vbInformation + vbOKOnly, MsgBoxStyle), TL("Invalid Long Condition"))
                        CIDE.DeleteProjectScripts(enuVBACompileProject.TempProject, MSG_TITLE)
                        Return False
                    End If
                    CIDE.DeleteProjectScripts(enuVBACompileProject.TempProject, MSG_TITLE)
                End If
            End If

            If Not optLong.Checked Then
                If txtShortIndicator.Text.Length = 0 Then

                    MsgBox(TL("Please enter a Short Condition Formula, or select Long Alert Direction."), vbInformation + vbOKOnly, TL("Invalid Short Condition"))

                    Exit Function
                Else
                    CIDE.DeleteProjectScripts(enuVBACompileProject.TempProject, MSG_TITLE)
                    CIDE.SaveScript(enumVBAScriptType.Formula, MSG_TITLE, MSG_TITLE, "Return " & txtShortIndicator.Text.Replace(vbCrLf, " ").Trim, True)
                    bSuccess = CIDE.GetInstance.Compile(enuVBACompileProject.TempProject, MSG_TITLE, False, False, False, False, Nothing, sErrors)
                    If Not bSuccess AndAlso sErrors IsNot Nothing AndAlso sErrors.Trim.Length > 0 Then
                        MsgBox(TL("Short Condition compiling errors: %1", vbCrLf & sErrors & vbCrLf), vbInformation + vbOKOnly, TL("Invalid Short Condition"))
                        CIDE.DeleteProjectScripts(enuVBACompileProject.TempProject, MSG_TITLE)
                        Return False
                    End If
                    CIDE.DeleteProjectScripts(enuVBACompileProject.TempProject, MSG_TITLE)
                End If
            End If
        End If

        ' Count and timeout are checked only when their features are on, and must parse as
        ' integers greater than zero.
        If chkPlaySound.Checked AndAlso chkRepeat.Checked Then
            If Not IsNumeric(txtRepeatTimes.Text) OrElse CInt(txtRepeatTimes.Text) <= 0 Then
                MsgBox(TL("The number of plays needs to be a positive numeric value. Make" & vbCrLf & "sure you've entered a correct value."), vbInformation + vbOKOnly, TL("Invalid Value"))
                Exit Function
            End If
        End If

        If chkMsgBox.Checked AndAlso chkAutoClose.Checked Then
            If Not IsNumeric(txtTimeout.Text) OrElse CInt(txtTimeout.Text) <= 0 Then
                MsgBox(TL("The Timeout needs to be a positive numeric value. Make" & vbCrLf & "sure you've entered a correct value."), vbInformation + vbOKOnly, TL("Invalid Value"))
                Exit Function
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' With bCheckAnySymbolOnly False this is True for the single-symbol and Map signal and pattern
    ''' types; with True, only the two Map types count. Group and indicator types always give False.
    ''' </summary>
    Private Function CheckRTFieldForSignalAndPattern(ByVal nRTField As IAlertManager.enuAlertType, ByVal bCheckAnySymbolOnly As Boolean) As Boolean
        Dim bEnableSymbol As Boolean
        '
        ' Check whether the alert type is a signal or pattern alert (Map types only if bCheckAnySymbolOnly)
        '
        bEnableSymbol = False

        If Not bCheckAnySymbolOnly Then
            bEnableSymbol = (nRTField = IAlertManager.enuAlertType.PatternAlert OrElse nRTField = IAlertManager.enuAlertType.EnterExitSignal)
        End If
        bEnableSymbol = bEnableSymbol OrElse (nRTField = IAlertManager.enuAlertType.PatternAlertMap OrElse nRTField = IAlertManager.enuAlertType.EnterExitSignalMap)
        Return bEnableSymbol

    End Function

    Private Sub SignalControls(ByVal bEnabled As Boolean)
        fraSignalTypes.Enabled = bEnabled
        fraSignalDirection.Enabled = bEnabled
    End Sub

    ''' <summary>
    ''' Records the chosen direction and shows only the labels and condition box for the enabled
    ''' sides; for example, Long hides the short labels and disables the short formula.
    ''' </summary>
    Private Sub SignalAlertDirection(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optBoth.CheckedChanged, optLong.CheckedChanged, optShort.CheckedChanged
        '
        ' Enable controls based on alert update direction
        '
        Dim sNativeInfo As String = String.Empty
        Try
            If optBoth.Checked Then
                mnSignalDirection = enuSignalAlertDirections.Both

                lblPendingLong.Visible = True
                lblPendingShort.Visible = True

                lblLong.Visible = True
                lblShort.Visible = True

                lblReinforcedLong.Visible = True
                lblReinforcedShort.Visible = True

                txtLongIndicator.Enabled = True
                txtShortIndicator.Enabled = True
            ElseIf optLong.Checked Then
                mnSignalDirection = enuSignalAlertDirections.Long

                lblPendingLong.Visible = True
                lblPendingShort.Visible = False

                lblLong.Visible = True
                lblShort.Visible = False

                lblReinforcedLong.Visible = True
                lblReinforcedShort.Visible = False

                txtLongIndicator.Enabled = True
                txtShortIndicator.Enabled = False
            ElseIf optShort.Checked Then
                mnSignalDirection = enuSignalAlertDirections.Short

                lblPendingLong.Visible = False
                lblPendingShort.Visible = True

                lblLong.Visible = False
                lblShort.Visible = True

                lblReinforcedLong.Visible = False
                lblReinforcedShort.Visible = True

                txtLongIndicator.Enabled = False
                txtShortIndicator.Enabled = True

            End If
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Checking a radio here raises SignalAlertDirection, which writes back the same value and
    ''' updates the labels.
    ''' </summary>
    Private Sub SetSignalAlertDirection()
        Select Case mnSignalDirection
            Case enuSignalAlertDirections.Both
                optBoth.Checked = True
            Case enuSignalAlertDirections.Long
                optLong.Checked = True
            Case enuSignalAlertDirections.Short
                optShort.Checked = True
        End Select

    End Sub

    ''' <summary>
    ''' Decodes the signal bit set into the five checkboxes; each change raises SignalTypeChecked,
    ''' which rebuilds mnSignalType from all five boxes, so bits outside these five flags are
    ''' dropped.
    ''' </summary>
    Private Sub SetSignalAlertType(ByVal nSignalType As Integer)
        chkSignalPending.Checked = ((nSignalType And enuSignalEvents.PendingEntry) = enuSignalEvents.PendingEntry)
        chkSignalEntry.Checked = ((nSignalType And enuSignalEvents.Entry) = enuSignalEvents.Entry)
        chkSignalReinforced.Checked = ((nSignalType And enuSignalEvents.Reinforced) = enuSignalEvents.Reinforced)
        chkSignalExit.Checked = ((nSignalType And enuSignalEvents.Exit) = enuSignalEvents.Exit)
        chkSignalPendingExit.Checked = ((nSignalType And enuSignalEvents.PendingExit) = enuSignalEvents.PendingExit)

        optPattern.Checked = (nSignalType = IAlertManager.enuAlertType.PatternAlert) OrElse (nSignalType = IAlertManager.enuAlertType.PatternAlertMap) OrElse (nSignalType = IAlertManager.enuAlertType.PatternAlertGroup)
        optIndicator.Checked = (nSignalType = IAlertManager.enuAlertType.IndicatorAlert) OrElse (nSignalType = IAlertManager.enuAlertType.IndicatorAlertMap) OrElse (nSignalType = IAlertManager.enuAlertType.IndicatorAlertGroup)

    End Sub

    ''' <summary>
    ''' Rebuilds the signal bit set from scratch on every change; for example, Entry and Exit ticked
    ''' gives Entry Or Exit.
    ''' </summary>
    Private Sub SignalTypeChecked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSignalEntry.CheckedChanged, chkSignalExit.CheckedChanged, chkSignalPending.CheckedChanged, chkSignalPendingExit.CheckedChanged, chkSignalReinforced.CheckedChanged
        '
        ' Set the appropriate SignalTypes when the checkboxes change
        '
        Dim sNativeInfo As String = String.Empty
        Dim nSignalType As Integer = Nothing
        Try
            If chkSignalEntry.Checked Then
                nSignalType = nSignalType Or enuSignalEvents.Entry
            End If
            If chkSignalExit.Checked Then
                nSignalType = nSignalType Or enuSignalEvents.Exit
            End If
            If chkSignalPending.Checked Then
                nSignalType = nSignalType Or enuSignalEvents.PendingEntry
            End If
            If chkSignalPendingExit.Checked Then
                nSignalType = nSignalType Or enuSignalEvents.PendingExit
            End If
            If chkSignalReinforced.Checked Then
                nSignalType = nSignalType Or enuSignalEvents.Reinforced
            End If
            mnSignalType = nSignalType
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the formula builder on the current long or short text and writes the result back only
    ''' when the user confirms with OK; the builder is disposed in either case.
    ''' </summary>
    Private Sub EditCondition(ByVal bLong As Boolean)
        Dim formulaBuilder As New VTVBA100.frmFormulaBuilder
        formulaBuilder.Initialize(TL("Edit %1 Condition", CStr(IIf(bLong, "Long", "Short"))), Editor.Enums.UserType.TrendLine)
        formulaBuilder.ShowSaveToLibraryButton = False
        formulaBuilder.ShowSymbolButton = False
        formulaBuilder.FormulaText = CStr(IIf(bLong, txtLongIndicator.Text, txtShortIndicator.Text))
        If formulaBuilder.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If bLong Then
                txtLongIndicator.Text = formulaBuilder.FormulaText
            Else
                txtShortIndicator.Text = formulaBuilder.FormulaText
            End If
        End If
        formulaBuilder.Dispose()
    End Sub
End Class
