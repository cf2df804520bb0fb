' Records a new count for one stock-take section detail within a save transaction. It replies with
' the stored count and the section's recalculated counted total. Business-rule exceptions roll
' back and return an error message, while other exceptions roll back and are rethrown.
Imports ServiceStack.ServiceInterface
Imports melredor
Imports melredor.Stock
Imports BackendService.RenveLio.API.v1.dto
Imports ServiceStack.ServiceHost
Imports BackendService.RenveLio.ApiKeys


Namespace RenveLio.API.v1
<ApiKeyRequired()>
Public Class SectionedCountCountOneListController
    Inherits SIServiceStackHandlerBase(Of dto.StockTakeSectionCountOneRequest)

    Public Overrides Function OnPost(request As dto.StockTakeSectionCountOneRequest) As Object

        Dim ddx = GetDDXFromTokenData()

        Try
            ddx.BeginSave()

            Dim detail = ddx.Load(Of Stock_Take_Sectiondetail)(request.sectiondetailno)

            ' The client sends the count it last saw along with its new count. If the stored count
            ' still matches, the new count replaces it. Otherwise only the difference is added, so
            ' changes saved meanwhile are kept. For example, stored 7, previous 5 and counted 8
            ' gives 7 + (8 − 5) = 10.
            If detail.counted = request.previous_count Then
                detail.counted = request.counted
            Else
                detail.counted += request.counted - request.previous_count
            End If

            ddx.Save(detail)

            'update the count


            Dim reply As New StockTakeSectionCountOneResponse
            reply.sectiondetailno = detail.sectiondetailno
            reply.counted = detail.counted
            reply.sectioncountedsumtotal = Stock_Take_Section.CalculateCountedSumTotal(ddx, detail.sectionno)

            ddx.EndSave()
            Return reply

        Catch ex As InvalidBizException
            ddx.RollbackTransaction()
            Return ErrorResponse(ex.Message)

        Catch ex As Exception
            ddx.RollbackTransaction()
            Throw
        End Try

    End Function

End Class
End Namespace
