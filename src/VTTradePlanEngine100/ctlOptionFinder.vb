' Declares the designer-side half of an option finder user control built on ctlBase: the
' WithEvents fields for its controls, three public events, keys for its INI settings section, and
' the private state that the control's logic shares. The controls form two areas: trade entry
' (underlier buy and sell buttons, direction radio buttons, auto-run, an embedded option chain)
' and a volatility viewer tab with a 3D chart, a date, segment and day-range inputs, scrollbars
' and a timer. The constructor builds the controls through InitializeComponent, and Dispose
' releases the component container before handing off to the base class.
Option Explicit On
Imports DravoNo
Imports VTUtility100.modGeneral

Imports EvveRen.modBrokerage
Imports VTBrokerageUI100.modBrokerageUI
Imports VTCore100.CGlobals

Imports DravoNo.modBase
Imports DravoNo.modGlobals
Imports DravoNo.modBaseSettings
Imports DravoNo.modINISettings
Imports VTCore100.modState


Imports VTGraphs100.modGraphMain

Imports System.ComponentModel
Imports System.Runtime.InteropServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ctlOptionFinder
    Inherits DravoNo.ctlBase

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets the class attach handlers to these controls with Handles clauses, and Friend
    ''' opens them to other code in the same assembly.
    ''' </summary>
    Friend WithEvents cmdSellUnderlier As System.Windows.Forms.Button
    Friend WithEvents cmdBuyUnderlier As System.Windows.Forms.Button
    Friend WithEvents optBearish As System.Windows.Forms.RadioButton
    Friend WithEvents optNeutral As System.Windows.Forms.RadioButton
    Friend WithEvents optBullish As System.Windows.Forms.RadioButton
    Friend WithEvents fraInitialTarget As System.Windows.Forms.GroupBox
    Friend WithEvents panDirection As System.Windows.Forms.Panel
    Friend WithEvents chkAutoRun As System.Windows.Forms.CheckBox
    Friend WithEvents ctlOptionChain As VTTradePlanEngine100.ctlOptionChain
    Friend WithEvents lblChainLastUpdated As System.Windows.Forms.Label
    Friend WithEvents lblChainUpdatedCaption As System.Windows.Forms.Label
    Friend WithEvents lblChainLastChange As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    ''' <summary>
    ''' The volatility viewer controls start here and run through the settings group box.
    ''' </summary>
    Friend WithEvents tbVolatilityViewer As System.Windows.Forms.TabPage
    Friend WithEvents c1cVolatility3D As C1.Win.C1Chart3D.C1Chart3D
    Friend WithEvents optPut As System.Windows.Forms.RadioButton
    Friend WithEvents optCall As System.Windows.Forms.RadioButton
    Friend WithEvents lblVolatilityDate As System.Windows.Forms.Label
    Friend WithEvents dtVolatilityDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblDaysSegs As System.Windows.Forms.Label
    Friend WithEvents txtDaySeg As System.Windows.Forms.TextBox
    Friend WithEvents lblMoneynessSegs As System.Windows.Forms.Label
    Friend WithEvents txtMoneynessSegs As System.Windows.Forms.TextBox
    Friend WithEvents lblMaxDays As System.Windows.Forms.Label
    Friend WithEvents lblMinDays As System.Windows.Forms.Label
    Friend WithEvents txtMaxDays As System.Windows.Forms.TextBox
    Friend WithEvents txtMinDays As System.Windows.Forms.TextBox
    Friend WithEvents cmdAnimateVolatility As System.Windows.Forms.Button
    Friend WithEvents sbVolatilityScrollbar As System.Windows.Forms.HScrollBar
    Friend WithEvents sbAnimationSpeed As System.Windows.Forms.HScrollBar
    ''' <summary>
    ''' Timer1 is declared WithEvents, so its Tick can be handled directly with a Handles clause.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents fraAnimation As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents fraVolatilityViewerSettings As System.Windows.Forms.GroupBox

#Region "Data Structures Class Variables and Constants"

    ''' <summary>
    ''' Hosts subscribe to these events. The delegate types come from the imported modules, not from
    ''' this class.
    ''' </summary>
    Public Event OnCancel As OnCancelEventHandler
    Public Event OnTrade As OnTradeEventHandler
    Public Event OnTradePlan As OnTradePlanEventHandler

    ''' <summary>
    ''' All UI settings are stored under this one INI section, and each following constant names an
    ''' item key within it.
    ''' </summary>
    Private Const INI_SECTION_UI As String = "OptionFinderUI"
    Private Const INI_ITEM_TEST As String = "Test_"
    Private Const INI_ITEM_RANKBY As String = "RankBy"
    Private Const INI_ITEM_SHOW_TEST As String = "ShowToTestOnly"
    Private Const INI_ITEM_AUTO_RUN As String = "AutoRun"
    Private Const INI_ITEM_AUTO_SELECT As String = "AutoSelect"
    Private Const INI_ITEM_DIRECTION As String = "Direction"
    Private Const INI_ITEM_COLUMN As String = "Column_"
    Private Const INI_ITEM_PRICE_COLUMN As String = "Column_Price_"

#End Region
#Region "Class Variables"

    ''' <summary>
    ''' Each DataTable has a matching DataView, so the grids can sort and filter without changing
    ''' the underlying tables.
    ''' </summary>
    Private mdtPlans As DataTable
    Private mdtPositions As DataTable

    Private mdvPlans As DataView
    Private mdvPositions As DataView
    Private mdtPrices As DataTable

    ''' <summary>
    ''' Plans and positions each keep their own custom sort object, so sorting one grid does not
    ''' change the other.
    ''' </summary>
    Private moPlansSort As EvveRen.CCustomSort
    Private moPositionsSort As EvveRen.CCustomSort
    Private moTradeSize As CTradeSize
    Private mtTradeSizeParams As CTradeSize.TypeTradeSizeParameters
    Private moTradePlanManager As ITradePlanManager
    Private moOTUtility As IOTUtility
    Private moOrderSupport As IOrderSupport
    Private mlistTemplates As List(Of ITradePlanTemplate)
    Private moTradePlan As ITradePlan
    Private moGraph As IOTGraph
    Private moDP As COTDPBase
    Private moSettings As COptionFinderSettings

    ''' <summary>
    ''' These fields hold the finder's working state between calls, such as direction, results and
    ''' position counts.
    ''' </summary>
    Private mfInitialQuantity As Single
    Private mbAutoDirection As Boolean
    Private mnDirection As IOptionFinderSettings.enuOptionFinderDirection
    ''' <summary>
    ''' The mbUpdating flags can be used as re-entrancy guards while the graph or the loss level is
    ''' being updated.
    ''' </summary>
    Private mbUpdatingGraph As Boolean
    Private mbUpdatingLossLevel As Boolean
    Private mnNewPositions As Integer
    Private mfIVMultiplier As Single
    Private mlistResults As List(Of COptionFinderResult)
    Private mnNumOpenPositions As Integer
    Private mbOpenPositions As Boolean
    ''' <summary>
    ''' Grid positions are a SortedList keyed by string, so a duplicate key raises an error, while
    ''' the full position set is a plain List that accepts duplicates.
    ''' </summary>
    Private mcolGridPositions As SortedList(Of String, CPositionInfo)
    Private mcolAllPositions As List(Of CPositionInfo)
    Private mbInit As Boolean
#End Region

#Region "Volatility Viewer Variables"

    ''' <summary>
    ''' These fields hold the state of the volatility viewer.
    ''' </summary>
    Private mbRunningFinder As Boolean
    ''' <summary>
    ''' This array is Public, unlike the other fields, so code outside the class can read or replace
    ''' it.
    ''' </summary>
    Public maoArrOptionParams() As TypeOptionableHistoryRecord
    Private mdVolatilityDate As Date
    Private mnVolatilityBar As Integer
    Private mbAnimationPlaying As Boolean
    ''' <summary>
    ''' These fields hold a mouse-down point, a button-pressed flag and two rotation values for the
    ''' 3D chart.
    ''' </summary>
    Private mn3dChartMouseDownX As Integer
    Private mn3dChartMouseDownY As Integer
    Private mn3dChartRotZ As Integer
    Private mn3dChartRotXY As Integer
    Private mb3dChartButtonDepressed As Boolean
#End Region

    ''' <summary>
    ''' InitializeComponent has to run first, because every control field is Nothing until it does.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally ensures the base Dispose runs even if disposing the components throws.
        Try
            ' When disposing is False (a finalizer call), managed objects are not touched. The
            ' container stays Nothing when no components were registered.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If 'If disposing AndAlso components IsNot Nothing Then
        Finally
            ' The base class always gets the same disposing flag, so it can release its own
            ' resources.
            MyBase.Dispose(disposing)
        End Try 'Try
    End Sub 'Dispose(disposing)

End Class
