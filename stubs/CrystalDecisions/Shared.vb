' Stand-in for CrystalDecisions.Shared (SAP Crystal Reports for .NET, Windows only): the parameter
' field of a report.
Namespace CrystalDecisions.Shared

    Public Interface IParameterField
        ReadOnly Property Name() As String
    End Interface

End Namespace
