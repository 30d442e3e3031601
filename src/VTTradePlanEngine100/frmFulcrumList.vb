' Shows trading fulcrums in two grids, one for fulcrums that are not expired and one for expired
' ones. Both grids are fed from a single DataTable through two filtered DataViews, so a row moves
' from one grid to the other when its State changes. The host calls Initialize first: it builds
' the table, views, sort helpers and grid bindings, restores the saved sorts and loads the given
' fulcrums. AddFulcrum, UpdateFulcrum and RemoveFulcrum then keep the table in step, matching rows
' by FulcrumID. User actions never change a fulcrum here; they become events carrying the selected
' row's ID or symbol details for the host to act on. Closing only hides the form until Shutdown
' saves the settings and really closes it.
Option Strict On
Option Explicit On

Imports DravoNo

Friend Class frmFulcrumList

#Region " Variables "

    ''' <summary>
    ''' The single table that holds every fulcrum row; both DataViews below read from it, so a
    ''' change here shows in whichever grid's filter the row matches.
    ''' </summary>
    Private mdtFulcrums As System.Data.DataTable
    ''' <summary>
    ''' Shows rows whose State is anything but Expired; it is the data source bound to
    ''' tdbActiveFulcrums.
    ''' </summary>
    Private mdvActiveFulcrums As System.Data.DataView
    ''' <summary>
    ''' Shows only rows whose State equals Expired; it is the data source bound to
    ''' tdbExpiredFulcrums.
    ''' </summary>
    Private mdvExpiredFulcrums As System.Data.DataView
    Private moGridActiveFulcrums As VTUtility100.CGrid
    Private moGridExpiredFulcrums As VTUtility100.CGrid
    ''' <summary>
    ''' Each sort helper turns a header click into a Sort string for its own view, and is kept in
    ''' step with that view's current Sort.
    ''' </summary>
    Private moActiveFulcrumsSort As EvveRen.CCustomSort
    Private moExpiredFulcrumsSort As EvveRen.CCustomSort

    ' Form State

    Private mbShutdown As Boolean
    ''' <summary>
    ''' Set only at the end of a Load that did not throw; Shutdown writes settings back only when
    ''' this is True.
    ''' </summary>
    Private mbLoaded As Boolean

    ''' <summary>
    ''' Stored by Initialize and read in Load, so Initialize must run before the form is first
    ''' shown.
    ''' </summary>
    Private mnParentHandle As Integer

#End Region

#Region " Structures "

    ''' <summary>
    ''' Carries the symbol description of a double-clicked row to OnGridDoubleClick handlers; the
    ''' fields are ReadOnly, so the values are fixed once the constructor has run.
    ''' </summary>
    Friend Structure GridClickEventArgs
        Public ReadOnly bValidClick As Boolean
        Public ReadOnly sSymbol As String
        Public ReadOnly sCountry As String
        Public ReadOnly sExchange As String
        Public ReadOnly nSymbolType As DravoNo.enuSymbolType
        Public ReadOnly nPeriodicity As DravoNo.enuPeriodicity
        Public ReadOnly nCompression As Short

        Friend Sub New(ByVal sSymbol As String, ByVal sCountry As String, _
                    ByVal sExchange As String, _
                    ByVal nSymbolType As DravoNo.enuSymbolType, _
                    ByVal nPeriodicity As DravoNo.enuPeriodicity, _
                    ByVal nCompression As Short, ByVal bValidClick As Boolean)

            Me.sSymbol = sSymbol
            Me.sCountry = sCountry
            Me.sExchange = sExchange
            Me.nSymbolType = nSymbolType
            Me.nPeriodicity = nPeriodicity
            Me.nCompression = nCompression
            Me.bValidClick = bValidClick
        End Sub
    End Structure

#End Region

#Region " Constants "

    ''' <summary>
    ''' INI section and item names under which the two views' Sort strings are saved by Shutdown and
    ''' read back by Initialize; the Activate flag is kept in the separate "Settings" section.
    ''' </summary>
    Private Const INI_SECTION_SETTINGS As String = "Fulcrum List Settings"
    Private Const INI_ITEM_ACTIVE_FULCRUMS_SORT As String = "Active Fulcrums Sort"
    Private Const INI_ITEM_EXPIRED_FULCRUMS_SORT As String = "Expired Fulcrums Sort"

#End Region

