Imports System.Net
Imports ServiceStack.Common.Web
Imports ServiceStack.ServiceHost
Imports ServiceStack.ServiceInterface
Imports melredor

''' <summary>
''' Base of the web service handlers. ServerOb is filled in from the BackendCore registered in the
''' host's container. A verb whose OnX is not overridden ends in Run, which answers 405.
''' </summary>
Public MustInherit Class SIServiceStackHandlerBase(Of T)
    Inherits RestServiceBase(Of T)

    Public Property ServerOb As BackendCore

    ''' <summary>
    ''' A 400 answer whose body is an AppErrorResponse, the error the mobile app reads.
    ''' </summary>
    Protected Function ErrorResponse(msg As String) As Object
        Dim err As New dto.AppErrorResponse
        err.Description = msg
        Return New HttpResult(err, HttpStatusCode.BadRequest)
    End Function

    ''' <summary>
    ''' A melredor context on the database of the request's API token, with the token's user logged in.
    ''' ApiKeyRequired has checked the token before this runs.
    ''' </summary>
    Protected Function GetDDXFromTokenData() As MelreDorContext
        Dim keydata = ResolveService(Of APIKeyHolder)().GetData(RequestContext.GetHeader(ApiKeyRequiredAttribute.HeaderName))
        Dim database = ServerOb.DatabaseByID(keydata.DatabaseID)
        Dim ddx = Main.newMelreDorContext(ServerOb.ServerLocal, database)
        ddx.Application.UserLoggedInNo = keydata.userno
        Return ddx
    End Function
End Class

''' <summary>
''' Answers 401 unless the request's APIToken header holds a key known to the APIKeyHolder.
''' </summary>
Public Class ApiKeyRequiredAttribute
    Inherits RequestFilterAttribute

    Public Const HeaderName As String = "APIToken"

    Public Overrides Sub Execute(req As IHttpRequest, res As IHttpResponse, requestDto As Object)
        Dim token = req.Headers(HeaderName)
        Dim keys = req.TryResolve(Of APIKeyHolder)()
        If String.IsNullOrEmpty(token) OrElse keys Is Nothing OrElse Not keys.IsKnown(token) Then
            res.StatusCode = HttpStatusCode.Unauthorized
            res.ContentType = "text/plain"
            res.Write("API key required")
            res.Close()
        End If
    End Sub
End Class

''' <summary>
''' Logs the path and the request's fields, with any password field masked.
''' </summary>
Public Class LogRequestBodyAttribute
    Inherits RequestFilterAttribute

    Public Overrides Sub Execute(req As IHttpRequest, res As IHttpResponse, requestDto As Object)
        Dim fields As New List(Of String)
        For Each p In requestDto.GetType.GetProperties
            Dim v As Object = p.GetValue(requestDto, Nothing)
            If p.Name.ToLowerInvariant.Contains("password") Then v = "***"
            fields.Add(String.Format("{0}={1}", p.Name, v))
        Next
        log4net.LogManager.GetLogger("root").Info(String.Format("{0} {1} {2}", req.HttpMethod, req.PathInfo, String.Join(", ", fields)))
    End Sub
End Class
