Option Explicit On
Option Strict On
Imports DravoNo
Imports System.Runtime.InteropServices
Imports VTUtility100.CUtility

<ComClass("5140AA48-51A9-42FC-8439-649B66CF2A55", "9A2C7C01-5B90-4FE9-8F15-E19FC7FBD151", "01F52A90-F1F9-4490-9B50-AEC47E252173")> _
Public Class CBatchDownload
    Implements IOmniDataBatchDownload

    ''' <summary>
    ''' Carries one history update's parameters with the async result given to the callback.
    ''' </summary>
    Private Class CASyncStateHistUpdate
        Inherits CNSAsyncResult

        Public Sub New(ByVal oState As Object, ByVal oCallback As AsyncCallback, _
                  ByVal nSymbolType As enuSymbolType, ByVal bData As Boolean, _
                  ByVal dProgressFraction As Double, ByVal dUpdateDate As DateTime)
            MyBase.New(oState, oCallback)

            mnSymbolType = nSymbolType
            mbData = bData
            mdProgressFraction = dProgressFraction
            mdUpdateDate = dUpdateDate
        End Sub
        Public ReadOnly Property SymbolType() As enuSymbolType
            Get
                Return mnSymbolType
            End Get
        End Property
        Public ReadOnly Property Data() As Boolean
            Get
                Return mbData
            End Get
        End Property
        Public ReadOnly Property ProgressFraction() As Double
            Get
                Return mdProgressFraction
            End Get
        End Property
        Public ReadOnly Property UpdateDate() As DateTime
            Get
                Return mdUpdateDate
            End Get
        End Property
        Public Overloads Sub Dispose()

        End Sub
        Private mnSymbolType As enuSymbolType
        Private mbData As Boolean
        Private mdProgressFraction As Double
        Private mdUpdateDate As DateTime
    End Class
    Private Class CDownloadStatus
        Public moReader As IOmniDBDownload
        Public mtStream As TypeDownloadStream
        Public mtBatchSymbol As TypeBatchDownloadSymbol
        Public mbFirstData As Boolean
        Public mdLastDataTime As DateTime
        Public mnComputerID As Integer
        Public mnSoftwareID As Integer
        Public mbNotEligible As Boolean
    End Class
    Private Class CMultiBars
        Sub New(ByVal tSymbol As TypeSymbol, ByVal nCapacity As Integer)

            mtSymbol = tSymbol
            mnCapacity = nCapacity
            mnNumBars = 0
            ' A VB upper bound is inclusive, so this allocates exactly nCapacity slots.
            ReDim matBars(nCapacity - 1)

        End Sub
        Public ReadOnly Property Symbol() As TypeSymbol
            Get
                Return mtSymbol
            End Get
        End Property
        Public ReadOnly Property NumBars() As Integer
            Get
                Return mnNumBars
            End Get
        End Property
        ''' <summary>
        ''' Returns the whole backing array, including unused slots, so callers must stop at
        ''' NumBars. Growth replaces the array, so a reference fetched earlier stops seeing new
        ''' bars.
        ''' </summary>
        Public ReadOnly Property Bars() As TypeBar()
            Get
                Return matBars
            End Get
        End Property

        Public Sub AddBar(ByVal tBar As TypeBar, ByVal bSort As Boolean)

            ' When the array is full it grows by the initial capacity, not by doubling. With a
            ' capacity of 100, the 101st bar enlarges it to 200 elements.
            If mnNumBars >= matBars.Length Then ReDim Preserve matBars(mnNumBars + mnCapacity)

            matBars(mnNumBars) = tBar
            mnNumBars += 1


            If bSort Then
                ' Only the filled slots are sorted, so the unused default entries past NumBars
                ' stay at the end. Sorting needs TypeBar to be comparable.
                If mnNumBars > 0 Then Array.Sort(matBars, 0, mnNumBars)
            End If

        End Sub

        Private mtSymbol As TypeSymbol
        Private mnCapacity As Integer
        Private mnNumBars As Integer

        Private matBars() As TypeBar
    End Class

    ''' <summary>The settings of the data vendor's connection (the INI that EditSettings edits).</summary>
    Private Const SETTINGS_SECTION As String = "OmniData"
    Private Const DEFAULT_RETRIES As Short = 3

    Private msDataPath As String = ""
    Private msUser As String = ""
    Private msPassword As String = ""
    Private mbMaintenance As Boolean
    Private ReadOnly mcolAutomaticTypes As New HashSet(Of enuSymbolType)
    ''' <summary>The history updates running in the background; WaitOpenObjectsFinished waits for them.</summary>
    Private ReadOnly mcolOpenUpdates As New List(Of CASyncStateHistUpdate)
    ''' <summary>When each country's and type's batch last ran, with (True) and without (False) its data.</summary>
    Private ReadOnly mcolSubscriptionsUpdated As New Dictionary(Of String, Date)

#Region "Set-up"
    ''' <summary>True when the program's data feed is this vendor's.</summary>
    Public ReadOnly Property IsOmniDataCurrentFeed() As Boolean Implements IOmniDataBatchDownload.IsOmniDataCurrentFeed
        Get
            Return VTUtility100.modUtilityMain.goGlobals IsNot Nothing AndAlso VTUtility100.modUtilityMain.goGlobals.OmniDataFeedSelected
        End Get
    End Property

    ''' <summary>
    ''' Sets up the library's data folders (sDataPath: the installed data; its Updates folder: the
    ''' downloaded updates) and hands the user and password to the vendor. In maintenance
    ''' (bMaintenance) every download takes a symbol's whole history again.
    ''' </summary>
    Public Sub Initialize(ByVal sDataPath As String, ByVal sUser As String, ByVal sPassWord As String, ByVal bMaintenance As Boolean) Implements IOmniDataBatchDownload.Initialize
        msDataPath = sDataPath
        msUser = sUser
        msPassword = sPassWord
        mbMaintenance = bMaintenance
        gsPath = sDataPath
        goDBCD = New CFileDatabase(sDataPath)
        goDBUpdates = New CFileDatabase(sDataPath & "\Updates")
        InitializeVendor()
    End Sub

    Private Sub InitializeVendor()
        If Vendor Is Nothing Then Exit Sub
        Vendor.Initialize(msUser, msPassword, CShort(Math.Min(Short.MaxValue, DravoNo.modMain.gnInternetTimeOut)), DEFAULT_RETRIES, DEFAULT_RETRIES)
    End Sub

    Private ReadOnly Property Vendor() As IOmniDataDownload
        Get
            Return VTUtility100.modUtilityMain.goOmniDataDownload
        End Get
    End Property

    ''' <summary>
    ''' Makes the type's folder in the downloaded updates; with bAutomatic, Refresh downloads the
    ''' type's batch.
    ''' </summary>
    Public Sub InitializeSymbolType(ByVal nSymbolType As enuSymbolType, ByVal bAutomatic As Boolean) Implements IOmniDataBatchDownload.InitializeSymbolType
        IO.Directory.CreateDirectory(goDBUpdates.GetHistoryPath(New TypeSymbol("", modNSDataUtils.GlobalCountry(), "", nSymbolType)))
        SyncLock mcolAutomaticTypes
            If bAutomatic Then mcolAutomaticTypes.Add(nSymbolType) Else mcolAutomaticTypes.Remove(nSymbolType)
        End SyncLock
    End Sub

    ''' <summary>Logs when the country's symbol database of the type is not installed while the program uses this vendor's feed.</summary>
    Public Sub CheckDataInstallStatus(ByVal sCountry As String, ByVal nSymbolType As enuSymbolType, ByVal bUsingOmniDataFeed As Boolean) Implements IOmniDataBatchDownload.CheckDataInstallStatus
        If bUsingOmniDataFeed AndAlso SymbolsDatabase(sCountry, nSymbolType) Is Nothing Then
            modOTError.Log("Symbol database not installed: country {0}, type {1} ({2})", sCountry, nSymbolType.ToString, goDBCD.GetSymbolsDatabaseName(sCountry, nSymbolType))
        End If
    End Sub

    ''' <summary>Waits for the background updates, disconnects the vendor and closes the symbol databases.</summary>
    Public Sub Terminate() Implements IOmniDataBatchDownload.Terminate
        WaitOpenObjectsFinished()
        If Vendor IsNot Nothing AndAlso Vendor.Connected Then Vendor.Disconnect()
        If goDBCD IsNot Nothing Then goDBCD.CloseDatabases()
        If goDBUpdates IsNot Nothing Then goDBUpdates.CloseDatabases()
    End Sub

    ''' <summary>Reads the symbol databases anew and, for a type set up as automatic, downloads its batch.</summary>
    Public Sub Refresh(ByVal nSymbolType As enuSymbolType) Implements IOmniDataBatchDownload.Refresh
        Dim bAutomatic As Boolean
        goDBCD.CloseDatabases()
        goDBUpdates.CloseDatabases()
        SyncLock mcolAutomaticTypes
            bAutomatic = mcolAutomaticTypes.Contains(nSymbolType)
        End SyncLock
        If bAutomatic Then
            Dim anTypes() As enuSymbolType = {nSymbolType}
            Dim abSymbolsDB(0), abFieldsList(0) As Boolean
            DownloadBatch(0, True, anTypes, 1, True, False, abSymbolsDB, abFieldsList)
        End If
    End Sub

    ''' <summary>
    ''' Lets the user edit the vendor's user, password, time-out (seconds) and retries kept in
    ''' the INI file's [OmniData] section; the vendor takes the settings saved.
    ''' </summary>
    Public Sub EditSettings(ByVal sIniPath As String) Implements IOmniDataBatchDownload.EditSettings
        Using oDialog As New frmOmniDataSettings
            oDialog.User = CIni.LoadStringFromIni(sIniPath, SETTINGS_SECTION, "User", msUser)
            oDialog.Password = CIni.LoadStringFromIni(sIniPath, SETTINGS_SECTION, "Password", msPassword)
            oDialog.TimeOut = CIni.LoadStringFromIni(sIniPath, SETTINGS_SECTION, "TimeOut", CStr(DravoNo.modMain.gnInternetTimeOut))
            If oDialog.ShowDialog() <> DialogResult.OK Then Exit Sub
            CIni.SaveStringToIni(sIniPath, SETTINGS_SECTION, "User", oDialog.User)
            CIni.SaveStringToIni(sIniPath, SETTINGS_SECTION, "Password", oDialog.Password)
            CIni.SaveStringToIni(sIniPath, SETTINGS_SECTION, "TimeOut", oDialog.TimeOut)
            msUser = oDialog.User
            msPassword = oDialog.Password
            Dim nTimeOut As Integer
            If Integer.TryParse(oDialog.TimeOut, nTimeOut) Then DravoNo.modMain.gnInternetTimeOut = nTimeOut
        End Using
        InitializeVendor()
    End Sub
