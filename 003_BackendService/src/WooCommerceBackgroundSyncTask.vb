' Per-database scheduled task that runs the WooCommerce sync for all valid sites through one
' SyncAll instance, whose events feed this task's status and log. The task is enabled when any
' site has background sync on. Its next run is the last run plus the smallest enabled interval,
' capped at 60 minutes and never below 5.
Imports melredor

Public Class WooCommerceBackgroundSyncTask
	Inherits ScheduledDatabaseTask

	Public Overrides Function getName() As String
		Return "WooCommerce"
	End Function

	Public Sub New(ByVal db As BackendServiceClient.ServerDatabase)
		MyBase.New(db)
	End Sub

	Public Overrides Function EnabledDB(ddx As melredor.MelreDorContext) As Boolean
		Dim allsites = allsync.GetValidSites(ddx)

		For Each site In allsites
			If site.BackgroundSyncEnabled Then
				Return True
			End If
		Next

		Return False
	End Function

	Public Overrides Function LastRun() As DateTime
		Return GetLastRun(Me)
	End Function

	Private WithEvents allsync As New Integrations.Woocommerce.SyncAll

	''' <summary>
	''' Intervals of 15 and 30 give 15 minutes. No enabled site, or only intervals above 60, gives
	''' 60. An interval of 2 becomes 5.
	''' </summary>
	Public Overrides Function NextRunDB(ddx As melredor.MelreDorContext) As DateTime
		Dim lastrun = GetLastRun(Me)

		Dim allsites = allsync.GetValidSites(ddx)
		Dim mininterval As Integer = 60

		For Each site In allsites
			If site.BackgroundSyncEnabled Then
				mininterval = Math.Min(mininterval, site.BackgroundSyncInterval)
			End If
		Next

		If mininterval <= 5 Then mininterval = 5

		Return lastrun.AddMinutes(mininterval)
	End Function

	Private Sub allsync_CompletedEvent() Handles allsync.CompletedEvent

		For Each ex In allsync.Exceptions
			LogError(ex.Message, ex)
		Next
		For Each ex In allsync.Notices
			LogWarning(ex)
		Next
	End Sub

	Private Sub allsync_ExceptionHappened(ex As Exception) Handles allsync.ExceptionHappened

		Throw ex

	End Sub

	Private Sub allsync_ProgressEvent(totalperc As Integer, totalmsg As String, taskperc As Integer, taskmsg As String) Handles allsync.ProgressEvent

		' The text shows the overall message with the current task's percent and message, while
		' the numeric progress is the overall percent.
		ReportStatus(String.Format("[{0}] {1}% {2}", totalmsg, taskperc, taskmsg), totalperc)
	End Sub

	Protected Overrides Sub RunDb(ddx As melredor.MelreDorContext)
		' Stamped before syncing, so a slow or failing sync still moves the next run forward from
		' its start.
		SetLastRunNow(Me)

		allsync.Run(ddx)


	End Sub
End Class
