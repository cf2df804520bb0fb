''' <summary>
''' Defines the request bodies for single backups and safe copies, plus a REST client for database
''' records. BackupOneRequest and DatabaseSafeCopyRequest stamp Requested with local time when
''' created and build file names from the database name and that time, formatted "ddMMMyy_HH-mm",
''' where the month abbreviation follows the current culture. A backup file is named name_stamp.bkp,
''' or name_NI_stamp.bkp when images are excluded. Asking for its path creates the location
''' directory, and ".7z" is appended when Compress is on. A safe copy is named "name at stamp.FDB"
''' and placed in the directory of the database file. ServerDatabasesClient reads, updates and
''' detaches records under /database/{id} through its own client, and Attach assigns a new GUID when
''' ID is Nothing before posting.
''' </summary>
Public Class BackupOneRequest
    Public Property Database As ServerDatabase

    Public Property BackupLocation As ServerBackupLocation
    Public Property Requested As DateTime = DateTime.Now

    Public Function getBackupFilename() As String
        If BackupLocation.WithImages Then
            Return Database.DatabaseName & "_" & Requested.ToString("ddMMMyy_HH-mm") & ".bkp"
        Else
            Return Database.DatabaseName & "_NI_" & Requested.ToString("ddMMMyy_HH-mm") & ".bkp"
        End If
    End Function

    Function getBackupFilePath() As String
        IO.Directory.CreateDirectory(BackupLocation.Path)
        Return IO.Path.Combine(BackupLocation.Path, getBackupFilename)
    End Function
    Function getBackupFilePathCompressed() As String
        If BackupLocation.Compress Then
            Return getBackupFilePath & ".7z"
        Else
            Return getBackupFilePath()
        End If
    End Function

End Class

Public Class DatabaseSafeCopyRequest
    Public Property Database As ServerDatabase
    Public Property Requested As DateTime = DateTime.Now

    Public Function getSafeCopyFileName() As String
        'get the filename of a backup to be made for this database

        Dim fi As New IO.FileInfo(Database.DatabasePath)
        Dim s As String = "{0} at {1}.FDB"
        Dim fn As String
        fn = String.Format(s, Database.DatabaseName, Requested.ToString("ddMMMyy_HH-mm"))
        Return IO.Path.Combine(fi.DirectoryName, fn)

    End Function
End Class
Public Class ServerDatabasesClient
    Private WithEvents _serversub As ServerSubscriberBase
    Private _service_client As ServiceStack.ServiceClient.Web.JsvServiceClient

    Sub New(serverurl As String, serversub As ServerSubscriberBase)
        _serversub = serversub
        _service_client = New ServiceStack.ServiceClient.Web.JsvServiceClient(serverurl)
    End Sub

    Public Function Retrieve(id As String) As ServerDatabase
        Return (_service_client.Get(Of ServerDatabase)("/database/" & id))
    End Function

    Public Function Attach(sdb As ServerDatabase) As ServerDatabase
        If sdb.ID Is Nothing Then sdb.ID = Guid.NewGuid.ToString
        Return _service_client.Post(Of ServerDatabase)("/database", sdb)
    End Function
    Public Function Update(sdb As ServerDatabase) As ServerDatabase
        Return _service_client.Put(Of ServerDatabase)("/database/" & sdb.ID, sdb)
    End Function
    Public Function Detach(id As String) As ServerDatabase
        Return _service_client.Delete(Of ServerDatabase)("/database/" & id)
    End Function

    Event CreateDatabaseStatus(stp As ServerTaskProgress)
End Class
