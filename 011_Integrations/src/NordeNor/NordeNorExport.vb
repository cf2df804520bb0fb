' Exports each day's sales lines to a CSV file and uploads the files by FTP, recording each
' finished day so it is not sent again. NordeNorScheduledTask runs NordeNorAll when auto sync is
' enabled. NordeNorAll checks the branch settings, walks from the configured start date to
' yesterday, and queues a NordeNorDay for each day that has no publish record. Each NordeNorDay
' holds the date, work folder and file list shared by its sales export and FTP upload tasks. The
' upload reads the list that the export fills.
Imports AppCore
Imports melredor
Imports melredor.App
Imports System.ComponentModel

Namespace NordeNor
''' <summary>
''' One day's run, holding the state shared by its two child tasks.
''' </summary>
Public Class NordeNorDay
    Inherits DTaskMaster
    Public datum As Date = Today
    ''' <summary>
    ''' Set by NordeNorAll to the work folder before the day runs, and used by NordeNorSales to
    ''' place the CSV.
    ''' </summary>
    Public folder As String
    ''' <summary>
    ''' Filled by NordeNorSales and read by NordeNorFTP, so the upload sends only the files this
    ''' day's export produced.
    ''' </summary>
    Protected Friend files As New List(Of String)

    Public Sub New(d As Date)
        MyBase.New
        datum = d
        ' Sales is added before FTP because the upload iterates files, which only the export
        ' populates.
        Me.addTask(New NordeNorSales(Me))
        Me.addTask(New NordeNorFTP(Me))
    End Sub

    Public Overrides ReadOnly Property TaskName As String
        Get
            Return String.Format("Day Run {0:dd MM yyyy}", datum)
        End Get
    End Property
End Class

Public Class NordeNorAll
    Inherits DTaskMaster


    ''' <summary>
    ''' Rebuilds the task list on every run. Setup errors are reported through
    ''' RaiseExceptionHappened and end the run before any day runs or lastsync is written.
    ''' </summary>
    Public Overrides Sub Run(ddx As MelreDorContext)
        Try
            ' Cleared so a reused instance does not rerun days queued by an earlier run.
            Tasks.Clear()
            ' check we have a tmp folder
            Dim tmpfolder = AppCore.Utils.CreateWorkFolder("nordenor")
            ' calla ddx for start date
            Dim d = ddx.Config.getConfigDate("integrate.nordenor.startdate")
            Dim cname = ddx.Config.getConfigStr("integrate.nordenor.sqcompanyname", True)
            Dim bname = ddx.Config.getConfigStr("integrate.nordenor.sqbranchname", True)
            Dim bcode = ddx.Config.getConfigStr("integrate.nordenor.sqbranchcode", True)
            Dim bemail = ddx.Config.getConfigStr("integrate.nordenor.sqbranchemail", True)
            Dim branchno = ddx.Config.getConfigInt("integrate.nordenor.branchno")

            ' check config
            If String.IsNullOrEmpty(cname) Then
                ' Validated up front because NordeNorSales writes these same values into every CSV
                ' row.
                Throw New InvalidBizException("sqcompanyname Required")
            End If
            If String.IsNullOrEmpty(bname) Then
                Throw New InvalidBizException("sqbranchname required")
            End If
            If String.IsNullOrEmpty(bcode) Then
                Throw New InvalidBizException("sqbranchcode required")
            End If
            If String.IsNullOrEmpty(bemail) Then
                Throw New InvalidBizException("sqbranchemail required")
            End If

            ' check for existing days
            Dim et = Core_Brisavex_Entitytype.NordeNorDatesExportedFor(ddx)
            ' Today is never queued. With a start date three days ago, at most three days are
            ' considered.
            Dim enddate = Date.Today.AddDays(-1)
            Dim dayat = d
            ' Loaded once before the loop, so each day's check is made against records that
            ' existed when the run started.
            Dim pubs = Core_Brisavex_Publish.forEntity(ddx, et)
            ' If the start date is after yesterday, no days are queued, yet lastsync is still
            ' written after the base run.
            Do While dayat <= enddate
                ' Days are keyed by Date2Int, and NordeNorFTP must record them with the same
                ' conversion or they will be exported again.
                Dim k = Utils.Date2Int(dayat)
                If pubs.LocalExists(k) Then
                    ReportProgress(0, String.Format("Already exported for {0:d}", dayat))
                Else
                    ' no work? do work
                    ReportProgress(0, String.Format("Creating tasks for {0:d}", dayat))
                    ' this should be added to work out taskmaster by this
                    Dim t = New NordeNorDay(dayat)
                    t.folder = tmpfolder
                    ' Shares the cancellation source so cancelling the whole run also stops each
                    ' day's tasks.
                    t.cts = cts
                    Me.addTask(t)
                End If
                dayat = dayat.AddDays(1)
            Loop
        Catch ex As Exception
            ' The exception is reported rather than rethrown, so the scheduler's logEx handler
            ' sees it.
            RaiseExceptionHappened(ex)
            Return
        End Try

        ' Runs the queued day tasks. lastsync is then written whether or not each day actually
        ' uploaded.
        MyBase.Run(ddx)
        ' because its ALL we can "accept" reaching here as done
        ddx.Config.setConfig("integrate.nordenor.lastsync", Date.Now)
    End Sub
End Class

Public Class NordeNorScheduledTask
    Implements IScheduledTask

    Public Function GetRunInfo(ddx As MelreDorContext) As ScheduledTaskRunInfo Implements IScheduledTask.GetRunInfo
        ' Runs once every 24 hours from the configured start time while autosync is on.
        Return New ScheduledTaskRunInfo With {.Enabled = ddx.Config.getConfigBool("integrate.nordenor.autosync", True), .StartTime = ddx.Config.getConfigDatetime("integrate.nordenor.autosyncstarttime", True), .RunInterval = New TimeSpan(24, 0, 0), .TaskName = "NordeNor"}
    End Function

    Public Sub Run(ddx As MelreDorContext) Implements IScheduledTask.Run
        ' Rechecked because the setting may change between GetRunInfo and Run.
        If Not ddx.Config.getConfigBool("integrate.nordenor.autosync", True) Then Exit Sub
        Dim t = New NordeNorAll
        t.setUISyncContext()
        AddHandler t.ProgressEvent, AddressOf logProgress
        AddHandler t.CompletedEvent, AddressOf logComplete
        AddHandler t.ExceptionHappened, AddressOf logEx
        t.Run(ddx)
    End Sub

    Public Event Progress(taskperc As Integer, taskmsg As String) Implements IScheduledTask.Progress

    ''' <summary>
    ''' Receives both overall and per-task progress and writes them all to the console.
    ''' </summary>
    Private Shared Sub logProgress(totalperc As Integer, totalmsg As String, taskperc As Integer, taskmsg As String)
        Console.WriteLine("NordeNor:{0}% {1} - {2}% {3}", totalperc, totalmsg, taskperc, taskmsg)
    End Sub

    Private Shared Sub logComplete()
        Console.WriteLine("NordeNor:Sync complete")
    End Sub

    Private Shared Sub logEx(ex As Exception)
        Console.WriteLine("NordeNor:Exception")
        Console.WriteLine(ex)
    End Sub

