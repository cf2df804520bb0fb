' Answers a barcode scan during a stock take. ItemFinder resolves the barcode, and the stock
' number it returns selects exactly one line of the given take. The response holds that line's
' counted and on-hand figures and the quantity one scan should add. Nothing is written, yet the
' work still runs between BeginSave and EndSave, and every early exit rolls back first.
Imports melredor
Imports melredor.Stock

Namespace RenveLio.API.v1
<ApiKeyRequiredAttribute()> _
Public Class StockTakeCheckController
    Inherits SIServiceStackHandlerBase(Of dto.StockTakeCheckOneRequest)

    Public Overrides Function OnPost(req As dto.StockTakeCheckOneRequest) As Object
        Dim ddx = GetDDXFromTokenData()
        Try
            ddx.BeginSave()

            Dim fir = ItemFinder.FindByScancode(ddx, req.barcode)
            ' Each error return rolls back so the transaction opened above is not left open.
            If fir Is Nothing Then
                ddx.RollbackTransaction()
                Return ErrorResponse(String.Format("Item with barcode '{0}' not found", req.barcode))
            End If


            Dim takeQ As New MelreDorQuery(Of Stock_Take_Detail)(ddx)
            takeQ.AddWhere("takeno", req.stocktakeno)
            takeQ.AddWhere("stockno", fir.stockno)
            takeQ.Run()
            ' Exactly one take line must match; zero or several matches are reported as errors
            ' rather than guessed at.
            If takeQ.List.Count = 0 Then
                ddx.RollbackTransaction()
                Return ErrorResponse("Item not found on stock take")
            End If
            If takeQ.List.Count > 1 Then
                ddx.RollbackTransaction()
                Return ErrorResponse("more than one line matched")
            End If
            Dim tL = takeQ.List(0)


            Dim resp As New dto.StockTakeCheckOneResponse
            resp.stocktakeno = tL.takeno
            resp.stockno = tL.stockno
            resp.description = tL.description
            resp.count = tL.counted
            resp.onhand = tL.onhand

            resp.barcode = req.barcode
            resp.itemcode = tL.stockcode

            ' A barcode tied to a unit price scales by that unit's quantity, e.g. 12 for a dozen,
            ' and otherwise by 1.
            Dim unit_qty As Decimal = 1
            If fir.unitno.HasValue Then
                Dim punit = ddx.Load(Of Stock_Unit_Price)(fir.unitno)
                unit_qty = punit.unit_quantity

            Else
                unit_qty = 1
            End If

            ' A positive qty multiplies the unit, so unit_quantity 12 with qty 2 gives 24; a null,
            ' zero or negative qty gives just 12.
            If fir.qty.HasValue Then
                If fir.qty > 0 Then
                    resp.increase_qty = unit_qty * fir.qty
                Else
                    resp.increase_qty = unit_qty
                End If
            Else
                resp.increase_qty = unit_qty
            End If

            ddx.EndSave()
            Return resp
        Catch ex As Exception
            ' Any exception rolls back and is rethrown unchanged.
            ddx.RollbackTransaction()
            Throw
        End Try
    End Function
End Class
End Namespace
