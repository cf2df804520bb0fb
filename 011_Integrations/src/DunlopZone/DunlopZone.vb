Imports AppCore
Imports melredor
Imports melredor.App

Namespace DunlopZone

''' <summary>
''' Daily DunlopZone rewards export, on the NordeNor/Zenriren day-export pattern: every day from
''' integrate.dunlopzone.startdate up to yesterday that is not yet recorded gets a CSV of that day's
''' sales lines of the configured supplier's items (branch integrate.dunlopzone.branchno, 0 = all),
''' written to ExportFolder; the day is recorded once its file is written.
''' </summary>
Public Class DunlopZoneScheduledTask
    Implements IScheduledTask

    ''' <summary>
    ''' Where the day files go. The rewards programme's upload destination is not known here.
    ''' </summary>
    Public Shared Property ExportFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), "SI-dunlopzone-export")

    Public Event Progress(taskperc As Integer, taskmsg As String) Implements IScheduledTask.Progress

    Public Function GetRunInfo(ddx As MelreDorContext) As ScheduledTaskRunInfo Implements IScheduledTask.GetRunInfo
        Return New ScheduledTaskRunInfo With {.Enabled = ddx.Config.getConfigBool("integrate.dunlopzone.autosync", True),
            .StartTime = New Date(2000, 1, 1), .RunInterval = New TimeSpan(24, 0, 0), .TaskName = "DunlopZone",
            .LastRun = ddx.Config.getConfigDatetime("integrate.dunlopzone.lastsync", True)}
    End Function

    Public Sub Run(ddx As MelreDorContext) Implements IScheduledTask.Run
        If Not ddx.Config.getConfigBool("integrate.dunlopzone.autosync", True) Then Exit Sub
        Dim dealer = ddx.Config.getConfigStr("integrate.dunlopzone.dealercode", True)
        Dim supplierno = ddx.Config.getConfigInt("integrate.dunlopzone.supplierno")
        If String.IsNullOrEmpty(dealer) Then Throw New InvalidBizException("Dealer Code Required")
        If supplierno = 0 Then Throw New InvalidBizException("Supplier Required")

        IO.Directory.CreateDirectory(ExportFolder)
        Dim et = Core_Brisavex_Entitytype.DunlopZoneDatesExportedFor(ddx)
        Dim pubs = Core_Brisavex_Publish.forEntity(ddx, et)
        Dim dayat = ddx.Config.getConfigDate("integrate.dunlopzone.startdate")
        Do While dayat <= Date.Today.AddDays(-1)
            Dim k = Utils.Date2Int(dayat)
            If Not pubs.LocalExists(k) Then
                RaiseEvent Progress(0, String.Format("Exporting {0:d}", dayat))
                ExportDay(ddx, dayat, dealer, supplierno, IO.Path.Combine(ExportFolder, String.Format("DZ{0}{1:yyyyMMdd}.csv", dealer, dayat)))
                Dim pub = New Core_Brisavex_Publish
                pub.entityno = et.entityno
                pub.local_id = k
                ddx.Save(pub)
            End If
            dayat = dayat.AddDays(1)
        Loop
        ddx.Config.setConfig("integrate.dunlopzone.lastsync", Date.Now)
        RaiseEvent Progress(100, "Done")
    End Sub

    Public Sub ExportDay(ddx As MelreDorContext, datum As Date, dealer As String, supplierno As Integer, fn As String)
        Dim branchno = ddx.Config.getConfigInt("integrate.dunlopzone.branchno")
        Dim items As New HashSet(Of Integer)(ddx.getSQLScalarValues(Of Integer)("select stockno from stmaster where supplierno = @supplierno", New With {supplierno}))
        Dim q As New Queries.stock_turnover_qry(ddx, datum, datum)
        If branchno <> 0 Then q.AddWhere("branchno", branchno)
        q.Run()
        Using w As New CSVWriter(fn)
            w.WriteHeader(Split("dealer_code,doc_no,date,customer_code,customer,stock_code,description,qty,amount_exc,trs_type", ","))
            For Each x In q.List
                If Not x.datum.HasValue OrElse Not x.stockno.HasValue OrElse Not items.Contains(x.stockno.Value) Then Continue For
                w.WriteRow(New List(Of Object) From {dealer, x.docno, x.datum.Value.ToString("yyyy-MM-dd"), x.dbcode, x.customer, x.stcode, x.item_description,
                    Utils.SmartRound(x.quantity, 2), Utils.SmartRound(x.linetotal_exc, 2), If(x.origin = "INV", 1, 2)})
            Next
        End Using
    End Sub
End Class

End Namespace
