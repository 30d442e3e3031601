Imports System.Runtime.InteropServices

''' <summary>
''' Declares no members; the Guid attribute fixes the identity COM sees for it.
''' </summary>
<Guid(INSVoteLineGUID)> _
Public Interface INSVoteLine
End Interface
