' Wraps the error routines of modOTError for this library, with each public member forwarding to
' its modOTError counterpart inside a Try block. An exception is caught only when
' FilterNativeException accepts it. It is then logged through LogError with the managed stack
' trace and the text in sNativeExceptionInfo, so the caller never sees it. Exceptions that the
' filter rejects propagate unchanged.
Option Explicit On
Option Strict On

Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports DravoNo
Imports DravoNo.modOTError
Imports System.Runtime.CompilerServices.RuntimeHelpers

Public Module modErrorLanguage

    Public Sub InitError(ByVal sPath As String, ByVal sLogFileName As String)
        ' Starts empty so the logged text stays well defined if the filter leaves it untouched.
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            modOTError.InitError(sPath, sLogFileName)
        Catch exc As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeExceptionInfo)
            modOTError.LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Sub

    Public Function ErrorOccurred() As Boolean
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            ' If the forwarded call throws and the filter accepts the exception, the function
            ' returns its default, False.
            ErrorOccurred = modOTError.ErrorOccurred
        Catch exc As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeExceptionInfo)
            modOTError.LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    Public Sub ResetError()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            modOTError.ResetError()
        Catch exc As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeExceptionInfo)
            modOTError.LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Sub

    Public Sub TestErrorHandling(ByVal bErrorHasBeenSolved As Boolean)
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            ' Test Class Level Error Handling, an error is raised on purpose.
            Err.Raise(CInt(IIf(bErrorHasBeenSolved, -1, -2)), "modErrorLanguage.TestErrorHandling", "Testing error handling")
        Catch exc As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeExceptionInfo)
            modOTError.LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Sub

    Public Sub AddFilterException(ByVal sExceptionTypeName As String)
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            modOTError.AddFilterException(sExceptionTypeName)

        Catch exc As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeExceptionInfo)
            modOTError.LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' Overload that passes an error number to modOTError along with the exception type name.
    ''' </summary>
    Public Sub AddFilterException(ByVal sExceptionTypeName As String, ByVal nErrorNr As Integer)
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            modOTError.AddFilterException(sExceptionTypeName, nErrorNr)

        Catch exc As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeExceptionInfo)
            modOTError.LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Sub

End Module
