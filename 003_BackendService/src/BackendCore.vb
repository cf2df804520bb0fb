' Runs the backend's task processing with one shared event bus for server tasks and one bus per
' database, created on first use. Every bus's cancelled, completed, exception and status-change
' events become ServerTaskProgress records raised through TaskStatus. Start loads settings and
' license, queues the startup tasks, starts the server bus and launches a timer thread. That
' thread waits until all buses are idle, then queues a MasterScheduleTask about hourly, driven by
' NextRunTimer. Shutdown cancels the shared token, stops every bus and waits for the timer.
Imports System.Net.Sockets
Imports AppCore
Imports BackendServiceClient
Imports System.Threading


Public Class BackendCore
	 Implements IBackendObject
	''' <summary>
	''' Single outbound channel: listeners get progress for server and database tasks alike, told
	''' apart by tasktype and database.
	''' </summary>
	Public Event TaskStatus(ByVal ts As ServerTaskProgress)


	Private _Settings As BackendSettings
	Public Property Settings As BackendSettings Implements IBackendObject.Settings
		Get
			Return Me._Settings
		End Get
		Set(value As BackendSettings)
			Me._Settings = value
		End Set
	End Property
	Private _License As AppCore.License
	Public Property License As AppCore.License Implements IBackendObject.License
		Get
			Return Me._License
		End Get
		Set(value As AppCore.License)
			Me._License = value
		End Set
	End Property

	''' <summary>
	''' Cancelled only by Shutdown; its wait handle also serves as the timer thread's sleep, so
	''' cancelling wakes that thread early.
	''' </summary>
	Private cts As New CancellationTokenSource

	Public ReadOnly Property Server As ServerInfo
		Get
			Return Settings.ServerInfo
		End Get
	End Property
	''' <summary>
	''' Builds a shallow copy of the settings' server info and replaces its host with the loopback
	''' address, so the replacement is not made on Settings.ServerInfo itself.
	''' </summary>
	Public ReadOnly Property ServerLocal As ServerInfo
		Get
			Dim r As ServerInfo
			r = Settings.ServerInfo.ShallowCopy
			r._replacehostname("127.0.0.1")
			Return r
		End Get
	End Property
	Public WithEvents evbServer As New EventBus
	''' <summary>
	''' Keyed by database ID and filled lazily by AddDatabaseTask, with one started bus per
	''' database.
	''' </summary>
	Public EventBusses As New Dictionary(Of String, EventBus)
	Private _tasktimer As Task
	''' <summary>
	''' Earliest time the next MasterScheduleTask may be queued; MinValue makes the first scheduling
	''' pass queue one at once.
	''' </summary>
	Private NextRunTimer As Date = Date.MinValue
	''' <summary>
	''' Shared across instances; guards the NextRunTimer update in SetNextRunTimer.
	''' </summary>
	Private Shared _lock As New Object

	Private Sub evbServer_Idle() Handles evbServer.Idle
		Dim ts As New ServerTaskProgress
		ts.taskid = 0
		ts.taskname = "idle"
		ts.status = String.Format("Idle @ {0}", Date.Now)
		ts.percentage = 100
		ts.tasktype = "Server"
		RaiseEvent TaskStatus(ts)
	End Sub
	''' <summary>
	''' The first time a database ID is seen, a bus is created, started and wired to the forwarding
	''' handlers. The task then goes onto that database's bus, so tasks for one database share a bus
	''' and different databases run on separate buses.
	''' </summary>
	Public Sub AddDatabaseTask(ByVal t As DatabaseTaskBase, HighPriority As Boolean)
		If Not EventBusses.ContainsKey(t._db.ID) Then
			Dim evb As New EventBus
			evb.Start()
			AddHandler evb.TaskCancelled, AddressOf _TaskCancelled
			AddHandler evb.TaskCompleted, AddressOf _TaskCompleted
			AddHandler evb.TaskException, AddressOf _TaskException
			AddHandler evb.TaskStatusChange, AddressOf _TaskStatusChange
			' The idle handler captures the task that created the bus, so its database is reported
			' on every later idle notice of this bus.
			AddHandler evb.Idle, Sub()
														 Dim ts As New ServerTaskProgress
														 ts.taskid = 0
														 ts.taskname = "idle"
														 ts.status = String.Format("Idle @ {0}", Date.Now)
														 ts.percentage = 100
														 ts.tasktype = "Database"
														 ts.database = t._db
														 RaiseEvent TaskStatus(ts)
													End Sub
			EventBusses(t._db.ID) = evb
		End If
		' The back-reference is set before queuing so the task can reach this object once its bus
		' runs it.
		t._bc = Me
		EventBusses(t._db.ID).AddTask(t)
	End Sub

	Public Sub AddTask(t As DatabaseTaskBase, HighPriority As Boolean)
		AddDatabaseTask(t, HighPriority)
	End Sub

	''' <summary>
	''' Database-type tasks go to the per-database buses; all other tasks go to the server bus,
	''' through AddPriorityTask when HighPriority is set.
	''' </summary>
	Public Sub AddTask(ByVal t As BackendTaskBase, Optional HighPriority As Boolean = False)
		t._bc = Me
		If t.TaskType = BackendTaskBase.TaskTypes.Database Then
			AddDatabaseTask(t, HighPriority)
		Else
			If HighPriority Then
				evbServer.AddPriorityTask(t)
			Else
				evbServer.AddTask(t)
			End If
		End If
	End Sub

	Public Sub SetNextRunTimer(ByVal nr As Date)
		SyncLock _lock
			NextRunTimer = AppCore.Utils.DateMin(NextRunTimer, nr)
		End SyncLock
	End Sub

	''' <summary>
	''' Works in two phases. It first polls every second until the server bus and every database bus
	''' report idle, so scheduling starts only after the tasks queued by Start have drained. It then
	''' checks once a minute whether NextRunTimer has been reached.
	''' </summary>
	Private Sub TimerThread()
		Dim Running As Boolean = True
		While Running
			cts.Token.WaitHandle.WaitOne(1000)
			Running = False
			If Not evbServer.IsIdle Then
				Running = True
			End If
			For Each _evb As EventBus In EventBusses.Values
				If Not _evb.IsIdle Then
					Running = True
				End If
			Next
			End While
			Dim _timeout As Integer
			Dim _timespan As System.TimeSpan
			_timespan = New System.TimeSpan(0, 1, 0)
			' 60,000 ms, so the scheduling check runs once per minute.
			_timeout = _timespan.TotalMilliseconds
		Try
			Do Until cts.IsCancellationRequested
				Dim NowDate As Date
				' Seconds are dropped so the comparison works on whole minutes. Example: at
				' 10:37:42 NowDate is 10:37:00; with NextRunTimer at 10:30:00 a MasterScheduleTask
				' is queued and NextRunTimer becomes 11:37:00.
				NowDate = New Date(Now.Year, Now.Month, Now.Day, Now.Hour, Now.Minute, 0)
				If NowDate >= NextRunTimer Then
					NextRunTimer = NowDate.AddHours(1)
					AddTask(New MasterScheduleTask, False)
				End If
				cts.Token.WaitHandle.WaitOne(_timeout )
			Loop
		Catch ex As Exception
			' On any exception a fresh TimerThread task is started and this one ends; the new one
			' begins again with the idle wait.
			_tasktimer = Task.Factory.StartNew(AddressOf TimerThread)
		Finally
		End Try
	End Sub

	''' <summary>
	''' Settings must load before the license is read from them, and the three startup tasks are
	''' already queued when the server bus starts; the timer's idle phase then waits for them.
	''' </summary>
	Public Sub Start()
		Settings = BackendSettings.Load()
		License = Settings.GetLicense
		Settings.ValidateLicense(License)
		AddTask(New DelayStartTask, False)
		AddTask(New StartupTask, False)
		AddTask(New AllDatabaseUpgradeTask, False)
		evbServer.Start()
		_tasktimer = Task.Factory.StartNew(AddressOf TimerThread)
	End Sub

	Public Sub Shutdown()
		' Cancelling first wakes the timer thread from its wait so it can leave its loop.
		cts.Cancel()
		evbServer.Stop()
		For Each _evb As EventBus In EventBusses.Values
			_evb.Stop()
		Next
		If Not _tasktimer Is Nothing Then
			If _tasktimer.Status = System.Threading.Tasks.TaskStatus.Running Then
				_tasktimer.Wait()
			End If
		End If

	End Sub

	''' <summary>
	''' A new list is returned, so callers may change it without touching the registered collection,
	''' though the ServerDatabase objects are shared.
	''' </summary>
	Public Function getRegisteredDBs() As List(Of ServerDatabase)
		Return New List(Of ServerDatabase)(Me.Settings.ServerInfo.databases)
	End Function

	''' <summary>
	''' Returns Nothing when no ID matches; the loop does not stop at the first hit, so with
	''' duplicate IDs the last match wins.
	''' </summary>
	Public Function DatabaseByID(ByVal DatabaseID As String) As ServerDatabase
		Dim db As ServerDatabase = Nothing
		For Each _db As ServerDatabase In getRegisteredDBs()
			If _db.ID = DatabaseID Then
				db = _db
			End If
		Next
		Return db
	End Function

	''' <summary>
	''' Resetting license_more to today's encrypted date makes GetLicense use today as license_date.
	''' Settings are saved before the license is rebuilt from them and its result written into
	''' ServerInfo.License.
	''' </summary>
	Public Sub SaveNewLicense(ByVal newliccode As String, ByVal newlicfile As String) Implements IBackendObject.SaveNewLicense
		Me.Settings.ServerInfo.License.license_key = newliccode
		Me.Settings.ServerInfo.License.license_file = newlicfile
		Me.Settings.ServerInfo.License.license_more = GlobalMod.EncryptString( AppCore.Utils.date2string( Date.Today ) )
		Settings.Save()
		Me.LicenseRefresh()
		Settings.ValidateLicense(License)
	End Sub
	Public Sub LicenseRefresh()
		License  = Settings.GetLicense()
		License.Changed()
	End Sub
	''' <summary>
	''' Bound to the server bus by Handles and to each database bus by AddHandler. A cancelled task
	''' is reported as Complete at 100 percent and is told apart only by the cancelled flag.
	''' </summary>
	Private Sub _TaskCancelled(task As BackendTaskBase) Handles evbServer.TaskCancelled
		Dim ts As New ServerTaskProgress
		ts.taskid = task.ID
		ts.cancelled = True
		ts.taskname = task.getName
		ts.status = "Complete"
		ts.percentage = 100
		If task.TaskType = BackendTaskBase.TaskTypes.Database Then
			ts.tasktype = "Database"
		Else
			ts.tasktype = "Server"
		End If
		' IsAssignableFrom also matches subclasses of DatabaseTaskBase, so any database task
		' carries its database in the report.
		If GetType(DatabaseTaskBase).IsAssignableFrom(task.GetType) Then
			ts.database = CType(task, DatabaseTaskBase)._db
		End If
		RaiseEvent TaskStatus(ts)
	End Sub
	Private Sub _TaskCompleted(task As BackendTaskBase) Handles evbServer.TaskCompleted
		Dim ts As New ServerTaskProgress
		ts.taskid = task.ID
		ts.complete = True
		ts.taskname = task.getName
		ts.status = "Complete"
		ts.percentage = 100
		If task.TaskType = BackendTaskBase.TaskTypes.Database Then
			ts.tasktype = "Database"
		Else
			ts.tasktype = "Server"
		End If
		If GetType(DatabaseTaskBase).IsAssignableFrom(task.GetType) Then
			ts.database = CType(task, DatabaseTaskBase)._db
		End If
		RaiseEvent TaskStatus(ts)
	End Sub
	''' <summary>
	''' Failure reports carry the exception message as status and the full exception text as
	''' stacktrace; percentage keeps its default.
	''' </summary>
	Private Sub _TaskException(task As BackendTaskBase, ex As Exception) Handles evbServer.TaskException
		Dim ts As New ServerTaskProgress
		ts.taskid = task.ID
		ts.stacktrace = ex.ToString
		ts.failure = True
		ts.status = ex.Message
		ts.taskname = task.getName
		If task.TaskType = BackendTaskBase.TaskTypes.Database Then
			ts.tasktype = "Database"
		Else
			ts.tasktype = "Server"
		End If
		If GetType(DatabaseTaskBase).IsAssignableFrom(task.GetType) Then
			ts.database = CType(task, DatabaseTaskBase)._db
		End If
		RaiseEvent TaskStatus(ts)
	End Sub
	''' <summary>
	''' Passes the bus's message and percentage through unchanged.
	''' </summary>
	Private Sub _TaskStatusChange(task As BackendTaskBase, msg As String, perc As Decimal) Handles evbServer.TaskStatusChange
		Dim ts As New ServerTaskProgress
		ts.taskid = task.ID
		ts.status = msg
		ts.percentage = perc
		ts.taskname = task.getName
		If task.TaskType = BackendTaskBase.TaskTypes.Database Then
			ts.tasktype = "Database"
		Else
			ts.tasktype = "Server"
		End If
		If GetType(DatabaseTaskBase).IsAssignableFrom(task.GetType) Then
			ts.database = CType(task, DatabaseTaskBase)._db
		End If
		RaiseEvent TaskStatus(ts)
	End Sub
End Class
