''' <summary>
''' Holds server backup settings: a "rolling" type, two daily times at 13:00 and 17:00 today, 14
''' backups kept, and a last backup a week ago. The _local properties read the times with
''' ToLocalTime and store values with ToUniversalTime. The Local-kind defaults therefore read back
''' unchanged. MakeDefaultBackupLocation builds a location from DefaultBackupPath with compression
''' and images on, without consulting this object's WithImages flag.
''' </summary>
Public Class ServerBackupSettings
    Public Property backuptype As String = "rolling"
    Public Property backuptime1 As DateTime = New DateTime(DateTime.Today.Year, DateTime.Today.Month, DateTime.Today.Day, 13, 0, 0, DateTimeKind.Local)
    Public Property backuptime2 As DateTime = New DateTime(DateTime.Today.Year, DateTime.Today.Month, DateTime.Today.Day, 17, 0, 0, DateTimeKind.Local)
    Public Property backups2keep As Integer = 14
    Public Property lastbackup As DateTime = DateTime.Now.AddDays(-7)

    Public Property DefaultBackupPath As String

    Public Property Locations As New List(Of ServerBackupLocation)
    Public Property WithImages As Boolean = True

    Public Property backuptime1_local As DateTime
        Get
            Return backuptime1.ToLocalTime
        End Get
        Set(value As DateTime)
            backuptime1 = value.ToUniversalTime
        End Set
    End Property
    Public Property backuptime2_local As DateTime
        Get
            Return backuptime2.ToLocalTime
        End Get
        Set(value As DateTime)
            backuptime2 = value.ToUniversalTime
        End Set
    End Property

    Public Function MakeDefaultBackupLocation() As ServerBackupLocation
        'make a backup location from the defaults
        Dim l As New ServerBackupLocation
        l.Path = DefaultBackupPath
        l.Compress = True
        l.NewestOnly = False
        l.WithImages = True
        Return l
    End Function
End Class
