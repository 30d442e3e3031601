''' <summary>
''' Defines the project's display names and root namespace as assembly-visible constants.
''' </summary>
Friend Module modMain

  Friend Const PROJECT_NAME As String = "Transcend Brokerage Library"
  Friend Const PROJECT_NAME_SHORT As String = "Transcend"

  Friend Const PROJECT_NAMESPACE As String = "VTTranscend100"

End Module
