' Models one node of a tree of symbol lists: its stored settings, its criteria rules and optional
' sort rule, its child lists, the start lists whose symbols feed it, and for static lists a set of
' fixed symbols. Compile writes technical and quote-based rules as VBA formulas named after the
' list and parses the fundamental rules. Evaluate then runs those formulas by the same names, or
' builds SQL from the rules, and marks passing symbols in the list's own column of the Symbols
' table. CalcSortCriteriaValues, called at the end of Evaluate, stores sort values in
' ScanSortValues, which SQLText, the sorted queries in GetSymbolsUsedInVb60 and the top-N trimming
' read back. Most members wrap their body in a Try whose filtered Catch logs both managed and
' native stacks and then lets the member end with its type's default result.
Imports System.Runtime.InteropServices
Imports DravoNo
Imports VTUtility100
Imports VTVBA100

<ComClass("8921ECBA-7D6B-4928-9AF0-A639BD7D6BCC", "6A2F9BB2-D4B0-4196-B9CA-EEC0F64C65B8", "44A8F5F2-600D-4330-9BB8-2BC194C7D535")>
Partial Public Class CSymbolList

#Region "Class members"

    'Class Variables
    '===============

    ' Variables
    ' -------------------------------------------------------------------------
    Dim msListName As String
    ''' <summary>
    ''' Spliced unquoted into the ListId conditions of the SQL built here, and read by
    ''' ListShortName, IsUserList and DescriptiveID; for enuOmniVest lists GetSymbols parses the
    ''' text after its first three characters as an integer.
    ''' </summary>
    Dim msListID As String
    Dim msFolderID As String
    ''' <summary>
    ''' IsIndustryGroup treats a positive integer stored here as marking an industry-group list;
    ''' empty or non-numeric text does not.
    ''' </summary>
    Dim msFolderLookupID As String
    Dim msParentListID As String
    Dim msDescription As String
    Dim msScript As String
    ''' <summary>
    ''' Text form exposed only through SortCriteriaText; compilation, evaluation and sorting all use
    ''' moSortCriteria instead.
    ''' </summary>
    Dim msSortCriteria As String
    ''' <summary>
    ''' Raw filter as stored; the SQLText and SQLTextActive getters wrap it with extra conditions,
    ''' while SQLTextBasic returns it unchanged.
    ''' </summary>
    Dim msSQLText As String
    Dim msTemplate As String
    Dim mnPeriodicity As enuPeriodicity
    Dim mnCompression As Integer
    Dim mbIsDeletable As Boolean
    Dim mbIsEditable As Boolean
    Dim mbIsViewable As Boolean
    Dim mbIsClonable As Boolean
    Dim mbIsAnalyzed As Boolean
    ''' <summary>
    ''' While True, the IsAnalyzed setter stores True whatever value it is given, so an
    ''' always-analyzed list cannot be switched off through IsAnalyzed.
    ''' </summary>
    Dim mbIsAlwaysAnalyzed As Boolean
    Dim mbIsQueryBased As Boolean
    ''' <summary>
    ''' Kept as a single Char: the BasedOn setter stores only the first character of the string it
    ''' receives, and IsAnalyzable accepts only F, D and M.
    ''' </summary>
    Dim mcBasedOn As Char
    Dim msPassword As String
    Dim mnListType As enuListType
    Dim mnUpdateInterval As Integer
    Dim mbUpdatePeriodically As Boolean
    ''' <summary>
    ''' Number of symbols that passed the last evaluation; backs Count and CountText, and Evaluate
    ''' and SaveCount write it to [Lists].[TotalCount].
    ''' </summary>
    Dim mnPassedCount As Integer
    ''' <summary>
    ''' Left at its default until set; the LastEdited getter replaces an unset value with the
    ''' current time the first time it is read.
    ''' </summary>
    Dim mdLastEdited As DateTime
    Dim mdLastCalculated As DateTime

    ' Objects
    ' -------------------------------------------------------------------------
    Dim mcolCriteriaRules As CCriteriaRuleCollection
    ''' <summary>
    ''' Optional rule whose values order the list; Compile saves it as the formula
    ''' &lt;ListFileName&gt;_Sort_1 and CalcSortCriteriaValues evaluates that formula for every
    ''' member.
    ''' </summary>
    Dim moSortCriteria As CCriteriaRule
    ''' <summary>
    ''' Spliced into ORDER BY clauses as the direction keyword, e.g. "DESC" as set by
    ''' SetDefaultSortProperties.
    ''' </summary>
    Dim msSortOrder As String
    ''' <summary>
    ''' Row limit for the TOP clause in SetListSymbolsUsingSortOrder; lists given default sort
    ''' properties get 30.
    ''' </summary>
    Dim mnTopSymbolsCount As Integer
    Dim mcolSubListColl As CSymbolListCollection 'Holds child lists.
    Dim moStartLists As CSymbolListCollection 'Holds start lists.
    Dim moStaticSymbols As HashSet(Of String) 'Holds the static symbols
    ''' <summary>
    ''' Plain ID, name and profile records added by AddStartList(String, String, String); unlike
    ''' StartLists they hold no list objects, only what is needed to find them again.
    ''' </summary>
    Dim maoStartListsInfo As List(Of CStartListInfo) 'Holds the start list infos

    ''' <summary>
    ''' Only set and read through the Symbols property; CopyTo hands the same DataTable instance to
    ''' the copy.
    ''' </summary>
    Dim moSymbols As DataTable 'Holds the symbols found in the list

#End Region

#Region "Class properties"

#Region "VTGroupName"

    ''' <summary>
    ''' Validated by the VTGroupName setter with the same non-empty rule that ListName uses.
    ''' </summary>
    Dim msVTGroupName As String
    ''' <summary>
    ''' Empty means no profile; ListNameWithProfile then returns the bare list name.
    ''' </summary>
    Dim msProfile As String
    Property VTGroupName() As String
        Get
            ' The pattern repeated throughout: FUNC_NAME names the member, sNativeStackTrace is
            ' handed to FilterNativeException in the Catch filter and then logged, and only
            ' exceptions the filter accepts are caught here; any other exception passes on to the
            ' caller.
            Const FUNC_NAME As String = "VTGroupName"
            Dim sNativeStackTrace As String = String.Empty
            Try
                Return msVTGroupName

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                ' After logging, control leaves the Try without a Return, so the getter hands back
                ' Nothing.
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
        Set(newValue As String)
            ' A rejected name keeps the old value and shows a message box, whereas the ListName
            ' setter rejects an invalid name without any notice.
            If IsValidListName(newValue) Then
                msVTGroupName = newValue
            Else
                MsgBox("Invalid List Name", MsgBoxStyle.OkOnly, "Invalid List Name")
            End If
        End Set
    End Property

#End Region

#Region "Lists"

    'Note: We completely separate child lists and start lists now.

    ' Lists that have this list as parent.
    ReadOnly Property Lists() As CSymbolListCollection
        Get
            Const FUNC_NAME As String = "Lists"
            Dim sNativeStackTrace As String = String.Empty
            Try
                ' Created on first access so callers can iterate or add children without a null
                ' check; HasChildren, IsAnyChildAnalyzed, AddList, CopyTo, GetLists and the Find
                ' methods all go through this getter.
                If mcolSubListColl Is Nothing Then mcolSubListColl = New CSymbolListCollection
                Return mcolSubListColl

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
    End Property

    ' The start lists of this list.
    ReadOnly Property StartLists() As CSymbolListCollection
        Get
            Const FUNC_NAME As String = "StartLists"
            Dim sNativeStackTrace As String = String.Empty
            Try

                ' Created on first access; AddStartList(CSymbolList) calls this getter before it
                ' touches moStartLists directly, which is what guarantees the field exists at that
                ' point.
                If moStartLists Is Nothing Then moStartLists = New CSymbolListCollection
                Return moStartLists

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
    End Property

    ' The information to regenerate the start lists of this list.
    Friend ReadOnly Property StartListsInfo() As List(Of CStartListInfo)
        Get
            ' Returns the live list rather than a copy, so additions made later through
            ' AddStartList are visible to holders of this reference.
            Return maoStartListsInfo
        End Get
    End Property

#End Region

#Region "Criteria Rules"

    Property CriteriaRules() As CCriteriaRuleCollection
        Get
            Const FUNC_NAME As String = "CriteriaRules"
            Dim sNativeStackTrace As String = String.Empty
            Try
                ' Because of the lazy creation the getter never returns Nothing, even after the
                ' setter has stored Nothing; it then hands back a fresh empty collection.
                If mcolCriteriaRules Is Nothing Then mcolCriteriaRules = New CCriteriaRuleCollection
                Return mcolCriteriaRules

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
        Set(newValue As CCriteriaRuleCollection)
            mcolCriteriaRules = newValue
        End Set
    End Property

    Property SortCriteria() As CCriteriaRule
        Get
            Const FUNC_NAME As String = "SortCriteria"
            Dim sNativeStackTrace As String = String.Empty
            Try
                Return moSortCriteria
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)
            End Try
        End Get
        Set(newValue As CCriteriaRule)
            moSortCriteria = newValue
        End Set
    End Property

    ReadOnly Property HasSortCriteria() As Boolean
        Get
            Const FUNC_NAME As String = "HasSortCriteria"
            Dim sNativeStackTrace As String = String.Empty
            Try
                ' A missing rule or one with empty RuleText counts as no sort criteria; text of
                ' spaces only still counts. SQLText and SQLTextActive add the ScanSortValues
                ' filter only when this is True.
                Return moSortCriteria IsNot Nothing AndAlso moSortCriteria.RuleText <> String.Empty

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
    End Property

    Property SortOrder() As String
        Get
            Const FUNC_NAME As String = "SortOrder"
            Dim sNativeStackTrace As String = String.Empty
            Try
                Return msSortOrder
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)
            End Try
        End Get
        Set(newValue As String)
            msSortOrder = newValue
        End Set
    End Property

    Property TopSymbolsCount() As Integer
        Get
            Const FUNC_NAME As String = "TopSymbolsCount"
            Dim sNativeStackTrace As String = String.Empty
            Try
                Return mnTopSymbolsCount
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)
            End Try
        End Get
        Set(newValue As Integer)
            mnTopSymbolsCount = newValue
        End Set
    End Property

    ReadOnly Property LastCriteriaRule() As CCriteriaRule
        Get
            Const FUNC_NAME As String = "LastCriteriaRule"
            Dim sNativeStackTrace As String = String.Empty
            Try
                ' Returns the last rule, or Nothing when there are no rules; going through
                ' CriteriaRules creates the collection if it did not exist yet.
                If CriteriaRules.Count > 0 Then
                    Return CriteriaRules(CriteriaRules.Count - 1)
                Else
                    Return Nothing
                End If
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
    End Property

    ReadOnly Property NumTechnicalCriteria() As Integer
        Get
            Const FUNC_NAME As String = "NumTechnicalCriteria"
            Dim sNativeStackTrace As String = String.Empty
            Try
                ' Reads the field rather than CriteriaRules, so asking for the count does not
                ' create an empty collection as a side effect.
                If mcolCriteriaRules Is Nothing Then Return 0
                Dim i As Integer
                For Each rule As CCriteriaRule In mcolCriteriaRules
                    If rule.IsTechnicalRule Then i = i + 1
                Next
                Return i
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
    End Property

    ''' <summary>
    ''' For VB6 backwards compatibility only, use the other getter in .net code
    ''' </summary>
    Public Function GetStaticSymbolsVB6(ByRef aoSymbols() As CNSSymbol) As Integer
        Dim sNativeStackTrace As String = String.Empty

        Try
            ' Sizes the ByRef array to exactly the set's size; an empty set gives an upper bound
            ' of -1, which is a zero-length array, and the function then returns 0.
            ReDim aoSymbols(moStaticSymbols.Count - 1)

            Dim nIndex As Integer
            Dim sSymbolFromList As String
            For Each sSymbolFromList In moStaticSymbols
                ' The set stores only symbol text, so each entry is given the global country, an
                ' empty exchange and the security type; the order follows the HashSet's
                ' enumeration, which is not guaranteed to be insertion order.
                aoSymbols(nIndex) = New CNSSymbol(sSymbolFromList, GlobalCountry(), "", DravoNo.enuSymbolType.enuSecurity)
                nIndex += 1
            Next

            GetStaticSymbolsVB6 = nIndex

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                           "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

        End Try
    End Function

    ''' <summary>
    ''' Note the changes in getters not to do a resolve or constants group substitution here
    ''' </summary>
    ReadOnly Property StaticSymbols() As HashSet(Of String)

        Get
            Const FUNC_NAME As String = "GetStaticSymbols"
            Dim sNativeStackTrace As String = String.Empty
            Try
                ' Returns the live set, so changes a caller makes through this reference change
                ' this list's static symbols directly.
                Return moStaticSymbols
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
    End Property


#End Region

#Region "Symbols"
    Property Symbols() As DataTable
        Get
            Const FUNC_NAME As String = "Symbols"
            Dim sNativeStackTrace As String = String.Empty
            Try
                Return moSymbols

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
        Set(ByVal Value As DataTable)

            ' Stored by reference; CopyTo later passes this same table to the copy, so both lists
            ' see changes to it.
            moSymbols = Value

        End Set
    End Property
