' Exposes to COM callers the error controls of modOTError: starting a log file, reading and
' clearing the error flag, and raising a test error. Each method wraps its call in a Try whose
' Catch runs only when FilterNativeException accepts the exception. An accepted exception goes to
' LogError with its stack trace and native exception text.
Option Strict Off
Option Explicit On

Imports DravoNo.modOTError

''' <summary>
''' The two GUIDs are the COM class and interface identifiers, so changing them stops existing COM
''' clients from binding to this class.
''' </summary>
<ComClass("7CAA7BB9-9379-4869-91F2-3E1D522A7EC5", "D4D3E1DC-B340-4E2D-B54D-E951093B7E29")>
Public Class CPatternsLib
   ''' <summary>
   ''' Initiates logging to the given log file
   ''' </summary>
   ''' <param name="sPath">The folder for the log file</param>
   Public Sub InitError(ByVal sPath As String, ByVal sLogFileName As String)
      ' Starts empty and is logged after the native-info heading when the Catch runs.
      Dim sNativeException As String = String.Empty
      Try
         Call DravoNo.modOTError.InitError(sPath, sLogFileName) '2016-02-29
      Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeException)
         LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException)
      End Try
   End Sub
   ''' <summary>
   ''' Returns true if an error has occured
   ''' </summary>
   Public Function ErrorOccurred() As Boolean
      Dim sNativeException As String = String.Empty
      Try
         ' If an exception is caught here, the function returns its default value, False.
         ErrorOccurred = DravoNo.modOTError.ErrorOccurred
      Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeException)
         LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException)
      End Try
   End Function
   ''' <summary>
   ''' Resets the error value
   ''' </summary>
   Public Sub ResetError()
      Dim sNativeException As String = String.Empty
      Try
         Call DravoNo.modOTError.ResetError()
      Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeException)
         LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException)
      End Try
   End Sub
   ''' <summary>
   ''' For Testing error handling
   ''' </summary>
   Public Sub TestErrorHandling(bErrorHasBeenSolved As Boolean)
      Dim sNativeException As String = String.Empty
      Try
         ' IIf returns Object, which is accepted as the error number because Option Strict is Off.
         ' True raises number -1 and False raises -2, and the Catch logs that number through
         ' Err.Number.
         Err.Raise(IIf(bErrorHasBeenSolved, -1, -2), "CPatternsLib.TestErrorHandling", "Testing error handling")
      Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeException)
         LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException)
      End Try
   End Sub
End Class
