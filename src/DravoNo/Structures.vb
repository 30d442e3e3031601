''' <summary>
''' Declares value types passed between parts of the program and across COM: a scale box with origin
''' and size, a real-time field-change record, a trend line with slope, intercept and integer
''' markers, a symbol description, and a sort key. MarshalAs attributes fix how the fields cross
''' COM: strings as BSTR, the values array as a SafeArray of VARIANTs, and bCorrection as
''' VARIANT_BOOL.
''' </summary>
<System.Runtime.InteropServices.Guid("B160CD03-8C41-4710-90DF-26C4FA19E4E7")> _
Public Structure tScale
    Dim fOriginX As Single
    Dim fOriginY As Single
    Dim fWidth As Single
    Dim fHeight As Single
End Structure
<System.Runtime.InteropServices.Guid("E3CAF4BD-C956-4490-B13F-32B120B6DA74")> _
Public Structure t_RTFieldChange
    Dim nNumFields As Short
    Dim anFields() As enuField
    ''' <summary>
    ''' Inside a Structure, Dim also means Public, so this field is exactly as visible as the
    ''' others.
    ''' </summary>
    <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.SafeArray, SafeArraySubType:=System.Runtime.InteropServices.VarEnum.VT_VARIANT)> Public aoValues() As Object
    ''' <summary>
    ''' VariantBool marshals as a 16-bit value in which True is -1.
    ''' </summary>
    <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VariantBool)> Dim bCorrection As Boolean
End Structure

<System.Runtime.InteropServices.Guid("0C8957B0-55ED-4D40-B188-E9A84D8C1350")> _
Public Structure tTrendLine
    Dim fSlope As Single
    Dim fIntercept As Single
    Dim nStart As Integer
    Dim nBroken As Integer
    Dim nStop As Integer
    Dim nStopValid As Integer
    Dim nValid As Integer
End Structure

<System.Runtime.InteropServices.Guid("57928EF5-E154-4260-A786-6EB848536562")> _
Public Structure tSymbol
    <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)> Dim sSymbol As String
    <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)> Dim sDisplaySymbol As String
    <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)> Dim sCountry As String
    <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)> Dim sExchange As String
    ''' <summary>
    ''' A new tSymbol has nSymbolType 0, which matches no enuSymbolType member; enuSymbolTypeInvalid
    ''' is -1.
    ''' </summary>
    Dim nSymbolType As enuSymbolType
    <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)> Dim sName As String
    <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)> Dim sSector As String
    <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)> Dim sGroup As String
    <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)> Dim sSubGroup As String
    <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)> Dim sIndex As String
End Structure

<System.Runtime.InteropServices.Guid("17402D50-9414-41EE-A492-BE175DCF4A56")> _
Public Structure typePortSimCompareField
    Dim nField As enuPortSimCompareField
    ''' <summary>
    ''' Without MarshalAs, this Boolean uses the default 4-byte interop form, unlike bCorrection.
    ''' </summary>
    Dim bAscending As Boolean
End Structure