#End Region

    Property ListName() As String
        Get
            Const FUNC_NAME As String = "ListName"
            Dim sNativeStackTrace As String = String.Empty
            Try
                Return msListName

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
        Set(newValue As String)
            ' The name is stored only when it is non-empty and SetAttributeAtDatabase returns
            ' True; otherwise the assignment is ignored and the old name stays.
            If IsValidListName(newValue) Then
                If SetAttributeAtDatabase(newValue) Then msListName = newValue
            End If
        End Set
    End Property

    ReadOnly Property ListShortName() As String
        Get
            Const FUNC_NAME As String = "ListShortName"
            Dim sNativeStackTrace As String = String.Empty
            Try
                ' Builds this list's column name in the Symbols table, turning a leading minus
                ' into U: ListID "-5" gives "LIST_U5" and "12" gives "LIST_12". BuildListShortName
                ' applies the same rule to an integer, and Evaluate, GetDBFieldsUsed and the
                ' default SQLText filters all use this name.
                If msListID.Substring(0, 1) = "-" Then
                    Return "LIST_U" & msListID.Substring(1)
                Else
                    Return "LIST_" & msListID
                End If
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
    End Property

    Public ReadOnly Property ListFileName() As String
        Get
            Const FUNC_NAME As String = "ListFileName"
            Dim sNativeStackTrace As String = String.Empty
            Try
                ' Delegates to the shared overload below with the current name, so both return the
                ' same text for the same name.
                Return ListFileName(msListName)
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
    End Property

    Public Shared ReadOnly Property ListFileName(ByVal sListName As String) As String
        Get
            Const FUNC_NAME As String = "ListFileName"
            Dim sNativeStackTrace As String = String.Empty
            Try
                ' CIDE.MakeValidVBAFileName turns the list name into the VBA file name that
                ' Compile writes formulas to, that Evaluate loads them from, and that
                ' ReformatErrors looks for in compiler messages; the shared form gives that name
                ' without needing a list object.
                Return CIDE.MakeValidVBAFileName(sListName)
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
    End Property

    ReadOnly Property ListNameWithProfile() As String
        Get
            Const FUNC_NAME As String = "ListNameWithProfile"
            Dim sNativeStackTrace As String = String.Empty
            Try
                ' For example "Tech" with profile "Daily" gives "Tech (Daily)"; an empty profile
                ' gives the name alone, and a profile of Nothing also compares equal to
                ' String.Empty in Visual Basic.
                If msProfile = String.Empty Then Return msListName
                Return msListName & " (" & msProfile & ")"
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
    End Property

    Property ListID() As String
        Get
            Const FUNC_NAME As String = "ListID"
            Dim sNativeStackTrace As String = String.Empty
            Try
                Return msListID
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
        Set(newValue As String)
            msListID = newValue
        End Set
    End Property

    ReadOnly Property DescriptiveID() As String
        Get
            Const FUNC_NAME As String = "DescriptiveID"
            Dim sNativeStackTrace As String = String.Empty
            Try
                Dim sPrefix As String = ""

                ' Prefixes the ID with an abbreviation of the list type, e.g. a custom list with
                ' ID 7 gives "CustList7"; types without a case here, such as enuPairTrader and
                ' enuOmniVest, keep the empty prefix and return the bare ID.
                Select Case ListType
                    Case enuListType.enuSystemList
                        sPrefix = "SysList"
                    Case enuListType.enuCustomList
                        sPrefix = "CustList"
                    Case enuListType.enuIndustryGroupList
                        sPrefix = "IGList"
                    Case enuListType.enuCustomGroup
                        sPrefix = "CustGroup"
                    Case enuListType.enuStaticSymbolList
                        sPrefix = "StatList"
                End Select

                Return sPrefix & msListID

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
    End Property

    Property ParentListID() As String
        Get
            Const FUNC_NAME As String = "ParentListID"
            Dim sNativeStackTrace As String = String.Empty
            Try
                Return msParentListID
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
        Set(newValue As String)
            msParentListID = newValue
        End Set
    End Property

    Property FolderID() As String
        Get
            Const FUNC_NAME As String = "FolderID"
            Dim sNativeStackTrace As String = String.Empty
            Try
                Return msFolderID
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
        Set(newValue As String)
            msFolderID = newValue
        End Set
    End Property

    Property FolderLookupID() As String
        Get
            Const FUNC_NAME As String = "FolderLookupID"
            Dim sNativeStackTrace As String = String.Empty
            Try
                Return msFolderLookupID
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
        Set(newValue As String)
            msFolderLookupID = newValue
        End Set
    End Property

    Property Description() As String
        Get
            Const FUNC_NAME As String = "Description"
            Dim sNativeStackTrace As String = String.Empty
            Try
                Return msDescription
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
        Set(newValue As String)
            msDescription = newValue
        End Set
    End Property

    Property Profile() As String
        Get
            Const FUNC_NAME As String = "Profile"
            Dim sNativeStackTrace As String = String.Empty
            Try
                Return msProfile
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
        Set(newValue As String)
            msProfile = newValue
        End Set
    End Property

    Property Script() As String
        Get
            Const FUNC_NAME As String = "Script"
            Dim sNativeStackTrace As String = String.Empty
            Try
                Return msScript
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
        Set(newValue As String)
            msScript = newValue
        End Set
    End Property

    Property SortCriteriaText() As String
        Get
            Const FUNC_NAME As String = "SortCriteriaText"
            Dim sNativeStackTrace As String = String.Empty
            Try
                Return msSortCriteria
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
        Set(newValue As String)
            msSortCriteria = newValue
        End Set
    End Property

    ''' <summary>
    ''' If a sort criteria is defined, filter the SQL with the symbols stored in the sort values
    ''' </summary>
    Property SQLText() As String
        Get
            Const FUNC_NAME As String = "SQLText"
            Dim sNativeStackTrace As String = String.Empty
            Try
                ' With sort criteria the stored filter is narrowed to symbols that have a
                ' ScanSortValues row for this list: filter X with ListID 12 gives "(X) AND
                ' [Symbols].[Symbol] IN (SELECT [Symbol] FROM [ScanSortValues] WHERE
                ' [ListId]=12)". The parentheses keep an OR inside X from escaping the added AND.
                ' An empty filter is returned unchanged because there is nothing to narrow.
                If msSQLText.Length > 0 Then
                    If HasSortCriteria Then
                        Return "(" & msSQLText & ") AND [Symbols].[Symbol] IN (SELECT [Symbol] FROM [ScanSortValues] WHERE [ListId]=" & msListID & ")"
                    Else
                        Return msSQLText
                    End If
                Else
                    Return msSQLText
                End If
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
        Set(newValue As String)
            msSQLText = newValue
        End Set
    End Property

    Friend ReadOnly Property SQLTextBasic As String
        Get
            ' Used where the ScanSortValues filter must not apply: GetSymbols with bTopMembersOnly
            ' False, which Evaluate uses to read start lists and CalcSortCriteriaValues uses right
            ' after deleting this list's ScanSortValues rows, when SQLText would match nothing.
            Return msSQLText
        End Get
    End Property

    Property UpdatePeriodically() As Boolean
        Get
            Const FUNC_NAME As String = "UpdatePeriodically"
            Dim sNativeStackTrace As String = String.Empty
            Try
                Return mbUpdatePeriodically
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
        Set(newValue As Boolean)
            mbUpdatePeriodically = newValue
        End Set
    End Property

    Property UpdateInterval() As Integer
        Get
            Const FUNC_NAME As String = "UpdateInterval"
            Dim sNativeStackTrace As String = String.Empty
            Try
                Return mnUpdateInterval
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
        Set(newValue As Integer)
            mnUpdateInterval = newValue
        End Set
    End Property

    ReadOnly Property SQLTextActive() As String
        Get
            Const FUNC_NAME As String = "SQLTextActive"
            Dim sNativeStackTrace As String = String.Empty
            Try

                ' Like SQLText but also keeps only symbols whose Status is 'A' or NULL, so rows
                ' without a status count as active. Evaluate counts query-based lists with it,
                ' GetSymbolsUsedInVb60 uses it as its WHERE clause, and ContainsAnyField searches
                ' its text.
                If msSQLText.Length > 0 Then
                    If HasSortCriteria Then
                        Return "(" & msSQLText & ") AND ([Status]='A' OR [Status] IS NULL) AND [Symbols].[Symbol] IN (SELECT [Symbol] FROM [ScanSortValues] WHERE [ListId]=" & msListID & ")"
                    Else
                        Return "(" & msSQLText & ") AND ([Status]='A' OR [Status] IS NULL)"
                    End If
                Else
                    Return msSQLText
                End If

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
    End Property

    Property IsEditable() As Boolean
        Get
            Const FUNC_NAME As String = "IsEditable"
            Dim sNativeStackTrace As String = String.Empty
            Try
                Return mbIsEditable
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
        Set(newValue As Boolean)
            mbIsEditable = newValue
        End Set
    End Property

    Property IsViewable() As Boolean
        Get
            Const FUNC_NAME As String = "IsViewable"
            Dim sNativeStackTrace As String = String.Empty
            Try
                Return mbIsViewable
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
        Set(newValue As Boolean)
            mbIsViewable = newValue
        End Set
    End Property

    Property IsDeletable() As Boolean
        Get
            Const FUNC_NAME As String = "IsDeletable"
            Dim sNativeStackTrace As String = String.Empty
            Try
                Return mbIsDeletable
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
        Set(newValue As Boolean)
            mbIsDeletable = newValue
        End Set
    End Property

    ReadOnly Property IsClonable() As Boolean
        Get
            Const FUNC_NAME As String = "IsClonable"
            Dim sNativeStackTrace As String = String.Empty
            Try
                ' Derived on every read: only lists that are not query-based report themselves as
                ' clonable.
                Return Not IsQueryBased
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
    End Property

    Property IsAnalyzed() As Boolean
        Get
            Const FUNC_NAME As String = "IsAnalyzed"
            Dim sNativeStackTrace As String = String.Empty
            Try
                Return mbIsAnalyzed
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
        Set(newValue As Boolean)
            ' An always-analyzed list ignores the requested value and stores True, so clearing
            ' IsAnalyzed has no effect until IsAlwaysAnalyzed is cleared first.
            If IsAlwaysAnalyzed Then
                mbIsAnalyzed = True
            Else
                mbIsAnalyzed = newValue
            End If
        End Set
    End Property

    ReadOnly Property IsAnyChildAnalyzed() As Boolean
        Get
            Const FUNC_NAME As String = "IsAnyChildAnalyzed"
            Dim sNativeStackTrace As String = String.Empty
            Try
                ' Walks the whole subtree depth-first and returns at the first analyzed
                ' descendant; a list without children gives False. Or is not short-circuiting, so
                ' a child's own subtree is walked even when the child itself is analyzed.
                For Each oList As CSymbolList In Lists
                    If oList.IsAnalyzed Or oList.IsAnyChildAnalyzed Then Return True
                Next
                Return False
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
    End Property

    Property IsAlwaysAnalyzed() As Boolean
        Get
            Const FUNC_NAME As String = "IsAlwaysAnalyzed"
            Dim sNativeStackTrace As String = String.Empty
            Try
                Return mbIsAlwaysAnalyzed
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
        Set(newValue As Boolean)
            mbIsAlwaysAnalyzed = newValue
            ' The field is stored before IsAnalyzed is assigned so that the IsAnalyzed setter
            ' already sees the flag; clearing the flag leaves IsAnalyzed at whatever value it had.
            If mbIsAlwaysAnalyzed Then IsAnalyzed = True
        End Set
    End Property

    Property IsQueryBased() As Boolean
        Get
            Const FUNC_NAME As String = "IsQueryBased"
            Dim sNativeStackTrace As String = String.Empty
            Try
                Return mbIsQueryBased
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
        Set(newValue As Boolean)
            mbIsQueryBased = newValue
        End Set
    End Property

    Property BasedOn() As String
        Get
            Const FUNC_NAME As String = "BasedOn"
            Dim sNativeStackTrace As String = String.Empty
            Try
                Return mcBasedOn
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
        Set(newValue As String)
            ' Only the first character is kept, e.g. "Mx" is stored as "M"; an empty string has no
            ' first character, so the indexing throws, and this setter has no Try of its own.
            mcBasedOn = newValue.ToCharArray()(0)
        End Set
    End Property

    ReadOnly Property IsUserList() As Boolean
        Get
            Const FUNC_NAME As String = "IsUserList"
            Dim sNativeStackTrace As String = String.Empty
            Try
                ' User lists are those whose ListID parses to a negative Int32 and that are not
                ' custom groups, static or enuOmniVest lists; e.g. a custom list with ID "-7"
                ' qualifies and one with "7" does not. AndAlso short-circuits, so the ID is
                ' converted only for the remaining types.
                Return Not (IsCustomGroup OrElse IsStatic OrElse IsOmniVest) AndAlso Convert.ToInt32(ListID) < 0

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
    End Property

    ReadOnly Property IsOmniScan() As Boolean
        Get
            Const FUNC_NAME As String = "IsOmniScan"
            Dim sNativeStackTrace As String = String.Empty
            Try
                ' Every type except static, custom-group, pair-trader and enuOmniVest lists counts
                ' here, which includes system, custom and industry-group lists.
                Return Not (IsStatic OrElse IsCustomGroup OrElse IsPairTrader OrElse IsOmniVest)

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
    End Property

    ReadOnly Property IsStatic() As Boolean
        Get
            Const FUNC_NAME As String = "IsStatic"
            Dim sNativeStackTrace As String = String.Empty
            Try
                Return ListType = enuListType.enuStaticSymbolList

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
    End Property

    ReadOnly Property IsCustomGroup() As Boolean
        Get
            Const FUNC_NAME As String = "IsCustomGroup"
            Dim sNativeStackTrace As String = String.Empty
            Try
                Return ListType = enuListType.enuCustomGroup

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
    End Property

    ReadOnly Property IsPairTrader() As Boolean
        Get
            Const FUNC_NAME As String = "IsPairTrader"
            Dim sNativeStackTrace As String = String.Empty
            Try
                Return ListType = enuListType.enuPairTrader

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
    End Property

    ReadOnly Property IsOmniVest() As Boolean
        Get
            Const FUNC_NAME As String = "IsOmniVest"
            Dim sNativeStackTrace As String = String.Empty
            Try
                Return ListType = enuListType.enuOmniVest

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
    End Property

    ReadOnly Property IsIndustryGroup() As Boolean
        Get
            Const FUNC_NAME As String = "IsIndustryGroup"
            Dim sNativeStackTrace As String = String.Empty
            Try

                Dim igId As Integer = 0

                ' Anything empty, non-numeric, zero or negative yields False; e.g. "15" gives True
                ' while "0" or "abc" give False. The IsNumeric test keeps CInt from being handed
                ' text it cannot convert.
                If FolderLookupID.Length > 0 AndAlso IsNumeric(FolderLookupID) Then igId = CInt(FolderLookupID)

                Return igId > 0
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
    End Property

    Property Template() As String
        Get
            Const FUNC_NAME As String = "Template"
            Dim sNativeStackTrace As String = String.Empty
            Try
                Return msTemplate
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
        Set(newValue As String)
            msTemplate = newValue
        End Set
    End Property

    Property ListType() As enuListType
        Get
            Const FUNC_NAME As String = "ListType"
            Dim sNativeStackTrace As String = String.Empty
            Try
                Return mnListType
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
        Set(newValue As enuListType)
            mnListType = newValue
        End Set
    End Property

    ReadOnly Property HasChildren() As Boolean
        Get
            Const FUNC_NAME As String = "HasChildren"
            Dim sNativeStackTrace As String = String.Empty
            Try
                ' Counts only child lists from Lists; start lists are kept apart and never make a
                ' list a parent.
                Return Lists.Count > 0
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)
            End Try

        End Get
    End Property

    ReadOnly Property HasMySymbolsStartLists() As Boolean
        Get
            Const FUNC_NAME As String = "HasMySymbolsStartLists"
            Dim sNativeStackTrace As String = String.Empty
            Try
                For Each list As CSymbolList In StartLists
                    ' True as soon as one start list is neither a custom nor a system list, such
                    ' as a static list or custom group; an empty StartLists collection gives
                    ' False.
                    If list.ListType <> enuListType.enuCustomList AndAlso list.ListType <> enuListType.enuSystemList Then Return True
                Next
                Return False
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)
            End Try
        End Get
    End Property

    Property Count() As Integer
        Get
            Const FUNC_NAME As String = "Count"
            Dim sNativeStackTrace As String = String.Empty
            Try
                Return mnPassedCount
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
        Set(newValue As Integer)
            mnPassedCount = newValue
        End Set
    End Property

    Property Periodicity() As enuPeriodicity
        Get
            Const FUNC_NAME As String = "Periodicity"
            Dim sNativeStackTrace As String = String.Empty
            Try
                Return mnPeriodicity
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
        Set(newValue As enuPeriodicity)
            mnPeriodicity = newValue
        End Set
    End Property

    Property Compression() As Integer
        Get
            Const FUNC_NAME As String = "Compression"
            Dim sNativeStackTrace As String = String.Empty
            Try
                Return mnCompression
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
        Set(newValue As Integer)
            mnCompression = newValue
        End Set
    End Property

    Property CountText() As String
        Get
            Const FUNC_NAME As String = "CountText"
            Dim sNativeStackTrace As String = String.Empty
            Try
                ' The "#,##0" format uses the current culture's group separator, e.g. 1234567
                ' shows as "1,234,567" under an English culture, and 0 shows as "0" rather than an
                ' empty string.
                Return String.Format("{0:#,##0}", mnPassedCount)
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
        Set(newValue As String)
            ' Non-numeric text is ignored and leaves the count unchanged, so the setter never
            ' throws on bad input.
            If IsNumeric(newValue) Then mnPassedCount = CInt(newValue)
        End Set
    End Property

    Property LastEdited() As DateTime
        Get
            Const FUNC_NAME As String = "LastEdited"
            Dim sNativeStackTrace As String = String.Empty
            Try
                ' An unset value, whose date is Date.MinValue, is replaced by Now and kept, so the
                ' first read stamps the value and reading the property can change state.
                If mdLastEdited.Date = Date.MinValue Then mdLastEdited = Now
                Return mdLastEdited
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
        Set(newValue As DateTime)
            mdLastEdited = newValue
        End Set
    End Property

    Property LastCalculated() As DateTime
        Get
            Const FUNC_NAME As String = "LastCalculated"
            Dim sNativeStackTrace As String = String.Empty
            Try
                ' Same lazy stamping as LastEdited, except that the whole value is compared rather
                ' than only its date part.
                If mdLastCalculated = Date.MinValue Then mdLastCalculated = Now
                Return mdLastCalculated
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
        Set(newValue As DateTime)
            mdLastCalculated = newValue
        End Set
    End Property

    ''' <summary>
    ''' Determines if there are any technical formulas or computed quotes criteria rules.
    ''' </summary>
    ''' <remarks>
    ''' Either and OR relationship can be used between the criteria rules which force a switch
    ''' to yet another method of evaluation.  Many criteria rules are string in nature and are
    ''' defined by a matrix where there are three fields [fundamental field | operator | value].
    ''' This class is used to determine if the database SQL query can be used or if a text parse
    ''' evaluation is required.  Performance hits are further incurred if the list is based on
    ''' a prior OmniScan list forcing a triple evaluate to assure the rules are evaluated only on
    ''' the symbols of the prior list.  The first step in evaluation is to determine if the list
    ''' is based on a prior list and to gather the criteria rules from the prior list as well.
    ''' </remarks>
    ReadOnly Property ContainsTechnicalFormulas() As Boolean
        Get
            Const FUNC_NAME As String = "ContainsTechnicalFormula"
            Dim sNativeStackTrace As String = String.Empty
            Try
                ' Any technical formula or quote-based fundamental range (see IsQuoteBasedRule)
                ' makes Evaluate take its per-symbol path instead of pure SQL; only the criteria
                ' rules are checked here, never the sort criteria.
                For Each rule As CCriteriaRule In CriteriaRules
                    If rule.CriteriaRuleType = enuCriteriaRuleType.enuTechnicalFormula OrElse IsQuoteBasedRule(rule) Then Return True
                Next
                Return False

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get
    End Property

