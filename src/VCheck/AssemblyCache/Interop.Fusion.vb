' Declares the shared GetEnumerator as a platform-invoke binding to CreateAssemblyEnum in
' Fusion.dll, which hands back an IAssemblyEnum for the cache selected by CacheFlags.
Imports System.Runtime.InteropServices

Namespace AssemblyCache
Public Class Controllers

    ''' <summary>
    ''' The Integer result is an HRESULT, and SetLastError lets the caller read the Win32 error
    ''' through Marshal.GetLastWin32Error.
    ''' </summary>
    <DllImport("Fusion.dll", EntryPoint:="CreateAssemblyEnum", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Public Shared Function GetEnumerator(ByRef ppAsmCache As IAssemblyEnum, ByVal pAppCtx As IntPtr, ByVal pName As IntPtr, ByVal dwFlags As CacheFlags, ByVal pvReserved As IntPtr) As Integer
    End Function

End Class
End Namespace
