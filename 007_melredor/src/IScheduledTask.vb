''' <summary>
''' Scheduled task contract: runs against a context, returns run information, and raises
''' percentage-and-message progress.
''' </summary>
Public Interface IScheduledTask
	Delegate Sub ProgressEventHandler(taskperc As Integer, taskmsg As String)
	Sub Run(ddx As MelreDorContext)
	Function GetRunInfo(ddx As MelreDorContext) As ScheduledTaskRunInfo
	Event Progress As ProgressEventHandler

End Interface
