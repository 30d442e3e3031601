Imports System.Runtime.InteropServices

Public Interface IOTDP
End Interface
