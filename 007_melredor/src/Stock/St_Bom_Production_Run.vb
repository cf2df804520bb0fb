' Models a bill-of-materials production run. A run either manufactures a finished item from its
' components (mode "M") or breaks the item back into them (any other mode, "B" by IsBreakUp), then
' posts the resulting stock and ledger movements. Init copies the bill's lines into Components,
' and change handlers keep component quantities, serial-number lines and warehouses in step with
' the run's quantity and receiving warehouse. IsValid gates Process, which posts one stock line
' and one ledger line per component plus a balancing pair for the finished item inside one save,
' then recalculates stock levels. The run and its detail rows share the context _ddx, which Init
' or loading must set before validation, saving or most properties are used.
Imports melredor.GL
Imports melredor.DD.Stock

Namespace Stock
Partial Public Class St_Bom_Production_Run
    Inherits DD.Stock.St_Bom_Production_Run
    Implements IStockRelatedMain(Of St_Bom_Production_Run_Component)

    ''' <summary>
    ''' None turns stock reservation off: Init then leaves quantity_allocated untouched and
    ''' IsAllocationNeeded returns False. Any other value makes both expect each component's
    ''' allocation to equal the lesser of its quantity and what is available to allocate.
    ''' </summary>
    Public Enum StockReservationModes
        None = 0
        Manual
    End Enum


    ''' <summary>
    ''' Detail rows linked to the run through "prodrunno" and ordered by "orderer", which
    ''' Components_ListChanged renumbers after adds, deletes and moves. Shadows with WithEvents lets
    ''' this class handle the list's ListChanged event.
    ''' </summary>
    Public Shadows WithEvents Components As MelreDorDetailBindingList(Of St_Bom_Production_Run, St_Bom_Production_Run_Component)

    ''' <summary>
    ''' Serial-number rows for the finished item, with no order column. When the item is serial
    ''' tracked, the quantity handler keeps their count equal to the run quantity.
    ''' </summary>
    Public Shadows WithEvents SerialNumbers As MelreDorDetailBindingList(Of St_Bom_Production_Run, St_Bom_Production_Run_Serial)

    ''' <summary>
    ''' Cache for AssociatedSalesOrdersDisplay, where Nothing means not yet computed. It is only
    ''' assigned in that property, so once filled it is kept for the object's lifetime.
    ''' </summary>
    Private _AssociatedSalesOrdersDisplay As String = Nothing

    ''' <summary>
    ''' Only creates the two detail lists; the context is attached later by Init or by loading.
    ''' </summary>
    Public Sub New()
        Me.Components = New MelreDorDetailBindingList(Of St_Bom_Production_Run, St_Bom_Production_Run_Component)("prodrunno", Me, "orderer")
        Me.SerialNumbers = New MelreDorDetailBindingList(Of St_Bom_Production_Run, St_Bom_Production_Run_Serial)("prodrunno", Me, Nothing)
    End Sub

    ''' <summary>
    ''' Prepares a new run for a bill. It takes the bill's finished item and unit, defaults to
    ''' manufacturing one unit now on the context's default branch, and rebuilds Components from the
    ''' bill's lines.
    ''' </summary>
    Public Sub Init(ddx As MelreDorContext, bom As St_Bill_Of_Material)
        Me._ddx = ddx
        Me.Components.NewMaster()
        Me.SerialNumbers.NewMaster()

        setBom(bom)
        ' Reuses an entity the bill already holds, otherwise copies only the key so it can be
        ' loaded below.
        If bom.isloadedStock Then
            setStock(bom.Stock)
        Else
            stockno = bom.stockno
        End If
        If bom.isloadedUnit Then
            setUnit(bom.Unit)
        Else
            unitno = bom.unitno
        End If

        Me.mode = "M"
        Me.quantity = 1
        Me.start_date = DateTime.Now
        Me.is_complete = False
        setBranch(ddx.DefaultBranch)
        If stockno.HasValue Then
            loadStock()
            If Stock.groupno.HasValue Then
                Stock.loadGroup()
            End If
            If Stock.buying_unitno.HasValue Then
                Stock.loadBuying_Unit()
            End If
        End If
        If unitno.HasValue Then
            loadUnit()
        End If
        unitno = bom.unitno
        ' The receiving warehouse is chosen in order: any value the run already has, then the
        ' bill's, then the context default.
        If Not receiving_warehouseno.HasValue Then
            If bom.receiving_warehouseno.HasValue Then
                receiving_warehouseno = bom.receiving_warehouseno
            Else
                receiving_warehouseno = _ddx.DefaultWarehouseno
            End If
        End If
        ' Clears existing rows so calling Init again does not duplicate the bill's lines.
        Components.DeleteAll(_ddx)
        bom.Components.Load(ddx)
        For Each bcRaw As St_Bill_Of_Material_Component In bom.Components
            ' Each bill line becomes a run component carrying its own copies of description, code,
            ' quantities, unit and warehouse.
            Dim bc As New St_Bom_Production_Run_Component()
            bc.Init(_ddx)

            bc.stock_description = bcRaw.stDescription
            bc.stock_code = bcRaw.stCode
            If bcRaw.isloadedStock Then
                bc.setStock(bcRaw.Stock)
            Else
                bc.stockno = bcRaw.stockno
                bc.loadStock()
            End If
            bc.setProdrun(Me)
            bc.setBom(Bom)
            With bc
                ' Both per-bill quantities are copied before UpdateQuantity, and .quantity is read
                ' afterwards for the allocation below.
                .quantity_final = bcRaw.quantity_final
                .quantity_raw = bcRaw.quantity_raw
                .UpdateQuantity()
                If bcRaw.isloadedUnit Then
                    .setUnit(bcRaw.Unit)
                Else
                    .unitno = bcRaw.unitno
                    .loadUnit()
                End If
                .unit_desription = .Unit.unit_name
                ' A warehouse set on the bill line wins; otherwise the run's receiving warehouse
                ' is used, e.g. Nothing on the line and warehouse 3 on the run gives 3.
                .warehouseno = Utils.coalesce(bcRaw.warehouseno, receiving_warehouseno)
                If .warehouseno.HasValue Then
                    .loadWarehouse()
                    .warehouse_desription = .Warehouse.name
                End If
                .loadStock()
                If .Stock.groupno.HasValue Then
                    .Stock.loadGroup()
                End If

                .EnsureSerialNumbers()

                ' Allocates as much as can be allocated up to the need, e.g. a quantity of 10 with
                ' 4 available allocates 4.
                If ddx.Config.GetProdRunStockReservationMode <> melredor.Stock.St_Bom_Production_Run.StockReservationModes.None Then
                    .quantity_allocated = Math.Min(.quantity, .QuantityAvailableToAllocate)
                End If
            End With
            Components.Add(bc)
        Next
        ' The setting defaults to True (approval required); when it is off, the run is approved at
        ' once in the active user's name.
        If Not ddx.Config.getConfigBool("server.prodrun.approval_required", True) Then
            Me.is_approved = True
            Me.approved_byno = ddx.ActiveUserNo
            Me.approved_date = DateTime.Now
        End If
    End Sub


    ''' <summary>
    ''' Raises a change notification under the name "NotSet" for callers outside the class.
    ''' </summary>
    Public Sub doPropertyHasChanged()
        PropertyHasChanged("NotSet")
    End Sub

    ''' <summary>
    ''' Adds a component by hand for the given stock item and unit, with quantities of 1 and the
    ''' run's receiving warehouse. Unlike Init, it sets the allocation whatever the reservation mode
    ''' is.
    ''' </summary>
    Public Function addLine(ddx As MelreDorContext, stockno As Integer, unitno As Integer?) As St_Bom_Production_Run_Component Implements IStockRelatedMain(Of St_Bom_Production_Run_Component).addLine
        Dim comp As New St_Bom_Production_Run_Component
        comp.Init(ddx)
        comp.setBom(Bom)
        comp.setProdrun(Me)
        comp.stockno = stockno
        comp.loadStock()
        comp.unitno = unitno
        comp.loadUnit()
        comp.unit_desription = comp.Unit.unit_name
        comp.warehouseno = receiving_warehouseno
        If comp.warehouseno.HasValue Then
            comp.loadWarehouse()
            comp.warehouse_desription = comp.Warehouse.name
        End If
        comp.stock_description = comp.Stock.description1
        comp.stock_code = comp.Stock.stcode
        comp.quantity_final = 1
        comp.quantity_raw = 1
        comp.UpdateQuantity()
        comp.quantity_allocated = Math.Min(comp.quantity, comp.QuantityAvailableToAllocate)
        Components.Add(comp)
        Return comp
    End Function

