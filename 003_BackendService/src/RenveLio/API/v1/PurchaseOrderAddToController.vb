' Adds a requested quantity of one stock item to a pending purchase order within a single save
' transaction. It first looks for orders that are not yet ordered and already hold the item, and
' uses the oldest by creation date. If there are none, it creates a new order for the item's
' supplier. The item line is found or added and its quantity increased, then the order and its
' details are saved. The reply gives the order number and the line's new quantity, and any failure
' rolls back and returns the error message.
Imports ServiceStack.ServiceInterface
Imports BackendService.RenveLio.API.v1.dto
Imports ServiceStack.ServiceHost
Imports melredor
Imports melredor.Stock
Imports FirebirdSql.Data.FirebirdClient
Imports BackendService.RenveLio.ApiKeys

Namespace RenveLio.API.v1
<ApiKeyRequired()>
Public Class PurchaseOrderAddToController
    Inherits SIServiceStackHandlerBase(Of PurchaseOrderAddToPending)

    Public Overrides Function onpost(req As PurchaseOrderAddToPending) As Object
        Dim ddx = GetDDXFromTokenData()

        Try
            ddx.BeginSave(False, False, Nothing, Nothing)

            Dim stockorderdetailno As New Nullable(Of Integer)

            Dim sql As String = <sql>
SELECT 
ST_ORDER.ORDERNO 
FROM ST_ORDER_DETAIL
inner join ST_ORDER on st_order.orderno = ST_ORDER_DETAIL.orderno
WHERE ST_ORDER.IS_ORDERED = 0 AND stockno = @stockno
order by ST_ORDER.CREATED_DATE asc</sql>.Value
            ' Order numbers come back sorted by created date, so First is the oldest match. An
            ' order with several lines for the item appears more than once, but only the first
            ' number is used.
            Dim orderlist = ddx.getSQLScalarValuesInteger(sql, New With {.stockno = req.stockno})

            Dim order As St_Order
            If orderlist.Count = 0 Then

                'create a new order
                order = New St_Order()
                order.Init(ddx)
                order.internalnote = "Auto Created By App"
                'fetch details for this item
                Dim stock = ddx.Load(Of Stmaster)(req.stockno)
                order.supplierno = stock.supplierno
            Else
                Dim firstorder_orderno = orderlist.First

                'load this order
                order = ddx.Load(Of St_Order)(firstorder_orderno)
                ' The details are loaded before findOrAddLine so the order's existing lines are
                ' there to search.
                order.Details.Load(Nothing, False)
            End If


            ' see if the item is in the list
            Dim detail = order.findOrAddLine(req.stockno, stockorderdetailno)
            With detail
                ' The quantity is added, not replaced. For example, an existing line of 3 plus a
                ' request of 2 gives 5.
                .quantity += req.quantity
            End With

            ddx.Save(order)
            order.Details.Save(ddx)

            ddx.EndSave(False)

            Dim rsp As New PurchaseOrderAddToPending_Response
            rsp.purchase_orderno = order.orderno
            rsp.quantity = detail.quantity

            Return rsp


        Catch ex As Exception
            ddx.RollbackTransaction()
            Return ErrorResponse(ex.Message)
        End Try

    End Function

End Class
End Namespace
