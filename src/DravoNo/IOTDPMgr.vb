Imports System.Runtime.InteropServices

''' <summary>The host's manager of data series.</summary>
<Guid(IOTDPMgrGUID)> _
Public Interface IOTDPMgr

    ''' <summary>Resolves a symbol against a reference symbol; False when it cannot be resolved.</summary>
    Function ResolveSymbol(ByRef tToResolve As tSymbol, ByRef tReference As tSymbol, ByRef tResolved As tSymbol) As Boolean

End Interface
