' Models a stock transfer between warehouses and carries it from draft to booked movements. An
' order is filled by Init or one of the InitFrom routines (job card, goods receiving, imported
' JSON file) or by ReversedCopy, and is then checked by isValid. It is then approved, sent and
' received. Send and Receive each run inside one save transaction: they write stock detail rows,
' plus GL rows for external orders, all under one WTO audit number, and they recalculate stock
' levels only after the commit. The context in _ddx is set by Init, Send and Receive and is later
' used by addLine, isValid and the line objects, so one of those must run before lines are added.
' An internal order must be sent before it can be received.
Imports System.IO
Imports AppCore.CSVWriter.Files
Imports Newtonsoft.Json
Imports System.ComponentModel
Imports System.Xml
Imports ServiceStack.Text

Namespace Stock

Public Class Stock_Wh_Transfer_Order
    Inherits melredor.DD.Stock.Stock_Wh_Transfer_Order

    ''' <summary>
    ''' Line collection bound to this order through the "orderno" column; it is declared WithEvents
    ''' so that Details_ItemChanged can see edits to lines.
    ''' </summary>
    Public WithEvents Details As New MelreDorDetailBindingList(Of Stock_Wh_Transfer_Order, Stock_Wh_Transfer_Order_Detail)("orderno", Me)

    Sub New()
    End Sub

    ''' <summary>
    ''' Sets the defaults for a new order: the user's default warehouse and branch as sender, the
    ''' configured transit warehouse, creation user and time. The context stored here is the one
    ''' addLine later uses to load items.
    ''' </summary>
    Public Sub Init(ByVal ddx As MelreDorContext)
        _ddx = ddx

        Details.NewMaster()

        sending_warehouseno = ddx.DefaultWarehouseno
        sending_branchno = ddx.DefaultBranch.branchno
        ' The config integer is used as a condition, so only a nonzero configured value is copied;
        ' zero leaves transit_warehouseno as it was.
        If ddx.Config.getConfigInt("stock.warehouse.transfer.transit_warehouseno") Then
            transit_warehouseno = ddx.Config.getConfigInt("stock.warehouse.transfer.transit_warehouseno")
        End If
        description = ""
        is_external = False
        created_datetime = DateTime.Now
        created_userno = ddx.ActiveUserNo

    End Sub

    ''' <summary>
    ''' Builds an order that supplies a job card: the job's sending warehouse becomes the receiver.
    ''' Only job lines with a physical stock item are copied, and only as requested quantities, so
    ''' nothing counts as sent yet.
    ''' </summary>
    Public Sub InitFromJob(ByVal ddx As MelreDorContext, ByVal job As Jobcard_.Jobcard)
        Init(ddx)

        receiving_warehouseno = job.sending_warehouseno

        description = String.Format("For Job #{0}", job.jobno)
        jobcardno = job.jobno
        job.Details.Load()
        Dim wtoDetail As Stock_Wh_Transfer_Order_Detail
        For Each detail In job.Details
            If detail.stockno.HasValue Then
                If detail.Stock.IsStockPhysical Then
                    wtoDetail = addLine(detail.stockno)
                    wtoDetail.unitno = detail.stock_unitno
                    wtoDetail.quantity_requested = detail.quantity
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds an order that moves received goods onward from the GRN's receiving warehouse. Each
    ''' physical line gets the arrived quantity as both requested and sent, so the order can be sent
    ''' as it stands. The receiving side is left for the user to fill in.
    ''' </summary>
    Public Sub InitFromGRN(ByVal ddx As MelreDorContext, ByVal grn As St_Goods_Receiving)
        Init(ddx)

        sending_warehouseno = grn.receiving_warehouseno

        description = String.Format("For GRN #{0}", grn.grvno)
        grn.Details.Load()
        Dim wtoDetail As Stock_Wh_Transfer_Order_Detail
        For Each detail In grn.Details
            If detail.stockno.HasValue Then
                If detail.Stock.IsStockPhysical Then
                    wtoDetail = addLine(detail.stockno)
                    wtoDetail.unitno = detail.unitno
                    wtoDetail.quantity_requested = detail.quantity_arrived
                    wtoDetail.quantity_sent = detail.quantity_arrived
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Loads the item through the stored context and hands it to the Stmaster overload, so Init
    ''' must have run first.
    ''' </summary>
    Function addLine(ByVal stockno As Integer) As Stock_Wh_Transfer_Order_Detail
        Dim stock As Stmaster = _ddx.Load(Of Stmaster)(stockno)
        Return Me.addLine(stock)
    End Function

    ''' <summary>
    ''' Returns the first line for the item, or Nothing when none exists. No line is created.
    ''' </summary>
    Function findLine(ByVal stockno As Integer) As Stock_Wh_Transfer_Order_Detail
        For Each d In Details
            If d.stockno = stockno Then
                Return d
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Same search as findLine, but it appends a new line when the item is absent, so repeated
    ''' calls for one item reuse the same line.
    ''' </summary>
    Function findOrAddLine(ByVal stockno As Integer) As Stock_Wh_Transfer_Order_Detail
        For Each d In Details
            If d.stockno = stockno Then
                Return d
            End If
        Next
        Return Me.addLine(stockno)
    End Function

    ''' <summary>
    ''' Every way of adding a line ends here, so a sent order rejects new items whichever overload
    ''' was called.
    ''' </summary>
    Function addLine(ByVal stock As Stmaster) As Stock_Wh_Transfer_Order_Detail
        If is_sent Then
            Throw New InvalidBizException("Sent - Can't Add Items")
        End If

        Dim detail As New Stock_Wh_Transfer_Order_Detail
        detail.Init(_ddx, Me, stock)
        Details.Add(detail)

        Return detail
    End Function

    ''' <summary>
    ''' When True, an internal order that has not been sent passes validation without a transit
    ''' warehouse.
    ''' </summary>
    Public Property OmitTransitOK As Boolean = False

    ''' <summary>
    ''' Checks run in order and stop at the first failure. Header errors go to SetColumnError, while
    ''' line and count errors go to _error. ApprovalCheck=False skips only the approval requirement
    ''' at the end.
    ''' </summary>
    Function isValid(Optional ByVal ApprovalCheck As Boolean = True) As Boolean
        ClearErrors()

        If is_external Then
            ' An external order needs only one side, because the other side is the external GL
            ' account.
            If sending_warehouseno Is Nothing And receiving_warehouseno Is Nothing Then
                SetColumnError("sending_warehouseno", "Sending or Receiving Warehouse Required")
                SetColumnError("receiving_warehouseno", "Sending or Receiving Warehouse Required")
                Return False
            End If
            If sending_branchno Is Nothing And receiving_branchno Is Nothing Then
                SetColumnError("sending_branchno", "Sending or Receiving Branch Required")
                SetColumnError("receiving_branchno", "Sending or Receiving Branch Required")
                Return False
            End If
            If external_accountno Is Nothing Then
                SetColumnError("external_accountno", "External Transfer GL Account Required")
                Return False
            End If
        Else
            If Not is_sent Then
                If sending_warehouseno Is Nothing Then
                    SetColumnError("sending_warehouseno", "Sending Warehouse Required")
                    Return False
                End If
                If sending_branchno Is Nothing Then
                    SetColumnError("sending_branchno", "Sending Branch Required")
                    Return False
                End If
                If OmitTransitOK Then
                Else
                    If transit_warehouseno Is Nothing Then
                        SetColumnError("transit_warehouseno", "Transit Warehouse Required")
                        Return False
                    End If
                End If

                ' These are Nullable comparisons, so a missing transit warehouse makes the result
                ' Nothing and the check is skipped. With transit 5 and receiving 5 the error is
                ' set; with no transit it is not.
                If transit_warehouseno = receiving_warehouseno Then
                    SetColumnError("transit_warehouseno", "Transit/Receiving Warehouse Can't Be The Same")
                    SetColumnError("receiving_warehouseno", "Transit/Receiving Warehouse Can't Be The Same")
                    Return False
                End If

                If transit_warehouseno = sending_warehouseno Then
                    SetColumnError("transit_warehouseno", "Transit/Sending Warehouse Can't Be The Same")
                    SetColumnError("sending_warehouseno", "Transit/Sending Warehouse Can't Be The Same")
                    Return False
                End If

                If receiving_warehouseno Is Nothing Then
                    SetColumnError("receiving_warehouseno", "Receiving Warehouse Required")
                    Return False
                End If
                If receiving_branchno Is Nothing Then
                    SetColumnError("receiving_branchno", "Receiving Branch Required")
                    Return False
                End If
            Else
                ' Once an order is sent, one warehouse may serve as both sender and receiver, but
                ' only when stock went through a transit warehouse.
                If receiving_warehouseno Is Nothing Then
                    SetColumnError("receiving_warehouseno", "Receiving Warehouse Required")
                    Return False
                End If
                If receiving_branchno Is Nothing Then
                    SetColumnError("receiving_branchno", "Receiving Branch Required")
                    Return False
                End If
                If sending_warehouseno = receiving_warehouseno And transit_warehouseno Is Nothing Then
                    SetColumnError("sending_warehouseno", "Sending/Receiving Warehouse Can't Be The Same With No Transit Warehouse")
                    SetColumnError("receiving_warehouseno", "Sending/Receiving Warehouse Can't Be The Same With No Transit Warehouse")
                    Return False
                End If
            End If
        End If

        ' An order without lines is rejected in every state, external or internal, sent or not.
        If Details.Count = 0 Then
            _error = "No Items on Order"
            Return False
        End If

        For Each detail In Details
            If Not detail.isValid Then
                _error = detail.Error
                Return False
            End If
        Next

        If Not is_sent Then
            ' Approval is required unless the config key is set to false, and it is asked only
            ' before sending.
            If ApprovalCheck AndAlso _ddx.Config.getConfigBool("stock.warehouse.transfer.approval", True) Then
                If Not is_approved Then
                    SetColumnError("", "Approval Required")
                    Return False
                End If

            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns advisory messages that do not block saving. When the lines are not loaded it returns
    ''' an empty list, even for the header-only same-warehouse check.
    ''' </summary>
    Function GetWarnings() As List(Of String)
        Dim lst As New List(Of String)
        If Not Details.IsLoaded Then
            Return lst
        End If

        If is_sent Then
            If sending_warehouseno = receiving_warehouseno Then
                lst.Add("Sending and Receiving Warehouse is the same")
            End If
        End If
        If is_external Then
            For Each line In Details
                ' External orders post value to GL, so a zero cost line would move stock with no
                ' value posted.
                If line.costprice = 0 Then
                    lst.Add(String.Format("{0}[{1}] Zero/0 Cost Price", line.stcode, line.description))
                End If
            Next
        End If


        Return lst
    End Function

    ''' <summary>
    ''' Validates with ApprovalCheck=False, because the approval being given here would otherwise
    ''' make validation fail.
    ''' </summary>
    Public Sub Approve(ByVal ddx As MelreDorContext)
        If Not isValid(False) Then
            Throw New InvalidBizException([Error])
        End If

        If is_sent Then
            Throw New InvalidBizException("Already Sent")
        End If

        ' Self-approval is allowed unless the config key turns it off, in which case the creating
        ' user is refused.
        If Not ddx.Config.getConfigBool("stock.warehouse.transfer.can_approve_own", True) Then
            If ddx.ActiveUserNo = created_userno Then
                Throw New InvalidBizException("Can't approve own")
            End If
        End If

        Try
            ddx.BeginSave()

            is_approved = True
            approvedbyno = ddx.ActiveUserNo
            approved_datetime = DateTime.Now
            ddx.Save(Me)

            ddx.EndSave()
        Catch ex As Exception
            ' On any failure the transaction is rolled back and the exception is rethrown. The
            ' in-memory is_approved is left as set.
            ddx.RollbackTransaction()
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Sends the order: each line's sent quantity leaves the sending warehouse and, with a
    ''' transit warehouse, goes into transit. An external order posts its value from the item
    ''' group's stock account to the external account. Approval is checked only when asked, so
    ''' orders made and moved in one step (packing) can send. Levels are recalculated per item
    ''' after the commit.
    ''' </summary>
    Public Sub Send(ByVal ddx As MelreDorContext, Optional ByVal ApprovalCheck As Boolean = False)
        If is_sent Then Throw New InvalidBizException("Already Sent")
        _ddx = ddx
        ' Lines are reloaded through the given context before validation, so the checks and
        ' movements see the stored lines.
        Details.Load(ddx)
        If Not isValid(ApprovalCheck) Then Throw New InvalidBizException([Error])
        Try
            ddx.BeginSave()
            ddx.Save(Me)
            ' One audit number ties together every stock and GL row written by this send.
            Dim an As Integer = CInt(ddx.getAuditNo("WTO"))
            For Each line In Details
                ' Lines with nothing sent are skipped completely, including their serials.
                If line.quantity_sent = 0 Then Continue For
                ' Stock leaves the sender as a negative quantity. With sent 3 at cost 10 this
                ' writes -3 with a credit of 30 at the sending warehouse, and +3 with a debit of
                ' 30 at transit when a transit warehouse is set.
                MoveStock(ddx, an, line, sending_warehouseno, -line.quantity_sent, "Transfer Sent")
                If is_external Then
                    PostExternal(ddx, an, line, -line.quantity_sent)
                ElseIf transit_warehouseno.HasValue Then
                    MoveStock(ddx, an, line, transit_warehouseno, line.quantity_sent, "Transfer In Transit")
                End If
                ' Serials of an external order get no warehouse. Internal serials go to transit,
                ' or to Nothing when no transit is set.
                MoveSerials(ddx, line, False, If(is_external, Nothing, transit_warehouseno))
            Next
            is_sent = True
            send_datetime = DateTime.Now
            send_userno = ddx.ActiveUserNo
            ' The first audit number is kept, so an order sent and then received keeps the number
            ' from its send.
            If Not auditno.HasValue Then auditno = an
            ' Runs inside the transaction, so a failed audit check rolls back every row written
            ' above.
            BValidation.AssertCheckAudit(ddx, an)
            ddx.Save(Me)
            Details.Save(ddx)
            ddx.EndSave()
        Catch ex As Exception
            ' The in-memory flag is reset to match the rolled-back data, so the same object can
            ' try Send again.
            is_sent = False
            ddx.RollbackTransaction()
            Throw
        End Try
        ' Runs after the commit and outside the Try, so a failure here leaves the send committed.
        UpdateLevels(ddx)
    End Sub

    ''' <summary>
    ''' Receives the order: each line's received quantity (the sent quantity when none is given)
    ''' comes into the receiving warehouse; what was sent leaves transit, and a difference
    ''' between received and sent is taken from, or given back to, the sending warehouse. An
    ''' external order needs no send and posts its value from the external account to stock.
    ''' </summary>
    Public Sub Receive(ByVal ddx As MelreDorContext, Optional ByVal ApprovalCheck As Boolean = False)
        If is_received Then Throw New InvalidBizException("Already Received")
        If Not is_sent AndAlso Not is_external Then Throw New InvalidBizException("Not Sent")
        _ddx = ddx
        Details.Load(ddx)
        ' A line with no received quantity takes its sent quantity, and all its serials are then
        ' marked received. A line given an explicit quantity keeps its serial flags as the user
        ' set them.
        For Each line In Details
            If line.quantity_received = 0 Then
                line.quantity_received = line.quantity_sent
                For Each sr As Stock_Wh_Transfer_Serial In line.Serials
                    sr.is_received = True
                Next
            End If
        Next
        If Not isValid(ApprovalCheck) Then Throw New InvalidBizException([Error])
        Try
            ddx.BeginSave()
            ddx.Save(Me)
            Dim an As Integer = CInt(ddx.getAuditNo("WTO"))
            For Each line In Details
                ' External lines come straight into the receiving warehouse with no transit step.
                ' Zero lines are skipped together with their serials.
                If is_external Then
                    If line.quantity_received = 0 Then Continue For
                    MoveStock(ddx, an, line, receiving_warehouseno, line.quantity_received, "Transfer Received")
                    PostExternal(ddx, an, line, line.quantity_received)
                Else
                    ' Transit is cleared by the sent quantity, whatever was received. With sent 10
                    ' and received 10, transit gets -10 and receiving gets +10.
                    If transit_warehouseno.HasValue AndAlso line.quantity_sent <> 0 Then
                        MoveStock(ddx, an, line, transit_warehouseno, -line.quantity_sent, "Transfer Out Of Transit")
                    End If
                    If line.quantity_received <> 0 Then
                        MoveStock(ddx, an, line, receiving_warehouseno, line.quantity_received, "Transfer Received")
                    End If
                    ' QtyDiff is booked against the sending warehouse with the sign it carries. A
                    ' negative value leaves the sender; a positive value returns to it.
                    If line.QtyDiff <> 0 Then
                        MoveStock(ddx, an, line, sending_warehouseno, line.QtyDiff, "Transfer Difference")
                    End If
                End If
                ' For internal orders this runs even when the line moved nothing, so received
                ' serials still move to the receiving warehouse.
                MoveSerials(ddx, line, True, receiving_warehouseno)
            Next
            is_received = True
            receive_datetime = DateTime.Now
            receive_userno = ddx.ActiveUserNo
            If Not auditno.HasValue Then auditno = an
            BValidation.AssertCheckAudit(ddx, an)
            ddx.Save(Me)
            Details.Save(ddx)
            ddx.EndSave()
        Catch ex As Exception
            ' As in Send, the flag is reset after rollback so that Receive can be retried.
            is_received = False
            ddx.RollbackTransaction()
            Throw
        End Try
        UpdateLevels(ddx)
    End Sub

    ''' <summary>
    ''' One WTO movement of the line's item at its cost price: incoming rows are debits, outgoing
    ''' rows credits.
    ''' </summary>
    Private Sub MoveStock(ddx As MelreDorContext, an As Integer, line As Stock_Wh_Transfer_Order_Detail, warehouseno As Integer?, qty As Decimal, description As String)
        line.loadStock(False, False)
        Dim sd As New Stdetail
        sd.auditno = an
        sd.module_ = "WTO"
        sd.docrefno = orderno
        sd.stdate = Date.Today
        sd.editdate = DateTime.Now
        sd.usereditno = ddx.ActiveUserNo
        ' The branch follows the sign: outgoing rows use the sending branch and incoming rows the
        ' receiving branch, and this includes moves into and out of transit.
        sd.branchno = If(qty < 0, sending_branchno, receiving_branchno)
        sd.warehouseno = warehouseno
        sd.stockno = line.stockno
        sd.unitno = line.unitno
        sd.lotno = line.lotno
        sd.qty = qty
        sd.costprice = line.costprice
        sd.description = String.Format("{0} #{1}", description, orderno)
        sd.is_consignment = line.Stock.is_consignment
        ' The value is the absolute quantity times the cost, rounded to two places. The sign of
        ' qty alone picks debit or credit, and callers never pass zero.
        Dim value As Decimal = Utils.SmartRound(Math.Abs(qty * line.costprice), 2)
        If qty > 0 Then sd.debit = value Else sd.credit = value
        ddx.Save(sd)
    End Sub

    ''' <summary>
    ''' The value of an external movement: stock in debits the item group's stock account and
    ''' credits the external account; stock out the other way round.
    ''' </summary>
    Private Sub PostExternal(ddx As MelreDorContext, an As Integer, line As Stock_Wh_Transfer_Order_Detail, qty As Decimal)
        ' Consignment items and zero-value lines post nothing to GL. Their stock rows are still
        ' written by MoveStock.
        If line.Stock.is_consignment Then Return
        Dim value As Decimal = Utils.SmartRound(Math.Abs(qty * line.costprice), 2)
        If value = 0 Then Return
        line.Stock.loadGroup(False, False)
        ' Uses the item group's stock account, or the general stock account from config when the
        ' group has none.
        Dim stockacc As Integer = Utils.coalesce(line.Stock.Group.accountno_stock, ddx.Config.GL_Stock)
        Dim stockin As Boolean = qty > 0
        ' Writes one balanced pair per line: the stock account row first, then the external
        ' account row. isValid ensures the external account is set for external orders.
        For Each acc In {stockacc, external_accountno.Value}
            Dim gl As New GL.Gldetail
            gl.auditno = an
            gl.module_ = "WTO"
            gl.docrefno = orderno
            gl.accountno = acc
            gl.gldate = Date.Today
            gl.editdate = DateTime.Now
            gl.usereditno = ddx.ActiveUserNo
            gl.branchno = If(stockin, receiving_branchno, sending_branchno)
            gl.description = String.Format("External Transfer #{0} {1}", orderno, line.stcode)
            ' The stock account is debited when stock comes in and the external account when it
            ' goes out. Receiving 4 at cost 5 debits stock 20 and credits the external account 20;
            ' sending reverses both.
            If (acc = stockacc) = stockin Then gl.debit = value Else gl.credit = value
            ddx.Save(gl)
        Next
    End Sub

    ''' <summary>
    ''' Serials of serial-numbered lines follow the stock: on send all rows, on receive the rows
    ''' marked received, get this order and the warehouse they are now in.
    ''' </summary>
    Private Sub MoveSerials(ddx As MelreDorContext, line As Stock_Wh_Transfer_Order_Detail, receiving As Boolean, warehouseno As Integer?)
        ' Only serial-numbered items are handled, and blank serial rows are ignored.
        If Not line.Stock.serialno Then Return
        For Each sr As Stock_Wh_Transfer_Serial In line.Serials
            If String.IsNullOrWhiteSpace(sr.serial) Then Continue For
            If receiving AndAlso Not sr.is_received Then Continue For
            ' Each serial is looked up by its text together with the line's item, then stamped
            ' with this order and its new warehouse.
            Dim sn = St_Serial_Number.ForSerialAndStockNo(ddx, sr.serial, line.stockno)
            sn.wh_transfer_orderno = orderno
            sn.warehouseno = warehouseno
            ddx.Save(sn)
        Next
    End Sub

    ''' <summary>
    ''' Each item is recalculated once, even when it appears on several lines; HashSet.Add returns
    ''' False for repeats.
    ''' </summary>
    Private Sub UpdateLevels(ddx As MelreDorContext)
        Dim done As New HashSet(Of Integer)
        For Each line In Details
            If line.stockno.HasValue AndAlso done.Add(line.stockno.Value) Then
                StMasterStatic.CalcStockLevels(ddx, line.stockno, is_external)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Marks the order as changed when any line changes, so line edits count as a change of the
    ''' master.
    ''' </summary>
    Private Sub Details_ItemChanged() Handles Details.ItemChanged
        PropertyHasChanged("details")
    End Sub

    Private Sub Stock_Wh_Transfer_Order_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles Me.PropertyChanged

        ' An external order has a single real warehouse and branch, so a chosen sending value is
        ' copied to the receiving side.
        If is_external Then
            If e.PropertyName = "sending_branchno" Then
                If sending_branchno IsNot Nothing Then
                    receiving_branchno = sending_branchno
                End If
            End If
            If e.PropertyName = "sending_warehouseno" Then
                If sending_warehouseno IsNot Nothing Then
                    receiving_warehouseno = sending_warehouseno
                End If
            End If
        End If

        Dim ex As Exception
        ' The branch is taken from the chosen warehouse. If the lookup fails, the branch keeps its
        ' previous value.
        If e.PropertyName = "sending_warehouseno" Then
            If sending_warehouseno IsNot Nothing Then
                Try
                    sending_branchno = Sending_Warehouse.GetWarehouseBranchno(_ddx)
                Catch ex
                    'ignore
                End Try
            End If
        End If
        If e.PropertyName = "receiving_warehouseno" Then
            If receiving_warehouseno IsNot Nothing Then
                Try
                    receiving_branchno = Receiving_Warehouse.GetWarehouseBranchno(_ddx)
                Catch ex
                    'ignore
                End Try
            End If
        End If

    End Sub


    ''' <summary>
    ''' Writes the order as indented JSON to STO_&lt;orderno&gt;.sie in the given folder;
    ''' File.CreateText overwrites an existing file. The path is returned.
    ''' </summary>
    Function ExportSIE(ByVal foldername As String) As String
        Dim data = _ToDictionary()

        ' The "STO" tag is what FromSIEExport checks before importing.
        data("__type") = "STO"

        Details.Load()
        data("details") = New List(Of Dictionary(Of String, Object))

        For Each row In Details
            Dim rowData = row._ToDictionary

            ' Item code and unit name are added because the importer resolves items and units by
            ' those names, not by this database's numbers. Lines without an item export them as
            ' null.
            If row.stockno.HasValue Then
                row.loadStock()
                rowData("stcode") = row.Stock.stcode
                rowData("barcode") = row.Stock.barcode

                row.loadUnit()
                rowData("unit_name") = row.Unit.unit_name

            Else
                rowData("stcode") = Nothing
                rowData("barcode") = Nothing
                rowData("unit_name") = Nothing
            End If

            data("details").add(rowData)
        Next

        Dim json = JsonConvert.SerializeObject(data, Newtonsoft.Json.Formatting.Indented)

        Dim fn = System.IO.Path.Combine(foldername, String.Format("STO_{0}.sie", orderno))
        Using fs = System.IO.File.CreateText(fn)
            fs.Write(json)
            fs.Close()
        End Using

        Return fn
    End Function


    ''' <summary>
    ''' Builds and saves a new order that moves the base order's goods back. Warehouses and branches
    ''' are swapped, received and sent quantities are exchanged, and cost prices are kept. The
    ''' transit warehouse comes from Init, not from the base order.
    ''' </summary>
    Public Shared Function ReversedCopy(ByVal ddx As MelreDorContext, ByVal baseWTOno As Integer) As Stock_Wh_Transfer_Order
        Dim baseOTO As Stock_Wh_Transfer_Order = ddx.Load(Of Stock_Wh_Transfer_Order)(baseWTOno)

        baseOTO.Details.Load()

        Dim newwto = New Stock_Wh_Transfer_Order
        newwto.Init(ddx)

        newwto.sending_warehouseno = baseOTO.receiving_warehouseno
        newwto.sending_branchno = baseOTO.receiving_branchno
        newwto.receiving_warehouseno = baseOTO.sending_warehouseno
        newwto.receiving_branchno = baseOTO.sending_branchno
        newwto.is_external = baseOTO.is_external
        newwto.external_accountno = baseOTO.external_accountno

        newwto.description = String.Format("Reversed Copy of #{0} - {1}", baseWTOno, baseOTO.description)
        ' The header is saved before lines are added, and the lines are saved afterwards in one
        ' call.
        ddx.Save(newwto)

        Dim newDetail As Stock_Wh_Transfer_Order_Detail
        For Each line In baseOTO.Details
            newDetail = newwto.addLine(line.stockno)
            newDetail.unitno = line.unitno
            newDetail.costprice = line.costprice

            newDetail.quantity_received = line.quantity_sent
            newDetail.quantity_sent = line.quantity_received
            newDetail.description = line.description

            If line.Serials.Count > 0 Then
                ' Serials are copied by position into the new line's serial rows.
                For i As Integer = 0 To line.Serials.Count - 1
                    newDetail.Serials(i).serial = line.Serials(i).serial
                Next
            End If
        Next

        newwto.Details.Save(ddx)

        Return newwto
    End Function

    ''' <summary>
    ''' Reads the file's type tag; only "STO" is imported, and any other type is named in the thrown
    ''' message.
    ''' </summary>
    Public Shared Function FromSIEExport(ByVal ddx As MelreDorContext, ByVal fn As String) As Stock_Wh_Transfer_Order
        Dim sieType = Utils.GetSIEType(fn)
        If sieType = "STO" Then
            Dim sto As New Stock_Wh_Transfer_Order
            sto.InitFromSIE(ddx, fn)
            Return sto
        End If
        Throw New InvalidBizException(String.Format("Do not know how to import file ('{0}')", sieType))
    End Function

    ''' <summary>
    ''' Creates a new order from a file written by ExportSIE. Init supplies the defaults first, and
    ''' the file's values then override them.
    ''' </summary>
    Sub InitFromSIE(ByVal ddx As MelreDorContext, ByVal fn As String)
        Init(ddx)

        Dim json As String
        Using fs = File.OpenText(fn)
            json = fs.ReadToEnd
        End Using

        Dim data = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(json)
        ' The nested details array is deserialized a second time from its JSON text, because the
        ' outer untyped dictionary holds it as a JSON token.
        Dim detailRows = JsonConvert.DeserializeObject(Of List(Of Dictionary(Of String, Object)))(data("details").ToString())
        ' The exporter's order number is read before the dictionary is prepared and sanitized, and
        ' is used for the default description.
        Dim exportingOrderno As Integer = data("orderno")

        data = _PrepareExternalDictionary(data)
        data = _SanitizeDictionary(data)

        ' Description and the sent and received flags are dropped, so the import starts unsent and
        ' unreceived. Because Init left description empty, the order is named "Imported
        ' #<number>".
        data.Remove("description")
        data.Remove("is_sent")
        data.Remove("is_received")

        __LoadingMode = True
        MyBase._FromDictionary(data)
        __LoadingMode = False

        If String.IsNullOrEmpty(description) Then
            description = String.Format("Imported #{0}", exportingOrderno)
        End If
        ' The header is saved before lines are resolved, so an unknown item code or unit name
        ' throws after the header is already stored.
        ddx.Save(Me)

        Dim detail As Stock_Wh_Transfer_Order_Detail
        For Each ddetail In detailRows
            detail = New Stock_Wh_Transfer_Order_Detail
            detail._ddx = ddx
            ddetail = detail._PrepareExternalDictionary(ddetail)
            ddetail = Stock_Wh_Transfer_Order_Detail._SanitizeDictionary(ddetail)

            ' Items are matched by stock code and units by name within that item. A file referring
            ' to codes missing here is refused line by line.
            detail.stockno = Stmaster.StocknoNoforStCode(ddx, ddetail("stcode"))
            If detail.stockno Is Nothing Then
                Throw New DatabaseNotFoundException(String.Format("Stock Item with stcode '{0}' not found!", ddetail("stcode")))
            End If

            detail.unitno = Stock_Unit_Price.UnitNoforName(ddx, detail.stockno, ddetail("unit_name"))
            If detail.unitno Is Nothing Then
                Throw New DatabaseNotFoundException(String.Format("Stock Item Unit with name '{0}' not found!", ddetail("unit_name")))
            End If

            detail.__LoadingMode = True
            detail._FromDictionary(ddetail)
            detail.__LoadingMode = False

            Details.Add(detail)
        Next

        Details.Save(ddx)
    End Sub


    ''' <summary>
    ''' Sums the quantities on orders not yet sent from the given warehouse for one item, whether or
    ''' not they are approved. It returns 0 when there are none, through both coalesce and
    ''' GetValueOrDefault.
    ''' </summary>
    Public Shared Function TotalQtyWaitingToBeSent(ByVal ddx As MelreDorContext, ByVal stockno As Integer, ByVal warehouseno As Integer) As Decimal
        Dim sql = <sql>
                          select coalesce(sum(STOCK_WH_TRANSFER_ORDER_DETAIL.QUANTITY_SENT),0) as qst from STOCK_WH_TRANSFER_ORDER_DETAIL
