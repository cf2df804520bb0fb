' Handles a return of stock to a supplier: the master record owns detail lines, each line owns its
' serial numbers, and the master also owns attached document images. Lines are created through
' addLine, either by hand or copied from a goods-receiving record in InitFromGRV, and they inherit
' the master's sending warehouse. Property changes flow upward: line changes raise "detail_..."
' and "details" on the master, whose handler recalculates totals and keeps the inclusive and
' exclusive courier amounts in step. Process runs the main posting in a fresh context, then
' updates stock levels item by item and retries each item after a database deadlock.
Imports AppCore
Imports AppCore.BizType

Namespace Stock
Partial Public Class St_Return_To_Supplier
    Inherits DD.Stock.St_Return_To_Supplier
    Implements IStockRelatedMain(Of St_Return_To_Supplier_Detail)
    Implements IHasDocImage
    Implements IHasDocImageHelperSupport

    ''' <summary>
    ''' Lines are tied to this return through the "rtsno" column, with this object as their master.
    ''' </summary>
    Public WithEvents Details As MelreDorDetailBindingList(Of St_Return_To_Supplier, St_Return_To_Supplier_Detail) = New MelreDorDetailBindingList(Of St_Return_To_Supplier, St_Return_To_Supplier_Detail)("rtsno", Me, Nothing)
    ''' <summary>
    ''' Images use the same "rtsno" link as the lines and are filled on demand by getDocImages.
    ''' </summary>
    Public WithEvents Images As MelreDorDetailBindingList(Of St_Return_To_Supplier, St_Return_To_Supplier_Image) = New MelreDorDetailBindingList(Of St_Return_To_Supplier, St_Return_To_Supplier_Image)("rtsno", Me, Nothing)

    Public Sub New()
        MyBase.new()
    End Sub

    ''' <summary>
    ''' Call this before adding lines. It stores the context that the one-argument addLine, the
    ''' amount handler and the image methods use, and sets defaults: today's date, the active user,
    ''' the default branch and warehouse, and a not-pending state.
    ''' </summary>
    Public Sub Init(ddx As MelreDorContext)
        _ddx = ddx
        datum = Date.Today
        empno = ddx.ActiveUserNo
        setBranch(ddx.DefaultBranch)
        sending_warehouseno = ddx.DefaultWarehouseno
        is_pending = False
        Details.NewMaster()
    End Sub

    ''' <summary>
    ''' Copies header and lines from the goods-receiving record grvno. Init runs first, so header
    ''' fields taken from the receipt override the defaults. Quantities are copied only when
    ''' transferQty is True, except for serialised items, which always take the arrived quantity.
    ''' </summary>
    Public Sub InitFromGRV(ddx As MelreDorContext, grvno As Integer, Optional transferQty As Boolean = False)
        Init(ddx)
        Dim grv = ddx.Load(Of St_Goods_Receiving)(grvno)
        grv.Details.Load(Nothing, False)
        Me.grvno = grvno
        supplierno = grv.supplierno
        supplier_docdate = grv.arrived_date
        supplier_docno = grv.supplier_docno
        branchno = grv.branchno
        sending_warehouseno = grv.receiving_warehouseno
        projectno = grv.projectno
        Dim rtsdtl As St_Return_To_Supplier_Detail
        For Each grvdetail In grv.Details
            rtsdtl = addLine(ddx, grvdetail.stockno, grvdetail.unitno)
            rtsdtl.description = grvdetail.description
            rtsdtl.unit_price_exc = grvdetail.unit_price_exc
            grvdetail.loadUnit(False, False)
            ' Converts the receipt cost into the return line's unit: a receipt cost of 120 for a
            ' box with unit_quantity 12 gives 120 / 12 * 1 = 10 on a line whose unit has
            ' unit_quantity 1.
            rtsdtl.costprice = grvdetail.costprice / grvdetail.Unit.unit_quantity * rtsdtl.Unit.unit_quantity

            rtsdtl.setGrvdetail(grvdetail)
            rtsdtl.lotno = grvdetail.lotno
            rtsdtl.lot_reference = grvdetail.lot_reference
            ' A per-line receiving warehouse on the receipt wins; otherwise the line keeps the
            ' warehouse copied to the header.
            rtsdtl.sending_warehouseno = Utils.coalesce(grvdetail.receiving_warehouseno, sending_warehouseno)
            rtsdtl.accountno_stock = grvdetail.accountno_stock
            If transferQty Then
                rtsdtl.quantity = grvdetail.quantity_arrived
            End If
            If rtsdtl.Stock.serialno Then
                'For (serialised stock only) we make the serialnumber List to have an item per quantity of this item on the invoice
                ' this allow the user to them set the correct serial no against the correct line
                rtsdtl.quantity = grvdetail.quantity_arrived
                ' Relies on the line's Serials list having one entry per unit once quantity is
                ' set, so the receipt's n-th serial is copied into the n-th entry by position.
                grvdetail.Serials.Load(Nothing, False)
                For Each grvSerial In grvdetail.Serials
                    rtsdtl.Serials(grvdetail.Serials.IndexOf(grvSerial)).serial = grvSerial.serial
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Convenience overload using the context stored by Init.
    ''' </summary>
    Public Function addLine(stockno As Integer, unitno As Integer?) As St_Return_To_Supplier_Detail
        Return addLine(_ddx, stockno, unitno)
    End Function

    ''' <summary>
    ''' Rejects items that fail Stmaster.isValidItem with an InvalidBizException carrying its
    ''' reason, then builds the line from the stock item's defaults and appends it to Details.
    ''' </summary>
    Public Function addLine(ddx As MelreDorContext, stockno As Integer, unitno As Integer?) As St_Return_To_Supplier_Detail Implements IStockRelatedMain(Of St_Return_To_Supplier_Detail).addLine
        'Check if item is valid
        Dim vf As validationFeedback = Stmaster.isValidItem(ddx, stockno)
        If Not vf.valid Then
            Throw New InvalidBizException(vf.reason)
        End If

        'Add line and set default values
        Dim rtsd As New St_Return_To_Supplier_Detail()
        rtsd.Init(ddx)
        rtsd.setRts(Me)
        rtsd.stockno = stockno
        rtsd.loadStock(False, False)
        rtsd.description = rtsd.Stock.description1
        rtsd.vatno = rtsd.Stock.vatnopurchases
        ' With no unit given, the stock item's buying unit is used.
        If unitno Is Nothing Then unitno = rtsd.Stock.buying_unitno
        rtsd.unitno = unitno
        rtsd.unit_price_exc = rtsd.Stock.last_purchase_cost
        ' The price falls back from the last purchase cost to the supplier list price when the
        ' former is zero.
        If rtsd.unit_price_exc = 0 Then
            rtsd.unit_price_exc = rtsd.Stock.supplistprice
        End If
        rtsd.sending_warehouseno = sending_warehouseno

        Details.Add(rtsd)
        Return rtsd
    End Function

    ''' <summary>
    ''' The main posting runs in _Process on a new context, and any failure there is rolled back and
    ''' rethrown before stock levels are touched. Each line's stock item is then saved in its own
    ''' transaction.
    ''' </summary>
    Public Sub Process()
        Dim ddx = Main.newMelreDorContext
        Try
            _Process(ddx)
        Catch ex As Exception
            ddx.RollbackTransaction()
            Throw
        End Try

        ' Shared by all lines, so later deadlocks wait longer: the first retry sleeps 50 ms and
        ' the third 150 ms. Retries continue until the save succeeds.
        Dim deadlockCounter = 0

        ' Done with main process, now just update stock levels

        For Each rtsd In Details
            rtsd.loadStock(False, False)
            Dim stock = rtsd.Stock
            Dim done As Boolean = False
            While (done = False)
                Try
                    ddx.BeginSave(False, True, Nothing, Nothing)
                    stock._ddx = ddx
                    ' Levels are refreshed for the line's warehouse, and lot levels too when the
                    ' item is lot-tracked and the line has a lot.
                    stock.UpdateStockLevels(ddx, True, rtsd.sending_warehouseno)
                    If stock.is_lot_tracking Then
                        If rtsd.lotno IsNot Nothing Then
                            Stock_Lot_Warehouse_Level.UpdateLotWarehouseLevel(ddx, stock, rtsd.sending_warehouseno, rtsd.lotno)
                        End If
                    End If
                    stock.avecopr = stock.Calculate_AverageCostPrice(ddx)
                    stock.UpdatePrices(ddx)
                    ' Falls back to the header warehouse when the line has none.
                    stock.UpdateSuggested(ddx, Utils.coalesce(rtsd.sending_warehouseno, sending_warehouseno), Nothing, 0, Nothing)
                    ddx.Save(stock)
                    ddx.EndSave(False)
                    done = True
                Catch ex As DatabaseDeadlockException
                    Console.WriteLine("RTS {0} stock levels deadlock - retry #{1}", rtsno, deadlockCounter)
                    ddx.RollbackTransaction()
                    done = False
                    deadlockCounter += 1
                    Threading.Thread.Sleep(deadlockCounter * 50)
                Catch ex As Exception
                    ddx.RollbackTransaction()
                    Throw
                End Try
            End While
        Next

    End Sub

    Public Function GetWarnings() As List(Of String)
        Dim lst As New List(Of String)
        ' Returns an empty list without loading lines that have not been loaded yet.
        If Not Me.Details.IsLoaded Then Return lst
        Dim s2 As List(Of String)
        'Collect all warnings and return them for display purposes
        For Each rtsdetail In Me.Details
            s2 = rtsdetail.GetWarnings
            lst.AddRange(s2)
        Next
        Return lst
    End Function

    Private Sub St_Goods_Receiving_PropertyChanged(ByVal sender As Object,
                                                       ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        If e.PropertyName = "courier_amount_inc" Then
            ' Events are suspended so that setting the counterpart amount does not bounce back
            ' into the opposite branch. The conversion uses C_Vattable.NormalInput, rounded to 2
            ' places.
            SuspendPropertyChangeEvent()
            Me.courier_amount_exc = Common.C_Vattable.NormalInput(_ddx).ExclusiveFromInclusive(Me.courier_amount_inc, True, 2)
            ResumePropertyChangeEvent()
        End If
        If e.PropertyName = "courier_amount_exc" Then
            SuspendPropertyChangeEvent()
            Me.courier_amount_inc = Common.C_Vattable.NormalInput(_ddx).InclusiveFromExclusive(Me.courier_amount_exc, True, 2)
            ResumePropertyChangeEvent()
        End If
        If e.PropertyName = "sending_warehouseno" Then
            'Change all warehouseno fields on the detail
            If Details.IsLoaded Then
                For Each dtl In Details
                    dtl.sending_warehouseno = sending_warehouseno
                Next
            End If
        End If
        ' Contains("detail") catches both "detail_..." and "details" from DetailChanged and
        ' Details_ItemAddedOrRemoved. Any line edit, addition or removal therefore reruns Calc, as
        ' do courier changes after their conversion above.
        If e.PropertyName.Contains("detail") _
            Or e.PropertyName = "supplier_invoice_total_inc" _
            Or e.PropertyName = "discount_amount" _
            Or e.PropertyName = "courier_amount_inc" _
            Or e.PropertyName = "courier_amount_exc" _
        Then
            Calc()
        End If
    End Sub

    ''' <summary>
    ''' Called by lines to report a change, raising a specific "detail_" name and the general
    ''' "details" name.
    ''' </summary>
    Protected Friend Overridable Sub DetailChanged(detailprop As String)
        PropertyHasChanged("detail_" & detailprop)
        PropertyHasChanged("details")
    End Sub
    Private Sub Details_ItemAddedOrRemoved() Handles Details.ItemAddedOrRemoved
        PropertyHasChanged("details")
    End Sub

    ''' <summary>
    ''' Zeroes the moved quantity on each line before ProcessMoveStock runs, then clears the pending
    ''' flag and saves the return with the given context.
    ''' </summary>
    Public Sub UnMoveStock(ddx As MelreDorContext)
        For Each dtl In Details
            dtl.quantity_moved = 0
        Next
        ProcessMoveStock(ddx)
        is_pending = False
        ddx.Save(Me)
    End Sub

    ''' <summary>
    ''' Produces the header fields plus "__type" and the line list; the lines are loaded first so
    ''' "details" holds them.
    ''' </summary>
    Public Function _Serializable() As Dictionary(Of String, Object)
        Dim d = _ToDictionary()
        d("__type") = Me.GetType.ToString

        Details.Load(Nothing, False)
        d("details") = Details._ToDictionaryList()


        Return d
    End Function

#Region "Image count"
    Public Function ImageCount() As Integer
        Return ImageCountTag(Nothing)
    End Function
    Public Function ImageCountTag(tag As String) As Integer
        Return DDimageSupport.ImageCountTag(Me, tag)
    End Function
#End Region

#Region "IHasDocImage"
    Public Function getDocImages() As MelreDorBindingList(Of melredor.Common.C_Document_Image) Implements IHasDocImage.getDocImages
        Images.Load(Nothing, False)
        ' Images are loaded before conversion so the helper sees the stored images.
        Return DDimageSupport.getDocImagesHelper(Of St_Return_To_Supplier_Image)(Images)
    End Function

    Public Sub saveDocImages(dimgs As System.ComponentModel.BindingList(Of melredor.Common.C_Document_Image)) Implements IHasDocImage.saveDocImages
        DDimageSupport.saveDocImagesHelper(Of St_Return_To_Supplier_Image, St_Return_To_Supplier)(_ddx, dimgs, Images, Me)
    End Sub

    ''' <summary>
    ''' Builds an image record bound to this return's context and parent, for use by the shared
    ''' image helper.
    ''' </summary>
    Public Function NewImage(img As Common.C_Document_Image) As Object Implements IHasDocImageHelperSupport.NewImage
        Dim supimg As New St_Return_To_Supplier_Image
        supimg._ddx = _ddx
        supimg.setDocimg(img)
        supimg.setRts(Me)
        Return supimg
    End Function
#End Region


    Private Sub St_Return_To_Supplier_BeforeDelete() Handles Me.BeforeDelete
        'Don't allow delete of a return that has been processed
        BValidation.HasBeenProcessedCheck(_ddx, Me)
    End Sub
End Class

Partial Public Class St_Return_To_Supplier_Detail
    Inherits DD.Stock.St_Return_To_Supplier_Detail
    Implements IStockRelatedDetail
    Implements IDetailObject(Of St_Return_To_Supplier)

    ''' <summary>
    ''' Serials are tied to this line through "rtsdetailno".
    ''' </summary>
    Public WithEvents Serials As MelreDorDetailBindingList(Of St_Return_To_Supplier_Detail, St_Return_To_Supplier_Serial) = New MelreDorDetailBindingList(Of St_Return_To_Supplier_Detail, St_Return_To_Supplier_Serial)("rtsdetailno", Me, Nothing)

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Starts an empty serial list for a new line; loaded lines fill it in the AfterLoad handler
    ''' instead.
    ''' </summary>
    Public Sub Init(ddx As MelreDorContext)
        _ddx = ddx
        Serials.NewMaster()
    End Sub

    ''' <summary>
    ''' Events are suspended while serials, lot data and derived quantities are loaded and computed,
    ''' so loading does not raise change notifications.
    ''' </summary>
    Private Sub St_Goods_Receiving_Detail_AfterLoad() Handles Me.AfterLoad
        SuspendPropertyChangeEvent()
        Serials.Load(Nothing, False)
        SaveLoadLot()
        Calc()
        CalcQtyInUnits()
        ResumePropertyChangeEvent()
    End Sub

    ''' <summary>
    ''' Serials are saved after the line itself, with the line's context.
    ''' </summary>
    Private Sub St_Goods_Receiving_Detail_AfterSave() Handles Me.AfterSave
        Serials.Save(_ddx)
    End Sub

#Region "IStockRelatedDetail"
    Public Overrides Property stockno As Integer? Implements IStockRelatedDetail.stockno
        Get
            Return MyBase.stockno
        End Get
        Set(value As Integer?)
            MyBase.stockno = value
        End Set
    End Property

    Public Overrides Property unitno As Integer?
        Get
            Return MyBase.unitno
        End Get
        Set(value As Integer?)
            MyBase.unitno = value
        End Set
    End Property

    Public Overrides Property quantity As Decimal Implements IStockRelatedDetail.quantity
        Get
            Return MyBase.quantity
        End Get
        Set(value As Decimal)
            MyBase.quantity = value
        End Set
    End Property

    Dim _Quantity_In_MainUnit As Decimal
    ''' <summary>
    ''' Raises a change notification only when the value actually differs; the supplier-unit
    ''' property below follows the same rule.
    ''' </summary>
    Public Property Quantity_In_MainUnit As Decimal
        Get
            Return _Quantity_In_MainUnit
        End Get
        Set(value As Decimal)
            If _Quantity_In_MainUnit <> value Then
                _Quantity_In_MainUnit = value
                PropertyHasChanged("Quantity_In_MainUnit")
            End If
        End Set
    End Property

    Dim _Quantity_In_SupplierUnit As Decimal
    Public Property Quantity_In_SupplierUnit As Decimal
        Get
            Return _Quantity_In_SupplierUnit
        End Get
        Set(value As Decimal)
            If _Quantity_In_SupplierUnit <> value Then
                _Quantity_In_SupplierUnit = value
                PropertyHasChanged("Quantity_In_SupplierUnit")
            End If
        End Set
    End Property

#End Region

    Public Function GetWarnings() As List(Of String)
        Dim lst As New List(Of String)

        'First, compare grv cost with detail cost
        If Me.Grvdetail IsNot Nothing Then
            ' The receipt cost is scaled into this line's unit, as in InitFromGRV. For example, a
            ' receipt of 120 per box of 12 and a line unit of 1 give 10.00. A line price of 9.50
            ' then gives a difference of 0.50, above the 0.01 tolerance, so a warning is added.
            Dim grvInMainUnits = Utils.SmartRound(Me.Grvdetail.costprice / _
                                                  Me.Grvdetail.Unit.unit_quantity * Me.Unit.unit_quantity, 2)
            Dim rtsInMainUnit = Utils.SmartRound(Me.unit_price_exc, 2)

            Dim Change = grvInMainUnits - rtsInMainUnit
            'Do not bother if we only see a tiny change (due to rounding)
            If Math.Abs(Change) > 0.01 Then
                ' The description is cut to 20 characters to keep the message short.
                lst.Add(String.Format("{0}: cost({1:n2}) differs from GRV({2:n2}) diff({3:n2})", _
                                      Left(Me.description, 20), rtsInMainUnit, grvInMainUnits, Change))
            End If
        End If

        'Ask the serials to tell us their warnings
        If Me.Serials.IsLoaded Then
            For Each serial In Me.Serials
                lst.AddRange(serial.GetWarnings)
            Next
        End If
        Return lst
    End Function

    Dim _cache As New Dictionary(Of String, Object)
    ''' <summary>
    ''' Quantity on hand is looked up once per warehouse and then kept for this object's lifetime.
    ''' Changing sending_warehouseno gives a fresh lookup, but returning to an earlier warehouse
    ''' reuses the old figure.
    ''' </summary>
    Public ReadOnly Property StockOnHand As Decimal
        Get
            Dim key As String = String.Format("StockAvailable-wh:{0}", sending_warehouseno)
            If _cache.ContainsKey(key) Then
            Else
                _cache(key) = Stock.QuantityOnHandWarehouse(sending_warehouseno)
            End If
            Return _cache(key)
        End Get
    End Property

    Private Sub St_Return_To_Supplier_Detail_ModifiedBeforeSave() Handles Me.ModifiedBeforeSave
        ' Lot data is handled again before each save of a modified line.
        SaveLoadLot()
    End Sub

    ''' <summary>
    ''' Lets the detail list attach the line to its return.
    ''' </summary>
    Public Sub setParent(ByVal ob As St_Return_To_Supplier) Implements IDetailObject(Of St_Return_To_Supplier).setParent
        setRts(ob)
    End Sub

    ''' <summary>
    ''' A line needs its stock item, unit and a quantity above 0.
    ''' </summary>
    Public Function isValid() As Boolean Implements IStockRelatedDetail.isValid
        ' Stops at the first failing check, so only one column error is set at a time; a quantity
        ' of exactly 0 fails.
        ClearErrors()
        If Not stockno.HasValue Then SetColumnError("stockno", "Stock Item Required") : Return False
        If Not unitno.HasValue Then SetColumnError("unitno", "Unit Required") : Return False
        If quantity <= 0 Then SetColumnError("quantity", "Return qty 0 or below") : Return False
        Return True
    End Function

    ''' <summary>
    ''' Used for real time updates on serial tab
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Serials_ListChanged(sender As Object, e As ComponentModel.ListChangedEventArgs) Handles Serials.ListChanged
        ' Reset notifications, such as those from a reload, are ignored; other edits reach the
        ' master through "serials".
        If e.ListChangedType <> ComponentModel.ListChangedType.Reset Then
            PropertyHasChanged("serials")
        End If
    End Sub

End Class

''' <summary>
''' Links a stored document image to a return.
''' </summary>
Public Class St_Return_To_Supplier_Image
    Inherits DD.Stock.St_Return_To_Supplier_Image
    Implements IDetailObject(Of St_Return_To_Supplier)
    Implements IDocImageImpl


    Public Sub setParent(ByVal ob As St_Return_To_Supplier) Implements IDetailObject(Of St_Return_To_Supplier).setParent
        setRts(ob)
    End Sub

    ''' <summary>
    ''' The image record is loaded on each read before the base value is returned.
    ''' </summary>
    Public Shadows Property Docimg() As melredor.Common.C_Document_Image Implements IDocImageImpl.Docimg
        Get
            loadDocimg(False, False)
            Return MyBase.Docimg

        End Get
        Set(ByVal value As melredor.Common.C_Document_Image)
            setDocimg(value)
        End Set
    End Property

    ''' <summary>
    ''' Passes straight through to the base field so the class satisfies IDocImageImpl.
    ''' </summary>
    Public Shadows Property docimgno As Integer? Implements IDocImageImpl.docimgno
        Get
            Return MyBase.docimgno
        End Get
        Set(ByVal value As Integer?)
            MyBase.docimgno = value
        End Set
    End Property
End Class

Partial Public Class St_Return_To_Supplier_Serial
    Inherits DD.Stock.St_Return_To_Supplier_Serial
    Implements IDetailObject(Of St_Return_To_Supplier_Detail)

    ''' <summary>
    ''' Stores the context; serial records get no other defaults here.
    ''' </summary>
    Public Sub Init(ddx As MelreDorContext)
        _ddx = ddx
    End Sub
    Public Sub setParent(ByVal ob As St_Return_To_Supplier_Detail) Implements IDetailObject(Of St_Return_To_Supplier_Detail).setParent
        setRtsdetail(ob)
    End Sub
    ''' <summary>
    ''' Revalidates the serial on every property change.
    ''' </summary>
    Private Sub St_Return_To_Supplier_Serial_PropertyChanged(sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        IsValid()
    End Sub

End Class
End Namespace
