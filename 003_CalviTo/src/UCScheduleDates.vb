''' <summary>
''' Start date and start time come from two separate pickers; the time picker shows hours, minutes
''' and AM/PM only.
''' </summary>
Public Class UCScheduleDates

End Class
