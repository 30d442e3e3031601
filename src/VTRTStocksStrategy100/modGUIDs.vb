''' <summary>
''' Holds one GUID string constant for this assembly, reachable only from code inside it.
''' </summary>
Friend Module modGUIDs
#Region "Public GUID Constants for this Assembly"

    Friend Const ASSEMBLY_GUID As String = "B4F66D2E-768B-45B6-92CB-EBCDF3B2A6A0"

#End Region


End Module
