' Adds lookups, validation and save-time side effects to a single line of a warehouse transfer
' order. Init fills a new line from a stock item. Read-only properties expose stock, weight and
' price figures, and per-warehouse stock quantities are cached by sending warehouse. isValid
' checks quantities according to whether the order is external, already sent or still open, then
' applies lot, consignment, job card and serial rules. Event handlers keep the serial list sized
' to the sent quantity, resolve the lot before saving, save serials after the line, and refresh
' the item's reserved and stock levels after a modified save or a delete.
Imports melredor.DD
Imports AppCore
Namespace Stock
Public Class Stock_Wh_Transfer_Order_Detail
    Inherits Global.melredor.DD.Stock.Stock_Wh_Transfer_Order_Detail
    Implements IDetailObject(Of Stock_Wh_Transfer_Order)

    ''' <summary>
    ''' Serial rows belong to this line, and EnsureSerials keeps their count in step with
    ''' quantity_sent.
    ''' </summary>
    Public WithEvents Serials As New propWTSerial(Me)

    ''' <summary>
    ''' The unit comes from the stock item's main unit. The cost price is the item's cost for that
    ''' unit, rounded to 2 places.
    ''' </summary>
    Public Sub Init(ddx As MelreDorContext, order As Stock_Wh_Transfer_Order, stock As Stmaster)
        Serials.NewMaster()
        _ddx = ddx
        setOrder(order)
        setStock(stock)
        stock.loadMain_Unit(False, False)
        setUnit(stock.Main_Unit)
        description = stock.description1
        stcode = stock.stcode
        costprice = SmartRound(stock.CostForValue(ddx, unitno), 2)
    End Sub


    Public ReadOnly Property UnitName As String
        Get
            loadUnit(False, False)
            Return Unit.unit_name
        End Get
    End Property

    Public ReadOnly Property Barcode As String
        Get
            If stockno.HasValue Then
                loadStock(False, False)
                Return Stock.barcode
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property QtyDiff As Decimal
        Get
            ' Positive when less was received than sent; for example, sent 10 and received 8 gives
            ' 2.
            Return quantity_sent - quantity_received
        End Get
    End Property

    Public ReadOnly Property Weight As Decimal
        Get
            ' Returns -1 when reading the item's mass throws, and 0 when the line has no stock
            ' item.
            Try
                If stockno.HasValue Then
                    loadStock(False, False)
                    Return Stock.mass_kg
                End If
                Return 0
            Catch ex As Exception
                Return -1
            End Try
        End Get
    End Property
    Public ReadOnly Property WeightExt As Decimal
        Get
            If stockno.HasValue Then
                loadStock(False, False)
                ' The item's mass is multiplied by the sent quantity; for example, 2.5 kg times 4
                ' gives 10.
                Return Stock.mass_kg * quantity_sent
            End If
            Return 0

        End Get
    End Property

    Public Sub setParent(ob As Stock_Wh_Transfer_Order) Implements IDetailObject(Of Stock_Wh_Transfer_Order).setParent
        setOrder(ob)
    End Sub

    Public Sub ClearCache()
        _cache.Clear()
    End Sub

    ''' <summary>
    ''' Entries are keyed by kind and sending warehouse number. A new sending warehouse therefore
    ''' reads fresh figures, but stock movements in the same warehouse are not seen until ClearCache
    ''' is called.
    ''' </summary>
    Private _cache As New Dictionary(Of String, Object)

    Public ReadOnly Property StockOnHandInWarehouse As Decimal
        Get
            Dim ckey As String = String.Format("StockAvailable-wh:{0}", Order.sending_warehouseno)
            If (_cache.ContainsKey(ckey)) Then Return _cache(ckey)
            _cache(ckey) = Stock.QuantityOnHandWarehouse(Order.sending_warehouseno)
            Return _cache(ckey)
        End Get
    End Property
    Private ReadOnly Property SendingWarehouseName As String
        Get
            ' Returns Nothing instead of loading the order when the order is not already loaded.
            If Not isloadedOrder() Then Return Nothing
            If Order.sending_warehouseno.HasValue Then
                Return Order.Sending_Warehouse.name
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property StockAvailableInWarehouse As Decimal
        Get
            Dim ckey As String = String.Format("StockAvailableInWarehouse-wh:{0}", Order.sending_warehouseno)
            If (_cache.ContainsKey(ckey)) Then Return _cache(ckey)
            _cache(ckey) = Stock.QuantityAvailableWarehouse(Order.sending_warehouseno)
            Return _cache(ckey)
        End Get
    End Property


    Public ReadOnly Property StockAvailableGlobal As Decimal
        Get
            Return Stock.stock_available
        End Get
    End Property
    Public ReadOnly Property OnOrderGlobal As Decimal
        Get
            Return Stock.onorder
        End Get
    End Property
    Public ReadOnly Property StockReservedInWarehouse As Decimal
        Get
            Dim ckey As String = String.Format("StockReservedInWarehouse-wh:{0}", Order.sending_warehouseno)
            If (_cache.ContainsKey(ckey)) Then Return _cache(ckey)
            _cache(ckey) = Stock.QuantityReservedWarehouse(Order.sending_warehouseno)
            Return _cache(ckey)
        End Get
    End Property

    ''' <summary>
    ''' Errors are cleared first. Checks then run in order, and the first failure sets its error and
    ''' returns False, so each call reports at most one rule.
    ''' </summary>
    Public Function isValid() As Boolean
        ClearErrors()
        If Order.is_external Then
            ' External orders fail only when both quantities are zero or below. Sent orders need a
            ' positive received quantity. Open orders need a positive sent quantity.
            If quantity_sent <= 0 And quantity_received <= 0 Then
                SetColumnError("quantity_sent", "Send qty 0 or below")
                SetColumnError("quantity_received", "Receive qty 0 or below")
                Return False
            End If
        ElseIf Order.is_sent Then
            If quantity_received <= 0 Then
                SetColumnError("quantity_received", "Receive qty 0 or below")
                Return False
            End If
        ElseIf quantity_sent <= 0 Then
            SetColumnError("quantity_sent", "Send qty 0 or below")
            Return False
        End If

        loadStock()
        If Stock.nsiitem Or Stock.serviceitem Then
            SetColumnError("stockno", "Cannot transfer NSI or Service Item")
            Return False
        End If
        If Stock.is_lot_tracking Then
            If String.IsNullOrEmpty(lot_reference) Then
                SetColumnError("lot_reference", "Lot Reference Required")
                Return False
            End If
        End If

        ' Consignment stock may move between internal warehouses but not on an external order.
        If Stock.is_consignment And Order.is_external Then
            SetColumnError("stockno", "Cannot external transfer consignment stock")
            Return False
        End If

        ' Quantities are converted to base units with the unit quantity before comparing with
        ' stock on hand. For an open order, 3 units of 12 is 36, which fails against 30 on hand.
        If Not Order.is_external Then
            If Order.is_sent Then
                If quantity_sent <> quantity_received Then
                    ' The already-sent quantity is counted back into what the sending warehouse
                    ' can cover. For example, with unit quantity 1, 0 on hand, 2 sent and 3
                    ' received, 3 exceeds 0 + 2 and the check fails.
                    If quantity_received * Unit.unit_quantity > StockOnHandInWarehouse + (quantity_sent * Unit.unit_quantity) Then
                        SetColumnError("quantity_received", String.Format("{2}[{1}]:Received quantity more than in warehouse ({3} has {0})", StockOnHandInWarehouse, stcode, description, SendingWarehouseName))
                        Return False
                    End If
                End If


            Else
                'only check quantity send if not received yet (ie. open)
                If quantity_sent * Unit.unit_quantity > StockOnHandInWarehouse Then
                    SetColumnError("quantity_sent", String.Format("{2}[{1}]:Sent quantity more than in warehouse ({3} has {0})", StockOnHandInWarehouse, stcode, description, SendingWarehouseName))
                    Return False
                End If
            End If
        End If

        If Order.jobcardno.HasValue Then
            ' On job card orders, a line may not send more than was requested.
            If quantity_sent > quantity_requested Then
                SetColumnError("quantity_sent", "Quantity more than requested")
                Return False
            End If
        End If

        If Stock.serialno Then
            ' Each serial must pass its own validation and be unique within the line. Serial
            ' failures are reported through _error rather than a column error.
            Dim serialset As New HashSet(Of String)
            For Each s As Stock_Wh_Transfer_Serial In Serials
                If Not s.isValid Then
                    _error = String.Format("Serial:{0}", s.Error)
                    Return False
                End If
                If serialset.Contains(s.serial) Then
                    s.SetColumnError("serial", "Duplicate Serial Number")
                    _error = String.Format("Serial:{0}", s.Error)
                    Return False
                End If
                serialset.Add(s.serial)
            Next
            Dim sc As Integer = 0
            For Each s As Stock_Wh_Transfer_Serial In Serials
                If s.is_received Then sc += 1
            Next
            ' The number of serials marked received must equal quantity_received exactly; for
            ' example, 3 received with only 2 serials ticked fails.
            If sc <> quantity_received Then
                _error = String.Format("Serial Numbers Received Does Not Match Qty")
                Return False
            End If
        End If

        Return True
    End Function

    Private Sub Stock_Wh_Transfer_Order_Detail_AfterLoad() Handles Me.AfterLoad
        ' After load, the serial list is loaded and the lot link is resolved from lot_reference.
        Serials.Load(Nothing, False)
        SaveLoadLot()
    End Sub
    Private Sub Stock_Wh_Transfer_Order_Detail_AfterSave() Handles Me.AfterSave
        ' Serials are saved only after the line itself has been saved.
        Serials.Save(_ddx)
    End Sub
    Private Sub SaveLoadLot()
        If Not String.IsNullOrEmpty(lot_reference) AndAlso stockno.HasValue Then
            ' A loaded lot whose reference already matches is kept. Otherwise the lot is found or
            ' created for this item and reference, using the item's supplier. A blank reference or
            ' a missing stock item clears the lot.
            If isloadedLot() AndAlso Lot.lot_reference = lot_reference Then
                'don't reload
            Else
                setLot(Stock_Lot.FindOrCreate(_ddx, stockno, lot_reference, Stock.supplierno))
            End If
        Else
            setLot(Nothing)
        End If

    End Sub

    Private Sub Stock_Wh_Transfer_Order_Detail_ModifiedBeforeSave() Handles Me.ModifiedBeforeSave
        SaveLoadLot()
    End Sub

    Private Sub Stock_Wh_Transfer_Order_Detail_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        If e.PropertyName = "unitno" Then
            ' A unit change recomputes the cost price for the new unit. Every property change then
            ' resizes the serial list.
            costprice = SmartRound(Stock.CostForValue(_ddx, unitno), 2)
        End If
        EnsureSerials()
    End Sub

    Public ReadOnly Property SupplierListPrice As Decimal
        Get
            Try
                ' Returns 0 when the preferred supplier lookup throws.
                Return Stock.PreferredSupplier.list_price
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property

    Public ReadOnly Property SupplierListPriceXSentQty As Decimal
        Get
            Return SupplierListPrice * quantity_sent
        End Get
    End Property


    Public ReadOnly Property CostpriceXSentQty As Decimal
        Get
            Return costprice * quantity_sent
        End Get
    End Property
    Public ReadOnly Property Pr10_Incl As Decimal
        Get
            Try
                ' Returns 0 when reading the unit's price throws.
                Return Unit.pr10_inc
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property
    Public ReadOnly Property Pr10_Incl_X_SentQty As Decimal
        Get
            Return Pr10_Incl * quantity_sent
        End Get
    End Property
    Private Sub EnsureSerials()
        If stockno.HasValue Then
            loadStock(False, False)
            If Stock.serialno Then
                ' The serial count follows the absolute sent quantity, so sending -2 or 2 both
                ' give two serials. Extra serials are removed from the end.
                While Math.Abs(quantity_sent) > Serials.Count
                    Dim ser As Stock_Wh_Transfer_Serial = Serials.AddNew
                    ser.setDetail(Me)
                    ser._ddx = _ddx
                End While
                While Math.Abs(quantity_sent) < Serials.Count
                    Serials.RemoveFromEnd(Nothing)
                End While
            End If

        End If
    End Sub
    Private Sub Serials_ListChanged(sender As Object, e As System.ComponentModel.ListChangedEventArgs) Handles Serials.ListChanged
        ' Changes made while the serial list is not yet loaded are not reported as a "serials"
        ' change.
        If Not Serials.IsLoaded Then Return
        If e.ListChangedType = System.ComponentModel.ListChangedType.ItemAdded Or e.ListChangedType = System.ComponentModel.ListChangedType.ItemDeleted Or e.ListChangedType = System.ComponentModel.ListChangedType.ItemChanged Then
            PropertyHasChanged("serials")
        End If
    End Sub

    ''' <summary>
    ''' Updates the reserved stock levels for Warehouse sender levels
    ''' </summary>
    Public Sub UpdateReservedAndStockLevels()
        ' Does nothing when the "stock.warehouse.transfer.reserve_stock" setting is off; the
        ' setting defaults to on.
        If Not _ddx.Config.getConfigBool("stock.warehouse.transfer.reserve_stock", True) Then Exit Sub
        If stockno.HasValue Then
            loadStock(False, False)
            Dim ok As Boolean = False
            While Not ok
                ' Each attempt uses a fresh context with its own save transaction. A deadlock
                ' rolls back and retries with no limit on attempts, while any other exception
                ' rolls back and is rethrown.
                Dim tddx As MelreDorContext = Main.newMelreDorContext(_ddx)
                Try
                    tddx.BeginSave(False, True, Nothing, Nothing)
                    Stock.OnWarehouseTransferSave(tddx, Order.sending_warehouseno, Order.transit_warehouseno)
                    tddx.Save(Stock)
                    tddx.EndSave(False)
                    ok = True
                Catch ex As DatabaseDeadlockException
                    'try again
                    tddx.RollbackTransaction()
                Catch ex As Exception
                    tddx.RollbackTransaction()
                    Throw
                End Try

            End While
        End If
    End Sub

    Private Sub Stock_Wh_Transfer_Order_Detail_ModifiedAfterSave() Handles Me.ModifiedAfterSave
        ' Runs after a modified line is saved and after a delete, so reserved levels follow the
        ' line's current state.
        UpdateReservedAndStockLevels()
    End Sub

    Private Sub Stock_Wh_Transfer_Order_Detail_AfterDelete() Handles Me.AfterDelete
        UpdateReservedAndStockLevels()
    End Sub
End Class


End Namespace
