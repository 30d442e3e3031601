' Turns the VBA rules attached to trade plan conditions into script files, compiles them as one
' project, reports compile errors, and builds function objects that point at the compiled scripts.
' Each plan's scripts live in a directory picked by the key from VBAKey. Each script's name comes
' from that key plus the step and condition index. FunctionObject rebuilds the same path, so it
' must be given the same indices CompilePlan used. CompilePlan clears the plan's directory before
' saving and again after a clean compile, while CompileScript checks a single rule under the fixed
' "CompilerServices" key.
Imports DravoNo
Imports VTVBA100
Imports VTUtility100

Friend Class CVBAUtils

    Friend Shared Function CompilePlan(ByVal nMode As DravoNo.enuMode, ByVal oTradePlan As ITradePlan, ByRef sErrorMsg As String) As Boolean

        Dim lIDX1 As Integer
        Dim lIDX2 As Integer
        Dim bCompileProject As Boolean
        Dim sMessage As String
        Dim sFnName As String
        ' The key is built once and reused for every script name, e.g. mode 1, "ABC", "US",
        ' "NYSE", symbol type 2 gives "_1_ABC_US_NYSE_2", with the enums written as their numeric
        ' values.
        Dim sVBAKey As String = VBAKey(nMode, oTradePlan.Symbol, oTradePlan.Country, oTradePlan.Exchange, oTradePlan.SymbolType)
        Dim oCondition As ITradeCondition
        Dim aVBAFiles() As CIDE.VBAErrorMsg
        Dim oTradeStep As ITradeStep

        'Delete all VBA files for this ProjectID
        CVBAUtils.DeleteAllVBAFiles(nMode, oTradePlan.Symbol, oTradePlan.Country, oTradePlan.Exchange, oTradePlan.SymbolType)

        If Not oTradePlan Is Nothing Then
            If oTradePlan.Steps.Count > 0 Then
                For lIDX1 = 0 To oTradePlan.Steps.Count - 1
                    oTradeStep = oTradePlan.Steps(lIDX1)
                    For lIDX2 = 0 To oTradeStep.Conditions.Count - 1
                        oCondition = oTradeStep.Conditions(lIDX2)
                        ' Only VBAFormula or VBAAction conditions whose virtual type is Scale get
                        ' a script; if none match, bCompileProject stays False, nothing is
                        ' compiled and the function returns True.
                        If (oCondition.ConditionType = ITradeCondition.enuConditionType.VBAFormula _
                        Or oCondition.ConditionType = ITradeCondition.enuConditionType.VBAAction) _
                        AndAlso oCondition.VirtualType = ITradeCondition.enuVirtualType.Scale Then

                            ' The name encodes the step and condition positions, so FunctionObject
                            ' can find this script later from the same pair.
                            sFnName = GetFunctionName(sVBAKey, lIDX1, lIDX2)
                            SaveScript(sVBAKey, sFnName, oCondition.VBARule)
                            bCompileProject = True

                        End If
                    Next lIDX2
                Next lIDX1

            End If
        End If

        If bCompileProject Then
            ' All saved scripts are compiled together in one call; a non-blank sMessage is treated
            ' as failure.
            CIDE.GetInstance.Compile(enuVBACompileProject.TradePlan, sVBAKey, False, False, False, False, Nothing, sMessage)
            'Deal with failed scripts
            If Not sMessage Is Nothing Then
                If sMessage.Trim.Length > 0 Then
                    'One or more scripts failed to compile.
                    aVBAFiles = CIDE.GetFailedFileVBAErrorMsg(sMessage)
                    CIDE.DeleteFailedScripts(aVBAFiles, enumVBAScriptType.CAction, sVBAKey)
                    'Build the message for the user
                    sErrorMsg = CIDE.ConvertErrorMsgIntoString(aVBAFiles, False, True, "Trade Plans")
                    ' On failure the directory is not cleared here, and the caller gets the
                    ' formatted text in sErrorMsg.
                    Return False
                End If
            End If

        End If
        'remove script files
        CVBAUtils.DeleteAllVBAFiles(nMode, oTradePlan.Symbol, oTradePlan.Country, oTradePlan.Exchange, oTradePlan.SymbolType)
        ' A plan with no qualifying conditions also ends here with True.
        Return True

    End Function

    Friend Shared Function CompileScript(ByVal nTradeStep As Integer, ByVal nCondition As Integer, ByVal sRule As String, ByRef sErrorMsg As String) As Boolean

        Dim sMessage As String
        Dim sFnName As String
        ' The fixed key keeps this single-rule check in its own directory, apart from any plan's
        ' scripts.
        Dim sVBAKey As String = "CompilerServices"
        Dim sDir As String = AppPath() & "\VBA" & CIDE.GetScriptDirectory(enumVBAScriptType.CAction, sVBAKey)
        Dim oDirInfo As IO.DirectoryInfo
        Dim aVBAFiles() As CIDE.VBAErrorMsg

        'Delete all VBA files with this ProjectName
        oDirInfo = New IO.DirectoryInfo(sDir)
        If oDirInfo.Exists() Then
            CIDE.DeleteAllVBAFiles(sDir, "*", True)
        End If

        ' With the fixed key, e.g. step 2 and condition 0, the name is built from
        ' "CompilerServices_2_0".
        sFnName = GetFunctionName(sVBAKey, nTradeStep, nCondition)
        SaveScript(sVBAKey, sFnName, sRule)

        CIDE.GetInstance.Compile(enuVBACompileProject.TradePlan, sVBAKey, False, False, False, False, Nothing, sMessage)
        'Deal with failed scripts
        If Not sMessage Is Nothing Then
            If sMessage.Trim.Length > 0 Then
                'One or more scripts failed to compile.
                aVBAFiles = CIDE.GetFailedFileVBAErrorMsg(sMessage)
                CIDE.DeleteFailedScripts(aVBAFiles, enumVBAScriptType.CAction, sVBAKey)
                'Build the message for the user
                sErrorMsg = CIDE.ConvertErrorMsgIntoString(aVBAFiles, False, True, "Trade Plans")
                ' The one script saved above is also removed, so a failed check leaves no script
                ' of its own behind.
                CIDE.DeleteScript(sFnName, enumVBAScriptType.CAction, sVBAKey)
                Return False
            End If
        End If

        'remove script files
        oDirInfo.Refresh()
        ' Refresh is needed because DirectoryInfo caches Exists from the first check, and the
        ' directory may only have been created by the save and compile.
        If oDirInfo.Exists() Then
            CIDE.DeleteAllVBAFiles(sDir, "*", True)
        End If
        Return True

    End Function

    Friend Shared Sub CleanVBADirectory()

        ' An empty key gives the parent script directory for all keys, which is deleted with
        ' everything under it.
        Dim sDir As String = AppPath() & "\VBA" & CIDE.GetScriptDirectory(enumVBAScriptType.CAction, "")
        Dim oDirInfo As IO.DirectoryInfo
        oDirInfo = New IO.DirectoryInfo(sDir)

        If oDirInfo.Exists() Then
            oDirInfo.Delete(True)
        End If

    End Sub

    Friend Shared Sub DeleteAllVBAFiles(ByVal nMode As enuMode, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)

        Dim sVBAKey As String = VBAKey(nMode, sSymbol, sCountry, sExchange, nSymbolType)
        Dim sDir As String = AppPath() & "\VBA" & CIDE.GetScriptDirectory(enumVBAScriptType.CAction, sVBAKey)

        Dim oDirInfo As IO.DirectoryInfo
        oDirInfo = New IO.DirectoryInfo(sDir)

        If oDirInfo.Exists() Then
            CIDE.DeleteAllVBAFiles(sDir, "*", True)
        End If

    End Sub

    ''' <summary>
    ''' The path is put together the same way CompilePlan names scripts; it is not checked here that
    ''' the file exists.
    ''' </summary>
    Friend Shared Function FunctionObject(ByVal nMode As enuMode, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nTradeStep As Integer, ByVal nCondition As Integer) As CVBAFuncBool
        Dim oCVBAFuncBool As CVBAFuncBool
        Dim sVBAKey As String = VBAKey(nMode, sSymbol, sCountry, sExchange, nSymbolType)
        Dim sDir As String = AppPath() & "\VBA" & CIDE.GetScriptDirectory(enumVBAScriptType.CAction, sVBAKey)
        oCVBAFuncBool = New CVBAFuncBool(sDir & "\" & GetFunctionName(sVBAKey, nTradeStep, nCondition))
        Return oCVBAFuncBool
    End Function

    Friend Shared Function GetFunctionName(ByVal sVBAKey As String, ByVal nStep As Integer, ByVal nCondition As Integer) As String
        ' E.g. key "_1_ABC_US_NYSE_2", step 0, condition 3 gives "_1_ABC_US_NYSE_2_0_3" before
        ' ScriptNameFix and Trim are applied.
        Return CIDE.ScriptNameFix(sVBAKey & "_" & nStep & "_" & nCondition).Trim

    End Function

    Friend Shared Sub SaveScript(ByVal sVBAKey As String, ByVal sFunction As String, ByVal sScript As String)
        'make sure the vba rule starts with the Return word
        sScript = sScript.Replace(ControlChars.CrLf, " ").Trim
        ' A text compare is case-insensitive and InStr returns 1 only when the word starts the
        ' rule, so "return x" is kept while "x > 5" becomes "Return x > 5".
        If InStr(sScript, "Return", CompareMethod.Text) <> 1 Then
            sScript = "Return " & sScript
        End If
        CIDE.SaveScript(enumVBAScriptType.CAction, sVBAKey, sFunction, sScript, True)
    End Sub

    Friend Shared Function VBAKey(ByVal nMode As DravoNo.enuMode, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As DravoNo.enuSymbolType) As String
        Return "_" & nMode & "_" & sSymbol & "_" & sCountry & "_" & sExchange & "_" & nSymbolType
    End Function
    ''' <summary>
    ''' Swaps every "&lt;" with "&gt;" and the reverse, leaving other characters alone, e.g. "Close
    ''' &gt; Open" becomes "Close &lt; Open"; Nothing or an empty string gives "".
    ''' </summary>
    Friend Shared Function InvertVBAFormula(ByVal sVBAFormula As String) As String

        Dim lIDX As Integer
        Dim sInvertedFormula As String = ""

        ' Invert the Formula
        If Not sVBAFormula Is Nothing Then
            If sVBAFormula.Length > 0 Then
                For lIDX = 0 To sVBAFormula.Length - 1

                    Select Case True
                        Case StrComp(sVBAFormula.Chars(lIDX), "<", CompareMethod.Text) = 0
                            sInvertedFormula &= ">"
                        Case StrComp(sVBAFormula.Chars(lIDX), ">", CompareMethod.Text) = 0
                            sInvertedFormula &= "<"
                        Case Else
                            sInvertedFormula &= sVBAFormula.Chars(lIDX)
                    End Select

                Next

            End If
        End If

        Return sInvertedFormula

    End Function

End Class
