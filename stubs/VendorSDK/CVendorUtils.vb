' Stand-in for the broker vendor SDK's utility object (CVendorUtils), outside code that can't be
' had here. The trade plan manager holds one and disposes it; it calls nothing else of it, so the
' stand-in has only that: disposing it releases the vendor session it would hold (none here).
Public Class CVendorUtils
    Implements IDisposable

    Private mbDisposed As Boolean

    Public ReadOnly Property Disposed() As Boolean
        Get
            Return mbDisposed
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        mbDisposed = True
    End Sub

End Class
