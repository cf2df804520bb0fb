''' <summary>
''' What a server tells about itself (GET /serverinfo and the discovery broadcast): addresses, version,
''' licence and the registered databases.
''' </summary>
Public Class ServerInfo
    Public Property server_id As String
    Public Property serverUID As String
    Public Property serverHardwareID As String
    Public Property server_hostname As String
    Public Property server_url_restws As String
    Public Property server_url_pub As String
    Public Property server_firebird As String
    Public Property server_firebird_port As Integer
    Public Property database_username As String
    Public Property database_password As String
    Public Property IPaddresses As New List(Of String)
    Public Property version As String
    Public Property update_available As Boolean
    Public Property update_available_date As DateTime
    Public Property ClientID As String
    Public Property FirebirdVersion As String
    Public Property FirebirdMode As String
    Public Property ValvaNixBackup As Boolean
    Public Property ValvaNixBackupBytesTransferred As Decimal
    Public Property ValvaNixBackupLastUploaded As DateTime
    Public Property ServerWarnings As New List(Of String)
    Public Property License As New ServerLicense
    Public Property databases As New List(Of ServerDatabase)

    ''' <summary>
    ''' The databases that count against the licensed company count: all but the one named "demo".
    ''' </summary>
    Public Function DatabaseCountForLicensing() As Integer
        Return databases.Where(Function(db) db.DatabaseName Is Nothing OrElse db.DatabaseName.ToLowerInvariant <> "demo").Count
    End Function

    ''' <summary>
    ''' The lists, License and databases are shared with the original.
    ''' </summary>
    Public Function ShallowCopy() As ServerInfo
        Return DirectCast(Me.MemberwiseClone, ServerInfo)
    End Function

    ''' <summary>
    ''' Puts hostname in place of the server's host name: in server_hostname, server_firebird and the host part
    ''' of server_url_restws and server_url_pub (scheme and port are kept).
    ''' </summary>
    Public Sub _replacehostname(hostname As String)
        server_hostname = hostname
        server_firebird = hostname
        server_url_restws = _replaceurlhost(server_url_restws, hostname)
        server_url_pub = _replaceurlhost(server_url_pub, hostname)
    End Sub

    Private Shared Function _replaceurlhost(url As String, hostname As String) As String
        If String.IsNullOrEmpty(url) Then Return url
        Dim ub As New UriBuilder(url)
        ub.Host = hostname
        Return ub.Uri.GetLeftPart(UriPartial.Authority) & ub.Uri.PathAndQuery.TrimEnd("/"c)
    End Function
End Class
