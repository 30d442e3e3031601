' Carries one detected pattern: its full and short names as BSTRs, its direction, its strength and
' its date.
Imports System.Runtime.InteropServices
<Guid("D9CCFC1D-BA85-438C-B126-B44C71C8DA44")> _
Public Structure TypePatternInfo
    <MarshalAs(UnmanagedType.BStr)> Public sPattern As String
    <MarshalAs(UnmanagedType.BStr)> Public sShortName As String
    Public nDirection As enuPatternDirection
    Public nStrength As enuPatternPower
    Public dDate As Date
End Structure
