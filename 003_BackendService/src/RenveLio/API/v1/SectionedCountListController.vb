' Lists the stock-take sections that are active for the token's user across all takes. Each
' section is returned with its description, its take's description, the warehouse name and the
' counted total. The work runs inside a save transaction that is ended after the loop, and any
' exception rolls back and is rethrown.
Imports ServiceStack.ServiceInterface
Imports BackendService.RenveLio.API.v1.dto
Imports ServiceStack.ServiceHost
Imports melredor
Imports melredor.Stock
Imports BackendService.RenveLio.ApiKeys


Namespace RenveLio.API.v1
<ApiKeyRequired()>
Public Class SectionedCountListController
    Inherits SIServiceStackHandlerBase(Of SectionedCountListController.Request)

    Public Overrides Function OnGet(request As Request) As Object

        Dim DDX = GetDDXFromTokenData()

        Try
            DDX.BeginSave()

            Dim myactivelist = Stock_Take_Section.GetActiveListAllTakes(DDX, DDX.ActiveUserNo)

            Dim reply As New List(Of StockTakeSection)

            For Each section In myactivelist

                Dim r As New StockTakeSection
                r.sectionno = section.sectionno
                r.description = section.description
                r.takedescription = section.TakeDescription
                r.warehousename = section.Take.WarehouseName

                ' The total is queried separately for each section, so the list costs one extra
                ' query per section.
                r.sectioncountedsumtotal = Stock_Take_Section.CalculateCountedSumTotal(DDX, r.sectionno)

                reply.Add(r)
            Next

            DDX.EndSave()

            Return reply

        Catch ex As Exception
            DDX.RollbackTransaction()
            Throw
        End Try

    End Function

    Public Class Request

    End Class
End Class
End Namespace
