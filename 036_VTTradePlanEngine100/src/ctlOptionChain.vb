Imports DravoNo

''' <summary>
''' A symbol's option chain: one line per contract (expiration, strike, call or put, bid, ask, last,
''' implied volatility) with the quantity held in it, from the series' option data at a record.
''' </summary>
Public Class ctlOptionChain
    Inherits DravoNo.ctlBase

    Friend WithEvents grdChain As DataGridView

    Private moDP As CNSDPBase
    Private mnRec As Integer
    Private mcolPositions As New List(Of CPositionInfo)

    Public Sub New()
        grdChain = New DataGridView
        grdChain.Dock = DockStyle.Fill
        grdChain.AllowUserToAddRows = False
        grdChain.AllowUserToDeleteRows = False
        grdChain.ReadOnly = True
        grdChain.RowHeadersVisible = False
        grdChain.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        For Each sName As String In New String() {"Expiration", "Strike", "Type", "Bid", "Ask", "Last", "IV", "Quantity"}
            grdChain.Columns.Add(sName, sName)
        Next
        Me.Controls.Add(grdChain)
    End Sub

    ''' <summary>Shows the chain of the series at record nRec with the quantities of the positions (an array, a list, or both).</summary>
    Public Sub Initialize(ByVal oDP As CNSDPBase, ByVal nRec As Integer, ByVal aoPositions() As CPositionInfo, ByVal colPositions As List(Of CPositionInfo))
        moDP = oDP
        mnRec = nRec
        mcolPositions = New List(Of CPositionInfo)
        If aoPositions IsNot Nothing Then mcolPositions.AddRange(aoPositions)
        If colPositions IsNot Nothing Then mcolPositions.AddRange(colPositions)
        ShowChain()
    End Sub

    ''' <summary>Shows the chain again with the quotes as of dQuoteTime.</summary>
    Public Sub RefreshChain(ByVal dQuoteTime As Date)
        ShowChain()
    End Sub

    Private Sub ShowChain()
        grdChain.Rows.Clear()
        If moDP Is Nothing OrElse moDP.OptionData Is Nothing OrElse Not moDP.OptionData.HasChain Then Exit Sub
        For Each bCall As Boolean In New Boolean() {True, False}
            For Each oContract As IOptionContract In moDP.OptionData.Chain(bCall)
                Dim oOption As IOption = oContract.Contract
                Dim nRow As Integer = grdChain.Rows.Add(oOption.ExpirationDate.ToShortDateString(), oOption.StrikePrice, If(oOption.Call, "Call", "Put"), _
                                  oContract.Bid, oContract.Ask, oContract.Last, oContract.IV, HeldQuantity(oOption.ExpirationDate, oOption.StrikePrice, oOption.Call))
                grdChain.Rows(nRow).Tag = oContract
            Next
        Next
    End Sub

    Private Function HeldQuantity(ByVal dExpiration As Date, ByVal fStrike As Single, ByVal bCall As Boolean) As Single
        Dim fQuantity As Single
        For Each oPosition As CPositionInfo In mcolPositions
            If oPosition.Contract Is Nothing Then Continue For
            With oPosition.Contract
                If .ExpirationDate.Date = dExpiration.Date AndAlso .StrikePrice = fStrike AndAlso .Call = bCall Then fQuantity += oPosition.Quantity
            End With
        Next
        Return fQuantity
    End Function

    ''' <summary>The contract of the selected line (Nothing for none).</summary>
    Public ReadOnly Property SelectedContract() As IOptionContract
        Get
            If grdChain.SelectedRows.Count = 0 Then Return Nothing
            Return TryCast(grdChain.SelectedRows(0).Tag, IOptionContract)
        End Get
    End Property

    ''' <summary>Selects the first contract of the expiration and strike.</summary>
    Public Sub SelectOption(ByVal dExpiration As Date, ByVal dStrike As Double)
        For Each oRow As DataGridViewRow In grdChain.Rows
            If CStr(oRow.Cells("Expiration").Value) = dExpiration.ToShortDateString() AndAlso CDbl(oRow.Cells("Strike").Value) = dStrike Then
                grdChain.ClearSelection()
                oRow.Selected = True
                grdChain.FirstDisplayedScrollingRowIndex = oRow.Index
                Exit For
            End If
        Next
    End Sub

    ''' <summary>Shows a new quantity for a contract.</summary>
    Public Sub UpdateOptionQuantity(ByVal dExpiration As Date, ByVal fStrike As Single, ByVal bCall As Boolean, ByVal nQuantity As Integer)
        For Each oRow As DataGridViewRow In grdChain.Rows
            If CStr(oRow.Cells("Expiration").Value) = dExpiration.ToShortDateString() AndAlso CSng(oRow.Cells("Strike").Value) = fStrike AndAlso _
               CStr(oRow.Cells("Type").Value) = If(bCall, "Call", "Put") Then
                oRow.Cells("Quantity").Value = nQuantity
            End If
        Next
    End Sub

End Class
