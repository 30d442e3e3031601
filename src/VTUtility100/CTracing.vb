''' <summary>
''' A named trace of the real-time and option-data services: lines written to System.Diagnostics
''' Trace when enabled.
''' </summary>
Public Class CTracing

    Private ReadOnly msName As String
    Private mbEnabled As Boolean

    Public Sub New(ByVal sName As String)
        msName = sName
    End Sub

    Public Property Enabled() As Boolean
        Get
            Return mbEnabled
        End Get
        Set(ByVal value As Boolean)
            mbEnabled = value
        End Set
    End Property

    Public Sub Trace(ByVal sMessage As String)
        If mbEnabled Then System.Diagnostics.Trace.WriteLine(Now.ToString("HH:mm:ss.fff") & " " & sMessage, msName)
    End Sub

    ''' <summary>A detail line (String.Format of sFormat with aArgs), written when the trace is enabled.</summary>
    Public Sub TraceVerbose(ByVal sFormat As String, ByVal ParamArray aArgs() As Object)
        If mbEnabled Then Trace(String.Format(sFormat, aArgs))
    End Sub

    ''' <summary>Whether detail lines are written; callers test it before building costly ones.</summary>
    Public Function TraceVerboseEnabled() As Boolean
        Return mbEnabled
    End Function

    ''' <summary>An error line, written whether or not the trace is enabled.</summary>
    Public Sub TraceError(ByVal sMessage As String)
        System.Diagnostics.Trace.WriteLine(Now.ToString("HH:mm:ss.fff") & " ERROR " & sMessage, msName)
    End Sub

End Class
