' Manages stock lots, per-warehouse lot quantity levels, units of measure with their conversions
' and dimensions, a fixed list of pricing-method codes, and stock statuses. Lot lookup trims and
' upper-cases the reference. Saving a modified lot rewrites the lot_reference copies held on
' document detail tables. Merging moves those rows and stdetail movements onto the surviving lot,
' deletes the other lot and recalculates levels. A lot's warehouse level sums stdetail quantities
' converted by unit quantity and is upserted for the item's main unit. A measure owns detail lists
' of conversions and dimensions, which are saved after it; dimension calculation values multiply
' into a result that can be stored as JSON.
Namespace Stock
Public Class Stock_Lot
    Inherits DD.Stock.Stock_Lot
    Implements IDetailObject(Of Stmaster)
    Public Sub setParent(ob As Stmaster) Implements IDetailObject(Of Stmaster).setParent
        Me.setStock(ob)
    End Sub

    ''' <summary>
    ''' A null reference returns Nothing at once. Otherwise the reference is trimmed and
    ''' upper-cased, then matched case-insensitively within the stock item, and the first row found
    ''' wins when several match.
    ''' </summary>
    Public Shared Function Find(ddx As MelreDorContext, stockno As Integer, reference As String) As Stock_Lot
        If reference Is Nothing Then Return Nothing
        reference = reference.ToUpperInvariant.Trim
        Dim q As New MelreDorQuery(Of Stock_Lot)(ddx)
        q.AddWhere("stockno", stockno)
        q.addWhereStringInsensitive("lot_reference", reference)
        q.Run()
        If q.List.Count > 0 Then Return q.List(0)
        Return Nothing
    End Function
    ''' <summary>
    ''' Find runs first, so an existing lot is returned unchanged. A new lot stores the reference
    ''' exactly as passed, not in its normalised form, and is saved before being returned so that it
    ''' has a lotno.
    ''' </summary>
    Public Shared Function FindOrCreate(ddx As MelreDorContext, stockno As Integer, reference As String, supplierno As Integer) As Stock_Lot
        Dim ret = Find(ddx, stockno, reference)
        If ret IsNot Nothing Then Return ret
        ret = New Stock_Lot
        ret.active = True
        ret.stockno = stockno
        ret.lot_reference = reference
        ret.supplierno = supplierno
        ddx.Save(ret)
        Return ret
    End Function

    Private Sub Stock_Lot_ModifiedAfterSave() Handles Me.ModifiedAfterSave
        Dim pars = New With {Me.lotno, Me.lot_reference}
        _ddx.runSQL("update inv_creditnote_detail set lot_reference=@lot_reference WHERE lotno=@lotno", pars)
        _ddx.runSQL("update inv_invoice_detail set lot_reference=@lot_reference WHERE lotno=@lotno", pars)
        _ddx.runSQL("update Stock_Wh_Transfer_Order_Detail set lot_reference=@lot_reference WHERE lotno=@lotno", pars)
        _ddx.runSQL("update St_Adjustment_Detail set lot_reference=@lot_reference WHERE lotno=@lotno", pars)
        _ddx.runSQL("update St_Goods_Receiving_Detail set lot_reference=@lot_reference WHERE lotno=@lotno", pars)
        _ddx.runSQL("update St_Return_To_Supplier_Detail set lot_reference=@lot_reference WHERE lotno=@lotno", pars)
        _ddx.runSQL("update Inv_Invoice_Detaillot set lot_reference=@lot_reference WHERE lotno=@lotno", pars)
        _ddx.runSQL("update Qu_Sales_Order_Lot set lot_reference=@lot_reference WHERE lotno=@lotno", pars)
        _ddx.runSQL("update Inv_Creditnote_Detail_Lot set lot_reference=@lot_reference WHERE lotno=@lotno", pars)
    End Sub

    ''' <summary>
    ''' Returns Nothing without a context. Otherwise it loads the receiving document with the
    ''' highest grvno among receiving detail rows for this lot; when there are no rows, max() yields
    ''' null and the property returns Nothing.
    ''' </summary>
    Public ReadOnly Property LastGRV As St_Goods_Receiving
        Get
            If _ddx Is Nothing Then Return Nothing
            Dim x = _ddx.getSQLvalueInt("select max(grvno) from St_Goods_Receiving_Detail WHERE lotno=@lotno", New With {Me.lotno})
            If x.HasValue Then
                Return _ddx.Load(Of St_Goods_Receiving)(x)
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Both lots are loaded before any update, because the into-lot's reference is needed for the
    ''' rewritten rows and the from-lot object is needed for the delete at the end.
    ''' </summary>
    Public Shared Sub Merge(ddx As MelreDorContext, lotnoFrom As Integer, lotnoInto As Integer)
        Dim lotFrom = ddx.Load(Of Stock_Lot)(lotnoFrom)

        Dim lotInto = ddx.Load(Of Stock_Lot)(lotnoInto)

        ' The third property takes the name lot_reference from lotInto.lot_reference, which makes
        ' it the @lot_reference parameter in every statement below.
        Dim pars = New With {lotnoFrom, lotnoInto, lotInto.lot_reference}
        ddx.runSQL("update inv_creditnote_detail set lot_reference=@lot_reference,lotno=@lotnoInto WHERE lotno=@lotnoFrom", pars)
        ddx.runSQL("update Stock_Wh_Transfer_Order_Detail set lot_reference=@lot_reference,lotno=@lotnoInto WHERE lotno=@lotnoFrom", pars)
        ddx.runSQL("update St_Adjustment_Detail set lot_reference=@lot_reference,lotno=@lotnoInto WHERE lotno=@lotnoFrom", pars)
        ddx.runSQL("update St_Goods_Receiving_Detail set lot_reference=@lot_reference,lotno=@lotnoInto WHERE lotno=@lotnoFrom", pars)
        ddx.runSQL("update St_Return_To_Supplier_Detail set lot_reference=@lot_reference,lotno=@lotnoInto WHERE lotno=@lotnoFrom", pars)
        ddx.runSQL("update inv_invoice_detail set lot_reference=@lot_reference,lotno=@lotnoInto WHERE lotno=@lotnoFrom", pars)
        ddx.runSQL("update Inv_Invoice_Detaillot set lot_reference=@lot_reference,lotno=@lotnoInto WHERE lotno=@lotnoFrom", pars)
        ddx.runSQL("update Qu_Sales_Order_Lot set lot_reference=@lot_reference,lotno=@lotnoInto WHERE lotno=@lotnoFrom", pars)
        ddx.runSQL("update Inv_Creditnote_Detail_Lot set lot_reference=@lot_reference,lotno=@lotnoInto WHERE lotno=@lotnoFrom", pars)

        ' stdetail carries only lotno, with no reference copy. Moving its rows transfers the
        ' from-lot's movement quantities to the into-lot, so the level recalculation below sums
        ' them under lotnoInto.
        ddx.runSQL("update stdetail set lotno=@lotnoInto WHERE lotno=@lotnoFrom", pars)

        ' The lot is deleted only after every listed table points at lotnoInto. Levels are then
        ' rebuilt for every lot of the into-lot's stock item in every warehouse.
        ddx.Delete(lotFrom)
        Stock_Lot_Warehouse_Level.UpdateLotWarehouseLevels(ddx, lotInto.Stock)
    End Sub

End Class
Public Class Stock_Lot_Warehouse_Level
    Inherits DD.Stock.Stock_Lot_Warehouse_Level
    ''' <summary>
    ''' When no row matches, a new, unsaved and empty object is returned instead of Nothing, so
    ''' callers always receive an instance.
    ''' </summary>
    Public Shared Function GetStock_Lot_Warehouse_Level(ddx As MelreDorContext, lotno As Integer, warehouseno As Integer) As Stock_Lot_Warehouse_Level
        Dim q As New MelreDorQuery(Of Stock_Lot_Warehouse_Level)(ddx)
        q.AddWhere("lotno", lotno)
        q.AddWhere("warehouseno", warehouseno)
        q.Run()
        If q.List.Count = 0 Then
            Dim ob As New Stock_Lot_Warehouse_Level()
            Return ob
        End If
        Return q.List.Item(0)
    End Function


    ''' <summary>
    ''' Non-stock and service items always count as 0. For other items, each movement quantity is
    ''' multiplied by the UNIT_QUANTITY of its unit row to express it in base units. For example, 2
    ''' of a unit with quantity 12 plus −5 of a unit with quantity 1 gives 19.
    ''' </summary>
    Public Shared Function Calculated_InStock_Warehouse_Lot(ddx As MelreDorContext, item As Stmaster, warehouseno As Integer?, lotno As Integer, asof As DateTime?) As Decimal
        If item.nsiitem = True Or item.serviceitem = True Then Return 0

        Dim cmd As Firebirdsql.Data.FirebirdClient.FbCommand
        ' coalesce turns an empty sum into 0. The double-precision casts are taken back into a
        ' Decimal and rounded to 3 places below.
        Dim s As String = "SELECT coalesce(Sum(cast(stdetail.QTY as double precision) * cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as double precision) ),0) FROM stdetail INNER JOIN STOCK_UNIT_PRICE ON stdetail.UNITNO = STOCK_UNIT_PRICE.PRICENO WHERE stdetail.STOCKNO = @STOCKNO"
        If warehouseno.HasValue Then
            s &= " AND warehouseno = @warehouseno"
        End If
        ' When asof is given, movements dated on or before it count; without it, all dates count.
        If asof.HasValue Then
            s &= " AND STDATE <= @STDATE"
        End If
        ' The lot filter is always applied, unlike the optional warehouse and date filters.
        s &= " AND lotno=@lotno"

        cmd = ddx.SQLCommand(s)
        If warehouseno.HasValue Then
            cmd.Parameters.Add("warehouseno", warehouseno)
        End If
        cmd.Parameters.Add("STOCKNO", item.stockno)
        cmd.Parameters.Add("lotno", lotno)
        If asof.HasValue Then cmd.Parameters.Add("STDATE", asof)
        Dim x As Decimal
        x = ddx.getSQLvalue(cmd)
        x = Math.Round(x, 3)
        Return x
    End Function
    ''' <summary>
    ''' Calls the level update once for every warehouse × lot pair of the item, including pairs with
    ''' no movements, which get a zero row. With 3 warehouses and 4 lots, that is 12 sum queries and
    ''' 12 upserts.
    ''' </summary>
    Public Shared Sub UpdateLotWarehouseLevels(ddx As MelreDorContext, item As Stmaster)
        Dim lots = ddx.AllWhereProp(Of Stock_Lot)("stockno", item.stockno)
        Dim warehouses = ddx.All(Of Stock_Warehouse)
        For Each wh As Stock_Warehouse In warehouses
            For Each lot As Stock_Lot In lots
                UpdateLotWarehouseLevel(ddx, item, wh.warehouseno, lot.lotno)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Reservations are not tracked per lot here: reserved is fixed at 0, so available equals on
    ''' hand. The level is recorded against the item's main unit, and the sum covers all dates.
    ''' </summary>
    Public Shared Sub UpdateLotWarehouseLevel(ddx As MelreDorContext, item As Stmaster, warehouseno As Integer, lotno As Integer)
        Dim reserved As Decimal
        Dim inStock As Decimal
        inStock = Calculated_InStock_Warehouse_Lot(ddx, item, warehouseno, lotno, Nothing)
        reserved = 0
        SetNewLevel(ddx, item.stockno, item.main_unitno, warehouseno, lotno, inStock, reserved)
    End Sub

    ''' <summary>
    ''' quantity_available is derived as on hand minus reserved. The anonymous type's property names
    ''' match the @ parameters.
    ''' </summary>
    Public Shared Sub SetNewLevel(ddx As MelreDorContext, stockno As Integer, unitno As Integer, warehouseno As Integer, lotno As Integer, quantity_on_hand As Decimal, quantity_reserved As Decimal)
        Dim p = New With {stockno, unitno, warehouseno, quantity_on_hand, quantity_reserved, .quantity_available = quantity_on_hand - quantity_reserved, lotno}
        Try

            ' UPDATE OR INSERT matches on (stockno, warehouseno, unitno, lotno), so running the
            ' update again for the same key overwrites the row rather than adding one.
            ddx.runSQL("UPDATE OR INSERT INTO Stock_Lot_Warehouse_Level (stockno,unitno,warehouseno,lotno,quantity_on_hand,quantity_reserved,quantity_available) VALUES  (@stockno,@unitno,@warehouseno,@lotno,@quantity_on_hand,@quantity_reserved,@quantity_available) matching (stockno,warehouseno,unitno,lotno) ", p)
            'Delete all lines for stock with unitno<>item.mainunitno. Correct when unitno changed. 
            ddx.runSQL("DELETE FROM Stock_Lot_Warehouse_Level WHERE stockno=@stockno and unitno<>@unitno", New With {stockno, unitno})
        Catch ex As Firebirdsql.Data.FirebirdClient.FbException
            ' Firebird errors are handed to the context's converter instead of propagating raw.
            ddx.FbExceptionConverterThrower(ex)
        End Try

    End Sub

    Public Property UnitName As String
    Public Property WarehouseName As String
    ''' <summary>
    ''' The context must be assigned before loadUnit and loadWarehouse, whose results fill the
    ''' display-name properties.
    ''' </summary>
    Public Sub LoadDisplayValues(ddx As MelreDorContext)
        _ddx = ddx

        Me.loadUnit()
        Me.UnitName = Unit.unit_name

        Me.loadWarehouse()
        Me.WarehouseName = Warehouse.name
    End Sub
End Class
Public Class Stock_Measure
    Inherits DD.Stock.Stock_Measure
    ''' <summary>
    ''' Both detail lists are keyed by measureno with this measure as their master.
    ''' </summary>
    Sub New()
        Conversions = New MelreDorDetailBindingList(Of Stock_Measure, Stock_Measure_Conversion)("measureno", Me, Nothing)
        Dimensions = New MelreDorDetailBindingList(Of Stock_Measure, Stock_Measure_Dimension)("measureno", Me, Nothing)
    End Sub
    Public Overloads Property Conversions As MelreDorDetailBindingList(Of Stock_Measure, Stock_Measure_Conversion)
    Public Overloads Property Dimensions As MelreDorDetailBindingList(Of Stock_Measure, Stock_Measure_Dimension)

    ''' <summary>
    ''' Prepares both detail lists as belonging to a new master and attaches the context that
    ''' AfterSave later uses to save them.
    ''' </summary>
    Public Sub Init(ddx As MelreDorContext)
        _ddx = ddx
        Me.Conversions.NewMaster()
        Me.Dimensions.NewMaster()
    End Sub
    ''' <summary>
    ''' The detail lists are saved only from this handler, after the measure itself has been saved,
    ''' and they use the measure's own context.
    ''' </summary>
    Private Sub Stock_Measure_AfterSave() Handles Me.AfterSave
        Me.Conversions.Save(_ddx)
        Me.Dimensions.Save(_ddx)
    End Sub
    ''' <summary>
    ''' CalculationValue is an in-memory working value, separate from the stored dimension_value.
    ''' This restores each working value from the stored one. Each assignment goes through the
    ''' setter, which refreshes the result when the measure is loaded.
    ''' </summary>
    Public Sub ResetDimensionCalculationValues()
        If Not Me.Dimensions.IsLoaded Then Exit Sub
        For Each ob In Me.Dimensions
            ob.CalculationValue = ob.dimension_value
        Next
    End Sub
    ''' <summary>
    ''' Raises a change notification so that bound views re-read the computed
    ''' DimensionCalculationResult.
    ''' </summary>
    Public Sub UpdateDimensionCalculationResult()
        Me.PropertyHasChanged("DimensionCalculationResult")
    End Sub

    ''' <summary>
    ''' Multiplies all working values, for example 2.5 × 4 = 10. Unloaded dimensions give 0, while a
    ''' loaded but empty list gives 1 because the product starts at 1.
    ''' </summary>
    Public ReadOnly Property DimensionCalculationResult As Decimal
        Get
            If Not Me.Dimensions.IsLoaded Then Return 0
            Dim ret As Decimal = 1

            For Each ob In Me.Dimensions
                ret *= ob.CalculationValue
            Next
            Return ret
        End Get
    End Property

    ''' <summary>
    ''' Produces text such as "Length:2.5 x Width:4". It returns Nothing when the dimensions are not
    ''' loaded and "None" when the list is empty.
    ''' </summary>
    Public ReadOnly Property DimensionsExplain As String
        Get
            If Not Me.Dimensions.IsLoaded Then Return Nothing
            If Me.Dimensions.Count = 0 Then Return "None"
            Dim l As New List(Of String)
            For Each ob In Me.Dimensions
                l.Add(String.Format("{0}:{1}", ob.dimension_name, ob.CalculationValue))
            Next
            Return Join(l.ToArray, " x ")
        End Get
    End Property
    ''' <summary>
    ''' Stores only the pairs of measuredimensionno and working value as JSON, not the dimension
    ''' rows themselves.
    ''' </summary>
    Public Function GetDimensionValuesStorable() As String
        Dim l As New List(Of Stock_Measure_Dimension.StorableValue)
        For Each ob As Stock_Measure_Dimension In Me.Dimensions
            Dim a As New Stock_Measure_Dimension.StorableValue
            a.measuredimensionno = ob.measuredimensionno
            a.calculation_value = ob.CalculationValue
            l.Add(a)
        Next
        Return AppCore.DataTransfer.JsonStorableObject(Of List(Of Stock_Measure_Dimension.StorableValue))(l)
    End Function
    ''' <summary>
    ''' Dimensions are matched by measuredimensionno, and the first matching entry is used.
    ''' Dimensions with no entry keep their current value, and entries with no dimension are
    ''' ignored. If decoding yields Nothing, nothing changes.
    ''' </summary>
    Public Sub SetDimensionValuesStorable(storable As String)
        Dim l As List(Of Stock_Measure_Dimension.StorableValue) = AppCore.DataTransfer.DecodeStorableObject(Of List(Of Stock_Measure_Dimension.StorableValue))(storable)
        If l Is Nothing Then Exit Sub
        For Each ob As Stock_Measure_Dimension In Me.Dimensions
            For Each a As Stock_Measure_Dimension.StorableValue In l
                If a.measuredimensionno = ob.measuredimensionno Then
                    ob.CalculationValue = a.calculation_value
                    Exit For
                End If
            Next
        Next
    End Sub
