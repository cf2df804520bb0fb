Namespace API
    ''' <summary>
    ''' The server settings LicenseForm shows and edits.
    ''' </summary>
    Public Class Settings
        Public Property ClientID As String
        Public Property LicenseModules As New Dictionary(Of String, Boolean)
    End Class

    ''' <summary>
    ''' A new licence: a key or the contents of a licence file.
    ''' </summary>
    Public Class LicenseRequest
        Public Property LicenseKey As String
        Public Property LicenseFileBinary As String
    End Class

    ''' <summary>
    ''' Where to reach a company database after login.
    ''' </summary>
    Public Class LoginResponse
        Public Property ConnectionString As String
        Public Property DatabaseName As String
        Public Property ServerName As String
    End Class
End Namespace
