Imports System.Windows.Forms
Imports DravoNo
Imports MivoLor
Imports VTUtility100
Imports Xunit

Public Class OptionsDataManagerTests

    ''' <summary>The library with MSFT's bars at the vendor; option entitlement on (the tests start behind that check).</summary>
    Private Shared Function EntitledLibrary() As CTestLibrary
        Dim oLibrary As New CTestLibrary
        ' Closes(30, 100, 2) alternates 102 and 98. Index 29 is odd, so the last close is 98.
        oLibrary.WriteBars("MSFT", CTestLibrary.Closes(30, 100, 2))
        ' The flag is set after the CTestLibrary constructor has replaced goGlobals with a new
        ' CGlobals. Setting it earlier would be lost.
        modUtilityMain.goGlobals.EntitledForOptions = True
        Return oLibrary
    End Function

    <Fact>
    Public Sub AChainDownloadedFromTheVendorIsServedFromTheCache()
        Dim oLibrary As CTestLibrary = EntitledLibrary()
        Dim oManager As New COptionsDataManager

        Assert.True(oManager.UpdateOptionable("MSFT", "US", "NASDAQ", enuSymbolType.enuSecurity, True, False, False))
        Dim oOptionable As IOptionable = oManager.LoadOptionable("MSFT", "US", "NASDAQ", enuSymbolType.enuSecurity)
        ' Five strikes around the last close (98) for two expirations.
        Assert.Equal(10, oOptionable.Chain(True).Count)
        Assert.Equal(10, oOptionable.Chain(False).Count)
        ' Strike 100 is one of the five strikes around the last close of 98.
        Assert.Contains(oOptionable.Chain(True), Function(o) o.Contract.StrikePrice = 100)
        Assert.True(oOptionable.SupportsOptions)
        ' A second load returns the same instance, so the chain comes from the manager's cache and
        ' is not rebuilt.
        Assert.Same(oOptionable, oManager.LoadOptionable("MSFT", "US", "NASDAQ", enuSymbolType.enuSecurity))

        ' The chain was saved: a manager started afresh reads it from the data folder.
        Dim oReloaded As IOptionable = New COptionsDataManager().LoadOptionable("MSFT", "US", "NASDAQ", enuSymbolType.enuSecurity)
        ' A new manager starts with an empty cache, so these 20 contracts can only have been read
        ' from what the first manager saved.
        Assert.Equal(20, oReloaded.Chain(True).Count + oReloaded.Chain(False).Count)
    End Sub

    <Fact>
    Public Sub AnUpdateWithinTheIntervalDoesNotDownloadUnlessForced()
        Dim oLibrary As CTestLibrary = EntitledLibrary()
        Dim oManager As New COptionsDataManager
        ' The interval is long enough that the second update below falls inside it.
        modUtilityMain.goGlobals.OptionChainUpdateInterval = 3600

        Assert.True(oManager.UpdateOptionable("MSFT", "US", "", enuSymbolType.enuSecurity, True, False, False))
        Dim dFirst As Date = oManager.OptionableLastUpdated("MSFT", "US", "", enuSymbolType.enuSecurity)
        ' The pause lets the forced download's timestamp differ from the first.
        Threading.Thread.Sleep(20)
        Assert.True(oManager.UpdateOptionable("MSFT", "US", "", enuSymbolType.enuSecurity, True, False, False))
        ' The unforced update still reports success but leaves the timestamp as it was, so nothing
        ' was downloaded.
        Assert.Equal(dFirst, oManager.OptionableLastUpdated("MSFT", "US", "", enuSymbolType.enuSecurity))
        Assert.True(oManager.UpdateOptionable("MSFT", "US", "", enuSymbolType.enuSecurity, True, False, True))
        Assert.True(oManager.OptionableLastUpdated("MSFT", "US", "", enuSymbolType.enuSecurity) > dFirst)
    End Sub

    ''' <summary>Waits for the callbacks as the program's window thread does, handling its messages.</summary>
    Private Shared Sub WaitForCallbacks(ByVal colCalled As List(Of IAsyncResult), ByVal nCount As Integer)
        ' The 30-second cap ends the wait if a callback never comes. The count assertion then
        ' fails instead of the test hanging.
        Dim dLimit As Date = Now.AddSeconds(30)
        While colCalled.Count < nCount AndAlso Now < dLimit
            ' DoEvents pumps the thread's messages so that callbacks delivered through them can
            ' run.
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    <Fact>
    Public Sub ABackgroundUpdateCallsBackWithTheStateOrTheFailure()
        Dim oLibrary As CTestLibrary = EntitledLibrary()
        Dim oManager As New COptionsDataManager
        Dim colCalled As New List(Of IAsyncResult)
        ' The lock guards the list, since callbacks may add to it while the waiting loop reads its
        ' count.
        Dim oCallback As New AsyncCallback(Sub(r)
                                               SyncLock colCalled
                                                   colCalled.Add(r)
                                               End SyncLock
                                           End Sub)

        Dim oDone As IAsyncResult = oManager.BeginUpdateOptionable("MSFT", "US", "", enuSymbolType.enuSecurity, True, True, "msft", oCallback)
        ' No bars were written for this symbol. Its failure is carried in the result's Exception
        ' and not thrown at the caller.
        Dim oFailed As IAsyncResult = oManager.BeginUpdateOptionable("IBM", "US", "", enuSymbolType.enuSecurity, True, False, "ibm", oCallback)
        WaitForCallbacks(colCalled, 2)
        ' Only the successful update is ended. The failed one is inspected through its result
        ' object instead.
        oManager.EndUpdateOptionable(oDone)

        Assert.Equal(2, colCalled.Count)
        Assert.Equal("msft", oDone.AsyncState)
        Assert.Null(DirectCast(oDone, CNSAsyncResult).Exception)
        ' The vendor has no bars of IBM: its update fails and says so.
        Assert.IsType(Of ApplicationException)(DirectCast(oFailed, CNSAsyncResult).Exception)
        Dim oOptionable As IOptionable = oManager.LoadOptionable("MSFT", "US", "", enuSymbolType.enuSecurity)
        Assert.True(oOptionable.HasChain)
        ' The modeled history asked for was saved and read back (older options module: modeled type).
        Assert.NotEqual(Date.MinValue, oOptionable.HistoryStartDate)
        ' The chain's surface is flat at the closes' volatility (returns of +-4%: about 65% a year).
        Assert.InRange(oOptionable.ImpliedVolatility(Today, True, 90, Today.AddDays(30), 98), 0.6F, 0.7F)
    End Sub

    <Fact>
    Public Sub WithoutTheOptionEntitlementNothingIsDownloaded()
        ' A fresh CTestLibrary leaves the option entitlement off.
        Dim oLibrary As New CTestLibrary
        oLibrary.WriteBars("MSFT", CTestLibrary.Closes(30, 100, 2))
        Dim oManager As New COptionsDataManager

        ' Without the entitlement the background update starts nothing and returns Nothing, so no
        ' callback will come.
        Assert.Null(oManager.BeginUpdateOptionable("MSFT", "US", "", enuSymbolType.enuSecurity, True, False, Nothing, Nothing))
        Assert.False(oManager.UpdateOptionable("MSFT", "US", "", enuSymbolType.enuSecurity, True, False, True))
        Assert.False(oManager.LoadOptionable("MSFT", "US", "", enuSymbolType.enuSecurity).HasChain)
        ' UpdateOptionsData refuses as well, even when forced.
        Assert.False(oManager.UpdateOptionsData(0, False, True))
    End Sub

End Class
