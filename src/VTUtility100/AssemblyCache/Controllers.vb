' Declares a P/Invoke wrapper over Fusion.dll's CreateAssemblyEnum, used to enumerate assembly
' cache entries.
Imports System.Runtime.InteropServices

Namespace AssemblyCache
Public Class Controllers
	<DllImport("Fusion.dll", EntryPoint:="CreateAssemblyEnum", CharSet:=CharSet.Auto, SetLastError:=True)> _
	Public Shared Function GetEnumerator(ByRef ppAsmCache As IAssemblyEnum, pAppCtx As IntPtr, pName As IntPtr, dwFlags As CacheFlags, pvReserved As IntPtr) As Integer
	End Function
End Class
End Namespace
