' Lets the user choose a default trade interface, a default order type and whether trade
' confirmation is always used. Initialize loads the caller's current values into the controls, and
' GetValues copies the user's choices back through ByRef parameters. Initialize must run before
' GetValues, because GetValues reads the list that Initialize builds. The combo box and
' mlistDefaultOrderTypes are filled in the same order, so a combo index is also an index into the
' list. Each routine catches exceptions through the native exception filter and reports them with
' LogError.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports DravoNo.modLocalize
Imports DravoNo.modOTError
Imports EvveRen.modBrokerageUtility
Imports EvveRen

Public Class frmTradeSettings
    Inherits DravoNo.frmBase

    ''' <summary>
    ''' Order types in the same order as the combo items. Index i of cmbDefaultOrderTypes maps to
    ''' item i here. The field stays Nothing until Initialize runs.
    ''' </summary>
    Private mlistDefaultOrderTypes As List(Of enuOrderType)

    ''' <summary>
    ''' Captions and tooltips go through TL so the form shows text in the active language.
    ''' </summary>
    Protected Overrides Sub TranslateForm()
        Me.Text = TL("Trade Settings")
        lblTradeInterface.Text = TL("Default trade interface:")
        lblDefaultOrderType.Text = TL("Default order type is:")
        lblDraggingChevron.Text = TL("when dragging chevron to enter a trade.")
        lblTradeConfirmation.Text = TL("Trade confirmation:")
        optTIQuickTrade.Text = TL("Quick Trade")
        optTITradeManager.Text = TL("Trade Manager")
        optTITradePlan.Text = TL("Trade Plan")
        chkUseTradeConfirmation.Text = TL("Always use trade confirmation.")
        cmdCancel.Text = TL("&Cancel")
        cmdSave.Text = TL("&Save")

        'Tooltips
        ttMain.SetToolTip(cmdCancel, TL("Cancel editing of trade settings."))
        ttMain.SetToolTip(cmdSave, TL("Save all trade settings."))
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Dim cErr As String = String.Empty
        Try

            ' The result is set before closing so the caller can read OK once the dialog returns.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()


        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, cErr)
            LogError(ex, Err.Number, Err.Description, String.Concat(ex.StackTrace, ControlChars.NewLine, ControlChars.NewLine, _
                                  "NATIVE EXCEPTION INFO/STACK:", ControlChars.NewLine, _
                                  cErr), True)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Dim cErr As String = String.Empty

        Try

            ' Cancelling reports No rather than Cancel, so callers must test for No or for
            ' anything other than OK.
            Me.DialogResult = System.Windows.Forms.DialogResult.No
            Me.Close()

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, cErr)
            LogError(ex, Err.Number, Err.Description, String.Concat(ex.StackTrace, ControlChars.NewLine, ControlChars.NewLine, _
                     "NATIVE EXCEPTION INFO/STACK:", ControlChars.NewLine, _
                     cErr), True)
        End Try
    End Sub

    Public Sub Initialize(ByVal nTradeInterface As enuTradeInterface, ByVal nDefaultOrderType As IOrder.enuOrderType, ByVal bUseTradeConfirmation As Boolean)
        Dim cErr As String = String.Empty

        Try

            'pupulate order type array list
            mlistDefaultOrderTypes = New List(Of IOrder.enuOrderType)
            ' The order of these Adds sets the combo order. DefaultSetting comes first, so index
            ' 0, the fallback selection, means Automatic.
            mlistDefaultOrderTypes.Add(IOrder.enuOrderType.DefaultSetting)
            mlistDefaultOrderTypes.Add(IOrder.enuOrderType.Market)
            mlistDefaultOrderTypes.Add(IOrder.enuOrderType.StopLimitOrder)
            mlistDefaultOrderTypes.Add(IOrder.enuOrderType.LimitOrder)
            mlistDefaultOrderTypes.Add(IOrder.enuOrderType.MarketOnOpen)
            mlistDefaultOrderTypes.Add(IOrder.enuOrderType.GoodFillOrKill)

            ' Each radio button is checked only if it equals the passed value. If the value
            ' matches none of the three, all stay unchecked.
            optTIQuickTrade.Checked = (nTradeInterface = enuTradeInterface.QuickTrade)
            optTITradeManager.Checked = (nTradeInterface = enuTradeInterface.TradeManager)
            optTITradePlan.Checked = (nTradeInterface = enuTradeInterface.TradePlans)

            For Each nOrderType As IOrder.enuOrderType In mlistDefaultOrderTypes
                If nOrderType = enuOrderType.DefaultSetting Then
                    ' DefaultSetting is shown as "Automatic". Every other type is labelled with
                    ' COrderUtils.OrderTypeToString.
                    cmbDefaultOrderTypes.Items.Add("Automatic")
                Else
                    cmbDefaultOrderTypes.Items.Add(COrderUtils.OrderTypeToString(nOrderType))
                End If

                ' Selects the item just added, at index Count - 1. For example, LimitOrder is the
                ' fourth item added, so Count is 4 and SelectedIndex becomes 3.
                If nOrderType = nDefaultOrderType Then
                    cmbDefaultOrderTypes.SelectedIndex = cmbDefaultOrderTypes.Items.Count - 1
                End If
            Next

            ' If the passed type is not in the list, nothing was selected, so the selection falls
            ' back to index 0 (Automatic).
            If cmbDefaultOrderTypes.SelectedIndex < 0 Then
                cmbDefaultOrderTypes.SelectedIndex = 0
            End If

            chkUseTradeConfirmation.Checked = bUseTradeConfirmation

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, cErr)
            LogError(ex, Err.Number, Err.Description, String.Concat(ex.StackTrace, ControlChars.NewLine, ControlChars.NewLine, _
                                  "NATIVE EXCEPTION INFO/STACK:", ControlChars.NewLine, _
                                  cErr), False)

        End Try
    End Sub

    Public Sub GetValues(ByRef nTradeInterface As enuTradeInterface, ByRef nDefaultOrderType As IOrder.enuOrderType, ByRef bUseTradeConfirmation As Boolean)
        Dim cErr As String = String.Empty
        Try

            ' Select Case True takes the first checked radio button. If none is checked,
            ' nTradeInterface keeps the value the caller passed in.
            Select Case True
                Case optTIQuickTrade.Checked
                    nTradeInterface = enuTradeInterface.QuickTrade
                Case optTITradeManager.Checked
                    nTradeInterface = enuTradeInterface.TradeManager
                Case optTITradePlan.Checked
                    nTradeInterface = enuTradeInterface.TradePlans
            End Select

            ' The combo index maps straight back to the list, so index 3 returns LimitOrder. This
            ' needs Initialize to have filled mlistDefaultOrderTypes first.
            nDefaultOrderType = mlistDefaultOrderTypes.Item(cmbDefaultOrderTypes.SelectedIndex)
            bUseTradeConfirmation = chkUseTradeConfirmation.Checked

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, cErr)
            LogError(ex, Err.Number, Err.Description, String.Concat(ex.StackTrace, ControlChars.NewLine, ControlChars.NewLine, _
                                  "NATIVE EXCEPTION INFO/STACK:", ControlChars.NewLine, _
                                  cErr), False)

        End Try
    End Sub

End Class
