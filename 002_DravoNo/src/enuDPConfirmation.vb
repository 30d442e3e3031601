Imports System.Runtime.InteropServices
<Guid("ACDA4FDB-E3C1-4A00-8515-11D80A37A358")> _
Public Enum enuDPConfirmation
    ''' <summary>
    ''' Only the first value is explicit. Later ones count up, so inserting a member shifts them.
    ''' </summary>
    enuDPConfirmationTimeFrame = 0
    enuDPConfirmationIndex
    enuDPConfirmationSector '11/98 added for confirmation marks
    enuDPConfirmationGroup '11/98 added for confirmation marks VT-4360
    enuDPConfirmationSubGroup '11/98 added for confirmation marks
End Enum
