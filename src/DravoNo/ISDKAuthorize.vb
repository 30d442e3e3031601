' A single check of whether a customer number is authorized.
Imports System.Guid, _
    System.Runtime.InteropServices

<Guid("C1C29536-3D99-477B-AFAA-585B6ECC7BEA")> _
Public Interface ISDKAuthorize

    Function Authorized(ByVal nCustNum As Integer) As Boolean

End Interface
