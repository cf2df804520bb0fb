' Keeps one stock take line in step with its stock item: it copies master data, reads warehouse or
' lot stock levels, and works out count variances and their values. For serialised items it holds
' a child list of serial rows whose size follows the absolute quantity difference. That list is
' resized whenever the line loads or its counted quantity changes, and it is saved after the line
' itself. Validation checks each serial row and rejects repeated serial numbers.
Option Strict On

Namespace Stock
Public Class Stock_Take_Detail
    Inherits DD.Stock.Stock_Take_Detail
    Implements IDetailObject(Of Stock_Take)

    ''' <summary>
    ''' In-stock serial numbers of this stock item, filled by LoadSerials.
    ''' </summary>
    Public WithEvents Serials As New MelreDorBindingList(Of St_Serial_Number)

    ''' <summary>
    ''' Serial rows belonging to this line, linked through takedetailno; there is one row per unit
    ''' of variance.
    ''' </summary>
    Public WithEvents SerialsAddedRemoved As New MelreDorDetailBindingList(Of Stock_Take_Detail, Stock_Take_Serial)("takedetailno", Me)

    Public __ImportSeenBefore As Boolean = False

    ''' <summary>
    ''' Must run before any method that reads _ddx.
    ''' </summary>
    Public Sub Init(ddx As MelreDorContext)
        _ddx = ddx
        ' some kind of null, create a detail list subscribing to the master thats not there
        SerialsAddedRemoved.NewMaster()
    End Sub

    ''' <summary>
    ''' Reports the first failure on the SupplierCode column so the line shows an error, and returns
    ''' False at once.
    ''' </summary>
    Public Function isValid() As Boolean
        ClearErrors()

        For Each serial In SerialsAddedRemoved
            If Not serial.isValid Then
                _error = serial.Error
                SetColumnError("SupplierCode", _error)
                Return False
            End If
        Next

        ' Compares every pair; the reference check keeps a row from matching itself, and both rows
        ' of the first duplicate pair are marked.
        For Each s1 In SerialsAddedRemoved
            For Each s2 In SerialsAddedRemoved
                If (s1.serial = s2.serial) And (Not s1 Is s2) Then
                    _error = "Serial Number duplicate"
                    SetColumnError("SupplierCode", _error)
                    s1.SetColumnError("serial", "Duplicate")
                    s2.SetColumnError("serial", "Duplicate")
                    Return False
                End If
            Next
        Next

        Return True
    End Function

    ' no detail manager set up, so cannot use AddDetail
    Public Sub LoadSerials()
        ' Replaces the list, so serials from an earlier call do not stay behind.
        Serials = New MelreDorBindingList(Of St_Serial_Number)

        For Each s In _ddx.AllWhereProp(Of St_Serial_Number)("stockno", stockno)
            If s.InStock Then
                Serials.Add(s)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Positive when more was counted than is on hand; for example, counted 8 and onhand 10 gives
    ''' -2.
    ''' </summary>
    Public Overridable ReadOnly Property QtyDiff As Decimal
        Get
            Return counted - onhand
        End Get
    End Property

    ''' <summary>
    ''' Prefers the name stored on the line, then falls back to the stock item's main unit, and
    ''' gives Nothing when there is no stock item or main unit.
    ''' </summary>
    Public ReadOnly Property _UnitName As String
        Get
            If String.IsNullOrEmpty(unit_name) = False Then
                Return unit_name
            End If
            If Me.stockno Is Nothing Then Return Nothing
            loadStock()
            If Me.Stock.main_unitno Is Nothing Then Return Nothing
            Stock.loadMain_Unit()
            Return Stock.Main_Unit.unit_name
        End Get
    End Property

    Public Overridable ReadOnly Property Amount As Decimal
        Get
            ' Variance valued at cost and rounded to cents; for example, -2 × 3.50 = -7.00.
            Return AppCore.Utils.SmartRound(QtyDiff * costprice, 2)
        End Get
    End Property

    Public ReadOnly Property RetailAmount As Decimal
        Get
            Return AppCore.Utils.SmartRound(QtyDiff * pr10inc, 2)
        End Get
    End Property

    Public ReadOnly Property OnHandValue As Decimal
        Get
            Return AppCore.Utils.SmartRound(onhand * costprice, 2)
        End Get
    End Property

    Public ReadOnly Property VariancePercentage As Decimal
        Get
            ' Variance as a percentage of the quantity on hand, rounded to a whole number.
            Return AppCore.Utils.SmartRound(CDec(AppCore.Utils.PercentageOfTotal(QtyDiff, onhand)), 0)
        End Get
    End Property

    Public ReadOnly Property VarianceValuePercentage As Decimal
        Get
            Return AppCore.Utils.SmartRound(CDec(AppCore.Utils.PercentageOfTotal(QtyDiff * costprice, onhand * costprice)), 0)
        End Get
    End Property

    ''' <summary>
    ''' Stock, take and unit are loaded first because every branch reads them.
    ''' </summary>
    Public Overridable Sub UpdateSOH()
        loadStock()
        loadTake()
        loadUnit()

        If Me.lotno IsNot Nothing Then
            Dim lwl As Stock_Lot_Warehouse_Level
            Try
                lwl = Stock_Lot_Warehouse_Level.GetStock_Lot_Warehouse_Level(_ddx, Me.lotno.Value, Me.Take.warehouseno.Value)
                ' Warehouse levels are held in base units and are converted to this line's unit;
                ' for example, 24 on hand with unit_quantity 12 gives 2.
                Me.onhand = lwl.quantity_on_hand / Me.Unit.unit_quantity
                Me.reserved = lwl.quantity_reserved / Me.Unit.unit_quantity
                Me.confirmed_demand = Me.Stock.confirmed_demand / Me.Unit.unit_quantity
            Catch ex As DatabaseNotFoundException
                ' A lot with no level row in this warehouse counts as holding nothing.
                Me.onhand = 0
                Me.reserved = 0
                Me.confirmed_demand = Me.Stock.confirmed_demand
            End Try
        Else
            Dim lei As Stock_Warehouse_Level
            Try
                lei = Me.Stock.getWarehouseLevel(Me.Take.warehouseno)
                Me.onhand = lei.quantity_on_hand / Me.Unit.unit_quantity
                Me.reserved = lei.quantity_reserved / Me.Unit.unit_quantity
                Me.confirmed_demand = lei.quantity_confirmed_demand / Me.Unit.unit_quantity
            Catch ex As DatabaseNotFoundException
                ' With no level row for the warehouse, the stock item's overall totals are used,
                ' without unit conversion.
                Me.onhand = Me.Stock.instock
                Me.reserved = Me.Stock.stock_reserved
                Me.confirmed_demand = Me.Stock.confirmed_demand
            End Try
        End If
        ' Extended values are recomputed because onhand has just changed.
        costextend = Math.Round((Me.onhand * Me.costprice), 2)

        pr10excext = Me.pr10exc * Me.onhand
        pr10incext = Me.pr10inc * Me.onhand
    End Sub

    Public Overridable Sub UpdateFromStmaster()
        loadStock()
        Stock.loadBin()
        Stock.loadMain_Unit()
        Stock.loadGroup()

        ' A line with no unit of its own takes the stock item's main unit.
        If unitno Is Nothing Then unitno = Stock.main_unitno
        If unitno IsNot Nothing Then
            loadUnit()
            unit_name = Unit.unit_name
        End If
        costprice = Me.Stock.CostForValue(Me.Unit)
        ' Selling prices always come from the main unit, not from the line's unit.
        pr10inc = Me.Stock.Main_Unit.pr10_inc
        pr10incext = Me.pr10inc * Me.onhand
        pr10exc = Me.Stock.Main_Unit.pr10_exc
        pr10excext = Me.pr10exc * Me.onhand

        If Stock.Bin Is Nothing Then
            bin = "[No Bin]"
        Else
            bin = Stock.Bin.DisplayText
        End If

        If Stock.Group Is Nothing Then
            stgroupdescr = "[No Group]"
        Else
            stgroupdescr = Stock.Group.display_text
        End If

        ' The guard avoids dividing by zero; otherwise, exc 15 and cost 10 give a markup of 50.
        If costprice = 0 Then
            pr10markuponcost = 0
        Else
            pr10markuponcost = (pr10exc - costprice) / costprice * 100
        End If
        costextend = Math.Round((Me.onhand * Me.costprice), 2)

        isactive = Stock.isactive
        stockcode = Stock.stcode
        description = Stock.description1
        barcode = AppCore.Utils.coalesce(Stock.barcode, Stock.stcode)
        brandname = Stock.brand_name

        If lotno IsNot Nothing Then
            loadLot()
            lot_reference = Lot.lot_reference
        End If

        has_serialnumber = Stock.serialno

        ' Makes sure serial rows exist to be sized later by AssureSerialsNumbers.
        If has_serialnumber Then
            If Not SerialsAddedRemoved.IsLoaded Then
                SerialsAddedRemoved.Load(Nothing)
            End If
        End If
    End Sub

    Public Sub setParent(ob As Stock_Take) Implements IDetailObject(Of Stock_Take).setParent
        setTake(ob)
    End Sub

    Private Sub Stock_Take_Detail_AfterLoad() Handles Me.AfterLoad
        ' A zero ex-tax price alongside a non-zero inc-tax price is taken as a sign that the line
        ' was never filled from the stock master, so it is refreshed.
        If pr10exc = 0 And pr10inc <> 0 Then
            UpdateFromStmaster()
        End If

        ' The serial rows are reloaded and then brought to the size the current variance needs.
        If has_serialnumber Then
            SerialsAddedRemoved.Load(Nothing)
            AssureSerialsNumbers()
        End If
    End Sub

    Private Sub AssureSerialsNumbers()
        If stockno Is Nothing Then Exit Sub

        Dim saved = False

        If has_serialnumber = False Then
            If SerialsAddedRemoved.Count > 0 Then
                _ddx.BeginSave()
                Dim list = New List(Of Stock_Take_Serial)(SerialsAddedRemoved)
                For Each s In list
                    SerialsAddedRemoved.DeleteItem(_ddx, s)
                Next
                _ddx.EndSave()
                saved = True
            End If
            Exit Sub
        End If

        ' The labels form a loop: a blank serial row is added until the count reaches |QtyDiff|.
        GoTo noserialnumbertest

SaveNow:
        SerialsAddedRemoved.AddNew()

        saved = True

noserialnumbertest:
        If SerialsAddedRemoved.Count < Math.Abs(QtyDiff) Then GoTo SaveNow

        ' Surplus rows are taken from the end and deleted from the database one at a time; for
        ' example, if QtyDiff goes from -3 to -1, the last two rows are removed.
        While SerialsAddedRemoved.Count > Math.Abs(QtyDiff)
            _ddx.BeginSave()
            If SerialsAddedRemoved.Count > 0 Then
                Dim lastone = SerialsAddedRemoved.Item(SerialsAddedRemoved.Count - 1)
                SerialsAddedRemoved.RemoveAt(SerialsAddedRemoved.Count - 1)
                _ddx.Delete(lastone)
                saved = True
            End If
            _ddx.EndSave()
        End While

        ' Each remaining row is relinked to this line and given its context, which its own isValid
        ' needs.
        For Each r In SerialsAddedRemoved
            r.setTakedetail(Me)
            r._ddx = _ddx
        Next

    End Sub


    Private Sub Stock_Take_Detail_AfterSave() Handles Me.AfterSave
        ' Serial rows are written only after the line's own save.
        SerialsAddedRemoved.Save(_ddx)
    End Sub

    ' implement this to inject conditionals, enforce behaviour
    Private Sub Stock_Take_Detail_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        If stockno IsNot Nothing Then
            ' A change to the counted quantity changes QtyDiff, so the number of serial rows must
            ' follow it.
            If e.PropertyName = "counted" And has_serialnumber Then
                AssureSerialsNumbers()
            End If
        End If
    End Sub

End Class
End Namespace
