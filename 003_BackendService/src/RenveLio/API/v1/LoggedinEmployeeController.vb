' Answers a GET with the logged-in employee's details. It builds a DDX from the API token data,
' loads the employee for the logged-in user number and the default warehouse, and returns the
' employee code with the default branch and warehouse names.
Imports ServiceStack.ServiceInterface
Imports melredor
Imports BackendService.RenveLio.API.v1.dto
Imports ServiceStack.ServiceHost
Imports BackendService.RenveLio.ApiKeys

Namespace RenveLio.API.v1
<ApiKeyRequired()>
Public Class LoggedinEmployeeController
    Inherits SIServiceStackHandlerBase(Of LoggedinEmployeeController.Request)

    ''' <summary>
    ''' The request carries no fields, because the user is identified only by the token data.
    ''' </summary>
    Public Overrides Function OnGet(request As Request) As Object

        Dim DDX = GetDDXFromTokenData()

        Dim employee = DDX.Load(Of melredor.Employee.Employees)(DDX.Application.UserLoggedInNo)

        Dim warehouse = DDX.Load(Of melredor.Stock.Stock_Warehouse)(DDX.DefaultWarehouseno)

        Dim response As New Employee_Response
        response.EmpCode = employee.empcode
        response.DefaultBranchName = DDX.DefaultBranch.branch_name
        response.DefaultWarehouseName = warehouse.name

        Return response

    End Function


    Public Class Request

    End Class

End Class

End Namespace
