Imports System.Net
Imports BackendServiceClient
Imports ServiceStack.Common.Web

''' <summary>
''' GET /serverinfo: this server's ServerInfo, with the host name the client used. PUT saves the
''' ClientID. ServerDiscoveryUDP reads GetServerInfo.
''' </summary>
Public Class ServerInfoService
    Inherits SIServiceStackHandlerBase(Of ServerInfo)

    Public Function GetServerInfo() As ServerInfo
        Return ServerOb.Settings.ServerInfo
    End Function

    Public Overrides Function OnGet(request As ServerInfo) As Object
        Dim serverinfo = GetServerInfo()
        If RequestContext IsNot Nothing Then
            serverinfo = serverinfo.ShallowCopy
            serverinfo._replacehostname(New Uri(RequestContext.AbsoluteUri).Host)
        End If
        Return serverinfo
    End Function

    Public Overrides Function OnPut(request As ServerInfo) As Object
        ServerOb.Settings.ServerInfo.ClientID = request.ClientID
        ServerOb.Settings.Save()
        Return OnGet(request)
    End Function
End Class

''' <summary>
''' POST /task: starts the task named by TaskName (Parameter1 is the database ID, or the name or
''' file for "new company" and RestoreBackup) and answers its ServerTask with the TaskID.
''' </summary>
Public Class TaskService
    Inherits SIServiceStackHandlerBase(Of ServerTask)

    Public Overrides Function OnPost(request As ServerTask) As Object
        Dim db As ServerDatabase = Nothing
        If Not String.IsNullOrEmpty(request.Parameter1) Then db = ServerOb.DatabaseByID(request.Parameter1)
        Dim t As BackendTaskBase
        Select Case request.TaskName
            Case "DatabasesUpgrade" : t = New AllDatabaseUpgradeTask
            Case "AllDatabaseRebuildIndexes" : t = New AllDatabaseRebuildIndexesTask
            Case "GetExclusiveDatabaseUse" : t = New DatabaseAllExclusiveUseTask
            Case "Backup" : t = New BackupAllTask
            Case "DownloadUpdate" : t = New UpdateDownloadTask
            Case "checkupdate" : t = New CheckForUpdateTask
            Case "checkscheduler" : t = New MasterScheduleTask
            Case "demotask" : t = New DemoTask
            Case "demofailure" : t = New DemoFailureTask
            Case "demodbfailure" : t = New DemoFailureAllDatabaseTask
            Case "new company" : t = New NewDatabaseTask(request.Parameter1)
            Case "RestoreBackup" : t = New DatabaseRestoreTask(request.Parameter1, If(String.IsNullOrEmpty(request.Parameter2), Nothing, request.Parameter2))
            Case "prestashop"
                If String.IsNullOrEmpty(request.Parameter1) Then
                    Dim first As ServerTask = Nothing
                    For Each d In ServerOb.getRegisteredDBs
                        Dim pt = ScheduledIntegrationWrapper.Create(d, New Integrations.Prestashop.PrestashopScheduledTask)
                        ServerOb.AddTask(pt, False)
                        If first Is Nothing Then first = pt.AsServerTask
                    Next
                    Return first
                End If
                If db Is Nothing Then Return New HttpResult(HttpStatusCode.NotFound, "Database not found")
                t = ScheduledIntegrationWrapper.Create(db, New Integrations.Prestashop.PrestashopScheduledTask)
            Case "DatabaseRebuildIndexes", "DatabaseSweep", "CloudBackupUpload", "StockCheckStockLevels", "brisavex", "DatabaseBacklogDemoTask"
                If db Is Nothing Then Return New HttpResult(HttpStatusCode.NotFound, "Database not found")
                Select Case request.TaskName
                    Case "DatabaseRebuildIndexes" : t = New DatabaseRebuildIndexesTask(db)
                    Case "DatabaseSweep" : t = New DatabaseSweepTask(db)
                    Case "CloudBackupUpload" : t = New CloudBackupUploadTask(db)
                    Case "StockCheckStockLevels" : t = New StockCheckStockLevelsTask(db)
                    Case "brisavex" : t = ScheduledIntegrationWrapper.Create(db, New Integrations.brisaVex.brisaVexSyncScheduledTask)
                    Case Else : t = New DatabaseBacklogDemoTask(db)
                End Select
            Case Else
                Return New HttpResult(HttpStatusCode.BadRequest, "Unknown task " & request.TaskName)
        End Select
        ServerOb.AddTask(t, False)
        Return t.AsServerTask
    End Function
End Class
