' Hooks the Zenriren sync into the scheduler. GetRunInfo tells the scheduler whether to run the
' task and at what interval. Run starts a ZallevikAll pass whose progress, completion and
' exception events are written to the console.
Imports melredor

Namespace Zallevik
''' <summary>
''' Hourly entry point that runs ZallevikAll when integrate.zenriren.autosync is on and reports to the
''' console.
''' </summary>
Public Class ZenrirenScheduledTask
Implements IScheduledTask
	Public Event Progress(taskperc As Integer, taskmsg As String) Implements IScheduledTask.Progress
	
	Public Function GetRunInfo(ddx as MelreDorContext) As ScheduledTaskRunInfo Implements IScheduledTask.GetRunInfo
		Dim res = new ScheduledTaskRunInfo
		res.Enabled = ddx.Config.getConfigBool("integrate.zenriren.autosync",True)
		res.StartTime = new DateTime(2000,1,1)
		res.RunInterval = New TimeSpan(1, 0, 0)
		res.TaskName = "Zenriren"
		return res
	End Function
	
	Public Sub Run(ddx as MelreDorContext) Implements IScheduledTask.Run
		' The setting is read again here, so a run that was already scheduled does nothing once
		' autosync has been turned off.
		Dim enabled as Boolean = ddx.Config.getConfigBool("integrate.zenriren.autosync",True)
		If Not enabled Then Return 
		
		Dim autoSync as New ZallevikAll
		autoSync.setUISyncContext
		' The handlers are attached before autoSync.Run, so events raised during the run reach the
		' console.
		AddHandler autoSync.ProgressEvent,Sub (totalperc, totalmsg, taskperc, taskmsg)
												Console.WriteLine("Zenriren:{0}% {1} - {2}% {3}",totalperc, totalmsg, taskperc, taskmsg)
											End Sub
		AddHandler autoSync.CompletedEvent,Sub ()
												Console.WriteLine("Zenriren:Sync complete")
											End Sub
		AddHandler autoSync.ExceptionHappened,Sub (ex as Exception)
                                                Console.WriteLine("Zenriren:Exception")
		                                        Console.WriteLine(ex)
                                               End Sub
        autoSync.Run(ddx)
		
	End Sub
	
End Class
End Namespace
