' Keeps a per-symbol cache of option data (chains and implied-volatility history) and refreshes it
' from downloads, the local history stores and the options symbol database. LoadOptionable fills
' the cache from disk on first use. UpdateOptionable updates one symbol synchronously behind a
' single-slot semaphore. BeginUpdateOptionable merges identical requests and runs one pool thread
' per distinct request, throttled to MAX_UPDATE_THREADS. Both update paths go through
' UpdateOptionableInternal, which downloads outside the cache lock and hands the result to
' UpdateOptionableInCache on the thread that built the manager; there it is merged, its optionable
' flag is written to the symbols database and its chain is saved.
Imports DravoNo
Imports VTUtility100
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Public Class COptionsDataManager
    Implements IOptionsDataManager
    ''' <summary>
    ''' Keyed by symbol alone, so entries for the same symbol in different countries or exchanges
    ''' share one slot; every read and write is done under SyncLock on this dictionary.
    ''' </summary>
    Private maoOptionData As Dictionary(Of String, COptionable)
    ''' <summary>
    ''' Set only by UpdateOptionable while it holds moSemaphore; background updates started by
    ''' BeginUpdateOptionable never set it, so Busy does not report them.
    ''' </summary>
    Private mbBusy As Boolean 'AKA processing client request (not thread)
    ''' <summary>
    ''' Single-slot gate for UpdateOptionable: a second synchronous caller is turned away at once
    ''' rather than queued.
    ''' </summary>
    Private moSemaphore As System.Threading.Semaphore
    ''' <summary>
    ''' Counts free download slots for UpdateOptionableThread, starting at MAX_UPDATE_THREADS; a
    ''' worker that gets no slot within 30 seconds fails its whole request.
    ''' </summary>
    Private moThreadSemaphore As System.Threading.Semaphore

    Private moDbVersionPrevVolume As Version
    ''' <summary>
    ''' Lowest version at which a database is treated as holding the [UnderlyingSymbols] flags;
    ''' IsValidOptionableV2DB tests against it.
    ''' </summary>
    Private moDbVersionUnderlying As Version
    ''' <summary>
    ''' Lowest version Initialize accepts before it logs a version conflict.
    ''' </summary>
    Private moDbVersionRequired As Version

    'Cancellation of downloads
    Private moThreadSynch As UserControl
    ''' <summary>
    ''' Matches UpdateOptionableInCache so that method can be passed to Control.Invoke with its five
    ''' arguments in this order.
    ''' </summary>
    Private Delegate Sub DelegateUpdateOptionable(ByVal tSymbol As TypeSymbol, ByVal oOptionable As COptionable, ByVal bChain As Boolean, ByVal bHistory As Boolean, ByVal bForceUpdate As Boolean)
    Private moUpdateOptionableInCache As DelegateUpdateOptionable

    ''' <summary>
    ''' One per in-flight request key; it collects the async result of every caller that asked for
    ''' the same update while the download ran, and is locked on itself whenever the list is read or
    ''' changed.
    ''' </summary>
    Private Class OptionableRequestInfo
        Public AsyncResults As New List(Of CNSAsyncResult)
    End Class
    ''' <summary>
    ''' Maps a request key (see Key) to the request in progress; an entry lives from the first
    ''' BeginUpdateOptionable call until its worker removes it just before signalling completion.
    ''' </summary>
    Private moQueuedRequests As Dictionary(Of String, OptionableRequestInfo)

    ''' <summary>
    ''' Background updates that may download at the same time; the others wait for a slot.
    ''' </summary>
    Private Const MAX_UPDATE_THREADS As Integer = 4

    ''' <summary>
    ''' Create the manager on the thread that runs the program's windows: the cache is merged on
    ''' that thread (moThreadSynch, whose handle is made here).
    ''' </summary>
    Public Sub New()
        maoOptionData = New Dictionary(Of String, COptionable)
        ' Both semaphores start full, with the initial count equal to the maximum.
        moSemaphore = New System.Threading.Semaphore(1, 1)
        moThreadSemaphore = New System.Threading.Semaphore(MAX_UPDATE_THREADS, MAX_UPDATE_THREADS)
        moQueuedRequests = New Dictionary(Of String, OptionableRequestInfo)
        ' Version 2 is the options database with the optionable flags ([UnderlyingSymbols]).
        moDbVersionRequired = New Version(1, 0)
        moDbVersionUnderlying = New Version(2, 0)
        ' Held in a field so every Invoke reuses the same delegate instance.
        moUpdateOptionableInCache = AddressOf UpdateOptionableInCache
        moThreadSynch = New UserControl
        ' Creates the window handle now, on this thread; InvokeRequired and Invoke from worker
        ' threads rely on the handle belonging to the constructing thread.
        moThreadSynch.CreateControl()
    End Sub

    ''' <summary>
    ''' Loads nothing; it only checks that the options database present fits the entitlement and
    ''' logs problems. Either entitlement flag is enough to go on; with neither, or with no database
    ''' object, it returns silently.
    ''' </summary>
    Public Sub Initialize(ByVal sDatabasePath As String) Implements IOptionsDataManager.Initialize
        Dim osqlDB As CClientDatabase
        Dim sNativeStack As String = String.Empty

        Try
            If goSecurity Is Nothing Then
                Exit Sub
            ElseIf Not (goSecurity.AuthorizedOptionsModule() Or goSecurity.AuthorizedOptionsModule2()) Then
                Exit Sub
            End If

            If goDBCD Is Nothing Then
                Exit Sub
            End If

            ' Ensure Entitlement to Options Module 2 has precedence.  US symbol database is used since that is what will always be entitled.
            If goSecurity.AuthorizedOptionsModule2() Then
                ' With Options Module 2, a missing or too-old US implied-volatility database stops
                ' here after logging; the test compares System.Version values, so 0.9 fails
                ' against the required 1.0 while 1.0 and 2.3 pass.
                osqlDB = goDBCD.GetSymbolsDatabase("US", enuSymbolType.enuImplVol)
                If osqlDB Is Nothing Then
                    modOTError.Log("Optionable V2 database not installed")
                    Exit Sub
                End If
                If osqlDB.DatabaseVersion < moDbVersionRequired Then
                    modOTError.Log("Incorrent version for Optionable V2 database: installed={0}, required={1}", osqlDB.DatabaseVersion.ToString, moDbVersionRequired.ToString)
                    Exit Sub
                End If
            Else
                osqlDB = goDBCD.GetSymbolsDatabase("US", enuSymbolType.enuOptions) 'Not used other than to catch version conflicts. Any options enabled country db (here is US) will do.
                ' On this path a missing database is not an error and an old one is only logged;
                ' nothing else depends on the result.
                If osqlDB IsNot Nothing AndAlso osqlDB.DatabaseVersion < moDbVersionRequired Then
                    ' Deprecated Options data in Signalwatch 3.5
                    modOTError.Log("Incorrent version for options database: installed={0}, required={1}", osqlDB.DatabaseVersion.ToString, moDbVersionRequired.ToString)
                End If
            End If

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            ' Only exceptions accepted by FilterNativeException are logged and swallowed; others
            ' reach the caller. The other interface members repeat this pattern, and a swallowed
            ' exception makes a function return its type's default value.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)
        End Try
    End Sub

    Public Sub Terminate() Implements IOptionsDataManager.Terminate
        Dim sNativeStack As String = String.Empty

        Try


            ' Only the marshaling control is released; cached optionables, semaphores and queued
            ' requests stay as they are.
            If moThreadSynch IsNot Nothing Then
                moThreadSynch.Dispose()
                moThreadSynch = Nothing
            End If

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)
        End Try

    End Sub

    Public ReadOnly Property Busy() As Boolean Implements DravoNo.IOptionsDataManager.Busy
        Get
            Dim sNativeStack As String = String.Empty

            Try


                Busy = mbBusy

            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Returns the cached optionable if there is one; otherwise builds one from the database flag,
    ''' the saved chain file and the local history, then caches it. When not entitled or with no
    ''' database object, a fresh empty optionable is returned and not cached, so a later call can
    ''' still load it properly.
    ''' </summary>
    Public Function LoadOptionable(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As IOptionable Implements IOptionsDataManager.LoadOptionable
        Dim sNativeStack As String = String.Empty

        Try

            Dim oOptionable As COptionable
            Dim oOptionDB As CClientDatabase
            Dim tSymbol As TypeSymbol

            If Not IsEntitledForOptions() Then
                Return New COptionable(sSymbol, sCountry, sExchange)
            End If

            If goDBCD Is Nothing Then
                Return New COptionable(sSymbol, sCountry, sExchange)
            End If

            SyncLock maoOptionData
                ' A hit returns the cached object without touching disk, even when GetOptionable
                ' created it empty.
                If maoOptionData.TryGetValue(sSymbol, oOptionable) Then
                    Return oOptionable
                End If
            End SyncLock

            oOptionable = New COptionable(sSymbol, sCountry, sExchange)

            If goSecurity.AuthorizedOptionsModule2() Then

                ' Ensure Entitlement to Options V2 database has precedence.  If the US symbol database does not contain the Optionable V2 tables (like during initial install) then default to Deprecated Options.
                oOptionDB = goDBCD.GetSymbolsDatabase("US", enuSymbolType.enuImplVol)
                If Not IsValidOptionableV2DB(oOptionDB) Then oOptionDB = goDBCD.GetSymbolsDatabase(sCountry, enuSymbolType.enuOptions)

            Else

                'Using sCountry - could happen that the underlying is entitled but not Options Module 2.  Symbol Database is returned.
                oOptionDB = goDBCD.GetSymbolsDatabase(sCountry, enuSymbolType.enuOptions)
            End If

            ' Only a V2 database holds the flag; with any other database SupportsOptions keeps its
            ' default here and is decided from the chain and history below.
            If IsValidOptionableV2DB(oOptionDB) Then
                oOptionable.SupportsOptions = IsOptionableSymbol(oOptionDB, sSymbol, sCountry, sExchange, nSymbolType)
            End If

            ' The history type follows entitlement, not nSymbolType: implied volatility with
            ' Options Module 2, modeled options otherwise; every TypeSymbol built in this class
            ' follows this rule.
            tSymbol = New TypeSymbol(sSymbol, sCountry, sExchange, DirectCast(IIf(goSecurity.AuthorizedOptionsModule2(), enuSymbolType.enuImplVol, enuSymbolType.enuOptionsModeled), enuSymbolType))
            ' The result is ignored: a missing history directory just leaves the chain empty.
            LoadOptionableChain(oOptionable, tSymbol)

            LoadOptionableHistory(oOptionable)

            If Not oOptionable.SupportsOptions Then
                ' Fallback when the database flag is false or unavailable: a loaded chain, or any
                ' history start date other than the default Date, marks the symbol optionable.
                oOptionable.SupportsOptions = (oOptionable.HasChain OrElse (oOptionable.HistoryStartDate <> Nothing))
            End If
            ' Loading ran outside the lock, so another thread may have cached this symbol
            ' meanwhile; the object stored first wins and this one is dropped, keeping one
            ' instance per symbol.
            SyncLock (maoOptionData)
                Dim oExisting As COptionable = Nothing
                If maoOptionData.TryGetValue(sSymbol, oExisting) Then Return oExisting
                maoOptionData.Add(sSymbol, oOptionable)
            End SyncLock

            Return oOptionable

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Returns False at once, without waiting, when another synchronous update holds moSemaphore;
    ''' otherwise returns the result of UpdateOptionableInternal. The Finally block frees the slot
    ''' and clears mbBusy even if the update throws.
    ''' </summary>
    Public Function UpdateOptionable(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal bChain As Boolean, ByVal bModeledData As Boolean, ByVal bForce As Boolean) As Boolean Implements DravoNo.IOptionsDataManager.UpdateOptionable
        Dim sNativeStack As String = String.Empty

        Try

            'Locks will break this function before it starts to create and update the optionable thread
            If Not moSemaphore.WaitOne(0, True) Then
                goOptionsDataTracing.TraceVerbose("{0}: Option chain not updated, found an existing update in progress.", sSymbol)
                Return False
            End If

            mbBusy = True

            Try
                Return UpdateOptionableInternal(sSymbol, sCountry, sExchange, nSymbolType, bChain, bModeledData, bForce)
            Finally
                moSemaphore.Release()
                mbBusy = False
            End Try


        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Get-or-create with no loading: a missing symbol gets an empty placeholder stored in the
    ''' cache, so later LoadOptionable calls return that placeholder instead of reading disk.
    ''' Returns Nothing, not an empty object, when not entitled or with no database.
    ''' </summary>
    Friend Function GetOptionable(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As DravoNo.enuSymbolType) As DravoNo.IOptionable
        Dim oOptionable As COptionable

        If Not IsEntitledForOptions() Then
            Return Nothing
        ElseIf goDBCD Is Nothing Then
            Return Nothing
        End If

        SyncLock maoOptionData
            If Not maoOptionData.TryGetValue(sSymbol, oOptionable) Then
                oOptionable = New COptionable(sSymbol, sCountry, sExchange)
                maoOptionData.Add(sSymbol, oOptionable)
            End If
            Return oOptionable
        End SyncLock

    End Function

    ''' <summary>
    ''' Downloads the chain, and if asked the history, into a new uncached optionable, then merges
    ''' it into the cache. Returns True when the cached data is fresh enough to skip and after a
    ''' merge; False when not entitled or when the chain download returns Nothing.
    ''' </summary>
    Private Function UpdateOptionableInternal(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal bChain As Boolean, ByVal bModeledData As Boolean, ByVal bForce As Boolean) As Boolean
        Dim oOptionable As COptionable
        Dim vContractsList As IList(Of IOptionContract)
        Dim tSymbol As TypeSymbol
        Dim oContract As COptionContract
        Dim tParamsCalls As TypeIVParamsDouble
        Dim tParamsPuts As TypeIVParamsDouble
        Dim fIR, fULPrice As Single
        Dim dTime As Date
        Dim bRecreateHistory As Boolean
        Dim oNewOptionableData As COptionable

        If Not IsEntitledForOptions() Then
            Return False
        End If

        SyncLock maoOptionData

            'Get the time of the most recent quote for the options chain and (later) the history. Also, see if we should recreate the history.
            If maoOptionData.TryGetValue(sSymbol, oOptionable) Then
                If Now.DayOfYear = oOptionable.LastUpdated.DayOfYear Then
                    If Not bForce AndAlso Now.Subtract(oOptionable.LastUpdated).TotalSeconds < goGlobals.OptionChainUpdateInterval Then
                        goOptionsDataTracing.TraceVerbose("{0}: Option chain not updated, already updated at {1}.", sSymbol, oOptionable.LastUpdated)
                        Return True
                    Else
                        dTime = oOptionable.MostRecentQuoteTime
                    End If
                Else
                    bRecreateHistory = True
                End If
            End If
        End SyncLock

        'Download the option chain - we have to do this outside of the lock, otherwise the main thread and
        'client requests (e.g. QuickLists) block until the chain is downloaded.
        oNewOptionableData = New COptionable(sSymbol, sCountry, sExchange)
        ' For a symbol not yet cached, dTime is still the default Date and bRecreateHistory is
        ' False, so the download gets the default dTime and the merge does not clear anything.
        tSymbol = New TypeSymbol(sSymbol, sCountry, sExchange, DirectCast(IIf((goSecurity.AuthorizedOptionsModule2()), enuSymbolType.enuImplVol, enuSymbolType.enuOptionsModeled), enuSymbolType))

        If bChain Then
            vContractsList = goOmniDataDownload.DownloadOptionChain(sSymbol, sCountry, sExchange, tSymbol.nType, Now.Date, dTime, tParamsCalls, tParamsPuts, fULPrice, fIR)
            ' A Nothing result stops the update before anything is merged, so the cache is left as
            ' it was.
            If vContractsList Is Nothing Then
                goOptionsDataTracing.TraceVerbose("{0}: DownloadOptionChain returned nothing.", sSymbol)
                Return False
            End If

            'Parse the contracts and put them in the new optionable
            For Each oContract In vContractsList
                ' The option type is derived from the expiration date before validation, so
                ' IsValidOption sees the derived type; contracts it rejects are dropped.
                oContract.Contract.Type = DetermineOptionType(oContract.Contract.ExpirationDate)
                If oNewOptionableData.IsValidOption(oContract.Contract) Then
                    oNewOptionableData.AddContract(oContract)
                End If
            Next oContract
            If goOptionsDataTracing.TraceVerboseEnabled() Then
                goOptionsDataTracing.TraceVerbose("{0}: Option chain updated, {1} calls, {2} puts.", sSymbol, oNewOptionableData.Chain(True).Count, oNewOptionableData.Chain(False).Count)
            End If

            oNewOptionableData.MostRecentQuoteTime = dTime
            oNewOptionableData.CallParams = tParamsCalls
            oNewOptionableData.PutParams = tParamsPuts
            oNewOptionableData.UnderlyingPrice = fULPrice
            oNewOptionableData.InterestRate = fIR
        End If

        'Handle the history update
        If bModeledData Then
            ' A failed history download clears bModeledData, so the merge does not copy this
            ' object's empty history over the cached one.
            If DownloadOptionableHistory(tSymbol) = False Then
                bModeledData = False
            Else
                ' History is read back from the local store the download just updated, not taken
                ' from the downloaded records.
                LoadOptionableHistory(oNewOptionableData)
            End If
        End If

        ' The merge must run on the thread that created moThreadSynch; Invoke blocks this worker
        ' until the merge is done, and the direct call covers an update already running on that
        ' thread.
        If moThreadSynch.InvokeRequired Then
            moThreadSynch.Invoke(moUpdateOptionableInCache, tSymbol, oNewOptionableData, bChain, bModeledData, bRecreateHistory)
            Application.DoEvents()
        Else
            UpdateOptionableInCache(tSymbol, oNewOptionableData, bChain, bModeledData, bRecreateHistory)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Merges a downloaded optionable into the cache under the cache lock, then, outside the lock,
    ''' writes the optionable flag to the symbols database and saves the chain file. bForceUpdate,
    ''' the caller's day-change flag, empties the cached chain first so only the new contracts
    ''' remain; otherwise contracts are updated one at a time.
    ''' </summary>
    Private Sub UpdateOptionableInCache(ByVal tSymbol As TypeSymbol, ByVal oOptionable As COptionable, ByVal bChain As Boolean, ByVal bHistory As Boolean, ByVal bForceUpdate As Boolean)
        Dim oNewContract As IOptionContract
        Dim oDB As CClientDatabase
        Dim oCachedOptionable As COptionable

        SyncLock maoOptionData
            If maoOptionData.TryGetValue(oOptionable.Symbol, oCachedOptionable) Then
                'The optionable is already in the cache. Update it.
                If bChain Then
                    If bForceUpdate Then oCachedOptionable.ClearChain()
                    For Each oNewContract In oOptionable.Chain(True)
                        oCachedOptionable.UpdateContract(oNewContract)
                    Next oNewContract
                    For Each oNewContract In oOptionable.Chain(False)
                        oCachedOptionable.UpdateContract(oNewContract)
                    Next oNewContract
                    ' Quote time only moves forward, so an older download never rewinds it; the IV
                    ' parameters, underlying price and rate are replaced outright.
                    If oOptionable.MostRecentQuoteTime > oCachedOptionable.MostRecentQuoteTime Then
                        oCachedOptionable.MostRecentQuoteTime = oOptionable.MostRecentQuoteTime
                    End If
                    oCachedOptionable.CallParams = oOptionable.CallParams
                    oCachedOptionable.PutParams = oOptionable.PutParams
                    oCachedOptionable.UnderlyingPrice = oOptionable.UnderlyingPrice
                    oCachedOptionable.InterestRate = oOptionable.InterestRate
                End If
                If bHistory Then
                    ' History flows from the new object into the cached one, which stays the
                    ' instance callers hold.
                    oOptionable.CopyHistoryTo(oCachedOptionable)
                End If
            Else
                'The optionable is not in the cache. Add it.
                maoOptionData.Add(oOptionable.Symbol, oOptionable)
                ' A symbol not yet cached stores the new object itself, so the flag and save steps
                ' below act on it directly.
                oCachedOptionable = oOptionable
            End If
            ' LastUpdated changes only when a chain was part of the update, so a history-only
            ' update does not reset the freshness window; SupportsOptions is then set to exactly
            ' HasChain of the merged entry.
            If bChain Then
                oCachedOptionable.LastUpdated = Now
                oCachedOptionable.SupportsOptions = oCachedOptionable.HasChain
                If goOptionsDataTracing.TraceVerboseEnabled() Then
                    goOptionsDataTracing.TraceVerbose("{0}: Option chain CACHE updated, {1} calls, {2} puts.", oCachedOptionable.Symbol, oCachedOptionable.Chain(True).Count, oCachedOptionable.Chain(False).Count)
                End If
            End If
        End SyncLock

        If bChain Then
            ' LoadOptionable reads the flag from the US database, but here it is written to the
            ' database of the symbol's own country, falling back to that country's options
            ' database when it is not V2.
            If goSecurity.AuthorizedOptionsModule2() Then

                ' Ensure Entitlement to Options V2 database.  If the country symbol database does not contain the Optionable V2 tables (like during initial install) then default to Deprecated Options.
                oDB = goDBCD.GetSymbolsDatabase(tSymbol.sCountry, enuSymbolType.enuImplVol)
                If Not IsValidOptionableV2DB(oDB) Then oDB = goDBCD.GetSymbolsDatabase(tSymbol.sCountry, enuSymbolType.enuOptions)

            Else
                oDB = goDBCD.GetSymbolsDatabase(tSymbol.sCountry, enuSymbolType.enuOptions)
            End If

            If IsValidOptionableV2DB(oDB) Then
                UpdateOptionableFlag(oDB, tSymbol.sSymbol, tSymbol.sCountry, tSymbol.sExchange, tSymbol.nType, oCachedOptionable.SupportsOptions)
            End If
            ' The saved file is what LoadOptionableChain reads on the next load, so the disk copy
            ' matches the merged cache entry.
            SaveOptionableChain(oCachedOptionable, tSymbol)
        End If

    End Sub

    ''' <summary>
    ''' Returns Nothing, which is the default Date, for a symbol that is not cached; only sSymbol is
    ''' used.
    ''' </summary>
    Public Function OptionableLastUpdated(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As DravoNo.enuSymbolType) As Date Implements DravoNo.IOptionsDataManager.OptionableLastUpdated
        Dim oOptionable As COptionable
        Dim sNativeStack As String = String.Empty

        Try
            SyncLock maoOptionData
                If maoOptionData.TryGetValue(sSymbol, oOptionable) Then
                    Return oOptionable.LastUpdated
                End If
                Return Nothing
            End SyncLock

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Callers asking for the same key while a request is in flight share one download and are all
    ''' signalled when it ends. Only the first caller for a key queues a pool work item, and it
    ''' always passes bForce True, so background updates ignore the freshness interval. Returns
    ''' Nothing when not entitled.
    ''' </summary>
    Public Function BeginUpdateOptionable(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As DravoNo.enuSymbolType, ByVal bChain As Boolean, ByVal bModeledData As Boolean, ByVal oState As Object, ByVal oCallback As System.AsyncCallback) As System.IAsyncResult Implements DravoNo.IOptionsDataManager.BeginUpdateOptionable
        Dim sNativeStack As String = String.Empty
        Dim oRequestInfo As OptionableRequestInfo
        Dim oAsyncResult As CNSAsyncResult
        Dim sKey As String
        Dim oParms() As Object
        Dim bFound As Boolean

        Try

            If Not IsEntitledForOptions() Then
                Return Nothing
            End If

            ' Holding moQueuedRequests across the lookup, the add and the queueing means the
            ' worker cannot remove the key between this caller finding it and joining its list, so
            ' every joiner is signalled.
            SyncLock moQueuedRequests
                'First get a unique key
                sKey = Key(sSymbol, sCountry, sExchange, nSymbolType, bChain, bModeledData)

                'Second is there an existing request for the same update parameters (symbol, SymbolType, b/h, etc.)?
                If Not moQueuedRequests.TryGetValue(sKey, oRequestInfo) Then
                    oRequestInfo = New OptionableRequestInfo
                    moQueuedRequests.Add(sKey, oRequestInfo)
                Else
                    bFound = True
                End If

                'Create another async result object and add it to the appropriate request info object in moQueuedRequests
                oAsyncResult = New CNSAsyncResult(oState, oCallback)

                ' Taken while moQueuedRequests is held; the worker never holds both locks at once,
                ' so this nesting cannot deadlock with it.
                SyncLock oRequestInfo
                    oRequestInfo.AsyncResults.Add(oAsyncResult)
                End SyncLock


                'This is the first request for optionable information, download the optionable chain
                If Not bFound Then
                    ' The order here is the order UpdateOptionableThread unpacks: request info,
                    ' symbol, country, exchange, type, chain, modeled data, force.
                    oParms = New Object() {oRequestInfo, sSymbol, sCountry, sExchange, nSymbolType, bChain, bModeledData, True}
                    ThreadPool.QueueUserWorkItem(AddressOf UpdateOptionableThread, oParms)
                End If
            End SyncLock

            Return oAsyncResult

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Only blocks until the worker signals completion; it neither reads nor raises the Exception
    ''' the worker may have stored on the result. A Nothing result from BeginUpdateOptionable must
    ''' not be passed in.
    ''' </summary>
    Public Sub EndUpdateOptionable(ByVal oResult As System.IAsyncResult) Implements DravoNo.IOptionsDataManager.EndUpdateOptionable
        Dim sNativeStack As String = String.Empty

        Try
            If Not oResult.IsCompleted Then oResult.AsyncWaitHandle.WaitOne()

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)
        End Try

    End Sub

    ''' <summary>
    ''' Worker for one request key: waits up to 30 seconds for a download slot and runs the update;
    ''' on timeout or failure it stores the exception on every waiting result. It removes the key
    ''' before signalling, so a request made after that point starts a new download instead of
    ''' joining a finished one.
    ''' </summary>
    Private Sub UpdateOptionableThread(oState As Object)
        Dim oParms() As Object = DirectCast(oState, Object())
        Dim oRequestInfo As OptionableRequestInfo = DirectCast(oParms(0), OptionableRequestInfo)
        Dim sSymbol As String = DirectCast(oParms(1), String)
        Dim sCountry As String = DirectCast(oParms(2), String)
        Dim sExchange As String = DirectCast(oParms(3), String)
        Dim nSymbolType As DravoNo.enuSymbolType = DirectCast(oParms(4), DravoNo.enuSymbolType)
        Dim bChain As Boolean = DirectCast(oParms(5), Boolean)
        Dim bModeledData As Boolean = DirectCast(oParms(6), Boolean)
        Dim bForce As Boolean = DirectCast(oParms(7), Boolean)
        Dim sKey As String
        Dim bAcquired As Boolean

        Try
            Try
                bAcquired = moThreadSemaphore.WaitOne(30000, True)
                If Not bAcquired Then
                    Throw New ApplicationException(sSymbol & ": failed to update the optionable data: Timeout.")
                End If
                If Not UpdateOptionableInternal(sSymbol, sCountry, sExchange, nSymbolType, bChain, bModeledData, bForce) Then
                    Throw New ApplicationException(sSymbol & ": failed to update the optionable data. Unknown error.")
                End If
            Catch oEx As Exception
                goOptionsDataTracing.TraceError(sSymbol & ": Update option data error - " & oEx.Message)

                'Set the exception only on callbacks that were waiting for this update
                SyncLock (oRequestInfo)
                    For Each oAsyncResult As CNSAsyncResult In oRequestInfo.AsyncResults
                        oAsyncResult.Exception = oEx
                    Next
                End SyncLock
            Finally
                ' Released only if acquired; a Release without a matching wait could push the
                ' count past the maximum and throw.
                If bAcquired Then moThreadSemaphore.Release()
            End Try

            SyncLock (moQueuedRequests)
                sKey = Key(sSymbol, sCountry, sExchange, nSymbolType, bChain, bModeledData)
                If moQueuedRequests.ContainsKey(sKey) Then moQueuedRequests.Remove(sKey)
            End SyncLock

            SyncLock (oRequestInfo)
                'Signal completion of the operation and invoke all the callbacks
                For Each oAsyncResult As CNSAsyncResult In oRequestInfo.AsyncResults
                    oAsyncResult.SignalCompletion()
                    oAsyncResult.InvokeCallback()
                Next
            End SyncLock
        Catch e As Exception
            ' Logged and not rethrown, since an exception escaping a thread-pool work item would
            ' end the process.
            goOptionsDataTracing.TraceError(sSymbol & ": Update option data thread exception - " & e.Message)
            modOTError.LogException(e, False)
        End Try
    End Sub

    ''' <summary>
    ''' Sorts the cached chain in place; a symbol not in the cache is ignored.
    ''' </summary>
    Public Sub Sort(ByVal sSymbol As String, ByVal fStock As Single, ByVal oComparer As System.Collections.IComparer, ByVal bForceSort As Boolean) Implements DravoNo.IOptionsDataManager.Sort
        Dim oOptionable As COptionable
        Dim sNativeStack As String = String.Empty

        Try

            SyncLock maoOptionData
                If maoOptionData.TryGetValue(sSymbol, oOptionable) Then
                    oOptionable.Sort(fStock, oComparer, bForceSort)
                End If
            End SyncLock

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)
        End Try
    End Sub

#Region "Threshold-Specific Code of COptionsDataManager"

    ''' <summary>
    ''' Runs one batch download of the data type chosen by entitlement, then reloads the history of
    ''' every cached optionable. The two Static flags persist across calls on this instance: one
    ''' refuses re-entry while a run is active, the other makes later calls return False with no
    ''' work unless bForce is set.
    ''' </summary>
    Public Function UpdateOptionsData(ByVal hWndParent As Integer, ByVal bShowProgress As Boolean, ByVal bForce As Boolean) As Boolean Implements DravoNo.IOptionsDataManager.UpdateOptionsData
        Static mbUpdatedThreshold As Boolean
        Static mbUpdatingThreshold As Boolean
        Dim vEnumTypes() As enuSymbolType
        Dim vDetails() As Boolean
        Dim vResults() As Boolean
        Dim sNativeStack As String = String.Empty

        Try

            If mbUpdatingThreshold Then Return False
            mbUpdatingThreshold = True
            Try

                If Not goSecurity.AuthorizedOptionsModule() And Not goSecurity.AuthorizedOptionsModule2() Then Return False
                ' mbUpdatedThreshold is set even when the batch reports failure, so only bForce
                ' starts another run.
                If mbUpdatedThreshold And Not bForce Then Return False

                ' One element each, matching the count of 1 passed to DownloadBatch.
                vEnumTypes = New enuSymbolType(0) {}
                vResults = New Boolean(0) {}
                vDetails = New Boolean(0) {}

                If goSecurity.AuthorizedOptionsModule2() Then
                    vEnumTypes(0) = enuSymbolType.enuImplVol
                Else
                    vEnumTypes(0) = enuSymbolType.enuOptionsModeled
                End If
                ' Exit Function returns the default False; the Finally block still clears the
                ' re-entry flag and the cancelable state.
                If Not goGlobals.goLSNSData.IsInstalled(vEnumTypes(0), False) Then Exit Function

                goProcess.ProcessIsCancelable = True
                goProcess.ProcessMajor = TL("Downloading options modeled data...")
                goSignalWatch.GetWebINIFile(True)
                Dim bResult As Boolean = goGlobals.goOmniDataBatchDownload.DownloadBatch(hWndParent, Not bShowProgress, vEnumTypes, 1, True, True, vResults, vDetails)

                goProcess.ProcessMajor = TL("Reloading cached data...")
                ' Cached optionables hold history copied in at load time, so they are refreshed
                ' from the updated store here.
                ReloadHistory()

                goProcess.ProcessMajor = TL("Options modeled data update done.")
                mbUpdatedThreshold = True
                Return bResult

            Finally
                goProcess.ProcessIsCancelable = False
                mbUpdatingThreshold = False
            End Try

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)
        End Try
    End Function
#End Region

#Region "Optionable History"

    ''' <summary>
    ''' Returns False and leaves the optionable as it was when not entitled, when the update store
    ''' is unavailable, or when the symbol's history directory does not exist yet;
    ''' SaveOptionableChain creates that directory.
    ''' </summary>
    Private Function LoadOptionableChain(ByVal oOptionable As COptionable, ByVal tSymbol As TypeSymbol) As Boolean
        Dim sPath As String

        If Not IsEntitledForOptions() Then Return False
        If goDBUpdates Is Nothing Then Return False

        sPath = goDBUpdates.GetHistoryPath(tSymbol)
        If Not System.IO.Directory.Exists(sPath) Then Return False

        oOptionable.Load(goDBUpdates.GetInfoFileName(tSymbol))
        Return True
    End Function

    ''' <summary>
    ''' Writes to the same info file name LoadOptionableChain reads, creating the history directory
    ''' first when needed.
    ''' </summary>
    Private Function SaveOptionableChain(ByVal oOptionable As COptionable, ByVal tSymbol As TypeSymbol) As Boolean
        Dim sPath As String

        If Not IsEntitledForOptions() Then Return False
        If goDBUpdates Is Nothing Then Return False

        sPath = goDBUpdates.GetHistoryPath(tSymbol)
        If Not System.IO.Directory.Exists(sPath) Then System.IO.Directory.CreateDirectory(sPath)

        oOptionable.Save(goDBUpdates.GetInfoFileName(tSymbol))
        Return True
    End Function

    ''' <summary>
    ''' Copies the symbol's whole local history into the optionable between BeginAddHistory and
    ''' EndAddHistory. Returns False through Exit Function when no history can be loaded, and then
    ''' adds no records.
    ''' </summary>
    Friend Shared Function LoadOptionableHistory(ByVal oOptionable As COptionable) As Boolean
        Dim tHistory() As TypeBar
        Dim lNumBars As Integer
        Dim lCtr As Integer
        Dim tSymbol As TypeSymbol
        Dim tOptionHist As TypeOptionableHistoryRecord

        ' History is read under the ImplVol type with Options Module 2, else under the modeled type.
        tSymbol = New TypeSymbol(oOptionable.Symbol, oOptionable.Country, oOptionable.Exchange, DirectCast(IIf(goSecurity.AuthorizedOptionsModule2(), enuSymbolType.enuImplVol, enuSymbolType.enuOptionsModeled), enuSymbolType))


        ' Date.MaxValue and Integer.MaxValue ask for every bar up to the latest; lNumBars tells
        ' how many elements of tHistory are filled.
        If LoadHistory(tSymbol, Date.MaxValue, Integer.MaxValue, tHistory, lNumBars) = False Then Exit Function

        oOptionable.BeginAddHistory()
        For lCtr = 0 To lNumBars - 1

            ' Field-for-field mapping from a bar to a history record; DownloadOptionableHistory
            ' applies the inverse, so a field added to one mapping must be added to the other.
            tOptionHist.Date = tHistory(lCtr).dDate
            tOptionHist.fInterestRate = tHistory(lCtr).tQuote.fIR

            tOptionHist.tParamsCalls.IVA = tHistory(lCtr).tQuote.tIVCalls.fIVA
            tOptionHist.tParamsCalls.IVB = tHistory(lCtr).tQuote.tIVCalls.fIVB
            tOptionHist.tParamsCalls.IVC = tHistory(lCtr).tQuote.tIVCalls.fIVC
            tOptionHist.tParamsCalls.IVD = tHistory(lCtr).tQuote.tIVCalls.fIVD
            tOptionHist.tParamsCalls.IVE = tHistory(lCtr).tQuote.tIVCalls.fIVE

            tOptionHist.tParamsCalls.IVAvg = tHistory(lCtr).tQuote.tIVCalls.fIVAvg
            tOptionHist.tParamsCalls.VolSum = tHistory(lCtr).tQuote.tIVCalls.fVolSum
            tOptionHist.tParamsCalls.OISum = tHistory(lCtr).tQuote.tIVCalls.fOISum

            tOptionHist.tParamsPuts.IVA = tHistory(lCtr).tQuote.tIVPuts.fIVA
            tOptionHist.tParamsPuts.IVB = tHistory(lCtr).tQuote.tIVPuts.fIVB
            tOptionHist.tParamsPuts.IVC = tHistory(lCtr).tQuote.tIVPuts.fIVC
            tOptionHist.tParamsPuts.IVD = tHistory(lCtr).tQuote.tIVPuts.fIVD
            tOptionHist.tParamsPuts.IVE = tHistory(lCtr).tQuote.tIVPuts.fIVE

            tOptionHist.tParamsPuts.IVAvg = tHistory(lCtr).tQuote.tIVPuts.fIVAvg
            tOptionHist.tParamsPuts.VolSum = tHistory(lCtr).tQuote.tIVPuts.fVolSum
            tOptionHist.tParamsPuts.OISum = tHistory(lCtr).tQuote.tIVPuts.fOISum

            oOptionable.AddHistoryRecord(tOptionHist)

        Next lCtr
        oOptionable.EndAddHistory()

        Return True
    End Function

    ''' <summary>
    ''' Fetches history newer than the local end date and writes it to the local store. Returns
    ''' False without writing when the end date cannot be found or the download fails.
    ''' </summary>
    Private Function DownloadOptionableHistory(ByVal tSymbol As TypeSymbol) As Boolean
        Dim tNewHistory() As TypeBar
        Dim oNewHistory() As TypeOptionableHistoryRecord
        Dim bSymbolCached As Boolean
        Dim dNewEndDate As Date
        Dim lCtr As Integer
        Dim lNumNewBars As Integer

        ' With no history in either store, the sentinel date becomes the download start; the check
        ' after conversion compares against the same value to choose between creating and
        ' updating.
        If goDBCD.HistoryExists(tSymbol) = False AndAlso goDBUpdates.HistoryExists(tSymbol) = False Then
            'The symbol is not initialized yet. Create a new history.
            dNewEndDate = New Date(599266080000000000) 'To indicate that a new history should be created
        Else
            'The symbol is already initialized. Determine the date that the previous local quotes end at.
            If DetermineSymbolEndDate(tSymbol, dNewEndDate, bSymbolCached) = False Then Exit Function
        End If

        ' The range runs from the local end date to now; lNumNewBars tells how many elements of
        ' oNewHistory are filled.
        If goOmniDataDownload.DownloadOptionableHistory(tSymbol.sSymbol, tSymbol.sCountry, tSymbol.sExchange, tSymbol.nType, dNewEndDate, Now, lNumNewBars, oNewHistory) = False Then Exit Function

        ' With zero new bars, ReDim to -1 gives an empty array and the loop does nothing, while
        ' the save and cache steps still run with a count of zero.
        ReDim tNewHistory(lNumNewBars - 1)
        For lCtr = 0 To lNumNewBars - 1
            tNewHistory(lCtr).dDate = oNewHistory(lCtr).Date

            tNewHistory(lCtr).tQuote.fIR = oNewHistory(lCtr).fInterestRate

            tNewHistory(lCtr).tQuote.tIVCalls.fIVA = oNewHistory(lCtr).tParamsCalls.IVA
            tNewHistory(lCtr).tQuote.tIVCalls.fIVB = oNewHistory(lCtr).tParamsCalls.IVB
            tNewHistory(lCtr).tQuote.tIVCalls.fIVC = oNewHistory(lCtr).tParamsCalls.IVC
            tNewHistory(lCtr).tQuote.tIVCalls.fIVD = oNewHistory(lCtr).tParamsCalls.IVD
            tNewHistory(lCtr).tQuote.tIVCalls.fIVE = oNewHistory(lCtr).tParamsCalls.IVE

            tNewHistory(lCtr).tQuote.tIVCalls.fIVAvg = oNewHistory(lCtr).tParamsCalls.IVAvg
            tNewHistory(lCtr).tQuote.tIVCalls.fVolSum = oNewHistory(lCtr).tParamsCalls.VolSum
            tNewHistory(lCtr).tQuote.tIVCalls.fOISum = oNewHistory(lCtr).tParamsCalls.OISum

            tNewHistory(lCtr).tQuote.tIVPuts.fIVA = oNewHistory(lCtr).tParamsPuts.IVA
            tNewHistory(lCtr).tQuote.tIVPuts.fIVB = oNewHistory(lCtr).tParamsPuts.IVB
            tNewHistory(lCtr).tQuote.tIVPuts.fIVC = oNewHistory(lCtr).tParamsPuts.IVC
            tNewHistory(lCtr).tQuote.tIVPuts.fIVD = oNewHistory(lCtr).tParamsPuts.IVD
            tNewHistory(lCtr).tQuote.tIVPuts.fIVE = oNewHistory(lCtr).tParamsPuts.IVE

            tNewHistory(lCtr).tQuote.tIVPuts.fIVAvg = oNewHistory(lCtr).tParamsPuts.IVAvg
            tNewHistory(lCtr).tQuote.tIVPuts.fVolSum = oNewHistory(lCtr).tParamsPuts.VolSum
            tNewHistory(lCtr).tQuote.tIVPuts.fOISum = oNewHistory(lCtr).tParamsPuts.OISum
        Next lCtr

        ' An end date of Nothing from DetermineSymbolEndDate differs from the sentinel, so such a
        ' symbol takes the update branch.
        If dNewEndDate = New Date(599266080000000000) Then
            'This was a new symbol. Save the history in the correct database.
            SaveNewHistory(tSymbol, tNewHistory, lNumNewBars, False)
        Else
            'Try to update the cached quotes allowing fPrice to be 0 (options history exists but values are modeled)
            goDBUpdates.UpdateHistory(tSymbol, tNewHistory, lNumNewBars, False)
        End If

        'mark added quotes to be included in "get updates":
        UpdateCachedQuotes(tSymbol, tNewHistory, lNumNewBars)
        UpdateCachedCorrections(tSymbol, False, tNewHistory, lNumNewBars)

        goDBCD.DeleteFileRequest(tSymbol)

        Return True
    End Function

    ''' <summary>
    ''' Holds the cache lock for the whole loop, so no load or merge changes the set of entries
    ''' meanwhile.
    ''' </summary>
    Private Sub ReloadHistory()
        Dim oOptionable As COptionable

        SyncLock maoOptionData
            For Each oOptionable In maoOptionData.Values
                LoadOptionableHistory(oOptionable)
            Next
        End SyncLock

    End Sub

    ''' <summary>
    ''' Finds the date of the latest local bar, trying the cached history first (setting
    ''' bSymbolCached), then the update store, then the base database; each asks for one bar before
    ''' Date.MaxValue. With no history anywhere, dEndDate is Nothing and True is still returned; an
    ''' exception from the last two loads returns False.
    ''' </summary>
    Private Function DetermineSymbolEndDate(ByRef tSymbol As TypeSymbol, ByRef dEndDate As Date, ByRef bSymbolCached As Boolean) As Boolean
        Dim tHistory() As TypeBar
        Dim lNumBars As Integer

        bSymbolCached = False

        If LoadCachedHistory(tSymbol, Date.MaxValue, 1, tHistory, lNumBars) Then
            dEndDate = tHistory(lNumBars - 1).dDate
            bSymbolCached = True
        Else
            Try
                If goDBUpdates.LoadHistory(tSymbol, Date.MaxValue, 1, tHistory, lNumBars) Then 'if updates found history - load it
                    ' Vendor History files are not guaranteed to be sorted ascending
                    Array.Sort(tHistory)
                    dEndDate = tHistory(lNumBars - 1).dDate
                ElseIf goDBCD.LoadHistory(tSymbol, Date.MaxValue, 1, tHistory, lNumBars) Then
                    dEndDate = tHistory(lNumBars - 1).dDate
                Else
                    'the symbol seems to be new but still has to be initialized
                    dEndDate = Nothing

                End If

            Catch ex As Exception
                Dim sFileName As String
                sFileName = goDBUpdates.GetHistoryFileName(tSymbol)

                ' The decode failure is reported against the update-store history file name,
                ' whichever of the two loads threw.
                goDBCD.HandleDecodingException("CBatchDownload.DownloadSymbol", ex, tSymbol.sCountry, tSymbol.nType, sFileName, enuFileType.enuHistory)
                Return False

            End Try
        End If

        Return True

    End Function
#End Region

#Region "Methods to setup and query the option specific database tables"
    ''' <summary>
    ''' True only when a row for this symbol exists with Optionable True; country, exchange and type
    ''' are not part of the query. The symbol passes through SQLFixup before it goes inside the
    ''' quoted literal.
    ''' </summary>
    Private Function IsOptionableSymbol(ByVal oDB As CClientDatabase, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As Boolean
        Dim vValue As Object
        Dim sSQL As String

        If Not IsValidOptionableV2DB(oDB) Then Return False

        sSQL = String.Format("SELECT [Symbol] FROM [UnderlyingSymbols] WHERE [Symbol] = '{0}' AND [Optionable] = True", SQLFixup(sSymbol))
        vValue = oDB.ExecuteScalar(sSQL)

        If (vValue Is Nothing) OrElse IsDBNull(vValue) Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Brings the stored flag in line with bOptionable using at most one statement: a row whose
    ''' flag differs is updated, a missing row with bOptionable True is inserted, and a matching
    ''' flag or a missing row with False runs nothing. A row holding False with bOptionable True
    ''' gives an UPDATE setting it to True.
    ''' </summary>
    Private Sub UpdateOptionableFlag(ByVal oDB As CClientDatabase, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal bOptionable As Boolean)
        Dim vValue As Object
        Dim sSQL As String = String.Empty

        If Not IsValidOptionableV2DB(oDB) Then Exit Sub
        sSQL = String.Format("SELECT [Optionable] FROM [UnderlyingSymbols] WHERE [Symbol] = '{0}'", SQLFixup(sSymbol))
        vValue = oDB.ExecuteScalar(sSQL)

        sSQL = String.Empty

        If (vValue IsNot Nothing) AndAlso Not IsDBNull(vValue) Then
            If bOptionable <> CType(vValue, Boolean) Then sSQL = String.Format("UPDATE [UnderlyingSymbols] SET [Optionable] = {0} WHERE [Symbol] = '{1}'", IIf(bOptionable, "True", "False"), SQLFixup(sSymbol))
        Else
            If bOptionable Then sSQL = String.Format("INSERT INTO [UnderlyingSymbols] ([Symbol],[Country],[Exchange],[Type],[Optionable]) VALUES('{0}','{1}','{2}',{3},True)", SQLFixup(sSymbol), SQLFixup(sCountry), SQLFixup(sExchange), CInt(nSymbolType))
        End If

        ' Test for the empty string.  If entitlement changed to false and the Symbol is not in the Database then an invalid INSERT statement will be constructed.
        If sSQL <> String.Empty Then oDB.ExecuteNonQuery(sSQL)
    End Sub

#End Region

    ''' <summary>
    ''' Only these six parameters make up the key; state, callback and bForce are not in it, so
    ''' callers that differ only in those join the same request.
    ''' </summary>
    Private Function Key(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As DravoNo.enuSymbolType, ByVal bChain As Boolean, ByVal bModeledData As Boolean) As String
        ' CStr of an enum gives its number, so symbol "ABC", country "US", exchange "X", type
        ' value 3, a chain and no modeled data give "ABC;US;X;3;True;False".
        Return sSymbol & ";" & sCountry & ";" & sExchange & ";" & CStr(nSymbolType) & ";" & CStr(bChain) & ";" & CStr(bModeledData)
    End Function

    ''' <summary>
    ''' All three checks must pass: a version 1.5 database is rejected even with an
    ''' [UnderlyingSymbols] table, and a 2.0 database without that table is rejected too.
    ''' </summary>
    Private Function IsValidOptionableV2DB(ByVal oDB As CClientDatabase) As Boolean
        If oDB Is Nothing Then Return False
        If oDB.DatabaseVersion < moDbVersionUnderlying Then Return False
        If Not oDB.TableExists("UnderlyingSymbols") Then Return False
        Return True
    End Function

    Private Function IsEntitledForOptions() As Boolean
        ' Use a write lock to serialize access to the goGlobals.EntitledForOptions Boolean property. Not critical that the
        ' property is locked here for all updates during the course of this class.
        goCheckEntitlementsLock.EnterWriteLock()
        Try
            ' The Return runs through Finally, so the write lock is released on every path.
            Return goGlobals.EntitledForOptions
        Finally
            goCheckEntitlementsLock.ExitWriteLock()
        End Try
    End Function


End Class
