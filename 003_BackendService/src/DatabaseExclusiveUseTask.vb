' Takes a database into exclusive use through DataSchema.ddSync and forwards ddSync's progress as
' task status. It waits for exclusive use, then brings the database back online and cleans up, in
' that order.
Imports BackendServiceClient

Public Class DatabaseExclusiveUseTask
    Inherits DatabaseTaskBase
    Public Sub New(db As ServerDatabase)
        MyBase.New(db)
    End Sub

    Public Overrides Sub Run()
        Dim db = _db

        ReportStatus("Disconnecting Users", 0)
        Dim dsync As New DataSchema.ddSync(db.DatabaseName, _bc.Settings.connectionStringBuilderForDatabase(db))
        AddHandler dsync.Progress, Sub(perc As Integer, msg As String)
                                   ReportStatus(msg, perc)
                               End Sub
        dsync.WaitForExclusiveUse()
        dsync.BringOnline()
        dsync.Cleanup()
        dsync = Nothing
    End Sub
End Class
