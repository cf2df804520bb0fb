' Handles a scanned barcode for a stock-take section. Within a save transaction it loads the
' section, then finds or adds the section detail matching the barcode or item code and saves it.
' It replies with the item's barcode, code, description, counted quantity and the section's
' recalculated counted total. Business-rule exceptions roll back and become an error response,
' while other exceptions roll back and are rethrown.
Imports ServiceStack.ServiceInterface
Imports melredor
Imports melredor.Stock
Imports BackendService.RenveLio.API.v1.dto
Imports ServiceStack.ServiceHost
Imports BackendService.RenveLio.ApiKeys


Namespace RenveLio.API.v1
<ApiKeyRequired()>
Public Class SectionedCountCheckOneListController
    Inherits SIServiceStackHandlerBase(Of dto.StockTakeSectionCheckOneRequest)

    Public Overrides Function OnPost(request As dto.StockTakeSectionCheckOneRequest) As Object

        Dim DDX = GetDDXFromTokenData()

        Try
            DDX.BeginSave(False, False, Nothing, Nothing)

            Dim section = DDX.Load(Of Stock_Take_Section)(request.sectionno)

            Dim sd = section.FindOrAddByBarcodeItemCode(DDX, request.barcode)
            DDX.Save(sd)

            Dim reply As New StockTakeSectionCheckOneResponse
            reply.barcode = sd.Barcode
            reply.itemcode = sd.ItemCode
            reply.description = sd.Description
            reply.sectiondetailno = sd.sectiondetailno
            reply.counted = sd.counted
            ' The total is calculated after DDX.Save(sd), so it includes a newly added detail, and
            ' before EndSave, so it reads inside the same transaction.
            reply.sectioncountedsumtotal = Stock_Take_Section.CalculateCountedSumTotal(DDX, section.sectionno)

            DDX.EndSave(False)
            Return reply

        Catch ex As InvalidBizException
            DDX.RollbackTransaction()
            Return ErrorResponse(ex.Message)

        Catch ex As Exception
            DDX.RollbackTransaction()
            Throw
        End Try

    End Function

End Class
End Namespace