#Region " Events "

    ''' <summary>
    ''' Raised when a grid row is double-clicked, with that row's symbol, exchange and chart period
    ''' details.
    ''' </summary>
    Friend Event OnGridDoubleClick(ByVal sender As Object, ByVal e As GridClickEventArgs)
    Friend Event OnEditFulcrum(ByVal nFulcrumID As Integer)
    Friend Event OnDeleteFulcrum(ByVal nFulcrumID As Integer)
    ''' <summary>
    ''' Only the expired-grid menu raises this, and it always passes True.
    ''' </summary>
    Friend Event OnDeleteAllFulcrums(ByVal bExpired As Boolean)
    ''' <summary>
    ''' Carries the new checked state of chkActivate to the host.
    ''' </summary>
    Friend Event OnActivateFulcrums(ByVal bActive As Boolean)

#End Region

    Protected Overrides Sub TranslateForm()
        Me.Text = TL("Fulcrum / Trendline Trading Manager")
        cmdClose.Text = TL("Close")
    End Sub


    ''' <summary>
    ''' Setting Checked from the stored value in Initialize and Load also fires this handler
    ''' whenever that value differs from the current one, so the host can get this event before the
    ''' user touches the box.
    ''' </summary>
    Private Sub chkActivate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkActivate.CheckedChanged
        Dim sNativeStack As String = String.Empty
        Try
            RaiseEvent OnActivateFulcrums(Me.chkActivate.Checked)

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Restores the Activate flag and the window position, then makes the form a child of the
    ''' window whose handle Initialize stored.
    ''' </summary>
    Private Sub frmFulcrumList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sNativeStack As String = String.Empty
        Try
            Dim oINI As New VTUtility100.CIni(EvveRen.CDBUtils.BrokerageDBPath, EvveRen.CDBUtils.INITableName)
            chkActivate.Checked = oINI.LoadData("Settings", "Activate", True)

            oINI.RestoreFormPosition(Me, Me.Location, Me.Size)
            oINI.Dispose()

            ' Set ourself as a child window of VT Trader
            EvveRen.CFormUtils.SetParentWindow(mnParentHandle, Me.Handle.ToInt32)

            ' Reached only if every step above succeeded; otherwise Shutdown will skip saving
            ' settings that were never restored.
            mbLoaded = True

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Unless Shutdown has set mbShutdown, closing is cancelled and the form only hidden, so its
    ''' table and views survive for the next time it is shown.
    ''' </summary>
    Private Sub frmFulcrumList_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim sNativeStack As String = String.Empty
        Try
            If Not mbShutdown Then
                Me.Hide()
                e.Cancel = True
                Return
            End If

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Goes through Closing, so before Shutdown this just hides the form.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Dim sNativeStack As String = String.Empty
        Try
            Me.Close()

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' A header click asks the sort helper for a Sort string based on the clicked column. The view
    ''' is re-sorted with it, and the helper is then given the resulting Sort back so its state
    ''' matches the view. Shutdown saves this string, and Initialize uses it as the starting order.
    ''' </summary>
    Private Sub tdbActiveFulcrums_HeadClick(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles tdbActiveFulcrums.HeadClick
        Dim sNativeStack As String = String.Empty
        Try
            ' SelectRow(-1) runs before the view's order changes.
            moGridActiveFulcrums.SelectRow(-1)

            ' Sort using the OrderBy clause provided by the sort class
            mdvActiveFulcrums.Sort = moActiveFulcrumsSort.GetSort( _
            tdbActiveFulcrums.Splits(0).DisplayColumns(e.ColIndex))

            moActiveFulcrumsSort.SetSort(tdbActiveFulcrums.Splits(0).DisplayColumns, mdvActiveFulcrums.Sort)

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub tdbExpiredFulcrums_HeadClick(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles tdbExpiredFulcrums.HeadClick
        Dim sNativeStack As String = String.Empty
        Try
            moGridExpiredFulcrums.SelectRow(-1)

            ' Sort using the OrderBy clause provided by the sort class
            mdvExpiredFulcrums.Sort = moExpiredFulcrumsSort.GetSort( _
            tdbExpiredFulcrums.Splits(0).DisplayColumns(e.ColIndex))

            moExpiredFulcrumsSort.SetSort(tdbExpiredFulcrums.Splits(0).DisplayColumns, mdvExpiredFulcrums.Sort)

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' On a right click the active-grid menu always opens, but its Edit and Delete items are
    ''' visible only when a row is selected, since both read SelectedRows(0).
    ''' </summary>
    Private Sub tdbActiveFulcrums_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tdbActiveFulcrums.MouseUp
        Dim sNativeStack As String = String.Empty
        Try
            If e.Button = System.Windows.Forms.MouseButtons.Right Then
                mnuEditFulcrum.Visible = Me.tdbActiveFulcrums.SelectedRows.Count > 0
                mnuDeleteActiveFulcrum.Visible = mnuEditFulcrum.Visible
                Me.mnuActiveFulcrums.Show(Me.tdbActiveFulcrums, New Drawing.Point(e.X, e.Y))
            End If

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' The expired-grid menu opens only when the view has rows and one of them is selected;
    ''' otherwise a right click does nothing.
    ''' </summary>
    Private Sub tdbExpiredFulcrums_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tdbExpiredFulcrums.MouseUp
        Dim sNativeStack As String = String.Empty
        Try
            If Me.mdvExpiredFulcrums.Count = 0 Then Exit Sub

            If e.Button = System.Windows.Forms.MouseButtons.Right Then
                If Me.tdbExpiredFulcrums.SelectedRows.Count > 0 Then
                    Me.mnuExpiredFulcrums.Show(Me.tdbExpiredFulcrums, New Drawing.Point(e.X, e.Y))
                End If
            End If

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' The row index is checked against the view's Count before GridFormatText reads the view, so
    ''' out-of-range rows keep the grid's own text.
    ''' </summary>
    Private Sub tdbActiveFulcrums_FormatText(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles tdbActiveFulcrums.FormatText
        Dim sNativeStack As String = String.Empty
        Try
            If e.Row < 0 Or e.Row >= Me.mdvActiveFulcrums.Count Then Return
            GridFormatText(sender, e, mdvActiveFulcrums)

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub tdbExpiredFulcrums_FormatText(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles tdbExpiredFulcrums.FormatText
        Dim sNativeStack As String = String.Empty
        Try
            If e.Row < 0 Or e.Row >= Me.mdvExpiredFulcrums.Count Then Return
            GridFormatText(sender, e, mdvExpiredFulcrums)

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub
    ''' <summary>
    ''' Replaces the displayed text of the columns that InitializeGrids flagged for FormatText,
    ''' reading raw values from the given view at e.Row. Columns not matched below keep their
    ''' default text.
    ''' </summary>
    Private Sub GridFormatText(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FormatTextEventArgs, ByVal dvDataView As DataView)
        Dim sNativeStack As String = String.Empty
        Try
            Dim sCol As String = e.Column.DataField

            ' State is stored as a number and shown as a word; a value matching none of the five
            ' cases leaves e.Value unchanged.
            If StrComp(sCol, "State", CompareMethod.Text) = 0 Then

                Select Case CType(dvDataView.Item(e.Row).Item(sCol), DravoNo.IFulcrum.enuFulcrumState)
                    Case DravoNo.IFulcrum.enuFulcrumState.Active
                        e.Value = DravoNo.modLocalize.TL("Active")

                    Case DravoNo.IFulcrum.enuFulcrumState.Armed
                        e.Value = DravoNo.modLocalize.TL("Armed")

                    Case DravoNo.IFulcrum.enuFulcrumState.Expired
                        e.Value = DravoNo.modLocalize.TL("Expired")

                    Case DravoNo.IFulcrum.enuFulcrumState.Fired
                        e.Value = DravoNo.modLocalize.TL("Fired")

                    Case DravoNo.IFulcrum.enuFulcrumState.InTrade
                        e.Value = DravoNo.modLocalize.TL("In Trade")

                End Select
                Return
            ElseIf StrComp(sCol, "PeriodsRemaining", CompareMethod.Text) = 0 Or StrComp(sCol, "PeriodsActive", CompareMethod.Text) = 0 Then

                Dim bIndefinite As Boolean = CType(dvDataView.Item(e.Row).Item("AlwaysActive"), Boolean)
                Dim nPeriodsActive As Integer = CType(dvDataView.Item(e.Row).Item(sCol), Integer)

                If bIndefinite Then
                    e.Value = DravoNo.modLocalize.TL("Indefinite")
                Else
                    e.Value = nPeriodsActive.ToString
                End If
                Return
            ElseIf StrComp(sCol, "OrderAction", CompareMethod.Text) = 0 Then

                ' OrderAction is stored as Int16 and widened to Int32 here. Each matched case
                ' returns at once, so only values outside the three cases reach the "Unknown" text
                ' below.
                Select Case CType(dvDataView.Item(e.Row).Item("OrderAction"), Int32)
                    Case DravoNo.IFulcrum.enuFulcrumTradeCondition.LongOrShort
                        e.Value = DravoNo.modLocalize.TL("Long or Short")
                        Return
                    Case DravoNo.IFulcrum.enuFulcrumTradeCondition.Long
                        e.Value = DravoNo.modLocalize.TL("Long")
                        Return
                    Case DravoNo.IFulcrum.enuFulcrumTradeCondition.Short
                        e.Value = DravoNo.modLocalize.TL("Short")
                        Return
                End Select

                e.Value = DravoNo.modLocalize.TL("Unknown")

            End If

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' SelectedRows(0) is a row index into mdvActiveFulcrums in its current filter and sort order,
    ''' which is the order the bound grid displays.
    ''' </summary>
    Private Sub tdbActiveFulcrums_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tdbActiveFulcrums.DoubleClick
        Dim sNativeStack As String = String.Empty
        Try
            If Me.tdbActiveFulcrums.SelectedRows.Count > 0 Then
                Dim nRow As Integer = Me.tdbActiveFulcrums.SelectedRows(0)
                Dim sSymbol As String = CStr(Me.mdvActiveFulcrums.Item(nRow)("Symbol"))
                Dim sCountry As String = CStr(Me.mdvActiveFulcrums.Item(nRow)("Country"))
                Dim sExchange As String = CStr(Me.mdvActiveFulcrums.Item(nRow)("Exchange"))
                Dim nSymbolType As DravoNo.enuSymbolType = CType(Me.mdvActiveFulcrums.Item(nRow)("SymbolType"), DravoNo.enuSymbolType)
                Dim nPeriodicity As DravoNo.enuPeriodicity = CType(Me.mdvActiveFulcrums.Item(nRow)("Periodicity"), DravoNo.enuPeriodicity)
                Dim nCompression As Short = CShort(Me.mdvActiveFulcrums.Item(nRow)("Compression"))

                ' The last argument repeats the If test, so bValidClick is True whenever this
                ' event is raised.
                RaiseEvent OnGridDoubleClick(Me, New GridClickEventArgs(sSymbol, sCountry, sExchange, nSymbolType, nPeriodicity, nCompression, Me.tdbActiveFulcrums.SelectedRows.Count > 0))
            End If

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Same as the active-grid double click, but reads the row from mdvExpiredFulcrums.
    ''' </summary>
    Private Sub tdbExpiredFulcrums_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tdbExpiredFulcrums.DoubleClick
        Dim sNativeStack As String = String.Empty
        Try
            If Me.tdbExpiredFulcrums.SelectedRows.Count > 0 Then
                Dim nRow As Integer = Me.tdbExpiredFulcrums.SelectedRows(0)
                Dim sSymbol As String = CStr(Me.mdvExpiredFulcrums.Item(nRow)("Symbol"))
                Dim sCountry As String = CStr(Me.mdvExpiredFulcrums.Item(nRow)("Country"))
                Dim sExchange As String = CStr(Me.mdvExpiredFulcrums.Item(nRow)("Exchange"))
                Dim nSymbolType As DravoNo.enuSymbolType = CType(Me.mdvExpiredFulcrums.Item(nRow)("SymbolType"), DravoNo.enuSymbolType)
                Dim nPeriodicity As DravoNo.enuPeriodicity = CType(Me.mdvExpiredFulcrums.Item(nRow)("Periodicity"), DravoNo.enuPeriodicity)
                Dim nCompression As Short = CShort(Me.mdvExpiredFulcrums.Item(nRow)("Compression"))

                RaiseEvent OnGridDoubleClick(Me, New GridClickEventArgs(sSymbol, sCountry, sExchange, nSymbolType, nPeriodicity, nCompression, Me.tdbExpiredFulcrums.SelectedRows.Count > 0))
            End If

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Only raises OnDeleteFulcrum; the row leaves the grid when the host later calls RemoveFulcrum
    ''' or updates its State.
    ''' </summary>
    Private Sub mnuDeleteActiveFulcrum_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDeleteActiveFulcrum.Click
        Dim sNativeStack As String = String.Empty
        Try
            If Me.tdbActiveFulcrums.SelectedRows.Count > 0 Then
                Dim nRow As Integer = Me.tdbActiveFulcrums.SelectedRows(0)
                Dim nFulcrumID As Integer = CInt(Me.mdvActiveFulcrums.Item(nRow)("FulcrumID"))
                RaiseEvent OnDeleteFulcrum(nFulcrumID)
            Else
                MsgBox(TL("Select a fulcrum to delete."), MsgBoxStyle.Information, TL("Delete Fulcrum"))
            End If

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Deletion of a single expired row is likewise left to the OnDeleteFulcrum handler.
    ''' </summary>
    Private Sub mnuDeleteExipredFulcrum_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDeleteExipredFulcrum.Click
        Dim sNativeStack As String = String.Empty
        Try
            If Me.tdbExpiredFulcrums.SelectedRows.Count > 0 Then
                Dim nRow As Integer = Me.tdbExpiredFulcrums.SelectedRows(0)
                Dim nFulcrumID As Integer = CInt(Me.mdvExpiredFulcrums.Item(nRow)("FulcrumID"))
                RaiseEvent OnDeleteFulcrum(nFulcrumID)
            Else
                MsgBox(TL("Select a fulcrum to delete."), MsgBoxStyle.Information, TL("Delete Fulcrum"))
            End If

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub mnuDeleteAllExipredFulcrum_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDeleteAllExipredFulcrum.Click
        Dim sNativeStack As String = String.Empty
        Try
            ' The busy mouse state spans the OnDeleteAllFulcrums handlers, since RaiseEvent
            ' returns only after they have run.
            modMain.goMouse.Busy()

            RaiseEvent OnDeleteAllFulcrums(True)

            modMain.goMouse.Done()
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Edit in the active grid's menu; the FulcrumID column is the key the host uses to find the
    ''' fulcrum.
    ''' </summary>
    Private Sub mnuEditFulcrum_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEditFulcrum.Click
        Dim sNativeStack As String = String.Empty
        Try
            If Me.tdbActiveFulcrums.SelectedRows.Count > 0 Then
                Dim nRow As Integer = Me.tdbActiveFulcrums.SelectedRows(0)
                Dim nFulcrumID As Integer = CInt(Me.mdvActiveFulcrums.Item(nRow)("FulcrumID"))
                RaiseEvent OnEditFulcrum(nFulcrumID)
            Else
                MsgBox(TL("Select a fulcrum to edit."), MsgBoxStyle.Information, TL("Edit Fulcrum"))
            End If

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Edit for expired rows, reading FulcrumID from mdvExpiredFulcrums.
    ''' </summary>
    Private Sub mnuEditExpiredFulcrum_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEditExpiredFulcrum.Click
        Dim sNativeStack As String = String.Empty
        Try
            If Me.tdbExpiredFulcrums.SelectedRows.Count > 0 Then
                Dim nRow As Integer = Me.tdbExpiredFulcrums.SelectedRows(0)
                Dim nFulcrumID As Integer = CInt(Me.mdvExpiredFulcrums.Item(nRow)("FulcrumID"))
                RaiseEvent OnEditFulcrum(nFulcrumID)
            Else
                MsgBox(TL("Select a fulcrum to edit."), MsgBoxStyle.Information, TL("Edit Fulcrum"))
            End If

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' The steps run in order. The table must exist before the views are built on it, and the views
    ''' need their Sort before the sort helpers copy it. InitializeGrids binds the views, and the
    ''' fulcrums are added last, so they appear in grids that are already bound and sorted. Unlike
    ''' the event handlers, this method has no exception filter, so errors go to the caller.
    ''' </summary>
    Friend Sub Initialize(ByVal colFulcrums As SortedList, ByVal nParentHandle As Integer)
        Dim oINI As New VTUtility100.CIni(EvveRen.CDBUtils.BrokerageDBPath, EvveRen.CDBUtils.INITableName)
        Dim oFulcrum As DravoNo.IFulcrum

        mnParentHandle = nParentHandle

        chkActivate.Checked = oINI.LoadData("Settings", "Activate", True)

        InitializeDataTable()

        ' Create a data view for each palate
        mdvActiveFulcrums = New DataView(mdtFulcrums)
        ' The filter compares the enum's integer value. A row whose State later becomes Expired
        ' drops out of this view and appears in mdvExpiredFulcrums without any other step.
        mdvActiveFulcrums.RowFilter = "[State] <> " & CInt(DravoNo.IFulcrum.enuFulcrumState.Expired)
        mdvExpiredFulcrums = New DataView(mdtFulcrums)
        mdvExpiredFulcrums.RowFilter = "[State] = " & CInt(DravoNo.IFulcrum.enuFulcrumState.Expired)

        ' Grab the sort orders from the ini
        mdvActiveFulcrums.Sort = oINI.LoadData(INI_SECTION_SETTINGS, INI_ITEM_ACTIVE_FULCRUMS_SORT, "[DateActivated] Desc")
        mdvExpiredFulcrums.Sort = oINI.LoadData(INI_SECTION_SETTINGS, INI_ITEM_EXPIRED_FULCRUMS_SORT, "[DateExpired] Desc")

        moActiveFulcrumsSort = New EvveRen.CCustomSort
        moExpiredFulcrumsSort = New EvveRen.CCustomSort
        moActiveFulcrumsSort.SetSort(Me.tdbActiveFulcrums.Splits(0).DisplayColumns, Me.mdvActiveFulcrums.Sort)
        moExpiredFulcrumsSort.SetSort(Me.tdbExpiredFulcrums.Splits(0).DisplayColumns, Me.mdvExpiredFulcrums.Sort)

        InitializeGrids(oINI)

        oINI.Dispose()

        ' Fulcrums
        For Each oFulcrum In colFulcrums.Values
            AddFulcrum(oFulcrum)
        Next oFulcrum

    End Sub

    ''' <summary>
    ''' Setting mbShutdown first lets the Close at the end pass through the Closing handler instead
    ''' of being turned into a hide.
    ''' </summary>
    Friend Sub Shutdown()
        mbShutdown = True
        If Not moActiveFulcrumsSort Is Nothing Then moActiveFulcrumsSort.Dispose()
        If Not moExpiredFulcrumsSort Is Nothing Then moExpiredFulcrumsSort.Dispose()

        ' Save off positioning information
        If mbLoaded Then
            Dim oINI As New VTUtility100.CIni(EvveRen.CDBUtils.BrokerageDBPath, EvveRen.CDBUtils.INITableName)
            oINI.SaveData("Settings", "Activate", Me.chkActivate.Checked)
            oINI.SaveData(INI_SECTION_SETTINGS, INI_ITEM_ACTIVE_FULCRUMS_SORT, Me.mdvActiveFulcrums.Sort)
            oINI.SaveData(INI_SECTION_SETTINGS, INI_ITEM_EXPIRED_FULCRUMS_SORT, Me.mdvExpiredFulcrums.Sort)

            VTUtility100.CGrid.SaveGrid(oINI, Me.tdbActiveFulcrums)
            VTUtility100.CGrid.SaveGrid(oINI, Me.tdbExpiredFulcrums)

            oINI.SaveFormPosition(Me)
            oINI.Dispose()
        End If

        Me.Close()
    End Sub

#Region " Public Interface "

    ''' <summary>
    ''' A Nothing argument is ignored. An ID already in the table is routed to UpdateFulcrum,
    ''' because FulcrumID is the table's primary key and adding a second row with it would fail.
    ''' </summary>
    Friend Sub AddFulcrum(ByVal oFulcrum As DravoNo.IFulcrum)

        Dim dv As New DataView(Me.mdtFulcrums)
        If oFulcrum Is Nothing Then Return
        ' If we already have a fulcrum with this id then this is actually
        ' just an update of the settings.
        dv.RowFilter = "[FulcrumID] = " & CStr(oFulcrum.FulcrumID)
        If dv.Count > 0 Then
            Me.UpdateFulcrum(oFulcrum)
            GoTo CleanUp
        End If

        Dim dr As DataRow = Me.mdtFulcrums.NewRow

        ' Add the new fulcrum to the table
        dr("FulcrumID") = oFulcrum.FulcrumID
        dr("AlwaysActive") = oFulcrum.AlwaysActive
        dr("State") = oFulcrum.State
        dr("AccountName") = oFulcrum.AccountName
        dr("Symbol") = oFulcrum.Symbol
        dr("Country") = oFulcrum.Country
        dr("Exchange") = oFulcrum.Exchange
        dr("SymbolType") = oFulcrum.SymbolType
        dr("Periodicity") = oFulcrum.Periodicity
        dr("Compression") = oFulcrum.Compression
        dr("DateActivated") = oFulcrum.DateActivated
        dr("DateExpired") = oFulcrum.DateExpired
        dr("Quantity") = oFulcrum.InitialQuantity 'shares quantity
        dr("OrderAction") = oFulcrum.TradeCondition
        dr("TradePlan") = oFulcrum.TradePlan
        dr("PeriodsActive") = oFulcrum.PeriodsActive
        dr("PeriodsRemaining") = oFulcrum.PeriodsRemaining
        dr("ReActivateCount") = oFulcrum.ReActivateCount
        ' Adding the row to the table makes it appear in whichever view's State filter it matches,
        ' placed by that view's Sort.
        Me.mdtFulcrums.Rows.Add(dr)

CleanUp:
        dv.Dispose()
        dv = Nothing

    End Sub

    ''' <summary>
    ''' Deletes the row whose FulcrumID matches; an unknown ID leaves the table unchanged. The row
    ''' disappears from whichever grid showed it.
    ''' </summary>
    Friend Sub RemoveFulcrum(ByVal nFulcrumID As Integer)

        Dim dv As New DataView(Me.mdtFulcrums)
        dv.RowFilter = "[FulcrumID] = " & CStr(nFulcrumID)
        If dv.Count > 0 Then
            dv(0).Delete()
        End If

        dv.Dispose()
        dv = Nothing

    End Sub

    ''' <summary>
    ''' Overwrites every column except FulcrumID on the matching row. An ID not in the table is
    ''' silently ignored and no row is added, so new fulcrums must go through AddFulcrum.
    ''' </summary>
    Friend Sub UpdateFulcrum(ByVal oFulcrum As DravoNo.IFulcrum)

        Dim dv As New DataView(mdtFulcrums)
        If oFulcrum Is Nothing Then Return
        dv.RowFilter = "[FulcrumID] = " & CStr(oFulcrum.FulcrumID)
        If dv.Count > 0 Then
            ' BeginEdit and EndEdit group the column writes, so the views re-filter and re-sort
            ' once at EndEdit. A State change to or from Expired moves the row between grids at
            ' that point.
            dv(0).BeginEdit()
            dv(0)("AlwaysActive") = oFulcrum.AlwaysActive
            dv(0)("AccountName") = oFulcrum.AccountName
            dv(0)("Symbol") = oFulcrum.Symbol
            dv(0)("Country") = oFulcrum.Country
            dv(0)("Exchange") = oFulcrum.Exchange
            dv(0)("SymbolType") = oFulcrum.SymbolType
            dv(0)("Periodicity") = oFulcrum.Periodicity
            dv(0)("Compression") = oFulcrum.Compression
            dv(0)("DateActivated") = oFulcrum.DateActivated
            dv(0)("DateExpired") = oFulcrum.DateExpired
            dv(0)("Quantity") = oFulcrum.InitialQuantity  'shares quantity
            dv(0)("OrderAction") = oFulcrum.TradeCondition
            dv(0)("State") = oFulcrum.State
            dv(0)("TradePlan") = oFulcrum.TradePlan
            dv(0)("PeriodsActive") = oFulcrum.PeriodsActive
            dv(0)("PeriodsRemaining") = oFulcrum.PeriodsRemaining
            dv(0)("ReActivateCount") = oFulcrum.ReActivateCount
            dv(0).EndEdit()
        End If

        dv.Dispose()
        dv = Nothing

    End Sub

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Empties the table, and with it both views and grids.
    ''' </summary>
    Friend Function ClearFulcrums() As Boolean
        mdtFulcrums.Clear()
    End Function

    ''' <summary>
    ''' The columns here are the names every other method reads and writes; FulcrumID becomes the
    ''' primary key, which enforces one row per fulcrum.
    ''' </summary>
    Private Sub InitializeDataTable()

        Dim colPrimaryKey(0) As DataColumn

        mdtFulcrums = New DataTable("Fulcrums")
        mdtFulcrums.Columns.Add("FulcrumID", System.Type.GetType("System.Int32"))
        ' State, SymbolType, Periodicity, Compression and OrderAction are kept as Int16 numbers
        ' and turned back into enums, or text, when they are read.
        mdtFulcrums.Columns.Add("State", System.Type.GetType("System.Int16"))
        mdtFulcrums.Columns.Add("AlwaysActive", System.Type.GetType("System.Boolean"))
        mdtFulcrums.Columns.Add("AccountName", System.Type.GetType("System.String"))
        mdtFulcrums.Columns.Add("Symbol", System.Type.GetType("System.String"))
        mdtFulcrums.Columns.Add("Country", System.Type.GetType("System.String"))
        mdtFulcrums.Columns.Add("Exchange", System.Type.GetType("System.String"))
        mdtFulcrums.Columns.Add("SymbolType", System.Type.GetType("System.Int16"))
        mdtFulcrums.Columns.Add("Periodicity", System.Type.GetType("System.Int16"))
        mdtFulcrums.Columns.Add("Compression", System.Type.GetType("System.Int16"))
        mdtFulcrums.Columns.Add("DateActivated", System.Type.GetType("System.DateTime"))
        mdtFulcrums.Columns.Add("DateExpired", System.Type.GetType("System.DateTime"))
        mdtFulcrums.Columns.Add("Quantity", System.Type.GetType("System.Single")) 'shares quantity
        mdtFulcrums.Columns.Add("OrderAction", System.Type.GetType("System.Int16"))
        mdtFulcrums.Columns.Add("TradePlan", System.Type.GetType("System.String"))
        mdtFulcrums.Columns.Add("PeriodsActive", System.Type.GetType("System.Int32"))
        mdtFulcrums.Columns.Add("PeriodsRemaining", System.Type.GetType("System.Int32"))
        mdtFulcrums.Columns.Add("ReActivateCount", System.Type.GetType("System.Int32"))

        colPrimaryKey(0) = mdtFulcrums.Columns("FulcrumID")
        mdtFulcrums.PrimaryKey = colPrimaryKey

    End Sub

    Private Sub InitializeGrids(ByVal oINI As VTUtility100.CIni)

        ' Nine default column widths per grid, passed to LoadGrid with the INI.
        Dim anActiveFulcrumWidths As Integer() = {100, 50, 140, 50, 70, 50, 100, 110, 110}
        Dim anExpiredFulcrumWidths As Integer() = {100, 50, 140, 50, 70, 140, 80, 100, 110}

        ' Initialize the grids
        VTUtility100.CGrid.InitGrid(Me.tdbActiveFulcrums)
        VTUtility100.CGrid.InitGrid(Me.tdbExpiredFulcrums)

        VTUtility100.CGrid.LoadGrid(oINI, Me.tdbActiveFulcrums, anActiveFulcrumWidths)
        VTUtility100.CGrid.LoadGrid(oINI, Me.tdbExpiredFulcrums, anExpiredFulcrumWidths)

        moGridActiveFulcrums = New VTUtility100.CGrid(Me.tdbActiveFulcrums, VTUtility100.CGrid.enuMultiSelect.None, True)
        moGridExpiredFulcrums = New VTUtility100.CGrid(Me.tdbExpiredFulcrums, VTUtility100.CGrid.enuMultiSelect.None, True)

        ' NOTE: Must put this here, otherwise, the active grid will clear the
        ' expired grid selection when switching from one grid to the other.
        moGridActiveFulcrums.PageOneRow = True
        moGridExpiredFulcrums.PageOneRow = True

        Me.tdbActiveFulcrums.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.NoMarquee
        Me.tdbExpiredFulcrums.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.NoMarquee

        Me.tdbActiveFulcrums.AllowColSelect = False
        Me.tdbExpiredFulcrums.AllowColSelect = False

        ' Enable events for grid format text
        Me.tdbActiveFulcrums.Splits(0).DisplayColumns("State").DataColumn.NumberFormat = "FormatText Event"
        Me.tdbActiveFulcrums.Splits(0).DisplayColumns("Order Action").DataColumn.NumberFormat = "FormatText Event"
        Me.tdbActiveFulcrums.Splits(0).DisplayColumns("Periods Remaining").DataColumn.NumberFormat = "FormatText Event"
        Me.tdbExpiredFulcrums.Splits(0).DisplayColumns("Periods Active").DataColumn.NumberFormat = "FormatText Event"
        Me.tdbExpiredFulcrums.Splits(0).DisplayColumns("Order Action").DataColumn.NumberFormat = "FormatText Event"

        ' Binding comes last, after the grids are configured and the flagged columns are set up,
        ' so the first display already uses the formatted text.
        Me.tdbActiveFulcrums.SetDataBinding(mdvActiveFulcrums, "", True)
        Me.tdbExpiredFulcrums.SetDataBinding(mdvExpiredFulcrums, "", True)

    End Sub

#End Region

End Class
