Imports DravoNo
Imports VTUtility100

''' <summary>Lab mode: the date the lab starts at (its market date) and the last date of the data it sees.</summary>
Public Class frmLabModeBegin
    Inherits frmBase

    Private ReadOnly dtpStartDate As DateTimePicker
    Private ReadOnly dtpEndDataDate As DateTimePicker

    Public Sub New(ByVal dStartDate As Date, ByVal dEndDataDate As Date)
        dtpStartDate = AddLine(Me, "Start date:", New DateTimePicker With {.Name = "dtpStartDate", .Format = DateTimePickerFormat.Short, .Value = dStartDate}, 0)
        dtpEndDataDate = AddLine(Me, "End of the data:", New DateTimePicker With {.Name = "dtpEndDataDate", .Format = DateTimePickerFormat.Short, .Value = dEndDataDate}, 1)
        AddButtons(Me, "Begin Lab Mode", 2)
    End Sub

    Public ReadOnly Property StartDate() As Date
        Get
            Return dtpStartDate.Value.Date
        End Get
    End Property

    ''' <summary>The data's last day: its bars up to the end of that day.</summary>
    Public ReadOnly Property EndDataDate() As Date
        Get
            Return dtpEndDataDate.Value.Date.AddDays(1).AddTicks(-1)
        End Get
    End Property

End Class
