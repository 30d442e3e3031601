' Declares the fields and Windows Forms controls of a user control derived from ctlBase: two
' CNeuralNetwork references, several Boolean flags, a stored delegate, and text boxes, check
' boxes, radio buttons and group boxes named for warmup, bins, rescaling, validation, momentum and
' error limits. Its Dispose override frees the designer's component container before handing
' disposal to ctlBase. Option Strict Off permits implicit narrowing conversions and late binding
' throughout the class.
Option Strict Off
Option Explicit On
Imports DravoNo
Imports VTUtility100

Partial Public Class ctlNNSettings
	Inherits ctlBase

#Region "Private members"
	Private moLongNN As CNeuralNetwork
	Private moShortNN As CNeuralNetwork
	''' <summary>
	''' These flags, like mbDirty, have no initializer, so each reads False until some code assigns
	''' it.
	''' </summary>
	Private mbShowLong As Boolean
	Private mbEditable As Boolean
	Private mbResearch As Boolean
	Private mbInitialized As Boolean

	''' <summary>
	''' Stores a delegate of the type CStrategyBlockBase defines; it stays Nothing until assigned,
	''' so invoking it unset would throw.
	''' </summary>
	Private mdelAddParam As CStrategyBlockBase.DelegateAddStrategyFinderParameter


#End Region

	Friend WithEvents lblClusterNetworks As System.Windows.Forms.Label
	Friend WithEvents ToolTip2 As System.Windows.Forms.ToolTip
	Friend WithEvents panSeparator2 As System.Windows.Forms.Panel
	Friend WithEvents panSeparator1 As System.Windows.Forms.Panel
	Friend WithEvents lblPriorTo As System.Windows.Forms.Label
	''' <summary>
	''' Public controls, unlike the Friend ones, can be reached from outside the assembly;
	''' WithEvents lets Handles clauses bind to their events.
	''' </summary>
	Public WithEvents txtWarmup As System.Windows.Forms.TextBox
	Public WithEvents lblWarmup As System.Windows.Forms.Label
	Friend WithEvents chkDicretize As System.Windows.Forms.CheckBox
	Public WithEvents lblBins As System.Windows.Forms.Label
	Public WithEvents txtBins As System.Windows.Forms.TextBox
	Friend WithEvents chkDataMining As System.Windows.Forms.CheckBox
	Friend WithEvents cmbRescaleMethod As System.Windows.Forms.ComboBox
	Public WithEvents lblRescaleMethod As System.Windows.Forms.Label
	Public WithEvents lblValidation As System.Windows.Forms.Label
	Public WithEvents txtGeneralization As System.Windows.Forms.TextBox
	Public WithEvents txtValidation As System.Windows.Forms.TextBox
	Friend WithEvents chkGeneralization As System.Windows.Forms.CheckBox
	Public WithEvents lblGeneralization As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents txtMomentum As System.Windows.Forms.TextBox
	Public WithEvents lblMaxError As System.Windows.Forms.Label
	Public WithEvents txtMaxError As System.Windows.Forms.TextBox
	Public WithEvents lblOutlierStDev As System.Windows.Forms.Label
	Public WithEvents txtOutlierStDev As System.Windows.Forms.TextBox
	Friend WithEvents optConstant As System.Windows.Forms.RadioButton
	Friend WithEvents optAdaptive As System.Windows.Forms.RadioButton
	Friend WithEvents optClassic As System.Windows.Forms.RadioButton
	Friend WithEvents optCrossValidation As System.Windows.Forms.RadioButton
	Friend WithEvents Panel1 As System.Windows.Forms.Panel

#Region "Event Handler"
	Private mbDirty As Boolean

#End Region

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		' Only the explicit Dispose path releases managed components; during finalization they may
		' already be collected.
		If disposing Then
			' The container is Nothing when the designer created no components that need one.
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		' Runs on both paths so ctlBase can release its own resources.
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	Friend WithEvents fraDataPeriod As System.Windows.Forms.GroupBox
	Friend WithEvents lblBars As System.Windows.Forms.Label
	Public WithEvents txtLastDate As System.Windows.Forms.TextBox
	Public WithEvents txtBarsPriorTo As System.Windows.Forms.TextBox
	Friend WithEvents optCustomDate As System.Windows.Forms.RadioButton
	Friend WithEvents optBacktest As System.Windows.Forms.RadioButton
	Friend WithEvents fraTrainFor As System.Windows.Forms.GroupBox

	Private BLOCK As String

#Region "Public Property"


#End Region

#Region "Private methods"


#End Region

#Region "Public methods"


#End Region
End Class
