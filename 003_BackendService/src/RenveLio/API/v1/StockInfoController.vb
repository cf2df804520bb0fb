' Answers a GET request carrying a barcode with stock information for the matching item, and
' requires an API key. OnGet gets a data context from the token, opens a save with BeginSave,
' resolves the barcode to a stock number, loads the stock master, and builds a StockInfo from its
' fields, a pending-order total and per-warehouse levels. Success ends with EndSave; each other
' exit rolls back first.
Imports ServiceStack.ServiceInterface.ServiceModel
Imports ServiceStack.Common.Web
Imports melredor
Imports System.Net
Imports BackendService.RenveLio.API.v1.dto
Imports ServiceStack.Service
Imports FirebirdSql.Data.FirebirdClient
Imports BackendService.RenveLio.ApiKeys

Namespace RenveLio.API.v1
<ApiKeyRequired()>
Public Class StockInfoController
    Inherits SIServiceStackHandlerBase(Of StockInfoController.Request)

    Public Overrides Function OnGet(request As Request) As Object

        ' Every lookup, load and query below runs through this one context.
        Dim ddx = GetDDXFromTokenData()

        Try

            ddx.BeginSave(False, False, Nothing, Nothing)

            Dim finder_item = melredor.ItemFinder.FindByScancode(ddx, request.Barcode, False)

            ' Both not-found paths roll back before returning 404, because BeginSave has already
            ' opened a transaction.
            If finder_item Is Nothing Then
                ddx.RollbackTransaction()
                Return New HttpResult(HttpStatusCode.NotFound, String.Format("Item with barcode '{0}' not found", request.Barcode))

            End If


            ' A finder hit can still fail here if no stock master exists for its stock number,
            ' which gives the second 404.
            Dim stock = ddx.Load(Of melredor.Stock.Stmaster)(finder_item.stockno)
            If stock Is Nothing Then
                ddx.RollbackTransaction()
                Return New HttpResult(HttpStatusCode.NotFound, String.Format("Item with barcode '{0}' not found", request.Barcode))
            End If


            ' The pending total sums detail quantities on orders whose IS_ORDERED is 0;
            ' GetValueOrDefault turns a missing sum, such as one with no matching rows, into 0.
            Dim mystockinfo As New StockInfo With
                           {.stockno = stock.stockno,
                            .ItemCode = stock.stcode,
                            .ItemName = stock.description1,
                            .Price10Excl = stock.Main_Unit.pr10_exc,
                            .Price10Incl = stock.Main_Unit.pr10_inc,
                            .GlobalOnHand = stock.instock,
                            .GlobalOnOrder = stock.onorder,
                           .GlobalPendingOnOrder = ddx.getSQLvalueDecimal(<sql>
SELECT 
sum(quantity)
FROM ST_ORDER_DETAIL
inner join ST_ORDER on st_order.orderno = ST_ORDER_DETAIL.orderno
WHERE ST_ORDER.IS_ORDERED = 0 AND stockno = @stockno
</sql>.Value, New With {.stockno = stock.stockno}).GetValueOrDefault
         }

            ' Levels are loaded explicitly before being read in the loop.
            stock.Warehouse_Levels.Load(ddx, False)
            For Each warehouse_level In stock.Warehouse_Levels
                Dim StockWarehouseLevel As New StockWarehouseLevel With
                    {
                        .WarehouseName = warehouse_level.Warehouse.name,
                        .OnHand = warehouse_level.quantity_on_hand,
                        .OnOrder = warehouse_level.quantity_on_order
                    }

                ' Every level is listed, including the default warehouse's.
                mystockinfo.WarehouseLevels.Add(StockWarehouseLevel)

                ' This is set only when the item has a level row for the default warehouse.
                ' Otherwise it stays unset.
                If warehouse_level.warehouseno = ddx.DefaultWarehouseno Then
                    ' The same object sits in the list and here, so a change to one shows in both.
                    mystockinfo.DefaultWarehouseLevel = StockWarehouseLevel
                End If
            Next

            ' EndSave runs only after the response object is fully built.
            ddx.EndSave(False)

            Return mystockinfo

        Catch ex As Exception
            ' Errors are returned as a response after rollback, not rethrown.
            ddx.RollbackTransaction()
            Return ErrorResponse(ex.Message)
        End Try


    End Function


    Public Class Request
        ''' <summary>
        ''' The barcode is passed to the finder as given and echoed in both 404 messages.
        ''' </summary>
        Public Property Barcode As String
    End Class
End Class
End Namespace
