''' <summary>
''' Keeps two summary tables in step with GLDETAIL. GL_SUMMARY_DAY holds debit, credit and VAT
''' totals per date, account, VAT keys, branch and project. GL_SUMMARY_MONTH rolls those day rows up
''' per account, month, branch and project. Dates to rebuild are read from GL_SUMMARY_PENDING and
''' queued into the base task, where ProcessItem rebuilds each one; afterwards the month table is
''' refreshed from the day table. The _reset flag, fixed at construction, picks the path throughout:
''' a full delete-and-insert with indexes switched off, or per-date merges that also delete stale
''' rows. Shared health checks compare both tables with what GLDETAIL implies.
''' </summary>
Public Class GLSummary
    Inherits MultiConsumerTaskWithDB(Of Date)
    ''' <summary>
    ''' Set once in the constructor. Run, ProcessItem and UpdateMonthSummary all branch on it, so
    ''' one instance either rebuilds everything or updates incrementally, never a mix of the two.
    ''' </summary>
    Private _reset As Boolean = False
    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "GL Summary"
        End Get
    End Property

    ''' <summary>
    ''' Reset True makes Run wipe and rebuild every summary from all dates found in GLDETAIL. The
    ''' default processes only the dates already pending.
    ''' </summary>
    Public Sub New(Optional Reset As Boolean = False)
        _reset = Reset
    End Sub

    ''' <summary>
    ''' Brings the summaries up to date for the dates pending, on the calling thread, writing its
    ''' progress and any errors to the console.
    ''' </summary>
    Public Shared Sub RunInConsole(ddx As MelreDorContext)
        ' Uses the default constructor, so the console run always takes the incremental path.
        Dim s As New GLSummary()
        ' Each progress report becomes one console line, for example "GL Summary 100%:Done".
        AddHandler s.Progress, Sub(perc As Integer, msg As String) Console.WriteLine("GL Summary {0}%:{1}", perc, msg)
        s.Run(ddx)
        ' Runs only after Run returns. Errors collected in Exceptions are printed rather than
        ' rethrown, while an exception escaping Run itself still reaches the caller.
        For Each ex In s.Exceptions
            Console.WriteLine("GL Summary:{0}", ex)
        Next
    End Sub

    ''' <summary>
    ''' Stops after the first row of GL_SUMMARY_PENDING. An empty table yields no value, so the
    ''' result is False.
    ''' </summary>
    Shared Function HasPending(ddx As melredor.MelreDorContext) As Boolean
        If ddx.getSQLvalueInt("select 1 from GL_SUMMARY_PENDING rows 1").HasValue Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Order matters here. First the pending table is filled (reset) or topped up by the month
    ''' repair (incremental). Then the dates are read and the day rows are rebuilt per date through
    ''' the base task. Indexes are restored in the Finally. Only after that is the month table
    ''' refreshed from the finished day table.
    ''' </summary>
    Public Overrides Sub Run(ddx As MelreDorContext)
        Dim xmlnamespace As XNamespace = ""
        Dim xmlname_sql As XName = xmlnamespace.GetName("sql")

        ' Full rebuild: all three tables are emptied and every distinct GLDETAIL date becomes
        ' pending, so the work below covers the whole ledger.
        If _reset Then
            ReportProgressBeforeExecute(1, "Clean")
            ddx.runSQL("DELETE FROM GL_SUMMARY_DAY")
            ddx.runSQL("DELETE FROM GL_SUMMARY_MONTH")
            ddx.runSQL("DELETE FROM GL_SUMMARY_PENDING")

            ReportProgressBeforeExecute(1, "Collect")
            ddx.runSQL("INSERT INTO GL_SUMMARY_PENDING (gldate) SELECT distinct gldate from gldetail")

            ReportProgressBeforeExecute(1, "Suspending Indexes...")

            ' The day table is empty at this point, so its primary-key generator, named by the
            ' schema description, can restart at 1. Its indexes are then switched off so the
            ' per-date inserts do not maintain them; the Finally below switches them back on.
            Dim dsync As New DataSchema.ddSync
            Dim tDay As DataSchema.ddTable = dsync.GetTableByName("GL_SUMMARY_DAY")
            ddx.runSQL(String.Format("alter sequence {0} restart with 1", tDay._primarykeycolumn.generatorName))

            For Each iindex In tDay._indexes
                ddx.runSQL(String.Format("ALTER INDEX {0} INACTIVE;", iindex.name))
            Next
        Else
            ReportProgressBeforeExecute(1, "Month Summary Check...")
            ' Month rows that disagree with the day table get their months' dates queued as
            ' pending. Those months then also receive the stale-row cleanup in the month update.
            DoMonthCheckRepair(ddx)
        End If


        Dim scommand1 As XElement = New XElement(xmlname_sql)
        ' Grouping collapses a date queued more than once into one work item, for example when it
        ' was added both by a detail change and by the month repair. Null dates are skipped.
        scommand1.Add("select 
gldate
FROM
GL_SUMMARY_PENDING
where gldate is not null      
group by gldate
")
        ' Value returns the text added to the element, so qu1 is just the query string; the same
        ' pattern builds every query in this class.
        Dim qu1 As String = scommand1.Value

        ReportProgressBeforeExecute(1, "Calculating days...")
        ' datums is declared outside the Try because the incremental month update later needs it
        ' to know which months to clean.
        Dim datums = ddx.getSQLScalarValues(Of Date)(qu1, Nothing)
        Try
        ' With nothing pending, the month summary is left unchanged.
        If datums.Count = 0 Then
            ' Returning inside the Try still runs the Finally, so indexes switched off in reset
            ' mode are reactivated before leaving, and the month step is skipped.
            ReportProgressBeforeExecute(100, "Nothing to do")
            Return
        End If

        ' Each pending date becomes one item of the base task; ProcessItem below is the per-date
        ' override that does the work for each.
        Me.AddRange(datums, True)


        MyBase.Run(ddx)

        Finally
        ' Runs whether the day rebuild finished or threw, so a reset that fails mid-way still
        ' reactivates the day table's indexes.
        If _reset Then
            ReportProgressBeforeExecute(99, "Updating Indexes...")

            Dim dsync As New DataSchema.ddSync
            Dim tDay As DataSchema.ddTable = dsync.GetTableByName("GL_SUMMARY_DAY")

            For Each iindex In tDay._indexes
                ddx.runSQL(String.Format("ALTER INDEX {0} ACTIVE;", iindex.name))
            Next
        End If
        End Try

        ReportProgressBeforeExecute(99, "Updating month summary...")
        ' Reached only when at least one date was pending and the day rebuild did not throw.
        UpdateMonthSummary(ddx, datums) 'dates used for cleaning up monthly when doing incremental update


        ReportProgressBeforeExecute(100, "Done")

    End Sub
    ''' <summary>
    ''' Reset path: the month table is discarded and refilled in one statement from all day rows.
    ''' Each row covers one account, year, month, branch and project, with debit and credit summed,
    ''' gldate_min/gldate_max spanning that month's dates, and LAST_MODIFIED the latest day value.
    ''' </summary>
    Private Sub _UpdateMonthSummaryInsertMethod(ddx As MelreDorContext)
        Dim xmlnamespace1 As XNamespace = ""
        Dim xmlname_sql1 As XName = xmlnamespace1.GetName("sql")

        ddx.runSQL("delete from gl_summary_month")

        Dim scommand As XElement = New XElement(xmlname_sql1)
        scommand.Add("
insert into
gl_summary_month
(accountno,credit,debit,year_,month_,LAST_MODIFIED,branchno,gldate_max,gldate_min,projectno)
select accountno,sum(credit),sum(debit),year_,month_,max(LAST_MODIFIED),branchno,max(gldate),min(gldate),projectno 
from GL_SUMMARY_day
group by accountno,year_,month_,branchno,projectno
              ")
        Dim qu As String = scommand.Value

        ddx.runSQL(qu)
    End Sub

    ''' <summary>
    ''' Incremental path, in three steps inside the caller's transaction. It drops duplicate month
    ''' keys, merges all day totals into the month table, then deletes month rows of the touched
    ''' months that no day group backs any more.
    ''' </summary>
    Private Sub _UpdateMonthSummaryMergeMethod(ddx As melredor.MelreDorContext, datums As List(Of Date))
        Dim xmlnamespace1 As XNamespace = ""
        Dim xmlname_sql1 As XName = xmlnamespace1.GetName("sql")

        ReportProgressBeforeExecute(99, "Updating month summary... Remove Duplicates")
        ' For each month key (account, year, month, branch, project) held by more than one row,
        ' the highest glsummarymonth_no is deleted. For example, rows 10 and 14 with the same key
        ' leave only 10, so the merge below matches a single row.
        Dim dupes = ddx.getSQLScalarValuesInteger("select max(glsummarymonth_no) from GL_SUMMARY_MONTH group by ACCOUNTNO,year_,month_,branchno,projectno having count(*) > 1", Nothing)
        For Each idupe In dupes
            ddx.runSQL("delete from gl_summary_month WHERE glsummarymonth_no = @dupno", New With {.dupno = idupe})
        Next


        ReportProgressBeforeExecute(99, "Updating month summary... Merge")
        Dim scommand1 As XElement = New XElement(xmlname_sql1)
        ' The source is the whole day table, not just datums, so every month key is updated or
        ' inserted. IS NOT DISTINCT FROM lets a null branchno or projectno match null; plain =
        ' would fail the match and insert a second row.
        scommand1.Add("
merge into gl_summary_month
using
(
select accountno,sum(credit) as credit,sum(debit) as debit,year_,month_,max(LAST_MODIFIED) as LAST_MODIFIED,branchno,max(gldate) as gldate_max,min(gldate) as gldate_min,projectno 
from GL_SUMMARY_day
group by accountno,year_,month_,branchno,projectno
) as D

on (gl_summary_month.year_ = D.year_ AND gl_summary_month.month_ = D.month_ AND gl_summary_month.accountno = D.accountno  AND gl_summary_month.branchno IS NOT DISTINCT FROM D.branchno AND gl_summary_month.projectno IS NOT DISTINCT FROM D.projectno)
when matched then update set credit = D.credit,debit = D.debit,gldate_max = D.gldate_max,gldate_min = D.gldate_min,LAST_MODIFIED = D.LAST_MODIFIED
when not matched then insert (accountno,credit,debit,year_,month_,LAST_MODIFIED,branchno,gldate_max,gldate_min,projectno) VALUES (D.accountno,D.credit,D.debit,D.year_,D.month_,D.LAST_MODIFIED,D.branchno,D.gldate_max,D.gldate_min,D.projectno)
                  ")
        Dim q1 As String = scommand1.Value
        ddx.runSQL(q1)

        'now lets clean up stale monthsummary by loopin trough the daysummary. One loop for each month
        Dim months As New HashSet(Of Date)
        ' Dates are reduced to the first of their month so each month is checked once; for
        ' example, the 5th and the 20th of one month give a single entry.
        For Each idate In datums
            months.Add(New Date(idate.Year, idate.Month, 1))
        Next

        For Each imonth In months
            ReportProgressBeforeExecute(99, String.Format("Updating month summary... Remove Excess {0}-{1}", imonth.Year, imonth.Month))
            scommand1 = New XElement(xmlname_sql1)
            ' Selects rows of the @tyear/@tmonth month that no day group matches, such as a key
            ' whose day rows were all removed when a date was rebuilt. The merge above cannot
            ' remove such rows, so they are deleted here by primary key.
            scommand1.Add("
            with shouldbe as (
            select accountno,sum(credit) as credit,sum(debit) as debit,year_,month_,max(LAST_MODIFIED) as LAST_MODIFIED,branchno,max(gldate) as gldate_max,min(gldate) as gldate_min,projectno 
            from GL_SUMMARY_day
            WHERE
            GL_SUMMARY_day.year_ = @tyear
            AND
            GL_SUMMARY_day.month_ = @tmonth
            group by accountno,year_,month_,branchno,projectno
            )

            select 
            GL_SUMMARY_MONTH.GLSUMMARYMONTH_NO
            from GL_SUMMARY_MONTH
            left join shouldbe on 
            GL_SUMMARY_MONTH.ACCOUNTNO = shouldbe.accountno AND 
            GL_SUMMARY_MONTH.year_ = shouldbe.year_ AND
            GL_SUMMARY_MONTH.month_ = shouldbe.month_ AND
            GL_SUMMARY_MONTH.branchno IS NOT DISTINCT FROM shouldbe.branchno AND
            GL_SUMMARY_MONTH.projectno IS NOT DISTINCT FROM shouldbe.projectno 
            WHERE
            GL_SUMMARY_MONTH.year_ = @tyear
            AND
            GL_SUMMARY_MONTH.month_ = @tmonth
            AND
            shouldbe.accountno is null
                                            ")
            Dim q4 As String = scommand1.Value
            Dim dupes4 = ddx.getSQLScalarValuesInteger(q4, New With {.tyear = imonth.Year, .tmonth = imonth.Month})
            For Each idupe In dupes4
                ddx.runSQL("delete from gl_summary_month WHERE glsummarymonth_no = @dupno", New With {.dupno = idupe})
            Next
        Next


    End Sub
    ''' <summary>
    ''' Runs the month step as one transaction and repeats it whole after a deadlock until it
    ''' succeeds. The wait is 50 ms times the attempt number, capped at 500 ms: 50, 100, 150 and so
    ''' on, then 500 ms from the tenth attempt on. Any other error is rolled back and rethrown to
    ''' Run.
    ''' </summary>
    Private Sub UpdateMonthSummary(ddx As MelreDorContext, datums As List(Of Date))
        Dim Success As Boolean = False
        Dim retrycount As Integer = 0
        Do Until Success
            Try
                ' Started again on each attempt, since the previous attempt's work was rolled
                ' back.
                ddx.BeginSave(False, False, Nothing, Nothing)
                If _reset Then
                    _UpdateMonthSummaryInsertMethod(ddx)
                Else
                    _UpdateMonthSummaryMergeMethod(ddx, datums)
                End If
                ddx.EndSave(False)
                Success = True

            Catch ex As DatabaseDeadlockException
                ddx.RollbackTransaction()
                retrycount += 1
                System.Threading.Thread.Sleep(Math.Min(retrycount * 50, 500))
            Catch ex As Exception
                ddx.RollbackTransaction()
                Throw
            End Try
        Loop

    End Sub

    ''' <summary>
    ''' Handles one date per call, sending it to the delete-and-insert or the merge rebuild
    ''' according to the flag fixed at construction.
    ''' </summary>
    Public Overrides Sub ProcessItem(ddx As MelreDorContext, datum As Date)
        If _reset Then
            _InsertMethod(ddx, datum)
        Else
            _MergeMethod(ddx, datum)
        End If
    End Sub
    ''' <summary>
    ''' Incremental rebuild of one date's day rows. It removes a duplicated key, merges fresh
    ''' GLDETAIL aggregates, deletes rows no aggregate backs, and finally clears the pending entries
    ''' read at the start.
    ''' </summary>
    Private Sub _MergeMethod(ddx As MelreDorContext, datum As Date)
        Dim xmlnamespace As XNamespace = ""
        Dim xmlname_sql As XName = xmlnamespace.GetName("sql")

        'cache pks
        Dim pendingPks = ddx.getSQLScalarValuesInteger("SELECT GLSUMMARYPENDING_NO FROM GL_SUMMARY_PENDING WHERE gldate=@datum", New With {.datum = datum})


        ' The day key is account, gldate, vatno, VATREKONNO, branch and project. Where a key of
        ' this date has duplicates, its highest glsummaryday_no is removed so the merge below
        ' updates one row.
        ddx.runSQL("delete from GL_SUMMARY_DAY WHERE gldate=@datum AND glsummaryday_no IN (select max(glsummaryday_no) from GL_SUMMARY_DAY WHERE gldate=@datum group by ACCOUNTNO,gldate,vatno,VATREKONNO,branchno,projectno having count(*) > 1)", New With {.datum = datum})


        Dim scommand1 As XElement = New XElement(xmlname_sql)
        ' Aggregates this date's GLDETAIL rows per day key: amounts and VAT are summed, with the
        ' highest auditno and latest EDITDATE kept. Matched rows get the fresh values and new keys
        ' are inserted; nullable key parts match null to null.
        scommand1.Add("
merge into gl_summary_day
using
(
SELECT
  GLDETAIL.ACCOUNTNO,
  Sum(GLDETAIL.CREDIT) as credit,
  Sum(GLDETAIL.DEBIT) as debit,
  extract(year from GLDETAIL.GLDATE) as year_,
  extract(month from GLDETAIL.GLDATE) as month_,
  extract(day from GLDETAIL.GLDATE) as day_,
  GLDETAIL.GLDATE,
  gldetail.vatno,
  gldetail.VATREKONNO,
  sum(gldetail.VATAMOUNT) as VATAMOUNT,
  max(gldetail.auditno) as max_auditno,
  max(gldetail.EDITDATE) as LAST_MODIFIED,
  gldetail.branchno,
  gldetail.projectno
FROM
  GLDETAIL
WHERE
  GLDETAIL.GLDATE = @datum
GROUP BY
  GLDETAIL.ACCOUNTNO,
  extract(year from GLDETAIL.GLDATE),  
  extract(month from GLDETAIL.GLDATE),
  extract(day from GLDETAIL.GLDATE),
  GLDETAIL.GLDATE,
  gldetail.vatno,
  gldetail.VATREKONNO,
  gldetail.branchno,
  gldetail.projectno
) as D

on (gl_summary_day.gldate = D.gldate AND gl_summary_day.accountno = D.accountno AND gl_summary_day.vatno IS NOT DISTINCT FROM D.vatno AND gl_summary_day.VATREKONNO IS NOT DISTINCT FROM D.VATREKONNO AND gl_summary_day.branchno IS NOT DISTINCT FROM D.branchno AND gl_summary_day.projectno IS NOT DISTINCT FROM D.projectno)
when matched then update set credit = D.credit,debit = D.debit,VATAMOUNT = D.VATAMOUNT,max_auditno = D.max_auditno,LAST_MODIFIED = D.LAST_MODIFIED
when not matched then insert (accountno,credit,debit,year_,month_,day_,gldate,vatno,VATREKONNO,VATAMOUNT,max_auditno,LAST_MODIFIED,branchno,projectno) VALUES (D.accountno,D.credit,D.debit,D.year_,D.month_,D.day_,D.gldate,D.vatno,D.VATREKONNO,D.VATAMOUNT,D.max_auditno,D.LAST_MODIFIED,D.branchno,D.projectno)

                  ")
        Dim q1 As String = scommand1.Value
        ddx.runSQL(q1, New With {.datum = datum})


        'now lets delete those that should not be there
        scommand1 = New XElement(xmlname_sql)
        ' A day row survives only if this date's GLDETAIL still produces its key. Rows whose
        ' detail lines were all removed or changed to another key are found through the left join
        ' and deleted. The grouping must stay identical to the merge above, or valid rows would be
        ' deleted.
        scommand1.Add("
DELETE FROM GL_SUMMARY_DAY WHERE GLSUMMARYDAY_NO IN 
(       
with shouldbe as (
SELECT
  GLDETAIL.ACCOUNTNO,
  Sum(GLDETAIL.CREDIT) as credit,
  Sum(GLDETAIL.DEBIT) as debit,
  extract(year from GLDETAIL.GLDATE) as year_,
  extract(month from GLDETAIL.GLDATE) as month_,
  extract(day from GLDETAIL.GLDATE) as day_,
  GLDETAIL.GLDATE,
  gldetail.vatno,
  gldetail.VATREKONNO,
  sum(gldetail.VATAMOUNT) as VATAMOUNT,
  max(gldetail.auditno) as max_auditno,
  max(gldetail.EDITDATE) as LAST_MODIFIED,
  gldetail.branchno,
  gldetail.projectno
FROM
  GLDETAIL
WHERE
  GLDETAIL.GLDATE = @datum
GROUP BY
  GLDETAIL.ACCOUNTNO,
  extract(year from GLDETAIL.GLDATE),  
  extract(month from GLDETAIL.GLDATE),
  extract(day from GLDETAIL.GLDATE),
  GLDETAIL.GLDATE,
  gldetail.vatno,
  gldetail.VATREKONNO,
  gldetail.branchno,
  gldetail.projectno
)
        
select 
GL_SUMMARY_DAY.GLSUMMARYDAY_NO
from GL_SUMMARY_DAY
left join shouldbe on 
GL_SUMMARY_DAY.ACCOUNTNO = shouldbe.accountno AND 
GL_SUMMARY_DAY.gldate = shouldbe.gldate AND
GL_SUMMARY_DAY.vatno IS NOT DISTINCT FROM shouldbe.vatno AND  
GL_SUMMARY_DAY.VATREKONNO IS NOT DISTINCT FROM shouldbe.VATREKONNO AND 
GL_SUMMARY_DAY.branchno IS NOT DISTINCT FROM shouldbe.branchno AND
GL_SUMMARY_DAY.projectno IS NOT DISTINCT FROM shouldbe.projectno 
WHERE
GL_SUMMARY_DAY.GLDATE = @datum AND
shouldbe.accountno is null
)

                                ")
        Dim q3 As String = scommand1.Value
        ddx.runSQL(q3, New With {.datum = datum})

        'delete pending

        Dim rangesPendingPkToDelete = AppCore.Utils.ListOfPksToContiguousRanges(pendingPks)
        ' Only keys from the pending list cached before the rebuild are deleted, grouped into
        ' lower and upper bounds so a run of keys needs one statement each. The gldate filter
        ' keeps each range to this date's rows.
        For Each irange In rangesPendingPkToDelete
            ddx.runSQL("delete from GL_SUMMARY_PENDING WHERE gldate=@datum AND GLSUMMARYPENDING_NO >= @lowerpk AND GLSUMMARYPENDING_NO <= @upperpk", New With {.datum = datum, .lowerpk = irange.Lower, .upperpk = irange.Upper})
        Next

    End Sub
    ''' <summary>
    ''' Reset path for one date: delete that date's day rows, insert fresh aggregates with the same
    ''' grouping as the merge, then drop every pending row for the date. The initial delete lets a
    ''' repeated date produce the same rows instead of duplicates.
    ''' </summary>
    Private Sub _InsertMethod(ddx As MelreDorContext, datum As Date)
        Dim xmlnamespace As XNamespace = ""
        Dim xmlname_sql As XName = xmlnamespace.GetName("sql")

        ddx.runSQL("delete from gl_summary_day where gldate = @datum", New With {.datum = datum})


        Dim scommand1 As XElement = New XElement(xmlname_sql)
        scommand1.Add("
insert into
gl_summary_day
(accountno,credit,debit,year_,month_,day_,gldate,vatno,VATREKONNO,VATAMOUNT,max_auditno,LAST_MODIFIED,branchno,projectno)
SELECT
  GLDETAIL.ACCOUNTNO,
  Sum(GLDETAIL.CREDIT) as credit,
  Sum(GLDETAIL.DEBIT) as debit,
  extract(year from GLDETAIL.GLDATE) as year_,
  extract(month from GLDETAIL.GLDATE) as month_,
  extract(day from GLDETAIL.GLDATE) as day_,
  GLDETAIL.GLDATE,
  gldetail.vatno,
  gldetail.VATREKONNO,
  sum(gldetail.VATAMOUNT) as VATAMOUNT,
  max(gldetail.auditno) as max_auditno,
  max(gldetail.EDITDATE) as LAST_MODIFIED,
  gldetail.branchno,
  gldetail.projectno
FROM
  GLDETAIL
WHERE
  GLDETAIL.GLDATE = @datum
GROUP BY
  GLDETAIL.ACCOUNTNO,
  extract(year from GLDETAIL.GLDATE),  
  extract(month from GLDETAIL.GLDATE),
  extract(day from GLDETAIL.GLDATE),
  GLDETAIL.GLDATE,
  gldetail.vatno,
  gldetail.VATREKONNO,
  gldetail.branchno,
  gldetail.projectno
              ")
        Dim q1 As String = scommand1.Value
        ddx.runSQL(q1, New With {.datum = datum})


        ddx.runSQL("delete from GL_SUMMARY_PENDING where gldate=@datum", New With {.datum = datum})
    End Sub

    ''' <summary>
    ''' Checks totals only: the day table's net debit minus credit, plus the negated GLDETAIL net,
    ''' should be zero. For example, 500 in the summary and 500 in the detail give 500 + (-500) = 0
    ''' and True. A null sum counts as zero.
    ''' </summary>
    Shared Function HealhCheckFast(ddx As MelreDorContext) As Boolean

        Dim xmlnamespace As XNamespace = ""
        Dim xmlname_sql As XName = xmlnamespace.GetName("sql")

        Dim scommand As XElement = New XElement(xmlname_sql)
        scommand.Add("
        select sum(A)
        FROM
        (
        select sum(GL_SUMMARY_DAY.debit-GL_SUMMARY_DAY.credit) as A from GL_SUMMARY_DAY
        UNION
        SELECT sum(GLDETAIL.debit-GLDETAIL.credit)*-1 as A from GLDETAIL
        )

                               ")
        Dim q As String = scommand.Value
        Dim t = ddx.getSQLvalueDecimal(q)
        Return If(t, 0D) = 0D
    End Function


    ''' <summary>
    ''' Runs four comparisons and reports each through cb first: expected day rows against stored
    ''' ones, stored day rows against expected ones, and the same pair for month rows. Every
    ''' offending row goes into Data, and the result is healthy only when all four queries return
    ''' nothing.
    ''' </summary>
    Shared Function HealthCheck(ddx As MelreDorContext, Optional cb As Action(Of String) = Nothing) As HealthCheckResults
        ' The no-op default lets the Invoke calls below run without null checks.
        If cb Is Nothing Then cb = Sub(ByVal m As String)
                                   End Sub

        Dim xmlnamespace As XNamespace = ""
        Dim xmlname_sql As XName = xmlnamespace.GetName("sql")

        Dim scommand As XElement = New XElement(xmlname_sql)
        ' Starts from every GLDETAIL aggregate, so it catches day rows that are missing or that
        ' differ in amounts, VAT, max_auditno or LAST_MODIFIED. A different edit timestamp alone
        ' counts as a mismatch.
        scommand.Add(New XCData("
with shouldbe as (
SELECT
  GLDETAIL.ACCOUNTNO,
  Sum(GLDETAIL.CREDIT) as credit,
  Sum(GLDETAIL.DEBIT) as debit,
  extract(year from GLDETAIL.GLDATE) as year_,
  extract(month from GLDETAIL.GLDATE) as month_,
  extract(day from GLDETAIL.GLDATE) as day_,
  GLDETAIL.GLDATE,
  gldetail.vatno,
  gldetail.VATREKONNO,
  sum(gldetail.VATAMOUNT) as VATAMOUNT,
  max(gldetail.auditno) as max_auditno,
  max(gldetail.EDITDATE) as LAST_MODIFIED,
  gldetail.branchno,
  gldetail.projectno
FROM
  GLDETAIL
GROUP BY
  GLDETAIL.ACCOUNTNO,
  extract(year from GLDETAIL.GLDATE),  
  extract(month from GLDETAIL.GLDATE),
  extract(day from GLDETAIL.GLDATE),
  GLDETAIL.GLDATE,
  gldetail.vatno,
  gldetail.VATREKONNO,
  gldetail.branchno,
  gldetail.projectno
)

select 
shouldbe.*,GL_SUMMARY_DAY.* 
from shouldbe
left join GL_SUMMARY_DAY on 
GL_SUMMARY_DAY.ACCOUNTNO = shouldbe.accountno AND 
GL_SUMMARY_DAY.gldate = shouldbe.gldate AND
GL_SUMMARY_DAY.vatno IS NOT DISTINCT FROM shouldbe.vatno AND  
GL_SUMMARY_DAY.VATREKONNO IS NOT DISTINCT FROM shouldbe.VATREKONNO AND 
GL_SUMMARY_DAY.branchno IS NOT DISTINCT FROM shouldbe.branchno AND
GL_SUMMARY_DAY.projectno IS NOT DISTINCT FROM shouldbe.projectno 
WHERE
shouldbe.debit IS DISTINCT FROM GL_SUMMARY_DAY.debit
OR
shouldbe.credit IS DISTINCT FROM GL_SUMMARY_DAY.credit
OR
shouldbe.VATAMOUNT IS DISTINCT FROM GL_SUMMARY_DAY.VATAMOUNT
OR
shouldbe.max_auditno IS DISTINCT FROM GL_SUMMARY_DAY.max_auditno
OR
shouldbe.LAST_MODIFIED IS DISTINCT FROM GL_SUMMARY_DAY.LAST_MODIFIED
"))
        Dim q As String = scommand.Value

        scommand = New XElement(xmlname_sql)
        ' Starts from the stored day rows instead, so it also catches rows no GLDETAIL group
        ' produces. A row that merely differs shows up in both queries.
        scommand.Add(New XCData("
with shouldbe as (
SELECT
  GLDETAIL.ACCOUNTNO,
  Sum(GLDETAIL.CREDIT) as credit,
  Sum(GLDETAIL.DEBIT) as debit,
  extract(year from GLDETAIL.GLDATE) as year_,
  extract(month from GLDETAIL.GLDATE) as month_,
  extract(day from GLDETAIL.GLDATE) as day_,
  GLDETAIL.GLDATE,
  gldetail.vatno,
  gldetail.VATREKONNO,
  sum(gldetail.VATAMOUNT) as VATAMOUNT,
  max(gldetail.auditno) as max_auditno,
  max(gldetail.EDITDATE) as LAST_MODIFIED,
  gldetail.branchno,
  gldetail.projectno
FROM
  GLDETAIL
GROUP BY
  GLDETAIL.ACCOUNTNO,
  extract(year from GLDETAIL.GLDATE),  
  extract(month from GLDETAIL.GLDATE),
  extract(day from GLDETAIL.GLDATE),
  GLDETAIL.GLDATE,
  gldetail.vatno,
  gldetail.VATREKONNO,
  gldetail.branchno,
  gldetail.projectno
)

select 
shouldbe.*,GL_SUMMARY_DAY.* 
from GL_SUMMARY_DAY
left join shouldbe on 
GL_SUMMARY_DAY.ACCOUNTNO = shouldbe.accountno AND 
GL_SUMMARY_DAY.gldate = shouldbe.gldate AND
GL_SUMMARY_DAY.vatno IS NOT DISTINCT FROM shouldbe.vatno AND  
GL_SUMMARY_DAY.VATREKONNO IS NOT DISTINCT FROM shouldbe.VATREKONNO AND 
GL_SUMMARY_DAY.branchno IS NOT DISTINCT FROM shouldbe.branchno AND
GL_SUMMARY_DAY.projectno IS NOT DISTINCT FROM shouldbe.projectno 
WHERE
shouldbe.debit IS DISTINCT FROM GL_SUMMARY_DAY.debit
OR
shouldbe.credit IS DISTINCT FROM GL_SUMMARY_DAY.credit
OR
shouldbe.VATAMOUNT IS DISTINCT FROM GL_SUMMARY_DAY.VATAMOUNT
OR
shouldbe.max_auditno IS DISTINCT FROM GL_SUMMARY_DAY.max_auditno
OR
shouldbe.LAST_MODIFIED IS DISTINCT FROM GL_SUMMARY_DAY.LAST_MODIFIED
"))
        Dim q1 As String = scommand.Value

        scommand = New XElement(xmlname_sql)
        ' Month rows are compared with totals rebuilt from GL_SUMMARY_DAY, not GLDETAIL, so
        ' passing means agreement with the day table. gldate_min and gldate_max are computed but
        ' not compared.
        scommand.Add("
with shouldbe as (
select accountno,sum(credit) as credit,sum(debit) as debit,year_,month_,max(LAST_MODIFIED) as LAST_MODIFIED,branchno,max(gldate) as gldate_max,min(gldate) as gldate_min,projectno 
from GL_SUMMARY_day
group by accountno,year_,month_,branchno,projectno
)

select 
shouldbe.*,GL_SUMMARY_MONTH.* 
from shouldbe
left join GL_SUMMARY_MONTH on 
GL_SUMMARY_MONTH.ACCOUNTNO = shouldbe.accountno AND 
GL_SUMMARY_MONTH.year_ = shouldbe.year_ AND
GL_SUMMARY_MONTH.month_ = shouldbe.month_ AND
GL_SUMMARY_MONTH.branchno IS NOT DISTINCT FROM shouldbe.branchno AND
GL_SUMMARY_MONTH.projectno IS NOT DISTINCT FROM shouldbe.projectno 
WHERE
shouldbe.debit IS DISTINCT FROM GL_SUMMARY_MONTH.debit
OR
shouldbe.credit IS DISTINCT FROM GL_SUMMARY_MONTH.credit
OR
shouldbe.LAST_MODIFIED IS DISTINCT FROM GL_SUMMARY_MONTH.LAST_MODIFIED
                       ")
        Dim q2 As String = scommand.Value


        scommand = New XElement(xmlname_sql)
        ' The reverse direction, which also finds month rows that match no day group.
        scommand.Add("
with shouldbe as (
select accountno,sum(credit) as credit,sum(debit) as debit,year_,month_,max(LAST_MODIFIED) as LAST_MODIFIED,branchno,max(gldate) as gldate_max,min(gldate) as gldate_min,projectno 
from GL_SUMMARY_day
group by accountno,year_,month_,branchno,projectno
)

select 
shouldbe.*,GL_SUMMARY_MONTH.* 
from GL_SUMMARY_MONTH
left join shouldbe on 
GL_SUMMARY_MONTH.ACCOUNTNO = shouldbe.accountno AND 
GL_SUMMARY_MONTH.year_ = shouldbe.year_ AND
GL_SUMMARY_MONTH.month_ = shouldbe.month_ AND
GL_SUMMARY_MONTH.branchno IS NOT DISTINCT FROM shouldbe.branchno AND
GL_SUMMARY_MONTH.projectno IS NOT DISTINCT FROM shouldbe.projectno 
WHERE
shouldbe.debit IS DISTINCT FROM GL_SUMMARY_MONTH.debit
OR
shouldbe.credit IS DISTINCT FROM GL_SUMMARY_MONTH.credit
OR
shouldbe.LAST_MODIFIED IS DISTINCT FROM GL_SUMMARY_MONTH.LAST_MODIFIED
                            ")
        Dim q3 As String = scommand.Value

        Dim ret As New HealthCheckResults With {.Data = New List(Of Dictionary(Of String, Object))}

        cb.Invoke("Day Check")
        Dim res1 = ddx.getSQLvalues(q)
        cb.Invoke("Day Extra Check")
        Dim res1extra = ddx.getSQLvalues(q1)

        cb.Invoke("Month Check")
        Dim res2 = ddx.getSQLvalues(q2)
        cb.Invoke("Month Extra Check")
        Dim res2extra = ddx.getSQLvalues(q3)

        cb.Invoke("Result")

        ' Each failing query adds its own reason, so FailReasons holds up to four entries. A
        ' single differing day row, for example, adds both "Day" and "Day Extra".
        If res1.Count > 0 Then
            ret.FailReasons.Add("Day")
        End If
        If res1extra.Count > 0 Then
            ret.FailReasons.Add("Day Extra")
        End If

        If res2.Count > 0 Then
            ret.FailReasons.Add("Month")
        End If
        If res2extra.Count > 0 Then
            ret.FailReasons.Add("Month Extra")
        End If


        ret.Data.AddRange(res1)
        ret.Data.AddRange(res1extra)
        ret.Data.AddRange(res2)
        ret.Data.AddRange(res2extra)

        ' IsHealthy rests on the total row count, while MonthFailure looks only at the two month
        ' queries, so a day-only failure leaves MonthFailure False.
        ret.IsHealthy = ret.Data.Count = 0
        ret.MonthFailure = Not (res2.Count = 0 And res2extra.Count = 0)
        Return ret
    End Function

    ''' <summary>
    ''' Incremental pre-step of Run. It runs the two month comparisons and, for each month they
    ''' flag, queues every date that month has in GL_SUMMARY_DAY as pending. Those dates are then
    ''' rebuilt and their months cleaned in the same run.
    ''' </summary>
    Sub DoMonthCheckRepair(ddx As MelreDorContext)
        Dim xmlnamespace As XNamespace = ""
        Dim xmlname_sql As XName = xmlnamespace.GetName("sql")


        Dim scommand As XElement = New XElement(xmlname_sql)
        ' The extra aliased columns give each side's year and month distinct names, since
        ' shouldbe.* and GL_SUMMARY_MONTH.* both carry year_ and month_.
        scommand.Add("
with shouldbe as (
select accountno,sum(credit) as credit,sum(debit) as debit,year_,month_,max(LAST_MODIFIED) as LAST_MODIFIED,branchno,max(gldate) as gldate_max,min(gldate) as gldate_min,projectno 
from GL_SUMMARY_day
group by accountno,year_,month_,branchno,projectno
)

select 
shouldbe.*,GL_SUMMARY_MONTH.*,
shouldbe.year_ as shouldbe_year_,shouldbe.month_ as shouldbe_month_,
GL_SUMMARY_MONTH.year_ as is_year_,GL_SUMMARY_MONTH.month_ as is_month_
from shouldbe
left join GL_SUMMARY_MONTH on 
GL_SUMMARY_MONTH.ACCOUNTNO = shouldbe.accountno AND 
GL_SUMMARY_MONTH.year_ = shouldbe.year_ AND
GL_SUMMARY_MONTH.month_ = shouldbe.month_ AND
GL_SUMMARY_MONTH.branchno IS NOT DISTINCT FROM shouldbe.branchno AND
GL_SUMMARY_MONTH.projectno IS NOT DISTINCT FROM shouldbe.projectno 
WHERE
shouldbe.debit IS DISTINCT FROM GL_SUMMARY_MONTH.debit
OR
shouldbe.credit IS DISTINCT FROM GL_SUMMARY_MONTH.credit
OR
shouldbe.LAST_MODIFIED IS DISTINCT FROM GL_SUMMARY_MONTH.LAST_MODIFIED
                       ")
        Dim q2 As String = scommand.Value


        scommand = New XElement(xmlname_sql)
        scommand.Add("
with shouldbe as (
select accountno,sum(credit) as credit,sum(debit) as debit,year_,month_,max(LAST_MODIFIED) as LAST_MODIFIED,branchno,max(gldate) as gldate_max,min(gldate) as gldate_min,projectno 
from GL_SUMMARY_day
group by accountno,year_,month_,branchno,projectno
)

select 
shouldbe.*,GL_SUMMARY_MONTH.*,
shouldbe.year_ as shouldbe_year_,shouldbe.month_ as shouldbe_month_,
GL_SUMMARY_MONTH.year_ as is_year_,GL_SUMMARY_MONTH.month_ as is_month_
from GL_SUMMARY_MONTH
left join shouldbe on 
GL_SUMMARY_MONTH.ACCOUNTNO = shouldbe.accountno AND 
GL_SUMMARY_MONTH.year_ = shouldbe.year_ AND
GL_SUMMARY_MONTH.month_ = shouldbe.month_ AND
GL_SUMMARY_MONTH.branchno IS NOT DISTINCT FROM shouldbe.branchno AND
GL_SUMMARY_MONTH.projectno IS NOT DISTINCT FROM shouldbe.projectno 
WHERE
shouldbe.debit IS DISTINCT FROM GL_SUMMARY_MONTH.debit
OR
shouldbe.credit IS DISTINCT FROM GL_SUMMARY_MONTH.credit
OR
shouldbe.LAST_MODIFIED IS DISTINCT FROM GL_SUMMARY_MONTH.LAST_MODIFIED
                            ")
        Dim q3 As String = scommand.Value


        Dim res2 = ddx.getSQLvalues(q2)
        Dim res2extra = ddx.getSQLvalues(q3)

        Dim months As New HashSet(Of Date)
        ' A side with no year is skipped, as for the unmatched side of the join. The HashSet keeps
        ' each month once, so a month flagged by both queries is queued once.
        For Each iitem In res2
            If Not iitem("shouldbe_year_") Is Nothing Then
                months.Add(New Date(CInt(iitem("shouldbe_year_")), CInt(iitem("shouldbe_month_")), 1))
            End If
            If Not iitem("is_year_") Is Nothing Then
                months.Add(New Date(CInt(iitem("is_year_")), CInt(iitem("is_month_")), 1))
            End If

        Next

        For Each iitem In res2extra
            If Not iitem("shouldbe_year_") Is Nothing Then
                months.Add(New Date(CInt(iitem("shouldbe_year_")), CInt(iitem("shouldbe_month_")), 1))
            End If
            If Not iitem("is_year_") Is Nothing Then
                months.Add(New Date(CInt(iitem("is_year_")), CInt(iitem("is_month_")), 1))
            End If

        Next

        For Each imonth In months
            ' A date already pending may be inserted again; the grouped query in Run turns such
            ' repeats into one work item.
            ddx.runSQL("insert into GL_SUMMARY_PENDING (gldate) select distinct gldate from GL_SUMMARY_DAY where year_ = @year_ and month_ = @month_", New With {.year_ = imonth.Year, .month_ = imonth.Month})
        Next

    End Sub
    ''' <summary>
    ''' Result of HealthCheck. FailReasons starts as an empty list, and Data is assigned by
    ''' HealthCheck.
    ''' </summary>
    Public Class HealthCheckResults
        Public Property Data As List(Of Dictionary(Of String, Object))
        Public Property IsHealthy As Boolean
        Public Property FailReasons As New List(Of String)
        Public Property MonthFailure As Boolean

    End Class
End Class
