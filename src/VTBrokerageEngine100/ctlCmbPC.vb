Imports DravoNo
Imports VTUtility100

''' <summary>
''' A drop-down of bar periods (periodicity and compression): the periods are added one by one, an
''' "All" entry stands for every period when ShowAll is set, and the chosen one is read back through
''' Periodicity and Compression.
''' </summary>
Public Class ctlCmbPC
    Inherits ctlBase

    Private WithEvents cboPC As ComboBox
    ''' <summary>
    ''' Holds the periods behind the list entries, in the same order. With ShowAll the list has one
    ''' extra entry at index 0, so entry i maps to mcolPeriods(i - 1).
    ''' </summary>
    Private ReadOnly mcolPeriods As New List(Of CPeriod)
    Private mbShort As Boolean
    Private mbShowAll As Boolean
    ''' <summary>
    ''' Stays invalid (with compression 0) until an entry is selected. Periodicity and Compression
    ''' return these cached values, not the list's current text.
    ''' </summary>
    Private mnPeriodicity As enuPeriodicity = enuPeriodicity.enuPeriodInvalid
    Private mnCompression As Short

    Public Sub New()
        cboPC = New ComboBox
        cboPC.Dock = DockStyle.Fill
        ' DropDownList is the default, so only listed periods can be chosen (see Editable).
        cboPC.DropDownStyle = ComboBoxStyle.DropDownList
        Controls.Add(cboPC)
    End Sub

    ''' <summary>
    ''' Empties both the period list and the entries, so Init must be called again before anything
    ''' shows.
    ''' </summary>
    Public Sub ResetCollection()
        mcolPeriods.Clear()
        cboPC.Items.Clear()
    End Sub

    ''' <summary>
    ''' Only records the period, which appears in the list at the next Init.
    ''' </summary>
    Public Sub AddPeriodicityCompression(ByVal oPeriod As CPeriod)
        mcolPeriods.Add(oPeriod)
    End Sub

    ''' <summary>False: only the listed periods can be chosen.</summary>
    Public Property Editable() As Boolean
        Get
            Return cboPC.DropDownStyle = ComboBoxStyle.DropDown
        End Get
        Set(ByVal value As Boolean)
            cboPC.DropDownStyle = If(value, ComboBoxStyle.DropDown, ComboBoxStyle.DropDownList)
        End Set
    End Property

    ''' <summary>Short names (5m, D, W) instead of long ones (5 Minute, Daily, Weekly).</summary>
    Public Property [Short]() As Boolean
        Get
            Return mbShort
        End Get
        Set(ByVal value As Boolean)
            mbShort = value
        End Set
    End Property

    ''' <summary>An "All" entry (every period) heads the list.</summary>
    Public Property ShowAll() As Boolean
        Get
            Return mbShowAll
        End Get
        Set(ByVal value As Boolean)
            mbShowAll = value
        End Set
    End Property

    ''' <summary>Fills the list from the added periods and chooses the given one (else the first).</summary>
    Public Sub Init(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
        ' Clearing the entries sets SelectedIndex to -1. The change handler ignores that, so
        ' Periodicity and Compression keep their previous values until a new entry is selected.
        cboPC.Items.Clear()
        If mbShowAll Then cboPC.Items.Add(TL("All"))
        For Each oPeriod As CPeriod In mcolPeriods
            cboPC.Items.Add(Describe(oPeriod.Periodicity, oPeriod.Compression, mbShort))
        Next
        ' Selecting an entry raises SelectedIndexChanged, and that handler is what updates the
        ' cached period.
        PeriodicityCompression(nPeriodicity, nCompression)
        ' When the requested period is not listed, the first entry (All, when shown) is chosen
        ' instead. An empty list selects nothing.
        If cboPC.SelectedIndex < 0 AndAlso cboPC.Items.Count > 0 Then cboPC.SelectedIndex = 0
    End Sub

    ''' <summary>Chooses the period when the list has it.</summary>
    Public Sub PeriodicityCompression(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
        If nPeriodicity = enuPeriodicity.enuPeriodAll AndAlso mbShowAll Then
            cboPC.SelectedIndex = 0
            Exit Sub
        End If
        ' Example: with ShowAll and periods [Daily 1, Minute 5], asking for Minute 5 finds index 1
        ' and selects entry 2. A period that is missing, or that was added after Init, leaves the
        ' selection unchanged.
        Dim nIndex As Integer = mcolPeriods.FindIndex(Function(p) p.Periodicity = nPeriodicity AndAlso p.Compression = nCompression)
        If nIndex >= 0 AndAlso nIndex + If(mbShowAll, 1, 0) < cboPC.Items.Count Then cboPC.SelectedIndex = nIndex + If(mbShowAll, 1, 0)
    End Sub

    Public ReadOnly Property Periodicity() As enuPeriodicity
        Get
            Return mnPeriodicity
        End Get
    End Property

    Public ReadOnly Property Compression() As Short
        Get
            Return mnCompression
        End Get
    End Property

    Private Sub cboPC_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboPC.SelectedIndexChanged
        Dim nIndex As Integer = cboPC.SelectedIndex - If(mbShowAll, 1, 0)
        ' Entry 0 is All only when ShowAll is set, and All carries compression 0.
        If mbShowAll AndAlso cboPC.SelectedIndex = 0 Then
            mnPeriodicity = enuPeriodicity.enuPeriodAll
            mnCompression = 0
        ElseIf nIndex >= 0 AndAlso nIndex < mcolPeriods.Count Then
            mnPeriodicity = mcolPeriods(nIndex).Periodicity
            mnCompression = mcolPeriods(nIndex).Compression
        End If
    End Sub

    ''' <summary>A period's name: "5 Minute", "Daily", "2 Weekly" (short: "5m", "D", "2W").</summary>
    Friend Shared Function Describe(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal bShort As Boolean) As String
        Dim sName As String
        Dim sShort As String
        Select Case nPeriodicity
            Case enuPeriodicity.enuPeriodTicks : sName = "Tick" : sShort = "t"
            Case enuPeriodicity.enuPeriodMinutes : sName = "Minute" : sShort = "m"
            Case enuPeriodicity.enuPeriodDaily : sName = "Daily" : sShort = "D"
            Case enuPeriodicity.enuPeriodWeekly : sName = "Weekly" : sShort = "W"
            Case enuPeriodicity.enuPeriodMonthly : sName = "Monthly" : sShort = "M"
            Case enuPeriodicity.enuPeriodQuarterly : sName = "Quarterly" : sShort = "Q"
            Case enuPeriodicity.enuPeriodYearly : sName = "Yearly" : sShort = "Y"
            Case enuPeriodicity.enuPeriodVolume : sName = "Volume" : sShort = "v"
            Case enuPeriodicity.enuPeriodRange : sName = "Range" : sShort = "r"
            ' Any other periodicity uses the enum member's name for both forms.
            Case Else : sName = nPeriodicity.ToString() : sShort = sName
        End Select
        sName = TL(sName)
        ' In the short form, minutes and ticks always show the number, and other periods show it
        ' only when it is above 1. For example, Minutes 1 gives "1m", Daily 1 gives "D" and Weekly
        ' 2 gives "2W". sShort does not pass through TL.
        If bShort Then Return If(nCompression > 1 OrElse nPeriodicity = enuPeriodicity.enuPeriodMinutes OrElse nPeriodicity = enuPeriodicity.enuPeriodTicks, CStr(nCompression), "") & sShort
        ' The long form follows the same rule: Minutes 5 gives "5 Minute", while Daily 1 gives
        ' just the name.
        If nPeriodicity = enuPeriodicity.enuPeriodMinutes OrElse nPeriodicity = enuPeriodicity.enuPeriodTicks OrElse nCompression > 1 Then Return CStr(nCompression) & " " & sName
        Return sName
    End Function

End Class
