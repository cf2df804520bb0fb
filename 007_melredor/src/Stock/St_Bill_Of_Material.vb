' A bill of materials lists the component stock items that make up one manufactured stock item,
' per a base quantity. It can be found or created for a stock item, extended with component lines,
' and priced by summing component costs. Before saving, a recursive walk follows each component
' that has its own BoM, to reject circular chains and nesting deeper than 10 levels. A change to
' the receiving warehouse is copied to every component, and any component list change marks the
' BoM as changed.
Imports melredor.DD.DataSchema
Imports melredor.Queries

Namespace Stock

   Public Class St_Bill_Of_Material
      Inherits Global.melredor.DD.Stock.St_Bill_Of_Material
      Implements IStockRelatedMain(Of St_Bill_Of_Material_Component)

      Public WithEvents Components As New MelreDorDetailBindingList(Of St_Bill_Of_Material, St_Bill_Of_Material_Component)("bomno", Me)

      Private Shared HasCircularReferenceResultCached As HasCircularReferenceResult

      Public Function CreateNewRun(ByVal ddx As MelreDorContext) As St_Bom_Production_Run
         Dim ob As New St_Bom_Production_Run()
         ob.Init(ddx, Me)
         Return ob
      End Function

      ''' <summary>
      ''' When several BoMs share the stock number, the first row returned is used.
      ''' </summary>
      Public Shared Function FindForStockItem(ddx As MelreDorContext, stockno As Long) As St_Bill_Of_Material

         Dim q As New MelreDorQuery(Of St_Bill_Of_Material)(ddx)
         q.AddWhere("stockno", stockno)
         q.Run()

         If q.List.Count = 0 Then Return Nothing
         Return q.List.First

      End Function

      ''' <summary>
      ''' Creates and saves a BoM in the stock item's main unit if none exists yet, so callers
      ''' always get a saved BoM with its components loaded.
      ''' </summary>
      Public Shared Function forStockItem(ddx As MelreDorContext, stockno As Long) As St_Bill_Of_Material

         Dim ob As St_Bill_Of_Material = St_Bill_Of_Material.FindForStockItem(ddx, stockno)

         If ob Is Nothing Then

            ob = New St_Bill_Of_Material
            ob.Init(ddx)
            ob.stockno = stockno
            ob.loadStock()
            ob.unitno = ob.Stock.main_unitno

            ddx.BeginSave()
            ddx.Save(ob)
            ddx.EndSave()

         End If

         ob.loadStock()
         ob.Components.Load()

         Return ob

      End Function

      Public Shared Function QuantityCanBeMade(ByVal ddx As MelreDorContext, stockno As Long) As Decimal

         Dim q As New stock_bom_stock_lookup_qry(ddx)
         q.AddWhere("stockno", stockno)
         q.Run()

         ' No lookup row means 0 can be made.
         If q.List.Count = 0 Then Return 0

         Return q.List(0).qcm

      End Function

      Public Function addLine(stockno As Integer, unitno As Integer?) As St_Bill_Of_Material_Component
         Return addLine(_ddx, stockno, unitno)
      End Function

      Public Function addLine(ddx As MelreDorContext, stockno As Integer, unitno As Integer?) As St_Bill_Of_Material_Component Implements IStockRelatedMain(Of St_Bill_Of_Material_Component).addLine
         Dim ob As New St_Bill_Of_Material_Component
         ob.setBom(Me)
         ob.Init(ddx, stockno, unitno)
         Components.Add(ob)
         Return ob
      End Function

      ''' <summary>
      ''' Matching is by stock number only, so an existing line in a different unit is returned as
      ''' is.
      ''' </summary>
      Public Function FindOrAddLine(ddx As MelreDorContext, stockno As Integer, unitno As Integer?) As St_Bill_Of_Material_Component
         For Each comp In Components
            If comp.stockno = stockno Then Return comp
         Next
         Return addLine(ddx, stockno, unitno)
      End Function

      Public Sub UpdateComponentThatAreBoMPrices()
         For Each comp In Components
            If comp.IsBoMItem Then
               comp.Stock.UpdateAllPrices(True)
               comp.LoadStockInfo()
            End If
         Next
      End Sub

      ''' <summary>
      ''' Each component's extended cost is divided by the BoM quantity, then scaled to qty. For
      ''' example, a BoM quantity of 4, qty 2 and a cost of 10 gives 10 / 4 × 2 = 5. When the
      ''' product is 0, the divisor becomes 1.
      ''' </summary>
      Public Function EstimateCostToManufacture(Optional qty As Decimal = 1) As Decimal

         Dim returnS As Decimal
         Dim itmcostvalue As Decimal

         For Each comp In Components

            comp.loadStock(True)
            comp.loadUnit(True)

            If quantity * qty = 0 Then
               itmcostvalue = comp.CostPriceExt / 1 * qty
            Else
               itmcostvalue = comp.CostPriceExt / quantity * qty
            End If

            returnS = returnS + itmcostvalue

         Next

         Return returnS

      End Function

      Public Function EstimateCostToBreakup(qty As Decimal) As Decimal

         ' With the flag set, breaking up is costed like manufacturing; otherwise the stock item's
         ' own cost for this unit is used.
         If breakup_use_comp_costprice Then Return EstimateCostToManufacture(qty)

         Return Stock.CostForValue(Unit, Nothing) * qty

      End Function

      ''' <summary>
      ''' New BoMs default to a quantity of 1, use component costs for breakup, and receive into the
      ''' context's default warehouse.
      ''' </summary>
      Public Sub Init(ddx As MelreDorContext)
         _ddx = ddx
         quantity = 1.0
         breakup_use_comp_costprice = True
         receiving_warehouseno = ddx.DefaultWarehouseno
         Components.NewMaster()
      End Sub

      ''' <summary>
      ''' Checks stop at the first failure, in this order: no components, zero quantity, item no
      ''' longer a BoM, circular reference, then each component's own check.
      ''' </summary>
      Public Function isValid() As Boolean
         ClearErrors()
         Components.Load()

         If Components.IsEmpty Then
            _error = "No Components"
            Return False
         End If

         If quantity = 0 Then
            SetColumnError("quantity", "Quantity can't be Zero")
            Return False
         End If

         If stockno IsNot Nothing Then
            If Not Stock.bom Then
               SetColumnError("stockno", "Item No Longer Marked as BoM")
               Return False
            End If
         End If

         Dim ckr = St_Bill_Of_Material.HasCircularReference(_ddx, bomno)

         If ckr.CircularReference Then
            _error = ckr.Reason
            Return False
         End If

         For Each comp In Components
            If Not comp.isValid Then
               _error = comp.Error
               Return False
            End If
         Next

         Return True
      End Function

      Public Structure HasCircularReferenceResult
         Public CircularReference As Boolean
         Public Reason As String
         Public Shared Function No() As HasCircularReferenceResult
            Return New HasCircularReferenceResult With {.CircularReference = False}
         End Function
         ''' <summary>
         ''' The reason names the item's code and the chain joined with "-&gt;". It also adds a hint
         ''' when the item is no longer flagged as a BoM.
         ''' </summary>
         Public Shared Function Yes(ddx As MelreDorContext, bomchain As List(Of Integer), stockno As Integer) As HasCircularReferenceResult

            Dim res As New HasCircularReferenceResult
            res.CircularReference = True

            Dim isBoM As Boolean? = ddx.getSQLvalue(Of Boolean)("SELECT bom FROM stmaster WHERE stockno = @stockno", New With {stockno})
            Dim stcode As String = CStr(ddx.getSQLvalue("SELECT stcode FROM stmaster WHERE stockno = @stockno", New With {stockno}))

            Dim arr As String = String.Join("->", bomchain)

            If isBoM IsNot Nothing Then
               If isBoM = False Then
                  res.Reason = String.Format("Circular reference:Item '{0}' on BoM #{1} - Item No Longer BoM Item = Please run Health Maintenance to delete the BoM for such items", stcode, arr)
               Else
                  res.Reason = String.Format("Circular reference:Item '{0}' on BoM chain {1}", stcode, arr)
               End If
            Else
               res.Reason = String.Format("Circular reference:Item '{0}' on BoM chain {1}", stcode, arr)
            End If

            Return res

         End Function
         Public Shared Function LoopLimit(lim As Integer) As HasCircularReferenceResult
            Return New HasCircularReferenceResult With {.CircularReference = True, .Reason = String.Format("Circular reference: Nested Depth More Than {0}", lim)}
         End Function
      End Structure

      ''' <summary>
      ''' The walk is depth first over components that have their own BoM. `stocklist` maps each
      ''' visited BoM number to those components. A component whose BoM number is already a key is
      ''' reported as circular. For a loop A→B→A, visiting A records A; visiting B then finds A
      ''' among the keys. The result is Yes with chain "B-&gt;A", because `bomchain` holds only the
      ''' pair added at detection. Past 10 levels, LoopLimit is returned instead.
      ''' </summary>
      Public Shared Function HasCircularReference(ddx As MelreDorContext, testBOMno As Integer, Optional loopcount As Integer = 0, Optional ByRef stocklist As CircularReferenceList = Nothing, Optional ByRef bomchain As List(Of Integer) = Nothing) As HasCircularReferenceResult

         If stocklist Is Nothing Then stocklist = New CircularReferenceList
         If bomchain Is Nothing Then bomchain = New List(Of Integer)

         If loopcount > 10 Then Return HasCircularReferenceResult.LoopLimit(10)

         Dim data As List(Of Integer)
         data = ddx.getSQLScalarValuesInteger(<sql>
select distinct ST_BILL_OF_MATERIAL_COMPONENT.stockno from ST_BILL_OF_MATERIAL_COMPONENT
inner join stmaster on stmaster.stockno = ST_BILL_OF_MATERIAL_COMPONENT.stockno
where bomno = @bomno
                                                                </sql>.Value, New With {.bomno = testBOMno})

         Dim rootstock = ddx.getSQLvalueInt("select stockno from ST_BILL_OF_MATERIAL where bomno = @bomno", New With {.bomno = testBOMno})

         Dim stocksWithBoM As New List(Of Integer)
         Dim stocksWithBoM_bom As New Dictionary(Of Integer, Integer)

         For Each itm In data

            Dim itmBoM = ddx.getSQLvalueInt("select bomno from ST_BILL_OF_MATERIAL where stockno = @stockno", New With {.stockno = itm})

            If itmBoM IsNot Nothing Then
               stocksWithBoM.Add(itm)
               stocksWithBoM_bom(itm) = itmBoM.Value
               stocklist.SetItem(testBOMno, itm)
            End If

         Next

         ' All components are checked against known keys before any recursion, so a direct repeat
         ' is found before descending.
         For Each itm In stocksWithBoM

            Dim itm_bomno = stocksWithBoM_bom(itm)

            If stocklist.ContainsBoMNo(itm_bomno) Then

               bomchain.Add(testBOMno)
               bomchain.Add(itm_bomno)

               Return HasCircularReferenceResult.Yes(ddx, bomchain, itm)

            End If

         Next


         For Each itm In stocksWithBoM

            Dim itm_bomno = stocksWithBoM_bom(itm)

            Dim r = HasCircularReference(ddx, itm_bomno, loopcount + 1, stocklist, bomchain)

            If r.CircularReference Then
               Return r
            End If

         Next

         Return HasCircularReferenceResult.No

      End Function

      ''' <summary>
      ''' This maps a BoM number to the component stock numbers with their own BoM that were found
      ''' under it during one circular check.
      ''' </summary>
      Public Class CircularReferenceList

         Private _container As New Dictionary(Of Integer, List(Of Integer))

         Public Function ContainsStockNo(stockno As Integer) As Boolean
            For Each itm In _container.Keys
               For Each itm1 In _container(itm)
                  If itm1 = stockno Then Return True
               Next
            Next
            Return False
         End Function

         Public Function ContainsBoMNo(bomno As Integer) As Boolean
            For Each itm In _container.Keys
               If itm = bomno Then Return True
            Next
            Return False
         End Function

         Public Function GetStocknoForBoMNo(bomno As Integer) As List(Of Integer)
            For Each itm In _container.Keys
               If itm = bomno Then Return _container(itm)
            Next
            Return Nothing
         End Function

         Public Sub SetItem(bomno As Integer, stockno As Integer)
            If Not _container.ContainsKey(bomno) Then
               _container(bomno) = New List(Of Integer)
            End If
            _container(bomno).Add(stockno)
         End Sub

         ''' <summary>
         ''' If no list holds the stock number, this returns 0, because Nothing becomes 0 for
         ''' Integer.
         ''' </summary>
         Public Function GetBoMNoForStockNo(stockno As Integer) As Integer
            For Each itm In _container.Keys
               For Each itm1 In _container(itm)
                  If itm1 = stockno Then Return itm
               Next
            Next
            Return Nothing
         End Function

      End Class

      Private Sub Components_ItemAfterDeleted(ddx As MelreDorContext, itm As St_Bill_Of_Material_Component) Handles Components.ItemAfterDeleted
         PropertyHasChanged("Components")
      End Sub

      Private Sub Components_ListChanged(sender As Object, e As System.ComponentModel.ListChangedEventArgs) Handles Components.ListChanged
         PropertyHasChanged("Components")
      End Sub

      Private Sub St_Bill_Of_Material_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged

         ' Each component line follows the BoM's receiving warehouse.
         If e.PropertyName = "receiving_warehouseno" Then
            For Each comp In Components
               comp.warehouseno = receiving_warehouseno
            Next
         End If

      End Sub

      'from stock
      Public ReadOnly Property SOH As Decimal
         Get
            ' Stock available is held in the main unit and converted into this BoM's unit, rounded
            ' to 2 places; a missing item or unit gives 0.
            If stockno Is Nothing Or unitno Is Nothing Then Return 0
            loadStock()
            loadUnit()
            Stock.loadMain_Unit()
            Return Stock_Unit_Price.convertFromQtyTo(Stock.Main_Unit, Stock.stock_available, Unit, 2)
         End Get
      End Property

   End Class

End Namespace
