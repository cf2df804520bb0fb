' Pushes product images and product tags from the melredor stock data to a PrestaShop shop through
' its web service, as two WSItemBase steps with Setup, Run and Cleanup. The image step reads
' stock_image rows for the selected items and uploads each image that is not yet linked. It
' uploads against the shop product id taken from the product export step's mapping, then records
' the returned shop image id with a JSON payload in its own link mapper. When VerifyServerSide is
' on, it first drops links whose shop image is gone, and afterwards deletes shop images on the
' touched products that no link refers to. The tag step gathers the comma-separated web_tags of
' the items, optionally adds the three custom bool labels, and passes one XML document per
' distinct lower-cased name to AddUpdateXML.
Imports System.Net
Imports System.Xml
Imports System.Xml.Linq
Imports Integrations.Base
Imports System.IO
Imports melredor
Imports melredor.App
Imports melredor.Common
Imports melredor.Stock
Imports AppCore

Namespace Prestashop
    Public Class PrestashopProductImage
        Inherits WSItemBase
        ''' <summary>
        ''' Keyed by stockimageno, holding the shop image id as value and a serialized pImage as
        ''' payload; doImage writes it and CheckImageOnProduct reads its values.
        ''' </summary>
        Public Mapping As New Core_Prestashop_LinkMapper(Of Stock_Image)("stock.image", "product.image", ImporterMain.siteno)

        ''' <summary>
        ''' Messy Class used for serlialising image details, since references to image by id
        ''' Cannot easily be made as Image has it's own main ID not just a stock item number
        ''' </summary>
        Private Class pImage
            Public Property docimgno As Integer
            Public Property stockno As Integer
            Public Property stockimageno As String
            Public Property position As Integer
            Public Sub New(pdocimgno As Integer, pstockno As Integer, pstockimageno As String)
                Me.docimgno = pdocimgno
                Me.stockno = pstockno
                Me.stockimageno = pstockimageno
            End Sub
        End Class
        ''' <summary>
        ''' Set and created by Run; doImage writes its temporary upload files here, so doImage
        ''' relies on Run having run first.
        ''' </summary>
        Private _tempdir As String
        ''' <summary>
        ''' Shop product ids keyed by stockno, taken from the product export step at the start of
        ''' Run; an image whose stockno is missing here is counted as Fail.
        ''' </summary>
        Private psmapProduct As Core_Prestashop_LinkMapper(Of Stmaster)

        Sub New(main As Prestashop)
            MyBase.New(main)
            Me.Title = "Images"
        End Sub

        Public Overrides Sub Setup(ddx As MelreDorContext)
            ' Fills the image links before Run, so the ContainsKey lookups in doImage and the key
            ' scan in RemoveNotExistOnWebImages see the stored state.
            Me.Mapping.retrievenoautodeleteremoved(ddx)
        End Sub

        ''' <summary>
        ''' Run discards this value, so the result only shows through the notices doImage enqueues
        ''' on some failure paths.
        ''' </summary>
        Private Enum doImageResult
            NoOp
            Added
            Fail
        End Enum

        Private Function doImage(ddx As MelreDorContext, imgr As pImage) As doImageResult
            'link melredor stockimageno to the PS imageid
            If Not Me.psmapProduct.ContainsKey(imgr.stockno) Then
                'product not mapped
                Return doImageResult.Fail
            End If
            Dim psproduct As Integer = Me.psmapProduct(imgr.stockno)

            If Me.Mapping.ContainsKey(imgr.stockimageno) Then
                'image exists
                Dim psid As String = Me.Mapping.getPayload(ddx, imgr.stockimageno)
                ' A stored payload that is empty or begins with "<" is overwritten with the JSON
                ' form of imgr, keeping the existing shop id.
                If String.IsNullOrEmpty(psid) OrElse psid.StartsWith("<") Then
                    'needs upgrade to new mode
                    Me.Mapping.setPayload(ddx, imgr.stockimageno, DataTransfer.SerializeJson(Of pImage)(imgr, False, False, True))
                End If
                ' With verification on, a HEAD request on the linked image decides: success means
                ' NoOp, and any exception falls through to a fresh upload. With verification off,
                ' any linked image is skipped unchecked.
                If ImporterMain.VerifyServerSide Then
                    'verify imageno and stockno
                    Dim imageno As String = Me.Mapping(imgr.stockimageno)
                    Dim apiuri As String = ImporterMain.buildAPIUrl("images/products/{0}/{1}", psproduct, imageno)
                    Try
                        ImporterMain.WebHead(apiuri)
                        Return doImageResult.NoOp
                    Catch ex As RestWebException
                        'do nothing, file not found
                    Catch ex As Exception
                        'do nothing, file not found
                    End Try
                Else
                    Return doImageResult.NoOp
                End If
            End If

            Dim imageobj As C_Document_Image = ddx.Load(Of C_Document_Image)(imgr.docimgno)
            ' Non-image documents count as NoOp rather than Fail, so they raise no notice.
            If Not imageobj.is_image Then
                Return doImageResult.NoOp
            End If


            Try
                Dim curwidth As Integer = imageobj.DocImage.Width

                Dim apifile As String = ImporterMain.buildAPIUrl("/images/products/{0}", psproduct)
                Dim Response As XElement = Nothing
                Dim psimageno As String = ""

                Dim allowedformats As New List(Of String)(New String() {"gif", "jpg", "png"})
                ' Any side over 1000 or a size over 500 KB triggers shrinking; for example, a
                ' 1200x800 image passes the width test and is rebuilt from
                ' DocumentOptimizedSafe(1000, 1000, 500) under the same name.
                If (imageobj.DocImage.Width > 1000) Or (imageobj.DocImage.Height > 1000) Or (imageobj.SizeInKb > 500) Then
                    Dim sizeimg As System.Drawing.Image = imageobj.DocumentOptimizedSafe(1000, 1000, 500)
                    imageobj = C_Document_Image.fromImage(sizeimg, imageobj.name)
                End If

                ' The docimgno prefix keeps two documents that share a file name from writing to
                ' the same temp path.
                Dim usefilename As String = Path.Combine(Me._tempdir, String.Format("{0}_{1}", imageobj.docimgno, imageobj.Filename))
                ' The type is compared in lower case, so "PNG" is uploaded as is, while types such
                ' as "bmp" or "jpeg" are rewritten as JPG with ".jpg" appended and 800, 600
                ' passed.
                If allowedformats.Contains(imageobj.type.ToLowerInvariant) Then
                    usefilename = imageobj.writeToFile(usefilename)
                Else
                    Try
                        ' Any file left at the base name is removed first; a failed delete is
                        ' ignored.
                        File.Delete(usefilename)
                    Catch ex As Exception

                    End Try
                    usefilename = imageobj.writeToFileJpg(usefilename & ".jpg", 800, 600)
                End If
                Try
                    Response = ImporterMain.WebPostFile(apifile, usefilename)
                Finally
                    Try
                        ' The temp file is removed after the upload attempt. A failed delete is
                        ' ignored and does not turn a successful upload into a failure.
                        File.Delete(usefilename)
                    Catch ex As Exception

                    End Try
                End Try


                ' The new shop image id is read from image/id in the upload reply; a missing
                ' element throws and ends up in the general catch as "Bad Image".
                psimageno = CStr(Response.Element("image").Element("id"))

                apifile = ImporterMain.buildAPIUrl("images/products/{0}/{1}", psproduct, psimageno)
                ' The link is stored only after a HEAD on the new image returns 200 or 304, so an
                ' upload the shop does not serve is not recorded and is retried on the next run.
                Dim testinfo As siWebRestClient.siWebResponse = ImporterMain.WebHead(apifile)
                If (testinfo.Response.StatusCode = HttpStatusCode.OK) Or (testinfo.Response.StatusCode = HttpStatusCode.NotModified) Then
                    Me.Mapping.setMap(ddx, imgr.stockimageno, psimageno, DataTransfer.SerializeJson(Of pImage)(imgr, False, False, True))
                    Return doImageResult.Added
                End If
                ImporterMain.Notices.Enqueue($"Image Existance On Upload Check Failed! docimgno:{imageobj.docimgno} stockno:{imgr.stockno}")
                Return doImageResult.Fail
            Catch ex As RestWebException
                ImporterMain.Notices.Enqueue($"docimgno:{imageobj.docimgno} stockno:{imgr.stockno}" & ex.FullMessage & vbCrLf)
                Return doImageResult.Fail
            Catch ex As Exception
                ImporterMain.Notices.Enqueue("Bad Image " & $"docimgno:{imageobj.docimgno} stockno:{imgr.stockno}" & vbCrLf & ex.ToString & vbCrLf)
                Return doImageResult.Fail
            End Try
        End Function

        ''' <summary>
        ''' Uploads the images of the exported items that are not on the shop yet (checked on the shop when
        ''' VerifyServerSide), each in its own transaction; with VerifyServerSide, images on a product that
        ''' are no longer linked are removed.
        ''' </summary>
        Public Overrides Sub Run(ddx As MelreDorContext)
            ' Directory.CreateDirectory does nothing when the folder exists, so repeated runs
            ' reuse one temp folder.
            _tempdir = Path.Combine(Path.GetTempPath(), "si-prestashop-images")
            Directory.CreateDirectory(_tempdir)
            psmapProduct = ImporterMain.Resolve(Of PrestashopProductExport).Mapping
            ' Dropping stale links before the loop makes ContainsKey false for images gone from
            ' the shop, so doImage uploads them again.
            RemoveNotExistOnWebImages(Mapping, ddx)

            ' Only rows with a document and an item passing SQLItemsWhere are read, ordered by
            ' stockno, then stockimageno.
            Dim rows = ddx.getSQLvalues("select stock_image.stockimageno, stock_image.stockno, stock_image.docimgno from stock_image inner join stmaster on (stmaster.stockno = stock_image.stockno) where stock_image.docimgno is not null and " & ImporterMain.SQLItemsWhere & " order by stock_image.stockno, stock_image.stockimageno")
            Dim products As New HashSet(Of Integer)
            Dim n = 0
            For Each r In rows
                n += 1
                Dim img As New pImage(CInt(r("docimgno")), CInt(r("stockno")), CStr(r("stockimageno")))
                RaiseItemProgress(rows.Count, n, String.Format("Image {0}", img.stockimageno))
                Try
                    ' Each image has its own transaction, so an exception rolls back only that
                    ' image's mapping changes and the loop goes on with the next row.
                    ddx.BeginSave()
                    doImage(ddx, img)
                    ddx.EndSave()
                Catch ex As Exception
                    ddx.RollbackTransaction()
                    ImporterMain.Notices.Enqueue(String.Format("Image {0}: {1}", img.stockimageno, ex.Message))
                End Try
                ' The stockno is collected whether or not its image succeeded, so the cleanup pass
                ' below still visits that product.
                products.Add(img.stockno)
                ' Returning here on cancellation also skips the orphan cleanup pass.
                If ImporterMain.cts.IsCancellationRequested Then Return
            Next

            If ImporterMain.VerifyServerSide Then
                For Each stockno In products
                    ' Products without a shop id are skipped, since there is no shop folder to
                    ' list.
                    If psmapProduct.ContainsKey(stockno) Then CheckImageOnProduct(psmapProduct(stockno))
                Next
            End If
        End Sub

        ''' <summary>
        ''' Does nothing in FastUpdate mode or without VerifyServerSide, because it needs full shop
        ''' listings.
        ''' </summary>
        Public Sub RemoveNotExistOnWebImages(ByRef mapper As Core_Prestashop_LinkMapper, ddx As MelreDorContext)
            'remove images no longer on web
            If ImporterMain.SyncMode = PrestashopSyncModes.FastUpdate Then Exit Sub

            If Not ImporterMain.VerifyServerSide Then Exit Sub

            RaiseItemProgress(0, 0, "Get server images")

            ' The id attributes of the image elements in this listing are used below as the
            ' product segment of images/products/{id}, and that call's declination ids are the
            ' image ids collected.
            Dim xr As XElement = ImporterMain.WebGet(ImporterMain.buildAPIUrl("/images/products"), 0, 5)
            Dim webimageids As New List(Of Integer)
            For Each trx In xr.Descendants("image")
                Try
                    ' An attribute that is missing or not numeric throws on conversion, and that
                    ' entry is silently skipped.
                    Dim imgid As Integer = trx.Attribute("id").Value
                    webimageids.Add(imgid)
                Catch ex As Exception

                End Try
            Next

            Dim webimagecombinationsids As New List(Of Integer)
            Dim doneitems As Integer = 1
            Dim TotalItems = webimageids.Count
            For Each imageid In webimageids
                RaiseItemProgress(0, 0, $"Checking For Images No Longer On Web {doneitems} of {TotalItems}")
                doneitems += 1

                xr = ImporterMain.WebGet(ImporterMain.buildAPIUrl("/images/products/{0}", imageid), 0, 5)
                For Each trx In xr.Descendants("declination")
                    Try
                        Dim imgid As Integer = trx.Attribute("id").Value
                        webimagecombinationsids.Add(imgid)
                    Catch ex As Exception

                    End Try
                Next
                ' Leaving before the deletion loop means a cancelled, partial listing never
                ' removes links.
                If ImporterMain.cts.IsCancellationRequested Then Exit Sub
            Next

            ' Keys are copied first because links are deleted while looping. For example, key "55"
            ' holding 812 is deleted when 812 is not among the collected declination ids.
            For Each dimageid As String In New List(Of String)(mapper.Keys)
                Dim psimageid As Integer = mapper(dimageid)
                If Not webimagecombinationsids.Contains(psimageid) Then
                    'image no longer exists on web
                    mapper.DeleteByPrestashopID(ddx, CStr(psimageid))
                End If
            Next
        End Sub

        ''' <summary>
        ''' Lists the declination ids on one shop product and deletes each one that is no value of
        ''' Mapping; if the listing fails, nothing is deleted.
        ''' </summary>
        Private Sub CheckImageOnProduct(psProductID As String)
            Dim imagestodelete As New List(Of String)
            Dim pi As String = ImporterMain.buildAPIUrl("images/products/{0}", psProductID)
            Try
                Dim prodr As XElement = ImporterMain.WebGet(pi, 0, 5)
                For Each x In prodr.Descendants("declination")
                    Dim xid As String = CStr(x.Attribute("id"))
                    If Not Me.Mapping.ContainsValue(xid) Then
                        imagestodelete.Add(xid)
                    End If
                Next
            Catch ex As RestWebException
                ' A 500 or 404 from the listing is taken to mean the product has no images, and it
                ' ends without a notice.
                If ex.statuscode = HttpStatusCode.InternalServerError Or ex.statuscode = HttpStatusCode.NotFound Then
                    'no images in folder then
                    Exit Sub
                End If
                ImporterMain.Notices.Enqueue(ex.FullMessage)
                Exit Sub
            Catch ex As Exception
                ImporterMain.Notices.Enqueue(String.Format("Error during get product images {0}", psProductID) & vbCrLf & ex.ToString)
                Exit Sub
            End Try

            'remove hanging images on web
            For Each img In imagestodelete
                pi = ImporterMain.buildAPIUrl("images/products/{0}/{1}", psProductID, img)
                Try
                    ImporterMain.WebDelete(pi)
                Catch ex As RestWebException
                    ' A shop reply saying the file is missing on disk is accepted silently; other
                    ' delete errors are queued as notices and the loop continues.
                    If ex.FullMessage.Contains("This image does not exist on disk") Then
                        'do nothing, this is ok
                    Else
                        ImporterMain.Notices.Enqueue("Error when removing image" & vbCrLf & ex.FullMessage)
                    End If
                Catch ex As Exception
                    ImporterMain.Notices.Enqueue("Error when removing image" & vbCrLf & ex.ToString)
                End Try
            Next
        End Sub

        ''' <summary>
        ''' Nothing is undone here; the temp folder from Run stays in place.
        ''' </summary>
        Public Overrides Sub Cleanup(ddx As MelreDorContext)

        End Sub

    End Class

    Public Class PrestashopProductTag
        Inherits WSItemBase
        ''' <summary>
        ''' Keyed by the trimmed, lower-cased tag name, holding the shop tag id.
        ''' </summary>
        Public MappingTag As New Core_Prestashop_LinkMapper("web_tags", "tags", ImporterMain.siteno)


        Sub New(main As Prestashop)
            MyBase.New(main)
            Me.Title = "Tags"
        End Sub

        Public Overrides Sub Setup(ddx As MelreDorContext)
            Me.MappingTag.retrieve(ddx)
        End Sub

        ''' <summary>
        ''' Takes the tag and returns a hash set of the individual parts
        ''' </summary>
        Public Shared Function TagSplitter(tagset As String) As HashSet(Of String)
            Dim r As New HashSet(Of String)
            If String.IsNullOrWhiteSpace(tagset) Then
                Return r
            End If
            ' For example, "Red, blue ,,RED" yields {"red", "blue"}: parts are trimmed and
            ' lower-cased, the empty part is dropped, and the duplicate collapses in the set.
            For Each atag In tagset.Split(","c)
                atag = atag.Trim.ToLowerInvariant
                If atag.Length > 0 Then r.Add(atag)
            Next
            Return r
        End Function

        Public Overrides Sub Run(ddx As MelreDorContext)
            'get tags from stmaster

            Dim x_alltags As List(Of String) = ddx.getSQLScalarValues(Of String)("select web_tags from stmaster WHERE web_tags is not null AND " & ImporterMain.SQLItemsWhere, Nothing)
            Dim alltags As New HashSet(Of String)
            For Each atagset As String In x_alltags
                Dim atagseta As HashSet(Of String) = TagSplitter(atagset)
                For Each atag In atagseta
                    alltags.Add(atag)
                Next
            Next

            'check to see if we want to checklables custom bool as well
            If ddx.Config.getConfigBool("integrate.prestashop.product.custom_bool_123_as_tags", True) Then
                alltags.Add(ddx.Config.getConfigStr("stock.label.custom_bool_1", True).Trim.ToLowerInvariant)
                alltags.Add(ddx.Config.getConfigStr("stock.label.custom_bool_2", True).Trim.ToLowerInvariant)
                alltags.Add(ddx.Config.getConfigStr("stock.label.custom_bool_3", True).Trim.ToLowerInvariant)

            End If

            'check for deletes first
            RaiseItemProgress(100, 1, "Check online deleted")
            ' Runs before the add loop, so the mapping lookups below see the mapping after this
            ' call.
            Me.RemoveNotExistOnWeb(MappingTag, ddx, "tag", "tags")

            Dim total As Integer = alltags.Count
            Dim i As Integer = 1

            For Each atag In alltags
                RaiseItemProgress(total, i, "Processing...")
                i += 1
                ' One document per tag with id_lang 1; the name goes through string2name with 32.
                Dim xdoc As XDocument = <?xml version="1.0" encoding="UTF-8"?>
                                        <prestashop xmlns:xlink="http://www.w3.org/1999/xlink">
                                            <tag>
                                                <id_lang>1</id_lang>
                                                <name><%= string2name(atag, 32) %></name>
                                            </tag>
                                        </prestashop>

                Dim xupdateid As String = Nothing
                ' xupdateid stays Nothing for a tag not in the mapping; a mapped tag passes its
                ' stored shop id to AddUpdateXML.
                If Me.MappingTag.ContainsKey(atag) Then xupdateid = Me.MappingTag(atag)
                Me.AddUpdateXML(MappingTag, ddx, xupdateid, atag, xdoc, "tag", "tags", False)
            Next
        End Sub
        Public Overrides Sub Cleanup(ddx As MelreDorContext)

        End Sub
    End Class


End Namespace
