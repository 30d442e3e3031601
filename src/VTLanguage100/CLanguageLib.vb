' Keeps the indicator collection passed to InitSDK in a Friend shared field, so code anywhere in
' this assembly can read it without it being passed around.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports DravoNo
Imports DravoNo.CBaseLib
Imports DravoNo.modOTError

Public Class CLanguageLib

    Friend Shared mcolIndicators As SortedList

    Public Sub InitSDK(ByVal colIndicators As SortedList)

        Dim sNativeExceptionInfo As String = String.Empty

        Try
            ' Only the reference is stored, so a later InitSDK call replaces the list for every
            ' instance.
            mcolIndicators = colIndicators
        Catch exc As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeExceptionInfo)
            modOTError.LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Sub
End Class
