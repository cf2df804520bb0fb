' Returns the server's ID, name, REST URL, first IP address, version and list of databases. No API
' key is required. When a request context is present, the hostname is replaced on a shallow copy
' with the host the client actually used.
Imports ServiceStack.ServiceInterface.ServiceModel
Imports melredor
Imports BackendService.RenveLio.API.v1.dto

Namespace RenveLio.API.v1
Public Class ServerInfoController
    Inherits SIServiceStackHandlerBase(Of dto.ServerInfo)


    Public Overrides Function OnGet(request As dto.ServerInfo) As Object
        'get server info
        Dim serverinfo = ServerOb.Settings.ServerInfo

        'if we have been requested with a URL, replace the hostnamed to suit
        If RequestContext IsNot Nothing Then
            Dim uri = New Uri(RequestContext.AbsoluteUri)

            ' The hostname is replaced on a copy rather than on ServerOb.Settings.ServerInfo
            ' itself.
            serverinfo = serverinfo.ShallowCopy()
            serverinfo._replacehostname(uri.Host)
        End If


        Dim response As New dto.ServerInfo

        ' MayorVersion is fixed at 2 whatever the server's version value is.
        response.MayorVersion = 2

        'build client response structure
        response.ServerUID = serverinfo.server_id
        response.Name = serverinfo.server_hostname
        response.URL = serverinfo.server_url_restws
        ' First throws if the server lists no IP addresses.
        response.IP = serverinfo.IPaddresses.First
        response.Version = serverinfo.version

        For Each db In serverinfo.databases
            Dim dbi As New dto.Database
            With dbi
                .DatabaseID = db.ID
                .Name = db.DatabaseName
            End With
            response.Databases.Add(dbi)

        Next

        Return response

    End Function


End Class
End Namespace
