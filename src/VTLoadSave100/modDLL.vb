' Declares native entry points in VTUtil100.dll that convert single values and whole price series
' between .NET types and a packed binary form, and holds one namespace constant. Each Declare
' binds a module-level function to the DLL export of the same name, so callers use them like
' ordinary procedures. The library path is relative, so Windows resolves it through its normal DLL
' search order.
Option Strict Off
Option Explicit On 
Imports DravoNo
Imports ADODB
Imports System.Xml.XPath
Imports System
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Xml
Imports System.Windows.Forms

Module modDLL
    'Provides access to machine independent data formatting functions in VTUtil100.dll
    Public Declare Function ConvertMSBin2Float Lib "Dlls\VTUtil100.dll" _
        Alias "ConvertMSBin2Float" _
                            (ByRef nData As Byte) As Single

    Public Declare Sub ConvertFloat2MSBin Lib "Dlls\VTUtil100.dll" _
        Alias "ConvertFloat2MSBin" _
                            (ByVal fX As Single, _
                              ByRef abData As Byte)

        ''' <summary>
        ''' The seven series arguments are Object passed by reference, so they are marshalled as
        ''' variant pointers that the native side may replace. The Integer result comes back from
        ''' the DLL.
        ''' </summary>
        Public Declare Function ConvertBlobToArray Lib "Dlls\VTUtil100.dll" _
            Alias "ConvertBlobToArray" _
                                (ByRef vatBlob As Object, _
                                   ByRef adDate As Object, _
                                   ByRef afOpen As Object, _
                                   ByRef afHigh As Object, _
                                   ByRef afLow As Object, _
                                   ByRef afClose As Object, _
                                   ByRef afVolume As Object, _
                                   ByRef afOpenInt As Object) As Integer

    ''' <summary>
    ''' Unlike the reverse call, the record count is passed by value alongside the series.
    ''' </summary>
    Public Declare Function ConvertArrayToBlob Lib "Dlls\VTUtil100.dll" _
        Alias "ConvertArrayToBlob" _
                            (ByRef vatBlob As Object, _
                            ByVal lNumRec As Integer, _
                               ByRef adDate As Object, _
                               ByRef afOpen As Object, _
                               ByRef afHigh As Object, _
                               ByRef afLow As Object, _
                               ByRef afClose As Object, _
                               ByRef afVolume As Object, _
                               ByRef afOpenInt As Object) As Integer

    Friend Const VOTING_ENG_NAMESPACE As String = "VTVotingEngine100"

End Module
