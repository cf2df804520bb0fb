''' <summary>
''' The server's licence: the stored key or file (license_*) and the state the server validated.
''' </summary>
Public Class ServerLicense
    Public Property license_key As String
    Public Property license_file As String
    Public Property license_more As String
    Public Property license_key_date As DateTime
    Public Property license_lastdate As DateTime
    Public Property Valid As Boolean
    Public Property Status As String
    Public Property Expires As String
    Public Property Companies As Integer
    Public Property Computers As Integer
    Public Property LicenseRequestCode As String
    Public Property VariantStr As String
    Public Property IsRetailVersion As Boolean
    Public Property IsTrial As Boolean
    Public Property MaxAuditNo As Long
    Public Property TrialAuditNoLeft As Long
    Public Property ProgramUpdates As Boolean
    Public Property Modules As New Dictionary(Of String, Boolean)
End Class
