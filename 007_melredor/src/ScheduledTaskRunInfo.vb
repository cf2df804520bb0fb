' Holds a scheduled task's settings; StartTime and LastRun start at a fixed early date.
Imports ServiceStack


Public Class ScheduledTaskRunInfo
    Public Property Enabled As Boolean
    Public Property RunInterval As TimeSpan
    Public Property StartTime As DateTime = New DateTime(2000, 1, 1)
    Public Property TaskName As String
    Public Property LastRun As DateTime = New DateTime(2000, 1, 1)
End Class
