Imports System.Runtime.InteropServices

Public Interface INSIndicatorLib
    ''' <summary>The indicator library that plug-ins compute their series with.</summary>
End Interface
