' Converts a warehouse stock-level row into per-unit stock figures on this lookup row, then
' expresses on-hand stock in buying units. CalcBuyingUnit reads instock and global_instock, so it
' gives current results only after TransferFromWarehouseLevel has set them.
Imports melredor.Framework
Imports ServiceStack.Text
Imports melredor.Utils.DBExtensions

Namespace Queries
Partial Public Class stock_lookup_main
  Inherits DDBaseGeneric(Of stock_lookup_main)


    Public Sub TransferFromWarehouseLevel(rowlvl As Stock.Stock_Warehouse_Level)
        Me.SuspendPropertyChangeEvent()

        ' With no level row, every warehouse figure becomes zero, but global_instock keeps its
        ' value.
        If rowlvl Is Nothing Then
            instock = 0
            stock_available = 0
            stock_reserved = 0
            available_plus_onorder = 0
            stock_unreserved = 0
            stock_shortage = 0
            confirmed_demand = 0
            stock_unreserved = 0
        Else


            Dim stockunitdivider As Decimal
            ' A zero unit_quantity falls back to a divider of 1 so quantities pass through
            ' unscaled; for example, 24 on hand with unit_quantity 12 gives instock 2.
            If unit_quantity = 0 Then
                stockunitdivider = 1
            Else
                stockunitdivider = unit_quantity
            End If

            instock = rowlvl.quantity_on_hand / stockunitdivider
            stock_available = rowlvl.quantity_available / stockunitdivider
            stock_reserved = rowlvl.quantity_reserved / stockunitdivider

            available_plus_onorder = (rowlvl.quantity_available + onorder) / stockunitdivider

            stock_shortage = rowlvl.quantity_shortage / stockunitdivider

            confirmed_demand = rowlvl.quantity_confirmed_demand / stockunitdivider
            ' Unreserved is on hand minus confirmed demand, not minus the reserved quantity.
            stock_unreserved = (rowlvl.quantity_on_hand - rowlvl.quantity_confirmed_demand) / stockunitdivider

            global_instock = global_instock / stockunitdivider

        End If

        Me.ResumePropertyChangeEvent()

    End Sub

    Public Sub CalcBuyingUnit()

        ' Without a buying unit, on-hand values are copied unconverted.
        If buy_unit_quantity = 0 Then
            buy_unit_onhand_global = global_instock
            buy_unit_onhand_warehouse = instock
            Return ' dividing by 0 = stop here!
        End If

        Me.SuspendPropertyChangeEvent()
        ' Scales back to base quantity, then into buying units: instock 2, unit_quantity 12 and
        ' buy_unit_quantity 6 give 4.00.
        buy_unit_onhand_global = Math.Round((global_instock * unit_quantity) / buy_unit_quantity, 2)
        buy_unit_onhand_warehouse = Math.Round((instock * unit_quantity) / buy_unit_quantity, 2)
        Me.ResumePropertyChangeEvent()
    End Sub

End Class
End Namespace
