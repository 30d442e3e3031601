Imports System.Runtime.CompilerServices
Imports DravoNo

''' <summary>
''' The measure library's own object (its COM identity is in modGUIDs): the error-handling test that
''' the main window's Test > ErrorHandling > Measure runs.
''' </summary>
<ComClass(modGUIDs.CMeasureLibClassId, modGUIDs.CMeasureLibInterfaceId)>
Public Class CMeasureLib

    ''' <summary>
    ''' Keeps this method as its own frame in the logged stack trace.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining Or MethodImplOptions.NoOptimization)>
    Public Sub TestErrorHandling(bErrorHasBeenSolved As Boolean)
        Dim sNativeInfo As String = String.Empty
        Try
            ' True raises error number -1, False raises -2.
            Err.Raise(CInt(IIf(bErrorHasBeenSolved, -1, -2)), "CMeasureLib.TestErrorHandling", "Testing error handling")
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

End Class
