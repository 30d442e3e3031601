' A dialog around one allocation control that works out trade quantity and spread ratio, titled as
' an option or a trade calculator. Initialize must run first: it stores the option flag and passes
' the data to the control. Save may store the default allocation and closes with OK. After the
' dialog closes, the caller reads results with GetValues and calls Terminate, which only saves
' settings when the result was OK.
Imports DravoNo

Partial Friend Class frmAllocation

    ''' <summary>
    ''' The control is created with the form. Its data source is passed in through Initialize or the
    ''' DP property.
    ''' </summary>
    Private ctlAllocation As New ctlAllocation
    ''' <summary>
    ''' Set in Initialize and read by Save and TranslateForm to pick option-calculator behaviour.
    ''' </summary>
    Private mbOption As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Localization"

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        Dim sNativeInfo As String = String.Empty
        Try
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)

            ' The filter only catches when FilterNativeException returns True, which also fills
            ' sNativeInfo for the log text.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)

        End Try

    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click

        Dim sNativeInfo As String = String.Empty
        Try
            If mbOption Then
                ' The default allocation is only stored in option-calculator mode.
                ctlAllocation.SetDefaultAllocation()
            End If
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)

            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)

        End Try

    End Sub


    Private Sub frmAllocation_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Dim sNativeInfo As String = String.Empty
        Try
            ' Keeps the control sized to the placeholder label lblctlAllocation whenever the form
            ' changes size.
            ctlAllocation.SetControlSize(lblctlAllocation)

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)

        End Try
    End Sub

    Protected Overrides Sub TranslateForm()

        If mbOption Then
            Me.Text = TL("Option Calculator")
        Else
            Me.Text = TL("Trade Calculator")
        End If
        cmdCancel.Text = TL("&Cancel")
        cmdSave.Text = TL("&Save")

    End Sub

#End Region

#Region "Initialize Nightshift Components"
    Protected Overloads Overrides Sub InitializeNSComponents()
        ctlAllocation.SetControlSize(lblctlAllocation)
    End Sub

#End Region

    Friend Sub Initialize(ByVal oDP As CNSDPBase, ByVal oTradePlan As DravoNo.ITradePlan, ByVal oTradeSize As CTradeSize, ByVal tTradeSizeParams As CTradeSize.TypeTradeSizeParameters, ByVal fSpreadRatio As Single, ByVal oBrokerageIni As VTUtility100.CIni, ByVal bOptionCalculator As Boolean)

        mbOption = bOptionCalculator

        ctlAllocation.Initialize(oDP, oTradePlan, oTradeSize, tTradeSizeParams, fSpreadRatio, oBrokerageIni, bOptionCalculator)
        If bOptionCalculator Then
            ' In option mode the form is resized to fit the methods frame, the default button and
            ' label and the Save button, plus fixed padding.
            Me.Width = ctlAllocation.fraVTMethods.Width + 24
            Me.Height = ctlAllocation.fraVTMethods.Height + ctlAllocation.cmdVTSetDefault.Height + ctlAllocation.lblDefaultMethod.Height + cmdSave.Height + 70
        End If

    End Sub
    Friend Sub Terminate(ByVal oBrokerageIni As VTUtility100.CIni, ByVal oProfileIni As VTUtility100.CIni)
        ' Closing by Cancel or any non-OK result skips writing to either ini file.
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
            ctlAllocation.Terminate(oBrokerageIni, oProfileIni)
        End If
    End Sub
    Friend Sub GetValues(ByRef fQuantity As Single, ByRef fSpreadRatio As Single)

        ' Both values come back through the ByRef parameters from the control.
        ctlAllocation.GetValues(fQuantity, fSpreadRatio)

    End Sub

    Public WriteOnly Property DP() As DravoNo.CNSDPBase
        Set(ByVal Value As DravoNo.CNSDPBase)

            ctlAllocation.DP = Value

        End Set
    End Property

End Class
