''' <summary>The program's objects that this library's classes use.</summary>
Friend Module modBrokerageEngine

    ''' <summary>The program's licence broker (created at the start).</summary>
    Friend ReadOnly Property goSecurity() As VTVotingEngine100.CSecurity
        Get
            Return VTVotingEngine100.modVotingEngine.goSecurity
        End Get
    End Property

End Module
