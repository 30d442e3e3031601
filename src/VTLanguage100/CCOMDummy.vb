' Exposes a COM-visible class, through the ComClass attribute, whose one public method returns
' True. Any exception that the native filter accepts is logged and not rethrown, so the method
' then returns its default, False.
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.CompilerServices.RuntimeHelpers
Imports DravoNo

<ComClass()> Public Class CCOMDummy

    Public Function DummyProcSoThisClassCanBeRegisteredAsCOM() As Boolean

        Dim sNativeExceptionInfo As String = String.Empty

        Try
            DummyProcSoThisClassCanBeRegisteredAsCOM = True
        Catch exc As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeExceptionInfo)
            modOTError.LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function
End Class
