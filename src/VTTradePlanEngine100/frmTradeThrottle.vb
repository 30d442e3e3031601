' Declares the throttle form's designer-side pieces: the events it exposes to listeners, its
' controls, and the settings fields behind the sliders and trade limits. The constructor builds
' the controls and raises mbInitializing for exactly that span. Dispose releases the designer's
' component container before handing off to the base form.
Option Strict Off
Option Explicit On

Imports DravoNo
Imports EvveRen
Imports VTBrokerageUI100
Imports VTUtility100
Imports VTGraphs100
Imports System.Runtime.InteropServices
Imports System.Math

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmTradeThrottle
    Inherits DravoNo.frmBase

#Region "Events"
    ''' <summary>
    ''' Each event is typed by a named delegate, so any handler must match that delegate's signature
    ''' rather than the usual sender/EventArgs pair.
    ''' </summary>
    Public Event OnSubmitOrders As OnSubmitOrdersEventHandler

    Public Event OnTradeThrottle As OnTradeThrottleEventHandler
    Public Event OnUpdateTradeThrottlePotential As OnUpdateTradeThrottlePotentialEventHandler
    Public Event OnUpdateThrottleStatus As OnUpdateThrottleStatusEventHandler
    Public Event OnCloseThrottle As OnCloseThrottleEventHandler
    Public Event OnChokeThrottle As OnChokeThrottleEventHandler
    Public Event OnExitThrottle As OnExitThrottleEventHandler
    Public Event IsOptionTradePlan As IsOptionTradePlanEventHandler

    'MTM Chart Event
    Public Event OnChartSymbol As OnChartSymbolEventHandler


#End Region

#Region "Structures"
#End Region

#Region "Controls"

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring controls WithEvents lets methods attach with Handles clauses, and assigning a new
    ''' control to one of these fields moves those handlers to the new instance.
    ''' </summary>
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents chkExitAll As System.Windows.Forms.CheckBox
    Friend WithEvents trkTotalAllocation As System.Windows.Forms.TrackBar
    Friend WithEvents trkLSRatio As System.Windows.Forms.TrackBar
    Friend WithEvents lblTotalAllocation As System.Windows.Forms.Label
    Friend WithEvents lblPerTradeAllocation As System.Windows.Forms.Label
    Friend WithEvents chkAny As System.Windows.Forms.CheckBox
    Friend WithEvents txtTotalAllocation As System.Windows.Forms.TextBox
    Friend WithEvents chkFormingSignal As System.Windows.Forms.CheckBox
    Friend WithEvents chkNewSignal As System.Windows.Forms.CheckBox
    Friend WithEvents chkReinforcingSignal As System.Windows.Forms.CheckBox
    Friend WithEvents chkInSignal As System.Windows.Forms.CheckBox
    Friend WithEvents chkPattern As System.Windows.Forms.CheckBox
    Friend WithEvents chkRequireSignal As System.Windows.Forms.CheckBox
    Friend WithEvents chkRequirePattern As System.Windows.Forms.CheckBox
    Friend WithEvents lblZeroMargin As System.Windows.Forms.Label
    Friend WithEvents trkChoke As System.Windows.Forms.TrackBar
    Friend WithEvents lblBars As System.Windows.Forms.Label
    Friend WithEvents txtInBars As System.Windows.Forms.TextBox
    Friend WithEvents lblLSRatio As System.Windows.Forms.Label
    Friend WithEvents lblLSStatus As System.Windows.Forms.Label
    Friend WithEvents lbl10 As System.Windows.Forms.Label
    Friend WithEvents lbl11 As System.Windows.Forms.Label
    Friend WithEvents lbl12 As System.Windows.Forms.Label
    Friend WithEvents lbl13 As System.Windows.Forms.Label
    Friend WithEvents lbl01 As System.Windows.Forms.Label
    Friend WithEvents lbl31 As System.Windows.Forms.Label
    Friend WithEvents lbl21 As System.Windows.Forms.Label
    Friend WithEvents lblSettings As System.Windows.Forms.Label
    Friend WithEvents chkUsePriority As System.Windows.Forms.CheckBox

#End Region

#Region "Members"

    Private Const INI_SECTION_THROTTLE As String = "Throttle Settings"

    ''' <summary>
    ''' True only while InitializeComponent runs, so change handlers can check it and ignore events
    ''' fired as the designer code sets initial control values.
    ''' </summary>
    Private mbInitializing As Boolean                   ' initializing form
    Private mbReadyToSubmit As Boolean                  ' ready to submit once program initializes fully
    Private msPriority As String
    Private msSelectedSignal As String

    Private mnBPPerTrade As Integer
    ' The unrounded slider positions that the keyboard steps move (the sliders take whole numbers).
    Private mfLSRatio As Single
    Private mfTotalAllocPct As Single
    Private mfChokePct As Single
    Private moDataManager As IDataManager

    Public mbThrottleUpdateUI As Boolean    'prevent UI update loops

    'Boolean flags that will be set in the backend (Tradeplan) when loading / saving preferences for this form or Throttle symbol
    Public mbMinShortPrice As Boolean
    ''' <summary>
    ''' Most limits come as an enabling Boolean plus a value field, such as mbMinShortPrice with
    ''' mfMinShortPrice, but not every flag here has a value partner.
    ''' </summary>
    Public mfMinShortPrice As Single
    Public mbMaxBidAskSpread As Boolean
    Public mfMaxBidAskSpread As Single
    Public mbMaxBidAskPercent As Boolean
    Public mbMaxSharesPerTrade As Boolean
    Public mnMaxSharesPerTrade As Integer
    Public mbTradeInIncrements As Boolean
    Public mnTradeInIncrements As Integer
    Public mbAllowOddLots As Boolean
    Public mbTrailingChoke As Boolean
    Public mbTickChoke As Boolean
    Public mbChokeInPnts As Boolean
    ''' <summary>
    ''' Private, unlike the flags around it, so code outside this class cannot set it directly.
    ''' </summary>
    Private mbShowConfirmation As Boolean
    Public mbDontWarnOnClose As Boolean

#End Region

#Region "Properties"

    ''' <summary>
    ''' The initializer runs right after MyBase.New, so this control already exists by the time
    ''' InitializeComponent runs.
    ''' </summary>
    Private WithEvents ctlThrottleOrders As New ctlThrottleOrders

#End Region

#Region "Methods"

#Region "Constructors"

    Public Sub New()
        ' Must come first; Visual Basic runs the field initializers, including the
        ' ctlThrottleOrders one, immediately after this call.
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        mbInitializing = True
        InitializeComponent()
        ' If InitializeComponent throws, the flag stays True, but construction fails anyway, so no
        ' caller ever sees the form in that state.
        mbInitializing = False

    End Sub
#End Region

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is False on the finalizer path, where managed objects must not be touched, and
        ' components stays Nothing when the designer created nothing that needs it.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Called on both paths so the base form still frees its window handle and child controls.
        MyBase.Dispose(disposing)
    End Sub

#End Region

End Class
