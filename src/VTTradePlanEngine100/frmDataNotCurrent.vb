' Dialog that warns the user their data is not current and asks whether to go on. Cancel and
' Submit each set the form's DialogResult and close it, so the caller learns the choice from that
' result. GetValue then reports, from the check box, whether this warning should keep being shown.
Imports DravoNo.modLocalize
Imports DravoNo.modOTError

Public Class frmDataNotCurrent
    Inherits DravoNo.frmBase

    ''' <summary>
    ''' Overrides the base form's hook. Every caption the user sees is set here through TL, so any
    ''' new control with text needs a line here as well.
    ''' </summary>
    Protected Overrides Sub TranslateForm()
        Text = TL("Data Not Current")
        lblOverview.Text = TL("Your data is not current.  Are you sure you want to proceed?")
        chkDoNotShow.Text = TL("Do not show this message again.")
        cmdCancel.Text = TL("Cancel")
        cmdSubmit.Text = TL("Submit")
    End Sub

    '************************************************************************************************
    ' procedure : cmdCancel_Click
    ' purpose   :
    '************************************************************************************************
    '
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Const PROCEDURE_NAME = "cmdCancel_Click"

        Dim nativeError As String = String.Empty

        Try

            ' Cancel means do not proceed. The result is set before Close so the caller reads
            ' Cancel rather than the default.
            DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()

            ' need to close the form in a way that does not cause the end of the application
            Exit Sub

        Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), nativeError)
            ' The catch runs only when FilterNativeException returns True, and that call also
            ' fills nativeError with the native details appended here.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & nativeError, True)
        End Try

    End Sub

    '************************************************************************************************
    ' procedure : cmdSubmit_Click
    ' purpose   :
    '************************************************************************************************
    '
    Private Sub cmdSubmit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSubmit.Click
        Const PROCEDURE_NAME = "cmdSubmit_Click"

        Dim nativeError As String = String.Empty

        Try

            ' OK means the user chose to proceed even though the data is stale.
            DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()

            ' need to close the form in a way that does not cause the end of the application
            Exit Sub

        Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), nativeError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & nativeError, True)
        End Try

    End Sub

    '************************************************************************************************
    ' procedure : GetValue
    ' purpose   :
    '************************************************************************************************
    '
    Public Function GetValue() As Boolean
        Const PROCEDURE_NAME = "GetValue"

        Dim nativeError As String = String.Empty

        Try

            ' Inverted on purpose: an unchecked box returns True (keep showing the warning), and a
            ' checked box returns False.
            GetValue = Not Me.chkDoNotShow.Checked

            Exit Function

        Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), nativeError)
            ' After logging, the function ends without assigning GetValue, so it returns the
            ' Boolean default False.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & nativeError, False)
        End Try

    End Function

End Class
