Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports melredor

Namespace brisaVex
''' <summary>
''' Shares the own stock levels on the hub (brisavex.share.stocklevels): one StockLevels_Payload of
''' every active item (web items only with brisavex.share.stocklevels.web_items), levels from the
''' chosen warehouse (brisavex.share.stocklevels.warehouse, 0 = all) and per-warehouse detail with
''' brisavex.share.stocklevels.detailed. The upload is skipped when the hub already has the same
''' payload (MD5 = ETag), as the sales publish does.
''' </summary>
Public Class StockLevels_Publish
    Inherits MaintenanceBase

    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Stock Levels Publish"
        End Get
    End Property

    Public Overrides Sub Run(ddx As MelreDorContext)
        If Not ddx.Config.getConfigBool("brisavex.share.stocklevels", True) Then Return
        Dim api = ddx.Config.getConfigStr("brisavex.publish.apikey", True)
        If String.IsNullOrEmpty(api) Then Return
        Publish(ddx, api, "stocklevels", BuildPayload(ddx))
    End Sub

    Protected Function BuildPayload(ddx As MelreDorContext) As StockLevels_Payload
        Dim warehouseno = ddx.Config.getConfigInt("brisavex.share.stocklevels.warehouse")
        Dim detailed = ddx.Config.getConfigBool("brisavex.share.stocklevels.detailed", True)
        Dim where = If(ddx.Config.getConfigBool("brisavex.share.stocklevels.web_items", True), "isactive=1 AND is_web=1", "isactive=1")
        Dim items = ddx.List(Of Stock.Stmaster)("select * from stmaster where " & where)
        Dim p As New StockLevels_Payload
        Dim i = 0
        For Each s In items
            i += 1
            ReportTaskProgressNonPerc(items.Count, i, s.stcode)
            Dim it As New StockLevels_Payload.Item With {.stockno = s.stockno, .code = s.stcode}
            For Each l In Stock.Stock_Warehouse_Level.GetLevels(ddx, s.stockno)
                If warehouseno = 0 OrElse l.warehouseno = warehouseno Then
                    it.onhand += l.quantity_on_hand
                    it.reserved += l.quantity_reserved
                    it.available += l.quantity_available
                End If
                If detailed Then it.perlocation.Add(New StockLevels_Payload.StockLevelDetail With {.name = l.Warehouse.name, .quantity_on_hand = l.quantity_on_hand})
            Next
            s.Suppliers.Load(Nothing, False)
            For Each sup In s.Suppliers
                If Not sup.do_not_use Then it.supplier_on_hand += sup.stock_onhand
            Next
            p.items.Add(it)
            If CancellationRequested Then Exit For
        Next
        p.count = p.items.Count
        p.generated = DateTime.Now
        p.name = ddx.DefaultBranch.tradingname
        Return p
    End Function

    Public Shared Sub Publish(Of T)(ddx As MelreDorContext, api As String, urlpart As String, payloadob As T)
        Dim os = New XmlSerializer(GetType(T))
        Dim settings = New XmlWriterSettings With {.Encoding = System.Text.Encoding.UTF8, .Indent = True}
        Dim payload As String
        Using ms = New MemoryStream()
            Using xw As XmlWriter = XmlWriter.Create(ms, settings)
                os.Serialize(xw, payloadob)
            End Using
            payload = System.Text.Encoding.UTF8.GetString(ms.ToArray())
        End Using

        Dim cli = New brisaVexClient
        cli.setAuth(api, api)
        Dim url = cli.BuildURL(urlpart)
        Dim x As New siWebRestClient.siWebResponse
        Try
            x = cli.WebHead(url)
        Catch ex As RestWebException
        End Try
        If AppCore.Utils.MD5stringUTF8(payload) <> x.ETag Then
            cli.WebRequestWithProgressBytes(url, "POST", AppCore.Utils.GZipCompress(System.Text.Encoding.UTF8.GetBytes(payload)), "application/x-gzip")
        End If
    End Sub
End Class

''' <summary>
''' Sends the same stock levels to head office (brisavex.share.salesdata.hq) as a
''' customer-stocklevels document under stocklevels/hq.
''' </summary>
Public Class StockLevelsHQ_Publish
    Inherits StockLevels_Publish

    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Stock Levels Publish HQ"
        End Get
    End Property

    Public Overrides Sub Run(ddx As MelreDorContext)
        If Not ddx.Config.getConfigBool("brisavex.share.stocklevels", True) Then Return
        If Not ddx.Config.getConfigBool("brisavex.share.salesdata.hq", True) Then Return
        Dim api = ddx.Config.getConfigStr("brisavex.publish.apikey", True)
        If String.IsNullOrEmpty(api) Then Return
        Dim all As New StockLevelsAll_Payload
        all.levels.Add(BuildPayload(ddx))
        Publish(ddx, api, "stocklevels/hq", all)
    End Sub
End Class
End Namespace
