' Computes and stores how much of a stock item's open sales order demand is covered by stock on
' hand and by stock on order, giving it to the oldest orders first. AutoAllocateStockAndOnOrder
' chooses per-warehouse or item-wide allocation from configuration. Each path loads the eligible
' order lines and zeroes their allocation. The Oldest_ routines then fill the lines up to a pool
' from the CalcLeftToAllocate functions, and every line is written back. Quantities are in base
' units in memory and are divided by each line's unit quantity when saved.
' AllocateWhereEnoughStock drives this per item in its own transaction with deadlock retry, and
' UpdateCanBeFilledAndHasStockAllocated recomputes order-level flags from the stored line values.
Imports System.Threading
Imports melredor.AppCode
Imports melredor.Stock
Namespace Quote
	Public Class SalesOrderStockAllocation
		''' <summary>
		''' Returns the component quantity reserved by open orders for assembled items whose bill of
		''' material includes stockno. Each uncancelled, incomplete order line with uninvoiced
		''' quantity adds the parent's shortfall (remaining quantity minus parent stock, floored at
		''' 0) times unit quantity times the component's raw quantity. Example: 10 ordered, 2
		''' invoiced and parent stock 5 give a shortfall of 3; with unit quantity 1 and raw quantity
		''' 4 the result is 12. Returns 0 when the reservation setting is off, and coalesce gives 0
		''' when no line matches.
		''' </summary>
		Public Shared Function CalcAllocatedSalesOrdersWhereThisIsAComponent(ddx As MelreDorContext, stockno As Integer, Optional warehouseno As Integer? = Nothing, Optional excludesalesorderno As Integer? = Nothing) As Decimal
			Dim result As Object
			Dim sql As String
			Dim sqlx As XElement
			Dim ns As XNamespace = XNamespace.Get("")
			Dim sqln As XName = ns.GetName("sql")
			If Not ddx.Config.StockReserveBomComponents Then
				Return 0
			End If
			' The element only carries the text; its Value returns the plain SQL string that the
			' optional filters are appended to.
			sqlx = New XElement(sqln)
			sqlx.Add("SELECT  " & vbLf &
	  "  coalesce(sum( cast(maxvalue(QU_SALES_ORDER_DETAIL.quantity-QUANTITY_INVOICED-STMASTER.instock,0) as float) * STOCK_UNIT_PRICE.UNIT_QUANTITY * ST_BILL_OF_MATERIAL_COMPONENT.QUANTITY_RAW),0) as soqtynotinvoiced" & vbLf &
	  "FROM" & vbLf &
	  "  QU_SALES_ORDER_DETAIL" & vbLf &
	  "  INNER JOIN QU_SALES_ORDER ON QU_SALES_ORDER_DETAIL.SALESORDERNO = QU_SALES_ORDER.SALESORDERNO" & vbLf &
	  "  INNER JOIN STOCK_UNIT_PRICE ON QU_SALES_ORDER_DETAIL.STOCK_UNIT = STOCK_UNIT_PRICE.PRICENO" & vbLf &
	  "  inner join ST_BILL_OF_MATERIAL on (ST_BILL_OF_MATERIAL.STOCKNO = QU_SALES_ORDER_DETAIL.stockno)" & vbLf &
	  "  inner join ST_BILL_OF_MATERIAL_COMPONENT on (ST_BILL_OF_MATERIAL_COMPONENT.BOMNO = ST_BILL_OF_MATERIAL.BOMNO)" & vbLf &
	  "  inner join STMASTER on (ST_BILL_OF_MATERIAL.STOCKNO = STMASTER.STOCKNO)" & vbLf &
	  "WHERE" & vbLf &
	  "  QU_SALES_ORDER_DETAIL.quantity > QU_SALES_ORDER_DETAIL.quantity_invoiced AND" & vbLf &
	  "  QU_SALES_ORDER.IS_CANCELLED = 0 AND" & vbLf &
	  "  QU_SALES_ORDER.is_complete = 0 AND" & vbLf &
	  "ST_BILL_OF_MATERIAL_COMPONENT.STOCKNO = @stockno " & vbLf)
			sql = sqlx.Value
			' The filters follow the stockno condition, so they join the WHERE with AND. The
			' anonymous object always carries sono and sending_warehouseno, set to Nothing when
			' the matching filter is not appended.
			If warehouseno.HasValue Then
				sql &= " AND QU_SALES_ORDER_DETAIL.sending_warehouseno = @sending_warehouseno"
			End If
			If excludesalesorderno.HasValue Then
				sql = sql & " and QU_SALES_ORDER_DETAIL.salesorderno != @sono"
			End If
			result = ddx.getSQLvalue(sql,
			  New With {stockno, .sono = excludesalesorderno, .sending_warehouseno = warehouseno})
			Return CType(result, Decimal)
		End Function

		''' <summary>
		''' Returns stock available for allocation in base units. This is the warehouse on-hand when
		''' a warehouse is given, otherwise the item's total in-stock, less component quantity
		''' reserved for open orders of assembled items. Non-stock, service and discount items
		''' return SoftNull.Decimal instead. The result can be negative when reservations exceed
		''' stock; CalcLeftToAllocateStock clamps it at 0.
		''' </summary>
		Public Shared Function GetStockForAllocate(ddx As MelreDorContext, stockno As Integer, warehouseno As Integer?) As Decimal
			Dim stmaster = ddx.Load(Of Stmaster)(stockno)
			Dim instockResult As Decimal
			If stmaster.nsiitem Or stmaster.serviceitem Or stmaster.is_discount Then
				Return SoftNull.Decimal
			End If
			If warehouseno.HasValue Then
				instockResult = Stock_Warehouse_Level.GetLevel(ddx, stockno, warehouseno).quantity_on_hand
			Else
				instockResult = stmaster.instock
			End If
			Dim instock = instockResult									 'sum of in stock
			' excludeOrderNo is never assigned, so no order is excluded from the component
			' reservation.
			Dim excludeOrderNo As Integer?
			If ddx.Config.StockReserveBomComponents Then
				instock -= CalcAllocatedSalesOrdersWhereThisIsAComponent(ddx, stockno, warehouseno, excludeOrderNo)
			End If
			Return instock
		End Function

		''' <summary>
		''' Sizes the pool that Oldest_StockAllocate hands out. Available stock is clamped at 0 and
		''' capped at the rows' outstanding quantity (ordered minus invoiced minus cancelled), then
		''' current allocations are subtracted and packed quantity is added back. Example: 8 in
		''' stock, 10 outstanding, 3 allocated and 2 packed give min(8,10) - 3 + 2 = 7. The
		''' auto-allocation callers zero quantity_allocated first, so the subtraction is 0 there.
		''' </summary>
		Public Shared Function CalcLeftToAllocateStock(ddx As MelreDorContext, stockno As Integer, warehouseno As Integer?, ByRef dta As MelreDorBindingList(Of Queries.sales_order_detail_lookup)) As Decimal
			Dim toallocate As Decimal = 0
			Dim packed_total As Decimal = 0
			Dim totalqty As Decimal
			Dim instock As Decimal = GetStockForAllocate(ddx, stockno, warehouseno)
			totalqty = dta.Sum(Function(row As Queries.sales_order_detail_lookup) row.quantity - row.quantity_invoiced - row.quantity_cancelled)
			For Each row In dta
				toallocate += row.quantity_allocated
				packed_total += row.quantity_packed
			Next

			' Only the exact value "G" drops packed quantity, which makes the example above 5.
			' AutoAllocateStockAndOnOrder treats every value but "W" as item-wide, so other values
			' allocate item-wide while still adding back packed quantity.
			If ddx.Config.getConfigStr("salesorder.stock.allocation.perlocation", True) = "G" Then
				packed_total = 0
			End If
			Return Math.Min(Math.Max(instock, 0), totalqty) - toallocate + packed_total
		End Function

		''' <summary>
		''' Sizes the on-order pool: on-order quantity clamped at 0 and capped at the outstanding
		''' quantity not already covered by stock allocation, minus existing on-order allocation.
		''' Example: 20 on order, 10 outstanding and 4 allocated from stock give min(20, 6) - 0 = 6
		''' once on-order allocations are zeroed.
		''' </summary>
		Public Shared Function CalcLeftToAllocateOnOrder(onorder As Decimal, ByRef dta As MelreDorBindingList(Of Queries.sales_order_detail_lookup)) As Decimal
			Dim toallocate As Decimal = 0
			Dim totalqty As Decimal
			Dim stockallocated_total As Decimal = 0
			totalqty = dta.Sum(Function(row As Queries.sales_order_detail_lookup) row.quantity - row.quantity_invoiced - row.quantity_cancelled)
			Dim onorderallocated_total As Decimal = 0
			For Each row In dta
				stockallocated_total += row.quantity_allocated
				onorderallocated_total += row.quantity_onorder_allocated
			Next
			Return (Math.Min(Math.Max(onorder, 0), totalqty - stockallocated_total)) - onorderallocated_total
		End Function

		''' <summary>
		''' Gives one row the remaining pool, plus the row's current allocation when that is
		''' positive. This is capped by what is left to invoice on the row and by stock plus the
		''' row's packed quantity. Example: pool 7, allocation 0, 4 left to invoice, 8 in stock and
		''' 0 packed give min(7, min(4, 8)) = 4.
		''' </summary>
		Private Shared Function StockAllocFunction(row As Queries.sales_order_detail_lookup, allocationLeft As Decimal, instock As Decimal) As Decimal
			Return Math.Min(Math.Max(allocationLeft, allocationLeft + row.quantity_allocated), Math.Min(row.qty_left_to_invoice, instock + row.quantity_packed))
		End Function

		''' <summary>
		''' Walks the rows oldest order date first, giving each row StockAllocFunction's amount and
		''' shrinking the pool until it reaches 0; later rows keep their current allocation. The
		''' pool is computed from the rows' current allocations, so callers zero them beforehand to
		''' allocate from scratch. Continuing the example, a pool of 7 gives 4 to the oldest row and
		''' at most 3 to the next.
		''' </summary>
		Public Shared Sub Oldest_StockAllocate(ddx As MelreDorContext, stockno As Integer, warehouseno As Integer?, ByRef dta As MelreDorBindingList(Of Queries.sales_order_detail_lookup))
			' The ordering is a deferred query, evaluated when the loop starts.
			Dim dta2 = From row In dta Order By row.orderdate
			Dim allocationLeft As Decimal = CalcLeftToAllocateStock(ddx, stockno, warehouseno, dta)
			' Fetched again for the per-row cap, separately from the value used inside
			' CalcLeftToAllocateStock.
			Dim instock = GetStockForAllocate(ddx, stockno, warehouseno)
			For Each row In dta2
				If allocationLeft > 0 Then
					row.quantity_allocated = StockAllocFunction(row, allocationLeft, instock)
					allocationLeft -= row.quantity_allocated
				End If
			Next
		End Sub

		''' <summary>
		''' Uses the same oldest-first walk for on-order quantity. Each row gets the smallest of its
		''' ordered quantity, the remaining pool (plus its current on-order allocation when
		''' positive), its quantity left to invoice after stock allocation, and the total on order.
		''' Example: pool 6, row quantity 10, 5 left to invoice with 4 stock-allocated and 20 on
		''' order give min(min(10, 6), min(1, 20)) = 1, leaving 5 for later rows.
		''' </summary>
		Public Shared Sub Oldest_OnOrderAllocate(onorder As Decimal, ByRef dta As MelreDorBindingList(Of Queries.sales_order_detail_lookup))
			Dim dta2 = From row In dta Order By row.orderdate
			Dim allocationLeft As Decimal = CalcLeftToAllocateOnOrder(onorder, dta)
			For Each row In dta2
				If allocationLeft > 0 Then
					row.quantity_onorder_allocated = Math.Min(Math.Min(row.quantity, Math.Max(allocationLeft, allocationLeft + row.quantity_onorder_allocated)),
					  Math.Min(row.qty_left_to_invoice - row.quantity_allocated, onorder))
					allocationLeft -= row.quantity_onorder_allocated
				End If
			Next
		End Sub

		''' <summary>
		''' Recalculates one item's stock and on-order allocation on its eligible open order lines.
		''' Each of the two settings independently chooses one pass per warehouse listed in
		''' Stock_Warehouse ("W") or a single item-wide pass (any other value). Stock allocation
		''' runs first because the on-order pool and per-row cap subtract the stock allocation just
		''' saved.
		''' </summary>
		Public Shared Sub AutoAllocateStockAndOnOrder(ddx As MelreDorContext, stockno As Integer)
			If ddx.Config.getConfigStr("salesorder.stock.allocation.perlocation", True) = "W" Then
				Dim warehousenos As List(Of Integer) = ddx.getSQLScalarValuesInteger("select warehouseno from Stock_Warehouse", Nothing)
				For Each warehouseno In warehousenos
					AutoAllocateStockInWarehouse(ddx, stockno, warehouseno)
				Next warehouseno
			Else
				AutoAllocateStockGlobal(ddx, stockno)
			End If
			If ddx.Config.getConfigStr("salesorder.onorder.allocation.perlocation", True) = "W" Then
				Dim warehousenos As List(Of Integer) = ddx.getSQLScalarValuesInteger("select warehouseno from Stock_Warehouse", Nothing)
				For Each warehouseno In warehousenos
					AutoAllocateOnOrderInWarehouse(ddx, stockno, warehouseno)
				Next warehouseno
			Else
				AutoAllocateOnOrderGlobal(ddx, stockno)
			End If
		End Sub

		''' <summary>
		''' warehouseno stays Nothing, so lines from every sending warehouse are loaded and stock is
		''' the item's total in-stock. Lines are reset to 0, reallocated oldest first, then each is
		''' written back. The division converts base units to the line's sales unit, e.g. 12
		''' allocated with unit quantity 6 stores 2.
		''' </summary>
		Private Shared Sub AutoAllocateStockGlobal(ddx As MelreDorContext, stockno As Integer)
			Dim warehouseno As Integer?
			Dim dta As MelreDorBindingList(Of Queries.sales_order_detail_lookup) = EligableSalesOrderDetail(ddx, stockno, warehouseno)
			For Each row In dta
				row.quantity_allocated = 0
			Next
			Oldest_StockAllocate(ddx, stockno, warehouseno, dta)
			For Each row In dta
				ddx.runSQL("UPDATE QU_SALES_ORDER_DETAIL SET quantity_allocated=@quantity_allocated WHERE salesorderdetailno = @salesorderdetailno", _
				  New With {row.salesorderdetailno, .quantity_allocated = row.quantity_allocated / row.unit_quantity})
			Next

		End Sub


		''' <summary>
		''' Loads stockno's order lines with IS_COMPLETE and IS_CANCELLED false. Raw conditions are
		''' appended to the query's generated SQL through buildSQLafter: the item, deposit paid when
		''' the onlydepositpaid setting is on, and the sending warehouse when one is given. The
		''' stock and warehouse numbers are integers formatted directly into the text.
		''' </summary>
		Private Shared Function EligableSalesOrderDetail(ddx As MelreDorContext, stockno As Integer, warehouseno As Integer?) As MelreDorBindingList(Of Queries.sales_order_detail_lookup)
			Dim depositpaidonly As Boolean = ddx.Config.getConfigBool("salesorder.stock.allocation.onlydepositpaid", True)
			Dim qry As New Queries.sales_order_detail_lookup_qry(ddx)
			qry.AddWhere("IS_COMPLETE", False)
			qry.AddWhere("IS_CANCELLED", False)

			qry._advanced_mode = True
			AddHandler qry.buildSQLafter, Sub(ByRef sql As String)
											  sql &= String.Format(" AND QU_SALES_ORDER_DETAIL.stockno = {0}", stockno)
											  If depositpaidonly Then
												  sql &= " AND QU_SALES_ORDER.is_deposit_paid = 1"
											  End If
											  If warehouseno.HasValue Then
												  sql &= String.Format(" AND sending_warehouse.warehouseno = {0}", warehouseno.Value)
											  End If
										  End Sub
			qry.Run()
			Return qry.List
		End Function

		''' <summary>
		''' Performs item-wide on-order allocation using the item's onorder for every item kind,
		''' since both branches assign the same value. Rows are zeroed, allocated oldest first and
		''' written back in sales units.
		''' </summary>
		Private Shared Sub AutoAllocateOnOrderGlobal(ddx As MelreDorContext, stockno As Integer)
			Dim warehouseno As Integer?
			Dim stmaster = ddx.Load(Of Stmaster)(stockno)
			Dim onOrderResult = stmaster.onorder
			If stmaster.nsiitem Or stmaster.serviceitem Or stmaster.is_discount Then
				onOrderResult = stmaster.onorder
			End If
			Dim onOrder As Decimal = onOrderResult
			Dim dta As MelreDorBindingList(Of Queries.sales_order_detail_lookup) = EligableSalesOrderDetail(ddx, stockno, warehouseno)
			For Each row In dta
				row.quantity_onorder_allocated = 0
			Next
			Oldest_OnOrderAllocate(onOrder, dta)
			For Each row In dta
				ddx.runSQL("UPDATE QU_SALES_ORDER_DETAIL SET quantity_onorder_allocated=@quantity_onorder_allocated WHERE salesorderdetailno = @salesorderdetailno", _
				  New With {row.salesorderdetailno, .quantity_onorder_allocated = row.quantity_onorder_allocated / row.unit_quantity})
			Next
		End Sub

		''' <summary>
		''' In the per-warehouse stock pass, only lines sending from warehouseno are loaded.
		''' Available stock is that warehouse's on-hand less component reservations for lines
		''' sending from the same warehouse.
		''' </summary>
		Private Shared Sub AutoAllocateStockInWarehouse(ddx As MelreDorContext, stockno As Integer, warehouseno As Integer)
			Dim dta As MelreDorBindingList(Of Queries.sales_order_detail_lookup) = EligableSalesOrderDetail(ddx, stockno, warehouseno)
			For Each row In dta
				row.quantity_allocated = 0
			Next
			Oldest_StockAllocate(ddx, stockno, warehouseno, dta)
			For Each row In dta
				ddx.runSQL("UPDATE QU_SALES_ORDER_DETAIL SET quantity_allocated=@quantity_allocated WHERE salesorderdetailno = @salesorderdetailno", _
				  New With {row.salesorderdetailno, .quantity_allocated = row.quantity_allocated / row.unit_quantity})
			Next
		End Sub

		''' <summary>
		''' On-order quantity comes from the warehouse level. Non-stock, service and discount items
		''' instead use the item-wide onorder figure for each warehouse.
		''' </summary>
		Private Shared Sub AutoAllocateOnOrderInWarehouse(ddx As MelreDorContext, stockno As Integer, warehouseno As Integer)
			Dim stmaster = ddx.Load(Of Stmaster)(stockno)
			Dim warehouse_level As Stock_Warehouse_Level = stmaster.getWarehouseLevel(warehouseno)
			Dim onOrderResult = warehouse_level.quantity_on_order
			If stmaster.nsiitem Or stmaster.serviceitem Or stmaster.is_discount Then
				onOrderResult = stmaster.onorder
			End If
			Dim onOrder As Decimal = onOrderResult
			Dim dta As MelreDorBindingList(Of Queries.sales_order_detail_lookup) = EligableSalesOrderDetail(ddx, stockno, warehouseno)
			For Each row In dta
				row.quantity_onorder_allocated = 0
			Next
			Oldest_OnOrderAllocate(onOrder, dta)
			For Each row In dta
				ddx.runSQL("UPDATE QU_SALES_ORDER_DETAIL SET quantity_onorder_allocated=@quantity_onorder_allocated WHERE salesorderdetailno = @salesorderdetailno", _
				  New With {row.salesorderdetailno, .quantity_onorder_allocated = row.quantity_onorder_allocated / row.unit_quantity})
			Next
		End Sub

		''' <summary>
		''' Reallocates and refreshes stock levels item by item. By default it covers each item,
		''' other than service or non-stock items, with positive stock at least equal to its total
		''' outstanding quantity on open orders. cb receives progress text, and CancelTokenSource is
		''' checked only after an item finishes, so the item in progress completes or throws.
		''' </summary>
		Public Shared Sub AllocateWhereEnoughStock(ddx As MelreDorContext, Optional stocknos As List(Of Integer) = Nothing, Optional cb As AllocateWhereEnoughStockFB = Nothing, Optional CancelTokenSource As CancellationTokenSource = Nothing)
			Dim i As Integer = 0
			If stocknos Is Nothing Then
				stocknos = ddx.getSQLScalarValuesInteger(<sql>SELECT
  distinct STMASTER.STOCKNO
FROM
  STMASTER
  INNER JOIN QU_SALES_ORDER_DETAIL ON QU_SALES_ORDER_DETAIL.STOCKNO = STMASTER.STOCKNO
  INNER JOIN QU_SALES_ORDER ON QU_SALES_ORDER_DETAIL.SALESORDERNO = QU_SALES_ORDER.SALESORDERNO
WHERE
  QU_SALES_ORDER.IS_CANCELLED = 0 AND
  QU_SALES_ORDER.IS_COMPLETE = 0 AND
  STMASTER.SERVICEITEM = 0 AND
  STMASTER.NSIITEM = 0 AND
  STMASTER.INSTOCK > 0 AND
  QU_SALES_ORDER_DETAIL.QUANTITY-QU_SALES_ORDER_DETAIL.QUANTITY_INVOICED-QU_SALES_ORDER_DETAIL.quantity_cancelled > 0
GROUP BY
  STMASTER.STOCKNO,
  STMASTER.INSTOCK
having 
  STMASTER.INSTOCK >= Sum(QU_SALES_ORDER_DETAIL.QUANTITY-QU_SALES_ORDER_DETAIL.QUANTITY_INVOICED-QU_SALES_ORDER_DETAIL.quantity_cancelled  )
  </sql>.Value, Nothing)
			End If
			If cb IsNot Nothing Then
				cb("Allocating Where Enough Stock")
			End If
			For Each stockno In stocknos
				i += 1
				If cb IsNot Nothing Then
					cb(String.Format("Allocating and Updating Levels {0} of {1}", i, stocknos.Count))
				End If

				' deadlocks becomes True only after a successful save. Each deadlock rolls back
				' and retries the item with a fresh context, with no retry limit, while any other
				' exception ends the loop and the method.
				Dim deadlocks As Boolean = False
				While Not deadlocks
					' A new context is created on each attempt, and BeginSave and EndSave bracket
					' the allocation, the stock level update and the save.
					Dim ddxc As MelreDorContext = newMelreDorContext(ddx)
					Try
						ddxc.BeginSave(False, False, Nothing, Nothing)
						AutoAllocateStockAndOnOrder(ddxc, stockno)
						Dim stmaster = ddxc.Load(Of Stmaster)(stockno)
						stmaster.UpdateStockLevels(ddxc, False, Nothing)
						ddxc.Save(stmaster)
						ddxc.EndSave(False)
						deadlocks = True
					Catch ex As DatabaseDeadlockException
						ddxc.RollbackTransaction()
					End Try
				End While


				If CancelTokenSource IsNot Nothing AndAlso CancelTokenSource.IsCancellationRequested Then
					Return
				End If

			Next stockno
		End Sub

		''' <summary>
		''' Progress callback that receives a status message.
		''' </summary>
		Public Delegate Sub AllocateWhereEnoughStockFB(msg As String)

		''' <summary>
		''' Sets each open order's can_be_fulfilled and HAS_STOCK_ALLOCATED flags in one
		''' database-side block. Per order it sums, over the lines, 0 when stock covers the line's
		''' remaining base quantity and otherwise a negative shortfall; service, non-stock and fully
		''' invoiced lines add 0. can_be_fulfilled is therefore 1 only when no line is short, and
		''' HAS_STOCK_ALLOCATED is 1 when the summed quantity_allocated is positive. Rows are
		''' updated only when a flag changes.
		''' </summary>
		Public Shared Sub UpdateCanBeFilledAndHasStockAllocated(ddx As MelreDorContext)
			Dim sql As String
			Dim sqlx As XElement
			Dim ns As XNamespace = XNamespace.Get("")
			Dim sqln As XName = ns.GetName("sql")
			' In mode "W", each line is checked against the on-hand of its own sending warehouse,
			' falling back to the order's. The inner join leaves out lines with no level row for
			' that warehouse. Example: 3 on hand, 4 ordered, unit quantity 1 and none invoiced
			' give 3 - 4 - 0 = -1, so the order cannot be fulfilled.
			If ddx.Config.getConfigStr("salesorder.stock.allocation.perlocation", True) = "W" Then
				sqlx = New XElement(sqln)
				sqlx.Add(New XCData(vbLf &
	  "EXECUTE BLOCK" & vbLf &
	  "AS" & vbLf &
	  "DECLARE VARIABLE sono bigint;" & vbLf &
	  "DECLARE VARIABLE qty decimal(14,2);" & vbLf &
	  "DECLARE VARIABLE qty_alloc decimal(14,2);" & vbLf &
	  "BEGIN" & vbLf &
	  "for " & vbLf &
	  vbLf &
	  "SELECT" & vbLf &
	  "  QU_SALES_ORDER.SALESORDERNO," & vbLf &
	  "  Sum(" & vbLf &
	  "  iif(STMASTER.SERVICEITEM = 1 OR STMASTER.NSIITEM = 1 OR QU_SALES_ORDER_DETAIL.QUANTITY=QU_SALES_ORDER_DETAIL.QUANTITY_INVOICED, 0," & vbLf &
	  "    iif(STOCK_WAREHOUSE_LEVEL.QUANTITY_ON_HAND >= " & vbLf &
	  "                         (cast(QU_SALES_ORDER_DETAIL.QUANTITY as float) * STOCK_UNIT_PRICE.UNIT_QUANTITY) - (QU_SALES_ORDER_DETAIL.QUANTITY_INVOICED * STOCK_UNIT_PRICE.UNIT_QUANTITY)" & vbLf &
	  "                         ,0," & vbLf &
	  "                         STOCK_WAREHOUSE_LEVEL.QUANTITY_ON_HAND - (cast(QU_SALES_ORDER_DETAIL.QUANTITY as float) * STOCK_UNIT_PRICE.UNIT_QUANTITY) - (QU_SALES_ORDER_DETAIL.QUANTITY_INVOICED * STOCK_UNIT_PRICE.UNIT_QUANTITY)" & vbLf &
	  "                         )" & vbLf &
	  "  )" & vbLf &
	  "  )," & vbLf &
	  "  sum(QU_SALES_ORDER_DETAIL.quantity_allocated) as qty2" & vbLf &
	  "            FROM" & vbLf &
	  "            Qu_Sales_Order_Detail" & vbLf &
	  "  INNER JOIN QU_SALES_ORDER ON QU_SALES_ORDER_DETAIL.SALESORDERNO = QU_SALES_ORDER.SALESORDERNO" & vbLf &
	  "  INNER JOIN STMASTER ON QU_SALES_ORDER_DETAIL.STOCKNO = STMASTER.STOCKNO" & vbLf &
	  "  INNER JOIN STOCK_UNIT_PRICE ON QU_SALES_ORDER_DETAIL.STOCK_UNIT = STOCK_UNIT_PRICE.PRICENO" & vbLf &
	  "  INNER join STOCK_WAREHOUSE_LEVEL ON STOCK_WAREHOUSE_LEVEL.STOCKNO = STMASTER.STOCKNO AND STOCK_WAREHOUSE_LEVEL.WAREHOUSENO = coalesce(Qu_Sales_Order_Detail.SENDING_WAREHOUSENO,QU_SALES_ORDER.SENDING_WAREHOUSENO)" & vbLf &
	  "            WHERE" & vbLf &
	  "            Qu_Sales_Order.is_cancelled = 0 And" & vbLf &
	  "            Qu_Sales_Order.is_complete = 0" & vbLf &
	  "            GROUP BY" & vbLf &
	  "            Qu_Sales_Order.salesorderno" & vbLf &
	  vbLf &
	  "into :sono, :qty, :qty_alloc" & vbLf &
	  "do update QU_SALES_ORDER set can_be_fulfilled = iif(:qty >= 0,1,0),HAS_STOCK_ALLOCATED=iif(:qty_alloc > 0,1,0)" & vbLf &
	  "where SALESORDERNO=:sono" & vbLf &
	  "AND ( can_be_fulfilled <> iif(:qty >= 0,1,0) OR HAS_STOCK_ALLOCATED <> iif(:qty_alloc > 0,1,0) )" & vbLf &
	  ";" & vbLf &
	  "                End" & vbLf))
				sql = sqlx.Value
				ddx.runSQL(sql)
			Else
				' Otherwise each line is compared with the item's total in-stock. Lines are
				' checked one at a time against the full figure, so two lines that each fit within
				' stock count as fillable even when together they exceed it.
				sqlx = New XElement(sqln)
				sqlx.Add(New XCData(vbLf &
	  "EXECUTE BLOCK" & vbLf &
	  "AS" & vbLf &
	  "DECLARE VARIABLE sono bigint;" & vbLf &
	  "DECLARE VARIABLE qty decimal(14,2);" & vbLf &
	  "DECLARE VARIABLE qty_alloc decimal(14,2);" & vbLf &
	  "BEGIN" & vbLf &
	  "for " & vbLf &
	  vbLf &
	  "SELECT" & vbLf &
	  "  QU_SALES_ORDER.SALESORDERNO," & vbLf &
	  "  Sum(" & vbLf &
	  "  iif(STMASTER.SERVICEITEM = 1 OR STMASTER.NSIITEM = 1 OR QU_SALES_ORDER_DETAIL.QUANTITY=QU_SALES_ORDER_DETAIL.QUANTITY_INVOICED, 0," & vbLf &
	  "    iif(STMASTER.INSTOCK >= " & vbLf &
	  "                         (cast(QU_SALES_ORDER_DETAIL.QUANTITY as float) * STOCK_UNIT_PRICE.UNIT_QUANTITY) - (QU_SALES_ORDER_DETAIL.QUANTITY_INVOICED * STOCK_UNIT_PRICE.UNIT_QUANTITY)" & vbLf &
	  "                         ,0," & vbLf &
	  "                         STMASTER.INSTOCK - (cast(QU_SALES_ORDER_DETAIL.QUANTITY as float) * STOCK_UNIT_PRICE.UNIT_QUANTITY) - (QU_SALES_ORDER_DETAIL.QUANTITY_INVOICED * STOCK_UNIT_PRICE.UNIT_QUANTITY)" & vbLf &
	  "                         )" & vbLf &
	  "  )" & vbLf &
	  "  )," & vbLf &
	  "  sum(QU_SALES_ORDER_DETAIL.quantity_allocated) as qty2" & vbLf &
	  "            FROM" & vbLf &
	  "            Qu_Sales_Order_Detail" & vbLf &
	  "  INNER JOIN QU_SALES_ORDER ON QU_SALES_ORDER_DETAIL.SALESORDERNO = QU_SALES_ORDER.SALESORDERNO" & vbLf &
	  "  INNER JOIN STMASTER ON QU_SALES_ORDER_DETAIL.STOCKNO = STMASTER.STOCKNO" & vbLf &
	  "  INNER JOIN STOCK_UNIT_PRICE ON QU_SALES_ORDER_DETAIL.STOCK_UNIT = STOCK_UNIT_PRICE.PRICENO" & vbLf &
	  "            WHERE" & vbLf &
	  "            Qu_Sales_Order.is_cancelled = 0 And" & vbLf &
	  "            Qu_Sales_Order.is_complete = 0" & vbLf &
	  "            GROUP BY" & vbLf &
	  "            Qu_Sales_Order.salesorderno" & vbLf &
	  vbLf &
	  "into :sono, :qty, :qty_alloc" & vbLf &
	  "do update QU_SALES_ORDER set can_be_fulfilled = iif(:qty >= 0,1,0),HAS_STOCK_ALLOCATED=iif(:qty_alloc > 0,1,0)" & vbLf &
	  "where SALESORDERNO=:sono " & vbLf &
	  "AND ( can_be_fulfilled <> iif(:qty >= 0,1,0) OR HAS_STOCK_ALLOCATED <> iif(:qty_alloc > 0,1,0) )" & vbLf &
	  vbLf &
	  ";" & vbLf &
	  "                End" & vbLf))
				sql = sqlx.Value
				ddx.runSQL(sql)
			End If
		End Sub

	End Class
End Namespace
