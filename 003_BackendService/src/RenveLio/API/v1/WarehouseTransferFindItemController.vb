' Resolves a scanned barcode to a stock item, then finds or adds that item's line on the given
' warehouse transfer order. Order and details are saved only when the line is new. The shared
' Create builds the response from the line and the item's per-warehouse levels, and
' WarehouseTransferUpdateItemController reuses it so both endpoints return the same shape.
Imports melredor
Imports melredor.Stock
Namespace RenveLio.API.v1
<ApiKeyRequiredAttribute()> _
Public Class WarehouseTransferFindItemController
    Inherits SIServiceStackHandlerBase(Of Request)
    Public Class Request
        Inherits dto.WarehouseTransferItemRequest
    End Class

    Public Overrides Function OnPost(req As Request) As Object

        Dim ddx = GetDDXFromTokenData()

        Try
            ddx.BeginSave()

            Dim f = ItemFinder.FindByScancode(ddx, req.barcode)
            If f Is Nothing Then
                ddx.RollbackTransaction()
                Return ErrorResponse(String.Format("Item with barcode '{0}' not found", req.barcode))
            End If
            Dim wto = ddx.Load(Of Stock_Wh_Transfer_Order)(req.warehousetransferno)
            ' Details are loaded first so that findOrAddLine can see lines that already exist.
            wto.Details.Load(ddx)
            Dim l As Stock_Wh_Transfer_Order_Detail
            l = wto.findOrAddLine(f.stockno)
            ' A line with orderdetailno 0 is treated as unsaved; an existing line causes no write.
            If l.orderdetailno = 0 Then
                ddx.Save(wto)
                wto.Details.Save(ddx)
            End If
            Dim resp = Create(ddx, wto, l)
            ddx.EndSave()
            Return resp
        Catch ex As Exception
            ddx.RollbackTransaction()
            Throw
        End Try
    End Function

    Shared Function Create(ddx As MelreDorContext, wto As Stock_Wh_Transfer_Order, line As Stock_Wh_Transfer_Order_Detail) As dto.WarehouseTransferItem
        Dim s = line.Stock
        Dim resp As New dto.WarehouseTransferItem
        ' A null orderno is reported as 0.
        resp.warehousetransferno = line.orderno.GetValueOrDefault(0)
        resp.stockno = line.stockno
        resp.warehousetransfer_detailno = line.orderdetailno
        resp.description = line.description
        resp.quantity_requested = line.quantity_requested
        resp.barcode = s.barcode
        resp.itemcode = s.stcode

        ' Every warehouse level is listed, and the levels matching the order's sending and
        ' receiving warehouses are also exposed directly; if none matches, those fields keep their
        ' default.
        s.Warehouse_Levels.Load(ddx)
        For Each wl In s.Warehouse_Levels
            Dim resplvl As New dto.StockWarehouseLevel
            resplvl.WarehouseName = wl.Warehouse.name
            resplvl.OnHand = wl.quantity_on_hand
            resplvl.OnOrder = wl.quantity_on_order
            resp.warehouse_levels.Add(resplvl)
            ' When sending and receiving warehouse are the same, one level object fills both
            ' fields.
            If wto.sending_warehouseno = wl.warehouseno Then
                resp.sending_warehouselevel = resplvl
            End If
            If wto.receiving_warehouseno = wl.warehouseno Then
                resp.receiving_warehouselevel = resplvl
            End If
        Next


        Return resp


    End Function

End Class
End Namespace
