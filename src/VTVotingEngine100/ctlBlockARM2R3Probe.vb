' Shows the ARM2 R3 probe result for one record as a text label and an icon. SetupVoteProbe builds
' a signal track from the data provider's period settings and finds the signal sign at record
' nRec. It then sets the label from the knowledgebase output or a fallback message. It picks an
' embedded icon from that sign or the voted signal, and SetProbeImage swaps it into the picture
' box.
Option Strict Off
Option Explicit On
Imports VTUtility100.modSignals
Imports VTVotingEngineResource100
Friend Class ctlBlockARM2R3Probe
    Inherits DravoNo.ctlBase


    Protected Overrides Sub TranslateForm()
        fraArm2R3.Text = DravoNo.modLocalize.TL("Arm2 R3") 'Arm2R3 Probe
    End Sub

    Friend Sub SetupVoteProbe(ByVal oDP As DravoNo.CNSDPBase, ByVal oSignals As DravoNo.CVotingSignalsBase, ByVal nRec As Integer, ByVal tARM2Output As CARM2KB.ARM2_KBOutput, ByVal nVotedSignal As enuSigSign)

        Dim oPeriod As New VTUtility100.CPeriod(oDP.Periodicity, oDP.Compression)
        Dim nSig As enuSigSign
        nSig = 0
        Dim oVTER As VTVotingEngineResource100.VotingEngineResource
        Dim oStream As IO.Stream
        Dim oTrackA As New CVotingSignals.TypeTrack(oSignals, oPeriod)
        Dim nRecCount As Integer

        ' Later matching entries overwrite nSig, so the last nonzero sign at nRec wins. The loop
        ' exits at the first entry past nRec. For example, anRec 3,5,5,7 with signs 0,0,-1,1 and
        ' nRec 5 gives -1.
        For nRecCount = 0 To oTrackA.nNumSignals - 1
            If (oTrackA.anRec(nRecCount) = nRec) And (VTUtility100.modSignals.SigSign(oTrackA.anSig(nRecCount)) <> 0) Then
                nSig = VTUtility100.modSignals.SigSign(oTrackA.anSig(nRecCount))
            ElseIf (oTrackA.anRec(nRecCount) > nRec) Then
                Exit For
            End If
        Next nRecCount

        ' Always display info from KB (optional).
        If Not tARM2Output Is Nothing Then
            Me.lblArm2R3.Text = tARM2Output.skbInfo
        ElseIf nVotedSignal = 0 And nSig = 0 Then
            Me.lblArm2R3.Text = "No signal."
        ElseIf nVotedSignal <> 0 And nSig = 0 Then
            Me.lblArm2R3.Text = "Unable to find a knowledgebase match."
        Else
            Me.lblArm2R3.Text = ""
        End If

        If nSig = enuSigSign.Long Then 'nSig = 1
            oVTER = New VTVotingEngineResource100.VotingEngineResource
            oStream = oVTER.GetType().Assembly.GetManifestResourceStream("VTVotingEngineResource100.Long.ico")
            SetProbeImage(oStream)
        ElseIf nSig = enuSigSign.Short Then ' nSig = -1
            oVTER = New VTVotingEngineResource100.VotingEngineResource
            oStream = oVTER.GetType().Assembly.GetManifestResourceStream("VTVotingEngineResource100.Short.ico")
            SetProbeImage(oStream)
        ElseIf nVotedSignal <> enuSigSign.Neutral Then
            oVTER = New VTVotingEngineResource100.VotingEngineResource
            oStream = oVTER.GetType().Assembly.GetManifestResourceStream("VTVotingEngineResource100.X.ico")
            SetProbeImage(oStream)
        End If

    End Sub

    ''' <summary>
    ''' The decoded image is copied into a new Bitmap so it outlives the disposed stream; the old
    ''' image is disposed only after the replacement is assigned.
    ''' </summary>
    Private Sub SetProbeImage(ByVal oStream As IO.Stream)
        Dim oOld As System.Drawing.Image = Me.picARM2R3.Image
        Using oStream
            Using oTemp As System.Drawing.Image = System.Drawing.Image.FromStream(oStream)
                Me.picARM2R3.Image = New System.Drawing.Bitmap(oTemp)
            End Using
        End Using
        If Not oOld Is Nothing Then oOld.Dispose()
    End Sub

End Class
