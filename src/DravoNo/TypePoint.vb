' Holds one X and Y coordinate pair, both in double precision.
Imports System.Runtime.InteropServices
'=========================================================================
' Defines a coordinate system
<Guid("5B233407-CEE2-4A01-A76D-485D04667EDE")> _
Public Structure TypePoint
    Dim dX As Double
    Dim dY As Double
End Structure
