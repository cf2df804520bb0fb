Imports BackendServiceClient

Public Class DatabaseExclusiveUseTask
    Inherits DatabaseTaskBase
    Public Sub New(db As ServerDatabase)
        MyBase.New(db)
    End Sub

    Public Overrides Sub Run()
        Dim db = _db

        ReportStatus("Disconnecting Users", 0)
        Dim x As New DataSchema.ddSync(db.DatabaseName, _bc.Settings.connectionStringBuilderForDatabase(db))
        AddHandler x.Progress, Sub(perc As Integer, msg As String)
                                   ReportStatus(msg, perc)
                               End Sub
        ' Exclusive use is obtained first, then the database is brought back online and the sync
        ' object cleaned up.
        x.WaitForExclusiveUse()
        x.BringOnline()
        x.Cleanup()
        x = Nothing
    End Sub
End Class