End Class
Public Class Stock_Measure_Conversion
    Inherits DD.Stock.Stock_Measure_Conversion
    Implements IDetailObject(Of Stock_Measure)

    Public Sub setParent(ob As Stock_Measure) Implements IDetailObject(Of Stock_Measure).setParent
        Me.setMeasure(ob)
    End Sub

    ''' <summary>
    ''' Loading the related measure needs a context, so the property returns Nothing without one, as
    ''' it does when measureno is null.
    ''' </summary>
    Public ReadOnly Property MeasureName As String
        Get
            If _ddx Is Nothing Then Return Nothing
            If Me.measureno Is Nothing Then
                Return Nothing
            Else
                Return Me.Measure.name
            End If
        End Get
    End Property

    Public ReadOnly Property ConversionMeasureName As String
        Get
            If _ddx Is Nothing Then Return Nothing
            If Me.conversion_measureno Is Nothing Then
                Return Nothing
            Else
                Return Me.Conversion_Measure.name
            End If
        End Get
    End Property
    Public ReadOnly Property DimensionsExplain As String
        Get
            If _ddx Is Nothing Then Return Nothing
            If Me.conversion_measureno Is Nothing Then
                Return Nothing
            Else
                Return Me.Conversion_Measure.DimensionsExplain
            End If
        End Get
    End Property
    ''' <summary>
    ''' Zero maps to zero in both directions so that no division by zero occurs. Results are rounded
    ''' to 4 places, so a round trip is inexact: a factor of 3 reads back as 0.3333, and setting
    ''' 0.3333 stores 3.0003.
    ''' </summary>
    Public Property InverseConversionFactor As Decimal
        Get
            If Me.conversion_factor = 0 Then Return 0
            Return Math.Round(1 / Me.conversion_factor, 4)
        End Get
        Set(value As Decimal)
            If value = 0 Then
                Me.conversion_factor = 0
                Exit Property
            End If
            Me.conversion_factor = Math.Round(1 / value, 4)
        End Set
    End Property

    ''' <summary>
    ''' The placeholders are ordered {0} factor, {2} measure, {3} conversion measure, {1} inverse. A
    ''' factor of 12 reads "12 A per B; 0.0833 B per A".
    ''' </summary>
    Public ReadOnly Property Explanation As String
        Get
            Return String.Format("{0} {2} per {3}; {1} {3} per {2}", Me.conversion_factor, Me.InverseConversionFactor, Me.MeasureName, Me.ConversionMeasureName)
        End Get
    End Property
End Class
Public Class Stock_Measure_Dimension
    Inherits DD.Stock.Stock_Measure_Dimension
    Implements IDetailObject(Of Stock_Measure)

    Public Sub setParent(ob As Stock_Measure) Implements IDetailObject(Of Stock_Measure).setParent
        Me.setMeasure(ob)
    End Sub

    ''' <summary>
    ''' This backing field is not one of the generated columns. The setter notifies the owning
    ''' measure only when it is loaded, so an unloaded parent is not loaded just to be refreshed.
    ''' </summary>
    Private _calcvalue As Decimal
    Public Property CalculationValue As Decimal
        Get
            Return _calcvalue
        End Get
        Set(value As Decimal)
            _calcvalue = value
            If Me.isloadedMeasure Then
                Me.Measure.UpdateDimensionCalculationResult()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Defines the JSON shape used by GetDimensionValuesStorable and SetDimensionValuesStorable.
    ''' </summary>
    Public Class StorableValue
        Public Property measuredimensionno As Integer
        Public Property calculation_value As Decimal
    End Class
