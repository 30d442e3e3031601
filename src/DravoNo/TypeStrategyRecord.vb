' Describes one strategy for COM callers. Text fields cross as BSTRs. The flags cross as
' VARIANT_BOOL, so in the unmanaged layout each flag takes two bytes and True is -1.
Imports System.Runtime.InteropServices
<Guid("A2F9B33D-622A-4A41-82C3-361636DDF436")> _
Public Structure TypeStrategyRecord
    <MarshalAs(UnmanagedType.BStr)> Public sName As String 'Strategy Name
    <MarshalAs(UnmanagedType.BStr)> Public sShortName As String 'an intenal mnemonic
    <MarshalAs(UnmanagedType.BStr)> Public sType As String 'short/long/long-short
    <MarshalAs(UnmanagedType.VariantBool)> Public bMechanicalExits As Boolean 'is it a exit-strategy
    <MarshalAs(UnmanagedType.VariantBool)> Public bNonOptimized As Boolean
    <MarshalAs(UnmanagedType.VariantBool)> Public bDynOptimized As Boolean
    <MarshalAs(UnmanagedType.VariantBool)> Public bUsesOptions As Boolean 'True if this strategy involves options
    <MarshalAs(UnmanagedType.VariantBool)> Public bRunOnServer As Boolean
    ''' <summary>
    ''' Last run and run status are kept as plain strings, not dates or enums, so the code that
    ''' fills them decides their format.
    ''' </summary>
    <MarshalAs(UnmanagedType.BStr)> Public sLastRun As String
    <MarshalAs(UnmanagedType.BStr)> Public sRunStatus As String
    <MarshalAs(UnmanagedType.BStr)> Public sTimeframe As String 'softcoded
End Structure
