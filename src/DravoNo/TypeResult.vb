' Pairs an item name with a single-precision value array and a separate count.
Imports System.Runtime.InteropServices
<Guid("E8A11D90-DCB7-4041-B9CC-D2F1D8A70B9F")> _
Public Structure TypeResult
    Dim sItem As String
    Dim nNumValues As Integer
    Dim afValues As Single()
End Structure
