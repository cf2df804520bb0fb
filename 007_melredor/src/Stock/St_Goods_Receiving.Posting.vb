Imports melredor.Common
Imports melredor.GL
Imports melredor.Supplier

Namespace Stock
    Partial Public Class St_Goods_Receiving

        ''' <summary>
        ''' Posts the receipt under one GRV audit. Costs are spread first (so each line's landed
        ''' cost is final); then every physical line moves its arrived quantity into its warehouse
        ''' at landed cost, with its serials; purchase order lines take their arrived quantities.
        ''' The ledger debits the item group's stock account (cost of sales for non-stock items)
        ''' with the goods and the spread costs and input VAT, and credits the creditors control
        ''' with what each supplier is owed, one supplier entry per supplier. Consignment and
        ''' discount items post no value. After the commit each item's list price, last purchase,
        ''' levels, average cost and prices are brought up to date.
        ''' </summary>
        Public Sub Process(ddx As MelreDorContext)
            If completed Then Throw New InvalidBizException("GRV already processed")
            _ddx = ddx
            Details.Load(ddx)
            Costs.Load(ddx)
            If Not isValid() Then Throw New InvalidBizException(_error)
            BValidation.HasBeenProcessedCheck(ddx, Me)

            Dim stocklist As New ProcessStockList
            Try
                ddx.BeginSave()
                ddx.Save(Me)
                Dim an As Integer = CInt(ddx.getAuditNo("GRV", grvno))
                Dim postdate As Date = arrived_date.Value.Date
                Dim accList As New GLGrouperClass
                Dim vatList As New GLGrouperClass
                Dim supList As New SupplierGrouperClass
                Dim orders As New Dictionary(Of Integer, St_Order)

                SetProcessStatus("Distributing costs")
                DistributeCosts(accList)

                Dim row_count As Integer = 0
                For Each line As St_Goods_Receiving_Detail In Details
                    row_count += 1
                    SetProcessStatus(String.Format("Line {0} of {1}", row_count, Details.Count))
                    line.loadStock(False, False)
                    line.loadUnit(False, False)
                    Dim stk As Stmaster = line.Stock
                    If stk.is_discount Then Continue For
                    stk.loadGroup(False, False)
                    Dim wh As Integer = CInt(AppCore.Utils.coalesce(line.receiving_warehouseno, receiving_warehouseno))

                    If stk.IsStockPhysical Then
                        Dim sd As New Stdetail
                        sd.auditno = an
                        sd.module_ = "GRV"
                        sd.docrefno = grvno
                        sd.stdate = postdate
                        sd.editdate = DateTime.Now
                        sd.usereditno = ddx.ActiveUserNo
                        sd.branchno = branchno
                        sd.projectno = AppCore.Utils.coalesce(line.projectno, projectno)
                        sd.supplierno = supplierno
                        sd.suppinvno = supplier_docno
                        sd.stockno = line.stockno
                        sd.unitno = line.unitno
                        sd.lotno = line.lotno
                        sd.vatno = line.vatno
                        sd.warehouseno = wh
                        sd.qty = line.quantity_arrived
                        sd.costprice = line.costprice
                        sd.unitprice = line.unit_price_exc
                        sd.currencyno = supplier_invoice_currencyno
                        sd.valuation_currency_roe = supplier_invoice_currency_roe
                        sd.is_consignment = stk.is_consignment
                        sd.description = String.Format("GRV #{0} {1}", grvno, line.description)
                        Dim value As Decimal = AppCore.Utils.SmartRound(line.costprice * line.quantity_arrived, 2)
                        If value >= 0 Then sd.debit = value Else sd.credit = -value
                        ddx.Save(sd)

                        For Each ser As St_Goods_Receiving_Serial In line.Serials
                            If String.IsNullOrWhiteSpace(ser.serial) Then Continue For
                            Dim sn = St_Serial_Number.ForSerialAndStockNo(ddx, ser.serial, stk.stockno)
                            sn.grvno = grvno
                            sn.rtsno = Nothing
                            sn.is_lost = False
                            sn.warehouseno = wh
                            If line.lot_expiry.HasValue Then sn.expiry_date = line.lot_expiry
                            ddx.Save(sn)
                        Next
                    End If

                    If Not stk.is_consignment Then
                        Dim goods As Decimal = If(line.linetotal_exc_notrounded = 0, line.line_total_exc, line.linetotal_exc_notrounded) - line.discount_amount
                        Dim acc As Integer
                        If stk.nsiitem Then
                            acc = stk.Group.accountno_cos
                        Else
                            acc = CInt(AppCore.Utils.coalesce(line.accountno_stock, stk.Group.accountno_stock, ddx.Config.GL_Stock))
                        End If
                        accList.Add(acc, goods, 0, 0, "Goods")
                        Dim vat As Decimal = -(line.vat_amount + line.discount_amount_vat)
                        If vat <> 0 AndAlso line.vatno.HasValue Then
                            line.loadVat(False, False)
                            vatList.Add(line.Vat(ddx), vat, line.vatno.Value, vat)
                        End If
                    End If

                    Dim ps As New ProcessStock(stk, line.Unit, wh, line.lotno, line.quantity_arrived)
                    ps.supplistprice = line.unit_price_exc
                    ps.supplistdate = postdate
                    ps.datebought = postdate
                    ps.last_purchase_cost = line.costprice
                    ps.labels_to_print = line.label_count
                    ps.currencyno = supplier_invoice_currencyno
                    ps.currency_listprice = line.currency_amount_exc
                    stocklist.Add(ps)

                    If line.orderdetailno.HasValue Then
                        Dim od = ddx.Load(Of St_Order_Detail)(line.orderdetailno.Value)
                        od.loadUnit(False, False)
                        Dim qty As Decimal = line.quantity_arrived
                        If od.Unit IsNot Nothing AndAlso od.Unit.unit_quantity <> 0 AndAlso od.unitno <> line.unitno Then
                            qty = qty * line.Unit.unit_quantity / od.Unit.unit_quantity
                        End If
                        od.quantity_arrived += qty
                        ddx.Save(od)
                        If od.orderno.HasValue AndAlso Not orders.ContainsKey(od.orderno.Value) Then
                            orders(od.orderno.Value) = ddx.Load(Of St_Order)(od.orderno.Value)
                        End If
                    End If
                Next

                SetProcessStatus("Supplier and ledger")
                supList.Add(supplierno.Value, total_inc, Nothing, supplier_docno, String.Format("GRV #{0}", grvno))
                For Each cost As St_Goods_Receiving_Cost In Costs
                    supList.Add(CInt(AppCore.Utils.coalesce(cost.supplierno, supplierno)), cost.amount_inc, cost.vatno, cost.reference, cost.description)
                Next

                For Each acc In accList.costsList
                    PostGL(ddx, an, postdate, acc.GlAccNo, acc.Amount, Nothing, 0, Nothing)
                    If acc.VatAmount <> 0 Then
                        Dim vt = ddx.LoadCached(Of C_Vattable)(acc.VatNo)
                        vatList.Add(vt(ddx), -acc.VatAmount, acc.VatNo, -acc.VatAmount)
                    End If
                Next
                For Each acc In vatList.costsList
                    PostGL(ddx, an, postdate, acc.GlAccNo, acc.Amount, acc.VatNo, -acc.VatAmount, Nothing)
                Next
                For Each sup In supList.supplierList
                    PostGL(ddx, an, postdate, ddx.Config.GL_Creditor_Control, -sup.TotalAmount, Nothing, 0, sup.SupplierNo)
                    Dim cr As New Crdetail
                    cr.auditno = an
                    cr.branchno = branchno
                    cr.creditorno = sup.SupplierNo
                    cr.module_ = "GRV"
                    cr.docrefno = grvno
                    If orderno.HasValue Then cr.orderno = CStr(orderno.Value)
                    cr.purdate = supplier_invoice_date
                    cr.editdate = DateTime.Now
                    cr.suppinvno = supplier_docno
                    cr.reference = Left(sup.Reference, 40)
                    cr.description = Left(sup.Description, 150)
                    cr.credit = AppCore.Utils.SmartRound(sup.TotalAmount, 2)
                    ddx.Save(cr)
                Next

                ' Shares rounded per account can leave a cent or two; the first goods account takes it.
                Dim diff As Decimal = If(ddx.getSQLvalueDecimal("select sum(debit) - sum(credit) from gldetail where auditno = @an", New With {an}), 0D)
                If diff <> 0 AndAlso Math.Abs(diff) < 0.1D AndAlso accList.costsList.Count > 0 Then
                    PostGL(ddx, an, postdate, accList.costsList(0).GlAccNo, -diff, Nothing, 0, Nothing)
                End If

                For Each o In orders.Values
                    o.CheckPartialArrivedStatus()
                    ddx.Save(o)
                Next

                BValidation.AssertCheckAudit(ddx, an)
                completed = True
                auditno = an
                ddx.Save(Me)
                ddx.EndSave()
            Catch ex As Exception
                completed = False
                auditno = Nothing
                SetProcessStatus("Reverting changes")
                ddx.RollbackTransaction()
                Throw
            End Try

            SetProcessStatus("Updating stock")
            For Each ps In stocklist
                UpdateStockItem(ddx, ps)
            Next
            SetProcessStatus("Done")
        End Sub

        ''' <summary>
        ''' value above 0 is a debit.
        ''' </summary>
        Private Sub PostGL(ddx As MelreDorContext, an As Integer, postdate As Date, accountno As Integer, value As Decimal, vatno As Integer?, vatamount As Decimal, supplierno As Integer?)
            value = AppCore.Utils.SmartRound(value, 2)
            If value = 0 Then Return
            Dim gl As New Gldetail
            gl.auditno = an
            gl.module_ = "GRV"
            gl.docrefno = grvno
            If supplierno.HasValue Then gl.dbcrno = supplierno.Value
            gl.accountno = accountno
            gl.gldate = postdate
            gl.editdate = DateTime.Now
            gl.usereditno = ddx.ActiveUserNo
            gl.branchno = branchno
            gl.projectno = projectno
            gl.reference = supplier_docno
            gl.description = String.Format("GRV #{0}", grvno)
            gl.vatno = vatno
            gl.vatamount = AppCore.Utils.SmartRound(vatamount, 2)
            If value > 0 Then gl.debit = value Else gl.credit = -value
            ddx.Save(gl)
        End Sub

        ''' <summary>
        ''' After the posting: list price (per buying unit), purchase date and last cost (per main
        ''' unit) on the item and its supplier link, labels to print, then levels, lot level,
        ''' average cost and prices, in a save of its own.
        ''' </summary>
        Private Sub UpdateStockItem(ddx As MelreDorContext, ps As ProcessStock)
            Try
                ddx.BeginSave()
                Dim item = ddx.Load(Of Stmaster)(ps.item.stockno)
                item.loadMain_Unit(False, False)
                item.loadBuying_Unit(False, False)
                Dim uq As Decimal = If(ps.unit Is Nothing OrElse ps.unit.unit_quantity = 0, 1D, ps.unit.unit_quantity)
                If ps.UpdatePricelist Then
                    Dim buyq As Decimal = If(item.Buying_Unit Is Nothing, uq, item.Buying_Unit.unit_quantity)
                    item.supplistprice = AppCore.Utils.SmartRound(ps.supplistprice / uq * buyq, 4)
                    item.supplistdate = ps.supplistdate
                    If supplierno.HasValue Then
                        Stock_Supplier.UpdateSupplierList(ddx, item.stockno, supplierno.Value, item.supplistprice, ps.supplistdate, ps.currencyno, ps.currency_listprice)
                        Stock_Supplier.UpdateLastBought(ddx, item.stockno, supplierno.Value, ps.datebought)
                    End If
                End If
                If ps.UpdateStats Then
                    Dim mainq As Decimal = If(item.Main_Unit Is Nothing, 1D, item.Main_Unit.unit_quantity)
                    item.datebought = ps.datebought
                    item.last_purchase_cost = AppCore.Utils.SmartRound(ps.last_purchase_cost / uq * mainq, 4)
                    item.labels_to_print += CInt(ps.labels_to_print)
                End If
                If ps.UpdateStockLevel Then
                    item.UpdateStockLevels(ddx, False, ps.warehouseno)
                    If item.is_lot_tracking AndAlso ps.lotno.HasValue Then
                        Stock_Lot_Warehouse_Level.UpdateLotWarehouseLevel(ddx, item, ps.warehouseno, ps.lotno.Value)
                    End If
                End If
                item.avecopr = item.Calculate_AverageCostPrice(ddx)
                item.UpdatePrices(ddx)
                ddx.Save(item)
                ddx.EndSave()
            Catch ex As Exception
                ddx.RollbackTransaction()
                Throw
            End Try
        End Sub

    End Class
End Namespace
