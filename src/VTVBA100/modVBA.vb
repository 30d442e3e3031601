' Public wrappers that forward error setup, querying, resetting and filter registration to
' DravoNo.modOTError, and that load the language DLL reference arrays. Each wrapper traps its own
' errors and passes them to HandleError with bRaise False, so they are logged rather than
' re-raised. HandleError copies Err before logging, then re-raises only when asked.
' IsParameterInitialized checks whether a parameter slot holds an expected name.
Imports System.Windows.Forms
Imports DravoNo
Imports DravoNo.enuIde
Public Module modVBA

    Public Sub InitializeReferences(ByVal asIDERefs() As String, ByVal asLangParserRefs() As String)
        On Error GoTo ErrHandler
        ' ReDim to Length - 1 followed by CopyTo replaces the array; three paths give ReDim(2),
        ' indices 0 to 2. If asIDERefs is Nothing, Length fails before ReDim and the old arrays
        ' stay. If only the second argument is Nothing, the first array is already replaced.
        ReDim msLanguageDll(asIDERefs.Length - 1)
        asIDERefs.CopyTo(msLanguageDll, 0)

        ReDim masLanguageDll(asLangParserRefs.Length - 1)
        asLangParserRefs.CopyTo(masLanguageDll, 0)
        Exit Sub
ErrHandler:
        HandleError(False, "InitializeReferences") : Exit Sub
    End Sub

    Public Sub InitError(ByVal sPath As String, ByVal sLogFileName As String)
        On Error GoTo ErrHandler
        DravoNo.modOTError.InitError(sPath, sLogFileName)
        Exit Sub
ErrHandler:
        HandleError(False, "InitError") : Exit Sub 'Don't Raise.
    End Sub

    Public Function ErrorOccurred() As Boolean
        On Error GoTo ErrHandler
        ErrorOccurred = DravoNo.modOTError.ErrorOccurred()
        Exit Function
ErrHandler:
        HandleError(False, "ErrorOccurred") : Exit Function 'Don't Raise.
    End Function

    Public Sub ResetError()
        On Error GoTo ErrHandler
        DravoNo.modOTError.ResetError()
        Exit Sub
ErrHandler:
        HandleError(False, "ResetError") : Exit Sub 'Don't Raise
    End Sub

    Public Sub TestErrorHandling(ByVal bErrorHasBeenSolved As Boolean)
        On Error GoTo ErrHandler
        ' Raises -1 when bErrorHasBeenSolved is true, otherwise -2, to exercise the logging path.
        ' The error is caught locally and logged with an empty procedure name.
        Err.Raise(CInt(IIf(bErrorHasBeenSolved, -1, -2)), "CVotingEngineLib.TestErrorHandling", "Testing error handling")
        Exit Sub
ErrHandler:
        HandleError(False) : Exit Sub 'Don't Raise.
    End Sub

    Public Sub AddFilterException(ByVal sExceptionTypeName As String)
        On Error GoTo ErrHandler

        DravoNo.modOTError.AddFilterException(sExceptionTypeName)
        Exit Sub
ErrHandler:
        HandleError(False, "AddFilterException") : Exit Sub
    End Sub

    ''' <summary>
    ''' Overload that also passes an error number; both overloads log under the same procedure name.
    ''' </summary>
    Public Sub AddFilterException(ByVal sExceptionTypeName As String, ByVal nErrorNr As Integer)
        On Error GoTo ErrHandler

        DravoNo.modOTError.AddFilterException(sExceptionTypeName, nErrorNr)

        Exit Sub
ErrHandler:
        HandleError(False, "AddFilterException") : Exit Sub
    End Sub

    ''' <summary>
    ''' Logs the error in Err through modOTError, naming the procedure, and raises it again when
    ''' bRaise.
    ''' </summary>
    Friend Sub HandleError(ByVal bRaise As Boolean, Optional ByVal sProc As String = "")
        ' Number, source and description are captured before LogError runs, so a re-raise uses the
        ' original error even if the logging call changes Err.
        Dim nNumber As Integer = Err.Number
        Dim sSource As String = Err.Source
        Dim sDescription As String = Err.Description
        ' The procedure name and the current stack trace are joined by a line break as context;
        ' with no sProc, the text starts with that line break.
        DravoNo.modOTError.LogError(Err.GetException, nNumber, sDescription, sProc & vbCrLf & Environment.StackTrace)
        If bRaise Then Err.Raise(nNumber, sSource, sDescription)
    End Sub

    ''' <summary>
    ''' Returns True only when nParamID is below NumParameters and that slot's name equals sName;
    ''' for example, NumParameters 3 with nParamID 3 gives False.
    ''' </summary>
    Friend Function IsParameterInitialized(ByVal nParamID As Integer, ByVal sName As String, ByVal oPlottablebase As CPlottableBase) As Boolean

        ' AndAlso short-circuits, so ParameterName is never read for an id at or above the count,
        ' or when sName is Nothing or empty.
        If nParamID < oPlottablebase.NumParameters AndAlso (sName IsNot Nothing AndAlso sName.Length > 0) Then
            If oPlottablebase.ParameterName(nParamID) = sName Then
                Return True
            End If
        End If

        Return False
    End Function

End Module
