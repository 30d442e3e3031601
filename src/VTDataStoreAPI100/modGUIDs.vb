''' <summary>
''' Holds fixed GUID strings for the assembly and for each class-and-interface pair of the results
''' manager and data store library, all as constants.
''' </summary>
Module modGUIDs
    Public Const ASSEMBLY_GUID As String = "A7F66ADF-3903-4575-8615-C7AFBF338352"

    Public Const CResultsMgrClassId As String = "F0606F41-ACB3-4B9D-8A71-2A214A4963BD"
    Public Const CResultsMgrInterfaceId As String = "AC465C7A-0432-43B8-A7E7-0A3499A090E9"

    Public Const CDataStoreLibClassId As String = "CE02B5B0-C1CB-4524-B1EF-DA4A62ADF92A"
    Public Const CDataStoreLibInterfaceId As String = "5F5A8DFE-7B0D-458D-A8A1-4A6081F22B21"

End Module
