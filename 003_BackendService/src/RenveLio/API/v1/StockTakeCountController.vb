' Records a count for one stock-take line, found by take number and stock number. The request is
' refused if the take is already processed; otherwise the line is saved in its own transaction and
' the request is echoed back.
Imports melredor
Imports melredor.Stock

Namespace RenveLio.API.v1
<ApiKeyRequiredAttribute()> _
Public Class StockTakeCountController
    Inherits SIServiceStackHandlerBase(Of dto.StockTakeCountOne)

    Public Overrides Function OnPost(req As dto.StockTakeCountOne) As Object
        Dim ddx = GetDDXFromTokenData()
        Try
            ddx.BeginSave()

            Dim takeQ As New MelreDorQuery(Of Stock_Take_Detail)(ddx)
            takeQ.AddWhere("takeno", req.stocktakeno)
            takeQ.AddWhere("stockno", req.stockno)
            takeQ.Run()
            If takeQ.List.Count = 0 Then
                ddx.RollbackTransaction()
                Return ErrorResponse("Item not found on stock take")
            End If
            If takeQ.List.Count > 1 Then
                ddx.RollbackTransaction()
                Return ErrorResponse("more than one line matched")
            End If
            Dim tL = takeQ.List(0)

            ' Loads the parent take, which is needed before reading is_processed.
            tL.loadTake()

            If tL.Take.is_processed Then
                ddx.RollbackTransaction()
                Return ErrorResponse("take already processed")
            End If

            ' The new count replaces the stored value rather than adding to it.
            tL.counted = req.count
            ddx.Save(tL)

            ddx.EndSave()

            ' Echoes the input as sent, not the saved row.
            Return req
        Catch ex As Exception
            ddx.RollbackTransaction()
            Throw
        End Try
    End Function
End Class
End Namespace
