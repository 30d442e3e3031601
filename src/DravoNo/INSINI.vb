' Declares a settings store keyed by section and item over a DAO Database. It has typed Save and
' Load pairs for dates, strings, booleans, integers, singles and blobs, and each Load takes a
' default of its own type. Further members read and write INI files by path and copy table data
' from an external database. The Obsolete attribute produces a compiler warning at each use in
' .NET code.
Option Strict On
Option Explicit On

#Region " IMPORTS "
Imports dao
#End Region

' Do Not use this in vb7


<System.Runtime.InteropServices.Guid("DDC1406D-F6CF-4CCB-9B51-D49EA7CBCFD5")> _
<System.Obsolete("Please use CINI directly. INSINI is only meant to be used in VB60!")> _
Public Interface INSINI


    ''' <summary>
    ''' oDB has no ByVal or ByRef keyword, which in VB.NET means ByVal.
    ''' </summary>
    Sub Initialize( _
    oDB As Database, _
    ByVal sPath As String)

    Sub DeleteSection(ByVal sSection As String)

    Sub DeleteItem( _
           ByVal sSection As String, _
           ByVal sItem As String)

    Sub Dispose()

    Sub SaveDate( _
    ByVal sSection As String, _
    ByVal sItem As String, _
    ByVal dData As Date)

    Function LoadDate( _
    ByVal sSection As String, _
    ByVal sItem As String, _
    ByVal dDefaultData As Date) As Date

    Sub SaveString( _
    ByVal sSection As String, _
    ByVal sItem As String, _
    ByVal sData As String)

    Function LoadString( _
    ByVal sSection As String, _
    ByVal sItem As String, _
    ByVal sDefaultData As String) As String

    Sub SaveBoolean( _
    ByVal sSection As String, _
    ByVal sItem As String, _
    ByVal bData As Boolean)

    Function LoadBoolean( _
    ByVal sSection As String, _
    ByVal sItem As String, _
    ByVal bDefaultData As Boolean) As Boolean

    ''' <summary>
    ''' SaveLong and LoadLong take and return Integer, which is 32-bit in .NET.
    ''' </summary>
    Sub SaveLong( _
    ByVal sSection As String, _
    ByVal sItem As String, _
    ByVal nData As Integer)

    Function LoadLong( _
    ByVal sSection As String, _
    ByVal sItem As String, _
    ByVal nDefaultData As Integer) As Integer

    Sub SaveSingle( _
    ByVal sSection As String, _
    ByVal sItem As String, _
    ByVal fData As Single)

    Function LoadSingle( _
    ByVal sSection As String, _
    ByVal sItem As String, _
    ByVal fDefaultData As Single) As Single

    Sub SaveBlob( _
    ByVal sSection As String, _
    ByVal sItem As String, _
    ByVal oBlob As Object)

    ''' <summary>
    ''' oBlob is ByVal, so reassigning it inside the method does not reach the caller; only changes
    ''' made to the object itself do.
    ''' </summary>
    Function LoadBlob( _
    ByVal sSection As String, _
    ByVal sItem As String, _
    ByVal oBlob As Object) As Object


    ''' <summary>
    ''' These INI members take the file path on every call.
    ''' </summary>
    Sub SaveStringToIniVB6(ByVal sPath As String, _
                        ByVal sSection As String, ByVal sItem As String, ByVal sValue As String)

    Function LoadStringFromIniVB6(ByVal sPath As String, _
                                ByVal sSection As String, ByVal sItem As String, ByVal sDefault As String) As String

    Function LoadStringBooleanFromIni(ByVal sPath As String, _
                                      ByVal sSection As String, ByVal sItem As String, ByVal bDefault As Boolean) As Boolean

    Sub SaveStringBooleanToIni(ByVal sPath As String, _
                                      ByVal sSection As String, ByVal sItem As String, ByVal bNewValue As Boolean)

    ''' <summary>
    ''' dbDest is ByVal, but a DAO Database is a reference type, so the implementation works on the
    ''' caller's database object.
    ''' </summary>
    Function CopyTableDataFromExternalDB( _
        ByVal dbDest As Database, _
        ByVal sTable As String, _
        ByVal sSourceName As String, _
        ByVal sSection As String) As Boolean


End Interface
