Imports System.Runtime.InteropServices

Public Interface INSSymbol
End Interface
