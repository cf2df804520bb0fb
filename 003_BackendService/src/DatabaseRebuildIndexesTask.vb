' Rebuilds one server database's indexes as a task, forwarding the synchronizer's progress events
' as status reports, then cleaning up.
Imports BackendServiceClient

Public Class DatabaseRebuildIndexesTask
    Inherits DatabaseTaskBase
    Public Sub New(db As ServerDatabase)
        MyBase.New(db)
    End Sub

    Public Overrides Sub Run()
        Dim db = _db

        ReportStatus(db.Description, 0)

        Dim dsync As New DataSchema.ddSync(db.DatabaseName, _bc.Settings.connectionStringBuilderForDatabase(db))
        ' The handler swaps the event's (percent, message) order into ReportStatus's (message,
        ' percent) order.
        AddHandler dsync.Progress, Sub(perc As Integer, msg As String)
                                   ReportStatus(msg, perc)
                               End Sub
        dsync.RebuildIndexes()
        ' Progress stays at 99 during cleanup and reaches 100 only after cleanup and collection
        ' finish.
        ReportStatus("Cleanup", 99)
        dsync.Cleanup()
        ' Dropping the only reference lets GC.Collect reclaim the synchronizer.
        dsync = Nothing
        GC.Collect()
        ReportStatus("Complete", 100)
    End Sub
End Class
