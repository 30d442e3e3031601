Imports DravoNo
Imports VTUtility100

''' <summary>
''' Collects wrapper sources and builds them into one DLL, compiling only when the stored DLL is
''' outdated.
''' </summary>
Public Module modSDKWrapper
    Public Const SDK_NAMESPACE As String = "SDKWrapper"
    Private Const MODULENSME As String = "_modSDKWrapperDll"

    Private Const EDITOR As String = "VTEditor100"
    Friend Const SDKCATEGORY As String = "SDK"

    Private mdLastModified As Date
    Private msOutPutDll As String
    Private mbCompiled As Boolean

    Private msCode As String = String.Empty
    Private msProgIds As String = String.Empty

#Region "Properties"
    Public ReadOnly Property SDKCompiled() As Boolean
        Get
            On Error GoTo ErrHandler
            SDKCompiled = mbCompiled
            Exit Property
ErrHandler:
            HandleError(False, "SDKCompiled.Get") : Exit Property
        End Get
    End Property

    Public ReadOnly Property OutPutDllPath() As String
        Get
            On Error GoTo ErrHandler
            OutPutDllPath = msOutPutDll
            Exit Property
ErrHandler:
            HandleError(False, "OutPutDllPath.Get") : Exit Property
        End Get
    End Property

#End Region
    'sCode should NOT have "Public Class CThing" in it!
    'code should not have a namespace on it, IE when you add a class called CML.Code.CEMA it should add only CEMA.
    'EventHandlers addressing other classes will be taken care of because the module will make everything public.
    Public Sub AddToModule(ByVal sCode As String, ByVal sProgId As String, ByVal dLastModified As Date)
        On Error GoTo ErrHandler
        ' Each fragment is wrapped in newlines, so two fragments never share a line.
        msCode = msCode & vbNewLine & sCode & vbNewLine
        ' ProgIds are joined into one string, e.g. "A;B;", and passed to IsOutdatedDLL as a single
        ' entry.
        msProgIds &= sProgId & ";"
        ' Keeps the newest timestamp, so any newer source makes the DLL count as outdated.
        If dLastModified > mdLastModified Then mdLastModified = dLastModified
        Exit Sub
ErrHandler:
        HandleError(False, "AddToModule")
    End Sub

    Public Sub Compile()
        On Error GoTo ErrHandler
        Dim bRet As Boolean
        Dim nSize As Long
        Dim nLines As Integer
        Dim sCurrDependency As String
        Dim sErrors As String


        Dim sProgIds(0) As String

        ' No sources have been added, so there is nothing to compile and mbCompiled is left as it
        ' was.
        If String.IsNullOrEmpty(msProgIds) Then Exit Sub
        Dim sTempDll As String = CIDE.TempDll(SDK_NAMESPACE)
        sProgIds(0) = msProgIds

        'Get paths of current Visual Basic Editors to compute their date stamps
        If CIDE.IsOutdatedDLL(SDK_NAMESPACE, False, False, sProgIds, mdLastModified.Ticks, msOutPutDll, nSize, nLines, sCurrDependency) = False Then
            ' The existing DLL is current, so compiling is skipped and msCode is kept.
            mbCompiled = True
            goIDE.UpdateEditorCollection(sTempDll)
            Exit Sub
        Else
            msOutPutDll = AppPath() & sTempDll
        End If

        'Create the Visual Basic Compiler Object
        Dim oCompile As New CVBCompiler(SDK_NAMESPACE, enuVBACompileProject.Screen)

        'Make the module
        msCode = MakeModule()


        ' References are resolved from AppPath\Dlls.
        bRet = oCompile.Compile(False, New String() {msCode}, True, False, msReferences & "," & EDITOR & ".dll", msImports, New String() {AppPath & "\Dlls"}, msOutPutDll, sErrors, Nothing, Nothing)
        If bRet = False Then
            ' If an earlier DLL still exists at the path after a failed build, mbCompiled and the
            ' path are left unchanged.
            If System.IO.File.Exists(msOutPutDll) = False Then
                mbCompiled = False
                msOutPutDll = Nothing
            End If
        Else
            mbCompiled = True
            goIDE.UpdateEditorCollection(sTempDll)
            ' Records size, line count and dependency for this build.
            CIDE.SetCompiledStats(SDK_NAMESPACE, msOutPutDll, Now, nSize, nLines, sCurrDependency)
        End If

        msCode = Nothing
        Exit Sub
ErrHandler:
        HandleError(False, "Compile") : Exit Sub
    End Sub

    ''' <summary>
    ''' All fragments go into one Public Module. This is why AddToModule sources must not carry a
    ''' class or namespace wrapper.
    ''' </summary>
    Private Function MakeModule() As String
        Dim sRet As String
        'Add all the classes.
        sRet = "Public Module " & MODULENSME & vbNewLine
        sRet &= msCode
        sRet &= "End Module" & vbNewLine
        Return sRet
    End Function
End Module
