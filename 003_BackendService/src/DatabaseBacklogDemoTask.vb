' A demo task that keeps a database busy for about 30 seconds. It runs 100 steps between BeginSave
' and EndSave; each step reports x percent, checks for cancellation, runs a stock query and a
' lookup, then sleeps 300 ms.
Imports BackendServiceClient
Imports melredor

Public Class DatabaseBacklogDemoTask
    Inherits DatabaseTask
    Public Sub New(db As ServerDatabase)
        MyBase.New(db)
    End Sub
    Protected Overrides Sub RunDb(ddx As MelreDorContext)
        ddx.BeginSave()
        For x = 1 To 100
            ReportStatus(String.Format("Demo DB Backlog Task @ {0}% - {1}", x, Me._db.DatabaseName), x)
            If Me.CancelRequested Then Throw New Exception("Cancelled")
            ddx.runSQL("SELECT stcode FROM stmaster WHERE stockno=@stockno", New With {.stockno = x})
            Dim lookup As New Queries.stock_lookup_main_qry(ddx)
            lookup.Run(1, 1)
            Threading.Thread.Sleep(300)
        Next
        ddx.EndSave()
    End Sub
End Class
