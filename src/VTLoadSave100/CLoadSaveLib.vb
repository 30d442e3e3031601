Imports System.Runtime.CompilerServices
Imports DravoNo

''' <summary>
''' The load/save library's own object (its COM identity is in modGuids): the error-handling test
''' that the main window's Test &gt; ErrorHandling &gt; LoadSave runs.
''' </summary>
<ComClass(modGuids.CLoadSaveLibClassId, modGuids.CLoadSaveLibInterfaceId)>
Public Class CLoadSaveLib

    ''' <summary>
    ''' Keeps this method as its own frame in the logged stack trace.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining Or MethodImplOptions.NoOptimization)>
    Public Sub TestErrorHandling(bErrorHasBeenSolved As Boolean)
        Dim sNativeInfo As String = String.Empty
        Try
            ' True raises error number -1, False raises -2.
            Err.Raise(CInt(IIf(bErrorHasBeenSolved, -1, -2)), "CLoadSaveLib.TestErrorHandling", "Testing error handling")
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

End Class
