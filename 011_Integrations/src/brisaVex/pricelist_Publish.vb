' Builds product price lists from stock records and publishes them, with their product images, to
' a remote REST service. Run reads the configuration, opens a save with BeginSave and fetches the
' list of images already on the server. It then loops over pricelist and price-level pairs,
' followed by customers not priced by price level. Each target is built by generatePayload and
' sent by UploadPayload. Every upload shares the server image list and a removal list that starts
' as a copy of it. Each image a payload references is struck from the removal list, and whatever
' remains is deleted from the server at the end. Cancellation at any stage rolls the save back and
' stops the run.
Imports melredor
Imports melredor.util
Imports FirebirdSql.Data.FirebirdClient
Imports AppCore.Utils
Imports System
Imports System.IO
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Text.RegularExpressions

Imports Integrations.siWebRestClient
Imports ServiceStack.Text
Imports dd = melredor
Imports melredor.Integrations
Imports melredor.DD
Imports melredor.Stock
Imports csharpworkarounds
Imports melredor.UI.Stock
Imports System.Security.Cryptography
Imports melredor.Customer
Imports melredor.Common

Namespace brisaVex

    ''' <summary>
    ''' Maintenance task that runs the whole publish in one call to Run.
    ''' </summary>
    Public Class Pricelist_Publish
        Inherits MaintenanceBase
        Public Overrides ReadOnly Property TaskName As String
            Get
                Return "Pricelist Publish"
            End Get
        End Property

        ''' <summary>
        ''' One upload target: a pricelist number, the price-level string that generatePayload
        ''' switches on, and the destination URL. Run fills only the first three properties.
        ''' </summary>
        Private Class PricelistCombo
            Public Property pricelistno As Integer
            Public Property pricelevel As String
            Public Property URL As String
            Public Property customer As Dbmaster
        End Class

        ''' <summary>
        ''' Returns a payload for every active stock item flagged in the given pricelist column. The
        ''' item price depends on pricelevel: "1" to "10", "Item Pricing Method", "percustomer" or
        ''' "Supplier List". Any other value leaves both prices at 0. If the run is cancelled, the
        ''' transaction is rolled back and Nothing is returned.
        ''' </summary>
        Private Function generatePayload(ddx As MelreDorContext, ps As Progressor, rest As brisaVexClient, pricelistno As Integer, pricelevel As String, Optional customer As Dbmaster = Nothing) As Pricelist_Payload
            ' Both settings accept a numeric level or "Item Pricing Method". Any other value,
            ' empty included, falls back to level 10 further down.
            Dim rrp_pricelevel = ddx.config.getConfigStr("brisavex.publish.pricelist.pricelevel.rrp", True)
            Dim reference_price_pricelevel = ddx.config.getConfigStr("brisavex.publish.pricelist.pricelevel.reference", True)

            ' The column name is built from the number, so pricelistno 3 queries PRICELIST3. The
            ' number must therefore match an existing column.
            Dim pricelistids = ddx.getSQLScalarValuesInteger(String.Format("select stockno from stmaster where PRICELIST{0}=@true AND isactive = 1", pricelistno), New With {.[true] = True})
            '-execute pricelist id load
            Dim payload As New Pricelist_Payload
            ' A warehouse of 0 means stock is read from the item's own stock_available; otherwise
            ' the per-warehouse level table is used.
            Dim warehouseno As Integer = ddx.config.getConfigInt("brisavex.publish.pricelist.stocklevels.warehouse")
            Dim send_stock_levels As Boolean = ddx.config.getConfigBool("brisavex.publish.pricelist.stocklevels", True)

            ' The label shows the outer progress level's counts, so each pricelist is numbered
            ' within the whole run.
            ps.BeginLevel(String.Format("[{2} of {3}] Pricelist:{0} Pricelevel:{1}", pricelistno, pricelevel, ps.Current.CompletedCount, ps.Current.TotalCount))
            ps.Add(pricelistids.Count)

            For Each stockno As Integer In pricelistids
                ' Each stock number is reloaded on its own, and the item is skipped unless exactly
                ' one record matches.
                Dim sq As New MelreDorQuery(Of melredor.Stock.Stmaster)(ddx)
                sq.AddWhere("stockno", stockno)
                sq.Run()
                If sq.List.Count <> 1 Then Continue For
                Dim pricelist As melredor.Stock.Stmaster = sq.List(0)
                Dim itemprice_excl_vat As Decimal = 0
                Dim itemprice_incl_vat As Decimal
                Dim unitprice As Stock_Unit_Price = pricelist.Main_Unit
                Dim rrp_pricelevel_incl As Decimal
                Dim reference_pricelevel_incl As Decimal
                Select Case pricelevel
                    Case "1"
                        itemprice_excl_vat = unitprice.pr1_exc
                        itemprice_incl_vat = unitprice.pr1_inc
                    Case "2"
                        itemprice_excl_vat = unitprice.pr2_exc
                        itemprice_incl_vat = unitprice.pr2_inc
                    Case "3"
                        itemprice_excl_vat = unitprice.pr3_exc
                        itemprice_incl_vat = unitprice.pr3_inc
                    Case "4"
                        itemprice_excl_vat = unitprice.pr4_exc
                        itemprice_incl_vat = unitprice.pr4_inc
                    Case "5"
                        itemprice_excl_vat = unitprice.pr5_exc
                        itemprice_incl_vat = unitprice.pr5_inc
                    Case "6"
                        itemprice_excl_vat = unitprice.pr6_exc
                        itemprice_incl_vat = unitprice.pr6_inc
                    Case "7"
                        itemprice_excl_vat = unitprice.pr7_exc
                        itemprice_incl_vat = unitprice.pr7_inc
                    Case "8"
                        itemprice_excl_vat = unitprice.pr8_exc
                        itemprice_incl_vat = unitprice.pr8_inc
                    Case "9"
                        itemprice_excl_vat = unitprice.pr9_exc
                        itemprice_incl_vat = unitprice.pr9_inc
                    Case "10"
                        itemprice_excl_vat = unitprice.pr10_exc
                        itemprice_incl_vat = unitprice.pr10_inc
                    Case "Item Pricing Method"
                        ' The exclusive price comes from CostForPrice, and the inclusive price is
                        ' derived from it through the item's sales VAT.
                        itemprice_excl_vat = pricelist.CostForPrice(Nothing, True)
                        itemprice_incl_vat = pricelist.Vatsales.InclusiveFromExclusive(itemprice_excl_vat, True, 3)
                    Case "percustomer"
                        itemprice_excl_vat = pricelist.getPrice_Exc(unitprice, customer, Nothing, 1, 1)
                        itemprice_incl_vat = pricelist.getPrice_Inc(unitprice, customer, Nothing, 1, 1)
                    Case "Supplier List"
                        ' Zero unit quantities would divide by zero, so such items are published
                        ' at price 0.
                        If pricelist.Buying_Unit.unit_quantity = 0 Or pricelist.Main_Unit.unit_quantity = 0 Then
                            itemprice_excl_vat = 0
                            itemprice_incl_vat = 0
                        Else
                            ' Converts a buying-unit list price to the main unit. For example, 120
                            ' for a buying unit of 12, with a main unit of 6, gives 120 / 12 * 6 =
                            ' 60.
                            itemprice_excl_vat = pricelist.supplistprice / pricelist.Buying_Unit.unit_quantity * pricelist.Main_Unit.unit_quantity
                            itemprice_incl_vat = pricelist.Vatsales.InclusiveFromExclusive(itemprice_excl_vat, True, 3)
                        End If
                End Select

                ' A lower active special replaces the level price only for price-level pricing.
                ' For example, a level price of 50 with an active special of 45 is published as
                ' 45. A special of 55 leaves 50.
                If Not (pricelevel = "Item Pricing Method" Or pricelevel = "Supplier List" Or pricelevel = "percustomer") And unitprice.SpecialActive AndAlso unitprice.special_exc < itemprice_excl_vat Then
                    itemprice_excl_vat = unitprice.special_exc
                    itemprice_incl_vat = unitprice.special_inc
                End If

                ' The RRP is always taken as an inclusive price, whatever the item's selected
                ' level.
                If rrp_pricelevel = "Item Pricing Method" Then
                    rrp_pricelevel_incl = pricelist.Vatsales.InclusiveFromExclusive(pricelist.CostForPrice(Nothing, True), True, 3)
                Else
                    Dim rrpLevel As Integer
                    If Integer.TryParse(rrp_pricelevel, rrpLevel) Then
                        rrp_pricelevel_incl = unitprice.GetPriceInclByLevel(rrpLevel)
                    Else
                        rrp_pricelevel_incl = unitprice.GetPriceInclByLevel(10)
                    End If
                End If

                If reference_price_pricelevel = "Item Pricing Method" Then
                    reference_pricelevel_incl = pricelist.Vatsales.InclusiveFromExclusive(pricelist.CostForPrice(Nothing, True), True, 3)
                Else
                    Dim referenceLevel As Integer
                    If Integer.TryParse(reference_price_pricelevel, referenceLevel) Then
                        reference_pricelevel_incl = unitprice.GetPriceInclByLevel(referenceLevel)
                    Else
                        reference_pricelevel_incl = unitprice.GetPriceInclByLevel(10)
                    End If
                End If

                ' With warehouse 0, a negative available quantity is clamped to 0. On the
                ' warehouse path no clamping happens, and a missing row leaves 0.
                Dim stockonhand As Decimal = 0
                If send_stock_levels Then
                    If warehouseno = 0 Then
                        stockonhand = Math.Max(0, pricelist.stock_available)
                    Else
                        Dim dat = ddx.getSQLvalues("select QUANTITY_ON_HAND,QUANTITY_RESERVED,QUANTITY_AVAILABLE from STOCK_WAREHOUSE_LEVEL where stockno=@stockno and warehouseno=@warehouseno", New With {stockno, warehouseno})
                        If dat.Count > 0 Then
                            Dim row = dat(0)
                            stockonhand = CDec(row("quantity_available"))
                        End If
                    End If
                Else
                    stockonhand = 0
                End If

                ' Text fields are stripped of characters invalid in XML, because UploadPayload
                ' serialises the payload as XML. A Nothing memo is turned into "" before HTML
                ' cleaning.
                Dim psp As New Pricelist_Payload.Item

                psp.stockno = pricelist.stockno
                psp.code = csUtil.CleanInvalidXmlChars(pricelist.stcode)
                psp.name = csUtil.CleanInvalidXmlChars(pricelist.description1)
                psp.description_short = csUtil.CleanInvalidXmlChars(pricelist.description2)
                psp.description_long = csUtil.CleanHtml(coalesce(pricelist.memo, ""))
                psp.onhand = stockonhand
                psp.price_exclusive = itemprice_excl_vat
                psp.price_inclusive = itemprice_incl_vat
                psp.barcode = csUtil.CleanInvalidXmlChars(pricelist.barcode)
                psp.category = csUtil.CleanInvalidXmlChars(pricelist.Group.display_text)
                psp.brand_name = csUtil.CleanInvalidXmlChars(pricelist.brand_name)

                ' The status record is loaded only when a status number is set; otherwise the
                ' status field stays unset.
                If pricelist.statusno IsNot Nothing Then
                    pricelist.loadStatus(False, False)
                    psp.status = csUtil.CleanInvalidXmlChars(pricelist.Status.name)
                End If

                psp.recommended_retail_price_incl = rrp_pricelevel_incl
                psp.reference_price = reference_pricelevel_incl
                ' The special dates are copied only when both are present. The special inclusive
                ' price is copied with them whether or not the special is active.
                If unitprice.special_begin IsNot Nothing And unitprice.special_end IsNot Nothing Then
                    psp.rrp_special_begin = unitprice.special_begin.Value
                    psp.rrp_special_end = unitprice.special_end.Value
                    psp.rrp_special_price_incl = unitprice.special_inc
                End If

                ' Each custom list description is read only when its number is set, so unset lists
                ' stay empty in the payload.
                If pricelist.custom_list1no IsNot Nothing Then
                    psp.custom_list1 = csUtil.CleanInvalidXmlChars(pricelist.Custom_List1.description)
                End If
                If pricelist.custom_list2no IsNot Nothing Then
                    psp.custom_list2 = csUtil.CleanInvalidXmlChars(pricelist.Custom_List2.description)
                End If
                If pricelist.custom_list3no IsNot Nothing Then
                    psp.custom_list3 = csUtil.CleanInvalidXmlChars(pricelist.Custom_List3.description)
                End If
                If pricelist.custom_list4no IsNot Nothing Then
                    psp.custom_list4 = csUtil.CleanInvalidXmlChars(pricelist.Custom_List4.description)
                End If

                ' Server image names are the image's MD5 hash plus ".jpg", so identical images
                ' share one name. UploadPayload recomputes the same name to decide what to upload.
                For Each dimg As C_Document_Image In pricelist.getDocImages()
                    Dim imgname As String = dimg.hashMD5() & ".jpg"
                    Dim ppi As New Pricelist_Payload.Item.ItemImage

                    ppi.name = csUtil.CleanInvalidXmlChars(dimg.name)
                    ppi.position = dimg.orderer
                    ppi.url = CStr(rest.BuildURL("pricelist/image", imgname))
                    ppi.docimageno = dimg.docimgno
                    psp.images.Add(ppi)
                Next
                ' Calls Unload on the item's Images once their data has been copied into the
                ' payload.
                pricelist.Images.Unload()

                payload.items.Add(psp)
                ps.StepOne("")
                ' Checked after every item. The rollback ends the save opened in Run, and Run
                ' checks the same flag again straight after this call.
                If CancellationRequested Then ddx.RollbackTransaction() : Return Nothing
            Next
            ps.EndLevel()


            ' Count and timestamp are set only after all items are added.
            payload.count = payload.items.Count
            payload.generated = Date.Now
            Return payload
        End Function

        ''' <summary>
        ''' Sends one payload to url, then uploads any of its images the server lacks. Returns False
        ''' only when cancelled, after rolling back; otherwise True.
        ''' </summary>
        Private Function UploadPayload(url As String, ddx As MelreDorContext, ps As Progressor, rest As brisaVexClient, serverimglist As List(Of String), toremove As List(Of String), payload As Pricelist_Payload) As Boolean
            Dim payloaddata As String = ServiceStack.Text.XmlSerializer.SerializeToString(payload)
            ' The checksum is the MD5 of the uncompressed XML as UTF-8. It is compared with the
            ' server's ETag to detect unchanged content.
            Dim payloadchecksum = AppCore.Utils.MD5stringUTF8(payloaddata)
            Dim response As New siWebRestClient.siWebResponse
            Dim jsonRes As String
            ' A HEAD failing with RestWebException is ignored, and the check below then uses the
            ' default response created above.
            Try
                response = rest.WebHead(url)
            Catch ex As RestWebException

            End Try
            ' A matching ETag means the server already holds identical content, so the POST is
            ' skipped.
            If payloadchecksum = response.ETag Then
                ps.StepZero("Upload:Same version on server skipping")
            Else
                ' The XML is sent as gzip-compressed UTF-8 bytes with content type
                ' application/x-gzip.
                Dim payloadbytes = GZipCompress(System.Text.Encoding.UTF8.GetBytes(payloaddata))

                jsonRes = rest.WebRequestWithProgressBytes(url, "POST", payloadbytes, "application/x-gzip")

            End If


            ' Images are processed even when the payload POST was skipped, so every referenced
            ' image is still struck from the removal list.
            For Each item In payload.items
                For Each img In item.images
                    ' The image is reloaded by its number to recompute the hash and write the
                    ' file.
                    Dim dimg = ddx.Load(Of C_Document_Image)(img.docimageno)
                    Dim imgname As String = dimg.hashMD5() & ".jpg"
                    ' Only names absent from the server list captured at the start of Run are
                    ' uploaded.
                    If Not serverimglist.Contains(imgname) Then
                        ps.StepZero($"Image:Upload {dimg.orderer} of {item.images.Count}")

                        ' The temp file is deleted in the Finally block whether or not the upload
                        ' succeeds, and delete errors are ignored.
                        Dim imgfname As String = dimg.writeToTempFileJpg()

                        Try
                            jsonRes = rest.WebPostFile2(CStr(rest.BuildURL("pricelist/image", imgname)), imgfname)
                        Finally
                            Try
                                IO.File.Delete(imgfname)
                            Catch ex As Exception

                            End Try
                        End Try
                    End If
                    ' Runs for uploaded and already-present images alike, which protects them from
                    ' the final delete. Removing a name not in the list does nothing.
                    toremove.Remove(imgname)
                Next
                ' Cancellation is checked once per item, after its images.
                If CancellationRequested Then ddx.RollbackTransaction() : Return False
            Next

            Return True
        End Function

        ''' <summary>
        ''' Runs the publish: it builds the targets, generates and uploads each one, then uploads
        ''' per-customer lists and deletes stale images. Everything happens between BeginSave and
        ''' EndSave.
        ''' </summary>
        Public Overrides Sub Run(ddx As MelreDorContext)
            Dim publishapikey = ddx.config.getConfigStr("brisavex.publish.apikey", True)
            ' Without an API key the task does nothing, not even opening a save.
            If String.IsNullOrEmpty(publishapikey) Then Return

            ddx.BeginSave(False, False, Nothing, Nothing)

            Dim progresso As New Progressor(Me)
            ' Four top-level steps: Getting Data, Getting Server Image List, Generate and
            ' Deleting.
            progresso.Add(4)

            Dim pricelist_publish = ddx.config.getConfigInt("brisavex.publish.pricelist.pricelistno")
            ' A pricelist number of 0 means no pricelist is configured, which stops the run before
            ' any upload.
            If pricelist_publish = 0 Then Throw New InvalidBizException("Pricelist to export not set")
            Dim pricelevel = ddx.config.getConfigStr("brisavex.publish.pricelist.pricelevel", True)

            progresso.StepOne("Getting Data")

            Dim rest As New brisaVexClient
            ' The API key is used as both credentials.
            rest.setAuth(publishapikey, publishapikey)
            ' Status messages from the REST client are forwarded to the progress display.
            AddHandler rest.Progress, Sub(perc As Integer, status As String)
                                          progresso.StepZero(status)
                                      End Sub

            progresso.StepOne("Getting Server Image List")
            Dim srvimglist As New List(Of String)
            ' The image list is fetched without caching. It is XML whose image elements each hold
            ' one server file name.
            Dim imglist As String = rest.WebGetNoCache(CStr(rest.BuildURL("pricelist/image")))

            Dim xdat As XElement = XElement.Parse(imglist)
            For Each ximg As XElement In xdat.Elements("image")
                srvimglist.Add(ximg.Value)
            Next
            ' The removal list starts with every server image. Uploads strike out those still
            ' referenced, and the rest are deleted at the end.
            Dim ridofimages As New List(Of String)(srvimglist)

            Dim ser As New ServiceStack.Text.XmlSerializer(Nothing, False)

            Dim payload As Pricelist_Payload

            Dim combos As New List(Of PricelistCombo)
            progresso.StepOne("Generate")
            ' The main target uses the configured price level at the plain "pricelist" URL.
            Dim mainCombo As New PricelistCombo
            mainCombo.pricelistno = pricelist_publish
            mainCombo.pricelevel = pricelevel
            mainCombo.URL = CStr(rest.BuildURL("pricelist"))
            combos.Add(mainCombo)

            ' The distinct pricelist numbers above 0 that are assigned to customers.
            Dim clients = ddx.getSQLScalarValuesInteger("select BRISAVEX_PRICELIST from DBMASTER where BRISAVEX_PRICELIST is not null and BRISAVEX_PRICELIST > 0 group by BRISAVEX_PRICELIST", Nothing)

            For Each cli In clients
                ' Each pricelist and customer price-level pair becomes a target. For example,
                ' customers on list 2 with levels 1 and 3 give pricelist/2/1 and pricelist/2/3.
                ' The level becomes a string that matches the "1" to "10" cases in
                ' generatePayload.
                Dim pricelevels = ddx.getSQLScalarValuesInteger("select distinct PRICELEVEL from DBMASTER where PRICELEVEL is not null AND pricelevel > 0 AND BRISAVEX_PRICELIST = @pricelist", New With {.pricelist = cli})
                For Each pliid In pricelevels
                    Dim dmake = New PricelistCombo
                    dmake.pricelistno = cli
                    dmake.pricelevel = CStr(pliid)
                    dmake.URL = CStr(rest.BuildURL("pricelist", CStr(cli), CStr(pliid)))
                    combos.Add(dmake)
                Next
            Next

            progresso.BeginLevel(Nothing)
            progresso.Add(combos.Count)
            For Each dx In combos
                progresso.StepOne("")
                payload = generatePayload(ddx, progresso, rest, dx.pricelistno, dx.pricelevel, Nothing)
                ' Cancellation inside generatePayload has already rolled back, and the returned
                ' Nothing must not be uploaded.
                If CancellationRequested Then ddx.RollbackTransaction() : Return

                If Not UploadPayload(dx.URL, ddx, progresso, rest, srvimglist, ridofimages, payload) Then Return
            Next
            progresso.EndLevel()

            ' Customers not priced by price level each get their own list, priced by getPrice_Exc
            ' and getPrice_Inc for that customer.
            Dim custnos = ddx.getSQLScalarValuesInteger("select custno from dbmaster where pricing_type <> @pricing_type", New With {.pricing_type = CustomerPricingTypes.PriceLevel})
            progresso.BeginLevel(Nothing)
            progresso.Add(custnos.Count)
            For Each cn In custnos
                Dim customer As Dbmaster = ddx.Load(Of Dbmaster)(cn)
                progresso.StepOne($"Customer {customer.dbcode}")

                Dim tpricelist = pricelist_publish
                ' The customer's own pricelist is used when set above 0; otherwise the main one.
                If customer.brisavex_pricelist > 0 Then tpricelist = customer.brisavex_pricelist

                Dim dpp = generatePayload(ddx, progresso, rest, tpricelist, "percustomer", customer)

                If CancellationRequested Then ddx.RollbackTransaction() : Return

                ' Each customer's list goes to pricelist/customer/{custno}.
                If Not UploadPayload(CStr(rest.BuildURL("pricelist", "customer", CStr(cn))), ddx, progresso, rest, srvimglist, ridofimages, dpp) Then Return
            Next
            progresso.EndLevel()

            progresso.StepOne("Deleting")
            ' Only images that no uploaded payload referenced remain here.
            If ridofimages.Count > 0 Then
                progresso.BeginLevel(Nothing)
                progresso.Add(ridofimages.Count)
                For Each deleteme In ridofimages
                    'we delete them
                    imglist = rest.WebDelete(CStr(rest.BuildURL("pricelist/image", deleteme)))
                    progresso.StepOne($"Deleting:{deleteme}")
                    ' Cancelling midway leaves the images deleted so far removed from the server.
                    If CancellationRequested Then ddx.RollbackTransaction() : Return
                Next
                progresso.EndLevel()
            Else
                progresso.StepZero("No Images To Delete On Server")
            End If

            ' Closes the save opened at the start; it is reached only when nothing was cancelled.
            ddx.EndSave(False)
        End Sub

    End Class

End Namespace
