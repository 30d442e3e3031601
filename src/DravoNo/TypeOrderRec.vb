Imports System.Runtime.InteropServices
'=========================================================================
' Defines the main fields associated to an Order (both simulated and Live)
<Guid("E7F2F55A-D2F0-4404-B0A6-48BAC18BCB70")> _
Public Structure TypeOrderRec
    ' Data related to the original Signal for this Order
    Public lSigEntryRec As Integer 'Signal Record Number
    Public lSigEntryTBO As Integer 'Trade By Order Number
    Public nSigEntryMask As Integer
    Public lSigEntrySigIndex As Integer 'index in Array
    Public lSigExitRec As Integer 'Exit Signal Record Number
    Public lSigExitTBO As Integer 'Exit Trade By Order Number
    Public lSigExitSigIndex As Integer 'Exit Index in Array
    Public nSigExitMask As Integer
    ' Data related to the actual Order
    Public lEntryTBO As Integer 'forward Trade By Order Number
    ''' <summary>
    ''' The actual order's entry and exit each carry their own TBO, index and mask, kept apart from
    ''' the signal values above.
    ''' </summary>
    Public lEntrySigIndex As Integer 'index in Array
    Public nEntryMask As Integer
    ' Data associated to the exit filled by the user
    Public lExitTBO As Integer 'reverse Trade By Order Number
    Public lExitSigIndex As Integer 'index in Array
    Public nExitMask As Integer
    Public nEntryExecution As Integer
    ''' <summary>
    ''' VariantBool marshals as a 2-byte VARIANT_BOOL (True = -1), not the 4-byte BOOL used by other
    ''' structures here.
    ''' </summary>
    <MarshalAs(UnmanagedType.VariantBool)> Public bMechanical As Boolean
    <MarshalAs(UnmanagedType.VariantBool)> Public bLong As Boolean
End Structure
