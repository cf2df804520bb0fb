''' <summary>
''' Server folders and cloud backup settings (GET/POST /server/settings).
''' </summary>
Public Class ServerSettings
    Public Property AppFolder As String
    Public Property DefaultDatabaseFolder As String
    Public Property FileFolder As String
    Public Property ValvaNixBackup As Boolean
    Public Property ValvaNixBackupBytesTransferred As Decimal
End Class
