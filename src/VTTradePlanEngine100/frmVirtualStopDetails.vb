Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports DravoNo.modLocalize

Friend Class frmVirtualStopDetails
    Inherits DravoNo.frmBase

    ''' <summary>
    ''' Each fixed caption goes through TL so the form shows it in the user's language; the
    ''' ampersand in "&amp;Close" makes C the button's access key (Alt+C).
    ''' </summary>
    Protected Overrides Sub TranslateForm()
        Me.Text = TL("Stop Details")
        Me.lblCurrent.Text = TL("Current Bar's Level:")
        Me.lblNext.Text = TL("Next Bar's Level:")
        Me.cmdClose.Text = TL("&Close")
    End Sub
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Dim sNativeStack As String = String.Empty
        ' Only an exception that FilterNativeException accepts is caught here, and it is logged
        ' with the native stack that the filter fills into sNativeStack; any other exception
        ' leaves the handler unhandled.
        Try
            Me.Close()
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeStack)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sNativeStack, True)
        End Try
    End Sub
    ''' <summary>
    ''' Both levels are rounded to six decimals for display only, and Show opens the form modeless,
    ''' so the caller goes on at once.
    ''' </summary>
    Friend Sub ShowStopDetails(ByVal sStopName As String, ByVal dCurrentLevel As Double, ByVal dNextLevel As Double, ByVal fThreshold As Single)
        Me.fraStopDetails.Text = TL("Stop Details For: %1", sStopName)
        ' Math.Round with no mode rounds midpoints to even, and ToString uses the current
        ' culture's decimal separator.
        Me.lblCurrentLevel.Text = Math.Round(dCurrentLevel, 6).ToString
        Me.lblNextLevel.Text = Math.Round(dNextLevel, 6).ToString
        Me.Show()
    End Sub
End Class
