' Lists stock takes that are not yet processed for the token user's default warehouse. Each take
' is mapped to its number, display ID, description and warehouse name. The query runs inside a
' save transaction that is ended after mapping, and any exception rolls back and is rethrown.
Imports ServiceStack.ServiceInterface
Imports melredor
Imports melredor.Stock
Imports BackendService.RenveLio.API.v1.dto
Imports ServiceStack.ServiceHost
Imports BackendService.RenveLio.ApiKeys

Namespace RenveLio.API.v1
<ApiKeyRequired()>
Public Class StockTakeListController
    Inherits SIServiceStackHandlerBase(Of StockTakeListController.Request)

    Public Overrides Function OnGet(request As Request) As Object


        Dim DDX = GetDDXFromTokenData

        Try
            DDX.BeginSave(False, False, Nothing, Nothing)

            Dim mylist As New List(Of StockTake)

            'construct the query
            Dim qry As New MelreDorQuery(Of Stock_Take)(DDX)
            qry.AddWhere("is_processed", False)

            qry.AddWhere("warehouseno", DDX.DefaultWarehouseno)

            ' Run fills qry.List, which the loop below reads.
            qry.Run()



            For Each obj In qry.List
                Dim t As New StockTake
                t.StockTakeNo = obj.takeno
                ' The display ID is sent alongside the numeric take number, so clients have both.
                t.StockTakeNo_NiceID = obj.takeno_NiceID
                t.Description = obj.description
                t.WarehouseName = obj.WarehouseName
                mylist.Add(t)
            Next

            DDX.EndSave(False)

            Return mylist


        Catch ex As Exception
            DDX.RollbackTransaction()
            Throw
        End Try

    End Function

    Public Class Request

    End Class
End Class
End Namespace
