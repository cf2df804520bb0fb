Imports ServiceStack.ServiceClient.Web

''' <summary>
''' Task-based client of the server's web API. Every call runs on the thread pool; a failure the server reports
''' comes back as BackendServerAPIException.
''' </summary>
Public Class BackendServerAPIClient
    Private _serverurl As String

    Public Sub New()
        Me.New("http://localhost:55503")
    End Sub

    Public Sub New(serverurl As String)
        _serverurl = serverurl
    End Sub

    Private Function _call(Of T)(f As Func(Of JsvServiceClient, T)) As Task(Of T)
        Return Task.Run(Function()
                            Try
                                Return f(New JsvServiceClient(_serverurl))
                            Catch ex As WebServiceException
                                Throw New BackendServerAPIException(ex.Message, ex)
                            End Try
                        End Function)
    End Function

    ''' <summary>
    ''' The databases registered on the server, from its server info.
    ''' </summary>
    Public Function GetDatabaseListAsync() As Task(Of List(Of ServerDatabase))
        Return _call(Function(c) c.Get(Of List(Of ServerDatabase))("/database"))
    End Function

    Public Function GetSettingsAsync() As Task(Of API.Settings)
        Return _call(Function(c)
                         Dim si = c.Get(Of ServerInfo)("/serverinfo")
                         Return New API.Settings With {.ClientID = si.ClientID, .LicenseModules = si.License.Modules}
                     End Function)
    End Function

    ''' <summary>
    ''' Stores the ClientID on the server.
    ''' </summary>
    Public Function SaveSettingsAsync(s As API.Settings) As Task(Of ServerInfo)
        Return _call(Function(c)
                         Dim si = c.Get(Of ServerInfo)("/serverinfo")
                         si.ClientID = s.ClientID
                         Return c.Put(Of ServerInfo)("/serverinfo", si)
                     End Function)
    End Function

    ''' <summary>
    ''' Sends a new licence key or file; a licence the server refuses throws with the server's reason.
    ''' </summary>
    Public Function SaveLicense(req As API.LicenseRequest) As Task(Of GenericResponse)
        Return _call(Function(c)
                         Dim l As New ServerLicense
                         l.license_key = req.LicenseKey
                         l.license_file = req.LicenseFileBinary
                         l = c.Post(Of ServerLicense)("/license", l)
                         If Not l.Valid Then Throw New BackendServerAPIException(l.Status)
                         Return New GenericResponse With {.Success = True, .Response = l.Status}
                     End Function)
    End Function

    ''' <summary>
    ''' Asks the server to renew its licence from the licence server; a refusal throws with the server's answer.
    ''' </summary>
    Public Function RenewLicenseNow() As Task(Of GenericResponse)
        Return _call(Function(c)
                         Dim rsp = c.Post(Of GenericResponse)("/license/renewviainternet", Nothing)
                         If Not rsp.Success Then Throw New BackendServerAPIException(rsp.Response)
                         Return rsp
                     End Function)
    End Function
End Class

Public Class BackendServerAPIException
    Inherits Exception

    Public Sub New(message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
End Class
