Option Strict On
Option Explicit On

Imports System.Threading

''' <summary>
''' The result of a background update that the library queues (COptionsDataManager's
''' BeginUpdateOptionable): the caller's state and callback, a handle that is set on completion,
''' and the exception that the update failed with, if any.
''' </summary>
Public Class CNSAsyncResult
    Implements IAsyncResult
    Implements IDisposable

    Private ReadOnly moState As Object
    Private ReadOnly moCallback As AsyncCallback
    Private ReadOnly moWaitHandle As New ManualResetEvent(False)
    Private mbCompleted As Boolean
    Private moException As Exception

    Public Sub New(ByVal oState As Object, ByVal oCallback As AsyncCallback)
        moState = oState
        moCallback = oCallback
    End Sub

    Public ReadOnly Property AsyncState() As Object Implements IAsyncResult.AsyncState
        Get
            Return moState
        End Get
    End Property

    Public ReadOnly Property AsyncWaitHandle() As WaitHandle Implements IAsyncResult.AsyncWaitHandle
        Get
            Return moWaitHandle
        End Get
    End Property

    Public ReadOnly Property CompletedSynchronously() As Boolean Implements IAsyncResult.CompletedSynchronously
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property IsCompleted() As Boolean Implements IAsyncResult.IsCompleted
        Get
            Return mbCompleted
        End Get
    End Property

    ''' <summary>What the update failed with; Nothing when it succeeded.</summary>
    Public Property Exception() As Exception
        Get
            Return moException
        End Get
        Set(ByVal value As Exception)
            moException = value
        End Set
    End Property

    Public Sub SignalCompletion()
        mbCompleted = True
        moWaitHandle.Set()
    End Sub

    ''' <summary>Calls the caller's callback, if it gave one, with this result.</summary>
    Public Sub InvokeCallback()
        If moCallback IsNot Nothing Then moCallback(Me)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        moWaitHandle.Close()
    End Sub

End Class
