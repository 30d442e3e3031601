' Dialog for editing advanced order settings: an order route chosen from a supplied list, an
' all-or-none flag and an optional time trigger. Initialize loads the caller's current values and
' per-option enable flags into the controls, and GetValues copies the control state back through
' ByRef parameters. Save and Cancel only set DialogResult and close the form.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports DravoNo

Public Class frmOrderAdvanced

#Region "Form Translation"
   ''' <summary>
   ''' Sets each caption through TL; the ampersands make C and S the Alt access keys for Cancel and
   ''' Save.
   ''' </summary>
   Protected Overrides Sub TranslateForm()
      Me.Text = TL("Advanced Order Options")
      Me.fraAdvancedOptions.Text = TL("Advanced Options")
      Me.chkAllorNone.Text = TL("Use All or None fill option.")
      Me.chkTimeTrigger.Text = TL("Use time trigger.")
      Me.lblAllorNone.Text = TL("All or None:")
      Me.lblOrderRoute.Text = TL("Order Route:")
      Me.lblTimeTrigger.Text = TL("Time Trigger:")
      Me.lblUSEastern.Text = TL("US Eastern")
      Me.cmdCancel.Text = TL("&Cancel")
      Me.cmdSave.Text = TL("&Save")
   End Sub
#End Region

#Region "CM"
   Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
      Dim sOTMsgs As String = String.Empty

      Try

         ' DialogResult is set before Close so whoever showed the form can read OK; the When
         ' filter decides whether the Catch runs, and a False result lets the exception propagate.
         Me.DialogResult = Windows.Forms.DialogResult.OK
         Me.Close()

      Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sOTMsgs)
         LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sOTMsgs, True)
      End Try
   End Sub
#End Region

#Region "CLC"
   Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
      Dim sOTMsgs As String = String.Empty

      Try
         Me.DialogResult = Windows.Forms.DialogResult.Cancel
         Me.Close()

      Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sOTMsgs)
         LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sOTMsgs, True)
      End Try
   End Sub
#End Region

   Public Sub Initialize(ByVal asOrderRoutes() As String, ByVal bAllowAllOrNone As Boolean, ByVal bAllowTimeTrigger As Boolean, _
                         ByVal sOrderRoute As String, ByVal bAllOrNone As Boolean, ByVal bTimeTrigger As Boolean, ByVal dTriggerTime As DateTime)

      Dim sOTMsgs As String = String.Empty
      Try

         PopulateOrderRoutes(asOrderRoutes, sOrderRoute)
         Me.chkAllorNone.Checked = bAllOrNone
         Me.chkTimeTrigger.Checked = bTimeTrigger

         ' With no active trigger the picker keeps its existing value and dTriggerTime is ignored.
         If bTimeTrigger = True Then
            Me.ctlTimePicker.Value = dTriggerTime
         End If

         ' Enable flags are applied after the checked state, so a disabled option can still show
         ' as checked. The picker's enabled state follows bAllowTimeTrigger, not the checkbox.
         Me.chkAllorNone.Enabled = bAllowAllOrNone
         Me.chkTimeTrigger.Enabled = bAllowTimeTrigger
         Me.ctlTimePicker.Enabled = bAllowTimeTrigger

      Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sOTMsgs)
         LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sOTMsgs, False)
      End Try
   End Sub

   Public Sub GetValues(ByRef sOrderRoute As String, ByRef bAllOrNone As Boolean, ByRef bTimeTrigger As Boolean, ByRef dTriggerTime As DateTime)

      Dim sOTMsgs As String = String.Empty
      Try

         ' PopulateOrderRoutes sets SelectedIndex on both branches, so after Initialize this reads
         ' the route shown in the combo.
         sOrderRoute = CStr(Me.cmbOrderRoutes.Items(Me.cmbOrderRoutes.SelectedIndex))
         bAllOrNone = Me.chkAllorNone.Checked
         bTimeTrigger = Me.chkTimeTrigger.Checked
         ' dTriggerTime is written only when the trigger is checked; otherwise the caller's
         ' variable keeps its prior value.
         If bTimeTrigger = True Then
            dTriggerTime = Me.ctlTimePicker.Value
         End If

      Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sOTMsgs)
         LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sOTMsgs, False)
      End Try
   End Sub

   ''' <summary>
   ''' Rebuilds the combo and selects sOrderRoute by exact Equals match: for routes {"A","B"}, "B"
   ''' selects index 1, while an unlisted "C" falls back to index 0.
   ''' </summary>
   Private Sub PopulateOrderRoutes(ByVal asOrderRoutes() As String, ByVal sOrderRoute As String)

      Me.cmbOrderRoutes.Items.Clear()

      For iCount As Integer = 0 To asOrderRoutes.Length - 1
         Me.cmbOrderRoutes.Items.Add(asOrderRoutes(iCount))
      Next

      If Me.cmbOrderRoutes.Items.IndexOf(sOrderRoute) >= 0 Then
         Me.cmbOrderRoutes.SelectedIndex = Me.cmbOrderRoutes.Items.IndexOf(sOrderRoute)
      Else
         Me.cmbOrderRoutes.SelectedIndex = 0
      End If

   End Sub


End Class
