Imports System.IO
Imports VTUtility100
Imports DravoNo

''' <summary>
''' The user-formula ("VBA") environment: scripts are saved as text files under
''' AppPath\VBA\TypeN\PROJECT\NAME.TXT, a project's scripts are compiled together into
''' AppPath\VBA\Temp\tmpVBA_PROJECT.dll, and each compiled script is found again by its path
''' (AppPath\VBA\TypeN\PROJECT\NAME) or by its name alone (CVBAFuncBool, CVBAFuncFloat,
''' CVBATechnicalFormula).
''' </summary>
Public Class CIDE

    ''' <summary>
    ''' One script that failed to compile and its compiler messages (one per line).
    ''' </summary>
    Public Structure VBAErrorMsg
        Public FileName As String
        Public ErrorMsg As String
    End Structure

    Private Const SCRIPT_EXT As String = ".TXT"
    Private Const TEMP_DIR As String = "\VBA\Temp"
    ''' <summary>
    ''' Lines of the class around a script before its own first line (see WrapScript).
    ''' </summary>
    Private Const HEADER_LINES As Integer = 3

    Private Shared moInstance As CIDE
    Private Shared mcolFormulas As New Dictionary(Of String, Type)(StringComparer.OrdinalIgnoreCase)

    Private mbGlobalCompiled As Boolean
    Private msGlobalErrorString As String = ""
    Private mcolEditorDlls As New List(Of String)

    Public Shared Function GetInstance() As CIDE
        If moInstance Is Nothing Then
            moInstance = New CIDE
            If goIDE Is Nothing Then goIDE = moInstance
        End If
        Return moInstance
    End Function

#Region "Properties"
    ''' <summary>
    ''' Whether the last compile of the global project (enuCompileGlobal) succeeded, and its
    ''' messages.
    ''' </summary>
    Public ReadOnly Property GlobalCompiled() As Boolean
        Get
            Return mbGlobalCompiled
        End Get
    End Property

    Public ReadOnly Property GlobalErrorString() As String
        Get
            Return msGlobalErrorString
        End Get
    End Property
#End Region

#Region "Script files"
    ''' <summary>
    ''' "\TypeN" for the script type, and "\TypeN\PROJECT" for one project of it; callers put
    ''' AppPath &amp; "\VBA" in front.
    ''' </summary>
    Public Shared Function GetScriptDirectory(ByVal nType As enumVBAScriptType, ByVal sProject As String) As String
        Dim sDir As String = "\Type" & CInt(nType).ToString
        If sProject IsNot Nothing AndAlso sProject.Length > 0 Then sDir &= "\" & ScriptNameFix(sProject)
        Return sDir
    End Function

    ''' <summary>
    ''' Writes the script text to its file and returns the file's path. An existing script is
    ''' kept when bOverwrite is False.
    ''' </summary>
    Public Shared Function SaveScript(ByVal nType As enumVBAScriptType, ByVal sProject As String, ByVal sName As String, ByVal sScript As String, ByVal bOverwrite As Boolean) As String
        Dim sDir As String = AppPath() & "\VBA" & GetScriptDirectory(nType, sProject)
        Dim sFile As String = sDir & "\" & ScriptNameFix(sName) & SCRIPT_EXT
        Directory.CreateDirectory(sDir)
        If bOverwrite OrElse Not File.Exists(sFile) Then File.WriteAllText(sFile, sScript)
        Return sFile
    End Function

    Public Shared Sub DeleteScript(ByVal sName As String, ByVal nType As enumVBAScriptType, ByVal sProject As String)
        Dim sFile As String = AppPath() & "\VBA" & GetScriptDirectory(nType, sProject) & "\" & ScriptNameFix(sName) & SCRIPT_EXT
        If File.Exists(sFile) Then File.Delete(sFile)
    End Sub

    ''' <summary>
    ''' Deletes the scripts of the project, whatever their type.
    ''' </summary>
    Public Shared Sub DeleteProjectScripts(ByVal nProject As enuVBACompileProject, ByVal sProject As String)
        For Each sDir As String In ProjectDirectories(sProject)
            DeleteAllVBAFiles(sDir, "*", True)
        Next
    End Sub

    ''' <summary>
    ''' Deletes the files in sDir that match sPattern (and, with bRecursive, those in its
    ''' sub-folders).
    ''' </summary>
    Public Shared Sub DeleteAllVBAFiles(ByVal sDir As String, ByVal sPattern As String, ByVal bRecursive As Boolean)
        If Not Directory.Exists(sDir) Then Exit Sub
        For Each sFile As String In Directory.GetFiles(sDir, sPattern, CType(IIf(bRecursive, SearchOption.AllDirectories, SearchOption.TopDirectoryOnly), SearchOption))
            File.Delete(sFile)
        Next
    End Sub

    ''' <summary>
    ''' A script name made into a name that can be both a file and a Visual Basic class: every
    ''' character but letters, digits and "_" becomes "_", and a leading digit gets a "_" in front.
    ''' </summary>
    Public Shared Function ScriptNameFix(ByVal sName As String) As String
        Dim sb As New System.Text.StringBuilder
        For Each ch As Char In sName
            If Char.IsLetterOrDigit(ch) OrElse ch = "_"c Then sb.Append(ch) Else sb.Append("_"c)
        Next
        If sb.Length > 0 AndAlso Char.IsDigit(sb(0)) Then sb.Insert(0, "_")
        Return sb.ToString
    End Function

    Public Shared Function MakeValidVBAFileName(ByVal sName As String) As String
        Return ScriptNameFix(sName.Trim)
    End Function

    ''' <summary>
    ''' The folders AppPath\VBA\TypeN\PROJECT that exist for the project.
    ''' </summary>
    Private Shared Function ProjectDirectories(ByVal sProject As String) As List(Of String)
        Dim colDirs As New List(Of String)
        Dim sRoot As String = AppPath() & "\VBA"
        If Not Directory.Exists(sRoot) Then Return colDirs
        For Each sTypeDir As String In Directory.GetDirectories(sRoot, "Type*")
            Dim sDir As String = sRoot & "\" & LastSegment(sTypeDir) & "\" & ScriptNameFix(sProject)
            If Directory.Exists(sDir) Then colDirs.Add(sDir)
        Next
        Return colDirs
    End Function

    Private Shared Function LastSegment(ByVal sPath As String) As String
        Return sPath.Substring(sPath.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1)
    End Function
#End Region

#Region "Compile"
    ''' <summary>
    ''' The DLL a project (or the SDK wrapper) compiles to, \VBA\Temp\tmpVBA_NAME.dll; callers put
    ''' AppPath() in front.
    ''' </summary>
    Friend Shared Function TempDll(ByVal sName As String) As String
        Return TEMP_DIR & "\tmpVBA_" & sName & ".dll"
    End Function

    ''' <summary>
    ''' Compiles every script of the project into one DLL. sErrors gets the compiler messages,
    ''' one line per message, "FileName: NAME.TXT; Line N: message"; on success the scripts can be
    ''' evaluated by path or name. A project with no scripts compiles to nothing and succeeds.
    ''' bDebug is handed on to the compiler (a debug build); bShowProgress, bForce and
    ''' bOutsideOrganizer are taken as callers pass them and change nothing in the compile.
    ''' </summary>
    Public Function Compile(ByVal nProject As enuVBACompileProject, ByVal sProject As String, ByVal bShowProgress As Boolean, ByVal bForce As Boolean, _
                            ByVal bDebug As Boolean, ByVal bOutsideOrganizer As Boolean, ByVal oNotify As Object, ByRef sErrors As String) As Boolean
        Dim colSources As New List(Of String)
        Dim colFiles As New List(Of String)
        Dim colKeys As New List(Of String)
        Dim bRet As Boolean = True

        sErrors = ""
        For Each sDir As String In ProjectDirectories(sProject)
            For Each sFile As String In Directory.GetFiles(sDir, "*" & SCRIPT_EXT)
                Dim sName As String = Path.GetFileNameWithoutExtension(LastSegment(sFile))
                colSources.Add(WrapScript(sName, File.ReadAllText(sFile)))
                colFiles.Add(sName & SCRIPT_EXT)
                colKeys.Add(sDir & "\" & sName)
            Next
        Next

        If colSources.Count > 0 Then
            Dim oCompiler As New CVBCompiler(ScriptNameFix(sProject), nProject)
            Dim sReferences As String = msReferences & "," & String.Join(",", mcolEditorDlls.ToArray)
            bRet = oCompiler.Compile(bDebug, colSources.ToArray, True, OPTIONSTRICT, sReferences, msImports, New String() {AppPath() & "\Dlls"}, _
                                     AppPath() & TempDll(ScriptNameFix(sProject)), sErrors, colFiles.ToArray, oNotify, HEADER_LINES)
            If bRet Then
                SyncLock mcolFormulas
                    For i As Integer = 0 To colKeys.Count - 1
                        Dim oType As Type = oCompiler.CompiledAssembly.GetType(Path.GetFileNameWithoutExtension(colFiles(i)), False, True)
                        mcolFormulas(NormalizeKey(colKeys(i))) = oType
                        mcolFormulas(oType.Name) = oType
                    Next
                End SyncLock
            End If
        End If

        If nProject = enuVBACompileProject.enuCompileGlobal Then
            mbGlobalCompiled = bRet
            msGlobalErrorString = sErrors
        End If
        Return bRet
    End Function

    ''' <summary>
    ''' The class a script becomes: its text is the body of Formula.
    ''' </summary>
    Private Shared Function WrapScript(ByVal sName As String, ByVal sScript As String) As String
        Return "Public Class [" & sName & "]" & vbCrLf & _
               "Inherits VTVBA100.VBABase.CFormulaBase" & vbCrLf & _
               "Protected Overrides Function Formula() As VTVBA100.VBABase.CSeries" & vbCrLf & _
               sScript & vbCrLf & _
               "End Function" & vbCrLf & _
               "End Class" & vbCrLf
    End Function

    Private Shared Function NormalizeKey(ByVal sPath As String) As String
        Return sPath.Replace("/", "\")
    End Function

    ''' <summary>
    ''' The compiled class of a script, by the path it was compiled from or by its name; Nothing
    ''' when it has not been compiled.
    ''' </summary>
    Friend Shared Function FindFormula(ByVal sPathOrName As String) As Type
        Dim oType As Type = Nothing
        SyncLock mcolFormulas
            If Not mcolFormulas.TryGetValue(NormalizeKey(sPathOrName), oType) Then
                mcolFormulas.TryGetValue(ScriptNameFix(LastSegment(sPathOrName)), oType)
            End If
        End SyncLock
        Return oType
    End Function

    ''' <summary>
    ''' Adds a compiled DLL (path under AppPath, e.g. "\VBA\Temp\tmpVBA_SDKWrapper.dll") to the
    ''' references of every later formula compile, and loads it for those formulas to run.
    ''' </summary>
    Public Sub UpdateEditorCollection(ByVal sDll As String)
        Dim sPath As String = AppPath() & sDll
        If Not mcolEditorDlls.Contains(sPath) Then mcolEditorDlls.Add(sPath)
        CVBCompiler.LoadCompiled(sPath)
    End Sub
#End Region

#Region "Compiler messages"
    ''' <summary>
    ''' Groups the lines "FileName: NAME.TXT; message" of a compile by script. Lines without a
    ''' file name are gathered under an empty FileName.
    ''' </summary>
    Public Shared Function GetFailedFileVBAErrorMsg(ByVal sMessage As String) As VBAErrorMsg()
        Dim colErrors As New List(Of VBAErrorMsg)
        For Each sLine As String In sMessage.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim sFile As String = ""
            Dim sMsg As String = sLine
            If sLine.StartsWith("FileName: ") AndAlso sLine.IndexOf("; ") > 0 Then
                sFile = sLine.Substring(10, sLine.IndexOf("; ") - 10)
                sMsg = sLine.Substring(sLine.IndexOf("; ") + 2)
            End If
            Dim nIndex As Integer = colErrors.FindIndex(Function(e) e.FileName = sFile)
            If nIndex < 0 Then
                colErrors.Add(New VBAErrorMsg With {.FileName = sFile, .ErrorMsg = sMsg})
            Else
                Dim tError As VBAErrorMsg = colErrors(nIndex)
                tError.ErrorMsg &= vbCrLf & sMsg
                colErrors(nIndex) = tError
            End If
        Next
        Return colErrors.ToArray
    End Function

    ''' <summary>
    ''' Deletes the scripts named in aFiles from the project's folder of the given type.
    ''' </summary>
    Public Shared Sub DeleteFailedScripts(ByVal aFiles() As VBAErrorMsg, ByVal nType As enumVBAScriptType, ByVal sProject As String)
        For Each tError As VBAErrorMsg In aFiles
            If tError.FileName.Length > 0 Then DeleteScript(Path.GetFileNameWithoutExtension(tError.FileName), nType, sProject)
        Next
    End Sub

    ''' <summary>
    ''' The text shown to the user: each message under sTitle, with the script's file name when
    ''' bShowFileName, one message per line when bMultiLine (else joined with "; ").
    ''' </summary>
    Public Shared Function ConvertErrorMsgIntoString(ByVal aFiles() As VBAErrorMsg, ByVal bShowFileName As Boolean, ByVal bMultiLine As Boolean, ByVal sTitle As String) As String
        Dim sb As New System.Text.StringBuilder
        Dim sSeparator As String = CStr(IIf(bMultiLine, vbCrLf, "; "))
        For Each tError As VBAErrorMsg In aFiles
            If sb.Length > 0 Then sb.Append(sSeparator)
            sb.Append(sTitle)
            If bShowFileName AndAlso tError.FileName.Length > 0 Then sb.Append(" (" & tError.FileName & ")")
            sb.Append(": " & tError.ErrorMsg.Replace(vbCrLf, sSeparator))
        Next
        Return sb.ToString
    End Function
#End Region

#Region "Compiled DLL stats"
    ''' <summary>
    ''' True when the DLL AppPath\VBA\Temp\tmpVBA_NAMESPACE.dll has to be built again: it does not
    ''' exist, or it was built from other sources than sProgIds last modified at nLastModified
    ''' (the dependency that SetCompiledStats recorded differs), or bForce. sOutputDll gets the
    ''' DLL's path, nSize its size now, nLines the number of sources and sCurrDependency the
    ''' dependency to record once it is built.
    ''' </summary>
    Public Shared Function IsOutdatedDLL(ByVal sNamespace As String, ByVal bForce As Boolean, ByVal bDebug As Boolean, ByVal sProgIds() As String, ByVal nLastModified As Long, _
                                         ByRef sOutputDll As String, ByRef nSize As Long, ByRef nLines As Integer, ByRef sCurrDependency As String) As Boolean
        Dim sRecorded As String = Nothing
        sOutputDll = AppPath() & TempDll(sNamespace)
        sCurrDependency = String.Join(";", sProgIds) & "|" & nLastModified.ToString
        nLines = sProgIds.Length
        nSize = 0
        If Not File.Exists(sOutputDll) Then Return True
        nSize = New FileInfo(sOutputDll).Length
        If bForce Then Return True
        If File.Exists(StatsFile(sOutputDll)) Then sRecorded = File.ReadAllText(StatsFile(sOutputDll))
        Return sRecorded <> sCurrDependency
    End Function

    ''' <summary>
    ''' Records what a DLL was built from, beside it, for IsOutdatedDLL.
    ''' </summary>
    Public Shared Sub SetCompiledStats(ByVal sNamespace As String, ByVal sOutputDll As String, ByVal dCompiled As Date, ByVal nSize As Long, ByVal nLines As Integer, ByVal sDependency As String)
        File.WriteAllText(StatsFile(sOutputDll), sDependency)
    End Sub

    Private Shared Function StatsFile(ByVal sOutputDll As String) As String
        Return Path.ChangeExtension(sOutputDll, ".dep")
    End Function
#End Region

End Class