#Region "Event Handlers"

    ''' <summary>
    ''' Serial rows are loaded with a Nothing context once the run itself has loaded.
    ''' </summary>
    Private Sub St_Bom_Production_Run_AfterLoad() Handles Me.AfterLoad
        'load stuff here like serial numbers or when an item is loaded
        Me.SerialNumbers.Load(Nothing)
    End Sub

    ''' <summary>
    ''' Serial rows are saved with the run's context after the run is saved.
    ''' </summary>
    Private Sub St_Bom_Production_Run_AfterSave() Handles Me.AfterSave
        'save stuff here like serial numbers or when an item is saved
        Me.SerialNumbers.Save(_ddx)
    End Sub

    ''' <summary>
    ''' Component rows are saved only on the modified-after-save event.
    ''' </summary>
    Private Sub St_Bom_Production_Run_ModifiedAfterSave() Handles Me.ModifiedAfterSave
        Me.Components.Save(_ddx)
    End Sub

#End Region

    ''' <summary>
    ''' The run quantity is always stored as a positive number, e.g. -5 becomes 5; direction comes
    ''' from mode instead.
    ''' </summary>
    Protected Overrides Function PropertyModify(propName As String, ByRef value As Object) As Object
        If propName = "quantity" Then
            value = Math.Abs(value)
        End If
        Return MyBase.PropertyModify(propName, value)
    End Function

    ''' <summary>
    ''' A quantity change recomputes every component's quantity. If the finished item is serial
    ''' tracked, it also grows or trims the serial rows to match the quantity.
    ''' </summary>
    Private Sub St_Bom_Production_Run_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        If e.PropertyName = "quantity" Then
            loadStock()
            For Each comp As St_Bom_Production_Run_Component In Components
                comp.UpdateQuantity()
            Next
            If Stock.serialno Then
                'work out prodrunno
                Dim runno = Me.prodrunno
                ' An unsaved run has prodrunno 0, so the number is predicted as the generator's
                ' current value plus one.
                If runno = 0 Then
                    runno = _ddx.getCurrentGeneratorValue("ST_BOM_PRODUCTION_RUN_GEN") + 1
                End If
                'add serial no. lines as required
                While SerialNumbers.Count < quantity
                    Dim sn = SerialNumbers.AddNew()
                    sn.setProdrun(Me)
                    sn._ddx = _ddx
                    ' In manufacture mode a new serial is code-run-position, e.g. stock "ABC", run
                    ' 42, third row gives "ABC-42-3". In breakup mode it is left blank for entry,
                    ' and IsValid rejects blanks.
                    If Me.mode = "M" Then 'if manufacture
                        sn.serial_number = String.Format("{0}-{1}-{2}", Stock.stcode, runno, SerialNumbers.IndexOf(sn) + 1)
                    End If
                    sn.IsValid()
                End While
                'remove serial no. lines as required
                While SerialNumbers.Count > quantity
                    SerialNumbers.RemoveFromEnd(Nothing)
                End While
            End If
        End If
        ' A new receiving warehouse overwrites the warehouse on every component, including ones
        ' that came from the bill line.
        If e.PropertyName = "receiving_warehouseno" Then
            For Each Item As St_Bom_Production_Run_Component In Components
                Item.warehouseno = Me.receiving_warehouseno
            Next
        End If
    End Sub

    ''' <summary>
    ''' True when any component's stock item is serial tracked; each row's Stock must already be
    ''' loaded.
    ''' </summary>
    Private ReadOnly Property ComponentsHaveSerialNumbers As Boolean
        Get
            For Each row As St_Bom_Production_Run_Component In Components
                If row.Stock.serialno Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Runs the checks in a fixed order, and the first failure sets _error or a column error and
    ''' returns False. A completed run always passes.
    ''' </summary>
    Public Function IsValid() As Boolean
        ClearErrors()
        If is_complete Then       'Why validate completed ones
            Return True
        End If
        If bomno.HasValue AndAlso isloadedBom() Then
            'Bom can be in an error state, bomno was removed
            If Not Bom.IsValid Then
                _error = String.Format("BoM:{0}", Bom.Error)
                SetColumnError("", _error)
                Return False
            End If
        End If
        If quantity = 0 Then
            _error = "Run Quantity can't be 0"
            Return False
        End If
        If Components.Count = 0 Then
            _error = "No Components"
            Return False
        End If
        ' Uses non-short-circuit And, so ComponentsHaveSerialNumbers is evaluated even when the
        ' first test fails.
        If Stock.serialno And quantity > 1 And ComponentsHaveSerialNumbers Then
            _error = "Products with serial numbers and serial number components have to be produced one-by-one"
            Return False
        End If
        If Stock.is_lot_tracking AndAlso String.IsNullOrEmpty(lot_reference) Then
            SetColumnError("lot_reference", "Lot Reference Required")
            Return False
        End If
        If Not receiving_warehouseno.HasValue Then
            SetColumnError("receiving_warehouseno", "Warehouse Required")
            Return False
        End If
        ' The first pass validates every row so each carries its own error; the second reports the
        ' first failing row.
        For Each row As St_Bom_Production_Run_Component In Components
            row.isValid()
        Next
        For Each row As St_Bom_Production_Run_Component In Components
            If Not row.isValid Then
                _error = String.Format("Component {0}", row._error)
                Return False
            End If
        Next
        For Each row As St_Bom_Production_Run_Serial In SerialNumbers
            If String.IsNullOrEmpty(row.serial_number) Then
                _error = String.Format("Serial Number not filled in")
                Return False
            End If
            If Not row.IsValid Then
                _error = String.Format("Serial {0}", row.Error)
                Return False
            End If
        Next
        ' When negative stock is not allowed, a manufacture must not exceed QuantityCanBeMade and
        ' a breakup must not exceed SOH. For example, a quantity of 5 with 3 makeable fails with
        ' "Quantity(5) larger than what can be made(3)".
        If Not _ddx.Config.Stock_Allow_Negative Then
            Dim Qty As Decimal
            If mode = "M" Then  'if manufacture
                Qty = quantity
            Else
                Qty = -quantity
            End If
            If Qty > 0 AndAlso Qty > QuantityCanBeMade Then
                _error = String.Format("Quantity({0}) larger than what can be made({1})", Qty, QuantityCanBeMade)
                Return False
            End If
            If Qty < 0 AndAlso Math.Abs(Qty) > SOH Then
                _error = String.Format("Quantity({0}) larger than stock available({1})", Math.Abs(Qty), SOH)
                Return False
            End If
        End If
        If IsAllocationNeeded Then
            _error = "Stock Allocation Needed"
            Return False
        End If
        ' An unapproved run fails only while the approval setting (default True) is on.
        If _ddx.Config.getConfigBool("server.prodrun.approval_required", True) Then
            If is_approved = False Then
                _error = "Approval Required"
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' True only for mode "B", whereas processing treats every mode other than "M" as a breakup.
    ''' </summary>
    Public ReadOnly Property IsBreakUp As Boolean
        Get
            Return mode = "B"
        End Get
    End Property

    Public ReadOnly Property IsManufacture As Boolean
        Get
            Return mode = "M"
        End Get
    End Property

    ''' <summary>
    ''' True when any line still has stock to order, or has allocated everything available yet
    ''' remains short. For example, a quantity of 10 with 6 available and 6 allocated counts.
    ''' </summary>
    Public ReadOnly Property IsStockNeeded As Boolean
        Get
            For Each Line As St_Bom_Production_Run_Component In Components
                If Line.QuantityToOrder > 0 Or (Line.quantity_allocated = Line.QuantityAvailableToAllocate And Line.quantity_allocated < Line.quantity) Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property

    ''' <summary>
    ''' True when any line reports a positive quantity to transfer.
    ''' </summary>
    Public ReadOnly Property IsTransferNeeded As Boolean
        Get
            For Each Line As St_Bom_Production_Run_Component In Components
                If Line.QuantityToTransfer > 0 Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property


    ''' <summary>
    ''' Comma-joined numbers of the sales orders linked to this run. Returns Nothing without a
    ''' context or for an unsaved run, and is queried once then served from the cache.
    ''' </summary>
    Public ReadOnly Property AssociatedSalesOrdersDisplay As String
        Get
            If _ddx Is Nothing Then Return Nothing
            If Me.prodrunno = 0 Then Return Nothing
            If _AssociatedSalesOrdersDisplay IsNot Nothing Then Return _AssociatedSalesOrdersDisplay
            Dim res = St_Bom_Prod_Run_Salesorder.FindByProdRun(_ddx, Me.prodrunno)
            Dim figures = From row As St_Bom_Prod_Run_Salesorder In res Select row.salesorderno
            _AssociatedSalesOrdersDisplay = String.Join(",", figures)
            Return _AssociatedSalesOrdersDisplay
        End Get
    End Property

    ''' <summary>
    ''' Read from configuration on every call, so it needs a context.
    ''' </summary>
    Public ReadOnly Property StockReservationMode As StockReservationModes
        Get
            Return _ddx.Config.GetProdRunStockReservationMode
        End Get
    End Property

    ''' <summary>
    ''' For example, a quantity of 10 with 4 available and 3 allocated gives min(10,4)=4, which is
    ''' not 3, so allocation is needed.
    ''' </summary>
    Public ReadOnly Property IsAllocationNeeded() As Boolean
        Get
            If StockReservationMode = melredor.Stock.St_Bom_Production_Run.StockReservationModes.None Then Return False
            For Each Line As St_Bom_Production_Run_Component In Components
                If Math.Min(Line.quantity, Line.QuantityAvailableToAllocate) <> Line.quantity_allocated Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Marks the run complete without posting anything. While approval is required, an approved run
    ''' is refused here with a message that it must go through processing instead.
    ''' </summary>
    Public Sub MarkComplete(ddx As MelreDorContext)
        If _ddx.Config.getConfigBool("server.prodrun.approval_required", True) Then
            If is_approved = True Then
                Throw New InvalidBizException("Approved - Can't Complete Without Process")
            End If
        End If
        If is_complete Then
            Throw New InvalidBizException("Already Completed")
        End If
        is_complete = True
    End Sub

    ''' <summary>
    ''' Approval is refused if the run is already approved or already complete, and it records the
    ''' approving user and time.
    ''' </summary>
    Public Sub Approve(ddx As MelreDorContext)
        If is_approved Then
            Throw New InvalidBizException("Already Approved")
        End If
        If is_complete Then
            Throw New InvalidBizException("Can't Approve Completed")
        End If
        is_approved = True
        approved_byno = ddx.ActiveUserNo
        approved_date = DateTime.Now
    End Sub

    ''' <summary>
    ''' The smallest makeable count across components, floored and never below zero. For example,
    ''' components able to make 7.6 and 3.2 give 3; no components, or a loaded bill that fails
    ''' validation, give 0.
    ''' </summary>
    Public ReadOnly Property QuantityCanBeMade As Decimal
        Get
            If bomno IsNot Nothing AndAlso isloadedBom() Then
                'Bom can be in an error state, bomno was removed
                If Not Bom.isValid Then
                    Return 0
                End If
            End If
            Dim res As Decimal = Decimal.MaxValue
            Dim comp As St_Bom_Production_Run_Component
            For Each comp In Components
                res = Math.Min(res, comp.QuantityCanBeMade)
            Next
            ' Decimal.MaxValue surviving the loop means there were no components.
            If res = Decimal.MaxValue Then res = 0
            res = Math.Floor(res)
            If res < 0 Then
                res = 0
            End If
            Return res
        End Get
    End Property

    ''' <summary>
    ''' Same calculation as QuantityCanBeMade, but built from each component's global figure.
    ''' </summary>
    Public ReadOnly Property QuantityCanBeMadeGlobal As Decimal
        Get
            If bomno IsNot Nothing AndAlso isloadedBom() Then
                'Bom can be in an error state, bomno was removed
                If Not Bom.isValid Then
                    Return 0
                End If
            End If
            Dim res As Decimal = Decimal.MaxValue
            Dim comp As St_Bom_Production_Run_Component
            For Each comp In Components
                res = Math.Min(res, comp.QuantityCanBeMadeGlobal)
            Next
            If res = Decimal.MaxValue Then res = 0
            res = Math.Floor(res)
            If res < 0 Then
                res = 0
            End If
            Return res
        End Get
    End Property

    ''' <summary>
    ''' The finished item's available stock converted from its main unit into the run's unit; 0 when
    ''' either key is missing.
    ''' </summary>
    Public ReadOnly Property SOH As Decimal
        Get
            If stockno IsNot Nothing AndAlso unitno IsNot Nothing Then
                loadStock()
                loadUnit()
                Stock.loadMain_Unit()
                Return Stock_Unit_Price.convertFromQtyTo(Stock.Main_Unit, Stock.stock_available, Unit)
            End If
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Plain sum of the components' raw quantities.
    ''' </summary>
    Public ReadOnly Property TotalOfComponentQtyRaw As Decimal
        Get
            Dim res = 0D
            For Each comp As St_Bom_Production_Run_Component In Components
                res += comp.quantity_raw
            Next
            Return res
        End Get
    End Property

    ''' <summary>
    ''' Plain sum of the components' final quantities.
    ''' </summary>
    Public ReadOnly Property TotalOfComponentQtyFinal As Decimal
        Get
            Dim res = 0D
            For Each comp As St_Bom_Production_Run_Component In Components
                res += comp.quantity_final
            Next
            Return res
        End Get
    End Property

    ''' <summary>
    ''' Costs the run quantity by mode, and any exception during costing yields 0.
    ''' </summary>
    Public ReadOnly Property EstimatedCost As Decimal
        Get
            Try
                If mode = "M" Then
                    Return EstimateCostToManufacture(quantity)
                End If
                Return EstimateCostToBreakup(quantity)
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Cost per unit of the run; with a quantity of 0 it returns the whole estimate unchanged.
    ''' </summary>
    Public ReadOnly Property CostPriceBreakup As Decimal
        Get
            If quantity = 0 Then Return EstimatedCost
            Return EstimatedCost / quantity
        End Get
    End Property


    ''' <summary>
    ''' Scales each component's extended cost by qty over the bill quantity. For example, an
    ''' extended cost of 20, a bill quantity of 4 and a qty of 2 give 10.
    ''' </summary>
    Public Function EstimateCostToManufacture(qty As Decimal) As Decimal
        Dim total As Decimal
        For Each comp As St_Bom_Production_Run_Component In Components
            Dim line As Decimal
            comp.loadStock(True)
            comp.loadUnit(True)

            ' When the product is zero the divisor becomes 1, so a zero bill quantity does not
            ' divide by zero.
            If Bom.quantity * qty = 0 Then
                line = comp.CostPriceExt / 1 * qty
            Else
                line = comp.CostPriceExt / Bom.quantity * qty
            End If
            total += line
        Next
        Return total
    End Function

    ''' <summary>
    ''' A breakup is costed from the components when the bill says so, otherwise from the finished
    ''' item's cost in the run's unit times qty.
    ''' </summary>
    Public Function EstimateCostToBreakup(qty As Decimal) As Decimal
        If Bom.breakup_use_comp_costprice Then
            Return EstimateCostToManufacture(qty)
        End If
        Return Stock.CostForValue(Unit) * qty
    End Function

