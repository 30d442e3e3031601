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
    ' Members the other parts use that this list lacked
    Confirmed = 5
    Unconfirmed = 6
    genuDPTraded = 7
    ' Names the other parts use for the members just added
    DPConfirmation_Confirmed = Confirmed
    enuConfirmed = Confirmed
    UCNF = Unconfirmed
End Enum
