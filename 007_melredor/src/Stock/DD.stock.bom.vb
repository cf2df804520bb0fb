' Adds validation, derived quantities and cached lookups to the generated bill of material stock
' records. St_Bill_Of_Material_Component fills display fields from its stock item and keeps raw
' and final quantities linked through the shrinkage percentage. For recipe components it builds a
' production run, so that isValid can reject circular references. St_Bom_Prod_Run_Com_Serialno
' checks a serial number against its parent run component whenever a property changes.
' St_Bom_Prod_Run_Salesorder queries and creates links between production runs and sales orders.
Imports melredor.DD
Imports melredor.DD.DCUtils
Imports melredor.DD.CODE
Imports melredor.DD.Tasks

Namespace Stock

Public Class St_Bill_Of_Material_Component
    Inherits melredor.DD.Stock.St_Bill_Of_Material_Component
    Implements IDetailObject(Of St_Bill_Of_Material)
    Implements IStockRelatedDetail

    ''' <summary>
    ''' Cached production run for this component's own BoM; RecipeProdRun builds it on first read
    ''' and ClearRecipeProdRun drops it.
    ''' </summary>
    Private _run As St_Bom_Production_Run

    Sub setParent(ob As St_Bill_Of_Material) Implements IDetailObject(Of St_Bill_Of_Material).setParent
        Me.setBom(ob)
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and stop at the first failure, leaving one column error. The
    ''' quantity checks come before the null stockno return, so a row without a stock item is still
    ''' invalid when either quantity is zero.
    ''' </summary>
    Function isValid() As Boolean Implements IStockRelatedDetail.isValid
        Me.ClearErrors()

        ' Compared only when the parent BoM is already loaded; a component that is the BoM's own
        ' finished item is refused.
        If Me.bomno IsNot Nothing AndAlso Me.isloadedBom Then
            If (Me.stockno = Me.Bom.stockno) Then
                Me.SetColumnError("stockno", "Can't add the bom item as component")
                Return False
            End If
        End If

        If Me.quantity_final = 0 Then
            Me.SetColumnError("quantity_final", "Qty final can't be Zero")
            Return False
        End If

        If Me.quantity_raw = 0 Then
            Me.SetColumnError("quantity_raw", "Qty raw can't be Zero")
            Return False
        End If

        If Me.stockno Is Nothing Then
            Return True
        End If

        Me.loadStock()

        If Me.Stock.is_discount Then
            Me.SetColumnError("stockno", "Discount Item Not Allowed")
            Return False
        End If

        If Me.Stock.is_consignment Then
            Me.SetColumnError("stockno", "Consignment Item Not Allowed")
            Return False
        End If

        If Me.Stock.is_lot_tracking Then
            Me.SetColumnError("stockno", "Component: Lot Tracking Not Supported")
            Return False
        End If

        If Me.stockno IsNot Nothing Then
            Me.loadStock()

            ' For a recipe component that has its own BoM, every component of its production run
            ' is compared with this stock item and with the parent BoM's item. A match in either
            ' case means the two BoMs refer back into each other.
            If Me.Stock.recipeitem AndAlso Me.RecipeProdRun IsNot Nothing Then
                For Each com In Me.RecipeProdRun.Components
                    If com.stockno = Me.stockno Then
                        Me.SetColumnError("stockno", "Circular reference:Component of Recipe is Component of Recipe(A)")
                        Return False
                    End If

                    If Me.bomno IsNot Nothing AndAlso Me.isloadedBom Then
                        If com.stockno = Me.Bom.stockno Then
                            Me.SetColumnError("stockno", "Circular reference:Component of Recipe is Component of Recipe(B)")
                            Return False
                        End If
                    End If
                Next
            End If

        End If

        Return True
    End Function

    Public Shadows Property stockno As Integer? Implements IStockRelatedDetail.stockno
        Get
            Return MyBase.stockno
        End Get
        Set(value As Integer?)
            MyBase.stockno = value
        End Set
    End Property

    Public Shadows Property unitno As Integer?
        Get
            Return MyBase.unitno
        End Get
        Set(value As Integer?)
            MyBase.unitno = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the interface quantity to quantity_final, so stock-related code sees the quantity after
    ''' shrinkage.
    ''' </summary>
    Public Property quantity As Decimal Implements IStockRelatedDetail.quantity
        Get
            Return MyBase.quantity_final
        End Get
        Set(value As Decimal)
            MyBase.quantity_final = value
        End Set
    End Property


    ''' <summary>
    ''' Sets stockno on the base directly, then sets the default warehouse, so that LoadStockInfo,
    ''' called last, has the warehouse and unit it needs.
    ''' </summary>
    Public Overloads Sub Init(ddx As MelreDorContext, stockno As Integer, unitno As Integer?)
        Me._ddx = ddx
        MyBase.stockno = stockno
        Me.unitno = unitno
        Me.warehouseno = ddx.DefaultWarehouseno
        Me.LoadStockInfo()
    End Sub

    Public Property stDescription As String

    Public Property stCode As String

    Public Property stCostPrice As Decimal
    Public Property stQtyTo As Decimal

    Public Property StockOnHand As Decimal

    Public Property StockAvailable As Decimal


    Public Property PrimarySupplierName As String

    ''' <summary>
    ''' Copies description, code, cost, warehouse levels and primary supplier name from the stock
    ''' item into the display properties. It then raises a change notice for each one so bound views
    ''' refresh. Does nothing when there is no stock item.
    ''' </summary>
    Public Sub LoadStockInfo()
        Dim wrl As Stock_Warehouse_Level
        Dim dt As Date?

        If Me.stockno Is Nothing Then
            Return
        End If

        Me.loadStock()

        Me.stDescription = Me.Stock.description1
        Me.stCode = Me.Stock.stcode

        ' An empty unit falls back to the stock item's main unit before loadUnit, because the cost
        ' below is asked for in that unit.
        If Me.unitno Is Nothing Then
            Me.unitno = Me.Stock.main_unitno
        End If

        Me.loadUnit()


        Me.stCostPrice = Me.Stock.CostForValue(Me.Unit, dt)

        ' Levels come from the component's warehouseno; changing the warehouse or unit reruns this
        ' method from the PropertyChanged handler.
        wrl = Me.Stock.getWarehouseLevel(Me.warehouseno)
        Me.StockOnHand = wrl.quantity_on_hand
        Me.StockAvailable = wrl.quantity_available


        Me.Stock.loadSupplier()
        Me.PrimarySupplierName = Me.Stock.Supplier.nametrading

        Me.PropertyHasChanged("stDescription")
        Me.PropertyHasChanged("stCode")
        Me.PropertyHasChanged("stCostPrice")
        Me.PropertyHasChanged("StockOnHand")
        Me.PropertyHasChanged("StockAvailable")
        Me.PropertyHasChanged("PrimarySupplierName")

    End Sub


    ''' <summary>
    ''' Extended cost uses the raw quantity, before shrinkage; for example, a cost of 2.50 with
    ''' quantity_raw 4 gives 10.00.
    ''' </summary>
    Public ReadOnly Property CostPriceExt As Decimal
        Get
            Return Me.stCostPrice * Me.quantity_raw
        End Get
    End Property

    Public ReadOnly Property IsRecipeItem As Boolean
        Get
            If Me.stockno Is Nothing Then
                Return False
            End If

            Me.loadStock()
            Return Me.Stock.recipeitem
        End Get
    End Property

    Public ReadOnly Property IsBoMItem As Boolean
        Get
            If Me.stockno Is Nothing Then
                Return False
            End If

            Me.loadStock()
            Return Me.Stock.bom
        End Get
    End Property

    ''' <summary>
    ''' Drops the cached run, so the next read of RecipeProdRun builds it again from the current
    ''' stock item.
    ''' </summary>
    Public Sub ClearRecipeProdRun()
        _run = Nothing
    End Sub
    ''' <summary>
    ''' Returns a run only for stock items flagged both as recipe and as BoM, and Nothing otherwise.
    ''' Once built, the run is cached, and each read resets its quantity to the current
    ''' quantity_raw.
    ''' </summary>
    Public ReadOnly Property RecipeProdRun As St_Bom_Production_Run
        Get
            Dim bom As St_Bill_Of_Material
            Dim run As St_Bom_Production_Run

            If _run IsNot Nothing Then
                _run.quantity = Me.quantity_raw
                Return _run
            End If

            If Me.stockno Is Nothing Then
                Return Nothing
            End If

            Me.loadStock()

            If Me.Stock.groupno IsNot Nothing Then
                Me.Stock.loadGroup()
            End If

            If Not Me.Stock.recipeitem Then Return Nothing
            If Not Me.Stock.bom Then Return Nothing

            ' The BoM lookup and run setup happen between BeginSave and EndSave on the same
            ' context.
            Me._ddx.BeginSave()
            bom = St_Bill_Of_Material.forStockItem(_ddx, Me.stockno)
            run = New St_Bom_Production_Run
            run.Init(_ddx, bom)
            Me._ddx.EndSave()

            run.quantity = Me.quantity_raw
            _run = run

            Return run
        End Get
    End Property


    Private Sub St_Bill_Of_Material_Component_AfterLoad() Handles MyBase.AfterLoad
        Me.LoadStockInfo()
    End Sub

    ''' <summary>
    ''' Both quantities pass through Utils.TruncateDec with 4 places before being stored; any other
    ''' property value goes through unchanged.
    ''' </summary>
    Protected Overrides Function PropertyModify(propName As String, ByRef value As Object) As Object

        If propName = "quantity_raw" Or propName = "quantity_final" Then
            Dim x As Decimal = value
            x = Utils.TruncateDec(x, 4)
            Return x
        End If

        Return value
    End Function

    ''' <summary>
    ''' Keeps quantity_final equal to quantity_raw times (1 - shrinkage/100), whichever side is
    ''' edited. For example, raw 10 with shrinkage 20 gives final 8, and final 8 with shrinkage 20
    ''' gives raw 10. Each derived write is made with __LoadingMode set and then cleared.
    ''' </summary>
    Private Sub St_Bill_Of_Material_Component_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles MyBase.PropertyChanged
        Dim shp = Me.shrinkage_perc / 100

        If e.PropertyName = "quantity_raw" Or e.PropertyName = "shrinkage_perc" Then
            __LoadingMode = True
            Me.quantity_final = Me.quantity_raw * (1 - shp)
            __LoadingMode = False
        End If

        ' At 100% shrinkage the divisor would be zero, so the raw quantity is left as it is.
        If e.PropertyName = "quantity_final" AndAlso shp <> 1 Then
            __LoadingMode = True
            Me.quantity_raw = Me.quantity_final / (1 - shp)
            __LoadingMode = False
        End If

        If e.PropertyName = "unitno" Then
            Me.LoadStockInfo()
        End If

        If e.PropertyName = "warehouseno" Then
            Me.LoadStockInfo()
        End If

    End Sub