#End Region

#Region "Downloads"
    ''' <summary>
    ''' Downloads the symbol's history since its last stored bar (all of it for a new symbol or in
    ''' maintenance) into the downloaded updates. The optionable types take the modeled option
    ''' data through the options data manager.
    ''' </summary>
    Public Function DownloadSymbol(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As Boolean Implements IOmniDataBatchDownload.DownloadSymbol
        Dim oStatus As CDownloadStatus = DownloadSymbolStatus(New TypeSymbol(sSymbol, sCountry, sExchange, nSymbolType))
        Return Not oStatus.mbNotEligible
    End Function

    Private Function DownloadSymbolStatus(ByVal tSymbol As TypeSymbol) As CDownloadStatus
        Dim oStatus As New CDownloadStatus
        Dim atBars() As TypeBar = Nothing
        Dim nNumBars As Integer

        oStatus.mtBatchSymbol.tSymbol = tSymbol
        oStatus.mbFirstData = mbMaintenance OrElse Not LoadHistory(tSymbol, Date.MaxValue, 1, atBars, nNumBars)
        oStatus.mtBatchSymbol.dStartDate = If(oStatus.mbFirstData, Date.MinValue, atBars(0).dDate.AddDays(1))

        If modNSDataStorage.PriceTypeOf(tSymbol.nType) <> modNSDataStorage.enuPriceType.enuPrices Then
            Dim oOptions As IOptionsDataManager = VTUtility100.modUtilityMain.goOptionsDataManager
            oStatus.mbNotEligible = oOptions Is Nothing OrElse
                Not oOptions.UpdateOptionable(tSymbol.sSymbol, tSymbol.sCountry, tSymbol.sExchange, tSymbol.nType, False, True, True)
        Else
            oStatus.mbNotEligible = Not DownloadPriceHistory(oStatus)
        End If
        Return oStatus
    End Function

    ''' <summary>The vendor's bars of the symbol from the status' start date to today, added to its history.</summary>
    Private Function DownloadPriceHistory(ByVal oStatus As CDownloadStatus) As Boolean
        Dim tSymbol As TypeSymbol = oStatus.mtBatchSymbol.tSymbol
        Dim nNumRecs As Short
        Dim adDate() As Date = Nothing
        Dim afOpen() As Single = Nothing
        Dim afHigh() As Single = Nothing
        Dim afLow() As Single = Nothing
        Dim afClose() As Single = Nothing
        Dim afVolume() As Single = Nothing
        Dim afOpenInt() As Single = Nothing

        If Vendor Is Nothing Then Return False
        If Not Vendor.DownloaHistory(tSymbol.sSymbol, tSymbol.sCountry, tSymbol.sExchange, tSymbol.nType, oStatus.mtBatchSymbol.dStartDate, Today,
                                     nNumRecs, adDate, afOpen, afHigh, afLow, afClose, afVolume, afOpenInt) Then Return False

        Dim oBars As New CMultiBars(tSymbol, Math.Max(1, CInt(nNumRecs)))
        For i As Integer = 0 To nNumRecs - 1
            Dim tBar As New TypeBar
            tBar.dDate = adDate(i)
            tBar.tQuote.fOpen = afOpen(i)
            tBar.tQuote.fHigh = afHigh(i)
            tBar.tQuote.fLow = afLow(i)
            tBar.tQuote.fPrice = afClose(i)
            tBar.tQuote.fVolume = afVolume(i)
            tBar.tQuote.fOpenInt = afOpenInt(i)
            oBars.AddBar(tBar, i = nNumRecs - 1)
        Next
        oStatus.mtStream.nNumBars = oBars.NumBars

        If oStatus.mbFirstData Then
            goDBUpdates.WriteHistory(tSymbol, modNSDataStorage.FilterBars(oBars.Bars, oBars.NumBars, True))
        Else
            goDBUpdates.UpdateHistory(tSymbol, oBars.Bars, oBars.NumBars, True)
        End If
        UpdateCachedQuotes(tSymbol, oBars.Bars, oBars.NumBars)
        goDBCD.DeleteFileRequest(tSymbol)
        Return True
    End Function

    ''' <summary>
    ''' Downloads the symbols of each type, one background update per type, and waits for them:
    ''' the optionables of the options database for the optionable types, else the active symbols
    ''' of the symbol database, and the symbols whose whole history was requested. Without bData
    ''' only the batch's time is recorded. The progress goes to the program's status unless
    ''' bSilent. No symbol database is downloaded, so abSymbolsDBUpdated and abFieldsListUpdated
    ''' come back False. False when a symbol could not be downloaded.
    ''' </summary>
    Public Function DownloadBatch(ByVal nWndParent As Integer, ByVal bSilent As Boolean, ByRef anSymbolType() As enuSymbolType, ByVal nNumSymbolTypes As Integer,
                                  ByVal bData As Boolean, ByVal bMoveToLeftOfFL As Boolean, ByRef abSymbolsDBUpdated() As Boolean, ByRef abFieldsListUpdated() As Boolean) As Boolean Implements IOmniDataBatchDownload.DownloadBatch
        Dim colUpdates As New List(Of CASyncStateHistUpdate)
        Dim bResult As Boolean = True
        Dim oCallback As AsyncCallback = Nothing
        If Not bSilent Then oCallback = AddressOf ShowProgress

        ReDim abSymbolsDBUpdated(nNumSymbolTypes - 1)
        ReDim abFieldsListUpdated(nNumSymbolTypes - 1)
        For i As Integer = 0 To nNumSymbolTypes - 1
            Dim oUpdate As New CASyncStateHistUpdate(Nothing, oCallback, anSymbolType(i), bData, (i + 1) / nNumSymbolTypes, Now)
            colUpdates.Add(oUpdate)
            SyncLock mcolOpenUpdates
                mcolOpenUpdates.Add(oUpdate)
            End SyncLock
            Threading.ThreadPool.QueueUserWorkItem(AddressOf DownloadSymbolType, oUpdate)
        Next
        WaitOpenObjectsFinished()
        For Each oUpdate As CASyncStateHistUpdate In colUpdates
            If oUpdate.Exception IsNot Nothing Then bResult = False
        Next
        Return bResult
    End Function

    ''' <summary>The batch of one symbol type (a CASyncStateHistUpdate) on a pool thread.</summary>
    Private Sub DownloadSymbolType(ByVal oState As Object)
        Dim oUpdate As CASyncStateHistUpdate = DirectCast(oState, CASyncStateHistUpdate)
        Dim sCountry As String = modNSDataUtils.GlobalCountry()
        Try
            If oUpdate.Data Then
                Dim colFailed As New List(Of String)
                For Each tSymbol As TypeSymbol In BatchSymbols(sCountry, oUpdate.SymbolType)
                    If DownloadSymbolStatus(tSymbol).mbNotEligible Then colFailed.Add(tSymbol.sSymbol)
                Next
                If colFailed.Count > 0 Then Throw New ApplicationException("Not downloaded: " & String.Join(", ", colFailed.ToArray))
            End If
            SyncLock mcolSubscriptionsUpdated
                mcolSubscriptionsUpdated(QuotesKey(sCountry, oUpdate.SymbolType) & "|" & oUpdate.Data.ToString) = oUpdate.UpdateDate
            End SyncLock
        Catch ex As Exception
            oUpdate.Exception = ex
            modOTError.LogException(ex, False)
        Finally
            SyncLock mcolOpenUpdates
                mcolOpenUpdates.Remove(oUpdate)
            End SyncLock
            oUpdate.SignalCompletion()
            oUpdate.InvokeCallback()
        End Try
    End Sub

    ''' <summary>The symbols of a batch of the type, each once.</summary>
    Private Function BatchSymbols(ByVal sCountry As String, ByVal nSymbolType As enuSymbolType) As List(Of TypeSymbol)
        Dim colSymbols As New Dictionary(Of String, TypeSymbol)(StringComparer.OrdinalIgnoreCase)
        Dim atSymbols() As TypeSymbol = Nothing
        Dim nNumSymbols As Integer
        If modNSDataStorage.PriceTypeOf(nSymbolType) <> modNSDataStorage.enuPriceType.enuPrices Then
            Dim oDB As CClientDatabase = OptionsDatabase(sCountry)
            If oDB IsNot Nothing Then
                Dim oRS As dao.Recordset = oDB.OpenRecordset("SELECT [Symbol], [Exchange] FROM [UnderlyingSymbols] WHERE [Optionable] = True")
                While Not oRS.EOF
                    Dim sSymbol As String = CStr(oRS.Fields(0).Value)
                    colSymbols(sSymbol) = New TypeSymbol(sSymbol, sCountry, If(IsDBNull(oRS.Fields(1).Value), "", CStr(oRS.Fields(1).Value)), nSymbolType)
                    oRS.MoveNext()
                End While
                oRS.Close()
            End If
        ElseIf goDBCD.GetSymbolListSQL(sCountry, nSymbolType, "", True, atSymbols, nNumSymbols) Then
            For i As Integer = 0 To nNumSymbols - 1
                colSymbols(atSymbols(i).sSymbol) = atSymbols(i)
            Next
        End If
        For Each tRequest As TypeSymbol In goDBCD.FileRequests()
            If tRequest.nType = nSymbolType AndAlso String.Equals(tRequest.sCountry, sCountry, StringComparison.OrdinalIgnoreCase) AndAlso
               Not colSymbols.ContainsKey(tRequest.sSymbol) Then colSymbols.Add(tRequest.sSymbol, tRequest)
        Next
        Return New List(Of TypeSymbol)(colSymbols.Values)
    End Function

    Private Sub ShowProgress(ByVal oResult As IAsyncResult)
        Dim oUpdate As CASyncStateHistUpdate = DirectCast(oResult, CASyncStateHistUpdate)
        If DravoNo.modMain.goProcess IsNot Nothing Then
            DravoNo.modMain.goProcess.ProcessMajor = String.Format("{0}: {1:0%} of the batch downloaded", oUpdate.SymbolType.ToString, oUpdate.ProgressFraction)
        End If
    End Sub

    ''' <summary>
    ''' Waits until the background history updates have finished, handling the program's window
    ''' messages meanwhile: an update merges its option data on the windows' thread.
    ''' </summary>
    Public Sub WaitOpenObjectsFinished() Implements IOmniDataBatchDownload.WaitOpenObjectsFinished
        Dim aoUpdates() As CASyncStateHistUpdate
        SyncLock mcolOpenUpdates
            aoUpdates = mcolOpenUpdates.ToArray
        End SyncLock
        For Each oUpdate As CASyncStateHistUpdate In aoUpdates
            While Not oUpdate.AsyncWaitHandle.WaitOne(50)
                Application.DoEvents()
            End While
        Next
    End Sub

    ''' <summary>
    ''' Downloads the earnings dates of the symbol (of every symbol when "") from the vendor into
    ''' the downloaded updates (Earnings.txt: symbol and date per line), once a day unless bForce.
    ''' </summary>
    Public Sub DownloadEarningsCalendar(ByVal bForce As Boolean, ByVal sSymbol As String) Implements IOmniDataBatchDownload.DownloadEarningsCalendar
        Dim sFile As String = goDBUpdates.Root & "\Earnings.txt"
        Dim asSymbols() As String = Nothing
        Dim adDates() As Date = Nothing
        If Vendor Is Nothing Then Exit Sub
        If Not bForce AndAlso IO.File.Exists(sFile) AndAlso IO.File.GetLastWriteTime(sFile).Date = Today AndAlso
           (sSymbol.Length = 0 OrElse IO.File.ReadAllLines(sFile).Any(Function(s) s.StartsWith(sSymbol & ControlChars.Tab, StringComparison.OrdinalIgnoreCase))) Then Exit Sub
        Dim nCount As Integer = Vendor.DownloadEarningsCalendar(sSymbol, asSymbols, adDates)
        Dim colLines As New List(Of String)
        If IO.File.Exists(sFile) Then colLines.AddRange(IO.File.ReadAllLines(sFile))
        For i As Integer = 0 To nCount - 1
            Dim sEarningsSymbol As String = asSymbols(i)
            colLines.RemoveAll(Function(s) s.StartsWith(sEarningsSymbol & ControlChars.Tab, StringComparison.OrdinalIgnoreCase))
        Next
        For i As Integer = 0 To nCount - 1
            colLines.Add(asSymbols(i) & ControlChars.Tab & adDates(i).ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture))
        Next
        IO.Directory.CreateDirectory(goDBUpdates.Root)
        IO.File.WriteAllLines(sFile, colLines.ToArray)
    End Sub
