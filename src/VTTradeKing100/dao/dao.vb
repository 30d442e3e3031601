' Declares COM-imported DAO interfaces that are embedded as type-equivalent definitions. Database
' exposes its TableDefs collection, and TableDefs indexes into individual TableDef objects.
Option Strict Off
Option Explicit On

Namespace dao

<System.Runtime.InteropServices.ComImport(), _
 System.Reflection.DefaultMember("TableDefs"), _
 System.Runtime.InteropServices.Guid("00000071-0000-0010-8000-00AA006D2EA4"), _
 System.Runtime.InteropServices.TypeIdentifier()> _
Public Interface Database
    Inherits _DAO

    ''' <summary>
    ''' DispId 0 and the DefaultMember attribute make TableDefs the default member, so a late-bound
    ''' call on a Database with no member name reaches this collection.
    ''' </summary>
    <System.Runtime.InteropServices.DispId(0)> _
    ReadOnly Property TableDefs() As <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)> TableDefs

End Interface 'Database

<System.Runtime.InteropServices.ComImport(), _
 System.Runtime.InteropServices.Guid("0000004B-0000-0010-8000-00AA006D2EA4"), _
 System.Runtime.InteropServices.TypeIdentifier()> _
Public Interface TableDefs
    Inherits _DynaCollection

    ''' <summary>
    ''' Index is marshalled as a VARIANT, so a position or a table name can be passed. Default lets
    ''' TableDefs(x) resolve to Item.
    ''' </summary>
    <System.Runtime.InteropServices.DispId(0)> _
    Default ReadOnly Property Item(<System.Runtime.InteropServices.In(), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)> ByVal Index As Object) As <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)> TableDef

End Interface 'TableDefs

End Namespace 'dao
