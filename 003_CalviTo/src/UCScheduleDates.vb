''' <summary>
''' Start date and start time come from two separate pickers; the time picker shows hours, minutes
''' and AM/PM only.
''' </summary>
Public Class UCScheduleDates

    ''' <summary>
    ''' The start date joined with the start time, to the minute.
    ''' </summary>
    Public Property Value() As DateTime
        Get
            Return dtpStartDate.Value.Date.AddMinutes(Math.Floor(dtpStartTime.Value.TimeOfDay.TotalMinutes))
        End Get
        Set(ByVal v As DateTime)
            dtpStartDate.Value = v.Date
            dtpStartTime.Value = v
        End Set
    End Property

End Class
