' Declares the trade control as a user control built on ctlBase, holding its child controls, the
' events it raises to its host, setting key constants and its working state. The constructor must
' run InitializeComponent before any child control field is used, since those fields are Nothing
' until then. Dispose releases the components container and then always hands off to the base
' class so its own cleanup still runs.
Imports DravoNo

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ctlTrade
    Inherits ctlBase

    ''' <summary>
    ''' Container for designer-created components; it is only disposed when assigned, which is why
    ''' Dispose tests it for Nothing first.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

#Region " Public Properties & Methods "

#Region "  Properties  "

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls, and assigning a new instance to a
    ''' field moves those handlers to it automatically.
    ''' </summary>
    Friend WithEvents ctlTradePositions As ctlTradePositions
    Friend WithEvents ctlNextConditions As ctlTradeConditions
    Friend WithEvents fraCondition As System.Windows.Forms.GroupBox
    Friend WithEvents cmbStops As System.Windows.Forms.ComboBox
    Friend WithEvents lblLinkVirtualsInfo As System.Windows.Forms.LinkLabel
    Friend WithEvents chkBrokerStop As System.Windows.Forms.CheckBox
    Friend WithEvents ctlCurrentConditions As ctlTradeConditions
    Friend WithEvents cmbAccounts As System.Windows.Forms.ComboBox
    Friend WithEvents lblAccount As System.Windows.Forms.Label
    Friend WithEvents ttMain As System.Windows.Forms.ToolTip
    Friend WithEvents lblQuickPercentFixedLoss As System.Windows.Forms.Label
    Friend WithEvents txtQuickPercentFixedLoss As System.Windows.Forms.TextBox
    Friend WithEvents chkQuickFixedLoss As System.Windows.Forms.CheckBox
    Friend WithEvents fraQuickStops As System.Windows.Forms.GroupBox
    Friend WithEvents chkQuickFixedProfit As System.Windows.Forms.CheckBox
    Friend WithEvents lblQuickPointsFixedProfit As System.Windows.Forms.Label
    Friend WithEvents txtQuickPercentFixedProfit As System.Windows.Forms.TextBox
    Friend WithEvents txtQuickPercentTrailingProfit As System.Windows.Forms.TextBox
    Friend WithEvents lblQuickPercentTrailingProfit As System.Windows.Forms.Label
    Friend WithEvents chkQuickTrailingProfit As System.Windows.Forms.CheckBox
    Friend WithEvents lblSymbol As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdSubmit As System.Windows.Forms.Button
    Friend WithEvents ctlOrderQuick As ctlOrderQuick
    Friend WithEvents cmdEditCondition As System.Windows.Forms.Button
    Friend WithEvents ctlTradeOrders As ctlTradeOrders
    Friend WithEvents cmdExpandCollapse As System.Windows.Forms.Button
    Friend WithEvents chkQuickFixedBelowPrice As System.Windows.Forms.CheckBox
    Friend WithEvents chkQuickFixedAbovePrice As System.Windows.Forms.CheckBox
    Friend WithEvents chkQuickDownTrailing As System.Windows.Forms.CheckBox
    Friend WithEvents chkQuickUpTrailing As System.Windows.Forms.CheckBox
    Friend WithEvents txtQuickPointsFixedBelow As System.Windows.Forms.TextBox
    Friend WithEvents txtQuickPointsDownTrailing As System.Windows.Forms.TextBox
    Friend WithEvents txtQuickPointsUpTrailing As System.Windows.Forms.TextBox
    Friend WithEvents txtQuickPointsFixedAbove As System.Windows.Forms.TextBox
    Friend WithEvents lblQuickPointsFixedBelow As System.Windows.Forms.Label
    Friend WithEvents lblQuickPointsDownTrailing As System.Windows.Forms.Label
    Friend WithEvents lblQuickPointsUpTrailing As System.Windows.Forms.Label
    Friend WithEvents lblQuickPointsFixedAbove As System.Windows.Forms.Label
    Friend WithEvents fraQuickStopsUnderlyer As System.Windows.Forms.GroupBox

#End Region

#End Region

#Region "  Events  "

    ''' <summary>
    ''' Raised to the hosting code; each event uses its own delegate type, so a subscriber's handler
    ''' must match that delegate's signature.
    ''' </summary>
    Public Event OnLayoutPerformed As OnLayoutPerformedEventHandler
    Public Event OnOrderAdded As OnOrderAddedEventHandler
    Public Event OnOrderDeleted As OnOrderDeletedEventHandler
    Public Event OnExpand As OnExpandEventHandler
    Public Event OnCollapse As OnCollapseEventHandler
    Public Event OnCancel As OnCancelEventHandler
    Public Event OnSubmit As OnSubmitEventHandler

#End Region

#Region "  Constants  "

    Private Const HEIGHT_VBA_EDITOR As Short = 160
    ''' <summary>
    ''' Section and item names for the quick stop settings; keep them stable so lookups by these
    ''' names keep matching what was stored before.
    ''' </summary>
    Private Const INI_SECTION_QUICK_STOPS As String = "Quick Stop Settings"
    Private Const INI_ITEM_POINTS As String = "Points"
    Private Const INI_ITEM_PERCENT As String = "Percent"

#End Region

#Region "  Declares  "

    Private moOTUtility As IOTUtility
    Private moIndicatorLib As CIndicatorLibBase
    Private moOrderSupport As IOrderSupport
    Private moTradePlan As ITradePlan
    Private maoPositions() As CPositionInfo
    Private moSymbol As INSSymbol
    Private moDP As CNSDPBase
    Private moDataManager As IDataManager
    ''' <summary>
    ''' Holds stops in key order; SortedList rejects a duplicate key on Add but replaces the value
    ''' when set through the indexer.
    ''' </summary>
    Private mcolStops As SortedList
    ''' <summary>
    ''' Typed counterpart to mcolStops, keyed by String with the default comparer, so enumeration
    ''' follows sorted key order.
    ''' </summary>
    Private mcolShownStops As SortedList(Of String, CStopInfo)
    ''' <summary>
    ''' Dictionary gives no guaranteed order; Add throws on a repeated key while the indexer
    ''' overwrites.
    ''' </summary>
    Private mcolQuickStops As Dictionary(Of String, String)
    Private mnAdvisor As Integer

    Private mnMinWidth As Integer
    Private mnSymbolWidth As Integer

    Private mbShowQuickStops As Boolean
    Private mbIsExpanded As Boolean
    Private mbIgnoreEvents As Boolean


#End Region

    ''' <summary>
    ''' Makes the debugger step over this constructor instead of stopping inside it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False the call comes from finalization, so managed objects such as
            ' components are left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs in Finally so the base control is always disposed, even if components.Dispose
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
