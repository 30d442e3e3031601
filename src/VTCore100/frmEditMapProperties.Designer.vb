<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<ComClass("A860E07D-C6BD-4CF8-9F23-6057418158DD", "53CAE24D-7CD5-4B55-B7DC-E9758388376B", "16FD7A03-460A-4511-A510-BE9DDA9FB885")> _
Partial Class frmEditMapProperties
    Inherits DravoNo.frmBase

    Public Sub New()
        mbInitializing = True
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents fraTransformColors As System.Windows.Forms.GroupBox
    Friend WithEvents cmdUpColor As System.Windows.Forms.Button
    Friend WithEvents lblUpColor As System.Windows.Forms.Label
    Friend WithEvents lblUp As System.Windows.Forms.Label
    Friend WithEvents fraColorSettings As System.Windows.Forms.GroupBox
    Friend WithEvents fraDisplayOptions As System.Windows.Forms.GroupBox
    Friend WithEvents fraSignalOptions As System.Windows.Forms.GroupBox
    Friend WithEvents hscRoofColorMultiplier As System.Windows.Forms.HScrollBar
    Friend WithEvents hscBodyColorMultiplier As System.Windows.Forms.HScrollBar
    Friend WithEvents lblRoofSaturation As System.Windows.Forms.Label
    Friend WithEvents lblBodySaturation As System.Windows.Forms.Label
    Friend WithEvents cmdHighlightColor As System.Windows.Forms.Button
    Friend WithEvents lblHighLightColor As System.Windows.Forms.Label
    Friend WithEvents lblHighlight As System.Windows.Forms.Label
    Friend WithEvents cmdDownColor As System.Windows.Forms.Button
    Friend WithEvents lblDownColor As System.Windows.Forms.Label
    Friend WithEvents lblMedian As System.Windows.Forms.Label
    Friend WithEvents cmdMedianColor As System.Windows.Forms.Button
    Friend WithEvents lblMedianColor As System.Windows.Forms.Label
    Friend WithEvents lblDown As System.Windows.Forms.Label
    Friend WithEvents cmdFloorColor As System.Windows.Forms.Button
    Friend WithEvents lblFloorColor As System.Windows.Forms.Label
    Friend WithEvents hscAmbientLight As System.Windows.Forms.HScrollBar
    Friend WithEvents hscGroupOpaqueness As System.Windows.Forms.HScrollBar
    Friend WithEvents hscFloorOpaqueness As System.Windows.Forms.HScrollBar
    Friend WithEvents hscControlOpaqueness As System.Windows.Forms.HScrollBar
    Friend WithEvents lblText As System.Windows.Forms.Label
    Friend WithEvents lblFloor As System.Windows.Forms.Label
    Friend WithEvents lblAmbientLight As System.Windows.Forms.Label
    Friend WithEvents lblGroupOpaqueness As System.Windows.Forms.Label
    Friend WithEvents lblFloorOpaqueness As System.Windows.Forms.Label
    Friend WithEvents cmdTextColor As System.Windows.Forms.Button
    Friend WithEvents lblTextColor As System.Windows.Forms.Label
    Friend WithEvents lblControlOpaqueness As System.Windows.Forms.Label
    Friend WithEvents chkShowGrid As System.Windows.Forms.CheckBox
    Friend WithEvents chkDisplayTooltips As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoSortPlateCylinders As System.Windows.Forms.CheckBox
    Friend WithEvents chkDisplaySymbolInfo As System.Windows.Forms.CheckBox
    Friend WithEvents chkGroupNames As System.Windows.Forms.CheckBox
    Friend WithEvents txtNumBlinkSeconds As System.Windows.Forms.TextBox
    Friend WithEvents lblNumBlinkSeconds As System.Windows.Forms.Label
    Friend WithEvents chkDisplayExitSignals As System.Windows.Forms.CheckBox
    Friend WithEvents chkDisplayInTradeSignals As System.Windows.Forms.CheckBox
    Friend WithEvents chkDisplayReinforcedSignals As System.Windows.Forms.CheckBox
    Friend WithEvents chkDisplayNewSignals As System.Windows.Forms.CheckBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdReset As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmdControlColor As System.Windows.Forms.Button
    Friend WithEvents lblControlColor As System.Windows.Forms.Label
    Friend WithEvents hscChartOpaqueness As System.Windows.Forms.HScrollBar
    Friend WithEvents lblChartOpaqueness As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdControlTextColor As System.Windows.Forms.Button
    Friend WithEvents lblControlTextColor As System.Windows.Forms.Label
    Friend WithEvents cmdBackgroundColor As System.Windows.Forms.Button
    Friend WithEvents lblBackgroundColor As System.Windows.Forms.Label
    Friend WithEvents lblSky As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdBackgroundImage As System.Windows.Forms.Button
    Friend WithEvents optBackgroundImageFixed As System.Windows.Forms.RadioButton
    Friend WithEvents optBackgroundImageNone As System.Windows.Forms.RadioButton
    Friend WithEvents lblBackgroundImage As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbGroupShape As System.Windows.Forms.ComboBox
    Friend WithEvents cmbCylinderShape As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmbControlLook As System.Windows.Forms.ComboBox
    Friend WithEvents mnuSkins As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuSkinClassic As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSkinStealth As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSkinLight As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdGridColor As System.Windows.Forms.Button
    Friend WithEvents lblGridColor As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmdSectorColor As System.Windows.Forms.Button
    Friend WithEvents lblSectorColor As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmdSectorTextColor As System.Windows.Forms.Button
    Friend WithEvents lblSectorTextColor As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmdSectorBodyColor As System.Windows.Forms.Button
    Friend WithEvents lblSectorBodyColor As System.Windows.Forms.Label
    Friend WithEvents fraSectorPlacement As System.Windows.Forms.GroupBox
    Friend WithEvents txtMaxColumns As System.Windows.Forms.TextBox
    Friend WithEvents txtMaxRows As System.Windows.Forms.TextBox
    Friend WithEvents optSectorPlacementMaxColumns As System.Windows.Forms.RadioButton
    Friend WithEvents optSectorPlacementMaxRows As System.Windows.Forms.RadioButton
    Friend WithEvents optSectorPlacementAuto As System.Windows.Forms.RadioButton
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents hscMaxRadius As System.Windows.Forms.HScrollBar
    Friend WithEvents hscGroupSpacingX As System.Windows.Forms.HScrollBar
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents hscGroupSpacingY As System.Windows.Forms.HScrollBar
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents mnuSkinDefault As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdShortSignalColor As System.Windows.Forms.Button
    Friend WithEvents lblShortSignalColor As System.Windows.Forms.Label
    Friend WithEvents lblShortSignal As System.Windows.Forms.Label
    Friend WithEvents cmdLongSignalColor As System.Windows.Forms.Button
    Friend WithEvents lblLongSignalColor As System.Windows.Forms.Label
    Friend WithEvents lblLongSignal As System.Windows.Forms.Label

    Private mbInitializing As Boolean
    Private mbOK As Boolean
    Private mbDirty As Boolean
End Class
