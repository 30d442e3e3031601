Option Strict On
Option Explicit On

Imports DravoNo

''' <summary>
''' What the host hands the script functions: the bars of the symbol a script runs on, and the
''' flag that the functions raise when an indicator could not be computed.
''' </summary>
Partial Public Module _modMain

    Private moSymbolData As CNSDPBase
    Private mbVBAFailure As Boolean

    ''' <summary>The bars of the symbol the script runs on; set by the host before a script runs.</summary>
    <CLSCompliant(False)> _
    Public Property SymbolData() As CNSDPBase
        Get
            Return moSymbolData
        End Get
        Set(ByVal value As CNSDPBase)
            moSymbolData = value
        End Set
    End Property

    ''' <summary>Raised (True) by a function whose indicator failed; the host clears it before a run.</summary>
    Public Sub _SetVBAFailure(ByVal bFailed As Boolean)
        mbVBAFailure = bFailed
    End Sub

    ''' <summary>Whether a function of the last run raised the failure flag.</summary>
    Public Function _GetVBAFailure() As Boolean
        Return mbVBAFailure
    End Function

    ''' <summary>A copy of the array, so later changes by the caller do not reach the cached descriptions.</summary>
    Public Function CopyParamInfo(ByVal atInfo() As ParameterInfo) As ParameterInfo()
        If atInfo Is Nothing Then Return Nothing
        Return CType(atInfo.Clone(), ParameterInfo())
    End Function

End Module