End Class


Public Class St_Bom_Prod_Run_Com_Serialno
    Inherits melredor.DD.Stock.St_Bom_Prod_Run_Com_Serialno
    Implements IDetailObject(Of St_Bom_Production_Run_Component)

    Sub setParent(ob As St_Bom_Production_Run_Component) Implements IDetailObject(Of St_Bom_Production_Run_Component).setParent
        Me.setProdruncomponent(ob)
    End Sub

    ''' <summary>
    ''' An empty serial number and a missing parent run component both fail, but the missing parent
    ''' sets no column error. The serial checks use the parent's stockno.
    ''' </summary>
    Function IsValid() As Boolean
        Me.ClearErrors()

        If String.IsNullOrEmpty(Me.serial_number) Then
            Me.SetColumnError("serial_number", "Serial Number Empty")
            Return False
        End If

        If Me.Prodruncomponent Is Nothing Then
            Return False
        End If

        ' Strict checking is on unless the config says otherwise. Each lookup runs on a new
        ' context from Main.newMelreDorContext.
        If _ddx.Config.getConfigBool("stock.serial.strict", True) Then
            If Not St_Serial_Number.SerialExists(Main.newMelreDorContext, Me.Prodruncomponent.stockno, Me.serial_number) Then
                Me.SetColumnError("serial_number", "Serial Number Does Not Exist")
                Return False
            End If

            If St_Serial_Number.IsSerialNumberUsed(Main.newMelreDorContext, Me.Prodruncomponent.stockno, Me.serial_number) Then
                Me.SetColumnError("serial_number", "Serial Number Already Invoiced")
                Return False
            End If
        End If


        Return True
    End Function


    ''' <summary>
    ''' Revalidates on every property change so the column errors follow the current values; any
    ''' exception from validation is caught and ignored.
    ''' </summary>
    Private Sub St_Bom_Prod_Run_Com_Serialno_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles MyBase.PropertyChanged
        Try
            Me.IsValid()
        Catch ex As Exception

        End Try
    End Sub