#End Region

#Region "Other subs/functions"

    Public Shared Function BuildListShortName(ByVal nId As Integer) As String

        Const FUNC_NAME As String = "BuildListShortName"
        Dim sNativeStackTrace As String = String.Empty
        Try
            ' For example -5 gives "LIST_U5" and 12 gives "LIST_12", matching ListShortName for
            ' the same ID; Math.Abs of Integer.MinValue throws OverflowException.
            If nId < 0 Then
                Return "LIST_U" & Math.Abs(nId).ToString
            Else
                Return "LIST_" & nId.ToString
            End If
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                           "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

        End Try
    End Function

    Function IsValidListName(ByVal sNewValue As String) As Boolean
        Const FUNC_NAME As String = "IsValidListName"
        Dim sNativeStackTrace As String = String.Empty
        Try
            ' The only requirement is a non-empty name; both the ListName and VTGroupName setters
            ' rely on it.
            Return sNewValue.Length > 0
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                           "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

        End Try
    End Function

    Function AddList(ByVal oSymbolList As CSymbolList) As CSymbolList
        Const FUNC_NAME As String = "AddList"
        Dim sNativeStackTrace As String = String.Empty
        Try

            ' Adds the child to Lists, created on first use, and returns the same object so a
            ' caller can chain on it; CopyTo uses this to attach copied children.
            Lists.AddList(oSymbolList)
            AddList = oSymbolList

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                           "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

        End Try
    End Function

    Public Sub AddStartList(ByVal sListID As String, ByVal sListName As String, ByVal sProfile As String)
        Const FUNC_NAME As String = "AddStartList"
        Dim sNativeStackTrace As String = String.Empty
        Try
            ' Records only the ID, name and profile with no duplicate check, so calling twice for
            ' the same list adds two entries.
            maoStartListsInfo.Add(New CStartListInfo(sListID, sListName, sProfile))
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' If the list is a start list and is not contained return true
    ''' </summary>
    ''' <param name="oSymbolList"></param>
    ''' <returns>true if added, false if it already existed</returns>
    Function AddStartList(ByVal oSymbolList As CSymbolList) As Boolean
        Const FUNC_NAME As String = "AddStartList"
        Dim sNativeStackTrace As String = String.Empty
        Try
            ' Calling StartLists first also creates moStartLists, which the next line uses
            ' directly; False is returned when Contains reports the list already present, and
            ' nothing is added.
            If StartLists.Contains(oSymbolList) Then Return False
            moStartLists.AddList(oSymbolList)
            Return True
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                           "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)
        End Try
    End Function

    Function DeleteStartList(ByVal oSymbolList As CSymbolList) As Boolean
        Const FUNC_NAME As String = "DeleteStartList"
        Dim sNativeStackTrace As String = String.Empty
        Try
            ' Returns True whether or not the list was present; only an exception the filter
            ' accepts leads to the default False.
            StartLists.Remove(oSymbolList)
            Return True
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                           "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)
        End Try
    End Function

    Function AddStaticSymbol(ByVal sStaticSymbol As String) As Boolean
        Const FUNC_NAME As String = "AddStaticSymbol"
        Dim sNativeStackTrace As String = String.Empty
        Try

            ' A duplicate returns False and leaves the set unchanged, so CopyTo can add symbols
            ' without checking first.
            If moStaticSymbols.Contains(sStaticSymbol) Then Return False
            moStaticSymbols.Add(sStaticSymbol)
            Return True

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                           "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

        End Try
    End Function

    Function DeleteStaticSymbol(ByVal sStaticSymbol As String) As Boolean
        Const FUNC_NAME As String = "DeleteStaticSymbol"
        Dim sNativeStackTrace As String = String.Empty
        Try
            ' Returns False when the symbol is absent, True after removing it.
            If Not moStaticSymbols.Contains(sStaticSymbol) Then Return False
            moStaticSymbols.Remove(sStaticSymbol)
            Return True
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                           "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

        End Try
    End Function

    Function GetNumOfSymbols(ByRef nNumSymbols As Integer) As Boolean
        Const FUNC_NAME As String = "GetNumOfSymbols"
        Dim sNativeStackTrace As String = String.Empty

        Try
            ' Counts security rows matching SQLText, which includes the ScanSortValues filter when
            ' sort criteria exist, so the count reflects the sorted subset; True only for a
            ' positive count.
            goDBCD.GetNumSymbolSQL(enuSymbolType.enuSecurity, SQLText, True, nNumSymbols)
            Return nNumSymbols > 0
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                           "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)
        End Try
    End Function

    Function GetSymbols(ByRef atSymbols() As TypeSymbol, ByRef nNumSymbols As Integer,
                        ByVal bTopMembersOnly As Boolean) As Boolean
        Const FUNC_NAME As String = "GetSymbols"
        Dim sNativeStackTrace As String = String.Empty

        Try

            ' Three sources: static lists read their custom-group file, enuOmniVest lists ask
            ' goOmniVestManager, and every other type runs a database query. For the query,
            ' bTopMembersOnly chooses SQLText, limited to symbols with sort values, over the
            ' unfiltered SQLTextBasic.
            If IsStatic OrElse IsOmniVest Then

                If IsStatic Then
                    Dim oCustGroup As CCustomGroup
                    Dim oMngr As New CCustomGroupManager
                    Dim aoSymbols() As CNSSymbol
                    Dim nNumSymbolsInGroup As Integer

                    ' The group file sits in the My Symbols folder under AppPath and is named from
                    ' the list name through CFileDatabase.SymbolToFile, so renaming a list changes
                    ' which file is read.
                    oMngr.Initialize(AppPath & "\My Symbols\" & CFileDatabase.SymbolToFile(msListName))

                    ' Starts with 101 slots (upper bound 100) and grows by 100 whenever full; e.g.
                    ' the 102nd symbol finds nNumSymbols = 101 equal to Length and raises the
                    ' upper bound to 201.
                    ReDim atSymbols(100)
                    nNumSymbols = 0

                    For Each oCustGroup In oMngr.Groups.Values
                        nNumSymbolsInGroup = oCustGroup.GetSymbols(aoSymbols)

                        Dim i As Integer
                        For i = 0 To nNumSymbolsInGroup - 1
                            If nNumSymbols >= atSymbols.Length Then ReDim Preserve atSymbols(nNumSymbols + 100)

                            atSymbols(nNumSymbols).sSymbol = aoSymbols(i).Symbol
                            atSymbols(nNumSymbols).sCountry = aoSymbols(i).Country
                            atSymbols(nNumSymbols).sExchange = aoSymbols(i).Exchange
                            atSymbols(nNumSymbols).nType = aoSymbols(i).SymbolType
                            ' Each symbol carries the name of the group it came from in sSubGroup;
                            ' UpdateSymbols rebuilds groups from that field and
                            ' GetSymbolsMinMaxGroup counts by it.
                            atSymbols(nNumSymbols).sSubGroup = oCustGroup.Name
                            nNumSymbols = nNumSymbols + 1
                        Next
                    Next

                    ' Trims the array to the exact count; with no symbols the upper bound becomes
                    ' -1, a zero-length array, and the function returns False.
                    If nNumSymbols <> atSymbols.Length Then ReDim Preserve atSymbols(nNumSymbols - 1)
                    Return nNumSymbols > 0
                ElseIf IsOmniVest Then
                    Dim nNumSymbolsInGroup As Integer
                    Dim atTSymbols() As tSymbol

                    ' This branch does not trim the array at the end, so slots beyond nNumSymbols
                    ' may remain; callers must use nNumSymbols rather than the array's length.
                    ReDim atSymbols(100)
                    nNumSymbols = 0

                    ' The integer passed is whatever follows the first three characters of ListID,
                    ' e.g. "xyz17" passes 17; a remainder that is not an integer makes
                    ' Integer.Parse throw.
                    nNumSymbolsInGroup = goOmniVestManager.GetClosingOrdersSymbols(Integer.Parse(ListID.Substring(3)), atTSymbols,
                                                                              Nothing, Nothing, Nothing)
                    Dim i As Integer
                    For i = 0 To nNumSymbolsInGroup - 1
                        If nNumSymbols >= atSymbols.Length Then ReDim Preserve atSymbols(nNumSymbols + 100)

                        atSymbols(nNumSymbols).sSymbol = atTSymbols(i).sSymbol
                        atSymbols(nNumSymbols).sCountry = atTSymbols(i).sCountry
                        atSymbols(nNumSymbols).sExchange = atTSymbols(i).sExchange
                        atSymbols(nNumSymbols).nType = atTSymbols(i).nSymbolType
                        ' The three sources are appended one after another without removing
                        ' duplicates, so one symbol can appear once per source, each copy tagged
                        ' with its source in sSubGroup.
                        atSymbols(nNumSymbols).sSubGroup = "Closing Orders"
                        nNumSymbols = nNumSymbols + 1
                    Next

                    nNumSymbolsInGroup = goOmniVestManager.GetOpeningOrdersSymbols(Integer.Parse(ListID.Substring(3)), atTSymbols,
                                                                              Nothing, Nothing, Nothing)

                    For i = 0 To nNumSymbolsInGroup - 1
                        If nNumSymbols >= atSymbols.Length Then ReDim Preserve atSymbols(nNumSymbols + 100)

                        atSymbols(nNumSymbols).sSymbol = atTSymbols(i).sSymbol
                        atSymbols(nNumSymbols).sCountry = atTSymbols(i).sCountry
                        atSymbols(nNumSymbols).sExchange = atTSymbols(i).sExchange
                        atSymbols(nNumSymbols).nType = atTSymbols(i).nSymbolType
                        atSymbols(nNumSymbols).sSubGroup = "Opening Orders"
                        nNumSymbols = nNumSymbols + 1
                    Next

                    nNumSymbolsInGroup = goOmniVestManager.GetOpenPositionsSymbols(Integer.Parse(ListID.Substring(3)), atTSymbols,
                                                                              Nothing, Nothing, Nothing)

                    For i = 0 To nNumSymbolsInGroup - 1
                        If nNumSymbols >= atSymbols.Length Then ReDim Preserve atSymbols(nNumSymbols + 100)

                        atSymbols(nNumSymbols).sSymbol = atTSymbols(i).sSymbol
                        atSymbols(nNumSymbols).sCountry = atTSymbols(i).sCountry
                        atSymbols(nNumSymbols).sExchange = atTSymbols(i).sExchange
                        atSymbols(nNumSymbols).nType = atTSymbols(i).nSymbolType
                        atSymbols(nNumSymbols).sSubGroup = "Open Positions"
                        nNumSymbols = nNumSymbols + 1
                    Next

                    Return nNumSymbols > 0
                End If
            Else
                ' For all remaining list types the database does the filtering, filling atSymbols
                ' and nNumSymbols through goDBCD; the result is True only for a positive count.
                goDBCD.GetSymbolListSQL(GlobalCountry, enuSymbolType.enuSecurity,
                       If(bTopMembersOnly, SQLText, SQLTextBasic), True, atSymbols, nNumSymbols)
                Return nNumSymbols > 0
            End If
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                           "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

        End Try
    End Function

    Function GetSymbolsUsedInVb60(ByRef atTSymbols() As tSymbol, ByRef nNumSymbols As Integer) As Boolean
        Const FUNC_NAME As String = "GetSymbolsUsedInVb60"
        Dim sNativeStackTrace As String = String.Empty

        Try

            ' Same static and enuOmniVest handling as GetSymbols but filling tSymbol records;
            ' other lists get a sorted query instead of the plain filter.
            If IsStatic Then
                Dim oCustGroup As CCustomGroup
                Dim oMngr As New CCustomGroupManager
                Dim aoSymbols() As CNSSymbol
                Dim nNumSymbolsInGroup As Integer

                oMngr.Initialize(AppPath & "\My Symbols\" & CFileDatabase.SymbolToFile(msListName))
                ReDim atTSymbols(100)
                nNumSymbols = 0


                For Each oCustGroup In oMngr.Groups.Values
                    nNumSymbolsInGroup = oCustGroup.GetSymbols(aoSymbols)

                    Dim i As Integer
                    For i = 0 To nNumSymbolsInGroup - 1
                        If nNumSymbols >= atTSymbols.Length Then ReDim Preserve atTSymbols(nNumSymbols + 100)

                        atTSymbols(nNumSymbols).sSymbol = aoSymbols(i).Symbol
                        atTSymbols(nNumSymbols).sCountry = aoSymbols(i).Country
                        atTSymbols(nNumSymbols).sExchange = aoSymbols(i).Exchange
                        atTSymbols(nNumSymbols).nSymbolType = aoSymbols(i).SymbolType
                        atTSymbols(nNumSymbols).sSubGroup = oCustGroup.Name
                        nNumSymbols = nNumSymbols + 1
                    Next
                Next

                ' Trims to the exact count; zero symbols leave a zero-length array.
                If nNumSymbols <> atTSymbols.Length Then ReDim Preserve atTSymbols(nNumSymbols - 1)
                Return nNumSymbols > 0
            ElseIf IsOmniVest Then

                Dim nNumSymbolsInGroup As Integer
                Dim atTSymbolsFromOmniVest() As tSymbol
                Dim abIsSymbolOpen() As Boolean

                ' As in GetSymbols, this branch allocates the array and resets the count itself
                ' before appending the three sources.
                ReDim atTSymbols(100)
                ' The array is filled from the closing orders, then the opening orders, then the
                ' open positions, in that order.
                nNumSymbols = 0

                nNumSymbolsInGroup = goOmniVestManager.GetClosingOrdersSymbols(Integer.Parse(ListID.Substring(3)), atTSymbolsFromOmniVest,
                                                                          Nothing, abIsSymbolOpen, Nothing)

                Dim i As Integer
                For i = 0 To nNumSymbolsInGroup - 1
                    If nNumSymbols >= atTSymbols.Length Then ReDim Preserve atTSymbols(nNumSymbols + 100)

                    atTSymbols(nNumSymbols).sSymbol = atTSymbolsFromOmniVest(i).sSymbol
                    atTSymbols(nNumSymbols).sCountry = atTSymbolsFromOmniVest(i).sCountry
                    atTSymbols(nNumSymbols).sExchange = atTSymbolsFromOmniVest(i).sExchange
                    atTSymbols(nNumSymbols).nSymbolType = atTSymbolsFromOmniVest(i).nSymbolType
                    atTSymbols(nNumSymbols).sSubGroup = "Closing Orders"
                    nNumSymbols = nNumSymbols + 1
                Next

                nNumSymbolsInGroup = goOmniVestManager.GetOpeningOrdersSymbols(Integer.Parse(ListID.Substring(3)), atTSymbolsFromOmniVest,
                                                                          Nothing, abIsSymbolOpen, Nothing)

                For i = 0 To nNumSymbolsInGroup - 1
                    If nNumSymbols >= atTSymbols.Length Then ReDim Preserve atTSymbols(nNumSymbols + 100)

                    atTSymbols(nNumSymbols).sSymbol = atTSymbolsFromOmniVest(i).sSymbol
                    atTSymbols(nNumSymbols).sCountry = atTSymbolsFromOmniVest(i).sCountry
                    atTSymbols(nNumSymbols).sExchange = atTSymbolsFromOmniVest(i).sExchange
                    atTSymbols(nNumSymbols).nSymbolType = atTSymbolsFromOmniVest(i).nSymbolType
                    atTSymbols(nNumSymbols).sSubGroup = "Opening Orders"
                    nNumSymbols = nNumSymbols + 1
                Next

                nNumSymbolsInGroup = goOmniVestManager.GetOpenPositionsSymbols(Integer.Parse(ListID.Substring(3)), atTSymbolsFromOmniVest,
                                                                          Nothing, abIsSymbolOpen, Nothing)

                For i = 0 To nNumSymbolsInGroup - 1
                    If nNumSymbols >= atTSymbols.Length Then ReDim Preserve atTSymbols(nNumSymbols + 100)

                    atTSymbols(nNumSymbols).sSymbol = atTSymbolsFromOmniVest(i).sSymbol
                    atTSymbols(nNumSymbols).sCountry = atTSymbolsFromOmniVest(i).sCountry
                    atTSymbols(nNumSymbols).sExchange = atTSymbolsFromOmniVest(i).sExchange
                    atTSymbols(nNumSymbols).nSymbolType = atTSymbolsFromOmniVest(i).nSymbolType
                    atTSymbols(nNumSymbols).sSubGroup = "Open Positions"
                    nNumSymbols = nNumSymbols + 1
                Next

                Return nNumSymbols > 0
            Else
                Dim atSymbols() As TypeSymbol
                Dim sSQL As String

                ' A fundamental-field sort criteria sorts on its own column of Symbols; any other
                ' case sorts on the values CalcSortCriteriaValues stored in ScanSortValues, and
                ' where this list has no such rows the LEFT JOIN leaves Value NULL.
                If SortCriteria IsNot Nothing AndAlso SortCriteria.CriteriaRuleType = enuCriteriaRuleType.enuFundamentalField Then
                    ' Rows are ordered by industry group name, then by the value in SortOrder's
                    ' direction, then by symbol, so with "DESC" the highest value of each group
                    ' comes first; RuleText is selected as the Value column and FieldShortName is
                    ' the sort column.
                    sSQL = String.Format("SELECT [Symbols].[Symbol] AS [Symbol], [Symbols].[Name] AS [Name], [Symbols].[Country] AS [Country], " &
                                            "[Symbols].[Exchange] AS [Exchange], [Symbols].[Type] AS [Type], " &
                                            "[IndustryGroups].[GroupName] AS [GroupName], [Symbols].[{0}] AS [Value], " &
                                            "Classification, OmniDataClass, MGSECT, MG_IG2, MG_IG3 " &
                                            "FROM ([Symbols] LEFT JOIN [IndustryGroups] ON [Symbols].[MG_IG3] = [IndustryGroups].[GroupId]) " &
                                            "WHERE ({1}) ORDER BY [GroupName] ASC, [Symbols].[{2}] {3}, [Symbols].[Symbol] ASC",
                            SortCriteria.RuleText, SQLTextActive, SortCriteria.FieldShortName, SortOrder)
                Else
                    ' The LEFT JOIN keeps symbols that have no sort value for this list instead of
                    ' dropping them as an inner join would.
                    sSQL = String.Format("SELECT [Symbols].[Symbol] AS [Symbol], [Symbols].[Name] AS [Name], [Symbols].[Country] AS [Country], " &
                    "[Symbols].[Exchange] AS [Exchange], [Symbols].[Type] AS [Type], " &
                    "[IndustryGroups].[GroupName] AS [GroupName], [ScanSortValues].[Value] AS [Value], " &
                    "Classification, OmniDataClass, MGSECT, MG_IG2, MG_IG3 " &
                  "FROM ([Symbols] LEFT JOIN [IndustryGroups] ON [Symbols].[MG_IG3] = [IndustryGroups].[GroupId]) " &
                      "LEFT JOIN [ScanSortValues] ON ([Symbols].[Symbol] = [ScanSortValues].[Symbol] " &
                        "AND [ScanSortValues].[ListId] = {0}) " &
                    "WHERE ({1}) ORDER BY [GroupName] ASC, [Value] {2}, [Symbols].[Symbol] ASC",
                    ListID, SQLTextActive, SortOrder)
                End If

                ' The rows come back as TypeSymbol records and are copied field by field into the
                ' caller's tSymbol array, one entry per returned row.
                goDBCD.GetSymbolListFullSQL(GlobalCountry, enuSymbolType.enuSecurity, sSQL, atSymbols, nNumSymbols)
                ' Sized from the returned array's length, not from nNumSymbols.
                ReDim atTSymbols(atSymbols.Length - 1)

                Dim i As Integer

                For i = 0 To atSymbols.Length - 1
                    atTSymbols(i).nSymbolType = atSymbols(i).nType
                    atTSymbols(i).sCountry = atSymbols(i).sCountry
                    atTSymbols(i).sExchange = atSymbols(i).sExchange
                    atTSymbols(i).sGroup = atSymbols(i).sGroup
                    atTSymbols(i).sName = atSymbols(i).sName
                    atTSymbols(i).sSector = atSymbols(i).sSector
                    atTSymbols(i).sSubGroup = atSymbols(i).sSubGroup
                    atTSymbols(i).sSymbol = atSymbols(i).sSymbol
                Next

                Return nNumSymbols > 0
            End If
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                           "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

        End Try
    End Function

    Function GetSymbolsMinMaxGroup(ByRef atSymbols() As tSymbol, ByRef nNumSymbols As Integer,
                                   ByVal nMinGroup As Integer, ByVal nMaxGroup As Integer) As Boolean
        Const FUNC_NAME As String = "GetSymbolsMinMaxGroup"
        Dim sNativeStackTrace As String = String.Empty

        Try
            Dim nCount As Integer
            ' Filters the list's symbols by how many fall in each sSubGroup: at most nMaxGroup per
            ' group are kept, in input order, and whole groups with fewer than nMinGroup members
            ' are dropped. Zero or less disables either limit, and when both are zero the
            ' unfiltered list is returned.
            If Not GetSymbolsUsedInVb60(atSymbols, nNumSymbols) Then Return False

            If nMinGroup = 0 AndAlso nMaxGroup = 0 Then Return True

            Dim dictCount As New Dictionary(Of String, Integer)(100)
            Dim atfilteredSymbols() As tSymbol
            ' Gives one slot more than nNumSymbols; only the first nIndex entries are used.
            ReDim atfilteredSymbols(nNumSymbols)
            Dim nIndex As Integer

            For i As Integer = 0 To nNumSymbols - 1
                ' The dictionary counts every symbol of a group, including those past nMaxGroup,
                ' so the minimum test later sees the group's full size; Remove followed by Add is
                ' how the count is updated.
                If dictCount.ContainsKey(atSymbols(i).sSubGroup) Then
                    nCount = dictCount(atSymbols(i).sSubGroup)
                    dictCount.Remove(atSymbols(i).sSubGroup)
                Else
                    nCount = 0
                End If
                nCount += 1
                ' Or evaluates both sides; either a disabled maximum or a count still within it
                ' keeps the symbol.
                If nMaxGroup <= 0 Or nCount <= nMaxGroup Then
                    atfilteredSymbols(nIndex) = atSymbols(i)
                    nIndex += 1
                End If
                dictCount.Add(atSymbols(i).sSubGroup, nCount)
            Next

            nNumSymbols = 0
            ' Second pass compacts survivors back into atSymbols. Worked case: subgroups A, A, A,
            ' B with max 2 and min 2 keep A, A, B after the first pass with counts A=3 and B=1,
            ' then drop B, leaving A, A and nNumSymbols 2. The array keeps its old length, so
            ' entries past nNumSymbols are leftovers.
            For i As Integer = 0 To nIndex - 1
                nCount = dictCount(atfilteredSymbols(i).sSubGroup)
                If nMinGroup <= 0 Or nCount >= nMinGroup Then
                    atSymbols(nNumSymbols) = atfilteredSymbols(i)
                    nNumSymbols += 1
                End If
            Next

            Return nNumSymbols > 0

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                           "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)
        End Try
    End Function

    Function GetDBFieldsUsed(ByRef asFields() As String) As Integer
        Const FUNC_NAME As String = "GetDBFieldsUsed"
        Dim sNativeStackTrace As String = String.Empty
        Try

            Dim i As Integer
            Dim nIndex As Integer

            ' Collects the field of each rule that is neither blank nor a technical formula,
            ' skipping rules without a field name, plus the list's own column when it is not
            ' query-based; duplicates are kept. E.g. rules on PE and EPS in a non-query list with
            ' ID 12 give {PE, EPS, LIST_12} and return 3.
            For i = 0 To CriteriaRules.Count - 1
                Dim rule As CCriteriaRule = CriteriaRules(i)

                If rule.CriteriaRuleType <> enuCriteriaRuleType.enuBlank AndAlso
                    rule.CriteriaRuleType <> enuCriteriaRuleType.enuTechnicalFormula Then

                    Dim sFieldName As String = rule.FieldShortName

                    If sFieldName.Length <> 0 Then
                        ' Grows the ByRef array by one slot at a time, filling it from index 0; if
                        ' nothing qualifies the caller's array is left untouched and 0 is
                        ' returned.
                        ReDim Preserve asFields(nIndex)
                        asFields(nIndex) = sFieldName
                        nIndex += 1
                    End If
                End If
            Next

            If Not IsQueryBased Then
                ReDim Preserve asFields(nIndex)
                ' Lists that are not query-based keep their membership in this column, which
                ' Evaluate sets, so they depend on it as well.
                asFields(nIndex) = ListShortName
                nIndex += 1
            End If

            GetDBFieldsUsed = nIndex

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                           "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

        End Try
    End Function

    Function Compile(ByRef sErrors As String) As Boolean
        Const FUNC_NAME As String = "Compile"
        Dim sNativeStackTrace As String = String.Empty
        Try
            ' Passes -1 as the rule index, so ReformatErrors keeps only lines that refer to the
            ' sort formula, and the two failure flags go to throwaway locals.
            Return Compile(sErrors, -1, False, False)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                           "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

        End Try
    End Function

    Function Compile(ByRef sErrors As String, nCurrentRuleIndex As Integer, ByRef bCurrentRuleFailed As Boolean,
                      ByRef bSortRuleFailed As Boolean) As Boolean
        Const FUNC_NAME As String = "Compile"
        Dim sNativeStackTrace As String = String.Empty
        Try
            Dim bValid = True
            Dim bTechFormula As Boolean = False

            ' sErrors is cleared first so text left by the caller is not mistaken for errors;
            ' ParseScript and goTechnicalScans.Compile then receive it by reference.
            sErrors = ""

            'Delete the old formulas associated with this list
            goTechnicalScans.DeleteList(Me)

            ' Rule i is saved as the formula <ListFileName>_<i+1>, e.g. the first rule of a list
            ' whose file name is Foo becomes Foo_1; Evaluate builds the same names to load the
            ' compiled formulas and ReformatErrors matches them in error text, so the numbering
            ' must stay one-based and in collection order.
            For i As Integer = 0 To CriteriaRules.Count - 1
                Dim oRule As CCriteriaRule = CriteriaRules(i)
                Dim sRuleText As String
                If oRule.CriteriaRuleType = enuCriteriaRuleType.enuTechnicalFormula OrElse
                    IsQuoteBasedRule(oRule) Then
                    ' The first technical or quote-based rule triggers
                    ' DeleteAllTechnicalFormulaLists once per compile; bTechFormula also decides
                    ' whether the VBA file is compiled at the end.
                    If Not bTechFormula Then
                        goTechnicalScans.DeleteAllTechnicalFormulaLists()
                        bTechFormula = True
                    End If

                    If oRule.CriteriaRuleType = enuCriteriaRuleType.enuTechnicalFormula Then
                        sRuleText = oRule.RuleText
                    Else
                        ' Quote-based ranges are turned into formula text such as "CLOSE >= 10 And
                        ' CLOSE <= 20" by BuildQuoteRuleFormula so they run in the technical
                        ' engine like any other formula.
                        sRuleText = BuildQuoteRuleFormula(oRule)
                    End If

                    'This appends the new functions to the VBA file and creates the vba file if necessary
                    goTechnicalScans.SaveFormulaToVBAPath(ListFileName, True, ListFileName & "_" & (i + 1).ToString, sRuleText)
                Else
                    ' All other rule types go to the fundamental parser, which reports problems
                    ' through sErrors.
                    If Not goFundamentalScans.ParseScript(oRule, sErrors) Then bValid = False
                End If
            Next

            ' The sort rule is handled like a criteria rule but saved under the fixed name
            ' <ListFileName>_Sort_1, the name CalcSortCriteriaValues loads.
            If moSortCriteria IsNot Nothing Then

                'Include the sort criteria in the check sum
                Dim oRule As CCriteriaRule = moSortCriteria
                If oRule.CriteriaRuleType = enuCriteriaRuleType.enuTechnicalFormula OrElse
                    IsQuoteBasedRule(oRule) Then

                    ' A blank sort formula is not saved, so no _Sort_1 formula exists for it.
                    If oRule.RuleText.Trim <> String.Empty Then

                        'Create technical formula only if this is a technical score
                        If Not bTechFormula Then
                            goTechnicalScans.DeleteAllTechnicalFormulaLists()
                            bTechFormula = True
                        End If

                        'This appends the new functions to the VBA file and creates the vba file if necessary
                        Dim sRuleText As String = oRule.RuleText
                        goTechnicalScans.SaveFormulaToVBAPath(ListFileName, False, ListFileName & "_Sort_1", sRuleText)
                    End If

                Else

                    If Not goFundamentalScans.ParseScript(oRule, sErrors) Then bValid = False

                End If

            End If

            ' Only a list with at least one saved formula has its VBA file compiled.
            If bTechFormula Then
                'Compile the list vba file only if there are technical formulas
                goTechnicalScans.Compile(ListFileName(), sErrors)
            End If

            'Fix up the error strings to eliminate extraneous parsing text
            If sErrors.Length > 0 Then
                ' A negative rule index means the sort rule is being edited, so ReformatErrors'
                ' result goes to bSortRuleFailed; otherwise it tells whether the rule at
                ' nCurrentRuleIndex failed.
                If nCurrentRuleIndex < 0 Then
                    bSortRuleFailed = ReformatErrors(sErrors, nCurrentRuleIndex)
                Else
                    bCurrentRuleFailed = ReformatErrors(sErrors, nCurrentRuleIndex)
                End If
            End If

            ' Success means no error text remains after reformatting; ReformatErrors clears any
            ' text that does not mention this list's file name.
            Return sErrors Is Nothing OrElse sErrors.Length = 0

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                           "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

        End Try
    End Function

    ''' <summary>
    ''' For static lists only, adds each symbol to its sub group (new or existing)
    ''' Note: The symbols will only include the static symbols
    ''' </summary>
    ''' <param name="atSymbols"></param>
    ''' <param name="nNumSymbols"></param>
    Sub UpdateSymbols(ByRef atSymbols() As tSymbol, ByVal nNumSymbols As Integer)
        Const FUNC_NAME As String = "UpdateSymbols"
        Dim sNativeStackTrace As String = String.Empty

        Try
            ' Only static lists own a custom-group file; for every other type the call returns at
            ' once.
            If Not IsStatic Then Exit Sub

            Dim oSymbol As CNSSymbol

            Dim oCustGroupMnrg As New CCustomGroupManager

            oCustGroupMnrg.Initialize(AppPath & "\My Symbols\" & CFileDatabase.SymbolToFile(ListName))

            ' The file is rebuilt from scratch: all groups are removed, then recreated from the
            ' sSubGroup values of the passed symbols.
            oCustGroupMnrg.RemoveAllGroups(False)

            ' Count is set before the empty check so an empty update still records zero.
            Count = nNumSymbols

            If nNumSymbols = 0 Then
                ' With no symbols only the manager's symbol count is refreshed and the method
                ' returns before Save.
                oCustGroupMnrg.UpdateSymbolsCount()
                Exit Sub
            End If

            Dim i As Integer
            For i = 0 To nNumSymbols - 1
                ' A group is created the first time its sSubGroup value appears, with that value
                ' as both key and caption; e.g. symbols tagged X, Y, X create groups X and Y,
                ' holding two and one symbols.
                If Not oCustGroupMnrg.GroupExists(atSymbols(i).sSubGroup) Then _
                        oCustGroupMnrg.AddGroup(atSymbols(i).sSubGroup, atSymbols(i).sSubGroup)

                oSymbol = New CNSSymbol(atSymbols(i).sSymbol, atSymbols(i).sCountry,
                                        atSymbols(i).sExchange, atSymbols(i).nSymbolType)

                oCustGroupMnrg.Groups(atSymbols(i).sSubGroup).AddSymbol(oSymbol)
            Next

            ' Writes the rebuilt groups back to the list's file.
            oCustGroupMnrg.Save()

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                           "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

        End Try
    End Sub

    'Reorgs the errors in a more cohesive display and removes the extraneous 'FileName: ListName_XX.TXT;' text
    'strings and replaces them with just tabs
    'Returns true if the current rule has errors
    Private Function ReformatErrors(ByRef sErrors As String, nCurrentRuleIndex As Integer) As Boolean
        Const FUNC_NAME As String = "ReformatErrors"
        Dim sNativeStackTrace As String = String.Empty

        Try

            Dim bFirstTime As Boolean
            Dim nIndex As Integer
            Dim nSubIndex As Integer
            Dim sCurrRuleErrs As String = ""
            Dim asErrs() As String
            Dim sOtherRuleErrs As String = ""

            'Check if not invalid reference
            If sErrors.IndexOf(ListFileName) < 1 Then
                ' Reached when this list's file name is absent from the text or found only at its
                ' very start; all error text is dropped and no rule is reported as failed.
                sErrors = ""
                Return False
            End If

            ' Works line by line; every line not matched below is discarded, and sErrors is
            ' rebuilt only from the kept lines.
            asErrs = Split(sErrors, vbCrLf)
            sErrors = ""

            If nCurrentRuleIndex >= 0 Then
                For nIndex = 0 To CriteriaRules.Count - 1
                    ' Messages for rule n start with "FileName: <ListFileName>_<n>.TXT", n being
                    ' the one-based number Compile used; the ".TXT" suffix stops rule 1's prefix
                    ' from matching rule 10's lines.
                    Dim sListReference As String = "FileName: " & ListFileName() & "_" & (nIndex + 1) & ".TXT"
                    bFirstTime = True

                    For nSubIndex = 0 To asErrs.Length - 1

                        If asErrs(nSubIndex).StartsWith(sListReference) Then
                            ' Lines of the rule being edited go under one heading and those of
                            ' other rules under "Criteria Rule #n:" headings; the prefix and its
                            ' "; " become a tab, so "FileName: Foo_2.TXT; Expected )" becomes a
                            ' tab followed by "Expected )".
                            If nCurrentRuleIndex = nIndex Then
                                If bFirstTime Then
                                    If sCurrRuleErrs.Length > 0 Then sCurrRuleErrs = sCurrRuleErrs & vbCrLf
                                    sCurrRuleErrs = sCurrRuleErrs & "The current Criteria Rule:" & vbCrLf
                                    bFirstTime = False
                                End If
                                sCurrRuleErrs = sCurrRuleErrs & asErrs(nSubIndex).Replace(sListReference & "; ", vbTab) & vbCrLf
                            Else
                                If bFirstTime Then
                                    If sOtherRuleErrs.Length > 0 Then sOtherRuleErrs = sOtherRuleErrs & vbCrLf
                                    sOtherRuleErrs = sOtherRuleErrs & String.Format("Criteria Rule #{0}:{1}", (nIndex + 1).ToString, vbCrLf)
                                    bFirstTime = False
                                End If
                                sOtherRuleErrs = sOtherRuleErrs & asErrs(nSubIndex).Replace(sListReference & "; ", vbTab) & vbCrLf
                            End If
                        End If
                    Next
                Next
            Else
                ' In sort mode only lines naming the _Sort_1 file are kept, under a single
                ' heading; messages for criteria rules are discarded.
                Dim sListReference As String = "FileName: " & ListFileName() & "_Sort_1.TXT"
                bFirstTime = True

                For nSubIndex = 0 To asErrs.Length - 1

                    If asErrs(nSubIndex).StartsWith(sListReference) Then
                        If bFirstTime Then
                            If sCurrRuleErrs.Length > 0 Then sCurrRuleErrs = sCurrRuleErrs & vbCrLf
                            sCurrRuleErrs = sCurrRuleErrs & "The sort criteria rule:" & vbCrLf
                            bFirstTime = False
                        End If
                        sCurrRuleErrs = sCurrRuleErrs & asErrs(nSubIndex).Replace(sListReference & "; ", vbTab) & vbCrLf
                    End If
                Next
            End If

            ' Headings appear only when at least one line was kept; otherwise the result is empty
            ' text.
            If sCurrRuleErrs.Length > 0 Or sOtherRuleErrs.Length > 0 Then
                sErrors = "The following compile errors occured during calculation:" & vbCrLf & vbCrLf
                If sCurrRuleErrs.Length > 0 Then sErrors = sErrors & sCurrRuleErrs
                If sOtherRuleErrs.Length > 0 Then sErrors = sErrors & sOtherRuleErrs

                ' Global compile errors are appended only when messages for this list were found,
                ' since they may be what stopped it compiling.
                If Not goIDE.GlobalCompiled AndAlso goIDE.GlobalErrorString.Length > 0 Then
                    sErrors = sErrors & vbCrLf & vbCrLf & "The following are global compile errors that could be preventing the current List" & vbCrLf &
                                "from successfully compiling:" & vbCrLf & vbCrLf & goIDE.GlobalErrorString
                End If
            Else
                sErrors = ""
            End If

            sErrors = TL(sErrors)

            ' True when the edited rule, or the sort rule in sort mode, produced at least one
            ' message; errors only in other rules return False while sErrors still lists them.
            Return sCurrRuleErrs.Length > 0

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                           "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

        End Try
    End Function

    ReadOnly Property IsAnalyzable As Boolean
        Get
            Const FUNC_NAME As String = "IsAnalyzable"
            Dim sNativeStackTrace As String = String.Empty
            Try
                ' Only lists whose BasedOn letter is F, D or M are evaluated; the static,
                ' custom-group and enuOmniVest defaults use U or G, so Evaluate returns at once
                ' for them.
                Return mcBasedOn = "F" OrElse mcBasedOn = "D" OrElse mcBasedOn = "M"

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

            End Try
        End Get

    End Property

    ''' <summary>
    ''' Evaluate the saved symbol database values associated with this list.
    ''' </summary>
    ''' <returns>True - The list was successfully evaluated.
    '''          False - An error occured during the evaluation.</returns>
    ''' <remarks></remarks>
    Function Evaluate() As Boolean

        Const FUNC_NAME As String = "Evaluate"
        Dim sNativeStackTrace As String = String.Empty
        Dim aoSymbols() As TypeSymbol
        Dim nNumSymbols, nIndex As Integer
        Dim nTS As Long
        Dim oDBCD As CClientDatabase

        ' Variables
        Dim sSQL As String = Nothing
        ' sWhere and sSortCriteria start as Nothing; String.Format and comparisons with
        ' String.Empty treat Nothing as empty text, which the SQL-building steps below rely on.
        Dim sWhere As String = Nothing
        Dim sSortCriteria As String = Nothing

        Try

            ' A list that cannot be analyzed counts as successfully evaluated and keeps its stored
            ' count and membership column untouched.
            If Not IsAnalyzable Then
                Return True
            End If

            nTS = Now.Ticks
            mnPassedCount = 0 'Set the # of passed symbols to zero.
            ' Every statement on [Symbols] runs on this security database for the global country,
            ' while the count and sort values go to DAOSystemLists.
            oDBCD = goDBCD.GetSymbolsDatabase(GlobalCountry, enuSymbolType.enuSecurity)

            'Reset the database
            goSymbolListManager.ResetListDBField(Me, True)

            ' Query-based lists have no rules to run; their count is simply the number of active
            ' rows matching the filter, and nothing is written to a membership column.
            If IsQueryBased Then

                ' Execute the security search as the ONLY criteria rule.
                If SQLText <> "" Then
                    ' SQLTextActive keeps inactive symbols out of the count; an empty filter
                    ' leaves the count at zero.
                    sSQL = "SELECT Count(Symbol) FROM [Symbols] WHERE " & SQLTextActive
                    mnPassedCount = oDBCD.ExecuteScalar(sSQL)
                End If

            Else

                ' Variables
                Dim oRule As CCriteriaRule

                ' Reset the symbol count to zero.
                For Each oRule In CriteriaRules
                    ' Counts are rebuilt below, so a blank rule that is skipped keeps zero; the
                    ' check for start lists that follows returns before the sort values and
                    ' TotalCount are updated.
                    oRule.SymbolCount = 0
                Next

                ' Nothing to evaluate without start lists.
                If StartLists.Count = 0 Then Return True

                ' Execute the full search formula if there are technical formulas involved
                ' The top lists have priority as they may have encoded the new technical score,
                ' but the child lists may have similar techncal score functions that needs to be
                ' excluded (i.e. not updated) because it was the same as the parent list.  If the
                ' same formula name exists, the first instance is used before going to the parents
                '
                ' Fudge the process to exclude symbols that do not meet mycriteria before the
                ' technical scores are calculated
                If ContainsTechnicalFormulas Then

                    ' Per-symbol path: the symbols of all start lists are gathered, then each rule
                    ' in turn removes the symbols that fail it, so later rules only see survivors.
                    ' Technical and quote-based rules run their compiled formula per symbol;
                    ' fundamental rules go to goFundamentalScans.Evaluate2 with a SQL condition
                    ' that grows as rules pass.
                    Dim nEvalTS As Long = Now.Ticks

                    ' Variables for this block
                    Dim oListSymbols As New SortedList(5000)
                    ' Symbols that failed some rule; later rules skip them and Evaluate2 receives
                    ' the same collection.
                    Dim oIncludedAlready As New SortedList(5000)
                    Dim aoOrigSymbols() As TypeSymbol
                    Dim oOrigSymbol As TypeSymbol
                    Dim oResolvedSymbol As TypeSymbol
                    Dim oResolvedCriteria As New SortedList(2000)
                    ' Per-rule cache of formula results keyed by resolved symbol, cleared before
                    ' each technical rule.
                    Dim oResolvedResults As New SortedList(300)
                    Dim bResult As Boolean
                    Dim oSymbolsToRemove As New Specialized.StringCollection()

                    Dim oList As CSymbolList
                    Dim nSymbolCount As Integer
                    Dim i, j As Integer
                    Dim nRemoveIndex As Integer
                    Dim oCurrRule As CCriteriaRule
                    Dim sWhereInList As String = Nothing
                    Dim oSymbol As TypeSymbol = Nothing

                    ' Initialize variables
                    For Each oList In StartLists
                        ' False selects SQLTextBasic for database lists, so a start list's own
                        ' sort-value filter does not narrow this list's input.
                        If oList.GetSymbols(aoOrigSymbols, nSymbolCount, False) Then
                            For i = 0 To nSymbolCount - 1
                                ' Add to the start list symbols if it doesn't already exist
                                If Not oListSymbols.Contains(aoOrigSymbols(i).sSymbol) Then
                                    ' Keyed by symbol text, so a symbol supplied by several start
                                    ' lists is kept once, with the record from the first list that
                                    ' supplied it.
                                    oListSymbols.Add(aoOrigSymbols(i).sSymbol, aoOrigSymbols(i))
                                    If oList.IsStatic Then
                                        ' Symbols of static start lists are also registered in the
                                        ' security database through CheckAddSymbol.
                                        goDBCD.GetSymbolsDatabase(GlobalCountry, enuSymbolType.enuSecurity).CheckAddSymbol(aoOrigSymbols(i), False, String.Empty)
                                    End If
                                End If
                            Next
                            ' Only start lists that returned symbols add their filter; filters A
                            ' and B give "A OR B OR ", whose trailing " OR " is cut below.
                            sWhereInList &= oList.SQLText & " OR "
                        End If
                    Next
                    ' With no start-list symbols nothing can pass; returning here also skips the
                    ' sort values and the TotalCount update.
                    If oListSymbols.Count = 0 Then Return True
                    nIndex = oListSymbols.Count 'Current count of start list symbols.
                    ' Removes the last four characters, the trailing " OR ", and wraps the rest,
                    ' e.g. "(A OR B)".
                    sWhereInList = "(" & sWhereInList.Remove(sWhereInList.Length - 4, 4) & ")"

                    For i = 0 To CriteriaRules.Count - 1
                        oCurrRule = CriteriaRules(i)

                        If oCurrRule.CriteriaRuleType = enuCriteriaRuleType.enuTechnicalFormula OrElse
                            IsQuoteBasedRule(oCurrRule) Then


                            ' Run the check on the technical formulas only on the relevant symbols
                            Dim oTechForm As New Global.VTVBA100.CVBATechnicalFormula(ListFileName() & "_" & (i + 1).ToString)

                            ' j starts from the rule's count, which was reset to zero above, and
                            ' ends as the number of remaining symbols that pass this rule.
                            j = oCurrRule.SymbolCount
                            ' Reset the symbols to remove.
                            oSymbolsToRemove.Clear()

                            ' Check the formula only on relevant symbols and save the boolean result 
                            ' Only evaluate similar formulas (on the same resolved symbol) once
                            ' oIncludedAlready will contain the first instance where bResult = False
                            oResolvedResults.Clear()

                            ' Failures are not removed while the SortedList is being enumerated,
                            ' because changing a collection during For Each breaks the
                            ' enumeration; they are collected in oSymbolsToRemove and removed
                            ' after the loop.
                            For Each oOrigSymbol In oListSymbols.Values
                                oSymbol = oOrigSymbol

                                ' Replicate what is done in computed quote rules
                                If oCurrRule.Symbol.Length <> 0 Then
                                    ' A rule with its own Symbol is evaluated on a symbol derived
                                    ' from the current one: special names such as $INDEX or
                                    ' $SECTOR are mapped by ResolveSpecialSymbol, any other name
                                    ' goes through ResolveSymbol with translation, and a name that
                                    ' cannot be resolved leaves an empty symbol.
                                    oResolvedSymbol = New TypeSymbol(oCurrRule.Symbol, "", "", enuSymbolType.enuNone)
                                    If Not ResolveSpecialSymbol(oResolvedSymbol, oSymbol, oResolvedSymbol) Then
                                        If Not oResolvedResults.Contains(oResolvedSymbol.sSymbol) Then
                                            ' If the symbol cannot be resolved just return an empty symbol which will resolve to the default symbol
                                            If Not ResolveSymbol(oResolvedSymbol, oSymbol, oResolvedSymbol, True) Then oResolvedSymbol.sSymbol = ""
                                        End If
                                    End If
                                Else
                                    ' Without a rule symbol the formula runs on the start-list
                                    ' symbol itself.
                                    oResolvedSymbol.sSymbol = ""
                                End If

                                ' Symbols that already failed an earlier rule are neither
                                ' evaluated nor counted again.
                                If Not oIncludedAlready.Contains(oSymbol.sSymbol) Then
                                    If oResolvedSymbol.sSymbol.Length <> 0 Then
                                        ' Several start-list symbols can resolve to the same
                                        ' symbol, e.g. many members of one sector to that sector;
                                        ' the cached result is reused so the formula runs once per
                                        ' resolved symbol for this rule.
                                        If oResolvedResults.Contains(oResolvedSymbol.sSymbol) Then
                                            bResult = oResolvedResults(oResolvedSymbol.sSymbol)
                                        Else
                                            bResult = goTechnicalScans.Evaluate(oResolvedSymbol, oTechForm)
                                            oResolvedResults.Add(oResolvedSymbol.sSymbol, bResult)
                                        End If
                                    Else
                                        bResult = goTechnicalScans.Evaluate(oSymbol, oTechForm)
                                    End If

                                    If bResult Then
                                        j = j + 1 'This symbol applied because the formula is true
                                    Else
                                        ' A failing symbol is recorded both as excluded for later
                                        ' rules and for removal once this rule's loop ends.
                                        oIncludedAlready.Add(oSymbol.sSymbol, oSymbol)
                                        oSymbolsToRemove.Add(oSymbol.sSymbol)
                                    End If
                                End If
                            Next

                            ' Remove the ones already checked and that don't apply
                            For nRemoveIndex = 0 To oSymbolsToRemove.Count - 1
                                ' Removal by key after the enumeration has finished.
                                oListSymbols.Remove(oSymbolsToRemove(nRemoveIndex))
                            Next

                            ' Adjust the start list symbol count
                            oCurrRule.SymbolCount = j
                            ' The formula object is released once this rule has been applied to
                            ' every symbol.
                            oTechForm.Dispose()

                        ElseIf oCurrRule.CriteriaRuleType <> enuCriteriaRuleType.enuBlank Then 'Initial Launch change
                            ' Fundamental rules receive the accumulated condition, the current
                            ' symbol count and both symbol collections, and Evaluate2 applies the
                            ' rule to them.
                            goFundamentalScans.Evaluate2(sWhereInList, nIndex, oCurrRule, oListSymbols, oIncludedAlready)
                            ' Each fundamental rule appends its SQL with AND, so the condition for
                            ' the next one reads like "(A OR B) AND (R1) AND (R2)".
                            sWhereInList &= " AND (" & oCurrRule.SQLText & ")"
                        End If
                    Next

                    TraceTiming(nEvalTS, String.Format("{0}: EVALUATE ONLY took ", msListName))

                    ' The symbols still in oListSymbols after all rules are the list's members.
                    mnPassedCount = oListSymbols.Count

                    ' Save the list membership to the database
                    If mnPassedCount > 0 Then

                        Dim nStart As Long = Now.Ticks
                        sWhere = ""

                        ' Members are written in batches: symbols are gathered as a quoted,
                        ' comma-separated IN list, and an UPDATE runs each time the text exceeds
                        ' 4096 characters, which bounds the statement length; e.g. AAA and BB
                        ' build "'AAA','BB',", and the trailing comma is cut before each run.
                        For Each oSymbol In oListSymbols.Values
                            sWhere &= "'" & SQLFixup(oSymbol.sSymbol) & "',"

                            If sWhere.Length > 4096 Then
                                sWhere = sWhere.Remove(sWhere.Length - 1, 1)
                                sSQL = "UPDATE [Symbols] SET [" & ListShortName() & "] =1 WHERE [Symbol] IN (" & sWhere & ")"
                                oDBCD.Execute(sSQL)
                                sWhere = ""
                            End If
                        Next

                        ' Flushes the last partial batch, if any symbols remain unwritten.
                        If sWhere.Length > 0 Then
                            sWhere = sWhere.Remove(sWhere.Length - 1, 1)
                            sSQL = "UPDATE [Symbols] SET [" & ListShortName() & "] =1 WHERE [Symbol] IN (" & sWhere & ")"
                            oDBCD.Execute(sSQL)
                        End If

                        TraceTiming(nStart, String.Format("{0}: SAVE ONLY took ", msListName))
                    End If

                Else

                    ' A condensed and more efficient way of consolidating SQL statements and combining them
                    Dim oList As CSymbolList

                    ' SQL path: static start lists put their symbols into the database and
                    ' contribute no filter, every other start list adds its SQLText to an OR of
                    ' filters, and the rules then narrow the result.
                    For Each oList In StartLists
                        If oList.IsStatic Then
                            ' Add custom group membership directly to the database
                            If oList.GetSymbols(aoSymbols, nNumSymbols, False) Then
                                For nIndex = 0 To nNumSymbols - 1
                                    goDBCD.GetSymbolsDatabase(GlobalCountry, enuSymbolType.enuSecurity).CheckAddSymbol(aoSymbols(nIndex), False, String.Empty)
                                Next
                            End If
                            Continue For
                        End If

                        sWhere = sWhere & "(" & oList.SQLText & ") OR "
                    Next

                    If sWhere <> String.Empty Then
                        ' Filters A and B become "(((A) OR (B)) AND ([Status] = 'A'))"; unlike
                        ' SQLTextActive, rows with a NULL status are excluded here.
                        sWhere = "(" & sWhere.Remove(sWhere.Length - 4, 4) & ")"
                        sWhere = "(" & sWhere & " AND ([Status] = 'A'))"
                    End If

                    ' Count the symbols passing each criteria rule.
                    If CriteriaRules.Count > 0 Then

                        ' Evaluate each operand discreetly.
                        For nIndex = 0 To CriteriaRules.Count - 1
                            oRule = CriteriaRules(nIndex)

                            ' sSortCriteria starts as Nothing, which String.Format prints as
                            ' empty, so after rules R1 and R2 it reads " AND (R1) AND (R2)"; each
                            ' rule's SymbolCount is the number of symbols passing it and all
                            ' non-blank rules before it.
                            If oRule.CriteriaRuleType <> enuCriteriaRuleType.enuBlank Then
                                ' Build and execute the symbol count
                                sSortCriteria = String.Format("{0} AND ({1})", sSortCriteria, oRule.SQLText)

                                sSQL = "SELECT Count(*) FROM [Symbols] WHERE (" & sWhere & ")" & sSortCriteria
                                oRule.SymbolCount = oDBCD.ExecuteScalar(sSQL)
                            End If
                        Next
                    End If

                    ' Build the query to resave the symbol listing to the database.
                    If sWhere <> String.Empty Then
                        ' Sets this list's column to 1 for every symbol meeting the start-list
                        ' condition and all the rules.
                        sSQL = "UPDATE [Symbols] SET [" & ListShortName() & "]=1 WHERE (" &
                            sWhere & ")" & sSortCriteria

                    ElseIf sSortCriteria <> String.Empty Then
                        sSQL = "UPDATE [Symbols] SET [" & ListShortName() & "]=1 WHERE " & sSortCriteria
                    End If

                    ' The passed count is what oDBCD.Execute returns for the UPDATE; when no
                    ' statement was built sSQL is still Nothing, which Visual Basic treats as
                    ' equal to String.Empty, so the count stays 0.
                    mnPassedCount = If(sSQL <> String.Empty, oDBCD.Execute(sSQL), 0)

                End If

            End If

            ' Do sort order
            CalcSortCriteriaValues()

            'Save the passed count
            sSQL = "UPDATE [Lists] SET [TotalCount] =" & NumericToUS(mnPassedCount) & " WHERE [ListID] = " & ListID
            ' Writes the passed count to the list's TotalCount row; this step and
            ' CalcSortCriteriaValues before it run for every path that reaches here, query-based
            ' lists included.
            goSymbolListManager.DAOSystemLists.Execute(sSQL)

            TraceTiming(nTS, String.Format("{0}: ENTIRE EVALUATION took ", msListName))
            goProcess.ProcessMajor = TL("Done.")

            Return True

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

            ' An exception the filter accepts ends the function without a Return, so it yields
            ' False, as the summary describes for a failed evaluation.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                           "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

        End Try
    End Function

    Private Function SetListSymbolsUsingSortOrder() As Integer
        Dim sSQL As String

        ' Deletes this list's sort values outside the top TopSymbolsCount by Value in SortOrder's
        ' direction, ties broken by symbol; with 50 rows, a limit of 30 and DESC, the 30 highest
        ' values stay. SQLFixup is applied to the direction text before it is spliced in.
        sSQL = String.Format("DELETE FROM [ScanSortValues] WHERE [ListId]={0} AND " &
                             "Symbol NOT IN (SELECT TOP {1} [Symbol] FROM [ScanSortValues] " &
                             "WHERE [ListId] = {2} ORDER BY [Value] {3}, [Symbol] ASC)",
                             ListID,
                             NumericToUS(mnTopSymbolsCount),
                             ListID,
                             SQLFixup(msSortOrder))

        ' dbFailOnError makes DAO roll back and raise an error if the delete fails, and this
        ' function has no Try, so the error reaches the caller.
        goSymbolListManager.DAOSystemLists.Execute(sSQL, dao.RecordsetOptionEnum.dbFailOnError)

        Dim oRecordset As dao.Recordset

        sSQL = String.Format("SELECT [Symbol] FROM [ScanSortValues] WHERE [ListId]={0}", ListID)

        oRecordset = goSymbolListManager.DAOSystemLists.OpenRecordset(sSQL,
                       dao.RecordsetTypeEnum.dbOpenDynaset, dao.RecordsetOptionEnum.dbReadOnly)

        ' An empty result returns 0 without reading RecordCount.
        If oRecordset.EOF Then

            oRecordset.Close()
            Return 0

        Else

            ' A DAO dynaset's RecordCount reflects only the records visited so far, so MoveLast is
            ' needed to get the total, e.g. 30 after the trim above.
            oRecordset.MoveLast()
            Dim nRecordCount As Integer = oRecordset.RecordCount
            oRecordset.Close()
            Return nRecordCount

        End If
    End Function

    Sub CalcSortCriteriaValues()
        Const FUNC_NAME As String = "CalcSortCriteriaValues"
        Dim sNativeStackTrace As String = String.Empty

        Try

            Dim oFormula As VTVBA100.CVBAFuncFloat
            Dim sSQL As String
            Dim aoSymbols() As TypeSymbol
            Dim nValue As Single
            Dim i, nCount As Integer

            ' Without sort criteria the stored values are left as they are.
            If moSortCriteria Is Nothing Then Exit Sub
            ' This list's old values are deleted first, so symbols that no longer evaluate leave
            ' no stale rows behind.
            sSQL = "DELETE * FROM [ScanSortValues] WHERE [ListId]=" & ListID
            goSymbolListManager.DAOSystemLists.Execute(sSQL)
            ' Loads the formula Compile saved as <ListFileName>_Sort_1.
            oFormula = New VTVBA100.CVBAFuncFloat(ListFileName & "_Sort_1")

            ' False selects SQLTextBasic; SQLText would restrict to symbols present in
            ' ScanSortValues, which were just deleted, and would match nothing.
            If Not GetSymbols(aoSymbols, nCount, False) Then Exit Sub

            For i = 0 To nCount - 1
                ' Only symbols whose evaluation succeeds get a row, so symbols without a value
                ' later fall to NULL in the LEFT JOIN of GetSymbolsUsedInVb60.
                If goTechnicalScans.Evaluate(aoSymbols(i), oFormula, nValue) Then
                    sSQL = String.Format("INSERT INTO [ScanSortValues] ([ListId], [Symbol], [Value]) " &
                                         "VALUES ({0},'{1}',{2})", ListID, SQLFixup(aoSymbols(i).sSymbol),
                                                                   NumericToUS(nValue))

                    ' One INSERT is run per evaluated symbol.
                    goSymbolListManager.DAOSystemLists.Execute(sSQL)
                End If
            Next

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                           "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

        End Try
    End Sub

    Sub SaveCount(ByVal nCount As Integer)

        Const FUNC_NAME As String = "SaveCount"
        Dim sNativeStackTrace As String = String.Empty
        Try

            Dim sSQL As String

            'Save Count to Database
            mnPassedCount = nCount

            ' Updates both the in-memory count and the TotalCount row, matching what Evaluate
            ' writes at its end.
            sSQL = "UPDATE [Lists] SET [TotalCount] =" & NumericToUS(mnPassedCount) & " WHERE [ListID] = " & ListID
            goSymbolListManager.DAOSystemLists.Execute(sSQL)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                           "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

        End Try
    End Sub

    ''' <summary>
    ''' This is to set a List Object to an exact copy of me
    ''' mostly used during a clone operation
    ''' </summary>
    ''' <param name="oList"></param>
    Sub CopyTo(ByVal oList As CSymbolList, ByVal bAnalyzedOnly As Boolean)

        Const FUNC_NAME As String = "CopyTo"
        Dim sNativeStackTrace As String = String.Empty
        Try
            'copy properties
            oList.ListName = msListName
            ' Values go through the target's property setters, so their rules apply: an empty name
            ' is ignored by ListName, IsAnalyzed is set while the target's IsAlwaysAnalyzed still
            ' has its old value, and BasedOn keeps only the first character.
            oList.ListID = msListID
            oList.FolderID = msFolderID
            oList.FolderLookupID = msFolderLookupID
            oList.ParentListID = msParentListID
            oList.Description = msDescription
            oList.Script = msScript
            ' IsNot Nothing checks show CCriteriaRule is a reference type, so source and target
            ' share the same sort criteria object; criteria rules, start lists and start-list info
            ' are not copied by this method.
            oList.SortCriteria = moSortCriteria
            oList.UpdateInterval = mnUpdateInterval
            oList.UpdatePeriodically = mbUpdatePeriodically
            oList.SQLText = msSQLText
            oList.IsDeletable = mbIsDeletable
            oList.IsEditable = mbIsEditable
            oList.IsViewable = mbIsViewable
            oList.IsAnalyzed = mbIsAnalyzed
            oList.IsAlwaysAnalyzed = mbIsAlwaysAnalyzed
            oList.IsQueryBased = mbIsQueryBased
            oList.BasedOn = mcBasedOn
            oList.Periodicity = mnPeriodicity
            oList.Compression = mnCompression
            oList.ListType = mnListType
            oList.LastEdited = mdLastEdited
            oList.LastCalculated = mdLastCalculated
            ' Set directly on the target's field, which bypasses the Count property.
            oList.mnPassedCount = mnPassedCount
            oList.Template = msTemplate
            ' The same DataTable instance is shared by source and target.
            oList.Symbols = moSymbols

            Dim oChildList As CSymbolList
            For Each oChildList In Lists
                ' With bAnalyzedOnly a child is copied only if it or some descendant is analyzed,
                ' which keeps the path down to analyzed lists even through lists that are not
                ' analyzed themselves.
                If bAnalyzedOnly Then
                    If Not oChildList.IsAnalyzed AndAlso Not oChildList.IsAnyChildAnalyzed Then _
                        Continue For
                End If

                ' Each kept child is copied recursively into a new list constructed from its name
                ' and attached under the target.
                Dim oNewChildList As New CSymbolList(oChildList.ListName)
                oChildList.CopyTo(oNewChildList, bAnalyzedOnly)
                oList.AddList(oNewChildList)
            Next

            ' AddStaticSymbol ignores symbols the target already holds, so copying onto a list
            ' that has static symbols merges the two sets.
            If moStaticSymbols.Count > 0 Then
                For Each sSymbol In moStaticSymbols
                    oList.AddStaticSymbol(sSymbol)
                Next
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                           "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

        End Try
    End Sub

    Sub GetLists(ByVal colLists As CSymbolListCollection, ByVal bAnalyzedOnly As Boolean, ByVal sBasedOn As String)

        Const FUNC_NAME As String = "GetLists"
        Dim sNativeStackTrace As String = String.Empty
        Try

            Dim oList As CSymbolList

            ' Walks the subtree depth-first, adding each child before its own descendants; a child
            ' filtered out by bAnalyzedOnly or sBasedOn is still searched, so its matching
            ' descendants are added. The list itself is never added.
            For Each oList In Lists

                If Not bAnalyzedOnly OrElse oList.IsAnalyzed Then
                    ' BasedOn is compared ignoring case, and an empty sBasedOn accepts every
                    ' letter.
                    If sBasedOn = "" OrElse String.Compare(oList.BasedOn, sBasedOn, True) = 0 Then
                        colLists.AddList(oList)
                    End If
                End If

                oList.GetLists(colLists, bAnalyzedOnly, sBasedOn)
            Next

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                           "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

        End Try
    End Sub

    Function FindListByID(ByVal sListID As String) As CSymbolList '- can be nothing if not found

        Const FUNC_NAME As String = "FindListByID"
        Dim sNativeStackTrace As String = String.Empty
        Try

            ' Variables
            Dim oChildList As CSymbolList
            Dim oFindList As CSymbolList

            ' Depth-first: a child is checked, then its whole subtree, before the next child, so
            ' the first match in that order wins; the list itself is never compared, only its
            ' descendants.
            For Each oChildList In Lists
                ' Look for a sublist in the next heirarchical level.
                If oChildList.ListID = sListID Then Return oChildList

                ' Look for a deeper sublist if is not in the next heirarchical level.
                oFindList = oChildList.FindListByID(sListID)
                If oFindList IsNot Nothing Then Return oFindList

            Next
            ' If the list is not found return nothing.
            Return Nothing

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                           "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

        End Try
    End Function

    Function FindListByIDForImport(ByVal sListID As String, ByVal sListName As String) As CSymbolList
        '- can be nothing if not found

        Const FUNC_NAME As String = "FindListByIDForImport"
        Dim sNativeStackTrace As String = String.Empty
        Try

            Dim oChildList As CSymbolList
            Dim oFindList As CSymbolList

            ' Same search order as FindListByID but both the ID and the name must match, so among
            ' lists sharing an ID only the one with this name is returned.
            For Each oChildList In Lists
                ' Look for a sublist in the next heirarchical level.
                If oChildList.ListID = sListID AndAlso oChildList.ListName = sListName Then Return oChildList

                ' Look for a deeper sublist if is not in the next heirarchical level.
                oFindList = oChildList.FindListByIDForImport(sListID, sListName)
                If oFindList IsNot Nothing Then Return oFindList
            Next

            ' If the list is not found return nothing.
            Return Nothing

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                           "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

        End Try
    End Function

    Function FindListByName(ByVal sListName As String) As CSymbolList '- can be nothing if not found

        Const FUNC_NAME As String = "FindListByName"
        Dim sNativeStackTrace As String = String.Empty
        Try

            Dim oChildList As CSymbolList
            Dim oFindList As CSymbolList

            ' First child or descendant whose name matches, in the same depth-first order; with
            ' duplicate names the first one found wins.
            For Each oChildList In Lists
                ' Look for a sublist in the next heirarchical level.
                If oChildList.ListName = sListName Then Return oChildList

                ' Look for a deeper sublist if is not in the next heirarchical level.
                oFindList = oChildList.FindListByName(sListName)
                If oFindList IsNot Nothing Then Return oFindList
            Next

            ' If the list is not found return nothing.
            Return Nothing

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                           "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

        End Try
    End Function

    ''' <summary>
    ''' Set the default attributes for new list types.
    ''' </summary>
    ''' <param name="nListType">The list type to set the attributes for.</param>
    ''' <remarks></remarks>
    Sub SetDefaultProperties(ByVal nListType As enuListType)

        Const FUNC_NAME As String = "SetDefaultProperties"
        Dim sNativeStackTrace As String = String.Empty
        Try

            ' Set the default properties by the list type.
            Select Case nListType
                ' Pair-trader lists start from the custom defaults and then get their own type
                ' back, since SetDefaultCustomListProperties sets enuCustomList. Types without a
                ' case, such as enuOmniVest, are left unchanged; SetDefaultOmniVestListProperties
                ' is public for those.
                Case enuListType.enuPairTrader
                    SetDefaultCustomListProperties()
                    ListType = enuListType.enuPairTrader
                Case enuListType.enuCustomList

                    SetDefaultCustomListProperties()
                Case enuListType.enuIndustryGroupList 'Not currently used.  All are system just made that way
                    ' Industry-group lists receive the system defaults, which also set ListType to
                    ' enuSystemList.
                    SetDefaultSystemListProperties()
                Case enuListType.enuSystemList
                    SetDefaultSystemListProperties()

                Case enuListType.enuStaticSymbolList
                    SetDefaultStaticListProperties()

                Case enuListType.enuCustomGroup
                    SetDefaultGroupListProperties()
            End Select

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                           "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

        End Try
    End Sub

    ''' <summary>
    ''' Returns if the list is dependent on any of the passed fields.
    ''' </summary>
    ''' <param name="colFields">A string collection containing the fields to
    ''' be searched for.</param>
    ''' <returns>TRUE - The list contains some or all of the listed fields.
    ''' FALSE - The list does not contain any specified fields.</returns>
    ''' <remarks></remarks>
    Function ContainsAnyField(ByVal colFields As Specialized.StringCollection) As Boolean 'OMNI_DEPENDENCY

        Const FUNC_NAME As String = "ContainsAnyField"
        Dim sNativeStackTrace As String = String.Empty
        Try

            Dim sField As String

            ' Each field is searched as a substring of SQLTextActive ignoring case, so a field
            ' whose name is part of a longer column name also counts as a match; an empty
            ' collection gives False.
            For Each sField In colFields
                If InStr(SQLTextActive, sField, CompareMethod.Text) > 0 Then Return True
            Next

            Return False

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                           "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

        End Try
    End Function

    ''' <summary>
    ''' Sees if this List contains this Timeframe
    ''' </summary>
    ''' <param name="nTimeframeFilter">The timeframe filter enumeration.</param>
    ''' <param name="oTimeframe">The timeframe specific value if
    ''' <paramref>nTimeframeFilter</paramref> is CPX_TIMEFRAME_SPECIFIC.</param>
    ''' <param name="bOnlyThisTimeframe">If true, only THIS timeframe is present.
    ''' If false, only requires that oTimeframe is one of the fields present.</param>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    Function ContainsTimeframe(ByVal nTimeframeFilter As enuTimeframeFilter,
                               ByVal oTimeframe As VTUtility100.CPeriod,
                               ByVal bOnlyThisTimeframe As Boolean) As Boolean

        Const FUNC_NAME As String = "ContainsTimeframe"
        Dim sNativeStackTrace As String = String.Empty
        Try

            Dim bFound As Boolean = False

            ' enuAll accepts any list, even one without rules; for the other filters a list with
            ' no rules gives False.
            If nTimeframeFilter = enuTimeframeFilter.enuAll Then Return True

            ' With bOnlyThisTimeframe every rule must match and the first mismatch returns False;
            ' otherwise one matching rule is enough. Rules at daily, daily and weekly against a
            ' specific daily timeframe give True normally and False when only this timeframe is
            ' allowed.
            For i As Integer = 0 To CriteriaRules.Count - 1
                Dim rule As CCriteriaRule = CriteriaRules(i)

                Select Case nTimeframeFilter

                    Case enuTimeframeFilter.enuSpecific

                        If rule.Timeframe.CompareTo(oTimeframe) = 0 Then
                            bFound = True
                        Else
                            If bOnlyThisTimeframe Then Return False
                        End If

                    Case enuTimeframeFilter.enuAllEndOfDay

                        ' End-of-day means any periodicity other than ticks or seconds, and
                        ' intraday below is exactly those two, so each rule falls in one of the
                        ' two groups.
                        If rule.Timeframe.Periodicity <> enuPeriodicity.PERIODICITY_TICKS AndAlso
                            rule.Timeframe.Periodicity <> enuPeriodicity.PERIODICITY_SECONDS Then
                            bFound = True
                        Else
                            If bOnlyThisTimeframe Then Return False
                        End If

                    Case enuTimeframeFilter.enuAllIntraday

                        If rule.Timeframe.Periodicity = enuPeriodicity.PERIODICITY_TICKS OrElse
                            rule.Timeframe.Periodicity = enuPeriodicity.PERIODICITY_SECONDS Then
                            bFound = True
                        Else
                            If bOnlyThisTimeframe Then Return False
                        End If
                End Select
            Next

            Return bFound

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                           "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)
        End Try
    End Function

    Function HasPrePostMarketCriterias() As Boolean

        Const FUNC_NAME As String = "HasPrePostMarketCriterias "
        Dim sNativeStackTrace As String = String.Empty
        Try

            For i As Integer = 0 To CriteriaRules.Count - 1
                Dim rule As CCriteriaRule = CriteriaRules(i)

                ' True at the first rule in the pre- or post-market session; a list with no rules
                ' gives False.
                If rule.TradingSession = enuTradingSession.enuPreMarket OrElse
                    rule.TradingSession = enuTradingSession.enuPostMarket Then Return True

            Next

            Return False

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                           "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)
        End Try
    End Function

    Function HasOnlyPrePostMarketCriterias() As Boolean

        Const FUNC_NAME As String = "HasOnlyPrePostMarketCriterias"
        Dim sNativeStackTrace As String = String.Empty
        Try

            For i As Integer = 0 To CriteriaRules.Count - 1
                Dim rule As CCriteriaRule = CriteriaRules(i)

                ' False at the first rule in any other session; a list with no rules returns True.
                If rule.TradingSession <> enuTradingSession.enuPreMarket AndAlso
                    rule.TradingSession <> enuTradingSession.enuPostMarket Then Return False

            Next

            Return True

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                           "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)
        End Try
    End Function


    ''' <summary>
    ''' Will create the lowest timeframe that will encompass all the timeframes
    ''' </summary>
    Function GetMinimumTimeframe() As VTUtility100.CPeriod

        Const FUNC_NAME As String = "GetMinimumTimeFrame"
        Dim sNativeStackTrace As String = String.Empty
        Try

            Dim nIndex As Integer
            Dim oMinTimeFrame As New VTUtility100.CPeriod

            For nIndex = 0 To CriteriaRules.Count - 1
                Dim oRule As CCriteriaRule = CriteriaRules(nIndex)

                ' Only time-based timeframes take part; with none, the CPeriod is returned as it
                ' was constructed.
                If oRule.Timeframe.TimeBased Then

                    ' A rule replaces the current result when its timeframe compares lower, or
                    ' while the result's Periodicity is still -100; its periodicity and
                    ' compression are passed to both pairs of Initialize's arguments.
                    If oMinTimeFrame.Periodicity = -100 OrElse oRule.Timeframe.CompareTo(oMinTimeFrame) < 0 Then
                        oMinTimeFrame.Initialize(oRule.Timeframe.Periodicity, oRule.Timeframe.Compression, oRule.Timeframe.Periodicity, oRule.Timeframe.Compression)
                    End If
                End If
            Next

            Return oMinTimeFrame

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                           "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)
        End Try
    End Function

