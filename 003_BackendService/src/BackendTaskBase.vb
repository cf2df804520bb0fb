Imports System.Threading
Imports BackendServiceClient
Imports melredor

''' <summary>
''' A unit of work run by an EventBus. ID is a number unique in this process; it becomes the
''' ServerTask.TaskID and the progress taskid (0 is kept for idle reports).
''' </summary>
Public MustInherit Class BackendTaskBase
    Inherits SharedTaskFunctions

    Public Enum TaskTypes
        Server
        Database
    End Enum

    Private Shared _lastid As Long = 0

    Public _bc As BackendCore
    Public ReadOnly Property ID As String
    Public Property TaskType As TaskTypes = TaskTypes.Server

    ''' <summary>
    ''' Cancelled by EventBus.Stop; tasks poll CancelRequested.
    ''' </summary>
    Public cts As New CancellationTokenSource

    ''' <summary>
    ''' Raised by the bus after Run returned without an exception.
    ''' </summary>
    Public Event AfterRun()

    ''' <summary>
    ''' The bus running this task listens here and passes the report on as TaskStatusChange.
    ''' </summary>
    Friend Event StatusReported(task As BackendTaskBase, msg As String, perc As Decimal)

    Public Sub New()
        ID = Interlocked.Increment(_lastid).ToString
    End Sub

    Public MustOverride Sub Run()

    Public Overridable Function getName() As String
        Return Me.GetType.Name
    End Function

    Public ReadOnly Property CancelRequested As Boolean
        Get
            Return cts.IsCancellationRequested
        End Get
    End Property

    Public Sub ReportStatus(msg As String, perc As Decimal)
        RaiseEvent StatusReported(Me, msg, perc)
    End Sub

    Friend Sub RaiseAfterRun()
        RaiseEvent AfterRun()
    End Sub

    Public Sub LogError(msg As String, ex As Exception)
        log4net.LogManager.GetLogger("root").Error(String.Format("[task:{0}] {1}", getName(), msg), ex)
    End Sub

    Public Sub LogWarning(msg As String)
        log4net.LogManager.GetLogger("root").Warn(String.Format("[task:{0}] {1}", getName(), msg))
    End Sub

    Public Function AsServerTask() As ServerTask
        Dim st As New ServerTask
        st.TaskID = ID
        st.TaskName = getName()
        Return st
    End Function

    ''' <summary>
    ''' A new melredor context on the database, reached through this server's local Firebird address.
    ''' The caller shuts it down.
    ''' </summary>
    Public Function getDDX(db As ServerDatabase) As MelreDorContext
        Return Main.newMelreDorContext(_bc.ServerLocal, db)
    End Function
End Class

''' <summary>
''' A task for one database; BackendCore queues it on that database's own bus.
''' </summary>
Public MustInherit Class DatabaseTaskBase
    Inherits BackendTaskBase

    Public _db As ServerDatabase

    Public Sub New(db As ServerDatabase)
        _db = db
        TaskType = TaskTypes.Database
    End Sub
End Class

''' <summary>
''' A database task that works through a melredor context, opened for the run and shut down after it.
''' </summary>
Public MustInherit Class DatabaseTask
    Inherits DatabaseTaskBase

    ''' <summary>
    ''' Raised after RunDb returned, while the context is still open.
    ''' </summary>
    Public Event AfterRunDB(ddx As MelreDorContext)

    Public Sub New(db As ServerDatabase)
        MyBase.New(db)
    End Sub

    Protected MustOverride Sub RunDb(ddx As MelreDorContext)

    Public Overrides Sub Run()
        Dim ddx = getDDX(_db)
        Try
            RunDb(ddx)
            RaiseEvent AfterRunDB(ddx)
        Finally
            ddx.Shutdown()
        End Try
    End Sub
End Class
