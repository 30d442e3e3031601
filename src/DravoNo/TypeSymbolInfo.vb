' Gathers a symbol's exchange, type, names and classification fields as BSTRs. It also holds the
' date span the symbol covers and one set of open, high, low, close, volume and previous-close
' values.
Imports System.Runtime.InteropServices
'=========================================================================
' Contains meaningful information for a symbol
<Guid("EA425E44-1835-4A99-80B0-59B719566B62")> _
Public Structure TypeSymbolInfo
    <MarshalAs(UnmanagedType.BStr)> Public sCountry As String
    <MarshalAs(UnmanagedType.BStr)> Public sExchange As String
    Public nSymbolType As enuSymbolType
    <MarshalAs(UnmanagedType.BStr)> Public sName As String
    <MarshalAs(UnmanagedType.BStr)> Public sIndex As String
    <MarshalAs(UnmanagedType.BStr)> Public sSector As String
    <MarshalAs(UnmanagedType.BStr)> Public sGroup As String
    <MarshalAs(UnmanagedType.BStr)> Public sSubGroup As String
    Public dStartDate As Date
    Public dEndDate As Date
    Public fOpen As Single
    Public fhigh As Single
    Public fLow As Single
    Public fClose As Single
    ''' <summary>
    ''' Volume is a Single like the prices, so counts above 16,777,216 are no longer stored exactly.
    ''' </summary>
    Public fVOlume As Single
    Public fPrevClose As Single
End Structure