End Class
Public NotInheritable Class Stock_Pricing_Method
    Inherits Misc.GenericValueDescriptionClass

    ''' <summary>
    ''' Some codes include a trailing space ("A ", "L "). Stored values are compared with that
    ''' space, so comparisons should use these constants rather than trimmed text.
    ''' </summary>
    Public Const AveragePurchasePrice As String = "A "
    Public Const LastPurchasePrice As String = "LP"
    Public Const ListPricePlusOverhead As String = "L "
    Public Const NoStockRule As String = "NS"
    Public Const OldStockRule As String = "OS"
    Public Const LowStockUseSupplierListElseAvgCost As String = "LS_SL_AVG"
    Public Const HighestAvgOrLastPurchase As String = "H_AVG_LP"

    ''' <summary>
    ''' Builds a new list on every call. The display order places the low-stock rule before the
    ''' old-stock rule, unlike the order in which the constants are declared.
    ''' </summary>
    Public Shared Function All() As System.ComponentModel.BindingList(Of Stock_Pricing_Method)
        Dim ret As New System.ComponentModel.BindingList(Of Stock_Pricing_Method)
        Dim vd As Stock_Pricing_Method

        vd = New Stock_Pricing_Method(AveragePurchasePrice, "Average Purchase Cost")
        ret.Add(vd)
        vd = New Stock_Pricing_Method(LastPurchasePrice, "Last Purchase Cost")
        ret.Add(vd)
        vd = New Stock_Pricing_Method(ListPricePlusOverhead, "Supplier List price + overhead %")
        ret.Add(vd)
        vd = New Stock_Pricing_Method(NoStockRule, "IF SOH=0 USE supplier list price ELSE avg")
        ret.Add(vd)
        vd = New Stock_Pricing_Method(LowStockUseSupplierListElseAvgCost, "IF low stock USE supplier list ELSE avg cost")
        ret.Add(vd)
        vd = New Stock_Pricing_Method(OldStockRule, "days since datebought >= x days use supplier list + overhead % ELSE avg cost")
        ret.Add(vd)
        vd = New Stock_Pricing_Method(HighestAvgOrLastPurchase, "Highest of Avg or Last Purchase")
        ret.Add(vd)
        Return ret
    End Function

    Public Sub New(valu As String, descr As String)
        Me.Value = valu
        Me.Description = descr
    End Sub

