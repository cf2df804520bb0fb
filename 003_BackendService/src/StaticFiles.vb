Imports System.IO
Imports System.Net
Imports ServiceStack.Common.Web
Imports ServiceStack.ServiceHost
Imports ServiceStack.WebHost.Endpoints

''' <summary>
''' GET /files lists the files in BackendSettings.ServerFilePath; GET /files/{fn} sends one.
''' </summary>
Public Class StaticFile
    Public Property fn As String
End Class

Public Class StaticFileService
    Inherits SIServiceStackHandlerBase(Of StaticFile)

    Public Overrides Function OnGet(request As StaticFile) As Object
        If String.IsNullOrEmpty(request.fn) Then
            Return Directory.GetFiles(BackendSettings.ServerFilePath).Select(Function(f) Path.GetFileName(f)).ToList
        End If
        Return New HttpResult(New FileInfo(Path.Combine(BackendSettings.ServerFilePath, Path.GetFileName(request.fn))), True)
    End Function
End Class

''' <summary>
''' Raw handler for /update/{fn}: sends the named file from BackendSettings.ServerFilePath.
''' </summary>
Public Class StaticFileHandler2
    Implements System.Web.IHttpHandler, IServiceStackHttpHandler

    Public Sub ProcessRequest(httpReq As IHttpRequest, httpRes As IHttpResponse, operationName As String) Implements IServiceStackHttpHandler.ProcessRequest
        Dim fn = Path.GetFileName(Uri.UnescapeDataString(httpReq.PathInfo))
        AppHostHttpListenerBase.WriteFile(httpRes, New FileInfo(Path.Combine(BackendSettings.ServerFilePath, fn)), True)
    End Sub

    Public ReadOnly Property IsReusable As Boolean Implements System.Web.IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Only the listener host runs here; it calls the IServiceStackHttpHandler form.
    ''' </summary>
    Public Sub ProcessRequest(context As System.Web.HttpContext) Implements System.Web.IHttpHandler.ProcessRequest
        Throw New NotSupportedException("StaticFileHandler2 runs under the listener host only")
    End Sub
End Class

''' <summary>
''' The name of a folder of static files, registered in the host's container.
''' </summary>
Public Class StaticFileDirectory
    Public ReadOnly Property Name As String

    Public Sub New(name As String)
        Me.Name = name
    End Sub
End Class
