Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports DravoNo
Imports EvveRen

''' <summary>
''' Asks whether to close all open positions. Call Initialize before showing it, then read
''' DialogResult and GetValues. Its position and size are remembered in the brokerage INI table
''' between showings.
''' </summary>
Public Class frmTradeClose
    Inherits frmBase

    ''' <summary>
    ''' Set only by Initialize and used in Load, so Initialize must run before the form is shown.
    ''' Otherwise it is zero.
    ''' </summary>
    Private mnActiveChartHandle As Integer

    ''' <summary>
    ''' The overview label is not translated here because Initialize builds it from the symbol.
    ''' </summary>
    Protected Overrides Sub TranslateForm()
        Me.Text = TL("Close Positions?")
        Me.chkDoNotShow.Text = TL("Do not show trade confirmation again.")
        Me.cmdCancel.Text = TL("Cancel")
        Me.cmdSubmit.Text = TL("Submit")
    End Sub

    Private Sub frmTradeClose_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim sNativeExceptionInfo As String

        sNativeExceptionInfo = String.Empty

        ' The Catch filter runs before the stack unwinds, while DravoNo.modOTError.GetExceptionPointers still
        ' describes the exception. Exceptions the filter rejects propagate to the caller.
        Try

            Dim bIni As VTUtility100.CIni
            bIni = New VTUtility100.CIni(CDBUtils.BrokerageDBPath(), CDBUtils.INITableName())

            'set the parent window; this will guarantee that our dialog signs in at the top of the Z order with the app!
            CFormUtils.SetParentWindow(Me.mnActiveChartHandle, Me.Handle.ToInt32)

            'get the last position/size of the Form
            bIni.RestoreFormPosition(Me, Me.Location, Me.Size)

            bIni.Dispose()

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeExceptionInfo) = True

            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNativeExceptionInfo, True)

        End Try

    End Sub

    ''' <summary>
    ''' Runs on every close, including Cancel and the title-bar close button, so the position is
    ''' saved whatever the outcome.
    ''' </summary>
    Private Sub frmTradeClose_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Dim sNativeExceptionInfo As String

        sNativeExceptionInfo = String.Empty

        Try

            Dim bIni As VTUtility100.CIni
            bIni = New VTUtility100.CIni(CDBUtils.BrokerageDBPath(), CDBUtils.INITableName())

            'save our dialog's last position/size
            bIni.SaveFormPosition(Me)

            'clean up
            bIni.Dispose()

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeExceptionInfo) = True

            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNativeExceptionInfo, True)

        End Try

    End Sub
    ''' <summary>
    ''' For a modal dialog, setting DialogResult already ends ShowDialog. Close also covers a
    ''' modeless showing.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        Dim sNativeExceptionInfo As String

        sNativeExceptionInfo = String.Empty

        Try

            'notify our caller
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            'cleanup will occur on event triggered when form is closing
            Me.Close()

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeExceptionInfo) = True

            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNativeExceptionInfo, True)

        End Try

    End Sub

    Private Sub cmdSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSubmit.Click

        Dim sNativeExceptionInfo As String

        sNativeExceptionInfo = String.Empty

        Try

            'submit the information to our caller
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            'cleanup will occur on event triggered when form is closing
            Me.Close()

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeExceptionInfo) = True

            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNativeExceptionInfo, True)

        End Try

    End Sub
    ''' <summary>
    ''' sSymbol must not be Nothing, because its Length is read. In English, "DELL" gives "Are you
    ''' sure you want to close all positions for DELL?", and an empty symbol gives "...close all
    ''' positions?".
    ''' </summary>
    Public Sub Initialize(ByVal sSymbol As String, ByVal nActiveChartHandle As Integer)

        Dim sNativeExceptionInfo As String

        sNativeExceptionInfo = String.Empty

        Try

            'build the title of our form based on the symbol of the positions being closed
            Dim sTitle As String

            sTitle = TL("Are you sure you want to close all positions")
            If sSymbol.Length > 0 Then sTitle = sTitle & TL(" for %1", sSymbol)
            sTitle = sTitle & "?"

            Me.lblOverview.Text = sTitle

            ' Load reads this handle to parent the dialog, so it has to be stored before the form
            ' is shown.
            Me.mnActiveChartHandle = nActiveChartHandle

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeExceptionInfo) = True

            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNativeExceptionInfo, False)

        End Try

    End Sub
    ''' <summary>
    ''' Read after the dialog returns. If reading fails, the error is logged and
    ''' bNoTradeConfirmation keeps the caller's value.
    ''' </summary>
    Public Sub GetValues(ByRef bNoTradeConfirmation As Boolean)

        Dim sNativeExceptionInfo As String

        sNativeExceptionInfo = String.Empty

        Try

            'give the values back to our caller
            bNoTradeConfirmation = Me.chkDoNotShow.Checked

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeExceptionInfo) = True

            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNativeExceptionInfo, False)

        End Try

    End Sub

End Class