#End Region

#Region "Stored data"
    ''' <summary>Deletes the symbol's history (installed and downloaded); False when it had none.</summary>
    Public Function DeleteSymbolData(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As Boolean Implements IOmniDataBatchDownload.DeleteSymbolData
        Return DeleteBars(New TypeSymbol(sSymbol, sCountry, sExchange, nSymbolType), Function(colBars) colBars.Count)
    End Function

    ''' <summary>Deletes the symbol's bars after the date; False when it had none.</summary>
    Public Function DeleteSymbolDataByDate(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType,
                                           ByVal dDeleteAfterDate As Date) As Boolean Implements IOmniDataBatchDownload.DeleteSymbolDataByDate
        Return DeleteBars(New TypeSymbol(sSymbol, sCountry, sExchange, nSymbolType), Function(colBars) colBars.Count - colBars.FindLastIndex(Function(t) t.dDate <= dDeleteAfterDate) - 1)
    End Function

    ''' <summary>Deletes the symbol's last nNumBarsToDelete bars; False when it had none.</summary>
    Public Function DeleteSymbolDataByBars(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType,
                                           ByVal nNumBarsToDelete As Integer) As Boolean Implements IOmniDataBatchDownload.DeleteSymbolDataByBars
        Return DeleteBars(New TypeSymbol(sSymbol, sCountry, sExchange, nSymbolType), Function(colBars) Math.Min(colBars.Count, Math.Max(0, nNumBarsToDelete)))
    End Function

    ''' <summary>
    ''' Deletes the last bars of the symbol's history (as many as fnCount gives for the whole
    ''' history, by date) from both folders, and from the cached quotes.
    ''' </summary>
    Private Function DeleteBars(ByVal tSymbol As TypeSymbol, ByVal fnCount As Func(Of List(Of TypeBar), Integer)) As Boolean
        Dim atAll() As TypeBar = Nothing
        Dim nNumBars As Integer
        If Not LoadHistory(tSymbol, Date.MaxValue, Integer.MaxValue, atAll, nNumBars) Then Return False
        Dim colAll As New List(Of TypeBar)(atAll)
        Dim nDelete As Integer = fnCount(colAll)
        If nDelete <= 0 Then Return True
        Dim dFirstDeleted As Date = colAll(colAll.Count - nDelete).dDate
        For Each oDB As CFileDatabase In New CFileDatabase() {goDBCD, goDBUpdates}
            If Not oDB.HistoryExists(tSymbol) Then Continue For
            Dim colKept As List(Of TypeBar) = oDB.ReadHistory(tSymbol)
            colKept.RemoveAll(Function(t) t.dDate >= dFirstDeleted)
            If colKept.Count = 0 Then oDB.DeleteHistory(tSymbol) Else oDB.WriteHistory(tSymbol, colKept)
        Next
        Dim atDeleted() As TypeBar = colAll.GetRange(colAll.Count - nDelete, nDelete).ToArray
        UpdateCachedCorrections(tSymbol, True, atDeleted, atDeleted.Length)
        Return True
    End Function

    ''' <summary>When quotes of the country and type were last downloaded since the start; Nothing when not.</summary>
    Public Function QuotesLastUpdated(ByVal sCountry As String, ByVal nSymbolType As enuSymbolType) As Date Implements IOmniDataBatchDownload.QuotesLastUpdated
        Return CachedQuotesUpdated(sCountry, nSymbolType)
    End Function

    ''' <summary>When the country's batch of the type last ran with its data (bData) or without; Nothing when not since the start.</summary>
    Public Function SubscriptionsLastUpdated(ByVal sCountry As String, ByVal nSymbolType As enuSymbolType, ByVal bData As Boolean) As Date Implements IOmniDataBatchDownload.SubscriptionsLastUpdated
        Dim dUpdated As Date
        SyncLock mcolSubscriptionsUpdated
            mcolSubscriptionsUpdated.TryGetValue(QuotesKey(sCountry, nSymbolType) & "|" & bData.ToString, dUpdated)
        End SyncLock
        Return dUpdated
    End Function

    ''' <summary>
    ''' Whether the options database of the country marks the symbol optionable (bOptionable);
    ''' False when the database does not know the symbol.
    ''' </summary>
    Public Function IsOptionableSymbol(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType,
                                       ByRef bOptionable As Boolean) As Boolean Implements IOmniDataBatchDownload.IsOptionableSymbol
        Dim oDB As CClientDatabase = OptionsDatabase(sCountry)
        bOptionable = False
        If oDB Is Nothing Then Return False
        Dim oRS As dao.Recordset = oDB.OpenRecordset("SELECT [Symbol], [Optionable] FROM [UnderlyingSymbols]")
        Try
            While Not oRS.EOF
                If String.Equals(CStr(oRS.Fields(0).Value), sSymbol, StringComparison.OrdinalIgnoreCase) Then
                    bOptionable = Not IsDBNull(oRS.Fields(1).Value) AndAlso CBool(oRS.Fields(1).Value)
                    Return True
                End If
                oRS.MoveNext()
            End While
        Finally
            oRS.Close()
        End Try
        Return False
    End Function

    Private Shared Function SymbolsDatabase(ByVal sCountry As String, ByVal nSymbolType As enuSymbolType) As CClientDatabase
        Return goDBCD.GetSymbolsDatabase(sCountry, nSymbolType)
    End Function

    ''' <summary>The options database that holds the optionable flags ([UnderlyingSymbols]): the modeled one, else the country's options database.</summary>
    Private Shared Function OptionsDatabase(ByVal sCountry As String) As CClientDatabase
        For Each nType As enuSymbolType In New enuSymbolType() {enuSymbolType.enuImplVol, enuSymbolType.enuOptions}
            Dim oDB As CClientDatabase = SymbolsDatabase(sCountry, nType)
            If oDB IsNot Nothing AndAlso oDB.TableExists("UnderlyingSymbols") Then Return oDB
        Next
        Return Nothing
    End Function
#End Region

End Class
