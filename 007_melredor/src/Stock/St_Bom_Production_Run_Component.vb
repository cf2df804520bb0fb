' Models one component line of a production run, deriving stock availability, costing and
' allocation figures from the linked stock item, its bill-of-material line and the parent run.
' Changing quantity_raw or quantity_final raises PropertyChanged, which recomputes quantity from
' the run quantity and then grows or trims the SerialNumbers child list to match. Serial numbers
' are loaded after the row loads and saved after it saves, when the context cache is also cleared;
' a modified save also refreshes the stock item's reserved levels. Recipe components lazily build
' a nested production run for their own bill of material. Init supplies the context and must be
' called before cache-, config- or save-dependent members are used.
Namespace Stock
    Public Class St_Bom_Production_Run_Component
        Inherits DD.Stock.St_Bom_Production_Run_Component
        Implements IDetailObject(Of St_Bom_Production_Run)
        Implements IStockRelatedDetail

        ''' <summary>
        ''' Child list of serial number rows keyed on prodruncomponentno; EnsureSerialNumbers keeps
        ''' its count in line with quantity for serialised stock.
        ''' </summary>
        Public WithEvents SerialNumbers As New MelreDorDetailBindingList(Of St_Bom_Production_Run_Component, St_Bom_Prod_Run_Com_Serialno)("prodruncomponentno", Me, Nothing)

        Public Sub setParent(ByVal ob As St_Bom_Production_Run) Implements IDetailObject(Of St_Bom_Production_Run).setParent
            setProdrun(ob)
        End Sub

        ''' <summary>
        ''' Stores the context used for caching, config lookups and saves, and starts a fresh master
        ''' for the serial list.
        ''' </summary>
        Public Sub Init(ddx As MelreDorContext)
            _ddx = ddx
            SerialNumbers.NewMaster()
        End Sub

        ''' <summary>
        ''' Nested run for a recipe component, built on the first read of RecipeProdRun and kept
        ''' until ClearRecipeProdRun drops it.
        ''' </summary>
        Dim _reciperun As St_Bom_Production_Run = Nothing
        Public Sub ClearRecipeProdRun()
            _reciperun = Nothing
        End Sub

        Public ReadOnly Property RecipeProdRun As St_Bom_Production_Run
            Get
                ' The cached run has its quantity resynced to quantity_raw on every read, so later
                ' edits to the raw quantity flow through without rebuilding it.
                If _reciperun IsNot Nothing Then
                    _reciperun.quantity = quantity_raw
                    Return _reciperun
                End If
                If Not stockno.HasValue Then Return Nothing
                Me.loadStock(False, False)
                If Me.Stock.groupno.HasValue Then Me.Stock.loadGroup(False, False)
                ' Only items flagged both recipeitem and bom get a nested run; otherwise Nothing
                ' is returned, which QuantityCanBeMade treats as nothing makeable.
                If Not Me.Stock.recipeitem Then Return Nothing
                If Not Me.Stock.bom Then Return Nothing

                ' The bill-of-material lookup and run initialisation happen between a BeginSave
                ' and EndSave on the shared context.
                _ddx.BeginSave(False, False, Nothing, Nothing)
                Dim bo As St_Bill_Of_Material = St_Bill_Of_Material.forStockItem(_ddx, stockno)

                Dim prodrun As New St_Bom_Production_Run()
                prodrun.Init(_ddx, bo)
                _ddx.EndSave(False)
                prodrun.quantity = quantity_raw
                _reciperun = prodrun
                Return prodrun
            End Get
        End Property

        ''' <summary>
        ''' Stops at the first failure, leaving its message in _error or as a column error. The
        ''' order is: every serial filled and valid, stock and warehouse set, no lot tracking, then
        ''' allocation bounds when reservations are enabled.
        ''' </summary>
        Public Function isValid() As Boolean Implements IStockRelatedDetail.isValid
            ClearErrors()
            For Each sn In SerialNumbers
                If String.IsNullOrEmpty( sn.serial_number) Then
                    _error = "Component Serial Number not filled in"
                    Return False
                End If
                If Not sn.IsValid Then
                    _error = sn.Error
                    Return False
                End If
            Next

            If Not stockno.HasValue Then
                SetColumnError("stockno", "Stock Item Required")
                Return False
            End If
            If Not warehouseno.HasValue Then
                SetColumnError("warehouseno", "Warehouse Required")
                Return False
            End If
            If Me.Stock.is_lot_tracking Then
                _error = "Component: Lot Tracking Not Supported"
                Return False
            End If

            If StockReservationMode <> St_Bom_Production_Run.StockReservationModes.None Then
                If quantity_allocated > QuantityAvailableToAllocate Then
                    SetColumnError("quantity_allocated", "Allocated Too Much")
                    Return False
                End If
                If quantity_allocated > quantity Then
                    SetColumnError("quantity_allocated", "Allocated More Than Quantity")
                    Return False
                End If
                ' With reservations on, the allocation must equal min(quantity, available):
                ' quantity 10 with 6 available requires exactly 6, since 7 fails the first check
                ' and 5 fails this one.
                If quantity_allocated < Math.Min(quantity, QuantityAvailableToAllocate) Then
                    SetColumnError("quantity_allocated", "Allocation Required")
                    Return False
                End If
            End If

            Return True
        End Function

        ''' <summary>
        ''' New serial rows are created already parented to this component and sharing its context.
        ''' </summary>
        Private Sub SerialNumbers_AddingNew(sender As Object, e As System.ComponentModel.AddingNewEventArgs) Handles SerialNumbers.AddingNew
            Dim baseob As New St_Bom_Prod_Run_Com_Serialno()
            baseob.setParent(Me)
            baseob._ddx = _ddx
            e.NewObject = baseob
        End Sub

        Public ReadOnly Property CostPriceRounded As Decimal
            Get
                Return AppCore.Utils.SmartRoundPreferRoundNumber(CostPrice, 2)
            End Get
        End Property

        ''' <summary>
        ''' In mode "M", or when the bill of material says break-ups use component cost, this is the
        ''' stock item's cost for the unit. Otherwise the run's break-up cost is shared by quantity:
        ''' break-up cost 100, total final component quantity 20 and BOM quantity 2 gives (100/20)*2
        ''' = 10. A zero total gives 0 instead of dividing by zero.
        ''' </summary>
        Public ReadOnly Property CostPrice As Decimal
            Get
                If Prodrun.mode = "M" Then
                    Return CostPriceManufacture
                End If
                If Prodrun.Bom.breakup_use_comp_costprice Then
                    Return CostPriceManufacture
                End If

                If Prodrun.TotalOfComponentQtyFinal = 0 Then Return 0
                Return (Prodrun.CostPriceBreakup / Prodrun.TotalOfComponentQtyFinal) * Bom.quantity
            End Get
        End Property

        ''' <summary>
        ''' Cost multiplied by QuantityPer, which is quantity_raw in mode "M" and quantity_final
        ''' otherwise.
        ''' </summary>
        Public ReadOnly Property CostPriceExt As Decimal
            Get
                Return CostPrice * QuantityPer
            End Get
        End Property

        ''' <summary>
        ''' Warehouse available quantity plus the figure from Calculate_ReservedForManufacturing,
        ''' floored at zero; any exception yields -1, which RecipeQuantityToManufacture treats as no
        ''' stock.
        ''' </summary>
        Public ReadOnly Property StockAvailableWarehouse As Decimal
            Get
                Try
                    Return Math.Max(Stock.getWarehouseLevel(warehouseno).quantity_available + Stock.Calculate_ReservedForManufacturing(_ddx, warehouseno, True, Nothing), 0)
                Catch ex As Exception
                    Return -1
                End Try

            End Get
        End Property
        ''' <summary>
        ''' Global available quantity floored at zero, or 0 when no stock item is set.
        ''' </summary>
        Public ReadOnly Property StockAvailableGlobal As Decimal
            Get
                If Not stockno.HasValue Then Return 0

                Return Math.Max(Stock.stock_available, 0)
            End Get
        End Property

        Public ReadOnly Property StockOnOrder As Decimal
            Get
                If Not stockno.HasValue Then Return 0
                Return Stock.onorder
            End Get
        End Property

        Public ReadOnly Property CostPriceManufacture As Decimal
            Get
                If stockno.HasValue Then
                    Return Stock.CostForValue(Unit, Nothing)
                End If
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' Run units makeable from warehouse stock: (available + already allocated) / quantity_raw,
        ''' scaled by the BOM quantity; available 8, allocated 2, raw 5 and BOM 1 gives 2. Non-stock
        ''' and service items count as unlimited. Recipe items take the larger of that and what
        ''' their nested run can make, scaled the same way, or 0 with no nested run; negatives
        ''' become 0.
        ''' </summary>
        Public ReadOnly Property QuantityCanBeMade As Decimal
            Get
                If Not stockno.HasValue Then Return 0

                Dim qty As Decimal = 0
                If quantity_raw = 0 Then
                    qty = 0
                Else
                    qty = ((StockAvailableWarehouse + quantity_allocated) / quantity_raw) * Bom.quantity
                End If
                If Me.Stock.nsiitem Or Me.Stock.serviceitem Then
                    qty = Decimal.MaxValue - 1
                End If
                If Me.Stock.recipeitem Then
                    If RecipeProdRun Is Nothing OrElse quantity_raw = 0 Then
                        qty = 0
                    Else
                        qty = Math.Max(qty, (RecipeProdRun.QuantityCanBeMade / quantity_raw) * Bom.quantity)
                    End If
                End If
                If qty < 0 Then qty = 0
                Return qty
            End Get
        End Property

        ''' <summary>
        ''' Same calculation as QuantityCanBeMade, but against global stock and the nested run's
        ''' global figure.
        ''' </summary>
        Public ReadOnly Property QuantityCanBeMadeGlobal As Decimal
            Get
                If Not stockno.HasValue Then Return 0
                Dim qty As Decimal = 0
                If quantity_raw = 0 Then
                    qty = 0
                Else
                    qty = ((StockAvailableGlobal + quantity_allocated) / quantity_raw) * Bom.quantity
                End If
                If Me.Stock.nsiitem Or Me.Stock.serviceitem Then
                    qty = Decimal.MaxValue - 1
                End If
                If Me.Stock.recipeitem Then
                    If RecipeProdRun Is Nothing OrElse quantity_raw = 0 Then
                        qty = 0
                    Else
                        qty = Math.Max(qty, (RecipeProdRun.QuantityCanBeMadeGlobal / quantity_raw) * Bom.quantity)
                    End If
                End If
                If qty < 0 Then qty = 0
                Return qty
            End Get
        End Property

        ''' <summary>
        ''' Amount a recipe still needs made after using positive warehouse stock: quantity 10 with
        ''' 4 available gives 6, floored at zero.
        ''' </summary>
        Public ReadOnly Property RecipeQuantityToManufacture As Decimal
            Get
                Dim qty As Decimal
                If StockAvailableWarehouse > 0 Then
                    qty = quantity - StockAvailableWarehouse
                Else
                    qty = quantity
                End If
                If qty < 0 Then qty = 0
                Return qty
            End Get
        End Property
        ''' <summary>
        ''' The whole run needs quantity_raw per BOM quantity times the run quantity, less what can
        ''' be allocated; raw 3, BOM 1 and run 5 need 15, so with 9 allocatable the shortfall is 6.
        ''' Any error, such as a missing BOM or run, gives 0.
        ''' </summary>
        Public ReadOnly Property QuantityShortfall As Decimal ' amount required over available
            Get
                Try
                    Dim reqpr As Decimal = (quantity_raw / Bom.quantity) * Prodrun.quantity
                    Return Math.Max(reqpr - QuantityAvailableToAllocate, 0)
                Catch ex As Exception
                    Return 0
                End Try
            End Get
        End Property
        ''' <summary>
        ''' Part of the shortfall that other warehouses could cover, capped at global stock minus
        ''' warehouse stock and floored at zero.
        ''' </summary>
        Public ReadOnly Property QuantityToTransfer As Decimal
            Get
                Try
                    Dim avail As Decimal = Math.Min(QuantityShortfall, StockAvailableGlobal - StockAvailableWarehouse)
                    Return Math.Max(avail, 0)
                Catch ex As Exception
                    Return 0
                End Try
            End Get
        End Property
        ''' <summary>
        ''' Shortfall left after transfers and stock already on order; shortfall 6, transfer 2 and
        ''' on order 1 leave 3 to order.
        ''' </summary>
        Public ReadOnly Property QuantityToOrder As Decimal
            Get
                Try
                    Dim avail As Decimal = QuantityShortfall - QuantityToTransfer - StockOnOrder
                    Return Math.Max(avail, 0)
                Catch ex As Exception
                    Return 0
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Read from configuration on every access, so validation and allocation follow the current
        ''' setting.
        ''' </summary>
        Public ReadOnly Property StockReservationMode As St_Bom_Production_Run.StockReservationModes
            Get
                Return _ddx.Config.getProdRunStockReservationMode()
            End Get
        End Property

        ''' <summary>
        ''' Allocation still needed to reach min(quantity, available), or 0 when reservation is off;
        ''' it goes negative when more is already allocated.
        ''' </summary>
        Public ReadOnly Property QuantityToAllocate As Decimal
            Get
                If StockReservationMode = St_Bom_Production_Run.StockReservationModes.None Then Return 0
                Return Math.Min(quantity, Me.QuantityAvailableToAllocate) - quantity_allocated
            End Get
        End Property

        ''' <summary>
        ''' Service, non-stock, discount and trade-in items report their full quantity as available.
        ''' Otherwise the result is in-stock quantity less production-run reservations (computed
        ''' with this component's number) and job card reservations. It is cached on the context
        ''' under a key built from run, component, warehouse and stock, and AfterSave clears that
        ''' cache.
        ''' </summary>
        Public ReadOnly Property QuantityAvailableToAllocate As Decimal
            Get
                If Not stockno.HasValue Then Return 0


                Me.loadStock(False, False)
                If Me.Stock.serviceitem Then
                    Return quantity
                End If
                If Me.Stock.nsiitem Then
                    Return quantity
                End If
                If Me.Stock.is_discount Then
                    Return quantity
                End If
                If Me.Stock.is_trade_in Then
                    Return quantity
                End If

                Dim ck As String = AppCore.Utils.cachekeybuild("St_Bom_Production_Run_Component", "QuantityAvailableToAllocate", prodrunno, prodruncomponentno, warehouseno, stockno)
                Dim ret As Decimal
                If _ddx.CacheTryGet(ret, ck) Then Return ret

                Dim stk As Decimal = StMasterStatic.InStockNonCached(_ddx, stockno, warehouseno)
                Dim resstk As Decimal = StMasterStatic.CalculateStockReservedProductionRun(_ddx, stockno, warehouseno, prodruncomponentno)
                Dim resstk2 As Decimal = StMasterStatic.CalculateStockReservedJobcard(_ddx, stockno, warehouseno )
                ret = stk - resstk - resstk2

                _ddx.CacheSet(ret, ck)
                Return ret
            End Get
        End Property

        ''' <summary>
        ''' Serial numbers are loaded whenever the component row loads.
        ''' </summary>
        Private Sub St_Bom_Production_Run_Component_AfterLoad() Handles MyBase.AfterLoad
            SerialNumbers.Load(Nothing, False)
        End Sub


        ''' <summary>
        ''' After a modified save, refreshes stock reservation levels, raises a change notification
        ''' and, when the parent run is loaded, has it raise its own.
        ''' </summary>
        Private Sub St_Bom_Production_Run_Component_ModifiedAfterSave() Handles MyBase.ModifiedAfterSave
            UpdateReservedAndStockLevels()
            PropertyHasChanged("NotSet")
            If isloadedProdrun() Then
                Prodrun.doPropertyHasChanged()
            End If
        End Sub

        ''' <summary>
        ''' Any edit to the serial list marks the component as changed.
        ''' </summary>
        Private Sub SerialNumbers_ListChanged(sender As Object, e As System.ComponentModel.ListChangedEventArgs) Handles SerialNumbers.ListChanged
            PropertyHasChanged("SerialNumbers")
        End Sub

        ''' <summary>
        ''' Shadowing re-exposes the base columns so they can implement IStockRelatedDetail.
        ''' </summary>
        Public Shadows Property quantity As Decimal Implements IStockRelatedDetail.quantity
            Get
                Return MyBase.quantity
            End Get
            Set(value As Decimal)
                MyBase.quantity = value
            End Set
        End Property

        Public Shadows Property stockno As System.Nullable(Of Integer) Implements IStockRelatedDetail.stockno
            Get
                Return MyBase.stockno
            End Get
            Set(value As System.Nullable(Of Integer))
                MyBase.stockno = value
            End Set
        End Property

        Public Shadows Property unitno As System.Nullable(Of Integer)
            Get
                Return MyBase.unitno
            End Get
            Set(value As System.Nullable(Of Integer))
                MyBase.unitno = value
            End Set
        End Property

        ''' <summary>
        ''' Only for serial-tracked stock: adds blank rows while the count is below quantity, then
        ''' removes from the end while it is above.
        ''' </summary>
        Public Sub EnsureSerialNumbers()
            With Me
                If .Stock.serialno Then
                    Do While .SerialNumbers.Count < .quantity
                        .SerialNumbers.AddNew()
                        ._ddx = _ddx

                    Loop
                    Do While .SerialNumbers.Count > .quantity
                        .SerialNumbers.RemoveFromEnd(Nothing)
                    Loop
                End If
            End With
        End Sub

        ''' <summary>
        ''' Scales the per-BOM quantity to the run, using quantity_raw in mode "M" and
        ''' quantity_final otherwise; raw 2, BOM 4 and run 10 gives 5. A zero BOM or run quantity
        ''' gives 0 without dividing. The serial rows are then resized.
        ''' </summary>
        Public Sub UpdateQuantity()
            With Me
                If Bom.quantity * Prodrun.quantity = 0 Then
                    .quantity = 0
                Else
                    If Prodrun.mode = "M" Then
                        .quantity = (.quantity_raw / Bom.quantity) * Prodrun.quantity
                    Else
                        .quantity = (.quantity_final / Bom.quantity) * Prodrun.quantity
                    End If
                End If
                .EnsureSerialNumbers()
            End With
        End Sub

        ''' <summary>
        ''' Setting this writes quantity_raw or quantity_final for the run's mode, which triggers
        ''' UpdateQuantity through PropertyChanged.
        ''' </summary>
        Public Property QuantityPer As Decimal
            Get
                If Prodrun.mode = "M" Then
                    Return quantity_raw
                Else
                    Return quantity_final
                End If
            End Get
            Set(value As Decimal)
                If Prodrun.mode = "M" Then
                    quantity_raw = value
                Else
                    quantity_final = value
                End If
            End Set
        End Property

        Private Sub St_Bom_Production_Run_Component_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
            If e.PropertyName = "quantity_raw" Or e.PropertyName = "quantity_final" Then
                UpdateQuantity()
            End If
        End Sub

        ''' <summary>
        ''' Saves the child serial rows, then clears the context cache so cached availability
        ''' figures are recomputed.
        ''' </summary>
        Private Sub St_Bom_Production_Run_Component_AfterSave() Handles MyBase.AfterSave
            SerialNumbers.Save(_ddx)
            If _ddx IsNot Nothing Then
                _ddx.ClearCache()
            End If
        End Sub

        ''' <summary>
        ''' When False, UpdateReservedAndStockLevels returns without touching stock.
        ''' </summary>
        Public Property DoReservedStockLevelsOnSave As Boolean = True

        ''' <summary>
        ''' Recomputes the stock item's levels for this warehouse and saves the stock record in a
        ''' separate context derived from the current one. A deadlock rolls back and retries with no
        ''' limit; any other error rolls back and is rethrown.
        ''' </summary>
        Public Sub UpdateReservedAndStockLevels()
            If DoReservedStockLevelsOnSave = False Then
                Return
            End If

            If stockno.HasValue Then
                Me.loadStock(False, False)
                Dim bOK As Boolean = False
                Do Until bOK

                    ' A new context is made for each attempt, so a retry never reuses the
                    ' rolled-back one.
                    Dim lddx As MelreDorContext = Main.newMelreDorContext(_ddx)

                    Try
                        lddx.BeginSave(False, False, Nothing, Nothing)
                        Me.Stock.OnSalesOrder(lddx, warehouseno, 0, Nothing)
                        lddx.Save(Me.Stock)
                        lddx.EndSave(False)
                        bOK = True
                    Catch ex As DatabaseDeadlockException
                        lddx.RollbackTransaction()
                    Catch ex As Exception
                        lddx.RollbackTransaction()
                        Throw
                    End Try
                Loop

            End If
        End Sub

    End Class
End Namespace
