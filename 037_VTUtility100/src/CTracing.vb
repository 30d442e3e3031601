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

End Class
