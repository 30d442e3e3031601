Option Strict Off
Option Explicit On

Imports DravoNo
Imports VTUtility100
Imports VTIndicators100

Partial Public Class ctlTradePlanEditor
    Inherits ctlBase
#Region "  Class Scope Declarations"

#Region "Global Class Events"

    ''' <summary>
    ''' Friend limits handlers to this assembly. RaiseEvent does nothing while no handler is
    ''' attached, so the chart redraws only if something has subscribed.
    ''' </summary>
    Friend Event OnRefreshChart As OnRefreshChartEventHandler

#End Region

#Region "Global Class Variables/Constants"

    'hard codes for the color steps.....
    Private ReadOnly STEPCOLOR As Color
    ''' <summary>
    ''' These colors are ReadOnly, so they can be assigned only in a constructor.
    ''' </summary>
    Private ReadOnly LOCKED_COLOR As Color
    Private ReadOnly INVALIDCOLOR As Color

#Region "INI Constants"

    ''' <summary>
    ''' These are the section and key names for the stored panel height. Renaming either means
    ''' values saved under the old names are no longer found.
    ''' </summary>
    Private Const INI_SECTION_EDITOR As String = "Trade Plan Editor"
    Private Const INI_ITEM_PANEL_HEIGHT As String = "Panel_Height"

#End Region

#Region "Private Class Variables"

    Private moTradePlan As ITradePlan
    Private moOrderSupport As IOrderSupport
    Private moOTUtility As IOTUtility

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these grids and the editor. Assigning a new instance
    ''' detaches the handlers from the old object and attaches them to the new one.
    ''' </summary>
    Private WithEvents moTextEditorControl As Editor.TextEditorControl
    Private WithEvents moGridTradePlan As CGrid
    Private WithEvents moGridVirtuals As CGrid
    Private WithEvents moGridStopParams As CGrid

    'data tables.....
    Private mdtTradePlan As DataTable
    Private mdtVirtuals As DataTable
    Private mdvVirtuals As DataView
    Private mdtStopParamsBase As DataTable
    Private mdtStopOptionsBase As DataTable

    Private mdtStopParams As DataTable
    Private mdvStopParams As DataView
    Private mdtStopOptions As DataTable
    Private mdvStopOptions As DataView

    'Private variables to hold an instance of the stops.....
    Private mcolStopParams As SortedList
    ''' <summary>
    ''' This is a non-generic SortedList, so keys stay in sorted order. Adding a duplicate key
    ''' throws ArgumentException, and a Nothing key throws ArgumentNullException.
    ''' </summary>
    Private mcolStopOptions As SortedList

    'this list just holds"targets" attached to the buy/sell/short/close
    'labels
    Private mcolOrderLegs As SortedList(Of Integer, String)
    Private mlistOrderContols As List(Of ctlOrder)
    ''' <summary>
    ''' The same key rules apply here: keys are kept ordered, and a duplicate or Nothing key is
    ''' rejected on Add.
    ''' </summary>
    Private mcolStops As SortedList

    Private mdCurrentClose As Double
    'bagain is ti tell whether the window is open yet.....
    Private mbInit As Boolean
    Private mbSizeInfoSet As Boolean

    Private mnAllowedClass As IOrder.enuOrderClass
    Private mbLockEditing As Boolean

    'the test stop....
    Friend WithEvents chkTestStopInSession As System.Windows.Forms.CheckBox
    'the object to add the delegate for the stop setup......
    Private mdelAddParam As CStrategyBlockBase.DelegateAddStrategyFinderParameter


#End Region

#End Region
#End Region
#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        STEPCOLOR = Color.Aquamarine
        LOCKED_COLOR = Color.LightGray
        INVALIDCOLOR = Color.Tomato
        mcolStopParams = New SortedList
        mcolStopOptions = New SortedList
        mcolOrderLegs = New SortedList(Of Integer, String)
        mlistOrderContols = New List(Of ctlOrder)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed members are released only on an explicit Dispose. When this runs from the
        ' finalizer (disposing False), other objects may already be finalized, so components is
        ' left alone.
        If disposing Then
            If (Not components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base control is told to dispose on both paths, after this class has released its own
        ' members.
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents tdbVirtuals As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents fraVirtuals As System.Windows.Forms.GroupBox
    Friend WithEvents fraAdjustStop As System.Windows.Forms.GroupBox
    Friend WithEvents optHighLowPrice As System.Windows.Forms.RadioButton
    Friend WithEvents optClosePrice As System.Windows.Forms.RadioButton
    Friend WithEvents fraVBAEditor As System.Windows.Forms.GroupBox
    Friend WithEvents cmdApply As System.Windows.Forms.Button
    Friend WithEvents lblVBAEditor As System.Windows.Forms.Label
    Friend WithEvents cmdFormulaBuilder As System.Windows.Forms.Button
    Friend WithEvents cmbVirtualUnits As System.Windows.Forms.ComboBox
    Friend WithEvents ttMain As System.Windows.Forms.ToolTip
    Friend WithEvents fraTradePlanView As System.Windows.Forms.GroupBox
    Friend WithEvents mnuTradePlan As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuInsertStep As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDeleteStep As System.Windows.Forms.MenuItem
    Friend WithEvents mnuStartStep As System.Windows.Forms.MenuItem
    Friend WithEvents tdbTPView As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents tdbStopParams As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents fraStopParams As System.Windows.Forms.GroupBox
    Friend WithEvents cmdVirtualDefaults As System.Windows.Forms.Button
    Friend WithEvents mnuAddCondition As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRemoveCondition As System.Windows.Forms.MenuItem
    Friend WithEvents lblVirtualMsg As System.Windows.Forms.Label
#End Region


End Class
