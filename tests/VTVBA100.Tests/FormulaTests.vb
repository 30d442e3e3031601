Imports System.IO
Imports DravoNo
Imports VTVBA100
Imports VTUtility100
Imports Xunit

''' <summary>
''' Bars the tests make: the formula engine reads them as a symbol's series.
''' </summary>
Friend Class CTestDP
    Inherits CNSDPBase

    Public Sub New(ByVal afClose() As Single)
        SetBars(New Date(afClose.Length - 1) {}, afClose, afClose, afClose, afClose, afClose)
    End Sub
End Class

Public Class FormulaTests

    <Fact>
    Public Sub MovingAverageCrossoverIsTrueOnTheBarsWhereTheFastAverageIsAbove()
        Dim sErrors As String = Nothing
        Dim abResult() As Boolean = Nothing
        Dim oDP As New CTestDP(New Single() {10, 10, 10, 10, 12, 14, 16, 14, 12, 10})

        CIDE.SaveScript(enumVBAScriptType.enuTradePlans, "TestPlan", "Cross", "Return AVG(C, 2) > AVG(C, 4)", True)
        Assert.True(CIDE.GetInstance.Compile(enuVBACompileProject.enuCompileTradePlans, "TestPlan", False, False, False, False, Nothing, sErrors), sErrors)

        Dim oFunction As New CVBAFuncBool(AppPath & "\VBA" & CIDE.GetScriptDirectory(enumVBAScriptType.enuTradePlans, "TestPlan") & "\Cross")
        Assert.True(oFunction.GetBooleanData(oDP, 3, 9, Nothing, Nothing, Nothing, abResult))
        Assert.Equal(New Boolean() {False, False, False, False, True, True, True, True, False, False}, abResult)

        ' The last bar decides a scan rule; a sort rule gives a value per bar.
        Assert.False(New CVBATechnicalFormula("Cross").Evaluate(oDP, Nothing))
        CIDE.SaveScript(enumVBAScriptType.enuTechFormula, "TestList", "Sort", "Return AVG(C, 2) * 2", True)
        Assert.True(CIDE.GetInstance.Compile(enuVBACompileProject.enuCompileLists, "TestList", False, False, False, False, Nothing, sErrors), sErrors)
        Dim afValues() As Single = Nothing
        Assert.True(New CVBAFuncFloat("Sort").GetFloatData(oDP, Nothing, afValues))
        Assert.Equal(22.0F, afValues(9))
    End Sub

    <Fact>
    Public Sub LanguageFunctionsInAFormulaGiveTheIndicatorLibrarySeries()
        Dim sErrors As String = Nothing
        Dim afClose() As Single = {10, 10, 10, 10, 12, 14, 16, 14, 12, 10}
        Dim afExpected() As Single = Nothing
        Dim afValues() As Single = Nothing
        Assert.True(New VTIndi100.CIndicatorLib().indSimpleMovAvg(0, afClose.Length, afClose, 3, afExpected))

        ' AVG is the short name; Average is the language function under its own name.
        CIDE.SaveScript(enumVBAScriptType.enuTechFormula, "LangList", "Avg3", "Return AVG(C, 3)", True)
        CIDE.SaveScript(enumVBAScriptType.enuTechFormula, "LangList", "Average3", "Return Average(3)", True)
        Assert.True(CIDE.GetInstance.Compile(enuVBACompileProject.enuCompileLists, "LangList", False, False, False, False, Nothing, sErrors), sErrors)
        For Each sName As String In New String() {"Avg3", "Average3"}
            Assert.True(New CVBAFuncFloat(sName).GetFloatData(New CTestDP(afClose), Nothing, afValues))
            Assert.Equal(afExpected, afValues)
            Assert.False(VTLanguage100._modMain._GetVBAFailure())
        Next
    End Sub

    <Fact>
    Public Sub FormulaWithASyntaxErrorGivesItsMessageAndIsDeleted()
        Dim sErrors As String = Nothing

        Dim sFile As String = CIDE.SaveScript(enumVBAScriptType.enuTradePlans, "BadPlan", "Bad", "Return C >", True)
        Assert.False(CIDE.GetInstance.Compile(enuVBACompileProject.enuCompileTradePlans, "BadPlan", False, False, False, False, Nothing, sErrors))
        Assert.StartsWith("FileName: Bad.TXT; Line 1: ", sErrors)

        Dim aErrors() As CIDE.VBAErrorMsg = CIDE.GetFailedFileVBAErrorMsg(sErrors)
        Assert.Equal("Bad.TXT", aErrors(0).FileName)
        Assert.StartsWith("Trade Plans: Line 1: ", CIDE.ConvertErrorMsgIntoString(aErrors, False, True, "Trade Plans"))
        CIDE.DeleteFailedScripts(aErrors, enumVBAScriptType.enuTradePlans, "BadPlan")
        Assert.False(File.Exists(sFile))
        Assert.False(New CVBAFuncBool("Bad").Compiled)
    End Sub

    <Fact>
    Public Sub SDKWrapperIsBuiltWhenOutdatedAndFormulasCallIt()
        Dim sDll As String = Nothing
        Dim nSize As Long
        Dim nLines As Integer
        Dim sDependency As String = Nothing
        Dim sErrors As String = Nothing
        Dim abResult() As Boolean = Nothing
        Dim dModified As Date = Now

        CIDE.GetInstance()
        modSDKWrapper.AddToModule("Public Function TwiceOf(ByVal f As Single) As Single" & vbCrLf & "Return f * 2" & vbCrLf & "End Function", "Test.CTwice", dModified)
        Assert.True(CIDE.IsOutdatedDLL(SDK_NAMESPACE, False, False, New String() {"Test.CTwice;"}, dModified.Ticks, sDll, nSize, nLines, sDependency))
        modSDKWrapper.Compile()
        Assert.True(modSDKWrapper.SDKCompiled)
        Assert.False(CIDE.IsOutdatedDLL(SDK_NAMESPACE, False, False, New String() {"Test.CTwice;"}, dModified.Ticks, sDll, nSize, nLines, sDependency))

        CIDE.SaveScript(enumVBAScriptType.enuTradePlans, "SDKPlan", "Twice", "Return C > TwiceOf(5)", True)
        Assert.True(CIDE.GetInstance.Compile(enuVBACompileProject.enuCompileTradePlans, "SDKPlan", False, False, False, False, Nothing, sErrors), sErrors)
        Assert.True(New CVBAFuncBool("Twice").GetBooleanData(New CTestDP(New Single() {9, 11}), 0, 1, Nothing, Nothing, Nothing, abResult))
        Assert.Equal(New Boolean() {False, True}, abResult)
    End Sub

    ''' <summary>
    ''' Two starts of the program, each in its own AppDomain: the second finds the wrapper DLL
    ''' current and does not compile it, and its formulas must still find it.
    ''' </summary>
    <Fact>
    Public Sub SDKWrapperFromAnEarlierStartIsFoundByFormulasThatCallIt()
        Dim dModified As Date = Now
        For i As Integer = 1 To 2
            Dim oDomain As AppDomain = AppDomain.CreateDomain("Start" & i, Nothing, AppDomain.CurrentDomain.SetupInformation)
            Try
                oDomain.SetData("Modified", dModified)
                oDomain.DoCallBack(AddressOf StartAndRunWrapperFormula)
            Finally
                AppDomain.Unload(oDomain)
            End Try
        Next
    End Sub

    Private Shared Sub StartAndRunWrapperFormula()
        Dim sErrors As String = Nothing
        Dim abResult() As Boolean = Nothing

        CIDE.GetInstance()
        modSDKWrapper.AddToModule("Public Function ThriceOf(ByVal f As Single) As Single" & vbCrLf & "Return f * 3" & vbCrLf & "End Function", "Test.CThrice", CDate(AppDomain.CurrentDomain.GetData("Modified")))
        modSDKWrapper.Compile()
        CIDE.SaveScript(enumVBAScriptType.enuTradePlans, "SDKPlan3", "Thrice", "Return C > ThriceOf(5)", True)
        Assert.True(CIDE.GetInstance.Compile(enuVBACompileProject.enuCompileTradePlans, "SDKPlan3", False, False, False, False, Nothing, sErrors), sErrors)
        Assert.True(New CVBAFuncBool("Thrice").GetBooleanData(New CTestDP(New Single() {9, 16}), 0, 1, Nothing, Nothing, Nothing, abResult))
        Assert.Equal(New Boolean() {False, True}, abResult)
    End Sub

End Class
