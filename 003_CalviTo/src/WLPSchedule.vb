Imports LayoutLib

''' <summary>
''' One schedule entry of a WebLoaderProject: a playlist and layout from start_time to end_time,
''' or, with daily_enabled, only between the daily on and off times of the enabled days.
''' </summary>
Public Class WLPSchedule
    Public playlist_name As String = ""
    Public layout_name As String = ""
    Public start_time As DateTime = DateTime.Now
    Public end_time As DateTime = DateTime.Now
    Public daily_enabled As Boolean = False
    ''' <summary>Sunday first.</summary>
    Public enabled_days As Boolean() = New Boolean(6) {}
    ''' <summary>Seconds after midnight.</summary>
    Public daily_on_seconds As Integer = 0
    Public daily_off_seconds As Integer = 0

    Public Class TriggerLineObj
        Public Day As Integer
        Public OnMode As Integer
        Public Seconds As Integer
        Public Sub New(ByVal d As Integer, ByVal mode As Integer, ByVal secs As Integer)
            Day = d : OnMode = mode : Seconds = secs
        End Sub
    End Class

    Public Function MakeEnabledDaysString() As String
        Dim days As New List(Of String)
        For d As Integer = 0 To 6
            If enabled_days(d) Then days.Add(WeekdayName(d + 1, True, FirstDayOfWeek.Sunday))
        Next
        Return String.Join(",", days)
    End Function

    ''' <summary>
    ''' Adds an on line and an off line for each enabled day; with sortByTime they come in day
    ''' and time order. Fails when no day is enabled.
    ''' </summary>
    Public Function GetAllTriggerLineObjectsForEnabledDays(ByVal sortByTime As Boolean, ByVal list As List(Of TriggerLineObj), ByRef errmsg As String) As Boolean
        Dim lines As New List(Of TriggerLineObj)
        For d As Integer = 0 To 6
            If enabled_days(d) Then
                lines.Add(New TriggerLineObj(d, 1, daily_on_seconds))
                lines.Add(New TriggerLineObj(d, 0, daily_off_seconds))
            End If
        Next
        If lines.Count = 0 Then
            errmsg = "No days enabled"
            Return False
        End If
        If sortByTime Then lines = lines.OrderBy(Function(t) t.Day).ThenBy(Function(t) t.Seconds).ToList()
        list.AddRange(lines)
        Return True
    End Function

    Public Function Serialize() As String
        Return ObjectSerializer.Serialize(Me, "WLPSchedule")
    End Function
    Public Shared Function DeSerialize(ByVal xmlString As String) As WLPSchedule
        Return ObjectSerializer.DeSerialize(GetType(WLPSchedule), xmlString)
    End Function
End Class

''' <summary>
''' A point in the day from which a playlist and layout play; "&lt;default&gt;" names the project's
''' default. Only the time of day of start_time counts.
''' </summary>
Public Class DailyItem
    Public playlist_name As String = ""
    Public layout_name As String = ""
    Public start_time As DateTime = New DateTime(2000, 1, 1)
End Class

''' <summary>
''' A schedule entry of a WebLoaderProject2: from start_time on, either one playlist and layout,
''' or with daily_enabled the daily items of each weekday.
''' </summary>
Public Class WLPSchedule2
    Public playlist_name As String = ""
    Public layout_name As String = ""
    Public start_time As DateTime = DateTime.Now
    Public daily_enabled As Boolean = False
    Public sunday_items As New List(Of DailyItem)
    Public monday_items As New List(Of DailyItem)
    Public tuesday_items As New List(Of DailyItem)
    Public wednesday_items As New List(Of DailyItem)
    Public thursday_items As New List(Of DailyItem)
    Public friday_items As New List(Of DailyItem)
    Public saturday_items As New List(Of DailyItem)

    ''' <summary>Day 0 is Sunday.</summary>
    Public Function DayItems(ByVal day As Integer) As List(Of DailyItem)
        Return {sunday_items, monday_items, tuesday_items, wednesday_items, thursday_items, friday_items, saturday_items}(day)
    End Function

    ''' <summary>Sorts in place by time of day; equal times keep their order.</summary>
    Public Shared Sub SortDailyItemList(ByVal list As List(Of DailyItem), ByVal ascending As Boolean)
        Dim sorted As List(Of DailyItem)
        If ascending Then
            sorted = list.OrderBy(Function(i) i.start_time.TimeOfDay).ToList()
        Else
            sorted = list.OrderByDescending(Function(i) i.start_time.TimeOfDay).ToList()
        End If
        list.Clear()
        list.AddRange(sorted)
    End Sub

    ''' <summary>
    ''' Each daily on line becomes a daily item playing the old playlist and layout, each off line
    ''' one going back to the default.
    ''' </summary>
    Public Shared Function ConvertFromObsoleteWLPSchedule(ByVal old As WLPSchedule) As WLPSchedule2
        Dim s2 As New WLPSchedule2
        s2.playlist_name = old.playlist_name
        s2.layout_name = old.layout_name
        s2.start_time = old.start_time
        s2.daily_enabled = old.daily_enabled
        Dim lines As New List(Of WLPSchedule.TriggerLineObj)
        If old.daily_enabled AndAlso old.GetAllTriggerLineObjectsForEnabledDays(True, lines, "") Then
            For Each tl As WLPSchedule.TriggerLineObj In lines
                Dim di As New DailyItem
                di.start_time = di.start_time.AddSeconds(tl.Seconds)
                If tl.OnMode <> 0 Then
                    di.playlist_name = old.playlist_name
                    di.layout_name = old.layout_name
                Else
                    di.playlist_name = "<default>"
                    di.layout_name = "<default>"
                End If
                s2.DayItems(tl.Day).Add(di)
            Next
        End If
        Return s2
    End Function
End Class
