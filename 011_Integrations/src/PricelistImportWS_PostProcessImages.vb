Imports System.Collections.Concurrent
Imports AppCore.Web
Imports System.Net
Imports System.Threading


''' <summary>
''' For each queued stock number, copies the pictures of linked combination stock onto the
''' parent and points each combination at the matching parent picture.
''' </summary>
Public Class PricelistImportWS_PostProcessItems
    Inherits melredor.MultiConsumerTaskWithDB(Of Integer)

    Public Property SharedData As PricelistImportWSBase

    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Postprocess Items"
        End Get
    End Property

    Public Overrides Sub Run(ddx As melredor.MelreDorContext)
        ' ToList takes a snapshot, so stock numbers added to the set after this point are not
        ' processed.
        AddRange(SharedData.itemstopostprocess.ToList, True)
        MyBase.Run(ddx)
    End Sub

    Public Overrides Sub ProcessItem(ddx As melredor.MelreDorContext, stockno As Integer)
        Dim stock = ddx.Load(Of melredor.Stock.Stmaster)(stockno)
        stock.AddComboAttributes()
        stock.Attributes.Save(ddx)
        stock.saveAttributes(ddx)

        stock.Images.Load(Nothing)
        ' ext_url is the duplicate key; the set is updated as pictures are added, so a URL
        ' shared by several combinations is copied only once.
        Dim stock_images As New HashSet(Of String)
        For Each stock_image In stock.Images
            stock_images.Add(stock_image.ext_url)
        Next

        stock.Combinations.Load(Nothing)
        For Each combination In stock.Combinations
            combination.loadLinkedstock()
            'go thru each combination, get images for it's stock_no, add to our stock_no if not there
            combination.Linkedstock.Images.Load(Nothing)
            For Each combination_image In combination.Linkedstock.Images
                If Not stock_images.Contains(combination_image.ext_url) Then
                    Dim stock_image As New melredor.Stock.Stock_Image
                    stock_image.stockno = stock.stockno
                    ' The copy reuses the linked stock's stored document image rather than
                    ' storing the picture again.
                    stock_image.docimgno = combination_image.docimgno
                    stock_image.ext_url = combination_image.ext_url
                    ddx.Save(stock_image)
                    stock.Images.Add(stock_image)
                    stock_images.Add(stock_image.ext_url)
                End If
            Next
            combination.Linkedstock.Images.Load(Nothing, True)
            ' If several parent pictures share a URL, the last match wins, and the combination
            ' is saved once per match.
            For Each combo_image In combination.Linkedstock.Images
                For Each the_image In stock.Images
                    If combo_image.ext_url = the_image.ext_url Then
                        combination.StockImageNo = the_image.stockimageno
                        ddx.Save(combination)
                    End If
                Next
            Next
        Next

    End Sub
End Class

''' <summary>
''' Four workers drain SharedData.ImagesToGet concurrently, downloading each picture and
''' attaching it to its stock item.
''' </summary>
''' <summary>
''' What the images task reads from the import that queued the pictures: a price-list feed import or
''' a brisaVex price-list subscription.
''' </summary>
Public Interface IPricelistImageSource
    ReadOnly Property ImagesToGet As ConcurrentQueue(Of PricelistImage)
    ReadOnly Property tmpdir As String
    ReadOnly Property PlaceholderImageSHA1 As String
End Interface

