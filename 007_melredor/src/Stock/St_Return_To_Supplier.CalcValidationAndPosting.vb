Imports AppCore
Imports melredor.GL
Imports melredor.Supplier

Namespace Stock

Partial Public Class St_Return_To_Supplier

    ''' <summary>
    ''' Totals are the sums of the lines; the courier VAT is the gap between its incl and excl
    ''' amounts.
    ''' </summary>
    Public Sub Calc()
        If Not Details.IsLoaded Then Return
        Dim te As Decimal = 0, ti As Decimal = 0, tv As Decimal = 0
        For Each d In Details
            te += d.line_total_exc
            ti += d.line_total_inc
            tv += d.vat_amount
        Next
        total_exc = Utils.SmartRound(te, 2)
        total_inc = Utils.SmartRound(ti, 2)
        vat_amount = Utils.SmartRound(tv, 2)
        courier_amount_vat = courier_amount_inc - courier_amount_exc
    End Sub

    ''' <summary>
    ''' First failure wins: supplier, warehouse, at least one line, then each line and its
    ''' serials (one per unit returned for serial-numbered items).
    ''' </summary>
    Public Function IsValid() As Boolean
        ClearErrors()
        If Not supplierno.HasValue Then
            SetColumnError("supplierno", "Supplier Required")
            Return False
        End If
        If Not sending_warehouseno.HasValue Then
            SetColumnError("sending_warehouseno", "Warehouse Required")
            Return False
        End If
        If Details.Count = 0 Then
            _error = "No Items to return"
            Return False
        End If
        For Each d In Details
            If Not d.isValid Then
                _error = d.Error
                _errdetailidx = Details.IndexOf(d)
                Return False
            End If
            d.loadStock(False, False)
            If d.Stock.serialno Then
                Dim filled = d.Serials.Where(Function(s) Not String.IsNullOrWhiteSpace(s.serial)).Count
                If filled <> d.quantity Then
                    _error = String.Format("{0}: Serial Numbers Do Not Match Qty", d.description)
                    _errdetailidx = Details.IndexOf(d)
                    Return False
                End If
                For Each s In d.Serials
                    If Not s.IsValid Then
                        _error = String.Format("Serial:{0}", s.Error)
                        Return False
                    End If
                Next
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Posts the return under one RTS audit: stock set aside is first put back, then each line's
    ''' quantity leaves its warehouse at the returned value; the supplier's account is debited with
    ''' the total incl, the stock accounts credited with the values and input VAT reversed. Serials
    ''' are marked returned. Levels are left to Process.
    ''' </summary>
    Private Sub _Process(ddx As MelreDorContext)
        If auditno.HasValue Then Throw New InvalidBizException("Return already processed")
        Details.Load(ddx)
        For Each d In Details
            d.Serials.Load(ddx, False)
            d.Calc()
        Next
        Calc()
        If Not IsValid() Then Throw New InvalidBizException(_error)

        ddx.BeginSave()
        ddx.Save(Me)
        Dim an As Integer = CInt(ddx.getAuditNo("RTS", rtsno))

        For Each d In Details
            d.quantity_moved = 0
        Next
        ProcessMoveStock(ddx)

        Dim postdate As Date = If(datum.HasValue, datum.Value.Date, Date.Today)
        Dim stockGL As New GLGrouperClass
        Dim vatGL As New GLGrouperClass
        For Each d In Details
            d.loadStock(False, False)
            d.loadUnit(False, False)
            Dim sd As New Stdetail
            sd.auditno = an
            sd.module_ = "RTS"
            sd.docrefno = rtsno
            sd.stdate = postdate
            sd.editdate = DateTime.Now
            sd.usereditno = ddx.ActiveUserNo
            sd.branchno = branchno
            sd.projectno = projectno
            sd.supplierno = supplierno
            sd.suppinvno = supplier_docno
            sd.stockno = d.stockno
            sd.unitno = d.unitno
            sd.lotno = d.lotno
            sd.warehouseno = Utils.coalesce(d.sending_warehouseno, sending_warehouseno)
            sd.vatno = d.vatno
            sd.qty = -d.quantity
            sd.unitprice = d.unit_price_exc
            sd.costprice = If(d.quantity = 0, 0, Math.Round(d.line_total_exc / d.quantity, 4))
            sd.credit = d.line_total_exc
            sd.description = String.Format("Return #{0} {1}", rtsno, d.description)
            sd.is_consignment = d.Stock.is_consignment
            ddx.Save(sd)

            d.Stock.loadGroup(False, False)
            Dim acc As Integer = Utils.coalesce(d.accountno_stock, d.Stock.Group.accountno_stock, ddx.Config.GL_Stock)
            stockGL.Add(acc, d.line_total_exc, 0, 0)
            If d.vat_amount <> 0 AndAlso d.vatno.HasValue Then
                d.loadVat(False, False)
                vatGL.Add(d.Vat(ddx), d.vat_amount, d.vatno.Value, d.vat_amount)
            End If

            For Each s In d.Serials
                If String.IsNullOrWhiteSpace(s.serial) Then Continue For
                Dim sn = St_Serial_Number.ForSerialAndStockNo(ddx, s.serial, d.stockno)
                sn.rtsno = rtsno
                sn.warehouseno = Nothing
                sn.memo = String.Format("Returned RTS#{0}", rtsno)
                ddx.Save(sn)
            Next
        Next

        Dim cr As New Crdetail
        cr.auditno = an
        cr.branchno = branchno
        cr.creditorno = supplierno
        cr.module_ = "RTS"
        cr.docrefno = rtsno
        cr.purdate = postdate
        cr.editdate = DateTime.Now
        cr.reference = supplier_docno
        cr.description = String.Format("Return #{0}", rtsno)
        cr.debit = total_inc
        ddx.Save(cr)

        PostGL(ddx, an, postdate, ddx.Config.GL_Creditor_Control, total_inc, Nothing, 0)
        For Each acc In stockGL.costsList
            PostGL(ddx, an, postdate, acc.GlAccNo, -acc.Amount, Nothing, 0)
        Next
        For Each acc In vatGL.costsList
            PostGL(ddx, an, postdate, acc.GlAccNo, -acc.Amount, acc.VatNo, -acc.VatAmount)
        Next
        ' Line rounding can leave the VAT/excl split a cent off the incl total; the stock side takes it.
        Dim gap As Decimal = total_inc - Details.Sum(Function(x) x.line_total_exc) - Details.Sum(Function(x) x.vat_amount)
        If gap <> 0 AndAlso stockGL.costsList.Count > 0 Then PostGL(ddx, an, postdate, stockGL.costsList(0).GlAccNo, -gap, Nothing, 0)

        BValidation.AssertCheckAudit(ddx, an)
        auditno = an
        sent = True
        is_pending = False
        ddx.Save(Me)
        Details.Save(ddx)
        ddx.EndSave()
    End Sub

    Private Sub PostGL(ddx As MelreDorContext, an As Integer, postdate As Date, accountno As Integer, value As Decimal, vatno As Integer?, vatamount As Decimal)
        If value = 0 Then Return
        Dim gl As New Gldetail
        gl.auditno = an
        gl.module_ = "RTS"
        gl.docrefno = rtsno
        gl.dbcrno = supplierno
        gl.accountno = accountno
        gl.gldate = postdate
        gl.editdate = DateTime.Now
        gl.usereditno = ddx.ActiveUserNo
        gl.branchno = branchno
        gl.projectno = projectno
        gl.reference = supplier_docno
        gl.description = String.Format("Return #{0}", rtsno)
        gl.vatno = vatno
        gl.vatamount = vatamount
        If value > 0 Then gl.debit = value Else gl.credit = -value
        ddx.Save(gl)
    End Sub

    ''' <summary>
    ''' Brings the stock set aside for a pending return in line with each line's quantity_moved:
    ''' the change since last saved moves out of the line's warehouse into no warehouse (the item's
    ''' total and value stay, at its current cost), or back.
    ''' </summary>
    Public Sub ProcessMoveStock(ddx As MelreDorContext)
        ddx.BeginSave()
        ddx.Save(Me)
        Dim an As Integer? = Nothing
        For Each d In Details
            Dim before As Decimal = 0
            If d._fromDB IsNot Nothing AndAlso d._fromDB.ContainsKey("quantity_moved") AndAlso d._fromDB("quantity_moved") IsNot Nothing Then before = CDec(d._fromDB("quantity_moved"))
            Dim delta As Decimal = d.quantity_moved - before
            If delta <> 0 Then
                If Not an.HasValue Then an = CInt(ddx.getAuditNo("RTS Move", rtsno))
                d.loadStock(False, False)
                d.loadUnit(False, False)
                Dim cost As Decimal = Utils.SmartRound(d.Stock.CostForValue(d.Unit), 4)
                For Each wh In New Integer?() {Utils.coalesce(d.sending_warehouseno, sending_warehouseno), Nothing}
                    Dim q As Decimal = If(wh.HasValue, -delta, delta)
                    Dim sd As New Stdetail
                    sd.auditno = an
                    sd.module_ = "RTS"
                    sd.docrefno = rtsno
                    sd.stdate = Date.Today
                    sd.editdate = DateTime.Now
                    sd.usereditno = ddx.ActiveUserNo
                    sd.branchno = branchno
                    sd.stockno = d.stockno
                    sd.unitno = d.unitno
                    sd.lotno = d.lotno
                    sd.warehouseno = wh
                    sd.qty = q
                    sd.costprice = cost
                    sd.description = String.Format("Return #{0} {1}", rtsno, If(delta > 0, "Set Aside", "Put Back"))
                    Dim value As Decimal = Utils.SmartRound(Math.Abs(q * cost), 2)
                    If q > 0 Then sd.debit = value Else sd.credit = value
                    ddx.Save(sd)
                Next
            End If
            ddx.Save(d)
        Next
        ddx.EndSave()
    End Sub

End Class

Partial Public Class St_Return_To_Supplier_Detail

    ''' <summary>
    ''' Line value: quantity times the excl price less the line discount, VAT at the line's rate.
    ''' </summary>
    Public Sub Calc()
        Dim gross As Decimal = quantity * unit_price_exc
        discount_amount = Utils.SmartRound(gross * discount_perc / 100, 2)
        line_total_exc = Utils.SmartRound(gross - discount_amount, 2)
        If vatno.HasValue AndAlso _ddx IsNot Nothing Then
            loadVat(False, False)
            vat_amount = Utils.SmartRound(Vat.amountFromExclusive(line_total_exc, False), 2)
            unit_price_inc = Vat.InclusiveFromExclusive(unit_price_exc, True, 2)
        Else
            vat_amount = 0
            unit_price_inc = unit_price_exc
        End If
        line_total_inc = line_total_exc + vat_amount
    End Sub

    ''' <summary>
    ''' The returned quantity in the item's main and buying units.
    ''' </summary>
    Public Sub CalcQtyInUnits()
        If Not stockno.HasValue OrElse Not unitno.HasValue OrElse _ddx Is Nothing Then Return
        loadStock(False, False)
        loadUnit(False, False)
        Dim baseqty As Decimal = quantity * Unit.unit_quantity
        Stock.loadMain_Unit(False, False)
        If Stock.Main_Unit IsNot Nothing AndAlso Stock.Main_Unit.unit_quantity <> 0 Then Quantity_In_MainUnit = baseqty / Stock.Main_Unit.unit_quantity
        Stock.loadBuying_Unit(False, False)
        If Stock.Buying_Unit IsNot Nothing AndAlso Stock.Buying_Unit.unit_quantity <> 0 Then Quantity_In_SupplierUnit = baseqty / Stock.Buying_Unit.unit_quantity
    End Sub

    ''' <summary>
    ''' Finds or creates the lot for the line's lot reference; no reference clears the lot.
    ''' </summary>
    Private Sub SaveLoadLot()
        If Not String.IsNullOrEmpty(lot_reference) AndAlso stockno.HasValue Then
            If isloadedLot() AndAlso Lot.lot_reference = lot_reference Then Return
            loadStock(False, False)
            setLot(Stock_Lot.FindOrCreate(_ddx, stockno.Value, lot_reference, Stock.supplierno))
        Else
            setLot(Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Keeps the serial rows one per unit returned for serial-numbered items, redoes the line
    ''' value and quantities and tells the return.
    ''' </summary>
    Private Sub St_Return_To_Supplier_Detail_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        If __LoadingMode OrElse _ddx Is Nothing Then Return
        Select Case e.PropertyName
            Case "quantity", "unit_price_exc", "discount_perc", "vatno", "unitno"
                SuspendPropertyChangeEvent()
                Try
                    If e.PropertyName = "quantity" Then EnsureSerials()
                    Calc()
                    CalcQtyInUnits()
                Finally
                    ResumePropertyChangeEvent()
                End Try
                If isloadedRts() Then Rts.DetailChanged(e.PropertyName)
        End Select
    End Sub

    Private Sub EnsureSerials()
        If Not stockno.HasValue Then Return
        loadStock(False, False)
        If Not Stock.serialno Then Return
        If Not Serials.IsLoaded Then Serials.Load(_ddx, False)
        Dim needed As Integer = CInt(Math.Abs(quantity))
        While Serials.Count < needed
            Dim s As New St_Return_To_Supplier_Serial
            s.Init(_ddx)
            s.setRtsdetail(Me)
            Serials.Add(s)
        End While
        While Serials.Count > needed
            Serials.RemoveAt(Serials.Count - 1)
        End While
    End Sub

End Class

Partial Public Class St_Return_To_Supplier_Serial

    ''' <summary>
    ''' A serial must be filled in, and under strict serial settings exist for the item.
    ''' </summary>
    Public Function IsValid() As Boolean
        ClearErrors()
        If String.IsNullOrWhiteSpace(serial) Then
            SetColumnError("serial", "Empty")
            Return False
        End If
        If _ddx IsNot Nothing AndAlso _ddx.Config.Stock_Serial_Strict AndAlso isloadedRtsdetail() Then
            If Not St_Serial_Number.SerialExists(_ddx, Rtsdetail.stockno, serial) Then
                SetColumnError("serial", "Serial Number Does Not Exist")
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' A serial that is not on record for the item, or already returned or lost, is worth a
    ''' warning.
    ''' </summary>
    Public Function GetWarnings() As List(Of String)
        Dim lst As New List(Of String)
        If String.IsNullOrWhiteSpace(serial) OrElse _ddx Is Nothing OrElse Not isloadedRtsdetail() Then Return lst
        Dim sn = St_Serial_Number.ForSerialAndStockNoNoCreate(_ddx, serial, Rtsdetail.stockno)
        If sn Is Nothing Then
            lst.Add(String.Format("Serial {0} not on record", serial))
        ElseIf sn.is_lost Then
            lst.Add(String.Format("Serial {0} is marked lost", serial))
        ElseIf sn.rtsno.HasValue AndAlso sn.rtsno <> Rtsdetail.rtsno Then
            lst.Add(String.Format("Serial {0} already returned (RTS#{1})", serial, sn.rtsno))
        End If
        Return lst
    End Function

End Class

End Namespace
