' Sort record for one symbol. Its identity fields (symbol, country, exchange) are BSTRs, next to
' its type and record number, plus three data slots: one Single, one Integer and one String.
Imports System.Runtime.InteropServices
<Guid("067DF6B6-6043-4020-9B9E-65544BEC6864")> _
Public Structure TypeSortRecord
    <MarshalAs(UnmanagedType.BStr)> Public sSymbol As String
    <MarshalAs(UnmanagedType.BStr)> Public sCountry As String
    <MarshalAs(UnmanagedType.BStr)> Public sExchange As String
    Public nSymbolType As enuSymbolType
    Public nRecord As Integer
    Public fDataSingle As Single
    Public nDataInteger As Integer
    <MarshalAs(UnmanagedType.BStr)> Public sDataString As String
End Structure