inner join STOCK_WH_TRANSFER_ORDER on (STOCK_WH_TRANSFER_ORDER_DETAIL.ORDERNO = STOCK_WH_TRANSFER_ORDER.ORDERNO)
where STOCK_WH_TRANSFER_ORDER.IS_SENT = 0 and stockno = @stockno and SENDING_WAREHOUSENO = @warehouseno
                      </sql>.Value

        Return ddx.getSQLvalueDecimal(sql, New With {.stockno = stockno, .warehouseno = warehouseno}).GetValueOrDefault(0D)

    End Function

    ''' <summary>
    ''' Writes one spreadsheet row per line, with item code and sent quantity, to
    ''' WarehouseTransfer_&lt;orderno&gt;.xlsx in the folder and returns that path.
    ''' </summary>
    Function ExportXLSX(ByVal foldername As String) As String
        Dim data As New List(Of Dictionary(Of String, Object))

        Details.Load()

        For Each detail In Details
            Dim row As New Dictionary(Of String, Object)
            row("Item Code") = detail.stcode
            row("Qty") = detail.quantity_sent
            data.Add(row)
        Next

        Dim fn As String
        fn = System.IO.Path.Combine(foldername, String.Format("WarehouseTransfer_{0}.xlsx", orderno))
        AppCore.XLSWriter.WriteRSToXLS(fn, data)
        Return fn
    End Function


End Class

End Namespace