Public Class PricelistImportWS_ImagesTask
    Inherits melredor.MaintenanceBase

    Public Property SharedData As IPricelistImageSource

    ''' <summary>
    ''' Workers queue errors and notices here, and Run moves them into Exceptions and Notices
    ''' only after every worker has finished.
    ''' </summary>
    Dim con_exceptions As New ConcurrentQueue(Of Exception)
    Dim con_notices As New ConcurrentQueue(Of String)
    Dim cache_locks As New ConcurrentDictionary(Of String, Object)


    Dim processed_count As Integer = 0
    Dim item_count As Integer

    Public Overrides Sub Run(ddx As melredor.MelreDorContext)
        processed_count = 0
        ' item_count is fixed at the start; a re-queued picture decrements processed_count, so
        ' the count stays in step when it is retried.
        item_count = SharedData.ImagesToGet.Count

        Dim Tasks As New List(Of Task)
        For i As Integer = 1 To 4
            Dim newtask = Task.Factory.StartNew(Sub() ImportItems(ddx))
            Tasks.Add(newtask)
        Next
        For Each t In Tasks
            t.Wait()
        Next

        Dim e As Exception = Nothing
        While con_exceptions.TryDequeue(e)
            Exceptions.Add(e)
        End While
        Dim n As String = Nothing
        While con_notices.TryDequeue(n)
            Notices.Add(n)
        End While
    End Sub

    Private Sub UpdateProgress(msg As String)
        ' Only called after a dequeue, so item_count is above zero here; for example, 25 of
        ' 200 gives 12.5.
        Dim perc As Double = processed_count / item_count * 100.0
        ReportProgress(perc, String.Format("{3}:{0} of {1} ({2:n2}%) {4}", processed_count, item_count, perc, TaskName, msg))
    End Sub

    Private Sub ImportItems(ddx As melredor.MelreDorContext)

        ' Each worker uses the context returned here instead of the one shared by all four
        ' workers.
        ddx = melredor.Main.newMelreDorContext(ddx)

        Dim itg As PricelistImage = Nothing
        While SharedData.ImagesToGet.TryDequeue(itg)
            Try
                Interlocked.Increment(processed_count)
                UpdateProgress("")
                ddx.BeginSave(False, True)
                ProcessImage(ddx, itg) 'this also deletes the temploc file it downloaded to
                ddx.EndSave(False)
            Catch ex As melredor.DatabaseDeadlockException
                ddx.RollbackTransaction()
                Interlocked.Decrement(processed_count)
                SharedData.ImagesToGet.Enqueue(itg)
            Catch ex As Exception
                ddx.RollbackTransaction()
                AppCore.Utils.PreserveStackTrace(ex)
                con_exceptions.Enqueue(ex)
            End Try
            ' Cancellation is checked only between pictures, so the current one always
            ' finishes first.
            If CancellationRequested Then Exit While
        End While
    End Sub

    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Images"
        End Get
    End Property

    Private Sub ProcessImage(ddx As melredor.MelreDorContext, itg As PricelistImage)

        Dim stock = ddx.Load(Of melredor.Stock.Stmaster)(itg.StockNo)

        Dim imageurl As String = itg.ImageURL
        Dim imageuri As New System.Uri(imageurl)
        Dim imagename As String

        ' If GetFileName throws, the name falls back to the URL path with its slashes removed.
        Try
            imagename = System.IO.Path.GetFileName(imageuri.LocalPath)
        Catch ex As Exception
            imagename = imageuri.AbsolutePath.Replace("/", "")
        End Try

        ' Prefixing the SHA1 of the full URL keeps ".../a/1.jpg" and ".../b/1.jpg" from
        ' sharing one cache file.
        Dim imagecachename As String = AppCore.Utils.SHA1string(imageurl) & "_" & imagename
        Dim imagecachepath As String = System.IO.Path.Combine(SharedData.tmpdir, imagecachename)

        SyncLock cache_locks.GetOrAdd(imagecachepath, Function(k) New Object)
        Try

            'run only if the temp cached image doesn't already exist
            'This is to prevent reimporting identical images multiple times,
            ' especially in thumbnails, which are the upsizable ext_url images
            If Not System.IO.File.Exists(imagecachepath) Then
                Dim rclient As New siWebRestClient
                rclient.DownloadToFile(imageurl, imagecachepath)
            End If

            'now we check to see if the image did indeed download to the cachepath
            'if not, we just end here
            If Not System.IO.File.Exists(imagecachepath) Then Exit Sub

            'We check if the image indeed downloaded, if it's not a placeholder
            If Not String.IsNullOrEmpty(SharedData.PlaceholderImageSHA1) Then
                Dim cachedsha1 As String = AppCore.Utils.SHA1File(imagecachepath)
                If cachedsha1 = SharedData.PlaceholderImageSHA1 Then
                    Exit Sub
                End If
            End If

            'now, we prepare the image for it's entry in the stock imaging tables
            ' if the image is already in melredor, it won't even try importing
            ' it, it just copies the docimageno to the stockimage rec
            Dim newdocimg = melredor.Common.C_Document_Image.fromFile(imagecachepath)
            ' A picture that is an image but not a bitmap is skipped; files that are not
            ' images carry on.
            If newdocimg.is_image AndAlso Not newdocimg.IsBitsImage Then
                'vector image, we cant handle this, so skip it
                Exit Sub
            End If


            Try
                newdocimg.DoDocumentOptimize(1000, 1000, 500)
            Catch ex As Exception
                'if optimizing breaks, we just go on, and reload our docimg, resetting it
                newdocimg = melredor.Common.C_Document_Image.fromFile(imagecachepath)
            End Try

            newdocimg.description = Nothing
            newdocimg.name = imagename
            ddx.BeginSave(False, False)
            ddx.Save(newdocimg) 'import and save the docimg
            ddx.EndSave(False)

            Dim newstockimage As New melredor.Stock.Stock_Image
            newstockimage.setDocimg(newdocimg) 'assign it to the stockimage record
            newstockimage.ext_url = imageurl
            stock.Images.Load(Nothing)

            stock.Images.Add(newstockimage)
            ' The new picture is ordered last; with three existing pictures it gets 4.
            newdocimg.orderer = stock.Images.Count

            ddx.BeginSave(False, False)
            ddx.Save(newdocimg) 'save the link between the docimg and the stockimage
            stock.Images.Save(ddx) 'save the link between the docimg and the stockimage
            ddx.Save(stock) 'this updates existing stockimage records
            ddx.EndSave(False)

            stock.Images.Unload() ' free up memory

            newdocimg = Nothing : stock = Nothing : newstockimage = Nothing

        Catch wex As WebException
            If wex.Status = WebExceptionStatus.Timeout Then
                Exit Sub
            ElseIf wex.Status = WebExceptionStatus.ProtocolError AndAlso DirectCast(wex.Response, HttpWebResponse).StatusCode = HttpStatusCode.NotFound Then
                Exit Sub
            ElseIf wex.Status = WebExceptionStatus.ProtocolError AndAlso DirectCast(wex.Response, HttpWebResponse).StatusCode = HttpStatusCode.InternalServerError Then
                Exit Sub
            ElseIf wex.Status = WebExceptionStatus.ProtocolError AndAlso DirectCast(wex.Response, HttpWebResponse).StatusCode = HttpStatusCode.BadGateway Then
                Exit Sub
            Else
                Throw New Exception("Downloading Image Error: " & wex.Message)
            End If

        Catch ex As System.IO.IOException
            ' A file locked by another process is re-queued and uncounted instead of being
            ' reported.
            If ex.Message.Contains("being used by another process") Then
                'can't open this file, it is in use elsewhere
                'try to save this one later
                Interlocked.Decrement(processed_count)
                SharedData.ImagesToGet.Enqueue(itg)
            Else
                'throw other errors
                Throw
            End If
        Finally
            ' Runs on every exit, including skips and re-queues, so the cache file is always
            ' removed; a failed delete is ignored.
            Try
                System.IO.File.Delete(imagecachepath)
            Catch ex As Exception

            End Try
        End Try
        End SyncLock

    End Sub


