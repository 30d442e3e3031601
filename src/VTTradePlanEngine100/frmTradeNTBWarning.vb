' Shows a warning dialog about how stops behave on non-time-based charts. The caller first calls
' Initialize with the paper flag and the chart window handle, then shows the form, and after it
' closes reads the "do not show" choice through GetValues. Initialize sets the mode that picks the
' texts, the visible controls and the link target. Load parents the form to the stored chart
' handle and restores its saved position, and Closing saves the position again. Each handler logs
' exceptions that pass the FilterNativeException filter, adding the native stack text from sStack.
Imports System.Runtime.InteropServices
Imports DravoNo.modOTError

Public Class frmTradeNTBWarning
    Inherits DravoNo.frmBase

    ''' <summary>
    ''' Set only by Initialize. True selects the paper wording, shows the checkbox and Cancel, and
    ''' picks the "NTBTrading" link key.
    ''' </summary>
    Private mbPaper As Boolean
    ''' <summary>
    ''' Read in Load as the parent window, so Initialize must run before the form is shown, or the
    ''' value is still 0.
    ''' </summary>
    Private mnActiveChartHandle As Integer

    Protected Overrides Sub TranslateForm()

        Me.Text = DravoNo.modLocalize.TL("Non-Time Based Chart Warning")
        chkDoNotShow.Text = DravoNo.modLocalize.TL("Do not show this warning again.")
        cmdCancel.Text = DravoNo.modLocalize.TL("Cancel")
        cmdOK.Text = DravoNo.modLocalize.TL("OK")

    End Sub

    Private Sub frmTradeClose_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        Dim sStack As String = String.Empty
        Try
            Dim oINI As VTUtility100.CIni

            ' Opened here and disposed in the Finally below, so the INI object is released even
            ' when parenting or restoring the position throws.
            oINI = New VTUtility100.CIni(EvveRen.CDBUtils.BrokerageDBPath, EvveRen.CDBUtils.INITableName)
            Try
                'sets the MDI parent window
                EvveRen.CFormUtils.SetParentWindow(mnActiveChartHandle, Me.Handle.ToInt32)
                'restore form position
                oINI.RestoreFormPosition(Me, Me.Location, Me.Size)
            Finally
                oINI.Dispose()
            End Try
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStack)
            ' Passes True as the last LogError argument here and in the click handlers, while
            ' Initialize and GetValues pass False.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, True)
        End Try
    End Sub

    Private Sub frmTradeClose_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        Dim sStack As String = String.Empty
        Try
            Dim oINI As VTUtility100.CIni

            ' Saves on every close, whether the form was closed by OK, by Cancel or by the
            ' window's close box.
            oINI = New VTUtility100.CIni(EvveRen.CDBUtils.BrokerageDBPath, EvveRen.CDBUtils.INITableName)
            Try
                'save form position
                oINI.SaveFormPosition(Me)
            Finally
                oINI.Dispose()
            End Try
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, True)
        End Try
    End Sub

    Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancel.Click

        Dim sStack As String = String.Empty
        Try
            ' DialogResult is set before Close, so a caller using ShowDialog receives Cancel.
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, True)
        End Try
    End Sub

    Private Sub cmdOK_Click(sender As System.Object, e As System.EventArgs) Handles cmdOK.Click

        Dim sStack As String = String.Empty
        Try
            ' Returns OK to the caller, the only result a non-paper dialog can give from its
            ' buttons, since Cancel is hidden there.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, True)
        End Try
    End Sub

    Private Sub lnkLearnMore_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkLearnMore.LinkClicked

        Dim sStack As String = String.Empty
        Try
            ' Looks up the URL in section "URLS" of the web INI file under the app path, using key
            ' "NTBTrading" in paper mode and "NTBKey" otherwise.
            VTUtility100.CUtility.JumpToWeb("", VTUtility100.modAppUtils.AppPath & EvveRen.CDBUtils.WebINIPath, "URLS", VTUtility100.modUtility.TIIf(mbPaper, "NTBTrading", "NTBKey"), "")
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, True)
        End Try
    End Sub

    Public Sub Initialize(ByVal bPaper As Boolean, ByVal nActiveChartHandle As Integer)

        Dim sStack As String = String.Empty
        Try
            mbPaper = bPaper

            mnActiveChartHandle = nActiveChartHandle

            ' Both branches show a warning, but the learn-more prompt points either to trading
            ' information or to getting a key.
            If mbPaper Then
                lblOverview.Text = DravoNo.modLocalize.TL("WARNING: Stops in Non-Time Based Charts do not behave like Stops in bar or candle charts.  Since bars form after a specified amount of price action or volume movement, Stops may not be executed until price is well past the level of the Stop, which can lead to unexpected losses or reduced profits.")
                lblLearnMore.Text = DravoNo.modLocalize.TL("to learn more about trading Non-Time Based Charts.")
            Else
                lblOverview.Text = DravoNo.modLocalize.TL("WARNING: Stops in Non-Time Based Charts do not behave like Stops in bar or candle charts.  Since bars form after a specified amount of price action or volume movement has occurred, Stops may not be executed until price is well past the level of the Stop, which can lead to unexpected losses or reduced profits.")
                lblLearnMore.Text = DravoNo.modLocalize.TL("to obtain a Key to enable trading in Non-Time Based Charts.")
            End If
            ' With mbPaper False the checkbox and Cancel are hidden, so the user can only press OK
            ' and cannot change the checkbox.
            chkDoNotShow.Visible = mbPaper
            cmdCancel.Visible = mbPaper
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the checkbox directly, so call it after the dialog closes but before the form is
    ''' disposed.
    ''' </summary>
    Public Sub GetValues(ByRef bNoNTBWarning As Boolean)

        Dim sStack As String = String.Empty
        Try
            bNoNTBWarning = chkDoNotShow.Checked
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
        End Try
    End Sub
End Class