#Region "Processing"

    ''' <summary>
    ''' Posts the run and then recalculates the levels and average cost of the finished item and
    ''' its components. A recipe run, made on the fly for an invoice or another run, is posted
    ''' inside its caller's save without the run's own validation (it is never approved).
    ''' </summary>
    Public Sub Process(ddx As MelreDorContext, Optional IsRecipeRun As Boolean = False, Optional cb As Action(Of String) = Nothing)
        ' Completion is checked first, even for recipe runs that skip validation.
        If is_complete Then Throw New InvalidBizException("Already Completed")
        If Not IsRecipeRun AndAlso Not IsValid() Then Throw New InvalidBizException(_error)
        _Process(ddx)
        ' Collects distinct stock numbers, components first and the finished item last, so each
        ' level is recalculated only once after posting.
        Dim stocknos As New List(Of Integer?)
        For Each comp As St_Bom_Production_Run_Component In Components
            If Not stocknos.Contains(comp.stockno) Then stocknos.Add(comp.stockno)
        Next
        If Not stocknos.Contains(stockno) Then stocknos.Add(stockno)
        Dim i As Integer = 0
        For Each sno In stocknos
            i += 1
            ' The optional callback receives a progress line per item, e.g. "Calc Stock Level: 2
            ' of 5".
            If cb IsNot Nothing Then cb(String.Format("Calc Stock Level: {0} of {1}", i, stocknos.Count))
            StMasterStatic.CalcStockLevels(ddx, sno, True)
        Next
    End Sub

    ''' <summary>
    ''' Writes every stock, ledger and serial change between BeginSave and EndSave, then marks the
    ''' run complete with its audit number.
    ''' </summary>
    Private Sub _Process(ddx As MelreDorContext)
        Dim auditno As Long
        Dim stLine As Stdetail
        Dim glLine As Gldetail
        Dim moduleStr As String
        Dim description As String
        Dim creditCostPrice As Decimal
        Dim note As St_Bom_Production_Run_Serial

        Dim qty As Decimal
        ' A positive qty means manufacture and a negative qty means breakup, so isDeduction below
        ' is true only when manufacturing.
        If mode = "M" Then  'if manufacture
            qty = quantity
        Else
            qty = quantity * -1
        End If
        Dim qtySign As Decimal

        Dim serNo As St_Serial_Number

        ddx.BeginSave()
        ' The run and bill are saved at the start of the save, before prodrunno is used in
        ' descriptions and document references.
        ddx.Save(Me)
        ddx.Save(Bom)
        ' The finished item's lot is found or created from its lot reference and supplier and is
        ' stamped on the finished stock line.
        Me.setLot(Stock_Lot.FindOrCreate(ddx, Me.stockno, Me.lot_reference, Me.Stock.supplierno))

        Dim isDeduction As Boolean = qty > 0

        auditno = ddx.getAuditNo("BOM")
        Dim TotCreditBucket As Decimal = 0D

        moduleStr = "BOM"

        'Assume that Me.Stock wont change. If it does change we have problems.
        loadStock()
        description = String.Format("ProdRun {0} - {1}", Me.prodrunno, Me.Stock.stcode)
        Me.loadUnit()
        If Not isDeduction Then
            creditCostPrice = CostPriceBreakup
        End If
        For Each row As St_Bom_Production_Run_Component In Components
            row.loadStock()
            row.loadUnit()
            row.Stock.loadGroup()

            ' Manufacture consumes components, so their stock quantity goes negative, e.g. 3
            ' becomes -3; a breakup returns them with a positive quantity.
            If isDeduction Then
                qtySign = row.quantity * -1 'Reverse quantity because you are using them up to make something else. This makes deductions.
            Else
                qtySign = row.quantity
            End If

            Dim innerProdRun As St_Bom_Production_Run
            ' A recipe component with a shortfall is first made, or broken up, by a nested run
            ' processed as a recipe run within the same save. The row then takes the nested run's
            ' stock item.
            If row.Stock.recipeitem AndAlso row.RecipeQuantityToManufacture > 0 Then
                'prepare the prod run
                innerProdRun = row.RecipeProdRun
                If isDeduction Then
                    innerProdRun.quantity = row.RecipeQuantityToManufacture * -1
                Else
                    innerProdRun.quantity = row.RecipeQuantityToManufacture
                End If
                innerProdRun.branchno = Me.branchno
                innerProdRun.Process(ddx, True, Nothing)
                'update row.Stock
                Dim newstock = innerProdRun.Stock
                row.setStock(newstock)
            End If


            stLine = New Stdetail
            stLine.module_ = moduleStr
            stLine.auditno = auditno
            stLine.stdate = Today
            stLine.editdate = Now
            stLine.usereditno = ddx.ActiveUserNo
            stLine.docrefno = CType(bomno, Integer)
            stLine.dbcrno = prodrunno

            stLine.description = description
            stLine.stockno = row.stockno
            stLine.unitno = row.unitno
            stLine.qty = qtySign
            ' Manufacture values consumed components at their manufacture cost, and a breakup
            ' values returned ones at their cost price. The amount is the absolute cost times
            ' quantity, e.g. 2.50 × -4 gives 10.00, added to TotCreditBucket.
            If isDeduction Then
                creditCostPrice = row.CostPriceManufacture
            Else
                creditCostPrice = row.CostPrice
            End If
            stLine.costprice = Utils.SmartRoundPreferRoundNumber(creditCostPrice)
            If isDeduction Then
                'credit stock
                stLine.credit = Utils.SmartRound(Math.Abs(creditCostPrice * stLine.qty), 2)
                TotCreditBucket += stLine.credit
            Else
                'debit stock
                stLine.debit = Utils.SmartRound(Math.Abs(creditCostPrice * stLine.qty), 2)
                TotCreditBucket += stLine.debit
            End If
            stLine.warehouseno = row.warehouseno
            stLine.branchno = Me.branchno
            stLine.projectno = Me.projectno
            ddx.Save(stLine)

            'moving serial numbers to whatever warehouse we choose
            'so that Manufacture/Breakdown updates the serial no. location
            For Each ser In row.SerialNumbers
                serNo = St_Serial_Number.ForSerialAndStockNo(ddx, ser.serial_number,
                                                                 row.stockno)
                If isDeduction Then
                    serNo.bomno = Me.bomno
                    serNo.bom_prod_runno = Me.prodrunno
                Else
                    'Clear out the bomno as a hack check to mark whether a serial no is no longer applicable to bom production run
                    serNo.bomno = Nothing
                    serNo.bom_prod_runno = Nothing
                End If
                ddx.Save(serNo)
            Next

            ' The ledger line mirrors the stock line's amount on the component group's stock
            ' account.
            glLine = New Gldetail
            glLine.auditno = auditno
            glLine.accountno = row.Stock.Group.accountno_stock
            If isDeduction Then
                'credit stock
                glLine.credit = stLine.credit
            Else
                'debit stock
                glLine.debit = stLine.debit
            End If
            glLine.module_ = moduleStr
            glLine.gldate = Today
            glLine.editdate = Now
            glLine.usereditno = ddx.ActiveUserNo
            glLine.description = description
            glLine.docrefno = CType(bomno, Integer)
            glLine.dbcrno = prodrunno
            glLine.branchno = Me.branchno
            glLine.projectno = Me.projectno
            ddx.Save(glLine)
            ' On breakup each returned component's supplier list price and date are updated.
            ' Purchase date and last cost are updated too, unless the bill costs breakups from
            ' component prices.
            If Not isDeduction Then
                With row.Stock
                    .supplistprice = stLine.costprice
                    .supplistdate = Today
                    If Not Bom.breakup_use_comp_costprice Then
                        .datebought = stLine.stdate
                        .last_purchase_cost = stLine.costprice
                    End If
                    ddx.Save(row.Stock)
                End With
            End If
        Next
        loadStock()
        Stock.loadGroup()

        ' The finished item's line takes the opposite side for the total of the component lines,
        ' so the audit's debits equal its credits.
        qtySign = qty
        stLine = New Stdetail
        stLine.module_ = moduleStr
        stLine.auditno = auditno
        stLine.stdate = Today
        stLine.editdate = Now
        stLine.usereditno = ddx.ActiveUserNo
        stLine.docrefno = CType(bomno, Integer)
        stLine.dbcrno = prodrunno

        stLine.description = description
        stLine.stockno = Me.stockno
        stLine.unitno = Me.unitno
        stLine.qty = qtySign
        If isDeduction Then
            'Debit stock
            stLine.debit = TotCreditBucket
            ' On manufacture the unit cost is the total over the quantity at 4 places, e.g. 10.00
            ' over 4 gives 2.5.
            stLine.costprice = Utils.SmartRound(TotCreditBucket / Math.Abs(qtySign), 4)
            stLine.unitprice = stLine.costprice
        Else
            'Credit stock
            stLine.credit = TotCreditBucket
            stLine.costprice = CostPriceBreakup
            stLine.unitprice = stLine.costprice
        End If
        stLine.warehouseno = Me.receiving_warehouseno
        stLine.branchno = Me.branchno
        stLine.lotno = Me.lotno
        stLine.projectno = Me.projectno
        ddx.Save(stLine)
        ' The supplier list price is restated per buying unit. For example, 2.5 per run unit of
        ' size 1 with a buying unit of 12 gives 30.
        If isDeduction Then
            loadStock()
            loadUnit()
            Stock.loadBuying_Unit()
            Stock.supplistprice = Utils.SmartRound(stLine.costprice, 4) / Unit.unit_quantity * Stock.Buying_Unit.unit_quantity
            Stock.supplistdate = Today
            Stock.datebought = Today
            Stock.last_purchase_cost = stLine.costprice
            ddx.Save(Stock)
        End If
        glLine = New Gldetail
        glLine.auditno = auditno
        glLine.accountno = Stock.Group.accountno_stock
        If isDeduction Then
            'Debit stock
            glLine.debit = TotCreditBucket
        Else
            'Credit stock
            glLine.credit = TotCreditBucket
        End If
        glLine.module_ = moduleStr
        glLine.gldate = Today
        glLine.editdate = Now
        glLine.usereditno = ddx.ActiveUserNo
        glLine.description = description
        glLine.docrefno = CType(bomno, Integer)
        glLine.dbcrno = prodrunno
        glLine.branchno = Me.branchno
        glLine.projectno = Me.projectno
        ddx.Save(glLine)
        ' Finished-item serial numbers follow the same rule as the component ones: linked on
        ' manufacture, released on breakup.
        For Each note In SerialNumbers
            serNo = St_Serial_Number.ForSerialAndStockNo(ddx, note.serial_number,
                                                             stockno)
            If isDeduction Then
                serNo.bomno = Me.bomno
                serNo.bom_prod_runno = Me.prodrunno
            Else
                'Clear out the bomno as a hack check to mark whether a serial no is no longer applicable to bom production run
                serNo.bomno = Nothing
                serNo.bom_prod_runno = Nothing
            End If
            ddx.Save(serNo)
        Next

        ' The audit's postings are checked before the run is marked complete and saved a second
        ' time.
        BValidation.AssertCheckAudit(ddx, auditno)
        is_complete = True
        production_date = DateTime.Now
        Me.auditno = auditno
        Me.employeeno = ddx.ActiveUserNo

        ddx.Save(Me)
        ddx.EndSave()
        ' Notifies bound views that stock on hand and makeable quantity have changed after
        ' posting.
        PropertyHasChanged("SOH")
        PropertyHasChanged("QuantityCanBeMade")
    End Sub

#End Region

    ''' <summary>
    ''' Any add, delete or move renumbers orderer to each row's list position, so the saved order
    ''' matches the list.
    ''' </summary>
    Private Sub Components_ListChanged(sender As Object, e As System.ComponentModel.ListChangedEventArgs) Handles Components.ListChanged
        PropertyHasChanged("Components")
        If e.ListChangedType = ComponentModel.ListChangedType.ItemAdded Or
           e.ListChangedType = ComponentModel.ListChangedType.ItemDeleted Or
           e.ListChangedType = ComponentModel.ListChangedType.ItemMoved Then
            For Each Line As St_Bom_Production_Run_Component In Components.asList
                Line.orderer = Components.IndexOf(Line)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Serial row changes are reported as a change to the SerialNumbers property.
    ''' </summary>
    Private Sub SerialNumbers_ListChanged(sender As Object, e As System.ComponentModel.ListChangedEventArgs) Handles SerialNumbers.ListChanged
        PropertyHasChanged("SerialNumbers")
    End Sub

End Class
End Namespace