End Class

''' <summary>
''' Clears the discontinued flag on all of this supplier's stock, then sets it on the items
''' missing from the pricelist.
''' </summary>
Public Class PricelistImportWS_Discontinue
    Inherits melredor.MaintenanceBase

    Public Property SharedData As PricelistImportWSBase

    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Discontinue Items"
        End Get
    End Property

    Public Overrides Sub Run(ddx As melredor.MelreDorContext)
        ' Read before the reset, so the list holds every stock item for this supplier.
        Dim currentstocknos As List(Of Integer) = ddx.getSQLScalarValuesInteger("select stockno from stmaster where supplierno=@supplierno", New With {.supplierno = SharedData.supplierno})
        ' Resetting first makes items that return to the list active again.
        ddx.runSQL("UPDATE stmaster SET IS_DISCONTINUED=0 WHERE supplierno=@supplierno",
                   New With {.supplierno = SharedData.supplierno})

        Dim stockstodiscontinue As New List(Of Integer)
        For Each stockno In currentstocknos
            ' If stocknosOnPricelist is empty, every stock item for this supplier is
            ' discontinued.
            If SharedData.stocknosOnPricelist.Contains(stockno) Then
                'do nothing
            Else
                stockstodiscontinue.Add(stockno)
            End If
        Next

        Dim cnt As Integer = 1
        cnt = 0
        For Each stockno In stockstodiscontinue
            cnt += 1
            ReportTaskProgressNonPerc(stockstodiscontinue.Count, cnt, "")

            ddx.runSQL("UPDATE stmaster set IS_DISCONTINUED=1 WHERE stockno=@stockno",
                        New With {.stockno = stockno})
        Next

    End Sub
End Class
