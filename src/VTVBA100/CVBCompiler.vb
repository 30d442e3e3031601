Imports System.IO
Imports System.Reflection
Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.VisualBasic
Imports DravoNo

''' <summary>
''' Compiles Visual Basic source into one DLL with the Roslyn Visual Basic compiler and loads it.
''' Compiler messages come back as lines "FileName: NAME.TXT; Line N: message" when the sources
''' are named, so that CIDE.GetFailedFileVBAErrorMsg can tell which script failed.
''' </summary>
Public Class CVBCompiler
    Private msNamespace As String
    Private mnProject As enuVBACompileProject
    Private moAssembly As [Assembly]

    ''' <summary>
    ''' Every assembly compiled in this process or loaded by LoadCompiled, by name, so that
    ''' formulas compiled later against one of them (the SDK wrapper) find it when they run.
    ''' </summary>
    Private Shared mcolLoaded As New Dictionary(Of String, [Assembly])(StringComparer.OrdinalIgnoreCase)

    Shared Sub New()
        AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf ResolveCompiled
    End Sub

    Private Shared Function ResolveCompiled(ByVal sender As Object, ByVal e As ResolveEventArgs) As [Assembly]
        Dim oAssembly As [Assembly] = Nothing
        SyncLock mcolLoaded
            mcolLoaded.TryGetValue(New AssemblyName(e.Name).Name, oAssembly)
        End SyncLock
        Return oAssembly
    End Function

    ''' <summary>
    ''' Loads a DLL that an earlier start compiled (found current, so not compiled again) for the
    ''' formulas that call it; one this process has compiled or loaded already is kept.
    ''' </summary>
    Friend Shared Sub LoadCompiled(ByVal sDll As String)
        Dim sAssemblyName As String = Path.GetFileNameWithoutExtension(sDll)
        SyncLock mcolLoaded
            If Not mcolLoaded.ContainsKey(sAssemblyName) Then mcolLoaded(sAssemblyName) = [Assembly].Load(File.ReadAllBytes(sDll))
        End SyncLock
    End Sub

    Public Sub New(ByVal sNamespace As String, ByVal nProject As enuVBACompileProject)
        msNamespace = sNamespace
        mnProject = nProject
    End Sub

    ''' <summary>
    ''' The assembly of the last successful Compile.
    ''' </summary>
    Public ReadOnly Property CompiledAssembly() As [Assembly]
        Get
            Return moAssembly
        End Get
    End Property

    ''' <summary>
    ''' sReferences and sImports are comma-separated lists ("System.dll,DravoNo.dll"); a reference
    ''' is looked for by path, then in asReferencePaths, then among the assemblies this process has
    ''' loaded, then in the framework folder, then beside the program. asFileNames names each
    ''' source in the messages; nHeaderLines, the lines before a script's own first line, is taken
    ''' off the line numbers.
    ''' </summary>
    Public Function Compile(ByVal bDebug As Boolean, ByVal asSources() As String, ByVal bOptionExplicit As Boolean, ByVal bOptionStrict As Boolean, _
                            ByVal sReferences As String, ByVal sImports As String, ByVal asReferencePaths() As String, _
                            ByVal sOutputDll As String, ByRef sErrors As String, ByVal asFileNames() As String, ByVal oNotify As Object, _
                            Optional ByVal nHeaderLines As Integer = 0) As Boolean
        Dim aoTrees As New List(Of SyntaxTree)
        Dim aoReferences As New List(Of MetadataReference)
        Dim aoImports As New List(Of GlobalImport)
        Dim sAssemblyName As String = Path.GetFileNameWithoutExtension(sOutputDll)
        Dim sb As New System.Text.StringBuilder

        For i As Integer = 0 To asSources.Length - 1
            Dim sFile As String = ""
            If asFileNames IsNot Nothing Then sFile = asFileNames(i)
            aoTrees.Add(VisualBasicSyntaxTree.ParseText(asSources(i), Nothing, sFile))
        Next

        For Each sReference As String In sReferences.Split(","c)
            Dim sFound As String = FindReference(sReference.Trim, asReferencePaths)
            If sFound IsNot Nothing Then aoReferences.Add(MetadataReference.CreateFromFile(sFound))
        Next
        ' mscorlib always, as the framework's own compilers do; the formula base classes live here.
        aoReferences.Add(MetadataReference.CreateFromFile(GetType(Object).Assembly.Location))
        aoReferences.Add(MetadataReference.CreateFromFile(GetType(CVBCompiler).Assembly.Location))

        For Each sImport As String In sImports.Split(","c)
            If sImport.Trim.Length > 0 Then aoImports.Add(GlobalImport.Parse(sImport.Trim))
        Next

        Dim oOptions As New VisualBasicCompilationOptions(OutputKind.DynamicallyLinkedLibrary, _
            globalImports:=aoImports, _
            optionStrict:=CType(IIf(bOptionStrict, Microsoft.CodeAnalysis.VisualBasic.OptionStrict.On, Microsoft.CodeAnalysis.VisualBasic.OptionStrict.Off), Microsoft.CodeAnalysis.VisualBasic.OptionStrict), _
            optionExplicit:=bOptionExplicit, _
            optimizationLevel:=CType(IIf(bDebug, OptimizationLevel.Debug, OptimizationLevel.Release), OptimizationLevel))
        Dim oCompilation As VisualBasicCompilation = VisualBasicCompilation.Create(sAssemblyName, aoTrees, aoReferences, oOptions)

        Using oStream As New MemoryStream
            Dim oResult As Emit.EmitResult = oCompilation.Emit(oStream)
            For Each oDiag As Diagnostic In oResult.Diagnostics
                If oDiag.Severity = DiagnosticSeverity.Error Then
                    Dim oSpan As FileLinePositionSpan = oDiag.Location.GetLineSpan
                    Dim nLine As Integer = oSpan.StartLinePosition.Line + 1 - nHeaderLines
                    If oSpan.Path IsNot Nothing AndAlso oSpan.Path.Length > 0 Then
                        sb.Append("FileName: " & oSpan.Path & "; ")
                    End If
                    sb.Append("Line " & nLine & ": " & oDiag.GetMessage & vbCrLf)
                End If
            Next
            sErrors = sb.ToString

            If Not oResult.Success Then Return False

            Dim abDll() As Byte = oStream.ToArray
            Directory.CreateDirectory(Path.GetDirectoryName(sOutputDll))
            File.WriteAllBytes(sOutputDll, abDll)
            moAssembly = [Assembly].Load(abDll)
            SyncLock mcolLoaded
                mcolLoaded(sAssemblyName) = moAssembly
            End SyncLock
        End Using

        If TypeOf oNotify Is ICompileNotification Then
            CType(oNotify, ICompileNotification).UpdateDelegate(mnProject)
        End If
        Return True
    End Function

    Private Shared Function FindReference(ByVal sReference As String, ByVal asReferencePaths() As String) As String
        If sReference.Length = 0 Then Return Nothing
        If File.Exists(sReference) Then Return sReference
        If asReferencePaths IsNot Nothing Then
            For Each sDir As String In asReferencePaths
                If File.Exists(Path.Combine(sDir, sReference)) Then Return Path.Combine(sDir, sReference)
            Next
        End If
        Dim sName As String = Path.GetFileNameWithoutExtension(sReference)
        For Each oLoaded As [Assembly] In AppDomain.CurrentDomain.GetAssemblies
            If String.Compare(oLoaded.GetName.Name, sName, True) = 0 AndAlso Not oLoaded.IsDynamic AndAlso oLoaded.Location.Length > 0 Then
                Return oLoaded.Location
            End If
        Next
        Dim sFramework As String = Path.Combine(Runtime.InteropServices.RuntimeEnvironment.GetRuntimeDirectory, sReference)
        If File.Exists(sFramework) Then Return sFramework
        ' One of the program's own assemblies that is not loaded yet.
        Try
            Return [Assembly].Load(sName).Location
        Catch ex As IOException
            Return Nothing
        End Try
    End Function
End Class
