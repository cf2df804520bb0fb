Imports AppCore
Imports melredor.GL

Namespace Stock

Partial Public Class St_Adjustment

    ''' <summary>
    ''' The line for the item and unit, added when there is none.
    ''' </summary>
    Public Function FindOrAddLine(stockno As Integer, unitno As Integer?) As St_Adjustment_Detail
        For Each d In Details
            If d.stockno = stockno AndAlso (Not unitno.HasValue OrElse d.unitno = unitno) Then Return d
        Next
        Return addLine(stockno, unitno)
    End Function

    ''' <summary>
    ''' Posts the adjustment under one SADJ audit: per line a stock movement for the quantity
    ''' change at the new cost, and for a cost change the on-hand taken out at the current cost and
    ''' put back at the new one (so the average cost follows). Serials move with the quantity.
    ''' The value goes to the item group's stock account against the adjustment's account (else
    ''' the group's, else the configured one); consignment stock moves without ledger entries.
    ''' Levels and average cost are recalculated per item after the commit.
    ''' </summary>
    Public Sub Process(ddx As MelreDorContext)
        If auditno.HasValue Then Throw New InvalidBizException("Adjustment already processed")
        If Not isValid() Then Throw New InvalidBizException(_error)
        Calc()

        Dim module_ As String = "SADJ"
        Dim postdate As Date = If(datum.HasValue, datum.Value.Date, Date.Today)
        Dim editdate As Date = Date.Now
        Dim stocknos As New List(Of Integer)
        Dim posting_accList As New GLGrouperClass
        Dim negative_accList As New GLGrouperClass

        Try
            ddx.BeginSave()
            Dim an As Integer = CInt(ddx.getAuditNo(module_))
            ddx.Save(Me)
            Dim row_count As Integer = 0
            For Each line In Details
                row_count += 1
                RaiseEvent ProcessProgress(String.Format("{0} of {1}", row_count, Details.Count))
                line.setStadj(Me)
                ddx.Save(line)
                line.loadStock(False, False)
                Dim stk As Stmaster = line.Stock
                If Not stocknos.Contains(stk.stockno) Then stocknos.Add(stk.stockno)
                Dim value As Decimal = 0

                Dim cost_qty As Decimal = Math.Max(line.onhand, line.onhand_global)
                If line.CostpriceDiff <> 0 AndAlso cost_qty > 0 Then
                    Dim outval As Decimal = Utils.SmartRound(cost_qty * line.current_costprice, 2)
                    Dim inval As Decimal = outval + line.AdjustmentCostCostPriceChange
                    If stk.is_consignment Then
                        outval = 0
                        inval = 0
                    End If
                    NewStdetail(ddx, line, an, module_, postdate, editdate, -cost_qty, line.current_costprice, -outval, "Cost Price Change")
                    NewStdetail(ddx, line, an, module_, postdate, editdate, cost_qty, line.costprice, inval, "Cost Price Change")
                    value += inval - outval
                End If

                If line.quantitydiff <> 0 Then
                    NewStdetail(ddx, line, an, module_, postdate, editdate, line.quantitydiff, line.costprice, line.AdjustmentCostQty, If(line.quantitydiff > 0, "Stock Adjustment Gain", "Stock Adjustment Loss"))
                    value += line.AdjustmentCostQty
                    If stk.serialno Then
                        line.Serials.Load(ddx, False)
                        For Each sn In line.Serials
                            If String.IsNullOrWhiteSpace(sn.serial) Then Continue For
                            Dim serial = St_Serial_Number.ForSerialAndStockNo(ddx, sn.serial, stk.stockno)
                            serial.stadjno = stadjno
                            serial.warehouseno = warehouseno
                            serial.is_lost = line.quantitydiff < 0
                            serial.memo = String.Format("{0} Adj#{1}", If(line.quantitydiff > 0, "Gain", "Loss"), stadjno)
                            ddx.Save(serial)
                        Next
                    End If
                End If

                If Not stk.is_consignment AndAlso value <> 0 Then
                    stk.loadGroup(False, False)
                    posting_accList.Add(Utils.coalesce(stk.Group.accountno_stock, ddx.Config.GL_Stock), value, 0, 0)
                    negative_accList.Add(Utils.coalesce(accountno, stk.Group.accountno_stockadj, ddx.Config.GL_Stock_Adjustment), value, 0, 0)
                End If
            Next

            RaiseEvent ProcessProgress("GL Entries")
            For Each acc In posting_accList.costsList
                If acc.Amount = 0 Then Continue For
                NewGldetail(ddx, an, module_, postdate, editdate, acc.GlAccNo, acc.Amount)
            Next
            For Each acc In negative_accList.costsList
                If acc.Amount = 0 Then Continue For
                NewGldetail(ddx, an, module_, postdate, editdate, acc.GlAccNo, -acc.Amount)
            Next

            BValidation.AssertCheckAudit(ddx, an)
            auditno = an
            ddx.Save(Me)
            ddx.EndSave()
        Catch ex As Exception
            auditno = Nothing
            RaiseEvent ProcessProgress("Reverting changes")
            ddx.RollbackTransaction()
            Throw
        End Try

        Dim i As Integer = 0
        For Each sno In stocknos
            i += 1
            RaiseEvent ProcessProgress(String.Format("Calc Stock Level: {0} of {1}", i, stocknos.Count))
            StMasterStatic.CalcStockLevels(ddx, sno, True)
        Next
    End Sub

    ''' <summary>
    ''' One movement of the line's item; value is signed (above 0 a debit).
    ''' </summary>
    Private Sub NewStdetail(ddx As MelreDorContext, line As St_Adjustment_Detail, an As Integer, module_ As String, postdate As Date, editdate As Date, qty As Decimal, costprice As Decimal, value As Decimal, description As String)
        Dim sd As New Stdetail
        sd.auditno = an
        sd.module_ = module_
        sd.docrefno = stadjno
        sd.stdate = postdate
        sd.editdate = editdate
        sd.usereditno = ddx.ActiveUserNo
        sd.branchno = branchno
        sd.projectno = projectno
        sd.warehouseno = warehouseno
        sd.stockno = line.stockno
        sd.unitno = line.unitno
        sd.lotno = line.lotno
        sd.qty = qty
        sd.costprice = costprice
        sd.description = description
        sd.is_consignment = line.Stock.is_consignment
        If value >= 0 Then sd.debit = value Else sd.credit = -value
        ddx.Save(sd)
    End Sub

    Private Sub NewGldetail(ddx As MelreDorContext, an As Integer, module_ As String, postdate As Date, editdate As Date, accountno As Integer, value As Decimal)
        Dim gl As New Gldetail
        gl.auditno = an
        gl.module_ = module_
        gl.docrefno = stadjno
        gl.accountno = accountno
        gl.gldate = postdate
        gl.editdate = editdate
        gl.usereditno = ddx.ActiveUserNo
        gl.branchno = branchno
        gl.projectno = projectno
        gl.description = String.Format("Stock Adjustment {0}", stadjno)
        If value >= 0 Then gl.debit = value Else gl.credit = -value
        ddx.Save(gl)
    End Sub

End Class

Partial Public Class St_Adjustment_Detail

    ''' <summary>
    ''' Takes on hand (adjustment warehouse and global) and current cost from the item, in this
    ''' line's unit; the line starts with no change: quantity = on hand, new cost = current cost.
    ''' </summary>
    Public Sub Reset()
        If Not stockno.HasValue Then Return
        loadStock(False, False)
        If Not unitno.HasValue Then unitno = Stock.main_unitno
        loadUnit(False, False)
        Dim uq As Decimal = If(Unit Is Nothing OrElse Unit.unit_quantity = 0, 1D, Unit.unit_quantity)
        Dim whno As Integer? = Nothing
        If isloadedStadj() Then whno = Stadj.warehouseno
        SuspendPropertyChangeEvent()
        onhand = Stock.Calculated_InStock_Warehouse(_ddx, whno) / uq
        onhand_global = Stock.Calculated_InStock_Global_Stdetail(_ddx) / uq
        current_costprice = Utils.SmartRound(Stock.CostForValue(Unit), 2)
        costprice = current_costprice
        quantity = onhand
        quantitydiff = 0
        adjustmentcost = 0
        ResumePropertyChangeEvent()
        PropertyHasChanged("NotSet")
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

    Private Sub St_Adjustment_Detail_AfterLoad() Handles Me.AfterLoad
        Serials.Load(Nothing, False)
    End Sub

    Private _inChange As Boolean = False

    ''' <summary>
    ''' The new quantity and the change follow each other (change = quantity - on hand), the
    ''' serial rows follow the size of the change, and the line value is redone; a new item or
    ''' unit resets the line.
    ''' </summary>
    Private Sub St_Adjustment_Detail_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        If _inChange OrElse __LoadingMode Then Return
        _inChange = True
        Try
            Select Case e.PropertyName
                Case "stockno", "unitno"
                    If _ddx IsNot Nothing AndAlso stockno.HasValue AndAlso unitno.HasValue Then Reset()
                Case "quantity"
                    quantitydiff = quantity - onhand
                Case "quantitydiff"
                    quantity = onhand + quantitydiff
            End Select
            If e.PropertyName = "quantity" OrElse e.PropertyName = "quantitydiff" Then EnsureSerials()
            If stockno.HasValue AndAlso _ddx IsNot Nothing AndAlso e.PropertyName <> "adjustmentcost" Then
                adjustmentcost = AdjustmentCostQty + AdjustmentCostCostPriceChange
                If isloadedStadj() Then Stadj.Calc()
            End If
        Finally
            _inChange = False
        End Try
    End Sub

    ''' <summary>
    ''' Serial-numbered items keep one serial row per unit of change, added or dropped at the end.
    ''' </summary>
    Private Sub EnsureSerials()
        If Not stockno.HasValue OrElse _ddx Is Nothing Then Return
        loadStock(False, False)
        If Not Stock.serialno Then Return
        If Not Serials.IsLoaded Then Serials.Load(_ddx, False)
        Dim needed As Integer = CInt(Math.Abs(quantitydiff))
        While Serials.Count < needed
            Dim s As New St_Adjustment_Serial
            s._ddx = _ddx
            s.setStadjdetail(Me)
            Serials.Add(s)
        End While
        While Serials.Count > needed
            Serials.RemoveAt(Serials.Count - 1)
        End While
    End Sub

End Class

End Namespace
