' A modal confirmation dialog that lists the orders about to be submitted for a trade plan and
' asks the user to confirm them. The caller calls Initialize to fill the order list and size the
' form, shows the dialog, and then reads DialogResult, which is OK after Submit and Cancel after
' Cancel. GetValues then reports the "do not show again" choice. Each method logs only the
' exceptions its Catch filter accepts and lets the others propagate.
Imports System.Runtime.InteropServices
Imports DravoNo

Public Class frmTradeConfirm
    Inherits frmBase

    Protected Overrides Sub TranslateForm()
        Me.Text = TL("Trade Confirmation")
        Me.lblOverview.Text = TL("Are you sure you want to submit the following orders?")
        Me.chkDoNotShow.Text = TL("Do not show trade confirmation again.")
        Me.cmdCancel.Text = TL("Cancel")
        Me.cmdSubmit.Text = TL("Submit")
    End Sub

    ''' <summary>
    ''' DialogResult is set before Close so the caller that showed the dialog can tell a cancel from
    ''' a submit.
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

    ''' <summary>
    ''' Same pattern as cancel, but returns OK so the caller goes on to submit the orders.
    ''' </summary>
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
    ''' Orders are shown for the plan's CurrentStep only, and the form is measured after they are
    ''' added, because the size depends on the filled control.
    ''' </summary>
    Public Sub Initialize(ByVal oTradePlan As ITradePlan, ByVal aoPositions() As CPositionInfo, ByVal oDP As CNSDPBase, ByVal oIndicatorLib As CIndicatorLibBase)

        Dim sNativeExceptionInfo As String

        sNativeExceptionInfo = String.Empty

        Try

            'set the title of our trade orders control
            Me.ctlTradeOrders.Initialize(TL("Orders Being Submitted"))

            'Add our orders
            Me.ctlTradeOrders.DisplayOrders(oTradePlan, aoPositions, oDP, oIndicatorLib, oTradePlan.CurrentStep)

            'resize ourself to fit
            Dim nBorderHeight As Integer
            Dim nBorderWidth As Integer
            ' Width minus client width gives both side borders together, e.g. 400 - 384 = 16.
            nBorderWidth = (Me.Width - Me.ClientSize.Width)
            nBorderHeight = (Me.Height - Me.ClientSize.Height - nBorderWidth)

            Me.Height = (nBorderHeight + Me.ctlTradeOrders.Top + Me.ctlTradeOrders.ActualHeight + Me.ctlTradeOrders.Margin.Bottom + Me.cmdSubmit.Margin.Top + Me.cmdSubmit.Height + nBorderWidth)
            ' Form width is sized to the order table's preferred width plus 10 pixels of slack and
            ' the control's margins, so columns are not clipped.
            Me.Width = (nBorderWidth + Me.ctlTradeOrders.Margin.Left + (Me.ctlTradeOrders.tlpOrders.PreferredSize.Width + 10) + Me.ctlTradeOrders.Margin.Right)

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeExceptionInfo) = True

            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNativeExceptionInfo, False)

        End Try

    End Sub
    ''' <summary>
    ''' Meaningful after the dialog closes; the checkbox state is returned even when the user
    ''' cancelled.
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
