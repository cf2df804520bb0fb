' Sends one XML sales file per day to brisavex under the API key from brisavex.publish.apikey,
' from two months before yesterday through yesterday. It follows the same query, serialize,
' compare and upload steps as the per-supplier publish. Unlike that task, it makes one pass with
' one client, keeps local stock numbers, and marks sent days under a single record type with no
' supplier. Nothing runs when the HQ sharing setting is off or the key is empty.
Imports System.Text
Imports FirebirdSql.Data.FirebirdClient
Imports melredor
Imports System.IO
Imports System.Xml.Serialization
Imports System.Xml
Imports Integrations.brisaVex


Namespace brisaVex
Public Class Sales_Publish_HQ
    Inherits MaintenanceBase

    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Sales Data Publish HQ"
        End Get
    End Property

    Public Overrides Sub Run(ddx As MelreDorContext)


        If Not ddx.Config.getConfigBool("brisavex.share.salesdata.hq", True) Then Return

        Dim api = ddx.Config.getConfigStr("brisavex.publish.apikey", True)
        If String.IsNullOrEmpty(api) Then Return

        ddx.BeginSave()

        Dim qf = New Progressor(Me)


        Dim cli = New brisaVexClient
        cli.setAuth(api, api)
        AddHandler cli.Progress, Sub(perc As Integer, status As String) Call qf.StepZero(status)

        ' One set of published-day records covers every day this task sends.
        Dim salesETY = App.Core_Brisavex_Entitytype.BrisaVexSalesDataDateExportedFor(ddx)

        Dim endDay = Date.Today.AddDays(-1)
        Dim day = endDay.AddMonths(-2)
        Dim sld = App.Core_Brisavex_Publish.forEntity(ddx, salesETY)

        While day <= endDay

            Dim local_id = AppCore.Utils.Date2Int(day)

            ' Days already recorded are skipped. Empty days are never recorded, so they are
            ' queried again on later runs.
            If sld.LocalExists(local_id) Then
                ReportProgress(0, $"Already exported for {day:d}")
                day = day.AddDays(1)
                Continue While
            End If

            ReportProgress(0, $"Exporting {day:d}")

            Dim p = New SalesData_Payload

            Dim q = New Queries.stock_turnover_qry(ddx, day, day)
            ' Leaves out sales to brisavex-enabled customers, since those are published elsewhere.
            ' The explicit null test keeps sales without a customer, which NOT IN alone would
            ' drop.
            q.AddCustomWhere("customerno is null or customerno not in (select custno from DBMASTER where BRISAVEX_ENABLE=1)")

            qf.StepOne("Query")
            q.Run()

            If q.List.Count = 0 Then
                day = day.AddDays(1)
                Continue While
            End If

            qf.StepOne("Build")
            For Each t In q.List

                Dim i = New SalesData_Payload.Item
                i.datum = t.datum
                ' The local stock number is sent as it is; no remote id mapping is looked up here.
                i.stockno = t.stockno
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
            Dim chksm = AppCore.Utils.MD5stringUTF8(payload)
            Dim x As New siWebRestClient.siWebResponse
            Dim url = cli.BuildURL("salesdata", day.Year, day.Month, day.Day)
            ' A failed HEAD request is ignored, leaving x as the response created above.
            Try
                x = cli.WebHead(url)
            Catch ex As RestWebException

            End Try

            ' Equal checksums mean the server already holds this exact file, so the post is
            ' skipped.
            If chksm = x.ETag Then
                qf.StepZero("Upload:Same version on server skipping")
            Else
                Dim t = AppCore.Utils.GZipCompress(System.Text.Encoding.UTF8.GetBytes(payload))
                Dim fsql = cli.WebRequestWithProgressBytes(url, "POST", t, "application/x-gzip")
            End If


            ' Saved for posted and skipped days alike.
            Dim pub = New App.Core_Brisavex_Publish
            pub.entityno = salesETY.entityno
            pub.local_id = local_id
            ddx.Save(pub)


            day = day.AddDays(1)
        End While


        ddx.EndSave()

    End Sub

End Class
End Namespace
