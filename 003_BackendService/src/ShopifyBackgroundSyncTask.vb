' Runs a background sync over a database's valid sites, on the shortest interval any enabled site
' asks for. One ShopifySyncAll instance per task drives each run. Its completion event logs the
' collected exceptions and notices, and its progress event becomes this task's status.
Imports melredor, melredor.data

Imports AppCore, AppCore.Utils
Imports System.IO, ServiceStack.Text
Imports System.Data.SqlClient
Imports Integrations

Public Class ShopifyBackgroundSyncTask
    Inherits ScheduledDatabaseTask

    Dim WithEvents allsync As New Integrations.Shopify.ShopifySyncAll

    Public Overrides Function getName() As String
        Return "Shopify"
    End Function

    Sub New(db As BackendServiceClient.ServerDatabase)
        MyBase.New(db)
    End Sub

    ''' <summary>
    ''' Enabled as long as at least one valid site has background sync switched on.
    ''' </summary>
    Public Overrides Function EnabledDB(ddx As melredor.MelreDorContext) As Boolean
        Dim sites = allsync.GetValidSites(ddx)
        For Each site In sites
            If site.BackgroundSyncEnabled Then Return True
        Next
        Return False
    End Function

    Public Overrides Function LastRun() As Date
        Return GetLastRun(Me)
    End Function

    Public Overrides Function NextRunDB(ddx As melredor.MelreDorContext) As Date
        Dim lastrundate As Date = GetLastRun(Me)
        Dim sites = allsync.GetValidSites(ddx)
        ' The interval starts at 60 minutes, takes the minimum over enabled sites and is floored
        ' at 5. Sites at 15 and 2 give 5, and no enabled site gives 60.
        Dim nexttime As Integer = 60
        For Each site In sites
            If site.BackgroundSyncEnabled Then
                nexttime = Math.Min(nexttime, site.BackgroundSyncInterval)
            End If
        Next
        If nexttime <= 5 Then nexttime = 5
        ' A task that has never run yields a time far in the past.
        Return lastrundate.AddMinutes(nexttime)
    End Function

    Private Sub allsync_CompletedEvent() Handles allsync.CompletedEvent
        For Each ex In allsync.Exceptions
            LogError(ex.Message, ex)
        Next
        For Each notice In allsync.Notices
            LogWarning(notice)
        Next
    End Sub

    Private Sub allsync_ExceptionHappened(ex As Exception) Handles allsync.ExceptionHappened
        Throw ex
    End Sub

    Private Sub allsync_ProgressEvent(totalperc As Integer, totalmsg As String, taskperc As Integer, taskmsg As String) Handles allsync.ProgressEvent
        ReportStatus(String.Format("[{0}] {1}% {2}", totalmsg, taskperc, taskmsg), totalperc)
    End Sub

    Protected Overrides Sub RunDb(ddx As melredor.MelreDorContext)
        ' The run time is recorded before syncing, so the interval counts from the start and a
        ' failed sync still counts as a run.
        SetLastRunNow(Me)
        allsync.Run(ddx)
    End Sub


End Class
