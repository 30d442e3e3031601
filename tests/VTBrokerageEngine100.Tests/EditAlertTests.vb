' Exercises the frmEditAlert dialog by setting its controls directly, pressing its buttons with
' PerformClick and reading the alert back through GetValues. The constructor installs the shared
' globals the dialog reads: a plottable factory, security, a pattern manager and an analyze server
' built on that manager. A timer closes any message box the dialog raises and records its caption,
' so tests can assert on validation failures without blocking. The defaults test deletes the
' brokerage database before and after, so saved defaults start and end empty.
Imports DravoNo
Imports VTBrokerageEngine100
Imports VTUtility100

''' <summary>The Edit Alert dialog, on the program's pattern, strategy and licence objects.</summary>
Public Class EditAlertTests

    Public Sub New()
        ' Plottables are created by ProgID. The part before the first dot names the assembly, and
        ' the whole ProgID names the type.
        DravoNo.modMain.gdelCreatePlottable = Function(sProgId) CType(Activator.CreateInstance(sProgId.Substring(0, sProgId.IndexOf("."c)), sProgId).Unwrap(), CPlottableBase)
        modUtilityMain.goGlobals = New CGlobals
        VTVotingEngine100.modVotingEngine.goSecurity = New VTVotingEngine100.CSecurity
        VTPatternEngine100.modMain.goPatternMgr = New VTPatternEngine100.CPatternManager
        ' The analyze server is given the pattern manager created on the line above, so these two
        ' lines must stay in this order.
        modUtilityMain.goVote = New VTProcess100.CAnalyzeServer(Nothing, VTPatternEngine100.modMain.goPatternMgr)
    End Sub

    ''' <summary>Answers the message box the dialog shows with OK; gives its text.</summary>
    Private Shared Function AnswerMessages(ByVal colSeen As List(Of String)) As Timer
        ' Every 100 ms, any open form other than the dialog is treated as a message box: its
        ' caption is recorded and the form is closed. The modal box's own message loop keeps this
        ' timer ticking while the box is up.
        Dim oTimer As New Timer With {.Interval = 100}
        AddHandler oTimer.Tick, Sub()
                                    ' ToList takes a copy first, because closing a form changes
                                    ' Application.OpenForms while the loop runs.
                                    For Each oBox As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) TypeOf f IsNot frmEditAlert).ToList()
                                        colSeen.Add(oBox.Text)
                                        oBox.Close()
                                    Next
                                End Sub
        oTimer.Start()
        Return oTimer
    End Function

    <Fact>
    Public Sub ANewMapPatternAlertComesBackWithWhatWasEntered()
        Using oForm As New frmEditAlert
            oForm.Initialize("", "", {enuPeriodicity.enuPeriodDaily, enuPeriodicity.enuPeriodWeekly}, {1S, 1S}, Nothing)
            oForm.Show()
            oForm.optPattern.Checked = True
            ' With Pattern chosen, the short-name column of the pattern grid is hidden. Setting
            ' Enabled on the first row turns on the one pattern that GetValues later returns as
            ' Gap.
            Assert.False(oForm.tdbPatterns.Splits(0).DisplayColumns("ShortName").Visible)
            CType(oForm.tdbPatterns.DataSource, DataView)(0)("Enabled") = True
            oForm.optDay.Checked = True
            oForm.chkPlaySound.Checked = False
            oForm.chkMsgBox.Checked = True
            ' Saving valid input sets DialogResult to OK, and the alert is then read back from the
            ' form.
            oForm.cmdSave.PerformClick()
            Assert.Equal(DialogResult.OK, oForm.DialogResult)

            Dim oAlert As IAlert = Nothing
            oForm.GetValues(oAlert)
            Assert.Equal(IAlertManager.enuAlertType.PatternAlertMap, oAlert.RTField)
            ' No symbol was entered, so the alert covers CAlertUtil.AllSymbols. With sound off and
            ' a message box on, AlertType comes back as 2.
            Assert.Equal(CAlertUtil.AllSymbols, oAlert.Symbol)
            Assert.Equal({"Gap"}, oAlert.AlertPatterns)
            Assert.Equal(2, oAlert.AlertType)
            Assert.False(oAlert.GTC)
            Assert.Equal(IAlertManager.enuAlertStatus.Alert_Active, oAlert.Status)
        End Using
    End Sub

    <Fact>
    Public Sub AnIndicatorAlertNeedsAFormulaThatCompiles()
        Dim colSeen As New List(Of String)
        Using oForm As New frmEditAlert, oTimer As Timer = AnswerMessages(colSeen)
            oForm.Initialize("", "", {enuPeriodicity.enuPeriodDaily}, {1S}, Nothing)
            oForm.Show()
            oForm.optIndicator.Checked = True
            oForm.optLong.Checked = True
            ' An empty long formula raises 'Invalid Long Condition' and leaves DialogResult unset.
            ' The incomplete 'Close >' does the same, and only a formula that compiles is saved.
            oForm.cmdSave.PerformClick()
            Assert.Equal({"Invalid Long Condition"}, colSeen)
            Assert.NotEqual(DialogResult.OK, oForm.DialogResult)

            oForm.txtLongIndicator.Text = "Close >"
            oForm.cmdSave.PerformClick()
            Assert.Equal("Invalid Long Condition", colSeen.Last())
            Assert.NotEqual(DialogResult.OK, oForm.DialogResult)

            oForm.txtLongIndicator.Text = "Close > AVG(Close, 10)"
            oForm.cmdSave.PerformClick()
            Assert.Equal(DialogResult.OK, oForm.DialogResult)
            Dim oAlert As IAlert = Nothing
            oForm.GetValues(oAlert)
            Assert.Equal(IAlertManager.enuAlertType.IndicatorAlertMap, oAlert.RTField)
            Assert.Equal("Close > AVG(Close, 10)", oAlert.LongIndicator)
            Assert.Equal(enuSignalAlertDirections.Long, oAlert.AlertSignalDirection)
        End Using
    End Sub

    <Fact>
    Public Sub DefaultsSavedWithRepeatUntickedComeBackUnticked()
        ' The brokerage database path is built with backslashes and converted to the local
        ' separator. Deleting the file first means the defaults read back are the ones this test
        ' saves.
        Dim sDB As String = EvveRen.CDBUtils.BrokerageDBPath().Replace("\"c, IO.Path.DirectorySeparatorChar)
        IO.File.Delete(sDB)
        Dim colSeen As New List(Of String)
        Using oForm As New frmEditAlert, oTimer As Timer = AnswerMessages(colSeen)
            oForm.Initialize("", "", {enuPeriodicity.enuPeriodDaily}, {1S}, Nothing)
            oForm.Show()
            oForm.optPattern.Checked = True
            CType(oForm.tdbPatterns.DataSource, DataView)(0)("Enabled") = True
            oForm.chkRepeat.Checked = False
            ' Repeat and Auto Close are unticked with their counts left empty, and Set Defaults
            ' stores this state.
            oForm.txtRepeatTimes.Text = ""
            oForm.chkAutoClose.Checked = False
            oForm.txtTimeout.Text = ""
            oForm.chkShowChart.Checked = True
            oForm.cmdSetDefaults.PerformClick()
        End Using
        ' A fresh dialog loads the saved defaults: Show Chart comes back ticked, Repeat unticked
        ' and the repeat count filled in as 1.
        Using oForm As New frmEditAlert
            oForm.Initialize("", "", {enuPeriodicity.enuPeriodDaily}, {1S}, Nothing)
            ' The defaults were saved (to the last one) and one play leaves Repeat unticked.
            Assert.True(oForm.chkShowChart.Checked)
            Assert.False(oForm.chkRepeat.Checked)
            Assert.Equal("1", oForm.txtRepeatTimes.Text)
        End Using
        ' Removes the database so later tests do not read these defaults.
        IO.File.Delete(sDB)
    End Sub

End Class
