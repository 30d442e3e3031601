Option Strict On
Option Explicit On

Imports DravoNo

''' <summary>
''' The symbol lists' fundamental rules: conditions on the fields of the program's symbol
''' database ([Symbols]), checked and evaluated there.
''' </summary>
Public Class CFundamentalScans

    ''' <summary>
    ''' Checks that the database can evaluate the rule; when it cannot, the database's message is
    ''' added to sErrors (one line) and False returned.
    ''' </summary>
    Public Function ParseScript(ByVal oRule As CCriteriaRule, ByRef sErrors As String) As Boolean
        If oRule.CriteriaRuleType = enuCriteriaRuleType.enuBlank Then Return True
        Try
            SymbolsDatabase.ExecuteScalar("SELECT Count(*) FROM [Symbols] WHERE " & oRule.SQLText)
            Return True
        Catch ex As Exception
            sErrors = If(sErrors, "") & String.Format("Criteria rule {0}: {1}", oRule.RuleText, ex.Message) & vbCrLf
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Narrows the list's symbols (oListSymbols, by symbol) to those that the rule selects among
    ''' the symbols sWhereInList selects: the others move to oIncludedAlready. The rule's
    ''' SymbolCount and nIndex become the number of symbols left.
    ''' </summary>
    Public Sub Evaluate2(ByVal sWhereInList As String, ByRef nIndex As Integer, ByVal oRule As CCriteriaRule,
                         ByVal oListSymbols As SortedList, ByVal oIncludedAlready As SortedList)
        Dim colPassed As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Dim oRS As dao.Recordset = SymbolsDatabase.OpenRecordset("SELECT [Symbol] FROM [Symbols] WHERE " & sWhereInList & " AND (" & oRule.SQLText & ")")
        While Not oRS.EOF
            colPassed.Add(CStr(oRS.Fields(0).Value))
            oRS.MoveNext()
        End While
        oRS.Close()

        For Each sSymbol As String In New ArrayList(oListSymbols.Keys)
            If Not colPassed.Contains(sSymbol) Then
                If Not oIncludedAlready.Contains(sSymbol) Then oIncludedAlready.Add(sSymbol, oListSymbols(sSymbol))
                oListSymbols.Remove(sSymbol)
            End If
        Next
        oRule.SymbolCount = oListSymbols.Count
        nIndex = oListSymbols.Count
    End Sub

    Private ReadOnly Property SymbolsDatabase() As CClientDatabase
        Get
            Return goDBCD.GetSymbolsDatabase(GlobalCountry(), enuSymbolType.enuSecurity)
        End Get
    End Property

End Class
