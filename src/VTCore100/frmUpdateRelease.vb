' Asks the user, in a modal always-on-top dialog, whether to run the updater for a given release
' or pre-release, and reports the answer. UpdateRelease sets the texts, resets the answer and
' blocks in ShowDialog, while the button handlers only record state in fields it reads once the
' dialog closes. The recorded list index becomes a delay of 0, 7, 14 or 30 days in nNumDays.
Imports DravoNo
Imports System.Runtime.InteropServices.Marshal

<ComClass(frmUpdateReleaseClassID, frmUpdateReleaseInterfaceID)> _
Public Class frmUpdateRelease

    Private mbUpdateNow As Boolean
    ''' <summary>
    ''' Set only when the remind-later button is clicked and never reset by UpdateRelease, so a
    ''' dialog closed another way keeps the earlier value, 0 on a new form.
    ''' </summary>
    Private mnListIndex As Integer

    Public Function UpdateRelease(ByVal sRelease As String, ByVal bPreRelease As Boolean, ByRef nNumDays As Integer) As Boolean
        Dim bRet As Boolean

        Dim sWhere As String = String.Empty

        Try
            Me.Text = TL("Update to %1?", sRelease)
            lblReleaseInfo.Text = TL("A new %1 is available. " & vbCrLf & _
                    "Would you like to run the updater to get '%2'?", IIf(bPreRelease, "pre-release", "release"), sRelease)
            mbUpdateNow = False
            ' Preselects the second entry, which maps to 7 days below.
            cmbRemindMeLater.SelectedIndex = 1
            VTUtility100.CUtility.MakeWindowStayOnTop(Me.Handle, True)
            Me.ShowDialog()
            bRet = mbUpdateNow
            ' Example: index 3 gives 30 days; any other index, such as -1, leaves nNumDays as the
            ' caller passed it.
            Select Case mnListIndex
                Case 0
                    nNumDays = 0
                Case 1
                    nNumDays = 7
                Case 2
                    nNumDays = 14
                Case 3
                    nNumDays = 30
            End Select
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sWhere)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sWhere, False)
        End Try

        Return bRet

    End Function

    Private Sub cmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUpdate.Click
        Dim sWhere As String = String.Empty

        Try

            mbUpdateNow = True

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sWhere)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sWhere, True)
        End Try
        
    End Sub

    Private Sub cmdRemindMeLater_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemindMeLater.Click
        Dim sWhere As String = String.Empty

        Try
            mnListIndex = cmbRemindMeLater.SelectedIndex
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sWhere)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sWhere, True)
        End Try
    End Sub

    Protected Overrides Sub TranslateForm()

    End Sub
End Class
