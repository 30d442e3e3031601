Imports System.Runtime.InteropServices
Imports DravoNo

''' <summary>
''' COM-visible holder for shared settings and run state. The two GUIDs are the class and interface
''' identities that COM clients register against, so changing either breaks existing registrations.
''' Most members keep per-instance state. Several members instead read and write module-level
''' fields, so their values are shared by every instance in the process.
''' </summary>
<ComClass("37652996-152D-4B31-9781-BF19D4094080", "90917760-8313-4F32-B184-659AA16CB1F0")> _
Public Class CGlobals

    ''' <summary>
    ''' Selects where OT_Now takes its date and whether the last bar of data is used.
    ''' GetTestingEnvironment fixes the precedence: Lab outranks Game, and Game outranks
    ''' TestProfile. Default means the real clock and the last bar are used. The enum is private, so
    ''' its numeric values matter only inside this class.
    ''' </summary>
    Private Enum enuTestingEnvironment As Integer
        ''' <summary>
        ''' Zero is also what an unassigned variable of this enum holds. Under this value
        ''' UseLastBarOfData returns True, and OT_Now uses the clock or the loaded profile's fixed
        ''' market date.
        ''' </summary>
        enuTestingEnvironmentDefault = 0
        ''' <summary>
        ''' Chosen as soon as goGlobals.LabModeBegin is True, before Mode is even read, so it wins
        ''' over every Mode value, including Game.
        ''' </summary>
        enuTestingEnvironmentLab = 1
        ''' <summary>
        ''' Chosen when goGlobals.Mode is enuModeGame and lab mode is off. OT_Now then returns
        ''' GameMarketDate exactly as stored.
        ''' </summary>
        enuTestingEnvironmentGame = 2
        ''' <summary>
        ''' Needs three things at once: Mode is Server or Trading, a profile is loaded, and that
        ''' profile's ProfileMode is enuProfileModeTest. OT_Now then returns the profile's
        ''' MarketDate with no midnight adjustment.
        ''' </summary>
        enuTestingEnvironmentTestProfile = 3
    End Enum

    ''' <summary>
    ''' Per-instance fields. There is no constructor, so each field holds its type default (False,
    ''' 0, Nothing or the Date default) until a setter or method assigns it.
    ''' </summary>
    Private mnMode As enuMode
    ''' <summary>
    ''' Starts at 0. The class only stores and returns it, so what a limit of 0 or a negative limit
    ''' means is up to the readers of LimitBarsDaily.
    ''' </summary>
    Private mnLimitBarsDaily As Integer
    ''' <summary>
    ''' Starts False, so no instance begins in lab mode. Only the copy held by
    ''' modUtilityMain.goGlobals steers GetTestingEnvironment; on any other instance this flag is
    ''' just stored.
    ''' </summary>
    Private mbLabModeBegin As Boolean
    Private mbEazyViewEnabled As Boolean
    ''' <summary>
    ''' Backs SetupColumnPresent. Together with the next field it records column presence per
    ''' instance, with no effect inside this class.
    ''' </summary>
    Private mbSetupColumnPresent As Boolean
    Private mbLeadingIndiColumnPresent As Boolean
    Private mbAllSessions As Boolean
    ''' <summary>
    ''' Until GameMarketDate is set, OT_Now in the Game environment returns this field's default
    ''' value, midnight on 1 January of year 1.
    ''' </summary>
    Private mdGameMarketDate As Date
    ''' <summary>
    ''' Has the same default as the game date. OT_Now in the Lab environment returns it unchanged
    ''' until LabMarketDate is assigned.
    ''' </summary>
    Private mdLabMarketDate As Date
    ''' <summary>
    ''' Read directly by DisplaySymbol, NativeSymbol, DisplayGroup and NativeGroup, so the mapping
    ''' gate and the maps always belong to the same instance.
    ''' </summary>
    Private mbServerGameMode As Boolean
    Private mbGameModeShowSymbols As Boolean
    Private mbGameModeShowGroups As Boolean
    ''' <summary>
    ''' Nothing until ConfigDatabasePath is set. The path is not checked for existence here.
    ''' </summary>
    Private msConfigDatabase As String
    Private mbGroupTrader As Boolean
    ''' <summary>
    ''' The single storage behind both goIni and goIniVB6.
    ''' </summary>
    Private moIni As CIni
    ''' <summary>
    ''' mdbProfile, mdbConfig and mdbSymbols are three independent slots. Assigning one never
    ''' touches the other two.
    ''' </summary>
    Private mdbProfile As dao.Database
    Private mdbConfig As dao.Database
    Private mdbSymbols As dao.Database
    Private msSymbolDir As String
    ''' <summary>
    ''' A per-instance marker, separate from the module flag behind gbExit. Setting one leaves the
    ''' other unchanged.
    ''' </summary>
    Private mbExitStarted As Boolean
    Private mnGraphMode As enuPCDGraphMode
    Private msChartTemplate As String
    ''' <summary>
    ''' The module references in moSeasonality, moMoneyZone and moPairTrader are per instance. An
    ''' instance that never receives them returns Nothing from their getters.
    ''' </summary>
    Private moSeasonality As ISeasonalityModuleBase
    Private moMoneyZone As IMoneyZoneModuleBase
    ''' <summary>
    ''' Nothing until gcolProfiles is assigned. No member here adds to the list or sorts it.
    ''' </summary>
    Private mcolProfiles As SortedList
    Private moPairTrader As IPairTraderModuleBase
    Private mbLabShowPatterns As Boolean
    Private mbLabmodeDump As Boolean
    ''' <summary>
    ''' The lab start date and the end-of-data date are only stored and returned. OT_Now reads
    ''' LabMarketDate, not these.
    ''' </summary>
    Private mdLabModeStartDate As Date
    Private mdLabModeEndDataDate As Date
    Private mbLabModePatternStats As Boolean
    Private mbOmniScans As Boolean
    Private mbOnDemand As Boolean
    ''' <summary>
    ''' Together with mnMainCompression, this selects the object whose MakeTradeDate converts a
    ''' fixed market date in OT_Now, but only the values held by modUtilityMain.goGlobals are used
    ''' there.
    ''' </summary>
    Private mnMainPeriodicity As enuPeriodicity
    ''' <summary>
    ''' A Short, so MainCompression can hold only -32768 through 32767.
    ''' </summary>
    Private mnMainCompression As Short
    Private mbGeometryServer As Boolean
    ''' <summary>
    ''' The raw request from the BatchDownload setter. The getter combines it with the loaded
    ''' profile, so this field can be True while BatchDownload reads False.
    ''' </summary>
    Private mbBatchDownload As Boolean
    Private mbDownloadFLSymbolsOnly As Boolean
    ''' <summary>
    ''' moLoadSave, moLSNSData and moLSCSVData share the INSLoadSave type but are separate slots,
    ''' each set and read on its own.
    ''' </summary>
    Private moLoadSave As INSLoadSave
    Private moLSNSData As INSLoadSave
    Private moLSCSVData As INSLoadSave
    Private mbTraceData As Boolean
    Private mbBypassDataFilter As Boolean
    Private mnChartSpeed As enuChartSpeed
    ''' <summary>
    ''' Neither ResetAnalyzeStats nor the counter properties check this flag. They behave the same
    ''' whether it is True or False.
    ''' </summary>
    Private mbDebugStats As Boolean
    ''' <summary>
    ''' Timing counters come in count and total-time pairs. ResetAnalyzeStats clears only the
    ''' Signals, Patterns and Analysis pairs, so the FL and PS pairs keep accumulating across
    ''' resets.
    ''' </summary>
    Private mnNumRunsSignals As Integer
    Private mdTotalTimeSignals As Double
    Private mnNumRunsPatterns As Integer
    Private mdTotalTimePatterns As Double
    Private mnNumUpdatesFL As Integer
    Private mdTotalTimeUpdateFL As Double
    Private mnNumUpdatesPS As Integer
    Private mdTotalTimeUpdatePS As Double
    Private mnNumAnalysis As Integer
    Private mdTotalTimeAnalysis As Double
    ''' <summary>
    ''' Holds only a time of day, with no date part. ResetAnalyzeStats compares it against
    ''' DateTime.Now.TimeOfDay.
    ''' </summary>
    Private mTStatisticsResetTime As TimeSpan
    Private mbSWLiveInstalled As Boolean
    Private msSWLivePath As String
    ''' <summary>
    ''' Held per instance and returned unchanged by Utility. It is not linked to modUtility's module
    ''' fields.
    ''' </summary>
    Private moUtility As CUtility
    Private mnBadTicksFilter As enuBadTicksFilter
    Private mbOmniDataSplitsAdjustment As Boolean
    Private mbOmniDataDividendsAdjustment As Boolean
    Private mbOmniDataDistributionsAdjustment As Boolean
    ''' <summary>
    ''' Stored as given by OptionChainUpdateInterval. This class applies no minimum, maximum or
    ''' unit.
    ''' </summary>
    Private mnOptionChainUpdateInterval As Integer
    Private mbOptionChainStayOnTop As Boolean
    Private mbOptionChainLockSymbol As Boolean
    Private mnModelingDataUpdate As enuModelingDataUpdate
    ''' <summary>
    ''' mnRenkoCalculationPrice, mnPFCalculationPrice and mnRangeBarCalculationPrice share one enum
    ''' type but are separate fields, and each property sets only its own.
    ''' </summary>
    Private mnRenkoCalculationPrice As enuNTBCalcPrice
    Private mnPFCalculationPrice As enuNTBCalcPrice
    Private mnRangeBarCalculationPrice As enuNTBCalcPrice
    Private mbRealTimeDataFeed As Boolean
    Private mbOmniDataFeedSelected As Boolean
    Private mnOmniScanFilterTradingDays As Integer
    Private mbOmniVestPublisher As Boolean
    Private mbNirvanaInternal As Boolean
    Private mbShowOmniVestAccounts As Boolean
    Private mbSyncMarketScansLists As Boolean
    Private mbUser1MinBarsForTickData As Boolean
    Private mbAnalysisOnFormingBarsInterval_Intraday As Boolean
    Private mbAnalysisOnFormingBarsInterval_Daily As Boolean
    Private mbAnalysisPriorBarCompletionSeconds As Boolean
    Private mbDontSendOrdersPositionsToOmniVest As Boolean
    Private mbEnableServerSignals As Boolean
    Private mbShowServerVoteLineInCharts As Boolean
    ''' <summary>
    ''' Paired forward and reverse maps for symbols and for groups. AddDisplaySymbol and
    ''' AddDisplayGroup create them on first use, and keys compare case-insensitively under the
    ''' current culture. Nothing means no mapping was ever added, and the lookups treat that the
    ''' same as an empty map.
    ''' </summary>
    Private mcolSymbolToDisplaySymbol As Dictionary(Of String, String)
    ''' <summary>
    ''' Keyed by display name. It can hold more entries than the forward map, because re-mapping a
    ''' symbol leaves its old display name here.
    ''' </summary>
    Private mcolDisplaySymbolToSymbol As Dictionary(Of String, String)
    ''' <summary>
    ''' The group pair follows the same creation, case and re-mapping rules as the symbol pair
    ''' above.
    ''' </summary>
    Private mcolGroupToDisplayGroup As Dictionary(Of String, String)
    Private mcolDisplayGroupToGroup As Dictionary(Of String, String)
    ''' <summary>
    ''' The entitlement flags are set from outside and checked nowhere in this class. Nothing here
    ''' blocks a feature when they are False.
    ''' </summary>
    Private mbEntitledForOptions As Boolean
    Private mbEntitledForOmniDataDelayed As Boolean
    ''' <summary>
    ''' NirvanaId and NirvanaPassword are held as given in plain String fields and returned
    ''' unchanged.
    ''' </summary>
    Private msNirvanaId As String
    Private msNirvanaPassword As String
    Private mbOmniLanguageEnabled As Boolean
    Private mbOmniDataDelayedMode As Boolean
    ''' <summary>
    ''' Per instance, unlike KillingApplication and gbExit, which write module-level flags.
    ''' </summary>
    Private mbDrawingChart As Boolean

    ''' <summary>
    ''' Fixed list ID, returned as a string rather than a number. Like every getter here, the body
    ''' sits in a Try whose Catch runs only when FilterNativeException returns True. The filter runs
    ''' before the stack unwinds, so DravoNo.modOTError.GetExceptionPointers still refers to the live
    ''' exception. A caught exception is logged, and the getter then falls through and returns the
    ''' type default. An exception the filter rejects is not passed to LogError here and propagates
    ''' to the caller.
    ''' </summary>
    Public ReadOnly Property ALL_ANALYZED_LIST_ID() As String
        Get
            ' Declared before the Try so that both the When filter and the Catch body can use it.
            ' Whatever text it holds once the filter has run is appended to the managed stack
            ' trace under the native-stack heading.
            Dim sNativeStack As String = String.Empty
            Try
                ' A string, not an Integer, so a caller comparing it with a numeric list ID must
                ' convert one side. As text, "1" and "01" are not equal.
                Return "1"
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                ' Entering a Visual Basic Catch block fills the Err object from the caught
                ' exception. That is why Err.Number and Err.Description can be logged here beside
                ' ex itself.
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Fixed list ID, returned as a string; distinct from ALL_ANALYZED_LIST_ID and
    ''' POSITIONS_LIST_ID.
    ''' </summary>
    Public ReadOnly Property STATIC_SYMBOLS_LIST_ID() As String
        Get
            Dim sNativeStack As String = String.Empty
            Try
                ' The three fixed IDs are "0", "1" and "2", one per property. A new fixed list
                ' needs a string none of them uses, or anything keyed on the ID would confuse the
                ' two lists.
                Return "0"
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Fixed list ID, returned as a string.
    ''' </summary>
    Public ReadOnly Property POSITIONS_LIST_ID() As String
        Get
            Dim sNativeStack As String = String.Empty
            Try
                ' Same string type and handler shape as the other two fixed IDs; only the literal
                ' differs.
                Return "2"
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' GetTestingEnvironment reads modUtilityMain.goGlobals.Mode, not this field. Setting Mode on
    ''' any other instance therefore has no effect on OT_Now or UseLastBarOfData.
    ''' </summary>
    Public Property Mode() As enuMode
        Get
            Dim sNativeStack As String = String.Empty
            Try
                ' Until the setter runs, this returns the zero value of enuMode, because the field
                ' is never initialized.
                Return mnMode
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As enuMode)
            ' Setters store the value without checks and have no Try. Any exception raised while
            ' setting goes straight to the caller.
            mnMode = value
        End Set
    End Property

    ''' <summary>
    ''' A plain per-instance flag. The getter returns the field and the setter overwrites it, and no
    ''' other member of this class reads it.
    ''' </summary>
    Public Property OmniVestPublisher() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbOmniVestPublisher
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            mbOmniVestPublisher = value
        End Set
    End Property

    ''' <summary>
    ''' Follows the same plain per-instance flag pattern; the value matters only to callers that
    ''' read NirvanaInternal.
    ''' </summary>
    Public Property NirvanaInternal() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbNirvanaInternal
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            mbNirvanaInternal = value
        End Set
    End Property

    ''' <summary>
    ''' RealTimeDataFeed, OmniDataFeedSelected and OmniDataDelayedMode are independent flags.
    ''' Setting one never changes another, and no combination of them is checked here.
    ''' </summary>
    Public Property RealTimeDataFeed() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbRealTimeDataFeed
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            mbRealTimeDataFeed = value
        End Set
    End Property

    Public Property OmniDataFeedSelected() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbOmniDataFeedSelected
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            mbOmniDataFeedSelected = value
        End Set
    End Property

    Public Property OmniDataDelayedMode() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbOmniDataDelayedMode
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            mbOmniDataDelayedMode = value
        End Set
    End Property

    ''' <summary>
    ''' A per-instance flag with no effect inside this class.
    ''' </summary>
    Public Property OmniLanguageEnabled() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbOmniLanguageEnabled
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            mbOmniLanguageEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' Maps a data-source name to a one-letter format code by case-insensitive prefix under the
    ''' current culture. The checks run in order and the first match wins. No prefix here is a
    ''' prefix of another, so order matters only if a new entry extends an existing one. Unmatched
    ''' names give "". A Nothing argument makes StartsWith throw, and that exception goes through
    ''' the filter like any other; if caught, the result is Nothing, not "".
    ''' </summary>
    Public Function GetDataSourceFormat(ByVal sDataSource As String) As String
        Dim sNativeStack As String = String.Empty
        Try
            ' For example, "OmniData" and "OMNI" both give "B". "CSI" and "CSV" differ only in
            ' their third letter, so both are matched in full.
            If sDataSource.StartsWith("omni", StringComparison.CurrentCultureIgnoreCase) Then
                ' Only the start of the name is tested, so anything after these four letters, such
                ' as a suffix, does not change the code.
                Return "B"
            ElseIf sDataSource.StartsWith("Metastock", StringComparison.CurrentCultureIgnoreCase) Then
                Return "M"
            ElseIf sDataSource.StartsWith("AIQ", StringComparison.CurrentCultureIgnoreCase) Then
                Return "A"
            ElseIf sDataSource.StartsWith("Worden", StringComparison.CurrentCultureIgnoreCase) Then
                Return "W"
            ElseIf sDataSource.StartsWith("CSI", StringComparison.CurrentCultureIgnoreCase) Then
                ' Swapping this branch with the next would not change any result, because no name
                ' can start with both of these three-letter prefixes.
                Return "C"
            ElseIf sDataSource.StartsWith("CSV", StringComparison.CurrentCultureIgnoreCase) Then
                Return "V"
            End If
            ' Reached when no prefix matches. This includes the empty string, which starts with
            ' none of these non-empty prefixes.
            Return ""
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Folder name per data source, using the same prefix rules as GetDataSourceFormat. Metastock
    ''' and CSI have a format code but no entry here, so they get "" from this method and 0 from
    ''' GetDataSourceID. Adding a source means updating all three methods together.
    ''' </summary>
    Public Function GetDataSourcePath(ByVal sDataSource As String) As String
        Dim sNativeStack As String = String.Empty
        Try
            ' Tested first, as in GetDataSourceFormat, but this chain has only four entries.
            If sDataSource.StartsWith("omni", StringComparison.CurrentCultureIgnoreCase) Then
                Return "OMNIDATA"
            ElseIf sDataSource.StartsWith("AIQ", StringComparison.CurrentCultureIgnoreCase) Then
                Return "AIQ 32"
            ElseIf sDataSource.StartsWith("Worden", StringComparison.CurrentCultureIgnoreCase) Then
                ' Unlike the first and last entries, the folder name returned here is not the
                ' matched prefix, so it cannot be rebuilt from the source name.
                Return "TC2000 V4"
            ElseIf sDataSource.StartsWith("CSV", StringComparison.CurrentCultureIgnoreCase) Then
                Return "CSV"
            End If
            ' Returned both for unmatched names and for the two sources that have a format code
            ' but no folder. A caller cannot tell these cases apart from this value alone.
            Return ""
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Numeric ID per data source, using the same prefix rules. Any unmatched name gets 0,
    ''' including Metastock and CSI.
    ''' </summary>
    Public Function GetDataSourceID(ByVal sDataSource As String) As Integer
        Dim sNativeStack As String = String.Empty
        Try
            If sDataSource.StartsWith("omni", StringComparison.CurrentCultureIgnoreCase) Then
                ' Each matched source gets a distinct value and none of them is 0, so 0 marks
                ' every unmatched name.
                Return 1010
            ElseIf sDataSource.StartsWith("AIQ", StringComparison.CurrentCultureIgnoreCase) Then
                Return 1002
            ElseIf sDataSource.StartsWith("Worden", StringComparison.CurrentCultureIgnoreCase) Then
                Return 1001
            ElseIf sDataSource.StartsWith("CSV", StringComparison.CurrentCultureIgnoreCase) Then
                Return 1003
            End If
            ' Also reached for the empty string. A caught exception also yields 0, because the
            ' Function then ends without a Return.
            Return 0
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Stored as given; this class applies no range check.
    ''' </summary>
    Public Property LimitBarsDaily() As Integer
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mnLimitBarsDaily
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Integer)
            ' Zero and negative values are kept as well; this setter does not clamp.
            mnLimitBarsDaily = value
        End Set
    End Property

    Public Property ChartSpeed() As enuChartSpeed
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mnChartSpeed
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As enuChartSpeed)
            ' Any value of the underlying type is accepted, including numbers that match no named
            ' member of enuChartSpeed.
            mnChartSpeed = value
        End Set
    End Property

    ''' <summary>
    ''' GetTestingEnvironment checks this flag first, on modUtilityMain.goGlobals. While it is True,
    ''' OT_Now returns LabMarketDate and UseLastBarOfData returns False, whatever Mode is.
    ''' </summary>
    Public Property LabModeBegin() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbLabModeBegin
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            ' GetTestingEnvironment recomputes on every call, so setting this on goGlobals changes
            ' the next OT_Now result, with nothing cached to refresh.
            mbLabModeBegin = value
        End Set
    End Property

    Public Property EazyViewEnabled() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbEazyViewEnabled
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            mbEazyViewEnabled = value
        End Set
    End Property

    Public Property SetupColumnPresent() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbSetupColumnPresent
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            mbSetupColumnPresent = value
        End Set
    End Property

    ''' <summary>
    ''' The backing field has the shorter name mbLeadingIndiColumnPresent. The property name is what
    ''' COM clients see.
    ''' </summary>
    Public Property LeadingIndicatorColumnPresent() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbLeadingIndiColumnPresent
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            mbLeadingIndiColumnPresent = value
        End Set
    End Property

    ''' <summary>
    ''' A per-instance flag that nothing else in this class reads.
    ''' </summary>
    Public Property AllSessions() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbAllSessions
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            mbAllSessions = value
        End Set
    End Property

    ''' <summary>
    ''' The property name is singular while its field is mbOmniDataSplitsAdjustment. This flag and
    ''' the next two adjustment flags are independent of one another.
    ''' </summary>
    Public Property OmniDataSplitAdjustment() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbOmniDataSplitsAdjustment
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            mbOmniDataSplitsAdjustment = value
        End Set
    End Property

    Public Property OmniDataDividendsAdjustment() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbOmniDataDividendsAdjustment
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            mbOmniDataDividendsAdjustment = value
        End Set
    End Property

    Public Property OmniDataDistributionsAdjustment() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbOmniDataDistributionsAdjustment
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            mbOmniDataDistributionsAdjustment = value
        End Set
    End Property

    ''' <summary>
    ''' Gates all four display and native name lookups. While it is False they return their input
    ''' unchanged, even when the maps hold entries. The lookups read this instance's field, unlike
    ''' OT_Now, which goes through modUtilityMain.goGlobals.
    ''' </summary>
    Public Property ServerGameMode() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbServerGameMode
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            ' Turning this off leaves the maps intact, so switching it back on restores the
            ' earlier mappings at once.
            mbServerGameMode = value
        End Set
    End Property

    ''' <summary>
    ''' Not consulted by DisplaySymbol or DisplayGroup. Their results depend only on ServerGameMode
    ''' and the maps.
    ''' </summary>
    Public Property GameModeShowSymbols() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbGameModeShowSymbols
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            mbGameModeShowSymbols = value
        End Set
    End Property

    ''' <summary>
    ''' Like GameModeShowSymbols, this is only stored; the group lookups ignore it.
    ''' </summary>
    Public Property GameModeShowGroups() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbGameModeShowGroups
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            mbGameModeShowGroups = value
        End Set
    End Property

    Public Property BadTicksFilter() As enuBadTicksFilter
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mnBadTicksFilter
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As enuBadTicksFilter)
            ' Any value of the underlying type is stored, whether or not it is a named member.
            mnBadTicksFilter = value
        End Set
    End Property

    ''' <summary>
    ''' Returned by OT_Now only when the environment is Game, and only from
    ''' modUtilityMain.goGlobals.
    ''' </summary>
    Public Property GameMarketDate() As Date
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mdGameMarketDate
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Date)
            ' Kept with its time of day. Unlike the profile path in OT_Now, no midnight shift or
            ' MakeTradeDate conversion is applied before OT_Now returns it.
            mdGameMarketDate = value
        End Set
    End Property

    ''' <summary>
    ''' Returned by OT_Now only when LabModeBegin is True on modUtilityMain.goGlobals.
    ''' </summary>
    Public Property LabMarketDate() As Date
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mdLabMarketDate
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Date)
            ' Stored unchanged. OT_Now returns it as is in the Lab environment, even when its time
            ' of day is midnight.
            mdLabMarketDate = value
        End Set
    End Property

    ''' <summary>
    ''' Stores a string only. Setting it does not open or replace gdbConfig.
    ''' </summary>
    Public Property ConfigDatabasePath() As String
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return msConfigDatabase
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As String)
            ' Nothing, an empty string and a path that does not exist are all stored the same way.
            msConfigDatabase = value
        End Set
    End Property

    ''' <summary>
    ''' The DAO-typed members are marked non-CLS-compliant so that they are exempt if the assembly
    ''' declares CLS compliance. This class stores the Database references but never opens or closes
    ''' them.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Property gdbProfile() As dao.Database
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mdbProfile
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As dao.Database)
            ' Assigning a new reference drops this instance's hold on the previous Database but
            ' does not close it.
            mdbProfile = value
        End Set
    End Property

    ''' <summary>
    ''' Same storage-only behavior as gdbProfile, here for the configuration database. Setting
    ''' ConfigDatabasePath does not change it.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Property gdbConfig() As dao.Database
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mdbConfig
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As dao.Database)
            mdbConfig = value
        End Set
    End Property

    Public Property GroupTrader() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbGroupTrader
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            ' A per-instance flag, stored and returned without checks.
            mbGroupTrader = value
        End Set
    End Property

    ''' <summary>
    ''' Not backed by a field here. It reads and writes modOTError.gbExitingApplication, so the
    ''' value is shared by every instance and by anything else using that module flag. ExitStarted,
    ''' by contrast, is per instance.
    ''' </summary>
    Public Property gbExit() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                ' Reads the module flag each time rather than a copy, so a change made by any
                ' other code appears here immediately.
                Return modOTError.gbExitingApplication
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            ' Written directly to the module field, so every CGlobals instance reading gbExit sees
            ' the change at once.
            modOTError.gbExitingApplication = value
        End Set
    End Property

    Public Property ExitStarted() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbExitStarted
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            ' Setting this does not set gbExit, and setting gbExit does not set this.
            mbExitStarted = value
        End Set
    End Property

    Public Property LabShowPatterns() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbLabShowPatterns
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            mbLabShowPatterns = value
        End Set
    End Property

    Public Property LabmodeDump() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbLabmodeDump
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            mbLabmodeDump = value
        End Set
    End Property

    Public Property LabModeStartDate() As Date
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mdLabModeStartDate
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Date)
            mdLabModeStartDate = value
        End Set
    End Property

    ''' <summary>
    ''' Not used by OT_Now or GetTestingEnvironment; only callers read it.
    ''' </summary>
    Public Property LabModeEndDataDate() As Date
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mdLabModeEndDataDate
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Date)
            mdLabModeEndDataDate = value
        End Set
    End Property

    Public Property LabModePatternStats() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbLabModePatternStats
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            mbLabModePatternStats = value
        End Set
    End Property

    Public Property OmniScans() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbOmniScans
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            mbOmniScans = value
        End Set
    End Property

    Public Property OnDemand() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbOnDemand
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            mbOnDemand = value
        End Set
    End Property

    ''' <summary>
    ''' Also feeds OT_Now's fixed-market-date path, where it is read through
    ''' modUtilityMain.goGlobals.
    ''' </summary>
    Public Property MainPeriodicity() As enuPeriodicity
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mnMainPeriodicity
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As enuPeriodicity)
            ' Read from goGlobals only when OT_Now takes the fixed-market-date path. The values
            ' held by other instances are never used there.
            mnMainPeriodicity = value
        End Set
    End Property

    ''' <summary>
    ''' Also feeds OT_Now's fixed-market-date path, where it is read through
    ''' modUtilityMain.goGlobals.
    ''' </summary>
    Public Property MainCompression() As Short
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mnMainCompression
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Short)
            ' A wider Integer must be narrowed before it reaches this setter, and converting a
            ' value outside the Short range raises an overflow at the caller.
            mnMainCompression = value
        End Set
    End Property

    Public Property SymbolDir() As String
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return msSymbolDir
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As String)
            ' Stored as given, with no trailing separator added or removed.
            msSymbolDir = value
        End Set
    End Property

    ''' <summary>
    ''' The DAO reference for symbols, stored per instance alongside gdbProfile and gdbConfig.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Property gdbSymbols() As dao.Database
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mdbSymbols
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As dao.Database)
            mdbSymbols = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the stored SortedList itself, not a copy. Changes made through the returned list are
    ''' seen by every holder of this object.
    ''' </summary>
    Public Property gcolProfiles() As SortedList
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mcolProfiles
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As SortedList)
            ' Stores the caller's reference, so later changes the caller makes to that same list
            ' show up through this getter.
            mcolProfiles = value
        End Set
    End Property

    ''' <summary>
    ''' Reads modMain.goMouse through CType to CBusy, but the setter stores its value without a
    ''' cast. If the stored object cannot convert to CBusy, the get throws InvalidCastException into
    ''' the filter.
    ''' </summary>
    <Obsolete("Use goMouse directly!")> _
    Public Property goMouseVB6() As CBusy
        Get
            Dim sNativeStack As String = String.Empty
            Try
                ' CType on Nothing returns Nothing, so an unassigned goMouse reads as Nothing
                ' rather than throwing.
                Return CType(modMain.goMouse, CBusy)
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As CBusy)
            ' Writes the module field the getter reads, so every instance sees the new value.
            ' Nothing is stored as is.
            modMain.goMouse = value
        End Set
    End Property

    ''' <summary>
    ''' goIni and goIniVB6 share the single moIni field. Setting either one replaces what both
    ''' return.
    ''' </summary>
    Public Property goIni() As CIni
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return moIni
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As CIni)
            ' Replacing the CIni here also changes what goIniVB6 returns.
            moIni = value
        End Set
    End Property

    ''' <summary>
    ''' The setter casts to CIni. An INSINI that is not a CIni throws InvalidCastException straight
    ''' to the caller, because setters have no Try. Nothing passes through the cast and clears goIni
    ''' as well.
    ''' </summary>
    <Obsolete("Please use goIni / CIni")> _
    Public Property goIniVB6() As INSINI
        Get
            Dim sNativeStack As String = String.Empty
            Try
                ' Returns the same object held for goIni, seen through the INSINI type.
                Return moIni
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As INSINI)
            moIni = CType(value, CIni)
        End Set
    End Property

    Public Property goSeasonalityModule() As ISeasonalityModuleBase
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return moSeasonality
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As ISeasonalityModuleBase)
            ' Per instance, so goSeasonalityModule on another CGlobals keeps its own reference.
            moSeasonality = value
        End Set
    End Property

    Public Property goMoneyZoneModule() As IMoneyZoneModuleBase
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return moMoneyZone
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As IMoneyZoneModuleBase)
            moMoneyZone = value
        End Set
    End Property

    Public Property goPairTraderModule() As IPairTraderModuleBase
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return moPairTrader
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As IPairTraderModuleBase)
            moPairTrader = value
        End Set
    End Property

    ''' <summary>
    ''' This property, goOmniDataBatchDownload, goOptionsDataManager and goMarketScans store nothing
    ''' on the instance. They pass through to modUtilityMain fields, so each value is process-wide.
    ''' </summary>
    Public Property goOmniDataDownload() As IOmniDataDownload
        Get
            Dim sNativeStack As String = String.Empty
            Try
                ' The module field is read on each call, so the current value is returned even if
                ' another instance replaced it.
                Return modUtilityMain.goOmniDataDownload
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As IOmniDataDownload)
            ' Replaces the module field for the whole process, not just for this instance.
            modUtilityMain.goOmniDataDownload = value
        End Set
    End Property

    Public Property goOmniDataBatchDownload() As IOmniDataBatchDownload
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return modUtilityMain.goOmniDataBatchDownload
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As IOmniDataBatchDownload)
            modUtilityMain.goOmniDataBatchDownload = value
        End Set
    End Property

    Public Property goOptionsDataManager() As IOptionsDataManager
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return modUtilityMain.goOptionsDataManager
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As IOptionsDataManager)
            modUtilityMain.goOptionsDataManager = value
        End Set
    End Property

    Public Property goMarketScans() As IMarketScans
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return modUtilityMain.goMarketScans
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As IMarketScans)
            ' Writes the module field, so goMarketScans on any instance returns the new value.
            modUtilityMain.goMarketScans = value
        End Set
    End Property

    Public Property TraceData() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbTraceData
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            mbTraceData = value
        End Set
    End Property

    Public Property BypassDataFilter() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbBypassDataFilter
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            mbBypassDataFilter = value
        End Set
    End Property

    Public Property DebugStats() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                ' ResetAnalyzeStats clears the counters whether or not this flag is set.
                Return mbDebugStats
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            mbDebugStats = value
        End Set
    End Property

    Public Property NumRunsSignals() As Integer
        Get
            Dim sNativeStack As String = String.Empty
            Try
                ' Returns the count since the last reset; ResetAnalyzeStats sets it back to 0.
                Return mnNumRunsSignals
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Integer)
            ' The setter overwrites the value, so counting a run takes a separate read and write
            ' through this property.
            mnNumRunsSignals = value
        End Set
    End Property

    Public Property TotalTimeSignals() As Double
        Get
            Dim sNativeStack As String = String.Empty
            Try
                ' Paired with NumRunsSignals. With a count of 4 and a total of 2.0, the average
                ' per run is 2.0 / 4 = 0.5 in whatever unit the total is kept in. After a reset
                ' both are 0, so a caller that divides must handle a zero count.
                Return mdTotalTimeSignals
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Double)
            mdTotalTimeSignals = value
        End Set
    End Property

    Public Property NumRunsPatterns() As Integer
        Get
            Dim sNativeStack As String = String.Empty
            Try
                ' Cleared to 0 by ResetAnalyzeStats together with TotalTimePatterns.
                Return mnNumRunsPatterns
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Integer)
            mnNumRunsPatterns = value
        End Set
    End Property

    Public Property TotalTimePatterns() As Double
        Get
            Dim sNativeStack As String = String.Empty
            Try
                ' Paired with NumRunsPatterns and cleared with it.
                Return mdTotalTimePatterns
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Double)
            mdTotalTimePatterns = value
        End Set
    End Property

    Public Property NumUpdatesFL() As Integer
        Get
            Dim sNativeStack As String = String.Empty
            Try
                ' Not cleared by ResetAnalyzeStats. Only an assignment through this setter brings
                ' it back to 0.
                Return mnNumUpdatesFL
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Integer)
            mnNumUpdatesFL = value
        End Set
    End Property

    Public Property TotalTimeUpdateFL() As Double
        Get
            Dim sNativeStack As String = String.Empty
            Try
                ' Like NumUpdatesFL, this survives ResetAnalyzeStats, so it keeps growing for as
                ' long as callers add to it.
                Return mdTotalTimeUpdateFL
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Double)
            mdTotalTimeUpdateFL = value
        End Set
    End Property

    Public Property NumUpdatesPS() As Integer
        Get
            Dim sNativeStack As String = String.Empty
            Try
                ' Not cleared by ResetAnalyzeStats.
                Return mnNumUpdatesPS
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Integer)
            mnNumUpdatesPS = value
        End Set
    End Property

    Public Property TotalTimeUpdatePS() As Double
        Get
            Dim sNativeStack As String = String.Empty
            Try
                ' Survives ResetAnalyzeStats, together with NumUpdatesPS.
                Return mdTotalTimeUpdatePS
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Double)
            mdTotalTimeUpdatePS = value
        End Set
    End Property

    Public Property NumAnalysis() As Integer
        Get
            Dim sNativeStack As String = String.Empty
            Try
                ' Cleared by ResetAnalyzeStats together with TotalTimeAnalysis.
                Return mnNumAnalysis
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Integer)
            mnNumAnalysis = value
        End Set
    End Property

    Public Property TotalTimeAnalysis() As Double
        Get
            Dim sNativeStack As String = String.Empty
            Try
                ' Paired with NumAnalysis; both return to 0 on a reset that passes the gate.
                Return mdTotalTimeAnalysis
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Double)
            mdTotalTimeAnalysis = value
        End Set
    End Property

    ''' <summary>
    ''' Setting this moves the starting point of the frequency gate in ResetAnalyzeStats.
    ''' </summary>
    Public Property StatisticsResetTime() As TimeSpan
        Get
            Dim sNativeStack As String = String.Empty
            Try
                ' Until the first reset or assignment this is TimeSpan.Zero, so gated calls that
                ' read it from goGlobals measure elapsed time from midnight.
                Return mTStatisticsResetTime
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As TimeSpan)
            ' ResetAnalyzeStats adds only one day to a negative difference. If the span stored on
            ' goGlobals exceeds the current time of day by more than a day, the difference stays
            ' negative, and every gated reset exits until a call with a frequency of zero or less
            ' stamps a new time.
            mTStatisticsResetTime = value
        End Set
    End Property

    ''' <summary>
    ''' Clears the Signals, Patterns and Analysis counts and total times, then stamps the reset
    ''' time. An nMinutesFrequency of zero or less resets unconditionally. Any positive value
    ''' switches on the gate below, which requires more than that many minutes since the last reset.
    ''' </summary>
    Public Sub ResetAnalyzeStats(ByVal nMinutesFrequency As Integer)
        Dim sNativeStack As String = String.Empty
        Try
            ' A frequency of zero or less skips the clock and goGlobals entirely, so that path
            ' works even when goGlobals is not yet assigned.
            If nMinutesFrequency > 0 Then
                ' Elapsed time is measured against modUtilityMain.goGlobals.StatisticsResetTime,
                ' not this instance's field. For example, with a frequency of 30, a last reset at
                ' 10:00:00 and a call at 10:20:00 give 20 minutes, so the call exits. A call at
                ' 10:31:00 gives 31 minutes and resets. Only time of day is compared; a negative
                ' difference is treated as a pass through midnight and a full day is added.
                Dim dElapsedMinutes As Double = DateTime.Now.TimeOfDay.Subtract(modUtilityMain.goGlobals.StatisticsResetTime).TotalMinutes
                ' In the midnight case, take a last reset at 23:50 and a call at 00:10. The
                ' difference is 10 - 1430 = -1420 minutes, and adding 1440 gives 20.
                If dElapsedMinutes < 0 Then
                    dElapsedMinutes += TimeSpan.FromDays(1).TotalMinutes
                End If
                ' Equality does not pass. With a frequency of 30, exactly 30.0 elapsed minutes
                ' exits, while 30.5 resets. The Integer frequency is widened to Double for the
                ' comparison.
                If Not dElapsedMinutes > nMinutesFrequency Then
                    ' Leaves every counter and the reset stamp unchanged, so repeated early calls
                    ' do not push the window forward.
                    Exit Sub
                End If
            End If
            ' The FL and PS counters are not touched here.
            mdTotalTimeSignals = 0
            mnNumRunsSignals = 0
            mdTotalTimePatterns = 0
            mnNumRunsPatterns = 0
            mdTotalTimeAnalysis = 0
            ' These lines clear this instance's counters, and the stamp below is written to this
            ' instance too, while the gate above read goGlobals. On any other instance, later
            ' gated calls keep measuring from goGlobals' own stamp.
            mnNumAnalysis = 0
            ' Stamped last, after every counter is zero, so the next gated call measures from this
            ' moment.
            mTStatisticsResetTime = DateTime.Now.TimeOfDay
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            ' When goGlobals is Nothing and the frequency is positive, the failure happens at the
            ' elapsed-time read, before any counter is cleared.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Sub

    Public Property BatchDownload() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                ' With a profile loaded, the result is True only if the stored flag is set and the
                ' profile is an EOD profile. Without a profile, the stored flag is returned as is.
                ' Reading back right after setting True can therefore give False, whenever the
                ' loaded profile's IsEODProfile is False.
                If Not modGlobals.goProfile Is Nothing Then
                    ' A stored True gives False with a profile whose IsEODProfile is False, and
                    ' True with one whose IsEODProfile is True. A stored False gives False either
                    ' way, and AndAlso then skips reading IsEODProfile.
                    Return mbBatchDownload AndAlso modGlobals.goProfile.IsEODProfile
                End If
                ' With no profile loaded, a stored True reads True now. It can read False later,
                ' without any new assignment, once a profile whose IsEODProfile is False is
                ' loaded.
                Return mbBatchDownload
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            ' Stores the raw request; the profile check applies only when the value is read.
            mbBatchDownload = value
        End Set
    End Property

    Public Property DownloadFLSymbolsOnly() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbDownloadFLSymbolsOnly
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            mbDownloadFLSymbolsOnly = value
        End Set
    End Property

    Public Property GeometryServer() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbGeometryServer
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            mbGeometryServer = value
        End Set
    End Property

    Public Property goLoadSave() As INSLoadSave
        Get
            Dim sNativeStack As String = String.Empty
            Try
                ' Per instance. goLSNSData and goLSCSVData are separate slots and are not derived
                ' from this one.
                Return moLoadSave
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As INSLoadSave)
            moLoadSave = value
        End Set
    End Property

    Public Property goLSNSData() As INSLoadSave
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return moLSNSData
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As INSLoadSave)
            moLSNSData = value
        End Set
    End Property

    Public Property goLSCSVData() As INSLoadSave
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return moLSCSVData
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As INSLoadSave)
            moLSCSVData = value
        End Set
    End Property

    ''' <summary>
    ''' The version literals below are independent strings, and none is derived from another.
    ''' Changing one does not change the rest.
    ''' </summary>
    Public ReadOnly Property DISPLAY_VER() As String
        Get
            Dim sNativeStack As String = String.Empty
            Try
                ' Includes a minor part after the dot, while PRODUCT_MAJOR holds only the major
                ' number.
                Return "10.0"
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
    End Property

    Public ReadOnly Property PRODUCT_MAJOR() As String
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return "10"
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
    End Property

    Public ReadOnly Property PRODUCT_DRIVE() As String
        Get
            Dim sNativeStack As String = String.Empty
            Try
                ' A drive letter with its colon and no trailing separator, so anything joining a
                ' path to it has to supply the separator.
                Return "V:"
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
    End Property

    Public ReadOnly Property PRODUCT_VERSION_RELEASE() As String
        Get
            Dim sNativeStack As String = String.Empty
            Try
                ' REVISION converts this text with CInt, so it must stay a whole-number string.
                ' Text that CInt cannot parse makes REVISION throw into its filter, and if the
                ' filter accepts the exception, REVISION returns 0.
                Return "6"
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Matches the "100" suffix of the DravoNo and VTUtility100 namespaces used by this file.
    ''' </summary>
    Public ReadOnly Property PRODUCT_DISPLAY_VER() As String
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return "100"
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
    End Property

    Public ReadOnly Property REVISION_LETTER() As String
        Get
            Dim sNativeStack As String = String.Empty
            Try
                ' A single letter returned as a String. Nothing in this class combines it with the
                ' numeric version parts.
                Return "G"
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
    End Property

    Public ReadOnly Property BUILD_NUMBER() As Integer
        Get
            Dim sNativeStack As String = String.Empty
            Try
                ' Parsed from a string literal. REVISION repeats the same "50" instead of reading
                ' this property, so a new build number has to be changed in both places.
                Return CInt("50")
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
    End Property

    Public ReadOnly Property REVISION() As Integer
        Get
            Dim sNativeStack As String = String.Empty
            Try
                ' The release number times 1000, plus the build number. "6" and "50" give 6 * 1000
                ' + 50 = 6050. The build part must stay below 1000, or it runs into the next
                ' release's range: release 6, build 1000 gives 7000, the same as release 7, build
                ' 0.
                Return CInt(PRODUCT_VERSION_RELEASE) * 1000 + CInt("50")
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
    End Property

    Public ReadOnly Property BUILD_OFFSET() As Integer
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return 0
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
    End Property

    Public ReadOnly Property RELEASE_TYPE() As enuReleaseType
        Get
            Dim sNativeStack As String = String.Empty
            Try
                ' Always the same enum member. There is no setter, so the release type cannot be
                ' changed at run time through this class.
                Return enuReleaseType.enuReleaseTypeRelease
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
    End Property

    Public Property GraphMode() As enuPCDGraphMode
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mnGraphMode
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As enuPCDGraphMode)
            mnGraphMode = value
        End Set
    End Property

    Public Property ChartTemplate() As String
        Get
            Dim sNativeStack As String = String.Empty
            Try
                ' Stored as given; no template is loaded or checked when this is set.
                Return msChartTemplate
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As String)
            msChartTemplate = value
        End Set
    End Property

    ''' <summary>
    ''' AutoTesting and InternetTimeOut pass through to modMain fields, so their values are
    ''' process-wide.
    ''' </summary>
    Public Property AutoTesting() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                ' Read from the module field on every call, so all instances report the same
                ' value.
                Return modMain.gbAutoTesting
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            modMain.gbAutoTesting = value
        End Set
    End Property

    Public Property InternetTimeOut() As Integer
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return modMain.gnInternetTimeOut
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Integer)
            ' There is no range check, so zero and negative values go straight into the module
            ' field shared by the process.
            modMain.gnInternetTimeOut = value
        End Set
    End Property

    Public Property Utility() As CUtility
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return moUtility
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As CUtility)
            moUtility = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only view of modUtilityMain.goEventProcessingManager; it cannot be replaced through
    ''' this class.
    ''' </summary>
    Public ReadOnly Property EventProcessingManager() As CEventProcessingManager
        Get
            Dim sNativeStack As String = String.Empty
            Try
                ' Returns the module field as it is at the time of the call, with nothing cached
                ' on the instance.
                Return modUtilityMain.goEventProcessingManager
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' goBrokerManager, goAlertManager and goMainWindow pass through to modUtilityMain fields.
    ''' Obsolete only produces a compile-time warning for .NET callers; the members still work.
    ''' </summary>
    <Obsolete(".Net should use goBrokerManager directly!")> _
    Public Property goBrokerManager() As IBrokerManager
        Get
            Dim sNativeStack As String = String.Empty
            Try
                ' Reads the module field on each call, so a broker manager assigned anywhere in
                ' the process is returned here.
                Return modUtilityMain.goBrokerManager
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As IBrokerManager)
            ' Replaces the process-wide broker manager, not a per-instance copy.
            modUtilityMain.goBrokerManager = value
        End Set
    End Property

    <Obsolete(".Net should use goAlertManager directly!")> _
    Public Property goAlertManager() As IAlertManager
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return modUtilityMain.goAlertManager
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As IAlertManager)
            ' Replaces the module field for every instance.
            modUtilityMain.goAlertManager = value
        End Set
    End Property

    <Obsolete(".Net should use goMainWindow directly!")> _
    Public Property goMainWindow() As IWindowInfo
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return modUtilityMain.goMainWindow
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As IWindowInfo)
            ' The same process-wide replacement, for the main window.
            modUtilityMain.goMainWindow = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only pass-through to modUtilityMain.goEasySetupManager.
    ''' </summary>
    <Obsolete("Intented for VB6 access only - .Net should use goMainWindow directly!")> _
    Public ReadOnly Property EasySetupsManagerVB6() As IEasySetupManager
        Get
            Dim sNativeStack As String = String.Empty
            Try
                ' There is no setter, so the manager can be replaced only through modUtilityMain.
                Return modUtilityMain.goEasySetupManager
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
    End Property

    Public ReadOnly Property SWLiveInstalled() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbSWLiveInstalled
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
    End Property

    Public ReadOnly Property SWLivePath() As String
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return msSWLivePath
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
    End Property

    Public Property OptionChainUpdateInterval() As Integer
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mnOptionChainUpdateInterval
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Integer)
            ' Stored as given, so zero and negative intervals are kept.
            mnOptionChainUpdateInterval = value
        End Set
    End Property

    Public Property OptionChainStayOnTop() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbOptionChainStayOnTop
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            mbOptionChainStayOnTop = value
        End Set
    End Property

    Public Property OptionChainLockSymbol() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbOptionChainLockSymbol
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            mbOptionChainLockSymbol = value
        End Set
    End Property

    Public Property ModelingDataUpdate() As enuModelingDataUpdate
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mnModelingDataUpdate
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As enuModelingDataUpdate)
            ' Any value of the underlying type is accepted, whether or not it is a named member.
            mnModelingDataUpdate = value
        End Set
    End Property

    Public Property RenkoCalculationPrice() As enuNTBCalcPrice
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mnRenkoCalculationPrice
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As enuNTBCalcPrice)
            ' Sets only the Renko price; the range-bar and PF prices keep their values.
            mnRenkoCalculationPrice = value
        End Set
    End Property

    Public Property RangeBarCalculationPrice() As enuNTBCalcPrice
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mnRangeBarCalculationPrice
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As enuNTBCalcPrice)
            mnRangeBarCalculationPrice = value
        End Set
    End Property

    Public Property PFCalculationPrice() As enuNTBCalcPrice
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mnPFCalculationPrice
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As enuNTBCalcPrice)
            mnPFCalculationPrice = value
        End Set
    End Property

    Public Property OmniScanFilterTradingDays() As Integer
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mnOmniScanFilterTradingDays
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Integer)
            ' There is no range check, so a negative day count is stored as given.
            mnOmniScanFilterTradingDays = value
        End Set
    End Property

    Public Property ShowOmniVestAccounts() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbShowOmniVestAccounts
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            mbShowOmniVestAccounts = value
        End Set
    End Property

    Public Property EnableServerSignals() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbEnableServerSignals
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            mbEnableServerSignals = value
        End Set
    End Property

    Public Property EntitledForOptions() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbEntitledForOptions
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            ' Setting this does not enable or disable anything inside this class.
            mbEntitledForOptions = value
        End Set
    End Property

    Public Property EntitledForOmniDataDelayed() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbEntitledForOmniDataDelayed
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            mbEntitledForOmniDataDelayed = value
        End Set
    End Property

    Public Property NirvanaId() As String
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return msNirvanaId
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As String)
            ' Stored as given, including Nothing or an empty string.
            msNirvanaId = value
        End Set
    End Property

    Public Property NirvanaPassword() As String
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return msNirvanaPassword
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As String)
            ' Held and returned as the same plain string; this class does not transform it.
            msNirvanaPassword = value
        End Set
    End Property

    Public Property ShowServerVoteLineInCharts() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbShowServerVoteLineInCharts
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            mbShowServerVoteLineInCharts = value
        End Set
    End Property

    Public Property SyncMarketScansLists() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbSyncMarketScansLists
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            mbSyncMarketScansLists = value
        End Set
    End Property

    Public Property User1MinBarsForTickData() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbUser1MinBarsForTickData
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            mbUser1MinBarsForTickData = value
        End Set
    End Property

    Public Property DontSendOrdersPositionsToOmniVest() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbDontSendOrdersPositionsToOmniVest
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            mbDontSendOrdersPositionsToOmniVest = value
        End Set
    End Property

    Public Property AnalysisOnFormingBarsInterval_Intraday() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbAnalysisOnFormingBarsInterval_Intraday
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            ' The intraday and daily forming-bar flags are independent, so setting one leaves the
            ' other unchanged.
            mbAnalysisOnFormingBarsInterval_Intraday = value
        End Set
    End Property

    Public Property AnalysisOnFormingBarsInterval_Daily() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbAnalysisOnFormingBarsInterval_Daily
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            mbAnalysisOnFormingBarsInterval_Daily = value
        End Set
    End Property

    Public Property AnalysisPriorBarCompletionSeconds() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbAnalysisPriorBarCompletionSeconds
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            mbAnalysisPriorBarCompletionSeconds = value
        End Set
    End Property

    ''' <summary>
    ''' Returns modUtility's module field at the moment of the call. Nothing is opened or cached
    ''' here, so the result is Nothing until that field is assigned.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Function goDBResults() As dao.Database
        Dim sNativeStack As String = String.Empty
        Try
            ' Read afresh on each call with nothing cached, so the next call sees any later
            ' reassignment of modUtility.moDBResults.
            Return modUtility.moDBResults
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Same pass-through as goDBResults, for modUtility.moDBResultsDSS.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Function goDBResultsDSS() As dao.Database
        Dim sNativeStack As String = String.Empty
        Try
            Return modUtility.moDBResultsDSS
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Backed by modOTError.gbKillingApplication, so the value is process-wide, like gbExit.
    ''' </summary>
    Public Property KillingApplication() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                ' Read from the module field on every call, so any code that sets
                ' gbKillingApplication is reflected here at once.
                Return modOTError.gbKillingApplication
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            ' Writes the module flag for the whole process. It is separate from the flag behind
            ' gbExit.
            modOTError.gbKillingApplication = value
        End Set
    End Property

    Public Property DrawingChart() As Boolean
        Get
            Dim sNativeStack As String = String.Empty
            Try
                Return mbDrawingChart
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            ' Per instance, so setting it on one CGlobals does not affect another.
            mbDrawingChart = value
        End Set
    End Property

    ''' <summary>
    ''' Delegates to the module routine of the same name. A failure there that the filter accepts is
    ''' logged, and the Sub then returns normally.
    ''' </summary>
    Public Sub CloseAllErrorForms()
        Dim sNativeStack As String = String.Empty
        Try
            modOTError.CloseAllErrorForms()
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns whatever modOTError.RestartApp returns. If the filter catches an exception, the
    ''' result is False.
    ''' </summary>
    Public Function RestartApp() As Boolean
        Dim sNativeStack As String = String.Empty
        Try
            ' A failure the filter accepts is logged, and the Function then ends with no Return,
            ' which leaves the Boolean result at its default.
            Return modOTError.RestartApp()
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Records a symbol and its display name in both directions. A later call for the same symbol
    ''' replaces its display name. The forward map is updated before the reverse one, so a failure
    ''' in the reverse step leaves the forward entry already changed.
    ''' </summary>
    Public Sub AddDisplaySymbol(ByVal sSymbol As String, ByVal sDisplaySymbol As String)
        Dim sNativeStack As String = String.Empty
        Try
            ' The Nothing test must come before ContainsKey, because the dictionary does not exist
            ' until the first call.
            If mcolSymbolToDisplaySymbol Is Nothing Then
                ' Created with StringComparer.CurrentCultureIgnoreCase, so "abc" and "ABC" are one
                ' key. Because the old entry is removed before Add, re-adding as "ABC" after "abc"
                ' stores the new spelling.
                mcolSymbolToDisplaySymbol = New Dictionary(Of String, String)(StringComparer.CurrentCultureIgnoreCase)
            ElseIf mcolSymbolToDisplaySymbol.ContainsKey(sSymbol) Then
                ' Removing first is what lets a re-mapping succeed, since Dictionary.Add throws
                ' ArgumentException for a key that is already present.
                mcolSymbolToDisplaySymbol.Remove(sSymbol)
            End If
            ' The earlier display name of a re-mapped symbol stays in the reverse map. For
            ' example, A->X and then A->Y leaves forward A->Y and reverse X->A and Y->A. When two
            ' symbols share a display name, the reverse map keeps the last one added.
            mcolSymbolToDisplaySymbol.Add(sSymbol, sDisplaySymbol)

            If mcolDisplaySymbolToSymbol Is Nothing Then
                ' Created only after the forward Add has succeeded, so a failed first call can
                ' leave the forward map allocated and this one still Nothing.
                mcolDisplaySymbolToSymbol = New Dictionary(Of String, String)(StringComparer.CurrentCultureIgnoreCase)
            ElseIf mcolDisplaySymbolToSymbol.ContainsKey(sDisplaySymbol) Then
                ' Only the reverse entry is dropped. The earlier symbol's forward entry still
                ' names this display name, so DisplaySymbol keeps returning that name for the
                ' earlier symbol.
                mcolDisplaySymbolToSymbol.Remove(sDisplaySymbol)
            End If
            ' A Nothing sDisplaySymbol throws ArgumentNullException here or at ContainsKey. By
            ' then the forward map already holds Nothing as that symbol's display name. A Nothing
            ' sSymbol throws at the first Add, so neither map changes.
            mcolDisplaySymbolToSymbol.Add(sDisplaySymbol, sSymbol)
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Sub

    ''' <summary>
    ''' Same rules as AddDisplaySymbol, for groups. A re-mapped group keeps its old display name in
    ''' the reverse map, and the forward entry is written before the reverse step can fail.
    ''' </summary>
    Public Sub AddDisplayGroup(ByVal sGroup As String, ByVal sDisplayGroup As String)
        Dim sNativeStack As String = String.Empty
        Try
            If mcolGroupToDisplayGroup Is Nothing Then
                ' Uses the same lazy creation and comparer as the symbol maps, but the group maps
                ' are created independently of them.
                mcolGroupToDisplayGroup = New Dictionary(Of String, String)(StringComparer.CurrentCultureIgnoreCase)
            ElseIf mcolGroupToDisplayGroup.ContainsKey(sGroup) Then
                ' For example, ("G1", "Alpha") followed by ("G1", "Beta") leaves forward G1->Beta
                ' and reverse Alpha->G1 and Beta->G1, so NativeGroup("Alpha") still returns G1.
                mcolGroupToDisplayGroup.Remove(sGroup)
            End If
            mcolGroupToDisplayGroup.Add(sGroup, sDisplayGroup)

            If mcolDisplayGroupToGroup Is Nothing Then
                mcolDisplayGroupToGroup = New Dictionary(Of String, String)(StringComparer.CurrentCultureIgnoreCase)
            ElseIf mcolDisplayGroupToGroup.ContainsKey(sDisplayGroup) Then
                ' As with symbols, another group that used this display name keeps it in the
                ' forward map while losing its reverse entry.
                mcolDisplayGroupToGroup.Remove(sDisplayGroup)
            End If
            ' A Nothing sGroup fails in the forward step with no entry added. A Nothing
            ' sDisplayGroup fails in this block, after the forward entry was written.
            mcolDisplayGroupToGroup.Add(sDisplayGroup, sGroup)
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Sub

    ''' <summary>
    ''' Nothing or "" gives "", never Nothing. The mapping applies only in server game mode with a
    ''' non-empty map. Otherwise, and for any unmapped symbol, the input is returned unchanged.
    ''' Lookup ignores case, so "xyz" finds a key added as "XYZ".
    ''' </summary>
    Public Function DisplaySymbol(ByVal sSymbol As String) As String
        Dim sNativeStack As String = String.Empty
        Try
            ' The empty check runs before the mode check, so a Nothing input becomes "" even
            ' outside server game mode.
            If sSymbol Is Nothing OrElse sSymbol = String.Empty Then
                Return String.Empty
            End If
            ' The Nothing test covers maps that were never created; Count = 0 covers maps emptied
            ' by ResetGroupsSymbolsDisplayInfo.
            If Not mbServerGameMode OrElse mcolSymbolToDisplaySymbol Is Nothing OrElse mcolSymbolToDisplaySymbol.Count = 0 Then
                Return sSymbol
            End If
            Dim sDisplaySymbol As String = Nothing
            ' If an earlier AddDisplaySymbol stored Nothing as a symbol's display name before
            ' failing, this returns Nothing for that symbol.
            If mcolSymbolToDisplaySymbol.TryGetValue(sSymbol, sDisplaySymbol) Then
                Return sDisplaySymbol
            End If
            ' An unmapped symbol comes back in the caller's own casing, not in the casing of any
            ' stored key.
            Return sSymbol
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Inverse of DisplaySymbol, with the same empty, mode and case rules. After a symbol is
    ''' re-mapped, both its old and new display names resolve back to it.
    ''' </summary>
    Public Function NativeSymbol(ByVal sDisplaySymbol As String) As String
        Dim sNativeStack As String = String.Empty
        Try
            ' Uses the same order as DisplaySymbol: the empty check comes first and does not
            ' depend on server game mode.
            If sDisplaySymbol Is Nothing OrElse sDisplaySymbol = String.Empty Then
                Return String.Empty
            End If
            ' Tests only the reverse map, so whether the forward map has entries does not matter
            ' here.
            If Not mbServerGameMode OrElse mcolDisplaySymbolToSymbol Is Nothing OrElse mcolDisplaySymbolToSymbol.Count = 0 Then
                Return sDisplaySymbol
            End If
            Dim sSymbol As String = Nothing
            ' For example, after A->X and then A->Y, both "X" and "y" resolve to A, the second one
            ' through the case-insensitive comparer.
            If mcolDisplaySymbolToSymbol.TryGetValue(sDisplaySymbol, sSymbol) Then
                Return sSymbol
            End If
            ' An unknown display name is returned as given, so the result cannot show whether a
            ' mapping existed.
            Return sDisplaySymbol
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Inverse of DisplayGroup, with the same empty, mode and case rules.
    ''' </summary>
    Public Function NativeGroup(ByVal sDisplayGroup As String) As String
        Dim sNativeStack As String = String.Empty
        Try
            If sDisplayGroup Is Nothing OrElse sDisplayGroup = String.Empty Then
                Return String.Empty
            End If
            ' Reads the reverse group map and this instance's own ServerGameMode.
            If Not mbServerGameMode OrElse mcolDisplayGroupToGroup Is Nothing OrElse mcolDisplayGroupToGroup.Count = 0 Then
                Return sDisplayGroup
            End If
            Dim sGroup As String = Nothing
            ' Matches regardless of case and returns the group in the spelling stored when it was
            ' added.
            If mcolDisplayGroupToGroup.TryGetValue(sDisplayGroup, sGroup) Then
                Return sGroup
            End If
            Return sDisplayGroup
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Group counterpart of DisplaySymbol: "" for Nothing or "", and the input unchanged outside
    ''' server game mode or when unmapped.
    ''' </summary>
    Public Function DisplayGroup(ByVal sGroup As String) As String
        Dim sNativeStack As String = String.Empty
        Try
            If sGroup Is Nothing OrElse sGroup = String.Empty Then
                Return String.Empty
            End If
            ' Outside server game mode the group is returned unchanged, even when the forward map
            ' holds an entry for it.
            If Not mbServerGameMode OrElse mcolGroupToDisplayGroup Is Nothing OrElse mcolGroupToDisplayGroup.Count = 0 Then
                Return sGroup
            End If
            Dim sDisplayGroup As String = Nothing
            ' The forward map holds only the latest display name per group, so a re-mapped group
            ' returns its newest name.
            If mcolGroupToDisplayGroup.TryGetValue(sGroup, sDisplayGroup) Then
                Return sDisplayGroup
            End If
            Return sGroup
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Empties all four maps but keeps them allocated. Count is then 0, so every lookup returns its
    ''' input until new mappings are added. Forward and reverse maps are cleared together, so both
    ''' sides are always empty at the same time.
    ''' </summary>
    Public Sub ResetGroupsSymbolsDisplayInfo()
        Dim sNativeStack As String = String.Empty
        Try
            ' Each map is tested on its own, because one side of a pair can exist while the other
            ' is still Nothing after a failed first add.
            If Not mcolGroupToDisplayGroup Is Nothing Then
                mcolGroupToDisplayGroup.Clear()
            End If
            If Not mcolDisplayGroupToGroup Is Nothing Then
                mcolDisplayGroupToGroup.Clear()
            End If
            If Not mcolSymbolToDisplaySymbol Is Nothing Then
                ' Clearing does not set the fields back to Nothing, so the next AddDisplaySymbol
                ' reuses these dictionaries and their comparer.
                mcolSymbolToDisplaySymbol.Clear()
            End If
            If Not mcolDisplaySymbolToSymbol Is Nothing Then
                mcolDisplaySymbolToSymbol.Clear()
            End If
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Sub

    ''' <summary>
    ''' Effective current time for market logic. Lab gives LabMarketDate, Game gives GameMarketDate,
    ''' and a test profile gives that profile's MarketDate. Otherwise the real clock is used, unless
    ''' the loaded profile has a fixed market date. Every setting here is read through
    ''' modUtilityMain.goGlobals. If an exception is caught, the result is the Date default, not
    ''' Now.
    ''' </summary>
    Public Function OT_Now() As Date
        Dim sNativeStack As String = String.Empty
        Try
            ' GetTestingEnvironment runs once per call, so the branch reflects global state at
            ' that moment. Two calls can land in different branches if the flags change in
            ' between.
            Select Case GetTestingEnvironment()
                Case enuTestingEnvironment.enuTestingEnvironmentLab
                    ' Returned as stored, with no midnight shift or MakeTradeDate conversion.
                    Return modUtilityMain.goGlobals.LabMarketDate
                Case enuTestingEnvironment.enuTestingEnvironmentGame
                    Return modUtilityMain.goGlobals.GameMarketDate
                Case enuTestingEnvironment.enuTestingEnvironmentTestProfile
                    ' goProfile is not Nothing here, because GetTestingEnvironment returns
                    ' TestProfile only after checking it.
                    Return modGlobals.goProfile.MarketDate
                Case enuTestingEnvironment.enuTestingEnvironmentDefault
                    ' Without a loaded profile, the Default case returns the local clock.
                    If Not modGlobals.goProfile Is Nothing Then
                        ' A profile that does not fix its market date also gets the clock, even if
                        ' its MarketDate holds a value.
                        If modGlobals.goProfile.FixedMarketDate Then
                            Dim dMarketDate As Date = modGlobals.goProfile.MarketDate
                            ' A market date at exactly midnight moves to 23:59 of the same day (0
                            ' + 1439 minutes = 23 h 59 min). A date-only value therefore counts as
                            ' the end of that day. A value with any time of day, even one tick
                            ' past midnight, is used unchanged.
                            If dMarketDate.TimeOfDay.Ticks = 0 Then
                                dMarketDate = dMarketDate.AddMinutes(1439)
                            End If
                            ' The date passes through MakeTradeDate on the GetDefaultTP object for
                            ' MainPeriodicity and MainCompression, both read from
                            ' modUtilityMain.goGlobals.
                            Return CProfile.GetDefaultTP(modUtilityMain.goGlobals.MainPeriodicity, modUtilityMain.goGlobals.MainCompression).MakeTradeDate(dMarketDate)
                        End If
                        ' Reached when a profile is loaded but its FixedMarketDate is False.
                        Return Now
                    End If
                    ' Reached when no profile is loaded.
                    Return Now
                Case Else
                    Return Now
            End Select
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Function

    ''' <summary>
    ''' True only in the Default environment; Lab, Game and TestProfile all give False. If an
    ''' exception is caught, the result is False.
    ''' </summary>
    Public Function UseLastBarOfData() As Boolean
        Dim sNativeStack As String = String.Empty
        Try
            Select Case GetTestingEnvironment()
                Case enuTestingEnvironment.enuTestingEnvironmentLab
                    ' Lab, Game and TestProfile give the same result through separate Case arms.
                    Return False
                Case enuTestingEnvironment.enuTestingEnvironmentGame
                    Return False
                Case enuTestingEnvironment.enuTestingEnvironmentTestProfile
                    Return False
                Case enuTestingEnvironment.enuTestingEnvironmentDefault
                    ' The Default environment is the only one in which the last bar is used.
                    Return True
                Case Else
                    Return True
            End Select
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Works out the environment from global state in a fixed order. LabModeBegin comes first, so
    ''' lab overrides any Mode. Game mode comes next. TestProfile applies only in Server or Trading
    ''' mode with a loaded profile in test mode. Everything else is Default. There is no Try here,
    ''' so exceptions go to the handler of OT_Now or UseLastBarOfData.
    ''' </summary>
    Private Function GetTestingEnvironment() As enuTestingEnvironment
        ' Lab mode is read before Mode, so lab mode with Mode set to Game still gives Lab.
        If modUtilityMain.goGlobals.LabModeBegin Then
            Return enuTestingEnvironment.enuTestingEnvironmentLab
        End If
        ' Mode is read again in the condition below, and every read goes to goGlobals, never to
        ' this instance.
        Select Case modUtilityMain.goGlobals.Mode
            Case enuMode.enuModeGame
                Return enuTestingEnvironment.enuTestingEnvironmentGame
            Case Else
                ' Or and And do not short-circuit, but every operand is a plain read. goProfile is
                ' dereferenced only inside the branch, after the Nothing check.
                If (modUtilityMain.goGlobals.Mode = enuMode.enuModeServer Or modUtilityMain.goGlobals.Mode = enuMode.enuModeTrading) And Not modGlobals.goProfile Is Nothing Then
                    ' A profile in any other ProfileMode gives Default, which lets OT_Now apply
                    ' the profile's fixed market date if it has one.
                    If modGlobals.goProfile.ProfileMode = enuProfileMode.enuProfileModeTest Then
                        Return enuTestingEnvironment.enuTestingEnvironmentTestProfile
                    End If
                    ' Reached for Server or Trading mode with a loaded profile that is not in test
                    ' mode.
                    Return enuTestingEnvironment.enuTestingEnvironmentDefault
                End If
                ' For example, a profile in test mode under any Mode other than Server, Trading or
                ' Game still gives Default here, and OT_Now may then use its fixed market date.
                Return enuTestingEnvironment.enuTestingEnvironmentDefault
        End Select
    End Function

End Class
