' Lists the stop names a caller passes in, lets the user tick which ones appear as virtuals, and
' stores each tick in an INI store under the section "Virtuals_<name>", key "Show". Initialize
' builds a sorted DataView over a two-column table and binds the grid to it; Load uses the chart
' handle stored there and the checkbox handler filters that view, so Initialize has to run first.
' Save writes every table row back, including rows the filter hides, then closes. Cancel closes
' without writing. Load and Closing restore and save the window position through the same store.
Imports C1.Win.C1TrueDBGrid
Imports DravoNo.modGeneral
Imports DravoNo.modLocalize
Imports DravoNo.modMain
Imports DravoNo.modOTError
Imports EvveRen.CDBUtils
Imports EvveRen.CFormUtils
Imports VTUtility100
Imports System.Data
Imports System.ComponentModel
Imports DravoNo

Public Class frmVirtualConfig
    Inherits frmBase

    ''' <summary>
    ''' Backing table with one row per stop name and a Boolean Show column. SaveShowSettings reads
    ''' this table, not the view.
    ''' </summary>
    Private mdtVirtuals As DataTable
    ''' <summary>
    ''' View over mdvVirtuals's table, sorted by name, that the grid displays and the Show checkbox
    ''' filters.
    ''' </summary>
    Private mdvVirtuals As DataView
    Private moGridVirtuals As CGrid
    ''' <summary>
    ''' Caller's window handle, kept by Initialize and registered as this dialog's parent on Load.
    ''' </summary>
    Private mnChartHandle As Integer

#Region "Form Initialization"
    Protected Overrides Sub TranslateForm()
        ' Localize window captions & tool tips

        ' [form]
        Me.Text = TL("Configure Virtuals")

        'lbl
        lblAbout.Text = TL("Configure the virtual stops to be shown in the various trade editors throughout the software.")

        'cmd
        cmdCancel.Text = TL("&Cancel")
        cmdSave.Text = TL("&Save")

        ' [cmd]
        ttMain.SetToolTip(cmdCancel, TL("Cancel changes."))
        ttMain.SetToolTip(cmdSave, TL("Save changes."))

    End Sub

#End Region

#Region "Form Closing"
    Private Sub frmVirtualConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sNative As String = String.Empty
        Dim oIni As CIni

        Try ' VB6 On Error GoTo...
            oIni = New CIni(BrokerageDBPath(), INITableName)

            ' add support for child window to call parent for updates
            SetParentWindow(mnChartHandle, Me.Handle.ToInt32)

            ' Restore last size & position
            oIni.RestoreFormPosition(Me, Me.Location, Me.Size)

            oIni.Dispose()

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNative)
            LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, True)
        End Try

    End Sub

    ''' <summary>
    ''' Handles this form's Closing event despite the name. It saves the position that the Load
    ''' handler restores.
    ''' </summary>
    Private Sub frmTemplateManager_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim sNative As String = String.Empty
        Dim oIni As CIni
        Try ' VB6 On Error GoTo...
            oIni = New CIni(BrokerageDBPath(), INITableName)
            oIni.SaveFormPosition(Me)
            oIni.Dispose()

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNative)
            LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, True)
        End Try
    End Sub
#End Region

#Region "User events"

    Private Sub chkVirtualsShow_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkVirtualsShow.CheckedChanged
        Dim sNative As String = String.Empty

        Try ' VB6 On Error GoTo...

            ' The caption names what the next click will do. While checked, the view holds only
            ' rows with Show = True and the caption offers "Show All". Unchecking clears the
            ' filter and offers "Show Selected".
            If chkVirtualsShow.Checked Then
                chkVirtualsShow.Text = TL("Show All")
                mdvVirtuals.RowFilter = "[Show] = True"
            Else
                chkVirtualsShow.Text = TL("Show Selected")
                mdvVirtuals.RowFilter = ""
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNative)
            LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, True)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Dim sNative As String = String.Empty

        Try ' VB6 On Error GoTo...

            Me.Close()

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNative)
            LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, True)
        End Try
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Dim sNative As String = String.Empty

        Try ' VB6 On Error GoTo...

            ' The busy cursor wraps only the save. Finally restores it even if the save throws. In
            ' that case Close is skipped and the dialog stays open.
            If Not goMouse Is Nothing Then goMouse.Busy()
            Try
                SaveShowSettings()
            Finally
                If Not goMouse Is Nothing Then goMouse.Done()
            End Try
            Me.Close()

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNative)
            LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, True)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Only the keys of colStops are used, and its values are ignored. For keys "A", "Reversing
    ''' Signals" and "B", the table gets rows A and B, and the view shows them by name in ascending
    ''' order.
    ''' </summary>
    Public Sub Initialize(ByVal colStops As SortedList, ByVal nChartHandle As Integer)
        Dim sNative As String = String.Empty

        Dim oIni As CIni
        Dim oRow As DataRow
        Dim sName As String
        Try ' VB6 On Error GoTo...

            oIni = New CIni(BrokerageDBPath(), INITableName)

            mnChartHandle = nChartHandle

            mdtVirtuals = New DataTable("Stops")
            mdtVirtuals.Columns.Add(New DataColumn("StopName", System.Type.GetType("System.String")))
            mdtVirtuals.Columns.Add(New DataColumn("Show", System.Type.GetType("System.Boolean")))

            mdvVirtuals = New DataView(mdtVirtuals)
            mdvVirtuals.Sort = "[StopName] Asc"

            For Each sName In colStops.Keys
                ' don't show reversing signals as a virtual
                If StrComp(sName, "Reversing Signals", vbTextCompare) = 0 _
                    Then Continue For
                oRow = mdtVirtuals.NewRow
                oRow("StopName") = sName
                ' For a stop "A", this reads section "Virtuals_A", key "Show", which is the same
                ' key SaveShowSettings writes.
                oRow("Show") = oIni.LoadData(String.Format("{0}_{1}", "Virtuals", sName), "Show", True)
                mdtVirtuals.Rows.Add(oRow)
            Next

            InitVirtualsGrid(oIni)

            ' make sure the first row appears selected; it looks funny if it's not
            moGridVirtuals.SelectRow(0)

            oIni.Dispose()

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNative)
            LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
        End Try
    End Sub

    ''' <summary>
    ''' The two widths follow the table's column order: stop name, then Show.
    ''' </summary>
    Private Sub InitVirtualsGrid(ByVal oIni As CIni)
        Dim tGridColumns As Integer()
        Dim tColumnWidths() As Integer = {214, 37}

        tGridColumns = tColumnWidths

        CGrid.InitGrid(tdbVirtuals)
        CGrid.LoadGrid(oIni, tdbVirtuals, tGridColumns)
        moGridVirtuals = New CGrid(tdbVirtuals, CGrid.enuMultiSelect.MultiSimple, False)
        tdbVirtuals.MarqueeStyle = MarqueeEnum.NoMarquee
        tdbVirtuals.AllowColSelect = False
        ' Locking the name column leaves Show as the only editable cell.
        tdbVirtuals.Splits(0).DisplayColumns("Stop").Locked = True
        ' Binding happens last, after layout is set. The True argument keeps the grid's existing
        ' columns instead of regenerating them from the view.
        tdbVirtuals.SetDataBinding(mdvVirtuals, "", True)
    End Sub

    ''' <summary>
    ''' Walks the table rather than the filtered view, so rows hidden by "Show Selected" are still
    ''' written. Each row overwrites only its own "Virtuals_&lt;name&gt;" section.
    ''' </summary>
    Private Sub SaveShowSettings()

        Dim oIni As CIni
        Dim bShow As Boolean
        Dim nRow As Integer
        Dim sStopName As String

        oIni = New CIni(BrokerageDBPath(), INITableName)
        For nRow = 0 To mdtVirtuals.Rows.Count - 1
            sStopName = CStr(mdtVirtuals.Rows(nRow)("StopName"))
            bShow = CBool(mdtVirtuals.Rows(nRow)("Show"))
            oIni.SaveData(String.Format("{0}_{1}", "Virtuals", sStopName), "Show", bShow)
        Next nRow

        oIni.Dispose()

    End Sub

End Class
