' Stand-in for CrystalDecisions.Shared (SAP Crystal Reports for .NET, Windows only): the parameter
' field of a report and the export formats that the program asks for.
Namespace CrystalDecisions.Shared

    Public Interface IParameterField
        ReadOnly Property Name() As String
    End Interface

    Public Enum ExportFormatType
        Text
    End Enum

End Namespace