End Class

''' <summary>
''' Uploads one day's files and then records the day as exported.
''' </summary>
Public Class NordeNorFTP
    Inherits MaintenanceBase
    Dim main As NordeNorDay

    Public Sub New(m As NordeNorDay)
        main = m
    End Sub

    ''' <summary>
    ''' Math.Round rounds halves to even, so 1536 bytes gives 2 and 2560 bytes also gives 2.
    ''' </summary>
    Private Function bytesToKilobytes(bytes As Long) As Long
        Return Math.Round(bytes / 1024)
    End Function

    ''' <summary>
    ''' Each file is uploaded in the order it appears in files. The publish record is saved only if
    ''' the loop finishes without cancellation.
    ''' </summary>
    Public Overrides Sub Run(ddx As MelreDorContext)
        Dim user = "FTP_USER"
        Dim pwd = "FTP_PASSWORD"
        Dim ftpaddress = ""
        ' The fallback applies only when the setting is Nothing. An empty string is used as the
        ' root.
        Dim ftproot = If(AppCore.InstallSettings.GetValue("NordeNorFtpRoot"), "ftp://exports.example/")
        Dim i = 0
        For Each fn In main.files
            Dim fs As New IO.FileInfo(fn)
            ReportTaskProgressNonPerc(main.files.Count, i, String.Format("Uploading:{0}", fn))
            ftpaddress = String.Format("{0}{1}", ftproot, fs.Name)
            Dim request As System.Net.FtpWebRequest = Nothing
            request = CType(System.Net.FtpWebRequest.Create(New Uri(ftpaddress)), System.Net.FtpWebRequest)
            request.Credentials = New System.Net.NetworkCredential(user, pwd)
            request.KeepAlive = False
            request.Timeout = 20000
            request.Method = System.Net.WebRequestMethods.Ftp.UploadFile
            request.UseBinary = True
            ' Declares the full file size up front.
            request.ContentLength = fs.Length
            Dim buffLength As Integer = 8192
            Dim buff(buffLength - 1) As [Byte]
            ' Both streams are closed before GetResponse, which completes the transfer and reports
            ' the server status.
            Using fileStream As IO.FileStream = fs.OpenRead()

            Using stream As IO.Stream = request.GetRequestStream()
            ' Reads in 8192 byte chunks. A 20000 byte file is written as 8192, 8192 and 3616
            ' bytes.
            Dim contentLen As Integer = fileStream.Read(buff, 0, buffLength)
            Dim total As Integer = 0
            Do While contentLen <> 0
                stream.Write(buff, 0, contentLen)
                total += contentLen
                ReportTaskProgressNonPerc(main.files.Count, i, String.Format("{1}kb of {0}kb", bytesToKilobytes(fs.Length), bytesToKilobytes(total)))
                contentLen = fileStream.Read(buff, 0, buffLength)
                System.Threading.Thread.Sleep(10)
                ' Cancelling mid-file stops writing, but GetResponse is still called for that file
                ' before the loop exits.
                If CancellationRequested Then Exit Do
            Loop
            End Using
            End Using
            ' Clean up response stream MUST READ
            Using response As System.Net.FtpWebResponse = DirectCast(request.GetResponse(), System.Net.FtpWebResponse)
                ReportTaskProgressNonPerc(main.files.Count, i, String.Format("FTP Response:{0}", response.StatusDescription))
            End Using
            i += 1
            If CancellationRequested Then Exit For
        Next
        ' No record is saved when cancelled, so NordeNorAll queues this day again on its next run.
        If CancellationRequested Then Exit Sub

        Dim et = Core_Brisavex_Entitytype.NordeNorDatesExportedFor(ddx)
        Dim pub = New Core_Brisavex_Publish
        pub.entityno = et.entityno
        ' Must use the same Date2Int key that NordeNorAll checks with LocalExists.
        pub.local_id = Utils.Date2Int(main.datum)
        ddx.Save(pub)

    End Sub
