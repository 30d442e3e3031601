Imports System.Reflection
Imports CrystalDecisions.Shared

' Stand-in for CrystalDecisions.CrystalReports.Engine (SAP Crystal Reports for .NET, Windows
' only). The report's .rpt layout is not to be had: a ReportClass builds its sections and
' parameter fields from the properties that the report class declares (SectionN and
' Parameter_NAME, in the order declared). Nothing in the repository shows or exports the report.
Namespace CrystalDecisions.CrystalReports.Engine

    Public Class Section
        Private ReadOnly msName As String

        Friend Sub New(ByVal sName As String)
            msName = sName
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return msName
            End Get
        End Property
    End Class

    Public Class Sections
        Inherits ObjectModel.ReadOnlyCollection(Of Section)

        Friend Sub New(ByVal colSections As IList(Of Section))
            MyBase.New(colSections)
        End Sub
    End Class

    Public Class ReportDefinition
        Private ReadOnly moSections As Sections

        Friend Sub New(ByVal oSections As Sections)
            moSections = oSections
        End Sub

        Public ReadOnly Property Sections() As Sections
            Get
                Return moSections
            End Get
        End Property
    End Class

    Public Class ParameterFieldDefinition
        Implements IParameterField

        Private ReadOnly msName As String

        Friend Sub New(ByVal sName As String)
            msName = sName
        End Sub

        Public ReadOnly Property Name() As String Implements IParameterField.Name
            Get
                Return msName
            End Get
        End Property
    End Class

    Public Class ParameterFieldDefinitions
        Inherits ObjectModel.ReadOnlyCollection(Of ParameterFieldDefinition)

        Friend Sub New(ByVal colFields As IList(Of ParameterFieldDefinition))
            MyBase.New(colFields)
        End Sub
    End Class

    Public Class DataDefinition
        Private ReadOnly moParameterFields As ParameterFieldDefinitions

        Friend Sub New(ByVal oParameterFields As ParameterFieldDefinitions)
            moParameterFields = oParameterFields
        End Sub

        Public ReadOnly Property ParameterFields() As ParameterFieldDefinitions
            Get
                Return moParameterFields
            End Get
        End Property
    End Class

    Public Class ReportDocument
        Implements IDisposable

        Private moReportDefinition As ReportDefinition
        Private moDataDefinition As DataDefinition

        Public ReadOnly Property ReportDefinition() As ReportDefinition
            Get
                If moReportDefinition Is Nothing Then Build()
                Return moReportDefinition
            End Get
        End Property

        Public ReadOnly Property DataDefinition() As DataDefinition
            Get
                If moDataDefinition Is Nothing Then Build()
                Return moDataDefinition
            End Get
        End Property

        ''' <summary>The report's name: its class name.</summary>
        Public Overridable ReadOnly Property Name() As String
            Get
                Return Me.GetType.Name
            End Get
        End Property

        Public Sub Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        ''' <summary>
        ''' In place of the .rpt layout: one section for each Section property of the report class,
        ''' one parameter field for each Parameter_NAME property (named NAME), in the order declared.
        ''' </summary>
        Private Sub Build()
            Dim colSections As New List(Of Section)
            Dim colFields As New List(Of ParameterFieldDefinition)
            Dim aoProperties As PropertyInfo() = Me.GetType.GetProperties(BindingFlags.Public Or BindingFlags.Instance)
            Array.Sort(aoProperties, Function(a, b) a.MetadataToken.CompareTo(b.MetadataToken))
            For Each oProperty As PropertyInfo In aoProperties
                If oProperty.PropertyType Is GetType(Section) Then
                    colSections.Add(New Section(oProperty.Name))
                ElseIf oProperty.PropertyType Is GetType(IParameterField) AndAlso oProperty.Name.StartsWith("Parameter_") Then
                    colFields.Add(New ParameterFieldDefinition(oProperty.Name.Substring("Parameter_".Length)))
                End If
            Next
            moReportDefinition = New ReportDefinition(New Sections(colSections))
            moDataDefinition = New DataDefinition(New ParameterFieldDefinitions(colFields))
        End Sub

    End Class

    ''' <summary>A report class generated from an .rpt file: names its embedded layout.</summary>
    Public Class ReportClass
        Inherits ReportDocument

        Public Overridable Property ResourceName() As String

        Public Overridable Property NewGenerator() As Boolean

        Public Overridable Property FullResourceName() As String

    End Class

End Namespace
