' Defines the contract for a setup manager: named setups reached by name or as a list, a load,
' edit, compile and save lifecycle, timeframe codes, color lookups, and extraction of draw and
' tooltip data from a setup data string. Load is the only lifecycle member that takes a path, and
' Save takes none.
Option Strict On
Option Explicit On

''' <summary>
''' The Guid fixes the COM identity of the interface, so changing it breaks COM clients bound to the
''' old identifier.
''' </summary>
<System.Runtime.InteropServices.Guid("E7D6FEEA-4048-4E66-BBE9-36F1A4564034")> _
Public Interface IEasySetupManager

    Property DefaultSetup() As String

    Property UseDefaultSetupWhenNoSignal() As Boolean

    ReadOnly Property NumSquaresDefined() As Integer
    ReadOnly Property Setups() As IList(Of IEasySetup)

    ''' <summary>
    ''' This is a default property, so a manager reference can be indexed directly, as
    ''' oManager("name").
    ''' </summary>
    Default ReadOnly Property Setup(ByVal sName As String) As IEasySetup

    Sub Load(ByVal sPath As String)

    Sub Save()
    Sub Compile()
    ''' <summary>
    ''' Dispose is an ordinary member here, not IDisposable.Dispose, so a Using block cannot release
    ''' an IEasySetupManager and callers must call it explicitly.
    ''' </summary>
    Sub Dispose()
    Function Edit() As Boolean


    Function TryGetSetup(ByVal sName As String, ByRef oSetup As IEasySetup) As Boolean

    ''' <summary>
    ''' The signature mirrors DecodeTimeframe: this one turns a periodicity and compression pair
    ''' into a string code, and the other returns the pair through ByRef arguments.
    ''' </summary>
    Function CodeTimeframe(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As String

    Function DecodeTimeframe(ByVal sCode As String, _
                             ByRef nPeriodicity As enuPeriodicity, _
                             ByRef nCompression As Short) As Boolean

    Function GetColorIndex(ByVal nColor As Integer) As Integer
    Function GetColor(ByVal nColorIndex As Integer) As Integer
    Function GetColorGDI(ByVal nColorIndex As Integer) As Integer

    Function GetRuleFormula(ByVal sSetupName As String, _
                            ByVal nColumn As Integer, _
                            ByVal nRulePriority As Integer, _
                            ByRef sFormula As String) As Boolean

    ''' <summary>
    ''' The arrays are ByRef so the implementation can allocate or resize them. Compression is
    ''' Integer here but Short in CodeTimeframe, so a Short argument widens implicitly.
    ''' </summary>
    Function ExtractDrawInfo(ByVal nActivePeriodicity As enuPeriodicity, _
                        ByVal nActiveCompression As Integer, _
                        ByVal sSetupData As String, _
                        ByRef anColors() As Integer, _
                        ByRef abCurrentTimeframe() As Boolean) As Integer

    Function ExtractTooltipInfo(ByVal nActivePeriodicity As enuPeriodicity, _
                                ByVal nActiveCompression As Integer, _
                                ByVal sSetupData As String, _
                                ByVal nSubColIndex As Integer) As String

End Interface
