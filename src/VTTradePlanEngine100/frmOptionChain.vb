''' <summary>
''' A symbol's option chain in a window of its own: shown from a chart, or asked for a contract
''' (OK hands back the selected one with the generic choice a trade plan keeps for it).
''' </summary>
Friend Class frmOptionChain
    Inherits DravoNo.frmBase
    Implements IWindowInfo

    Friend WithEvents ctlChain As ctlOptionChain
    Friend WithEvents cmdOK As Button
    Friend WithEvents cmdCancel As Button

    Private moDP As CNSDPBase
    Private mnRec As Integer
    Private mbSelectMode As Boolean
    Private mbAddOptionToSelectedGroup As Boolean
    Private msGroup As String = String.Empty

    Public Sub New()
        ctlChain = New ctlOptionChain
        cmdOK = New Button
        cmdCancel = New Button
        ctlChain.SetBounds(8, 8, 584, 380)
        ctlChain.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        cmdOK.SetBounds(436, 396, 75, 25)
        cmdCancel.SetBounds(517, 396, 75, 25)
        cmdOK.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        cmdCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        cmdOK.DialogResult = DialogResult.OK
        cmdCancel.DialogResult = DialogResult.Cancel
        Me.Controls.AddRange(New Control() {ctlChain, cmdOK, cmdCancel})
        Me.CancelButton = cmdCancel
        Me.ClientSize = New Size(600, 429)
    End Sub

    Protected Overrides Sub TranslateForm()
        cmdOK.Text = TL("OK")
        cmdCancel.Text = TL("Cancel")
    End Sub

    ''' <summary>
    ''' Shows the chain of oDP at record nRec; bSelectMode asks for a contract (OK and Cancel), else
    ''' the window only shows the chain; the selected contract goes to the group sGroup when
    ''' bAddOptionToSelectedGroup. oOwner is the window it is shown over (a form or an IWindowInfo).
    ''' False when the symbol has no option chain.
    ''' </summary>
    Friend Function Initialize(ByVal oDP As CNSDPBase, ByVal nRec As Integer, ByVal bSelectMode As Boolean, ByVal bAddOptionToSelectedGroup As Boolean, _
                               ByVal sGroup As String, ByVal sName As String, ByVal oOwner As Object) As Boolean
        If oDP Is Nothing OrElse oDP.OptionData Is Nothing OrElse Not oDP.OptionData.HasChain Then Return False
        moDP = oDP
        mnRec = nRec
        mbSelectMode = bSelectMode
        mbAddOptionToSelectedGroup = bAddOptionToSelectedGroup
        msGroup = If(sGroup, String.Empty)
        Me.Text = TL("Option Chain: %1", If(String.IsNullOrEmpty(sName), oDP.Symbol, sName))
        cmdOK.Visible = bSelectMode
        cmdCancel.Text = If(bSelectMode, TL("Cancel"), TL("Close"))
        Me.StartPosition = If(TypeOf oOwner Is Form, FormStartPosition.CenterParent, FormStartPosition.CenterScreen)
        ctlChain.Initialize(oDP, nRec, Nothing, Nothing)
        Return True
    End Function

    ''' <summary>The group the chosen contract is added to ("" for none).</summary>
    Friend ReadOnly Property TargetGroup() As String
        Get
            Return If(mbAddOptionToSelectedGroup, msGroup, String.Empty)
        End Get
    End Property

    ''' <summary>
    ''' The selected contract (Nothing for none) and the generic choice a plan keeps for it at the
    ''' chain's record: the expiration count, the strike offset, in the money, and the contract's unit.
    ''' </summary>
    Friend Function GetValue(ByRef nExpiration As Integer, ByRef nOffset As Integer, ByRef bITM As Boolean, ByRef nUnit As Integer) As IOptionContract
        Dim oContract As IOptionContract = ctlChain.SelectedOption
        Dim bWeekly As Boolean
        If oContract Is Nothing Then Return Nothing
        modOptionsUtils.GetGenericTradePlanSettings(oContract.Contract, moDP, mnRec, bITM, nExpiration, nOffset, bWeekly)
        nUnit = oContract.Contract.Unit
        Return oContract
    End Function

    Private ReadOnly Property Handle1() As Integer Implements IWindowInfo.Handle
        Get
            Return Me.Handle.ToInt32()
        End Get
    End Property

    Private Sub Refresh1() Implements IWindowInfo.Refresh
        Me.Refresh()
    End Sub

End Class
