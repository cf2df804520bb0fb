' Handles GET by listing transfer orders that are neither sent nor external and that involve the
' context's default warehouse as sender or receiver. Each order is mapped to a summary DTO of
' number, description and warehouse names. When nothing matches, an empty list is returned.
Namespace RenveLio.API.v1
<ApiKeyRequiredAttribute()> _
Public Class WarehouseTransferListController
    Inherits SIServiceStackHandlerBase(Of Request)

    Public Class Request
    End Class

    Public Overrides Function OnGet(request As Request) As Object

        Dim ddx = GetDDXFromTokenData()
        Try
            ddx.BeginSave()

            Dim wtoQ As New melredor.MelreDorQuery(Of melredor.Stock.Stock_Wh_Transfer_Order)(ddx)


            wtoQ.AddWhere("is_sent", False)
            wtoQ.AddWhere("is_external", False)
            ' The add and addOR calls build the receiving-or-sending condition on the default
            ' warehouse, alongside the two flag filters.
            Dim whClause = wtoQ.AddComplexWhere()
            whClause.add("receiving_warehouseno", ddx.DefaultWarehouseno)
            whClause.addOR("sending_warehouseno", ddx.DefaultWarehouseno)

            wtoQ.Run()

            Dim resp As New List(Of dto.WarehouseTransfer)

            For Each wto In wtoQ.List

                Dim tr As New dto.WarehouseTransfer
                tr.warehousetransferno = wto.orderno
                tr.description = wto.description
                ' A warehouse name is filled only when its number is set; otherwise it stays unset
                ' in the response.
                If wto.sending_warehouseno.HasValue Then tr.sending_warehousename = wto.Sending_Warehouse.name
                If wto.receiving_warehouseno.HasValue Then tr.receiving_warehousename = wto.Receiving_Warehouse.name
                resp.Add(tr)

            Next
            ' Nothing was changed, so this only closes the transaction.
            ddx.EndSave()

            Return resp
        Catch ex As Exception
            ddx.RollbackTransaction()
            Throw
        End Try

    End Function
End Class
End Namespace
