' Pairs an IOTDP value with a date in one COM-tagged structure.
Imports System.Runtime.InteropServices
<Guid("A5BC0D78-3BB4-491E-B8C4-157C8A76F500")> _
Public Structure TypeCCSymbol
    Public dp As IOTDP
    Public fnDate As Date
End Structure