End Class
Public Class Stock_Status
    Inherits DD.Stock.Stock_Status
    Implements ITransportable

    ''' <summary>
    ''' Null and empty names return Nothing. Otherwise the status is matched case-insensitively; if
    ''' none matches, one is created with the name as given, saved and returned.
    ''' </summary>
    Public Shared Function forName(ddx As MelreDorContext, ByVal name As String) As Stock_Status
        If name Is Nothing Then Return Nothing
        If String.IsNullOrEmpty(name) Then Return Nothing
        Dim q As New MelreDorQuery(Of Stock_Status)(ddx)
        q.addWhereStringInsensitive("name", name)
        q.Run()
        If q.List.Count > 0 Then
            Return q.List(0)
        Else
            Dim ret As New Stock_Status
            ret.name = name
            ddx.Save(ret)
            Return ret
        End If
    End Function

    ''' <summary>
    ''' The status name serves as its transport identity, and GetLocalIDByTransportID resolves it
    ''' back through the name column.
    ''' </summary>
    Public Function TransportID() As String Implements ITransportable.TransportID
        Return Me.name
    End Function

    Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        Return TransportableHelper.GetLocalIDByTransportIDBySingleColumn(Of Stock_Status)(ddx, id, "name")
    End Function
End Class
End Namespace
