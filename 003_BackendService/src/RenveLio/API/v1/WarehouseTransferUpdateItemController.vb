' Sets the requested quantity on one detail line of a transfer order, saves the order and its
' details, and returns the refreshed line. The response comes from
' WarehouseTransferFindItemController.Create, so it matches that endpoint's output.
Imports melredor
Imports melredor.Stock
Namespace RenveLio.API.v1
<ApiKeyRequiredAttribute()> _
Public Class WarehouseTransferUpdateItemController
    Inherits SIServiceStackHandlerBase(Of Request)

    Public Class Request
        Inherits dto.WarehouseTransferItem

    End Class


    Public Overrides Function OnPost(req As Request) As Object

        Dim ddx = GetDDXFromTokenData()
        Try
            ddx.BeginSave()

            Dim wto = ddx.Load(Of Stock_Wh_Transfer_Order)(req.warehousetransferno)
            wto.Details.Load(ddx)

            Dim line As Stock_Wh_Transfer_Order_Detail = Nothing
            ' Only this order's loaded details are searched, so a detail number that belongs to
            ' another order gives the error below.
            For Each l In wto.Details
                If l.orderdetailno = req.warehousetransfer_detailno Then
                    line = l
                    Exit For
                End If
            Next
            If line Is Nothing Then
                ddx.RollbackTransaction()
                Return ErrorResponse(String.Format("WTO Detail '{0}' not found", req.warehousetransfer_detailno))
            End If
            line.quantity_requested = req.quantity_requested
            ' The order and its detail collection are both saved, and the changed line is written
            ' through the collection save.
            ddx.Save(wto)
            wto.Details.Save(ddx)

            ' Built after the save, so warehouse levels are loaded fresh within the same
            ' transaction.
            Dim resp = WarehouseTransferFindItemController.Create(ddx, wto, line)

            ddx.EndSave()
            Return resp
        Catch ex As Exception
            ddx.RollbackTransaction()
            Throw
        End Try

    End Function


End Class
End Namespace