#End Region

#Region "Private subs/functions"

    Private Sub SetDefaultCustomListProperties()

        ' Set the default attributes for a custom list.
        IsAnalyzed = True
        IsAlwaysAnalyzed = False
        IsEditable = True
        IsDeletable = True
        IsQueryBased = False
        BasedOn = "M"
        IsViewable = True
        ListType = enuListType.enuCustomList
        Count = 0
        ' Description, ParentListID and SQLText are derived from ListName and ListID, so both must
        ' be set before defaults are applied; ListShortName reads the first character of ListID.
        Description = ListName
        Script = ""
        UpdateInterval = 300
        UpdatePeriodically = False
        ParentListID = ListID
        ' Membership lives in the list's own column, e.g. ID 12 gives "[LIST_12] <> 0", the column
        ' Evaluate sets to 1.
        SQLText = "[" & ListShortName() & "] <> 0"

        ' In the code here only the custom and pair-trader defaults receive a default sort rule.
        SetDefaultSortProperties()

    End Sub

    Sub SetDefaultSortProperties()
        Const FUNC_NAME As String = "SetDefaultSortProperties"
        Dim sNativeStackTrace As String = String.Empty
        Try
            ' The default sort rule is a technical formula, so Compile saves it as
            ' <ListFileName>_Sort_1 and CalcSortCriteriaValues evaluates it; 30 and DESC are what
            ' SetListSymbolsUsingSortOrder uses to keep the 30 highest values.
            SortCriteria = New CCriteriaRule("AVG(C,10)*AVG(V,10)", "", enuCriteriaRuleType.enuTechnicalFormula)
            TopSymbolsCount = 30
            SortOrder = "DESC"
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                           "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

        End Try

    End Sub

    Private Sub SetDefaultSystemListProperties()

        ' Set the default attributes for a system list.
        IsAnalyzed = True
        IsAlwaysAnalyzed = False
        IsEditable = False
        IsDeletable = False
        IsQueryBased = True ' True for allowing cloning and spawning.
        IsViewable = False
        ' F is one of the letters IsAnalyzable accepts, so system lists are evaluated.
        BasedOn = "F"
        ListType = enuListType.enuSystemList
        Count = 0
        Description = ListName
        Script = ""
        UpdateInterval = 300
        UpdatePeriodically = False
        ParentListID = ListID
        SQLText = "[" & ListShortName() & "] <> 0"
    End Sub

    Public Sub SetDefaultOmniVestListProperties()
        Const FUNC_NAME As String = "SetDefaultOmniVestListProperties"
        Dim sNativeStackTrace As String = String.Empty
        Try
            ' Set the default attributes for a OmniVest Account.
            IsAnalyzed = False
            IsAlwaysAnalyzed = False
            IsEditable = False
            IsDeletable = False
            IsQueryBased = True
            IsViewable = False
            ' U is not among the letters IsAnalyzable accepts, so Evaluate returns at once for
            ' these lists.
            BasedOn = "U"
            ListType = enuListType.enuOmniVest
            Count = 0
            Description = ListName
            Script = ""
            UpdateInterval = 300
            UpdatePeriodically = False
            ParentListID = ListID
            ' Membership is read from the pipe-delimited [StaticLists] column: ListID 42 gives
            ' "[StaticLists] Like '*|42|*'", using the * wildcard of the Like syntax DAO uses, so
            ' 42 does not match an entry of 142. SQLFixup is applied to the ID before it is
            ' quoted.
            SQLText = "[StaticLists] Like '*|" & SQLFixup(ListID) & "|*'"

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                           "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)

        End Try
    End Sub

    Private Sub SetDefaultNirvanaListProperties()
        ' Set the default attributes for a custom list.
        IsAnalyzed = True
        IsAlwaysAnalyzed = False
        IsEditable = False
        IsDeletable = False
        IsQueryBased = False ' True for allowing cloning and spawning.
        IsViewable = True
        BasedOn = "M"
        ' Unlike the system defaults, these lists are viewable and not query-based while still
        ' typed enuSystemList, and BasedOn M keeps them analyzable.
        ListType = enuListType.enuSystemList
        Count = 0
        Description = ListName
        Script = ""
        UpdateInterval = 300
        UpdatePeriodically = False
        ParentListID = ListID
        SQLText = "[" & ListShortName() & "] <> 0"
    End Sub

    Private Sub SetDefaultStaticListProperties()
        ' Set the default attributes for a static list.
        IsAnalyzed = False
        IsAlwaysAnalyzed = False
        IsEditable = True
        IsDeletable = True
        IsQueryBased = True ' True for allowing cloning and spawning.
        IsViewable = False
        ' U makes Evaluate skip static lists; their symbols come from the custom-group file
        ' through GetSymbols.
        BasedOn = "U"
        ListType = enuListType.enuStaticSymbolList
        Count = 0
        Description = ListName
        Script = ""
        UpdateInterval = 300
        UpdatePeriodically = False
        ParentListID = ListID
        ' Same [StaticLists] membership filter as the enuOmniVest defaults.
        SQLText = "[StaticLists] Like '*|" & SQLFixup(ListID) & "|*'"
    End Sub

    Private Sub SetDefaultGroupListProperties()
        ' Set the default attributes for a custom list.
        IsAnalyzed = False
        IsAlwaysAnalyzed = False
        IsEditable = True
        IsDeletable = True
        IsQueryBased = False ' True for allowing cloning and spawning.
        IsViewable = False
        ' G is not among the letters IsAnalyzable accepts, so custom groups are not evaluated
        ' either.
        BasedOn = "G"
        ListType = enuListType.enuCustomGroup
        Count = 0
        Description = ListName
        Script = ""
        UpdateInterval = 300
        UpdatePeriodically = False
        ParentListID = ListID
        SQLText = "[StaticLists] Like '*|" & SQLFixup(ListID) & "|*'"
    End Sub

    Public Shared Function ResolveSymbol(tToResolve As TypeSymbol, tRefSymbol As TypeSymbol, ByRef tResolved As TypeSymbol, bTranslate As Boolean) As Boolean
        Const FUNC_NAME As String = "ResolveSymbol"
        Dim sNativeStackTrace As String = String.Empty

        Try
            ' tResolved starts as the reference symbol, so when goDPMgr cannot resolve, the ByRef
            ' argument already holds that symbol and False is returned.
            tResolved = tRefSymbol
            Dim otToResolveSymbol = tToResolve.ToOTSymbol()
            Dim otRefSymbol = tRefSymbol.ToOTSymbol()
            Dim otResolvedSymbol As tSymbol

            ' goDPMgr works on tSymbol records, so both inputs are converted first and the result
            ' is converted back.
            If Not goDPMgr.ResolveSymbol(otToResolveSymbol, otRefSymbol, otResolvedSymbol) Then Return False

            tResolved.FromOTSymbol(otResolvedSymbol)
            ' With bTranslate, index and fundamental results have their symbol replaced by what
            ' VendorSymbol returns; Evaluate always asks for this translation.
            If bTranslate AndAlso (tResolved.nType = enuSymbolType.enuIndex Or tResolved.nType = enuSymbolType.enuFundamental) Then _
                tResolved.sSymbol = VendorSymbol(tResolved.sSymbol, tResolved.sSymbol, tResolved.sSymbol, tResolved.nType)

            Return True

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                               "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)
        End Try

    End Function

    Private Function ResolveSpecialSymbol(tToResolve As TypeSymbol, tRefSymbol As TypeSymbol, ByRef tResolved As TypeSymbol) As Boolean

        Dim bRes As Boolean = True
        Dim tWork As TypeSymbol = tRefSymbol

        ' Matches the name after trimming and upper-casing, so " $sector" behaves like $SECTOR;
        ' $SECTOR, $GROUP and $SUBGROUP take the reference symbol's own classification fields.
        Select Case tToResolve.sSymbol.ToUpper().Trim
            Case "$INDEX"
                tWork.nType = enuSymbolType.enuIndex
                ' $INDEX depends on the reference symbol's exchange: AMEX maps to $XAX, the three
                ' NASDAQ variants to $COMPQ and NYSE to $NYA; any other exchange cannot be
                ' resolved.
                Select Case tRefSymbol.sExchange
                    Case "AMEX"
                        tWork.sSymbol = "$XAX"
                    Case "NASDAQ", "NASDAQ-BB", "NASDAQ-OTC"
                        tWork.sSymbol = "$COMPQ"
                    Case "NYSE"
                        tWork.sSymbol = "$NYA"
                    Case Else
                        bRes = False 'We CANNOT resolve this symbol, return the default symbol
                End Select
            Case "$SECTOR"
                tWork.sSymbol = tRefSymbol.sSector
                tWork.nType = enuSymbolType.enuClassification
            Case "$GROUP"
                tWork.sSymbol = tRefSymbol.sGroup
                tWork.nType = enuSymbolType.enuClassification
            Case "$SUBGROUP"
                tWork.sSymbol = tRefSymbol.sSubGroup
                tWork.nType = enuSymbolType.enuClassification
            Case Else
                bRes = False
        End Select

        ' On failure tResolved is left untouched, so Evaluate still holds the unresolved name and
        ' falls back to ResolveSymbol.
        If bRes Then
            tResolved = tWork
            Return True
        End If

        Return False

    End Function

    Private Function SetAttributeAtDatabase(ByVal sNewValue As String) As Boolean 'Used to distinct returns
        Return True
    End Function

    Function IsQuoteBasedRule(ByVal oRule As CCriteriaRule) As Boolean
        Const FUNC_NAME As String = "IsQuoteBasedRule"
        Dim sNativeStackTrace As String = String.Empty

        Try
            ' BinarySearch needs this array sorted; a new field must go in its alphabetical place
            ' or lookups can miss it.
            Dim asFields() As String = {"CLOSE", "HIGH", "LOW", "OPEN", "VOLUME"}
            Dim nPos As Integer
            Dim sFunctionality As String

            ' Only fundamental range rules on one of these price and volume fields count; the
            ' field name is upper-cased first, so the case of FieldShortName does not matter.
            If oRule.CriteriaRuleType = enuCriteriaRuleType.enuFundamentalRangeBoth _
            Or oRule.CriteriaRuleType = enuCriteriaRuleType.enuFundamentalRangeUpperOnly _
            Or oRule.CriteriaRuleType = enuCriteriaRuleType.enuFundamentalRangeLowerOnly Then
                sFunctionality = oRule.FieldShortName.ToUpper
                nPos = Array.BinarySearch(asFields, sFunctionality)
                Return (nPos >= 0)
            End If

            Return False
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                           "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)
        End Try

    End Function

    Function BuildQuoteRuleFormula(ByVal oRule As CCriteriaRule) As String
        Const FUNC_NAME As String = "BuildQuoteRuleFormula"
        Dim sNativeStackTrace As String = String.Empty
        Try
            ' Return a formula calculation to stuff in the technical formula environment

            ' Get the range values in real numbers
            Dim adValues() As Double
            Dim dUpperValue As Double
            Dim dLowerValue As Double
            If oRule.IsUsingPercentage Then
                With goSymbolListManager
                    .GetFieldDataPoints(adValues, oRule.FieldShortName)
                    dUpperValue = .GetDataPointValue(adValues, oRule.UpperValue)
                    dLowerValue = .GetDataPointValue(adValues, oRule.LowerValue)
                End With
            Else
                dUpperValue = Convert.ToDouble(oRule.UpperValue)
                dLowerValue = Convert.ToDouble(oRule.LowerValue)
            End If

            ' Cast the data into strings
            Select Case oRule.CriteriaRuleType
                ' Field CLOSE with bounds 10 and 20 gives "CLOSE >= 10 And CLOSE <= 20"; the
                ' upper-only form gives "CLOSE <= 20" and the lower-only form "CLOSE >= 10".
                Case enuCriteriaRuleType.enuFundamentalRangeBoth
                    Return oRule.FieldShortName & " >= " & NumericToUS(dLowerValue) & " And " &
                               oRule.FieldShortName & " <= " & NumericToUS(dUpperValue)
                Case enuCriteriaRuleType.enuFundamentalRangeUpperOnly
                    Return oRule.FieldShortName & " <= " & NumericToUS(dUpperValue)
                Case enuCriteriaRuleType.enuFundamentalRangeLowerOnly
                    Return oRule.FieldShortName & " >= " & NumericToUS(dLowerValue)
                Case Else
                    ' Any other rule type throws; if the filter accepts the exception it is logged
                    ' and the function returns Nothing.
                    Throw New ApplicationException("Can't build a technical formula for other criteria than fundamental range.")
            End Select
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStackTrace)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                           "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackTrace)
        End Try

    End Function
#End Region

End Class
