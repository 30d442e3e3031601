''' <summary>
''' The signal events a signal alert watches for, as bits of IAlert.AlertSignalType: several can be
''' watched at once (Entry Or Exit).
''' </summary>
<Flags()> _
Public Enum enuSignalEvents
    PendingEntry = &H1
    Entry = &H2
    Reinforced = &H4
    [Exit] = &H8
    PendingExit = &H10
End Enum
