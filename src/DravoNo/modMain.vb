Public Module modMain

    Friend Const PROJECT_NAME As String = "Base Class Library"
    Friend Const PROJECT_NAME_SHORT As String = "Base"
    Friend Const PROJECT_NAMESPACE As String = "DravoNo"
    Friend Const PROJECT_ASSEMBLY_KEY As String = "V:\VB60\Dlls\ZenteRex.pfx"

    ''' <summary>
    ''' These module-level fields stay Nothing, False or 0 until a host application assigns them.
    ''' </summary>
    Public goMouse As INSMouse

    'general project level flags
    Public gbDebug As Boolean
    Public gbAutoTesting As Boolean

    Public gnInternetTimeOut As Integer

    Public goProcess As IOTProcessStatus

    ''' <summary>
    ''' Hosts return a new plottable object for the given ProgId.
    ''' </summary>
    Public Delegate Function DelegateCreatePlottable(ByVal sProgId As String) As CPlottableBase
    ''' <summary>
    ''' set by each host to fetch a new plottable object
    ''' bound when view object initialized in host. must be set!
    ''' </summary>
    ''' <remarks></remarks>
    Public gdelCreatePlottable As DelegateCreatePlottable

    Public goIDataServer As IDataServer

End Module
