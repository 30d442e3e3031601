Imports System.IO
Imports DravoNo
Imports VTBrokerageEngine100
Imports VTProcess100
Imports VTUtility100

''' <summary>The alert manager on the program's data and analysis servers over the feed's files.</summary>
Public Class AlertManagerTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own folder, and Dispose
    ''' deletes it.
    ''' </summary>
    Private ReadOnly msFolder As String = Path.Combine(Path.GetTempPath(), "AlertTests" & Guid.NewGuid.ToString("N"))
    Private ReadOnly moServer As CDataServer
    Private ReadOnly moAnalyzer As CAnalyzeServer

    Public Sub New()
        Directory.CreateDirectory(msFolder)
        modOTError.InitError(msFolder, "Alerts.log")
        ' Deleting the brokerage database means alerts saved by an earlier test are never loaded.
        ' The separator is replaced so that the path also resolves off Windows.
        File.Delete(EvveRen.CDBUtils.BrokerageDBPath().Replace("\"c, Path.DirectorySeparatorChar))
        ' A prog ID's part before the first dot is used as the assembly name, and the whole prog
        ' ID as the type name.
        DravoNo.modMain.gdelCreatePlottable = Function(sProgId) CType(Activator.CreateInstance(sProgId.Substring(0, sProgId.IndexOf("."c)), sProgId).Unwrap(), CPlottableBase)
        modUtilityMain.goGlobals = New CGlobals
        VTVotingEngine100.modVotingEngine.goSecurity = New VTVotingEngine100.CSecurity
        VTPatternEngine100.modMain.goPatternMgr = New VTPatternEngine100.CPatternManager
        ' Ten trading days from Monday 1 January 2024, each bar within the one before's range.
        Dim colLines As New List(Of String) From {"Date,Time,Open,High,Low,Close,Volume"}
        Dim dDay As Date = #1/1/2024#
        For i As Integer = 0 To 9
            colLines.Add(String.Format("{0:yyyy-MM-dd},,100,101,99,100,1000", dDay))
            ' After Friday the date jumps three days, so the ten bars cover 1–5 and 8–12 January,
            ' and the last bar is Friday 12 January.
            dDay = dDay.AddDays(If(dDay.DayOfWeek = DayOfWeek.Friday, 3, 1))
        Next
        File.WriteAllLines(Path.Combine(msFolder, "IBM.csv"), colLines)
        ' The ticks file starts empty. Tests append trades to it only after connecting.
        File.WriteAllText(Path.Combine(msFolder, "IBM.ticks"), "")
        moServer = New CDataServer(msFolder)
        moAnalyzer = New CAnalyzeServer(moServer, VTPatternEngine100.modMain.goPatternMgr)
        modUtilityMain.goVote = moAnalyzer
        VTProcess100.modMain.goDataServer = moServer
        VTProcess100.modMain.goDPMgr = New CDPMgr(moServer, New CSymbolMgr)
        VTProcess100.modMain.goDPMgr.GetDP("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, enuPeriodicity.enuPeriodDaily, 1)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The server is disconnected first because the folder about to be deleted holds the files
        ' it reads.
        moServer.Disconnect()
        Directory.Delete(msFolder, True)
    End Sub

    ''' <summary>Runs the program's messages until fnDone holds or 10 s pass.</summary>
    Private Shared Function WaitFor(ByVal fnDone As Func(Of Boolean)) As Boolean
        ' After 10 s the loop stops, and the final check of fnDone lets the assertion fail instead
        ' of the test hanging.
        Dim dEnd As Date = Now.AddSeconds(10)
        Do Until fnDone() OrElse Now > dEnd
            ' Dialogs and timers on this thread only make progress while its messages are pumped.
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return fnDone()
    End Function

    ''' <summary>Does what the user does in the next window of the type that opens.</summary>
    Private Shared Function WhenOpen(Of T As Form)(ByVal fnDo As Action(Of T)) As Timer
        ' A Windows Forms timer ticks on this thread through whatever message loop is running.
        ' That lets it work a window opened by a call that has not returned yet.
        Dim oTimer As New Timer With {.Interval = 100}
        AddHandler oTimer.Tick, Sub()
                                    Dim oForm As T = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                                    ' A form can appear in OpenForms before it is shown, so the
                                    ' handler waits until it is visible.
                                    If oForm Is Nothing OrElse Not oForm.Visible Then Exit Sub
                                    ' The timer is stopped before acting so that the action runs
                                    ' once. The caller's Using then disposes it.
                                    oTimer.Stop()
                                    fnDo(oForm)
                                End Sub
        oTimer.Start()
        Return oTimer
    End Function

    <Fact>
    Public Sub AMapPatternAlertFiresOnAGapIsAcknowledgedKeptAndDeletedWithTheFiredOnes()
        Dim oManager As New CAlertManager(Nothing, moServer, moAnalyzer)
        Dim nAlertID As Integer
        Using WhenOpen(Of frmEditAlert)(Sub(f)
                                             f.optPattern.Checked = True
                                             f.chkPlaySound.Checked = False
                                             f.chkMsgBox.Checked = True
                                             f.cmdSave.PerformClick()
                                         End Sub)
            ' With no symbol given, the dialog's pattern choice decides the alert's type, which
            ' comes back as PatternAlertMap.
            Assert.True(oManager.AddRegularAlert(Nothing, 0, False, nAlertID))
        End Using
        Dim oAlert As CVTAlert = oManager.Alert(nAlertID)
        Assert.Equal(IAlertManager.enuAlertType.PatternAlertMap, oAlert.RTField)
        Assert.Equal(IAlertManager.enuAlertStatus.Alert_Active, oAlert.Status)

        ' Monday's bar trades wholly above Friday's high of 101; Tuesday's first trade completes it.
        moServer.Connect()
        File.AppendAllText(Path.Combine(msFolder, "IBM.ticks"), "2024-01-15 09:30:00,103,100" & vbLf & "2024-01-16 09:30:00,103,100" & vbLf)
        ' Clicking the message's accept button is what sets Acknowledged.
        Using WhenOpen(Of VTBrokerageUI100.frmAlert)(Sub(f) CType(f.AcceptButton, Button).PerformClick())
            Assert.True(WaitFor(Function() oAlert.Acknowledged))
        End Using
        Assert.Equal(IAlertManager.enuAlertStatus.Alert_Triggered, oAlert.Status)
        ' Disposing and creating a new manager shows the status and acknowledgement were stored,
        ' not just held in memory.
        oManager.Dispose()

        ' The next start finds it as it was; deleting the fired ones deletes it.
        oManager = New CAlertManager(Nothing, moServer, moAnalyzer)
        oAlert = oManager.Alert(nAlertID)
        Assert.True(oAlert.Acknowledged)
        Assert.Equal(IAlertManager.enuAlertStatus.Alert_Triggered, oAlert.Status)
        ' RemoveAlerts returns how many alerts matched the predicate and were deleted.
        Assert.Equal(1, oManager.RemoveAlerts(Function(a) a.Status = IAlertManager.enuAlertStatus.Alert_Triggered))
        oManager.Dispose()
        ' A manager with no servers still reads the stored alerts, and now finds none.
        Assert.Empty(New CAlertManager(Nothing, Nothing, Nothing).Alerts())
    End Sub

    <Fact>
    Public Sub AnAlertIsEditedInTheDialogAndRemovedOnceTheUserAgrees()
        Dim oManager As New CAlertManager(Nothing, Nothing, Nothing)
        Dim nAlertID As Integer
        Dim nRTField As IAlertManager.enuAlertType
        ' Saving untouched creates an alert with the dialog's defaults, which the edit below
        ' changes.
        Using WhenOpen(Of frmEditAlert)(Sub(f) f.cmdSave.PerformClick())
            Assert.True(oManager.AddRegularAlert(Nothing, 0, False, nAlertID))
        End Using
        Using WhenOpen(Of frmEditAlert)(Sub(f)
                                             f.optIndicator.Checked = True
                                             f.optLong.Checked = True
                                             f.txtLongIndicator.Text = "Close > Open"
                                             f.cmdSave.PerformClick()
                                         End Sub)
            ' EditAlert reports the alert's new type through nRTField.
            oManager.EditAlert(nAlertID, nRTField, Nothing)
        End Using
        Assert.Equal(IAlertManager.enuAlertType.IndicatorAlertMap, nRTField)
        ' A new manager reads the edited indicator back from storage.
        Assert.Equal("Close > Open", New CAlertManager(Nothing, Nothing, Nothing).Alert(nAlertID).LongIndicator)

        Using oAnswer As New Timer With {.Interval = 100}
            AddHandler oAnswer.Tick, Sub()
                                         ' The matching forms are copied with ToList first,
                                         ' because clicking Yes closes a form and would change
                                         ' OpenForms during the loop. The "&" is stripped so an
                                         ' access-key marker does not hide the button's text.
                                         For Each oQuestion As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Text = "Delete Alert").ToList()
                                             oQuestion.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Yes").PerformClick()
                                         Next
                                     End Sub
            oAnswer.Start()
            ' The False argument leads to the "Delete Alert" question, which the timer answers
            ' Yes.
            oManager.RemoveAlert(nAlertID, False)
        End Using
        Assert.Empty(oManager.Alerts())
    End Sub

    Private Class CVotes
        Inherits CVoteLineBase
    End Class

    ''' <summary>A new alert on IBM through the dialog: a signal alert on the entries of one side, with no sound or message.</summary>
    Private Shared Function AddEntryAlert(ByVal oManager As CAlertManager, ByVal bLong As Boolean) As CVTAlert
        Dim nAlertID As Integer
        Dim oSymbol As INSSymbol = New CSymbol("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, "Test")
        Using WhenOpen(Of frmEditAlert)(Sub(f)
                                             f.optSignal.Checked = True
                                             ' Only entries trigger these alerts, not pending
                                             ' signals.
                                             f.chkSignalPending.Checked = False
                                             f.chkSignalEntry.Checked = True
                                             f.optLong.Checked = bLong
                                             f.optShort.Checked = Not bLong
                                             f.chkPlaySound.Checked = False
                                             f.chkMsgBox.Checked = False
                                             f.cmdSave.PerformClick()
                                         End Sub)
            oManager.AddRegularAlert(oSymbol, 0, False, nAlertID)
        End Using
        Return oManager.Alert(nAlertID)
    End Function

    <Fact>
    Public Sub ASignalAlertFiresOnAnEntryOfItsSideOnly()
        Dim oVotes As New CVotes
        ' Bars 0 to 9 are 1 to 12 January, so index 10 is the bar that Monday's ticks make.
        oVotes.AddVote(10, 1)
        moAnalyzer.GetReference("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, Nothing).AddVoteLine("Votes", enuPeriodicity.enuPeriodDaily, 1, oVotes)
        Dim oManager As New CAlertManager(New VTCore100.CCoreLib("Default"), moServer, moAnalyzer)
        Dim oLong As CVTAlert = AddEntryAlert(oManager, True)
        Dim oShort As CVTAlert = AddEntryAlert(oManager, False)
        Assert.Equal(CInt(enuSignalEvents.Entry), oLong.AlertSignalType)

        ' One long vote on the bar that Monday makes: a long entry.
        moServer.Connect()
        File.AppendAllText(Path.Combine(msFolder, "IBM.ticks"), "2024-01-15 09:30:00,100,100" & vbLf & "2024-01-16 09:30:00,100,100" & vbLf)
        ' The long alert triggers on the entry.
        Assert.True(WaitFor(Function() oLong.Status = IAlertManager.enuAlertStatus.Alert_Triggered))
        ' The short alert stays active through the same entry, since it is for the other side.
        Assert.Equal(IAlertManager.enuAlertStatus.Alert_Active, oShort.Status)
        oManager.Dispose()
    End Sub

End Class
