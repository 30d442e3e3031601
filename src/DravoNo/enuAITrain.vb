' Selects how neural-network training runs: none, resume, or full.
Imports System.Runtime.InteropServices
<Guid("AD83BD69-0D3E-468F-AD8D-FF26F13CC75F")> _
Public Enum enuAITrain
    enuAITrainNone
    enuAITrainResumeTraining
    enuAITrainFull
End Enum