End Class


Public Class St_Bom_Prod_Run_Salesorder
    Inherits melredor.DD.Stock.St_Bom_Prod_Run_Salesorder

    ''' <summary>
    ''' Both finders return every link row that matches the single key, as a list that may be empty.
    ''' </summary>
    Public Shared Function FindBySalesOrder(ddx As MelreDorContext, salesorderno As Integer) As List(Of St_Bom_Prod_Run_Salesorder)

        Dim q As New MelreDorQuery(Of St_Bom_Prod_Run_Salesorder)(ddx)
        q.AddWhere("salesorderno", salesorderno)
        q.Run()

        Return q.List.asList

    End Function

    Public Shared Function FindByProdRun(ddx As MelreDorContext, prodrunno As Integer) As List(Of St_Bom_Prod_Run_Salesorder)

        Dim q As New MelreDorQuery(Of St_Bom_Prod_Run_Salesorder)(ddx)
        q.AddWhere("prodrunno", prodrunno)
        q.Run()

        Return q.List.asList

    End Function

    ''' <summary>
    ''' Returns the existing link for the pair if the query finds one. Otherwise it creates, saves
    ''' and returns a new link, so calling it again for the same pair adds no second row.
    ''' </summary>
    Public Shared Function Associate(ddx As MelreDorContext, prodrunno As Integer, salesorderno As Integer) As St_Bom_Prod_Run_Salesorder

        Dim q As New MelreDorQuery(Of St_Bom_Prod_Run_Salesorder)(ddx)
        q.AddWhere("prodrunno", prodrunno)
        q.AddWhere("salesorderno", salesorderno)

        q.Run()

        If q.List.Count = 0 Then
            Dim o As New St_Bom_Prod_Run_Salesorder
            o._ddx = ddx
            o.prodrunno = prodrunno
            o.salesorderno = salesorderno
            ddx.Save(o)
            Return o
        Else
            Return q.List.First
        End If

    End Function

End Class

End Namespace
