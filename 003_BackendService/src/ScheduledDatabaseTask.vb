''' <summary>
''' Base class for tasks that run per database on a schedule. Subclasses report whether they are
''' enabled, when they last ran and when they should run next, and after each RunDB the next-run
''' time is handed to the controller's timer. Last-run times live in a shared table keyed first by a
''' reference object's runtime type and then by database ID, so they outlive task instances.
''' </summary>
Public MustInherit Class ScheduledDatabaseTask
    Inherits DatabaseTask

    Public MustOverride Function NextRunDB(ddx As melredor.MelreDorContext) As Date

    Public MustOverride Function EnabledDB(ddx As melredor.MelreDorContext) As Boolean

    Public MustOverride Function LastRun() As Date

    Private Shared SharedLastRun As New Dictionary(Of Type, Dictionary(Of String, Date))

    Public Overridable Sub SetLastRun()
        SetLastRunNow(Me)
    End Sub

    Private Sub ScheduledDatabaseTask_AfterRunDB(ddx As melredor.MelreDorContext) Handles MyBase.AfterRunDB
        _bc.SetNextRunTimer(NextRunDB(ddx))
    End Sub

    Sub New(db As BackendServiceClient.ServerDatabase)
        MyBase.New(db)
    End Sub

    Public Function GetLastRun(ByRef refob As Object) As Date
        Dim thetype As Type = refob.GetType
        If Not SharedLastRun.ContainsKey(thetype) Then SharedLastRun(thetype) = New Dictionary(Of String, Date)
        ' An unknown pair reads as the default Date, which callers compare against Nothing to mean
        ' "never run".
        If Not SharedLastRun(thetype).ContainsKey(_db.ID) Then SharedLastRun(thetype)(_db.ID) = Nothing
        Return SharedLastRun(thetype)(_db.ID)
    End Function

    Public Sub SetLastRunNow(ByRef refob As Object)
        Dim thetype As Type = refob.GetType
        If Not SharedLastRun.ContainsKey(thetype) Then SharedLastRun(thetype) = New Dictionary(Of String, Date)
        SharedLastRun(thetype)(_db.ID) = Date.Now
    End Sub
End Class
