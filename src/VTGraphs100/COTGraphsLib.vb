' Exposes DravoNo.modOTError's error routines to COM callers, each member forwarding one call
' inside the same Try/Catch filter. When the filter accepts an exception, it is logged with native
' details appended to the managed stack trace, and the member returns instead of rethrowing.
' TestErrorHandling raises an error on purpose to exercise that path.
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

Imports DravoNo

<ComClass("B5E37A18-69F7-4F50-90B1-4E1513337801", "91363FB7-0213-4549-8B2B-82416EF04A1D")>
Public Class COTGraphsLib

    Public Sub InitError(sPath As String, sLogFileName As String)
        ' Starts empty and is read only in the Catch body, after the filter has run.
        Dim sNativeInfo As String = String.Empty
        ' The filter runs before the stack unwinds, the only point where
        ' DravoNo.modOTError.GetExceptionPointers still sees this exception. When it returns False, the
        ' exception passes on to the caller.
        Try
            modOTError.InitError(sPath, sLogFileName)
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    Public Function ErrorOccurred() As Boolean
        Dim sNativeInfo As String = String.Empty
        Try
            ' If the filter catches an exception here, no value is assigned, so the function
            ' returns the Boolean default, False.
            ErrorOccurred = modOTError.ErrorOccurred()
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    Public Sub ResetError()
        Dim sNativeInfo As String = String.Empty
        Try
            modOTError.ResetError()
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' NoInlining keeps this method as its own stack frame, so the logged stack trace names it.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining Or MethodImplOptions.NoOptimization)>
    Public Sub TestErrorHandling(bErrorHasBeenSolved As Boolean)
        Dim sNativeInfo As String = String.Empty
        Try
            ' IIf yields -1 when the error counts as solved and -2 otherwise. CInt converts IIf's
            ' Object result to the Integer that Err.Raise expects.
            Err.Raise(CInt(IIf(bErrorHasBeenSolved, -1, -2)), "COTGraphsLib.TestErrorHandling", "Testing error handling")
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

End Class
