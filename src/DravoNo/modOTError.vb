Imports System.IO
Imports System.Runtime.InteropServices

''' <summary>
''' Error logging for every part of the program. InitError names the log file; LogError, Log and
''' LogException append to it with the time. FilterNativeException is the exception filter that
''' every Catch uses: it adds what native detail there is and lets the Catch body run.
''' </summary>
Public Module modOTError

    Public gbKillingApplication As Boolean
    Public gbExitingApplication As Boolean

    Private ReadOnly moLock As New Object
    Private msLogFile As String
    Private mbErrorOccurred As Boolean
    ''' <summary>Exception type names (with an error number, or any number) that are expected and not logged.</summary>
    Private ReadOnly mcolFilterExceptions As New List(Of KeyValuePair(Of String, Integer?))
    Private ReadOnly mcolErrorForms As New List(Of frmError)

    ''' <summary>Opens the log: sLogFileName under sAppPath, created with the folder where missing.</summary>
    Public Sub InitError(ByVal sAppPath As String, ByVal sLogFileName As String)
        SyncLock moLock
            Directory.CreateDirectory(sAppPath)
            msLogFile = Path.Combine(sAppPath, sLogFileName)
        End SyncLock
    End Sub

    Public ReadOnly Property LogFile() As String
        Get
            Return msLogFile
        End Get
    End Property

    ''' <summary>
    ''' The exception pointers for a filter: the runtime's where it gives them, IntPtr.Zero where it
    ''' can't (Mono). The error that the filter is looking at stays in Err.
    ''' </summary>
    Public Function GetExceptionPointers() As IntPtr
        Dim oError As Exception = Information.Err.GetException()
        Dim nNumber As Integer = Information.Err.Number
        Dim sDescription As String = Information.Err.Description
        GetExceptionPointers = IntPtr.Zero
        Try
            GetExceptionPointers = Marshal.GetExceptionPointers()
        Catch ex As NotImplementedException
        End Try
        RestoreErr(oError, nNumber, sDescription)
    End Function

    ''' <summary>A Catch clears Err when it ends: this puts back the error that a filter is looking at.</summary>
    Private Sub RestoreErr(ByVal oError As Exception, ByVal nNumber As Integer, ByVal sDescription As String)
        If oError Is Nothing Then Exit Sub
        CompilerServices.ProjectData.SetProjectError(oError)
        Information.Err.Number = nNumber
        Information.Err.Description = sDescription
    End Sub

    ''' <summary>
    ''' Returns True, so that the Catch body runs and logs the error. sNativeInfo gets the native
    ''' exception code where the runtime hands over the exception pointers.
    ''' </summary>
    Public Function FilterNativeException(ByVal pExceptionPointers As IntPtr, ByRef sNativeInfo As String) As Boolean
        Dim oError As Exception = Information.Err.GetException()
        Dim nNumber As Integer = Information.Err.Number
        Dim sDescription As String = Information.Err.Description
        Try
            If pExceptionPointers = IntPtr.Zero Then
                sNativeInfo = "(no native exception information on this runtime)"
            Else
                Dim pRecord As IntPtr = Marshal.ReadIntPtr(pExceptionPointers)
                sNativeInfo = "Exception code: 0x" & Hex(Marshal.ReadInt32(pRecord)) & _
                    ", address: 0x" & Hex(Marshal.ReadIntPtr(pRecord, 8 + IntPtr.Size).ToInt64)
            End If
        Catch ex As Exception
            sNativeInfo = "(native exception information could not be read: " & ex.Message & ")"
        End Try
        RestoreErr(oError, nNumber, sDescription)
        Return True
    End Function

    Public Sub AddFilterException(ByVal sExceptionTypeName As String)
        SyncLock moLock
            mcolFilterExceptions.Add(New KeyValuePair(Of String, Integer?)(sExceptionTypeName, Nothing))
        End SyncLock
    End Sub

    Public Sub AddFilterException(ByVal sExceptionTypeName As String, ByVal nErrorNr As Integer)
        SyncLock moLock
            mcolFilterExceptions.Add(New KeyValuePair(Of String, Integer?)(sExceptionTypeName, nErrorNr))
        End SyncLock
    End Sub

    Private Function IsFiltered(ByVal ex As Exception, ByVal nErrorNr As Integer) As Boolean
        If ex Is Nothing Then Return False
        For Each oFilter As KeyValuePair(Of String, Integer?) In mcolFilterExceptions
            If (String.Equals(oFilter.Key, ex.GetType.Name, StringComparison.OrdinalIgnoreCase) OrElse _
                String.Equals(oFilter.Key, ex.GetType.FullName, StringComparison.OrdinalIgnoreCase)) AndAlso _
                (Not oFilter.Value.HasValue OrElse oFilter.Value.Value = nErrorNr) Then Return True
        Next
        Return False
    End Function

    Public Sub LogError(ByVal ex As Exception, ByVal nErrorNr As Integer, ByVal sDescription As String, ByVal sStack As String)
        LogError(ex, nErrorNr, sDescription, sStack, False)
    End Sub

    ''' <summary>
    ''' Appends the error to the log (time, number, description, exception type and stack) and marks
    ''' that an error occurred. An exception registered with AddFilterException is expected and is
    ''' not logged. With bShow the error is also shown in an error window, which does not wait for the user.
    ''' </summary>
    Public Sub LogError(ByVal ex As Exception, ByVal nErrorNr As Integer, ByVal sDescription As String, ByVal sStack As String, ByVal bShow As Boolean)
        SyncLock moLock
            If IsFiltered(ex, nErrorNr) Then Exit Sub
            mbErrorOccurred = True
            WriteLog("ERROR " & nErrorNr & ": " & sDescription & _
                If(ex Is Nothing, "", " [" & ex.GetType.FullName & "]") & _
                vbCrLf & sStack)
        End SyncLock
        If bShow Then ShowError(nErrorNr, sDescription)
    End Sub

    ''' <summary>Opens an error window on the program's UI thread; CloseAllErrorForms closes it.</summary>
    Private Sub ShowError(ByVal nErrorNr As Integer, ByVal sDescription As String)
        Dim colOpen As Windows.Forms.FormCollection = Windows.Forms.Application.OpenForms
        If colOpen.Count > 0 AndAlso colOpen(0).InvokeRequired Then
            colOpen(0).BeginInvoke(New Action(Of Integer, String)(AddressOf ShowError), nErrorNr, sDescription)
            Exit Sub
        End If
        Dim frm As New frmError(nErrorNr, sDescription)
        AddHandler frm.FormClosed, Sub() mcolErrorForms.Remove(frm)
        mcolErrorForms.Add(frm)
        frm.Show()
    End Sub

    Public Sub LogException(ByVal ex As Exception, ByVal bShow As Boolean)
        LogError(ex, Information.Err.Number, ex.Message, ex.ToString, bShow)
    End Sub

    ''' <summary>Appends a line of information to the log; with aArgs, sMessage is their format.</summary>
    Public Sub Log(ByVal sMessage As String, ByVal ParamArray aArgs() As Object)
        If aArgs.Length > 0 Then sMessage = String.Format(sMessage, aArgs)
        SyncLock moLock
            WriteLog(sMessage)
        End SyncLock
    End Sub

    ''' <summary>Closes the error windows that LogError opened.</summary>
    Public Sub CloseAllErrorForms()
        For Each frm As frmError In mcolErrorForms.ToArray()
            frm.Close()
        Next
    End Sub

    ''' <summary>Starts the program anew and ends this one; True when the restart was started.</summary>
    Public Function RestartApp() As Boolean
        gbKillingApplication = True
        System.Windows.Forms.Application.Restart()
        Return True
    End Function

    Public Function ErrorOccurred() As Boolean
        Return mbErrorOccurred
    End Function

    Public Sub ResetError()
        mbErrorOccurred = False
    End Sub

    Private Sub WriteLog(ByVal sText As String)
        Dim sLine As String = Format(Now, "yyyy-MM-dd HH:mm:ss.fff") & vbTab & sText & vbCrLf
        If msLogFile Is Nothing Then
            Trace.Write(sLine)
        Else
            File.AppendAllText(msLogFile, sLine)
        End If
    End Sub

End Module
