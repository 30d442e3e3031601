''' <summary>
''' Carries a connection, message, raw bytes, account, user ID and two flags together as one object.
''' </summary>
Public Class CFixWorkMsg
  Public Connection As CFixConnection
  Public Msg As CMessage
  Public DataBytes As Byte()
  Public Account As String
  Public UserID As String
  Public LogInMainAccountFile As Boolean
  Public IsOrderFlow As Boolean
End Class
