Imports System.Runtime.InteropServices

Namespace AssemblyCache

    ''' <summary>Fusion's assembly enumerator (IAssemblyEnum), as CreateAssemblyEnum returns it.</summary>
    <ComImport(), Guid("21B8916C-F28E-11D2-A473-00C04F8EF448"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
    Public Interface IAssemblyEnum
        ''' <summary>
        ''' PreserveSig keeps each HRESULT as the Integer result instead of an exception, so callers
        ''' must check it, including nonzero successes.
        ''' </summary>
        <PreserveSig()> Function GetNextAssembly(ByVal pvReserved As IntPtr, ByRef ppName As IntPtr, ByVal dwFlags As Integer) As Integer
        <PreserveSig()> Function Reset() As Integer
        <PreserveSig()> Function Clone(ByRef ppEnum As IAssemblyEnum) As Integer
    End Interface

    ''' <summary>Which caches CreateAssemblyEnum lists (ASM_CACHE_FLAGS).</summary>
    <Flags()>
    Public Enum CacheFlags
        ''' <summary>
        ''' The values are bits and combine with Or, e.g. GAC Or DOWNLOAD = 6 lists both caches.
        ''' </summary>
        ZAP = 1
        GAC = 2
        DOWNLOAD = 4
    End Enum

End Namespace
