Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports DravoNo

Public Class CReportEquityStatistics
    Inherits ReportClass

    Public Overrides Property ResourceName() As String
        Get
            Dim ErrorString As String = String.Empty

            Try
                ResourceName = "CReportEquityStatistics.rpt"
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), ErrorString)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & ErrorString, False)
            End Try
        End Get
        Set(ByVal value As String)
            '*** Do nothing Setter- used for serialization purposes
        End Set
    End Property

    Public Overrides Property NewGenerator() As Boolean
        Get
            Dim ErrorString As String = String.Empty

            Try
                NewGenerator = True
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), ErrorString)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & ErrorString, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            'do nothing setter, for serialization purposes
        End Set
    End Property

    Public Overrides Property FullResourceName() As String
        Get
            Dim ErrorString As String = String.Empty

            Try
                FullResourceName = "OTReportingEngine2015.CReportEquityStatistics.rpt"
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), ErrorString)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & ErrorString, False)
            End Try
        End Get
        Set(ByVal value As String)
            '*** Do nothing Setter- used for serialization purposes
        End Set
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section1() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Dim ErrorString As String = String.Empty

            Try
                Section1 = Me.ReportDefinition.Sections(0)
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), ErrorString)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & ErrorString, False)
            End Try
        End Get
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section2() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Dim ErrorString As String = String.Empty

            Try
                Section2 = Me.ReportDefinition.Sections(1)
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), ErrorString)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & ErrorString, False)
            End Try
        End Get
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section3() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Dim ErrorString As String = String.Empty

            Try
                Section3 = Me.ReportDefinition.Sections(2)
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), ErrorString)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & ErrorString, False)
            End Try
        End Get
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section4() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Dim ErrorString As String = String.Empty

            Try
                Section4 = Me.ReportDefinition.Sections(3)
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), ErrorString)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & ErrorString, False)
            End Try
        End Get
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Section5() As CrystalDecisions.CrystalReports.Engine.Section
        Get
            Dim ErrorString As String = String.Empty

            Try
                Section5 = Me.ReportDefinition.Sections(4)
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), ErrorString)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & ErrorString, False)
            End Try
        End Get
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_STRATEGY_NAME() As CrystalDecisions.Shared.IParameterField
        Get
            Dim ErrorString As String = String.Empty

            Try
                Parameter_STRATEGY_NAME = Me.DataDefinition.ParameterFields(0)
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), ErrorString)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & ErrorString, False)
            End Try
        End Get
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_PROFILE_NAME() As CrystalDecisions.Shared.IParameterField
        Get
            Dim ErrorString As String = String.Empty

            Try
                Parameter_PROFILE_NAME = Me.DataDefinition.ParameterFields(1)
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), ErrorString)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & ErrorString, False)
            End Try
        End Get
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_PERIODICITY() As CrystalDecisions.Shared.IParameterField
        Get
            Dim ErrorString As String = String.Empty

            Try
                Parameter_PERIODICITY = Me.DataDefinition.ParameterFields(2)
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), ErrorString)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & ErrorString, False)
            End Try
        End Get
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_SYMBOL() As CrystalDecisions.Shared.IParameterField
        Get
            Dim ErrorString As String = String.Empty

            Try
                Parameter_SYMBOL = Me.DataDefinition.ParameterFields(3)
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), ErrorString)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & ErrorString, False)
            End Try
        End Get
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_REPORT_TITLE() As CrystalDecisions.Shared.IParameterField
        Get
            Dim ErrorString As String = String.Empty

            Try
                Parameter_REPORT_TITLE = Me.DataDefinition.ParameterFields(4)
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), ErrorString)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & ErrorString, False)
            End Try
        End Get
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_Method1() As CrystalDecisions.Shared.IParameterField
        Get
            Dim ErrorString As String = String.Empty

            Try
                Parameter_Method1 = Me.DataDefinition.ParameterFields(5)
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), ErrorString)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & ErrorString, False)
            End Try
        End Get
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_Method2() As CrystalDecisions.Shared.IParameterField
        Get
            Dim ErrorString As String = String.Empty

            Try
                Parameter_Method2 = Me.DataDefinition.ParameterFields(6)
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), ErrorString)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & ErrorString, False)
            End Try
        End Get
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_Method3() As CrystalDecisions.Shared.IParameterField
        Get
            Dim ErrorString As String = String.Empty

            Try
                Parameter_Method3 = Me.DataDefinition.ParameterFields(7)
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), ErrorString)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & ErrorString, False)
            End Try
        End Get
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_Method4() As CrystalDecisions.Shared.IParameterField
        Get
            Dim ErrorString As String = String.Empty

            Try
                Parameter_Method4 = Me.DataDefinition.ParameterFields(8)
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), ErrorString)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & ErrorString, False)
            End Try
        End Get
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_Method5() As CrystalDecisions.Shared.IParameterField
        Get
            Dim ErrorString As String = String.Empty

            Try
                Parameter_Method5 = Me.DataDefinition.ParameterFields(9)
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), ErrorString)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & ErrorString, False)
            End Try
        End Get
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_Method6() As CrystalDecisions.Shared.IParameterField
        Get
            Dim ErrorString As String = String.Empty

            Try
                Parameter_Method6 = Me.DataDefinition.ParameterFields(10)
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), ErrorString)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & ErrorString, False)
            End Try
        End Get
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_Method7() As CrystalDecisions.Shared.IParameterField
        Get
            Dim ErrorString As String = String.Empty

            Try
                Parameter_Method7 = Me.DataDefinition.ParameterFields(11)
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), ErrorString)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & ErrorString, False)
            End Try
        End Get
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_TradeSource() As CrystalDecisions.Shared.IParameterField
        Get
            Dim ErrorString As String = String.Empty

            Try
                Parameter_TradeSource = Me.DataDefinition.ParameterFields(12)
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), ErrorString)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & ErrorString, False)
            End Try
        End Get
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_Method8() As CrystalDecisions.Shared.IParameterField
        Get
            Dim ErrorString As String = String.Empty

            Try
                Parameter_Method8 = Me.DataDefinition.ParameterFields(13)
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), ErrorString)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & ErrorString, False)
            End Try
        End Get
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_Method9() As CrystalDecisions.Shared.IParameterField
        Get
            Dim ErrorString As String = String.Empty

            Try
                Parameter_Method9 = Me.DataDefinition.ParameterFields(14)
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), ErrorString)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & ErrorString, False)
            End Try
        End Get
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_Method10() As CrystalDecisions.Shared.IParameterField
        Get
            Dim ErrorString As String = String.Empty

            Try
                Parameter_Method10 = Me.DataDefinition.ParameterFields(15)
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), ErrorString)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & ErrorString, False)
            End Try
        End Get
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parameter_Method11() As CrystalDecisions.Shared.IParameterField
        Get
            Dim ErrorString As String = String.Empty

            Try
                Parameter_Method11 = Me.DataDefinition.ParameterFields(16)
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), ErrorString)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & ErrorString, False)
            End Try
        End Get
    End Property

End Class
