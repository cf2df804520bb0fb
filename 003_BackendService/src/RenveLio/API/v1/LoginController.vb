' Handles login by POST. It looks up the requested database, starts an application session on it,
' logs the user in and checks that the licence includes the Android app module. It then issues a
' new random API token and registers it with the key holder against the database ID and user
' number. Any exception during login or registration is returned as an error response carrying the
' exception message.
Imports ServiceStack.ServiceInterface.ServiceModel
Imports ServiceStack.Common.Web
Imports melredor
Imports System.Net
Imports BackendService.RenveLio.API.v1.dto
Imports ServiceStack.Service
Imports BackendService.RenveLio.ApiKeys
Imports AppCore

Namespace RenveLio.API.v1
    <LogRequestBody()>
Public Class LoginController
    Inherits SIServiceStackHandlerBase(Of LoginRequest)


    Public Overrides Function onpost(request As LoginRequest) As Object

        Dim databasedef = ServerOb.DatabaseByID(request.DatabaseID)
        ' An unknown database ID returns HTTP 404 before any session is started.
        If databasedef Is Nothing Then Return New HttpResult(HttpStatusCode.NotFound, "Database not found")


        Dim APP As New AppClass(ServerOb.ServerLocal, databasedef)
        APP.__CheckDatabaseVersion = False
        APP.Start()
        Try
            APP.Login(request.Username, request.Password, True, False)

            'check license is ok
            If APP.siLicense.Modules.AndroidAppLocal = False Then
                ' The login has already succeeded here, but no token is issued.
                Return ErrorResponse("License - Android App not included")
            End If


            Dim ret As New LoginResponse
            ret.APIToken = Utils.UUID()

            Dim keyholder = ResolveService(Of APIKeyHolder)()
            keyholder.Register(ret.APIToken, databasedef.ID, APP.UserLoggedInNo)
            Return ret


        Catch ex As Exception
            Return ErrorResponse(ex.Message)
        End Try



    End Function


End Class
End Namespace
