''' <summary>
''' A company database registered on the server.
''' </summary>
Public Class ServerDatabase
    ''' <summary>
    ''' A database created with its name and path, or attached without an ID, gets a fresh GUID string; an empty
    ''' request (the list of all databases) has none.
    ''' </summary>
    Public Property ID As String
    Public Property DatabaseName As String
    Public Property Description As String
    Public Property DatabasePath As String
    Public Property BackupEnabled As Boolean = True
    Public Property ScheduledStockLevelRecalc As Boolean
    Public Property LastBackup As DateTime
    Public Property CurrentAuditNo As Long
    Public Overridable Property TransactionBacklog As Integer?
    Public Overridable Property ActiveUsers As Integer?

    Public Sub New()
    End Sub

    Public Sub New(DatabaseName As String, Description As String, DatabasePath As String)
        Me.DatabaseName = DatabaseName
        Me.Description = Description
        Me.DatabasePath = DatabasePath
        Me.ID = Guid.NewGuid.ToString
    End Sub

    ''' <summary>
    ''' ID, DatabaseName and DatabasePath must be given.
    ''' </summary>
    Public Function IsValid() As Boolean
        Return Not String.IsNullOrWhiteSpace(ID) AndAlso
            Not String.IsNullOrWhiteSpace(DatabaseName) AndAlso
            Not String.IsNullOrWhiteSpace(DatabasePath)
    End Function

    ''' <summary>
    ''' Copies each property one by one, ID included, so editing the copy leaves the original unchanged.
    ''' </summary>
    Public Function Copy() As ServerDatabase
        Dim nv As New ServerDatabase
        nv.ID = ID
        nv.DatabaseName = DatabaseName
        nv.Description = Description
        nv.DatabasePath = DatabasePath
        nv.BackupEnabled = BackupEnabled
        nv.ScheduledStockLevelRecalc = ScheduledStockLevelRecalc
        nv.LastBackup = LastBackup
        nv.CurrentAuditNo = CurrentAuditNo
        nv.TransactionBacklog = TransactionBacklog
        nv.ActiveUsers = ActiveUsers
        Return nv
    End Function

    Public Overrides Function ToString() As String
        Return Description
    End Function
End Class
