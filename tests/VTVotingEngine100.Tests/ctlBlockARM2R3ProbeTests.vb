Imports System.Windows.Forms
Imports VTVotingEngine100
Imports VTUtility100.modSignals
Imports Xunit

' The probe has no host in the program yet; each test hosts it in a plain form.
Public Class ctlBlockARM2R3ProbeTests

    Private Class DailyDP
        Inherits DravoNo.CNSDPBase
        Public Sub New()
            Periodicity = DravoNo.enuPeriodicity.enuPeriodDaily
            Compression = 1
        End Sub
    End Class

    Private Shared Function HostProbe() As ctlBlockARM2R3Probe
        Dim frm As New Form
        Dim ctl As New ctlBlockARM2R3Probe
        frm.Controls.Add(ctl)
        frm.Show()
        Return ctl
    End Function

    Private Shared Function Signals() As CVotingSignals
        Dim oSignals As New CVotingSignals
        oSignals.AddSignal(New VTUtility100.CPeriod(DravoNo.enuPeriodicity.enuPeriodDaily, 1), 5, 2)
        oSignals.AddSignal(New VTUtility100.CPeriod(DravoNo.enuPeriodicity.enuPeriodDaily, 1), 9, -1)
        Return oSignals
    End Function

    <Fact>
    Public Sub ALongSignalShowsTheLongIconAndTheKnowledgeBaseText()
        Dim ctl = HostProbe()
        Dim tKB As New CARM2KB.ARM2_KBOutput
        tKB.skbInfo = "Trend up, volume confirms."

        ctl.SetupVoteProbe(New DailyDP, Signals(), 5, tKB, enuSigSign.Long)

        Assert.Equal("Trend up, volume confirms.", ctl.lblArm2R3.Text)
        Assert.NotNull(ctl.picARM2R3.Image)

        ' The same signal without knowledge-base text leaves no placeholder or earlier text.
        ctl.SetupVoteProbe(New DailyDP, Signals(), 5, Nothing, enuSigSign.Long)

        Assert.Equal("", ctl.lblArm2R3.Text)
        Assert.NotNull(ctl.picARM2R3.Image)
    End Sub

    <Fact>
    Public Sub ABarWithoutSignalShowsNoSignal()
        Dim ctl = HostProbe()

        ctl.SetupVoteProbe(New DailyDP, Signals(), 7, Nothing, enuSigSign.Neutral)

        Assert.Equal("No signal.", ctl.lblArm2R3.Text)
        Assert.Null(ctl.picARM2R3.Image)
    End Sub

End Class
