Imports System.Runtime.InteropServices
'=========================================================================
' Defines a Chart's Data Period has been changed or modified
<Guid("B57E8E5E-F8FA-43C1-8930-F699E60E0137")> _
Public Enum enuDataChangedType
    ''' <summary>
    ''' Starts at 1 and implicit values follow, so StatusChangedPC is 5.
    ''' </summary>
    enuRTData_SeizeDPUsage = 1
    enuRTData_DPChanged
    enuRTData_ReduceBarsPC
    enuRTData_StatusChanged
    enuRTData_StatusChangedPC
    ' Names the other parts use for the members above
    RealTimeUpdate = enuRTData_DPChanged
End Enum
