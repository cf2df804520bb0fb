' Sends each brisavex-enabled supplier one XML sales file per day, from two months before
' yesterday through yesterday. For each supplier, sale lines come from the stock turnover query
' and are kept only when the stock item has a pricelist subscription record for that supplier;
' kept lines carry that record's remote id. Each day is serialized and compared by MD5 against the
' server's ETag, then gzipped and posted when the two differ. The day is then recorded so later
' runs skip it. All record saves fall between BeginSave and EndSave, and one Progressor reports
' the steps.
Imports System.Text
Imports FirebirdSql.Data.FirebirdClient
Imports melredor
Imports System.IO
Imports System.Xml.Serialization
Imports System.Xml
Imports Integrations.brisaVex


Namespace brisaVex
''' <summary>
''' Publishes daily sales to each supplier with brisavex enabled, using the supplier's remote stock
''' ids.
''' </summary>
Public Class Sales_Publish
    Inherits MaintenanceBase

    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Sales Data Publish"
        End Get
    End Property


    Public Overrides Sub Run(ddx As MelreDorContext)

        If Not ddx.Config.getConfigBool("brisavex.share.salesdata", True) Then Return

        ddx.BeginSave()
        Dim qf = New Progressor(Me)

        Dim qs = New MelreDorQuery(Of Supplier.Crmaster)(ddx)
        qs.AddWhere("brisavex_enable", True)
        qs.Run()

        For Each supp In qs.List

            Dim cli = New brisaVexClient
            cli.setAuth(supp.brisavex_apikey, supp.brisavex_apikey)
            ' The client's own progress messages go through StepZero, which reports without
            ' counting a step.
            AddHandler cli.Progress, Sub(perc As Integer, status As String) Call qf.StepZero(status)

            Dim ety = App.Core_Brisavex_Entitytype.BrisaVexPricelistItem(ddx)
            ' Maps local stock numbers to this supplier's remote ids, taken from its pricelist
            ' item subscription records.
            Dim slsub = App.Core_Brisavex_Subscribe.forEntity(ddx, ety, supp.creditorno)


            ' Each supplier has its own record of days sent, so one supplier's day does not
            ' stop the others from getting it.
            Dim salesETY = App.Core_Brisavex_Entitytype.BrisaVexSalesDataDateExportedFor(ddx, supp.creditorno)


            Dim endDay = Date.Today.AddDays(-1)
            ' AddMonths clamps the day of month: if yesterday was the 31st and two months earlier
            ' has 30 days, the window starts on the 30th. Both ends of the window are included.
            Dim day = endDay.AddMonths(-2)
            Dim sld = App.Core_Brisavex_Publish.forEntity(ddx, salesETY)

            While day <= endDay

                Dim local_id = AppCore.Utils.Date2Int(day)

                ' Days already recorded as published are skipped, so each day is sent once to each
                ' supplier unless its record is removed.
                If sld.LocalExists(local_id) Then
                    ReportProgress(0, $"Already exported for {day:d}")
                    day = day.AddDays(1)
                    Continue While
                End If

                ReportProgress(0, $"Exporting {day:d}")

                Dim p = New SalesData_Payload

                Dim q = New Queries.stock_turnover_qry(ddx, day, day)

                qf.StepOne("Query")
                q.Run()

                ' No record is saved for an empty day, so it is queried again on later runs while
                ' it stays inside the window.
                If q.List.Count = 0 Then
                    day = day.AddDays(1)
                    Continue While
                End If

                qf.StepOne("Build")
                For Each t In q.List
                    Dim sls = slsub.ByLocalID(ddx, t.stockno)
                    If sls Is Nothing Then
                        ' Lines for stock without a subscription record for this supplier are left
                        ' out of its file.
                        Continue For
                    End If
                    Dim i = New SalesData_Payload.Item
                    i.datum = t.datum
                    i.stockno = sls.remote_id
                    i.quantity = t.quantity
                    i.unitprice_excl = t.unitprice_exc
                    i.description = t.line_description
                    i.turnover = t.turnover
                    i.origin = t.origin
                    i.docno = t.docno
                    i.stock_group = t.stgroup
                    i.stock_group_root = t.root_stgroup
                    i.brand = t.brand_name
                    i.cost = t.cost
                    i.unit_cost = t.costprice
                    i.employee_name = t.empcode
                    i.branch_name = t.branch_name
                    p.items.Add(i)
                Next

                p.count = p.items.Count
                p.generated = DateTime.Now
                p.name = ddx.DefaultBranch.tradingname


                Dim payload As String

                qf.StepOne("Write")
                Dim os = New XmlSerializer(GetType(SalesData_Payload))
                Dim settings = New XmlWriterSettings
                settings.Encoding = System.Text.Encoding.UTF8
                settings.Indent = True
                Using ms = New MemoryStream()
                    Using xw As XmlWriter = XmlWriter.Create(ms, settings)
                        os.Serialize(xw, p)

                        payload = System.Text.Encoding.UTF8.GetString(ms.ToArray())
                    End Using
                End Using

                qf.StepOne("Upload")
                ' MD5 of the uncompressed XML, so it can be matched against the ETag the server
                ' gives for the same URL.
                Dim chksm = AppCore.Utils.MD5stringUTF8(payload)
                Dim x As New siWebRestClient.siWebResponse
                Dim url = cli.BuildURL("salesdata", day.Year, day.Month, day.Day)
                ' A RestWebException from the HEAD request is swallowed, and x stays the response
                ' created above.
                Try
                    x = cli.WebHead(url)
                Catch ex As RestWebException

                End Try

                If chksm = x.ETag Then
                    qf.StepZero("Upload:Same version on server skipping")
                Else
                    Dim t = AppCore.Utils.GZipCompress(System.Text.Encoding.UTF8.GetBytes(payload))
                    Dim fsql = cli.WebRequestWithProgressBytes(url, "POST", t, "application/x-gzip")
                End If


                ' Saved both after a post and after an unchanged-ETag skip.
                Dim pub = New App.Core_Brisavex_Publish
                pub.entityno = salesETY.entityno
                pub.local_id = local_id
                ddx.Save(pub)


                day = day.AddDays(1)
            End While
        Next

        ddx.EndSave()

    End Sub

End Class
End Namespace
