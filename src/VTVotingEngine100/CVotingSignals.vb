Option Strict Off
Option Explicit On

''' <summary>
''' The voting engine's signals: for each timeframe, the bars (records) that carry a signal and the
''' signal on each, kept in the order the bars were added (ascending).
''' </summary>
Friend Class CVotingSignals
	Inherits DravoNo.CVotingSignalsBase

	Private ReadOnly mdicRec As New Dictionary(Of String, List(Of Integer))
	Private ReadOnly mdicSig As New Dictionary(Of String, List(Of Integer))

	Private Shared Function PeriodKey(ByVal oPeriod As VTUtility100.CPeriod) As String
		PeriodKey = CStr(oPeriod.Periodicity) & "," & CStr(oPeriod.Compression)
	End Function

	''' <summary>
	''' Records signal nSig (its sign gives the direction) on bar nRec of the timeframe oPeriod.
	''' </summary>
	Friend Sub AddSignal(ByVal oPeriod As VTUtility100.CPeriod, ByVal nRec As Integer, ByVal nSig As Integer)
		Dim sKey As String = PeriodKey(oPeriod)

		If Not mdicRec.ContainsKey(sKey) Then
			mdicRec.Add(sKey, New List(Of Integer))
			mdicSig.Add(sKey, New List(Of Integer))
		End If
		mdicRec(sKey).Add(nRec)
		mdicSig(sKey).Add(nSig)
	End Sub

	''' <summary>
	''' The signal track of one timeframe: nNumSignals entries of bar number (anRec) and signal
	''' (anSig). Empty when the signals hold nothing for that timeframe.
	''' </summary>
	Friend Structure TypeTrack
		Friend nNumSignals As Integer
		Friend anRec() As Integer
		Friend anSig() As Integer

		Friend Sub New(ByVal oSignals As DravoNo.CVotingSignalsBase, ByVal oPeriod As VTUtility100.CPeriod)
			Dim oVotingSignals As CVotingSignals = TryCast(oSignals, CVotingSignals)
			Dim sKey As String = PeriodKey(oPeriod)

			If oVotingSignals IsNot Nothing AndAlso oVotingSignals.mdicRec.ContainsKey(sKey) Then
				anRec = oVotingSignals.mdicRec(sKey).ToArray()
				anSig = oVotingSignals.mdicSig(sKey).ToArray()
			Else
				anRec = New Integer() {}
				anSig = New Integer() {}
			End If
			nNumSignals = anRec.Length
		End Sub
	End Structure

End Class
