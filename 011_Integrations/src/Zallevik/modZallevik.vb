' Exports data for each day, from a configured start date to yesterday, that is not yet marked as
' exported. ZallevikAll reads store code, SFTP credentials and start date from config, queues one
' ZallevikDay per missing day, runs them and records the sync time. Each ZallevikDay holds the
' shared folder, company code, credentials and files list, which its five subtasks reach through
' the parent reference passed to them.
Imports melredor
Imports melredor.App
Imports AppCore

Namespace Zallevik

    Public Class ZallevikDay
        Inherits DTaskMaster
        Public companycode As String = "SITEST"
        Public datum As Date = Date.Today
        Public folder As String
        Public Property FTPusername As String
        Public Property FTPpassword As String
        Protected Friend files As New List(Of String)
        ''' <summary>
        ''' Subtasks are added in export order with the SFTP upload last, after the four export
        ''' steps.
        ''' </summary>
        Public Sub New(ByVal d As Date)
            datum = d
            addTask(New Zallevik_ProductMaster(Me))
            addTask(New Zallevik_Inventory(Me))
            addTask(New Zallevik_SalesHeader(Me))
            addTask(New Zallevik_SalesDetail(Me))
            addTask(New Zallevik_SFTP(Me))
        End Sub
        Public Overrides ReadOnly Property TaskName As String
            Get
                Return String.Format("Day Run {0:dd MM yyyy}", datum)
            End Get
        End Property
    End Class

    Public Class ZallevikAll
        Inherits DTaskMaster
        Public Sub New()
        End Sub
        Public Overrides Sub Run(ByVal ddx As MelreDor.MelreDorContext)
            Try
                ' Clearing first means a repeated run builds its day list afresh instead of
                ' appending to the previous one.
                Tasks.Clear()
                Dim folder As String = Utils.CreateWorkFolder("zenriren")
                Dim storecode As String = ddx.Config.getConfigStr("integrate.zenriren.storecode", True)
                Dim ftpuser As String = ddx.Config.getConfigStr("integrate.zenriren.ftp.username", True)
                Dim ftppassword As String = ddx.Config.getConfigStr("integrate.zenriren.ftp.password", True)
                Dim startdate As Date = ddx.Config.getConfigDate("integrate.zenriren.startdate")
                If String.IsNullOrEmpty(storecode) Then Throw New InvalidBizException("Store Code Required")
                If String.IsNullOrEmpty(ftpuser) Then Throw New InvalidBizException("FTP username required")
                If String.IsNullOrEmpty(ftppassword) Then Throw New InvalidBizException("FTP password required")

                Dim entm As Core_Brisavex_Entitytype = Core_Brisavex_Entitytype.ZallevikDatesExportedFor(ddx)
                Dim yesterday As Date = Date.Today.AddDays(-1)
                Dim startat As Date = startdate
                Dim publish As Core_Brisavex_PublishLookup = Core_Brisavex_Publish.forEntity(ddx, entm)
                ' Walks one day at a time up to yesterday, so today is never included; with a
                ' start on the 1st and today the 4th, the 1st, 2nd and 3rd are checked.
                Do While startat <= yesterday
                    Dim key As Integer = Utils.Date2Int(startat)
                    ' Days are identified by Date2Int of the date and skipped when the publish
                    ' lookup for the exported-dates entity already holds that key.
                    If publish.LocalExists(key) Then
                        ReportProgress(0, String.Format("Already exported for {0:d}", startat))
                    Else
                        ReportProgress(0, String.Format("Creating tasks for {0:d}", startat))
                        Dim j As New ZallevikDay(startat)
                        j.folder = folder
                        j.companycode = storecode
                        j.FTPusername = ftpuser
                        j.FTPpassword = ftppassword
                        ' Hands this run's cts to each queued day.
                        j.cts = cts
                        addTask(j)
                    End If
                    startat = startat.AddDays(1)
                Loop
            Catch ex As Exception
                RaiseExceptionHappened(ex)
                Return
            End Try
            MyBase.Run(ddx)
            ddx.Config.setConfig("integrate.zenriren.lastsync", Date.Now)
        End Sub
    End Class

End Namespace
