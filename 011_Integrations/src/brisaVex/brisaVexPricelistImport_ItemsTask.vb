' Imports pricelist rows from a shared queue into stock items, using several worker tasks that
' drain the same queue. Run resolves the remote-ID lookup, starts the workers on ImportItems and
' waits for all of them. It then copies their queued exceptions and notices into the task's lists
' and, unless cancelled, handles the supplier's items that no worker touched. ImportItems runs
' ProcessItem for each row in its own transaction and puts deadlocked rows back on the queue.
' ProcessItem matches or creates the item, applies the configured overrides, resolves unique-key
' conflicts, and updates supplier pricing, the main unit price and the image queue.
Imports System.Globalization
Imports System.Collections.Concurrent
Imports System.Threading
Imports melredor
Imports melredor.Stock

Namespace brisaVex
Public Class brisaVexPricelistImport_ItemsTask
	Inherits MaintenanceBase

	''' <summary>
	''' Supplies the supplier, the item and image queues, the pricelist date and the image flag, so
	''' it must be set before Run.
	''' </summary>
	Public Property SharedData As brisaVexPricelistImport
	Private textInfo As TextInfo = New CultureInfo("en-US", False).TextInfo
	''' <summary>
	''' Workers add to this queue from several threads, and Run moves its contents into Exceptions
	''' only after every worker has finished.
	''' </summary>
	Private con_exceptions As ConcurrentQueue(Of Exception) = New ConcurrentQueue(Of Exception)()
	''' <summary>
	''' Filled by ProcessItem when a conflict is skipped, and moved into Notices by Run after the
	''' workers finish.
	''' </summary>
	Private con_notices As ConcurrentQueue(Of String) = New ConcurrentQueue(Of String)()
	''' <summary>
	''' Increased with Interlocked by the workers for progress reporting. A deadlocked row is
	''' counted again each time it is retried, so the count can pass item_count.
	''' </summary>
	Private processed_count As Integer = 0
	Private item_count As Integer
	Private randomness As Random = New Random()
	Private lock = New Object()
	Private lookup As App.Core_Brisavex_SubscribeLookup
	''' <summary>
	''' Stock numbers matched or created during this run. A row skipped because of updateOnly or a
	''' failed create is not added, so its item can end up on the discontinued list.
	''' </summary>
	Private stocknosOnPricelist As ConcurrentBag(Of Integer)
	''' <summary>
	''' Shared by all workers and keyed by cachekeybuild, it maps status names and category paths to
	''' their numbers so that repeated values skip the lookup.
	''' </summary>
	Private cache As ConcurrentDictionary(Of String, Integer) = New ConcurrentDictionary(Of String, Integer)()

	Public Overrides ReadOnly Property TaskName As String
		Get
			Return "Items"
		End Get
	End Property

	Public Overrides Sub Run(locddx As MelreDorContext)
		' Cleared first so that status and group numbers from an earlier run are not reused.
		cache.Clear()

		ReportProgress(0, "Pre")

		Dim pricelistitemtype = App.Core_Brisavex_Entitytype.BrisaVexPricelistItem(locddx)
		lookup = App.Core_Brisavex_Subscribe.forEntity(locddx, pricelistitemtype, SharedData.supplier.creditorno)
		lookup.CleanupLocalDeleted(Of Stmaster)(locddx)

		stocknosOnPricelist = New ConcurrentBag(Of Integer)()

		ReportProgress(0, "Run")

		Dim mm_procs As List(Of Task) = New List(Of Task)()
		processed_count = 0

		item_count = SharedData.ItemsToImport.Count

		' Uses one worker per processor minus one, with at least one. For example, 8 cores give 7
		' workers and 1 core gives 1.
		Dim processor_count = Math.Max(Environment.ProcessorCount - 1, 1)
		For i = 1 To processor_count
			' Each worker keeps dequeuing until the shared queue is empty or cancellation is
			' requested. Its own exception list is then pushed onto the concurrent queue.
			Dim newTask = Task.Factory.StartNew(Sub()
				Dim ex As List(Of Exception) = ImportItems(locddx)
				For Each e In ex
					con_exceptions.Enqueue(e)
				Next
			End Sub)
			mm_procs.Add(newTask)
		Next
		' Every worker must finish before the queues are drained and before stocknosOnPricelist is
		' read below.
		For Each runningTask In mm_procs
			runningTask.Wait()
		Next

		Dim ex0 As Exception = Nothing
		While con_exceptions.TryDequeue(ex0)
			Exceptions.Add(ex0)
		End While
		Dim msg0 As String = Nothing
		While con_notices.TryDequeue(msg0)
			Notices.Add(msg0)
		End While

		' Cancelling skips group maintenance and discontinued handling, but the errors and notices
		' already collected are kept.
		If CancellationRequested Then
			Return
		End If

		ReportProgress(99, "Maintenance")

		Stgroups.Maintenance(locddx)

		Dim delete_discontinued As Boolean
		Dim mark_discontinued As Boolean

		With locddx
			mark_discontinued = .Config.getConfigBool("brisavex.subscribe.pricelist.mark_missing_as_discontinued", True)
			delete_discontinued = .Config.getConfigBool("brisavex.subscribe.pricelist.delete_notransaction_discontinued_items", True)

			ReportProgress(99, "Detect Discontinued")

			' Any supplier item that no row touched goes on the discontinued list. For example,
			' with supplier items 10, 12 and 15 and pricelist items 10 and 15, the list is {12}.
			Dim locsupplieritems = .getSQLScalarValuesInteger("select stockno from stmaster where supplierno=@supplierno", New With {.supplierno = SharedData.supplier.creditorno})
			Dim mark_discontinuedList = New List(Of Integer)()

			Dim itemshash = New HashSet(Of Integer)(stocknosOnPricelist)
			For Each i As Integer In locsupplieritems
				If itemshash.Contains(i) Then Continue For
				mark_discontinuedList.Add(i)
			Next

			Dim count = 1
			If mark_discontinued Then
				ReportProgress(99, "Mark Discontinued")

				.BeginSave()

				' First clears the flag on all of the supplier's items and then sets it on the
				' missing ones, inside one save. The 'is distinct from' test skips rows that
				' already hold the value and also matches NULL.
				.runSQL("UPDATE stmaster set IS_DISCONTINUED=0 WHERE supplierno=@supplierno AND IS_DISCONTINUED is distinct from 0",
							  New With {.supplierno = SharedData.supplier.creditorno})

				count = 1
				For Each i In mark_discontinuedList
					.runSQL("UPDATE stmaster set IS_DISCONTINUED=1 WHERE stockno=@stockno AND IS_DISCONTINUED is distinct from 1",
								  New With {.stockno = i})
					ReportProgress(99, String.Format("Mark Discontinued {0} of {1}", count, mark_discontinuedList.Count))
					count += 1
				Next

				.EndSave()
			End If

			' Runs even when marking is off, because the discontinued list is always built. An
			' item is a delete candidate only if none of the four detail tables has a row for its
			' stock number.
			If delete_discontinued Then
				ReportProgress(99, "Detect Discontinued With No Transactions")
				Dim hasNoTransaction As List(Of Integer) = New List(Of Integer)()

				.BeginSave(True)

				For Each i In mark_discontinuedList
					If .Exists("STDETAIL", "STOCKNO", i) Then Continue For
					If .Exists("QUOTEDETAIL", "STOCKNO", i) Then Continue For
					If .Exists("qu_sales_order_detail", "STOCKNO", i) Then Continue For
					If .Exists("ST_ORDER_DETAIL", "STOCKNO", i) Then Continue For
					hasNoTransaction.Add(i)
				Next

				.EndSave(True)

				count = 1
				For Each i In hasNoTransaction
					' Each delete gets its own transaction, so one failure does not undo the
					' others. A foreign-key violation is rolled back silently, while any other
					' error is recorded.
					Try
						.BeginSave(True)
						.runSQL("delete from stmaster WHERE stockno=@stockno",
									  New With {.stockno = i})
						.EndSave(True)
					Catch ex As DatabaseForeignKeyException
						.RollbackTransaction()
					Catch ex As Exception
						.RollbackTransaction()
						Notices.Add(ex.Message)
						Exceptions.Add(ex)
					End Try
					ReportProgress(99, String.Format("Delete Discontinued {0} of {1}", count, hasNoTransaction.Count))
					count += 1
				Next
			End If
		End With

		ReportProgress(100, "DONE")
	End Sub


	Private Function ImportItems(ddx As MelreDorContext) As List(Of Exception)
		' Each worker replaces the parameter with a context made from it, so the workers run their
		' own transactions.
		ddx = Main.newMelreDorContext(ddx)
		Dim row As Pricelist_Payload.Item = Nothing
		Dim exceptions As New List(Of Exception)

		Do While SharedData.ItemsToImport.TryDequeue(row)
			Try
				Interlocked.Increment(processed_count)
				' Gives a percentage with two decimals. For example, 50 of 200 rows gives 25.00.
				Dim nextrow = Math.Round(CDbl(processed_count) / CDbl(item_count) * 100, 2)
				ReportProgress(CInt(nextrow), String.Format("{3}:{0} of {1} ({2:n2}%)", processed_count, item_count, nextrow, TaskName))

				' Each row is one transaction, which ProcessItem may roll back and restart before
				' EndSave closes it.
				ddx.BeginSave(False, True)
				ProcessItem(ddx, row)
				ddx.EndSave()
			Catch ex As DatabaseDeadlockException
				ddx.RollbackTransaction()
				SharedData.ItemsToImport.Enqueue(row)
			Catch ex As Exception
				ddx.RollbackTransaction()

				AppCore.Utils.PreserveStackTrace(ex)
				exceptions.Add(ex)
			End Try
			' Cancellation is checked after each row, so the current row always completes or rolls
			' back first.
			If CancellationRequested Then
				Return exceptions
			End If
		Loop

		Return exceptions
	End Function

	Private Sub ProcessItem(ddx As MelreDorContext, row As Pricelist_Payload.Item)
		Dim v = SharedData.supplier
		' A root group of 0 is treated as having no root group.
		Dim rootstgroupno As Integer? = ddx.Config.getConfigInt("brisavex.subscribe.pricelist.rootstgroupno")
		If rootstgroupno = 0 Then rootstgroupno = Nothing
		Dim overrideStatus = ddx.Config.getConfigBool("brisavex.subscribe.pricelist.override_status", True)
		Dim replaceDescriptions = ddx.Config.getConfigBool("brisavex.subscribe.pricelist.replace_descriptions", True)
		Dim replaceStgroup = ddx.Config.getConfigBool("brisavex.subscribe.pricelist.replace_stgroup", True)
		Dim markDiscontinued As Boolean = ddx.Config.getConfigBool("brisavex.subscribe.pricelist.mark_missing_as_discontinued", True)
		Dim deleteDiscontinued As Boolean = ddx.Config.getConfigBool("brisavex.subscribe.pricelist.delete_notransaction_discontinued_items", True)
		Dim replacePrimarySupplierListPrice As Boolean = ddx.Config.getConfigBool("brisavex.subscribe.pricelist.replace_primarysupplier_listprice", True)
		Dim updateOnly As Boolean = ddx.Config.getConfigBool("brisavex.subscribe.pricelist.update_only", True)
		Dim vat_registered As Boolean = ddx.Config.getConfigBool("tax.vat.registered", True)
		Dim useRRP As Boolean = ddx.Config.getConfigBool("brisavex.subscribe.pricelist.use_RRP", True)

		Dim item As Stmaster = Nothing

		' item is found through brisavex subscribe local_id look
		Dim sub0 As App.Core_Brisavex_Subscribe = lookup.ByRemoteID(ddx, CStr(row.stockno))
		' Matching order is the remote-ID map, then the code for this supplier, then the code
		' alone. If the mapped local record no longer loads, the row counts as unmatched.
		If sub0 IsNot Nothing Then
			Try
				item = ddx.Load(Of Stmaster)(sub0.local_id)
			Catch ex As DatabaseNotFoundException
				item = Nothing
			End Try
		End If

		' Find by itemcode for primary supplier
		If item Is Nothing Then
			item = Stmaster.findBySupplierStCode(ddx, row.code, v.creditorno)
		End If

		' find by itemcode only
		If item Is Nothing Then
			item = Stmaster.findByStCode(ddx, row.code)
		End If

		' A matched item gets its code and barcode overwritten and becomes active again.
		' supplierstno is changed only when this supplier is the item's primary supplier.
		If item IsNot Nothing Then
			item.stcode = row.code
			item.barcode = row.barcode
			If item.supplierno = v.creditorno Then item.supplierstno = row.code

			item.is_discontinued = False
		End If

		' Create new item if stockno not found on Brisavex already (itemcode or remote id)
		If item Is Nothing Then
			' With updateOnly on, unmatched rows are dropped before anything is written.
			If updateOnly Then
				Return
			End If
			item = New Stmaster()
			item.__batchmode = True
			item.Init(ddx)
			item.stcode = row.code
			item.barcode = row.barcode
			item.description1 = row.name
			item.description2 = row.description_short
			item.memo = row.description_long
			item.setGroup(Stgroups.forNameDelim(ddx, row.category, ">"c, rootstgroupno))
			item.setSupplier(v)
			item.supplierstno = row.code
			item.brand_name = row.brand_name
			If Not String.IsNullOrEmpty(row.custom_list1) Then item.setCustom_List1(Stmaster_Custom_List1.forName(ddx, row.custom_list1))
			If Not String.IsNullOrEmpty(row.custom_list2) Then item.setCustom_List2(Stmaster_Custom_List2.forName(ddx, row.custom_list2))
			If Not String.IsNullOrEmpty(row.custom_list3) Then item.setCustom_List3(Stmaster_Custom_List3.forName(ddx, row.custom_list3))
			If Not String.IsNullOrEmpty(row.custom_list4) Then item.setCustom_List4(Stmaster_Custom_List4.forName(ddx, row.custom_list4))

			'create
			If Not item.isValid Then
				Throw New InvalidBizException(item.Error)
			End If
			Try
				ddx.Save(item)
			Catch ex As DatabaseConstraintException
				ddx.RollbackTransaction()
				con_notices.Enqueue(String.Format("New Item Create: item code '{0}' barcode '{1}' conflicts with existing item. {2}", row.code, row.barcode, ex.Message))
				ddx.BeginSave()
				Exit Sub
			End Try
			If Not item.isValidExtended Then
				ddx.RollbackTransaction()
				Throw New InvalidBizException(item.Error)
			End If
		End If

		stocknosOnPricelist.Add(item.stockno)

		' set item stuff
		If overrideStatus AndAlso Not String.IsNullOrEmpty(row.status) Then
			' On a cache hit only statusno is assigned. On a miss the status is looked up by name,
			' cached, and applied through setStatus.
			Dim cachekey = AppCore.Utils.cachekeybuild("stockstatusno", row.status)
			If cache.ContainsKey(cachekey) Then
				item.statusno = cache.Item(cachekey)
			Else
				Dim stockstatus = Stock_Status.forName(ddx, row.status)
				cache(cachekey) = stockstatus.stockstatusno
				item.setStatus(stockstatus)
			End If
		End If

		If replaceDescriptions Then
			item.description1 = row.name
			item.description2 = row.description_short
			item.memo = row.description_long
		End If

		' Custom lists are reapplied when either description replacement or status override is on.
		' Empty values leave the current list entry as it is.
		If replaceDescriptions Or overrideStatus Then
			If Not String.IsNullOrEmpty(row.custom_list1) Then item.setCustom_List1(Stmaster_Custom_List1.forName(ddx, row.custom_list1))
			If Not String.IsNullOrEmpty(row.custom_list2) Then item.setCustom_List2(Stmaster_Custom_List2.forName(ddx, row.custom_list2))
			If Not String.IsNullOrEmpty(row.custom_list3) Then item.setCustom_List3(Stmaster_Custom_List3.forName(ddx, row.custom_list3))
			If Not String.IsNullOrEmpty(row.custom_list4) Then item.setCustom_List4(Stmaster_Custom_List4.forName(ddx, row.custom_list4))
		End If


		If replaceStgroup Then
			Dim cachekey = AppCore.Utils.cachekeybuild("groupno", row.category, rootstgroupno)
			If cache.ContainsKey(cachekey) Then
				item.groupno = cache.Item(cachekey)
			Else
				Dim group = Stgroups.forNameDelim(ddx, row.category, ">"c, rootstgroupno)
				cache(cachekey) = group.groupno
				item.setGroup(group)
			End If

		End If

		' Saves only when an override flag is on and the item really changed. The savepoint lets a
		' failed save roll back without losing the rest of the row's transaction.
		If (overrideStatus Or replaceDescriptions Or replaceStgroup) And ddx.HasChanged(item) Then
			Try
				ddx.Savepoint("override")
				ddx.Save(item)
			Catch ex As DatabaseConstraintException
				ddx.SavepointRollback("override")
				Try
					ddx.Savepoint("del")
					' On a barcode or code conflict, the other record is deleted first and the
					' save is retried. If that fails, the other record's value is renamed instead,
					' for example code ABC on stockno 42 becomes DUP:42-ABC. If that fails too, a
					' notice is logged and the row stops. Deadlocks are rethrown so ImportItems
					' requeues the row.
					If ex.ConstraintName = "U_BARCODE_STMASTER" Then
						ddx.runSQL("DELETE FROM stmaster where barcode=@barcode", New With {.barcode = item.barcode})
					ElseIf ex.ConstraintName = "U_STCODE_STMASTER" Then
						ddx.runSQL("DELETE FROM stmaster where stcode=@stcode", New With {.stcode = item.stcode})
					End If
					ddx.Save(item)
				Catch ex2 As DatabaseDeadlockException
					Throw
				Catch ex2 As Exception
					ddx.SavepointRollback("del")
					If ex.ConstraintName = "U_STCODE_STMASTER" Then
						Try
							ddx.runSQL("update stmaster set stcode='DUP:'||stockno||'-'||stcode where stcode=@stcode", New With {.stcode = item.stcode})
							ddx.runSQL("update STOCK_SUPPLIER set SUPPLIER_STCODE='DUP:'||stockno||'-'||SUPPLIER_STCODE where SUPPLIER_STCODE=@stcode AND SUPPLIERNO=@SUPPLIERNO", New With {.stcode = item.stcode, .SUPPLIERNO = v.creditorno})
							ddx.Save(item)
						Catch ex3 As DatabaseDeadlockException
							Throw
						Catch ex3 As Exception
							con_notices.Enqueue(String.Format("Item Update: {0} conflicts with existing item on itemcode. {1}", row.code, ex3.Message))
							Exit Sub
						End Try
					ElseIf ex.ConstraintName = "U_BARCODE_STMASTER" Then
						Try
							ddx.runSQL("update stmaster set barcode='DUP:'||stockno||'-'||barcode where barcode=@barcode", New With {.barcode = item.barcode})
							ddx.Save(item)
						Catch ex3 As DatabaseDeadlockException
							Throw
						Catch ex3 As Exception
							con_notices.Enqueue(String.Format("Item Update: {0} conflicts with existing item on barcode. {1}", row.barcode, ex3.Message))
							Exit Sub
						End Try
					Else
						con_notices.Enqueue(String.Format("Item Update: {0} conflicts with existing item. {1}", row.code, ex.Message))
						Exit Sub
					End If
				End Try
			End Try
		End If

		' The remote-to-local mapping is written only once per remote stock number and never for
		' remote number 0.
		If Not lookup.RemoteExists(ddx, CStr(row.stockno)) AndAlso row.stockno <> 0 Then
			lookup.SetMap(ddx, CStr(row.stockno), CStr(item.stockno))
		End If

		' The base price is exclusive when VAT-registered and inclusive otherwise, less the
		' supplier discount. For example, 200 with a 10 discount gives 200 × 90 / 100 = 180.
		Dim listprice As Decimal
		If vat_registered Then
			listprice = row.price_exclusive
		Else
			listprice = row.price_inclusive
		End If

		listprice = ((listprice * (100D - v.discountonlistprice) / 100D))

		' Finds this supplier's row for the item or creates it. The price, date, stock and
		' reference fields are then overwritten from the pricelist row.
		Dim stocksupplieritem As Stock_Supplier = Stock_Supplier.ForStockSupplier(ddx, item.stockno, v.creditorno)
		If stocksupplieritem Is Nothing Then
			stocksupplieritem = New Stock_Supplier()
			stocksupplieritem.setStock(item)
			stocksupplieritem.supplierno = v.creditorno
		End If
		stocksupplieritem.supplier_stcode = row.code
		stocksupplieritem.list_price = listprice
		stocksupplieritem.list_date = SharedData.PricelistGenerated.Date
		stocksupplieritem.stock_onhand = CDec(AppCore.Utils.coalesce(row.onhand, 0))
		stocksupplieritem.recommended_price = row.recommended_retail_price_incl
		stocksupplieritem.reference_price = row.reference_price

		' HasChanged is checked before Save, so it reflects the differences from the stored row.
		Dim supplierItemDataChanged As Boolean = False
		If ddx.HasChanged(stocksupplieritem) Then
			supplierItemDataChanged = True
		End If
		ddx.Save(stocksupplieritem)


		Stock_Supplier.UpdateStMaster(ddx, item.stockno)

		' The item is reloaded after UpdateStMaster so that the price updates work on the record
		' that method wrote. This happens only when the supplier data changed.
		If supplierItemDataChanged Then
			item = ddx.Load(Of Stmaster)(item.stockno)
			If replacePrimarySupplierListPrice Then
				item.supplistprice = listprice
				item.supplistdate = SharedData.PricelistGenerated.Date
			End If
			item.UpdateAllPrices(True)
		End If


		' The RRP switches the item off group pricing and gives the main unit a fixed,
		' VAT-inclusive price with the row's special dates and price.
		If useRRP Then
			If item.use_group_pricing Then
				item.use_group_pricing = False
				ddx.Save(item)
			End If
			item.Main_Unit.pricetype = "F" ' FIXED
			item.Main_Unit.inc_or_exc = "I" ' INCLUSIVE
			item.Main_Unit.pr10_inc = row.recommended_retail_price_incl
			item.Main_Unit.special_begin = row.rrp_special_begin
			item.Main_Unit.special_end = row.rrp_special_end
			item.Main_Unit.special_inc = row.rrp_special_price_incl
			ddx.Save(item.Main_Unit)
		End If

		If SharedData.ImportImages Then

			' Existing images without an external URL are deleted, and the others are mapped by
			' URL. If two images share a URL, only the last one read stays in the map.
			Dim existing_imgs As New Dictionary(Of String, Stock_Image)
			Dim qry As New MelreDorQuery(Of Stock_Image)(ddx)
			qry.AddWhere("STOCKNO", item.stockno)
			qry.Run()
			For Each i In qry.List
				If i.ext_url Is Nothing Then
					'delete dirty images
					ddx.Delete(i)
					Continue For
				End If
				existing_imgs.Item(i.ext_url) = i

			Next

			Dim deleted As Boolean = False
			' Here 'deleted' actually means the image was found in the row. Found images are
			' reordered when their position is above 0, and images not found are deleted.
			For Each img In existing_imgs.Values
				deleted = False
				For Each sl_img In row.images
					If sl_img.url = img.ext_url Then
						deleted = True
						If sl_img.position > 0 Then
							img.Docimg.orderer = sl_img.position
						End If
						ddx.Save(img)
					End If
				Next
				If deleted = False Then
					ddx.Delete(img)
				End If
			Next

			' Images in the row whose URL is not already stored are queued on ImagesToGet together
			' with their stock number and position.
			For Each sl_img In row.images
				If Not existing_imgs.ContainsKey(sl_img.url) Then
					Dim pimg As New PricelistImage()
					pimg.StockNo = item.stockno
					pimg.ImageURL = sl_img.url
					pimg.Position = sl_img.position
					SharedData.ImagesToGet.Enqueue(pimg)
				End If
			Next

		End If

	End Sub


End Class
End Namespace
