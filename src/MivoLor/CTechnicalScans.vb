Option Strict On
Option Explicit On

Imports System.IO
Imports DravoNo
Imports VTUtility100
Imports VTVBA100

''' <summary>
''' The symbol lists' technical formulas: each list's rules are saved as the formula scripts of a
''' project named after the list (its ListFileName), compiled together, and evaluated on the
''' daily bars that the program's data manager gives for a symbol.
''' </summary>
Public Class CTechnicalScans

    Private ReadOnly moDataManager As IDataManager

    Public Sub New(ByVal oDataManager As IDataManager)
        moDataManager = oDataManager
    End Sub

    ''' <summary>Deletes the list's formula scripts.</summary>
    Public Sub DeleteList(ByVal oList As CSymbolList)
        CIDE.DeleteProjectScripts(enuVBACompileProject.enuCompileLists, oList.ListFileName)
    End Sub

    ''' <summary>
    ''' Deletes the compiled formulas of every list (the DLL that each list's project compiled
    ''' to), so that each list uses its formulas only after it is compiled again.
    ''' </summary>
    Public Sub DeleteAllTechnicalFormulaLists()
        Dim sTypeDir As String = AppPath & "\VBA" & CIDE.GetScriptDirectory(enumVBAScriptType.enuTechFormula, "")
        If Not Directory.Exists(sTypeDir) Then Exit Sub
        For Each sProjectDir As String In Directory.GetDirectories(sTypeDir)
            Dim sDll As String = AppPath & "\VBA\Temp\tmpVBA_" & Path.GetFileName(sProjectDir.Replace("\"c, Path.DirectorySeparatorChar)) & ".dll"
            For Each sFile As String In New String() {sDll, Path.ChangeExtension(sDll, ".dep")}
                Try
                    If File.Exists(sFile) Then File.Delete(sFile)
                Catch ex As IOException
                    ' A DLL that the running program has loaded stays until it is compiled over.
                End Try
            Next
        Next
    End Sub

    ''' <summary>
    ''' Saves a rule's formula as the script sName of the list's project: a Boolean scan rule
    ''' (bBoolean) or a numeric sort rule; either returns the formula's value.
    ''' </summary>
    Public Sub SaveFormulaToVBAPath(ByVal sListFileName As String, ByVal bBoolean As Boolean, ByVal sName As String, ByVal sFormula As String)
        CIDE.SaveScript(enumVBAScriptType.enuTechFormula, sListFileName, sName, "Return " & sFormula, True)
    End Sub

    ''' <summary>Compiles the list's formulas; sErrors gets the compiler's messages ("FileName: NAME.TXT; ...").</summary>
    Public Function Compile(ByVal sListFileName As String, ByRef sErrors As String) As Boolean
        Dim sCompileErrors As String = ""
        Dim bRet As Boolean = CIDE.GetInstance.Compile(enuVBACompileProject.enuCompileLists, sListFileName, False, True, False, False, Nothing, sCompileErrors)
        If sCompileErrors.Length > 0 Then sErrors = If(sErrors, "") & sCompileErrors
        Return bRet
    End Function

    ''' <summary>The symbol's daily bars from the data manager; Nothing when it has none.</summary>
    Private Function GetDailyBars(ByVal tSymbol As TypeSymbol) As CNSDPBase
        If moDataManager Is Nothing Then Return Nothing
        Dim oDP As CNSDPBase = moDataManager.GetDP(tSymbol.sSymbol, tSymbol.sCountry, tSymbol.sExchange, tSymbol.nType, enuPeriodicity.enuPeriodDaily, 1)
        If oDP Is Nothing OrElse oDP.NumRec = 0 Then Return Nothing
        Return oDP
    End Function

    ''' <summary>True when the scan rule holds on the symbol's last daily bar.</summary>
    Public Function Evaluate(ByVal tSymbol As TypeSymbol, ByVal oFormula As CVBATechnicalFormula) As Boolean
        Dim oDP As CNSDPBase = GetDailyBars(tSymbol)
        If oDP Is Nothing Then Return False
        Return oFormula.Evaluate(oDP, goIndiLib)
    End Function

    ''' <summary>The sort rule's value on the symbol's last daily bar; False when it cannot be computed.</summary>
    Public Function Evaluate(ByVal tSymbol As TypeSymbol, ByVal oFormula As CVBAFuncFloat, ByRef fValue As Single) As Boolean
        Dim afValues() As Single = Nothing
        Dim oDP As CNSDPBase = GetDailyBars(tSymbol)
        If oDP Is Nothing OrElse Not oFormula.GetFloatData(oDP, goIndiLib, afValues) OrElse afValues Is Nothing OrElse afValues.Length = 0 Then Return False
        fValue = afValues(afValues.Length - 1)
        Return Not Single.IsNaN(fValue)
    End Function

End Class
