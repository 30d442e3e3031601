Imports System.Threading

''' <summary>
''' The master mutex object: a named mutex that only one holder may have at a time, so that only
''' one copy of the program runs. Acquire answers False to any second holder while the first one
''' holds the mutex; Release (or Dispose) lets the next holder have it.
''' </summary>
Public Class CSecurityEx
    Implements IDisposable

    Private moMutex As Mutex

    Public Function Acquire(ByVal sMutexName As String) As Boolean
        Dim bCreatedNew As Boolean

        If moMutex IsNot Nothing Then Return True

        Dim oMutex As New Mutex(True, sMutexName, bCreatedNew)
        If Not bCreatedNew Then
            ' another holder has it
            oMutex.Close()
            Return False
        End If

        moMutex = oMutex
        Return True
    End Function

    Public Sub Release()
        If moMutex Is Nothing Then Exit Sub
        moMutex.ReleaseMutex()
        moMutex.Close()
        moMutex = Nothing
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Release()
    End Sub

End Class
