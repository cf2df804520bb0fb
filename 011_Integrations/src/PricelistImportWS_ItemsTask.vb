' Imports a supplier pricelist into stock master records using several worker threads. Run loads
' tax rates, stock groups and a map of supplier codes to stock numbers, then splits the shared
' import queue into combo-master items and normal items. Each queue is drained by threads that
' ManagedExecute starts, and each thread works through its own context. ProcessItem matches each
' item to an existing stock record or creates one, then updates prices, images and supplier data;
' ItemSaver retries some unique-key conflicts. Exceptions and notices are gathered in concurrent
' queues and copied into Exceptions and Notices once both queues finish.
Imports melredor.Stock
Imports melredor.Common
Imports melredor
Imports AppCore
Imports System.Collections.Concurrent
Imports System.Threading

Public Class PricelistImportWS_ItemsTask
    Inherits melredor.MaintenanceBase


    ''' <summary>
    ''' Must be set before Run; supplies the supplier number, default group, input queue and the
    ''' output collections filled during the import.
    ''' </summary>
    Public Property SharedData As PricelistImportWSBase
    ''' <summary>
    ''' Shared by all workers; maps "cat-" group keys and attribute keys to record numbers so each
    ''' name is looked up or created once per run. Cleared at the start of Run.
    ''' </summary>
    Private cache As New ConcurrentDictionary(Of String, Integer)
    Private taxes As MelreDorBindingList(Of C_Vattable)
    Private categories As MelreDorBindingList(Of Stgroups)
    Private textInfo As System.Globalization.TextInfo = New System.Globalization.CultureInfo("en-US", False).TextInfo
    ''' <summary>
    ''' Workers only enqueue here; Run moves the contents into Exceptions and Notices after every
    ''' worker thread has ended.
    ''' </summary>
    Private con_exceptions As New ConcurrentQueue(Of Exception)
    Private con_notices As New ConcurrentQueue(Of String)
    ''' <summary>
    ''' Raised and lowered with Interlocked by workers and read without locking by ManagedExecute to
    ''' measure throughput.
    ''' </summary>
    Private processed_count As Integer = 0
    Private item_count As Integer
    ''' <summary>
    ''' Normalized supplier item code to stockno, preloaded from Stock_Supplier and extended by
    ''' ItemSaver so later rows with the same code load the saved item.
    ''' </summary>
    Private exactmatchlookup As New ConcurrentDictionary(Of String, Integer)
    Private randomness As New Random()
    ''' <summary>
    ''' Guards the shared Random and the additions to itemstopostprocess.
    ''' </summary>
    Private lock As Object = New Object()

    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Items"
        End Get
    End Property

    ''' <summary>
    ''' Starts minthreads workers running DoThis, then checks throughput about once a second and
    ''' adds a thread whenever the rate beats the best so far. For example, 50 items in 1.2 s gives
    ''' 41.7 per second, beating 0, so a second thread starts and 41.7 becomes the mark; a later 40
    ''' per second adds none. All threads drain the same queue, so extra threads share the remaining
    ''' work. Returns only after every thread it started has ended.
    ''' </summary>
    Private Sub ManagedExecute(DoThis As ThreadStart)
        'We aim to have as many threads running as possible, without hammering the database to death with lock conflicts etc.

        Dim list As New List(Of System.Threading.Thread)
        Dim minthreads As Integer = 1

        Dim sw As New Stopwatch
        sw.Start()

        For i = 1 To minthreads
            Dim bt As New Thread(DoThis)
            bt.IsBackground = True
            bt.Start()
            list.Add(bt)
        Next

        Dim lastTime As Double = sw.Elapsed.TotalSeconds
        Dim lastCount As Integer = processed_count
        Dim lastBest As Double = 0
        Dim finished As Boolean = False

        While Not finished
            Dim thisTime As Double = sw.Elapsed.TotalSeconds - lastTime
            ' Rates are measured only over windows longer than one second, so a short interval
            ' cannot produce a misleading spike.
            If thisTime > 1 Then
                Dim thisCount As Integer = processed_count - lastCount

                Dim pps As Double = thisCount / thisTime 'per second

                If pps > lastBest Then
                    Dim bt As New Thread(DoThis)
                    bt.IsBackground = True
                    bt.Start()
                    list.Add(bt)
                    lastBest = pps
                End If

                lastTime = sw.Elapsed.TotalSeconds
                lastCount = processed_count
            End If

            ' Assumes done, then clears the flag if any started thread is still alive.
            finished = True

            For Each worker As Thread In list
                If worker.IsAlive Then finished = False
            Next

            If Not finished Then Thread.Sleep(100)
        End While
    End Sub

    Public Overrides Sub Run(locddx As MelreDorContext)
        'The locddx should ALWAYS be the global software ddx object
        'Any custom threads below should use newMelreDorContext(ddx) to create their own unique context
        cache.Clear()
        ReportProgress(0, "Pre")
        taxes = C_Vattable.All(locddx)
        categories = locddx.All(Of Stgroups)()

        ReportProgress(0, "Building Exact Match Lookup")
        exactmatchlookup.Clear()

        ' Duplicate normalized codes keep the stockno of the last row read.
        Dim matchtable = locddx.getSQLvalues("SELECT supplier_stcode,stockno FROM Stock_Supplier WHERE supplierno = @supplierno", New With {.supplierno = SharedData.supplierno})
        For Each sl_row As Dictionary(Of String, Object) In matchtable
            exactmatchlookup(Norm(CStr(sl_row("supplier_stcode")))) = CInt(sl_row("stockno"))
        Next


        ReportProgress(0, "Run")
        Dim todo As New List(Of Task)

        processed_count = 0
        ' Taken before the split, so progress percentages cover masters and normal items together.
        item_count = SharedData.ItemsToImport.Count

        Dim row As PricelistItem = Nothing

        ' Masters go to their own queue so they exist before the items that name them through
        ' ComboMasterCode.
        While SharedData.ItemsToImport.TryDequeue(row)
            If row.IsComboMaster Then
                TodoMasterItems.Enqueue(row)
            Else
                TodoNormalItems.Enqueue(row)
            End If
        End While


        Dim SimultaneousSavers As Integer = 4
        SimultaneousSavers = System.Environment.ProcessorCount * 2

        ' ManagedExecute blocks until its threads end, so every master item is processed before
        ' any normal item starts; processed_count carries on across both calls.
        ManagedExecute(Sub()
                           Dim eList = ImportAQueue(locddx, TodoMasterItems)
                           For Each e In eList
                               con_exceptions.Enqueue(e)
                           Next
                       End Sub)

        ManagedExecute(Sub()
                           Dim eList = ImportAQueue(locddx, TodoNormalItems)
                           For Each e In eList
                               con_exceptions.Enqueue(e)
                           Next
                       End Sub)

        Dim ex As Exception = Nothing

        While Me.con_exceptions.TryDequeue(ex)
            Exceptions.Add(ex)
        End While

        Dim nstr As String = Nothing

        While Me.con_notices.TryDequeue(nstr)
            Notices.Add(nstr)
        End While

        ReportProgress(99, "Maintenance")
        ' Group maintenance runs once, after all items have been saved.
        Stgroups.Maintenance(locddx)

        ReportProgress(100, "DONE")
    End Sub

    Private TodoMasterItems As New ConcurrentQueue(Of PricelistItem)
    Private TodoNormalItems As New ConcurrentQueue(Of PricelistItem)

    ''' <summary>
    ''' Gives the worker its own context, then takes items until the queue is empty, saving each
    ''' inside BeginSave/EndSave. Deadlocks and U_STOCK_SUPPLIER conflicts roll back, undo the
    ''' counter step and put the item back on the same queue for this or another thread to retry.
    ''' Any other error rolls back, is recorded and drops the item.
    ''' </summary>
    Private Function ImportAQueue(ddx As MelreDorContext, q As ConcurrentQueue(Of PricelistItem)) As List(Of Exception)
        ddx = newMelreDorContext(ddx)

        Dim row As PricelistItem = Nothing
        Dim errors As New List(Of Exception)

        While q.TryDequeue(row)
            Try
                Interlocked.Increment(processed_count)
                ' For example, item 37 of 200 gives 18.5.
                Dim perc As Double = Math.Round((processed_count / item_count) * 100, 2)
                ReportProgress(CInt(perc), String.Format("{3}:{0} of {1} ({2:n2}%)", processed_count, item_count, perc, TaskName))

                ddx.BeginSave()
                ProcessItem(ddx, row)
                ddx.EndSave()

            Catch ex As DatabaseDeadlockException
                ddx.RollbackTransaction()
                Interlocked.Decrement(processed_count)
                q.Enqueue(row)

            Catch ex As DatabaseConstraintException
                ddx.RollbackTransaction()
                If ex.ConstraintName = "U_STOCK_SUPPLIER" Then
                    Interlocked.Decrement(processed_count)
                    q.Enqueue(row)
                Else
                    Utils.PreserveStackTrace(ex)
                    errors.Add(ex)
                End If

            Catch ex As Exception
                ddx.RollbackTransaction()
                Utils.PreserveStackTrace(ex)
                errors.Add(ex)
            End Try

            ' Checked after each item; items still queued are left unprocessed and the errors so
            ' far are returned.
            If CancellationRequested Then Return errors
        End While

        Return errors
    End Function

    ''' <summary>
    ''' Null becomes empty, then the text is lowercased and trimmed, so " ABC-1 " and "abc-1" match.
    ''' </summary>
    Private Function Norm(s As String) As String
        If s Is Nothing Then s = ""
        Return s.ToLowerInvariant.Trim()
    End Function

    ''' <summary>
    ''' Saves the item and its units, then records the product code in exactmatchlookup. On a
    ''' barcode or stock-code clash it prefixes six characters of an MD5 string built from a random
    ''' number and calls itself again, adding a further prefix each time a clash repeats.
    ''' Supplier-code clashes add a notice and return False so ProcessItem stops for that item.
    ''' Other constraint errors are rethrown to ImportAQueue, which requeues U_STOCK_SUPPLIER
    ''' clashes.
    ''' </summary>
    Private Function ItemSaver(ByRef ddx As MelreDorContext, ByRef st As Stmaster, ByRef item As PricelistItem) As Boolean
        Try
            ddx.Save(st)
            st.Units.Save(ddx)
            exactmatchlookup(Norm(item.ProductCode)) = st.stockno
            Return True

        Catch ex As DatabaseConstraintException
            Select Case ex.ConstraintName
                Case "C_BARCODE_STMASTER", "U_BARCODE_STMASTER"
                    Dim r As String
                    ' Random is not thread-safe, so every worker draws from it under the shared
                    ' lock.
                    SyncLock lock
                        r = randomness.Next()
                    End SyncLock
                    r = Utils.MD5string(r)
                    r = r.Substring(0, 6)
                    st.barcode = r & st.barcode.Replace(" ", "")
                    Return ItemSaver(ddx, st, item)
                Case "U_SUPCODE_STMASTER"
                    con_notices.Enqueue($"Duplicate Supplier Code '{st.supplierstno}' - Likely existing item with different supplier")
                    Return False
                Case "CC_STOCK_SUPPLIER_SCODE"
                    con_notices.Enqueue($"Supplier has multiple entries for same Supplier Item Code '{st.supplierstno}'")
                    Return False
                Case "U_STCODE_STMASTER"
                    Dim r As String
                    SyncLock lock
                        r = randomness.Next()
                    End SyncLock
                    r = Utils.MD5string(r)
                    r = r.Substring(0, 6)
                    st.stcode = r & st.stcode.Replace(" ", "")
                    Return ItemSaver(ddx, st, item)
                Case Else
                    Throw
            End Select
        End Try
    End Function

    Private Sub ProcessItem(ddx As MelreDorContext, item As PricelistItem)
        item.ProductName = Net.WebUtility.HtmlDecode(item.ProductName)
        item.Description = Net.WebUtility.HtmlDecode(item.Description)
        item.Memo = Net.WebUtility.HtmlDecode(item.Memo)

        ' Items without a product code are skipped after HTML decoding.
        If String.IsNullOrWhiteSpace(item.ProductCode) Then Return

        ' Features are appended to the memo as an HTML table with one row per key and value.
        If item.Features.Count > 0 Then
            Dim sb As New Text.StringBuilder
            sb.AppendLine("<table>")
            For Each kv In item.Features
                sb.AppendLine("<tr>")
                sb.AppendFormat("<td>{0}</td><td>{1}</td>", kv.Key, kv.Value)
                sb.AppendLine()
                sb.AppendLine("</tr>")
            Next
            sb.AppendLine("</table>")
            item.Memo = String.Format("{0} {1}", item.Memo, sb.ToString)
        End If

        Dim st As Stmaster = Nothing

        ' If the mapped stockno no longer loads, the item goes back to the shared ItemsToImport
        ' queue, not to this worker's queue, and processing stops.
        If exactmatchlookup.ContainsKey(Norm(item.ProductCode)) Then
            Try
                st = ddx.Load(Of Stmaster)(exactmatchlookup(Norm(item.ProductCode)))
            Catch ex As DatabaseNotFoundException
                SharedData.ItemsToImport.Enqueue(item)
                Return
            End Try
        End If

        If st Is Nothing Then
            st = Stmaster.findforimport(ddx, item.ProductCode, SharedData.supplierno, Nothing)
        End If

        ' A match from the expanded search is used but flagged in a notice for manual checking.
        If st Is Nothing Then
            st = Stmaster.findforimportExpanded(ddx, item.ProductCode, SharedData.supplierno, Nothing)
            If st IsNot Nothing Then
                con_notices.Enqueue($"To Check: {item.ProductCode} matched to item using supplier stcode to barcode/stcode check if match is correct")
            End If
        End If

        ' Creation, attributes and combination links apply only to items with no existing match;
        ' the steps after this block run for both new and matched items.
        If st Is Nothing Then
            st = New Stmaster()
            st.__batchmode = True
            st.Init(ddx)
            st.stcode = item.ProductCode
            st.barcode = Utils.coalesceEmpty(item.Barcode, st.stcode)
            st.description1 = item.ProductName
            st.description2 = item.Description
            st.memo = item.Memo
            st.model = Utils.coalesceEmpty(item.Model, item.ProductCode)
            st.brand_name = item.BrandName
            st.product_url = item.ProductPageURL

            If item.Category.Count = 0 Then
                st.groupno = SharedData.stgroupno
            Else
                ' For example, Category {"PC","Laptops"} becomes "PC>Laptops", with cache key
                ' "cat-PC>Laptops".
                Dim StockGroup As String = Join(item.Category.ToArray, ">")
                StockGroup = Net.WebUtility.HtmlDecode(StockGroup)
                StockGroup = StockGroup.Trim()
                Dim cachekey As String = $"cat-{StockGroup}"
                If cache.ContainsKey(cachekey) Then
                    st.groupno = cache(cachekey)
                Else
                    Dim sg As Stgroups
                    ' Only one worker at a time looks up or creates a group, using a separate
                    ' context; the cache check outside the lock lets two workers reach this point
                    ' for the same key.
                    SyncLock SharedData
                        Dim locddx As MelreDorContext = newMelreDorContext(ddx)
                        sg = Stgroups.forNameDelim(locddx, StockGroup, ">"c, SharedData.stgroupno)
                        cache(cachekey) = sg.groupno
                    End SyncLock
                    st.groupno = sg.groupno
                End If
            End If

            st.supplierno = SharedData.supplierno
            st.supplierstno = item.ProductCode
            st.pricing_method = "NS"

            st.webshop_virtualitem = item.IsComboMaster

            ' Items priced from RRP leave group pricing, because the main unit gets a fixed price
            ' further down.
            If SharedData.UseRRP And item.RecommendedRetailPrice > 0 Then
                st.use_group_pricing = False
            End If

            ' False means a supplier-code conflict has already been noted, so nothing more is
            ' done.
            If Not ItemSaver(ddx, st, item) Then Return

            If item.Attributes.Count > 0 Then
                For Each AttribName As String In item.Attributes.Keys
                    If String.IsNullOrEmpty(item.Attributes(AttribName)) Then Continue For
                    Dim a As Stock_Attribute
                    Dim cachekey As String = Utils.cachekeybuild("attribute", AttribName)
                    If cache.ContainsKey(cachekey) Then
                        a = ddx.Load(Of Stock_Attribute)(cache(cachekey))
                    Else
                        SyncLock SharedData
                            Dim locddx As MelreDorContext = newMelreDorContext(ddx)
                            a = Stock_Attribute.forName(locddx, AttribName)
                            cache(cachekey) = a.stock_attribute_no
                        End SyncLock
                    End If

                    Dim v As Stock_Attribute_Value
                    ' The key joins the attribute number and the value text, so equal texts under
                    ' different attributes stay apart.
                    cachekey = Utils.cachekeybuild("attribute-value", a.stock_attribute_no & ":" & item.Attributes(AttribName))
                    If cache.ContainsKey(cachekey) Then
                        v = ddx.Load(Of Stock_Attribute_Value)(cache(cachekey))
                    Else
                        SyncLock SharedData
                            Dim locddx As MelreDorContext = newMelreDorContext(ddx)
                            v = a.getValue(locddx, item.Attributes(AttribName))
                            cache(cachekey) = v.stock_attribute_value_no
                        End SyncLock
                    End If

                    Dim new_atlink As New Stock_Attribute_Link()
                    new_atlink._ddx = ddx
                    new_atlink.setStock_Attribute_(a)
                    new_atlink.setStock_Attribute_Value_(v)
                    new_atlink.setStock(st)
                    ddx.Save(new_atlink)

                    ' Kept on the item so the combination step below can copy each attribute and
                    ' value pair.
                    st.AttributeLinks.Add(new_atlink)
                Next
            End If

            ' The master is flagged as a virtual webshop item if needed, then linked to this item,
            ' and this item's attributes are copied onto the link.
            If Not String.IsNullOrEmpty(item.ComboMasterCode) Then
                Dim stm As Stmaster = Stmaster.findByStCode(ddx, item.ComboMasterCode)
                If stm IsNot Nothing Then
                    If stm.webshop_virtualitem = False Then
                        stm.webshop_virtualitem = True
                        ddx.Save(stm)
                    End If

                    Dim sc As New Stock_Combination
                    sc.Init()
                    sc.setLinkedstock(st)
                    sc.setMasterstock(stm)
                    ddx.Save(sc)

                    If st.AttributeLinks.Count > 0 Then
                        For Each sal As Stock_Attribute_Link In st.AttributeLinks

                            Dim sca As New Stock_Combination_Attribute

                            sca.setStock_Attribute_(sal.Stock_Attribute_)
                            sca.setStock_Attribute_Value_(sal.Stock_Attribute_Value_)
                            sca.setStockcombination(sc)

                            ddx.Save(sca)
                        Next
                    End If

                Else
                    con_notices.Enqueue($"Master Item {item.ComboMasterCode} not found")
                End If
            End If

        End If

        ' Attaches the tax and group objects from the lists loaded in Run whose numbers match the
        ' item's.
        For Each t As C_Vattable In taxes
            If st.vatnosales = t.vatno Then st.setVatsales(t)
        Next

        For Each pcg As Stgroups In categories
            If st.groupno = pcg.groupno Then st.setGroup(pcg)
        Next

        ' Dimensions are always overwritten from the pricelist, while URL and brand only fill
        ' blanks.
        st.mass_kg = item.mass_kg
        st.width_ = item.width_
        st.height_ = item.height_
        st.length_ = item.length_

        If String.IsNullOrEmpty(st.product_url) AndAlso Not String.IsNullOrEmpty(item.ProductPageURL) Then st.product_url = item.ProductPageURL
        If String.IsNullOrEmpty(st.brand_name) AndAlso Not String.IsNullOrEmpty(item.BrandName) Then st.brand_name = item.BrandName

        ' A matched item may still use group pricing, so it is switched off and saved before the
        ' fixed inclusive RRP is written to the main unit.
        If SharedData.UseRRP And item.RecommendedRetailPrice > 0 Then
            If st.use_group_pricing = True Then
                st.use_group_pricing = False
                ddx.Save(st)
            End If

            st.Main_Unit.inc_or_exc = "I"
            st.Main_Unit.pricetype = "F"
            st.Main_Unit.pr10_inc = item.RecommendedRetailPrice
            st.Main_Unit.pr1_inc = item.RecommendedRetailPrice
            st.Main_Unit.SpreadPrices()
            ddx.Save(st.Main_Unit)
        End If

        SharedData.stocknosOnPricelist.Add(st.stockno)

        ' Queues an image for download only if no Stock_Image already has this stockno and URL.
        For Each ImageURL As String In item.imageURLs
            If String.IsNullOrEmpty(ImageURL) Then Continue For
            Dim qImages As New MelreDorQuery(Of Stock_Image)(ddx)
            qImages.AddWhere("STOCKNO", st.stockno)
            qImages.AddWhere("EXT_URL", ImageURL)
            qImages.Run()
            If qImages.List.Count = 0 Then
                Dim pi As New PricelistImage
                pi.StockNo = st.stockno
                pi.ImageURL = ImageURL
                SharedData.ImagesToGet.Enqueue(pi)
            End If
        Next

        If Not String.IsNullOrEmpty(item.ComboMasterCode) Then
            Dim stm As Stmaster = Stmaster.findByStCode(ddx, item.ComboMasterCode)
            If stm IsNot Nothing Then
                ' itemstopostprocess is shared by all workers, so additions are made under the
                ' lock.
                SyncLock lock
                    SharedData.itemstopostprocess.Add(stm.stockno)
                End SyncLock
            End If
        End If


        ' Read before setSupplierList so the comparison below uses the previous supplier values.
        Dim ss As Stock_Supplier = Stock_Supplier.ForStockSupplier(ddx, st.stockno, SharedData.supplierno)

        ddx.Save(st)

        Stock_Supplier.setSupplierList(ddx, st.stockno, SharedData.supplierno, Left(item.ProductCode, 50), item.ListPrice, Date.Today, item.HasStock, item.StockQty, item.RecommendedRetailPrice, item.WarrantyInMonths)

        ' Because AndAlso binds tighter than OrElse, prices are recalculated when no supplier
        ' record existed, when list price, stock quantity or stock flag changed, or when this
        ' supplier is the item's own and its supplier_has_stock differs. The item is reloaded
        ' first so the update starts from saved data.
        If ss Is Nothing OrElse (ss.list_price <> item.ListPrice Or ss.stock_onhand <> item.StockQty Or ss.has_stock <> item.HasStock) OrElse (st.supplierno = SharedData.supplierno) AndAlso (st.supplier_has_stock = item.HasStock) = False Then
            st = ddx.Load(Of Stmaster)(st.stockno)
            st.UpdateAllPrices(True)
        End If

        ddx.Save(st)

    End Sub

End Class
