Imports System.Runtime.InteropServices

<Guid(INSPlottableGUID)> _
Public Interface INSPlottable
    ''' <summary>Anything the host can plot: indicators, systems, stops.</summary>
End Interface