End Class

''' <summary>
''' Writes one day's stock turnover lines to a CSV file in the day's work folder.
''' </summary>
Public Class NordeNorSales
    Inherits MaintenanceBase

    Dim main As NordeNorDay

    Public Sub New(m As NordeNorDay)
        MyBase.New
        main = m
    End Sub

    Public Overrides Sub Run(ddx As MelreDorContext)
        Dim fn = IO.Path.Combine(main.folder, ExportFileName(ddx, main.datum))
        ExportDayToFile(ddx, main.datum, fn)
        ' Added only after ExportDayToFile returns, so a failed export leaves nothing for the FTP
        ' task to upload.
        main.files.Add(fn)
    End Sub

    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Sales"
        End Get
    End Property

    Public Function ExportFileName(ddx As MelreDorContext, datum As Date) As String
        Dim bcode = ddx.Config.getConfigStr("integrate.nordenor.sqbranchcode", True)
        ' Branch code AB gives SIAB, then the year, month and day as eight digits, then 001.csv.
        Return String.Format("SI{0}{1:yyyyMMdd}001.csv", bcode, datum)
    End Function

    Public Sub ExportDayToFile(ddx As MelreDorContext, datum As Date, fn As String)
        ' does this company have a barnchno
        Dim branchno = ddx.Config.getConfigInt("integrate.nordenor.branchno")

        Dim cname = ddx.Config.getConfigStr("integrate.nordenor.sqcompanyname", True)
        Dim bname = ddx.Config.getConfigStr("integrate.nordenor.sqbranchname", True)
        Dim bcode = ddx.Config.getConfigStr("integrate.nordenor.sqbranchcode", True)
        Dim bemail = ddx.Config.getConfigStr("integrate.nordenor.sqbranchemail", True)
        ' Start and end are both datum, so the query covers one day.
        Dim q As New Queries.stock_turnover_qry(ddx, datum, datum)
        ' A branchno of 0 means no branch filter.
        If branchno <> 0 Then q.AddWhere("branchno", branchno)
        q.Run()

        Dim data = New List(Of Dictionary(Of String, Object))
        Dim w As New CSVWriter(fn)
        w.RemoveCommasInValues = True

        ' write header
        w.WriteHeader(Split("drs_acc,trs_ref,trs_date,qty,amount,nar,Stock_group,Stock_code,vat_amount,cost_amount,disc_amnt,std_sell_price,trs_type,acc_month,acc_year,Company_name,branch_name,drs_name,drs_account,prd_grp_descr,stk_descry,Sq_branch_code,email", ","))

        Dim l As List(Of Object)
        For Each x In q.List
            l = New List(Of Object)
            ' Rows without a date are skipped because acc_month and acc_year are taken from it.
            If Not x.datum.HasValue Then
                Continue For
            End If
            l.Add("SI")
            l.Add(x.docno)
            l.Add(x.datum)
            ' Amounts are written as absolute values. Whether a line is an invoice is carried only
            ' by trs_type, so a quantity of -3 is written as 3.
            l.Add(Utils.SmartRound(Math.Abs(x.quantity), 2))
            l.Add(Utils.SmartRound(Math.Abs(x.linetotal_exc), 2))
            l.Add(x.line_description)
            l.Add(x.stgroup)
            l.Add(x.stcode)
            l.Add(Utils.SmartRound(Math.Abs(x.vatamount), 2))
            l.Add(Utils.SmartRound(Math.Abs(x.cost), 2))
            l.Add(Utils.SmartRound(Math.Abs(x.discount_amount), 2))
            l.Add(Utils.SmartRound(Math.Abs(x.pr10_exc_notext), 2))
            ' Origin INV is written as 1, and every other origin as 2.
            If x.origin = "INV" Then
                l.Add(1)
            Else : l.Add(2)
            End If
            l.Add(x.datum.Value.Month)
            l.Add(x.datum.Value.Year)
            l.Add(cname)
            l.Add(bname)
            l.Add(x.customer)
            l.Add(x.dbcode)
            ' stgroup fills both Stock_group and prd_grp_descr.
            l.Add(x.stgroup)
            l.Add(x.item_description)
            l.Add(bcode)
            l.Add(bemail)
            w.WriteRow(l)
        Next
        w.Dispose()
    End Sub
End Class
End Namespace
