' Repairs and parses OFX bank files, proposes a match for a bank statement line, and works out
' reconciliation balances for one bank account against its ledger account. FindBestMatch first
' tries FindBestTransactionMatch, which applies match rules and then fuzzy-compares the line with
' this bank's earlier matched lines. If that finds nothing, it falls back to PotentialMatches,
' which scores ledger account descriptions against the line. UpdateBalances reads ledger totals
' and then calls UpdateDiff. Setting the bank opening or closing balance also triggers UpdateDiff,
' through the context stored by Init, so running totals are only refreshed once that context is
' set.
Imports System
Imports System.IO
Imports System.Collections.Generic
Imports System.Security.Cryptography
Imports System.Linq
Imports melredor.DD
Imports AppCore.Utils
Imports FuzzyStrings

Namespace GL

Partial Public Class Gl_Bank
    Inherits melredor.DD.GL.Gl_Bank

    ''' <summary>
    ''' Shadows the inherited Transactions member with a collection built around this bank, which
    ''' UpdateDiff walks for running totals.
    ''' </summary>
    Public Shadows WithEvents Transactions As New propGl_Bank_Transaction(Me)

    ''' <summary>
    ''' Stores the context that the balance setters later pass to UpdateDiff, and defaults a new
    ''' bank to hash matching and active.
    ''' </summary>
    Public Sub Init(ddx As MelreDorContext)
        Me._ddx = ddx

        Me.matching = BankTransactionMatchingMethod.HASH
        Me.is_active = True
    End Sub

    ''' <summary>
    ''' Loaded records with an empty matching method fall back to HASH, the same default Init sets.
    ''' </summary>
    Private Sub Gl_Bank_AfterLoad() Handles Me.AfterLoad
        If String.IsNullOrEmpty(Me.matching) Then
            Me.matching = BankTransactionMatchingMethod.HASH
        End If
    End Sub
    Public Delegate Sub ImportProgressEventHandler(msg As String)
    Public Event ImportProgress As ImportProgressEventHandler
    ''' <summary>
    ''' Reads the whole file, trims every line, applies text repairs, rejoins the lines with the
    ''' platform newline and parses the result; the file is never rewritten.
    ''' </summary>
    Public Shared Function ImportFixUpOFXfile(fn As String) As OFXSharp.OFXDocument
        Dim ofx_parser = New OFXSharp.OFXDocumentParser

        Dim lines = System.IO.File.ReadAllLines(fn)
        Dim fixedup As New List(Of String)
        For Each l As String In lines
            Dim newline = l.Trim
            ' An empty account type is given the value UNKNOWN so the parser receives a value.
            newline = newline.Replace("<ACCTTYPE></ACCTTYPE>", "<ACCTTYPE>UNKNOWN</ACCTTYPE>")
            newline = newline.Replace(" & ", " &amp; ")
            newline = newline.Replace(" " & vbLf, vbLf)
            ' A header holding both fields on one line is split, so DATA and VERSION each become
            ' their own line after the join.
            newline = newline.Replace("DATA:OFXSGML VERSION:102", "DATA:OFXSGML" & System.Environment.NewLine & "VERSION:102" & System.Environment.NewLine)
            ' Unescape first, then escape every ampersand, so text already holding "&amp;" ends up
            ' escaped once and not as "&amp;amp;".
            newline = newline.Replace("&amp;", "&")
            newline = newline.Replace("&", "&amp;")
            fixedup.Add(newline)
        Next
        Dim raw = String.Join(System.Environment.NewLine, fixedup)
        Dim ofx_document = ofx_parser.Import(raw)

        Return ofx_document
    End Function

    ''' <summary>
    ''' Returns a rule match if one exists, otherwise the best earlier matched transaction of this
    ''' bank; returns Nothing for a missing target or empty description.
    ''' </summary>
    Public Function FindBestTransactionMatch(ddx As MelreDorContext, target As Gl_Bank_Transaction) As Gl_Bank_Transaction
        If target Is Nothing Then Return Nothing
        If String.IsNullOrEmpty(target.description) Then Return Nothing

        'first, the rules
        Dim r = Gl_Bank_Matchrule.Matches(ddx, target)
        If r IsNot Nothing Then Return r 'leave here if we have a rule
        ' Only transactions with at least one detail carrying a match audit number count; rows are
        ' grouped by description and amount, newest detail first, capped at 1000.
        Dim qsql = <sql><![CDATA[ 
select max(bankdetailno) as bankdetailno,GL_BANK_TRANSACTION.DESCRIPTION,GL_BANK_TRANSACTION.AMOUNT,max(GL_BANK_DETAIL.BANKTRANSNO) as BANKTRANSNO from GL_BANK_DETAIL
inner join GL_BANK_TRANSACTION on (GL_BANK_DETAIL.BANKTRANSNO = GL_BANK_TRANSACTION.BANKTRANSNO)
            where Gl_Bank_Transaction.bankno = @bankno And Gl_Bank_Detail.match_auditno Is Not null
and lower(GL_BANK_TRANSACTION.DESCRIPTION) like lower(@descr||'%')  
group by GL_BANK_TRANSACTION.DESCRIPTION,GL_BANK_TRANSACTION.AMOUNT
order by bankdetailno desc
rows 1000
]]></sql>
        Dim s = qsql.Value.Trim
        ' The prefix filter uses the first three characters, so "ACME LTD" searches for
        ' descriptions starting with "acm", ignoring case; a shorter description is used whole.
        Dim res = ddx.getSQLvalues(s, New With {.bankno = Me.bankno,
              .descr = Left(target.description, 3)
                                                })
        Dim targetname As String = target.description.Trim
        For Each row In res
            ' Rows without a description are left unscored.
            If CStr(row("description")) Is Nothing Then Continue For
            row("description") = CStr(row("description")).Trim
            ' Each row gets an edit distance, a percentage similarity and the absolute amount gap
            ' to the target.
            row("distance") = CStr(row("description")).LevenshteinDistance(targetname)
            row("sim") = CStr(row("description")).MatchPercentage(targetname)
            row("amtdistance") = Math.Abs(target.amount - row("amount"))
        Next

        ' Highest similarity wins; among equal similarities the closest amount comes first.
        Dim hits = (From row In res Order By row("sim") Descending, row("amtdistance")).ToList
        If hits.Count = 0 Then Return Nothing
        Dim best = hits(0)
        ' The edit distance may not exceed three quarters of the untrimmed target length, e.g. at
        ' most 15 edits for a 20-character description.
        If best("distance") > target.description.Length * 0.75 Then
            Return Nothing
        End If
        ' Besides the distance limit, similarity must reach 95, so only near-identical
        ' descriptions pass.
        If best("sim") < 95 Then
            Return Nothing
        End If
        ' Loads the full transaction behind the group's highest transaction number and its
        ' details.
        Dim gtrans = ddx.Load(Of Gl_Bank_Transaction)(best("banktransno"))

        gtrans.Details.Load(Nothing, False)
        Return gtrans
    End Function
    ''' <summary>
    ''' A matched transaction yields its first detail; when it has no details the result is Nothing
    ''' and the ledger account search is not tried.
    ''' </summary>
    Public Function FindBestMatch(ddx As MelreDorContext, target As Gl_Bank_Transaction, search_gl As Boolean) As Gl_Bank_Detail
        Dim txmatch As Gl_Bank_Transaction = FindBestTransactionMatch(ddx, target)
        If txmatch IsNot Nothing Then
            txmatch.Details.Load(Nothing, False)
            If txmatch.Details.Count > 0 Then
                Return txmatch.Details(0)
            End If
            Return Nothing
        End If
        ' The ledger account fallback runs only when asked for and when the line has a
        ' description; the proposed detail takes over the line's description.
        If search_gl AndAlso Not String.IsNullOrEmpty(target.description) Then
            Dim pts As New PotentialMatches(target.description)
            pts.FindBestGLAccountMatch(ddx)
            Dim bestdetail As Gl_Bank_Detail = pts.FindBest(ddx, target)
            If Not bestdetail Is Nothing Then
                bestdetail.description = target.description
                Return bestdetail
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Both bank balance setters store the value, raise a change notice and recompute the
    ''' differences.
    ''' </summary>
    Private _OpeningBalanceBank As Decimal
    Public Property OpeningBalanceBank As Decimal
        Get
            Return _OpeningBalanceBank
        End Get
        Set(value As Decimal)
            _OpeningBalanceBank = value
            PropertyHasChanged("OpeningBalanceBank")
            UpdateDiff(_ddx)
        End Set
    End Property

    Private _ClosingBalanceBank As Decimal
    Public Property ClosingBalanceBank As Decimal
        Get
            Return _ClosingBalanceBank
        End Get
        Set(value As Decimal)
            _ClosingBalanceBank = value
            PropertyHasChanged("ClosingBalanceBank")
            UpdateDiff(_ddx)
        End Set
    End Property

    ''' <summary>
    ''' Nothing without a context or account; otherwise loads the account and prefers its path over
    ''' its description.
    ''' </summary>
    Public ReadOnly Property GlAccountDescription As String
        Get
            If _ddx Is Nothing Then Return Nothing
            If glaccountno.HasValue Then
                loadGlaccount(False, False)
                Return coalesce(Me.Glaccount.c_path, Me.Glaccount.description)
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' System balances are filled by UpdateBalances, the differences by UpdateDiff.
    ''' </summary>
    Public Property OpeningBalanceSystem As Decimal
    Public Property ClosingBalanceSystem As Decimal
    Public Property OpeningDifference As Decimal
    Public Property ClosingDifference As Decimal
    Public Property FromDate As Date
    Public Property ToDate As Date
    Public Property UnreconciledGLTotal As Decimal

    ''' <summary>
    ''' Bank balances less system balances, and, for statement lines already loaded, the running
    ''' bank total, the running total of their posted details, the ledger balance at each line's
    ''' date and that date's unmatched difference.
    ''' </summary>
    Private Sub UpdateDiff(ddx As MelreDorContext)
        ' The two differences are always refreshed; the running columns need a context, a ledger
        ' account and loaded transactions.
        OpeningDifference = OpeningBalanceBank - OpeningBalanceSystem
        ClosingDifference = ClosingBalanceBank - ClosingBalanceSystem
        If ddx Is Nothing OrElse Not glaccountno.HasValue OrElse Not Transactions.IsLoaded Then Exit Sub
        Dim runbank As Decimal = OpeningBalanceBank
        Dim rungl As Decimal = OpeningBalanceSystem
        ' Lines run in date order from the opening balances, e.g. opening bank 1000 with lines
        ' +200 and -50 gives 1200 then 1150.
        For Each row In Transactions.asList.OrderBy(Function(t) t.datum)
            runbank += row.amount
            rungl += row.DetailAmountSum()
            row.RunningTotalBank = runbank
            row.RunningTotalGL = rungl
            ' Each line runs two database queries, so cost grows with the number of loaded lines.
            row.RunningRealGL = BalanceAt(ddx, row)
            row.RunningRealGLDiff = DiffAt(ddx, row)
        Next
    End Sub

    ''' <summary>
    ''' Negated sum of this bank's line amounts on the row's date plus the ledger's net movement on
    ''' that date; bank lines of 300 against ledger 300 give 0.
    ''' </summary>
    Private Function DiffAt(ddx As MelreDorContext, row As Gl_Bank_Transaction) As Decimal
        Dim qsql = <sql><![CDATA[
with sums as (
select coalesce(sum(amount),0) * -1 as total from GL_BANK_TRANSACTION where BANKNO = @bankno and datum = @to 
union all
select coalesce(sum(debit-credit),0)     as total from GLDETAIL where accountno = @accountno and gldate = @to
)

select coalesce(sum(total),0) from sums
                              ]]></sql>
        Dim s = qsql.Value.Trim
        Return coalesceDecimal(ddx.getSQLvalueDecimal(s, New With {.bankno = Me.bankno, .accountno = Me.glaccountno, .[to] = row.datum}), 0)
    End Function

    ''' <summary>
    ''' Opening system balance plus ledger movement from FromDate up to but not including the row's
    ''' date; a null total leaves just the opening balance.
    ''' </summary>
    Private Function BalanceAt(ddx As MelreDorContext, row As Gl_Bank_Transaction) As Decimal
        Dim s = "select coalesce(sum(debit-credit),0) from GLDETAIL where accountno=@accountno AND gldate < @datum AND gldate >= @fromdate"
        Dim total = ddx.getSQLvalueDecimal(s, New With {.accountno = Me.glaccountno, .datum = row.datum, .fromdate = Me.FromDate})
        If total.HasValue Then
            Return OpeningBalanceSystem + total.Value
        End If
        Return OpeningBalanceSystem
    End Function

    ''' <summary>
    ''' Opening system balance covers ledger lines strictly before fromdate, closing covers lines up
    ''' to and including todate; a missing date means no limit on that side.
    ''' </summary>
    Public Sub UpdateBalances(ddx As MelreDorContext, fromdate As Date?, todate As Date?)
        Dim qopen As New MelreDorQuery(Of Gldetail)(ddx)
        qopen.AddWhere("accountno", glaccountno)
        If fromdate.HasValue Then
            qopen.AddWhereDate("gldate", "<", fromdate.Value)
        End If
        OpeningBalanceSystem = CDec(qopen.CustomSelectScalar("coalesce(sum(debit-credit),0)"))

        Dim qclose As New MelreDorQuery(Of Gldetail)(ddx)
        qclose.AddWhere("accountno", glaccountno)
        If todate.HasValue Then
            qclose.AddWhereDate("gldate", "<=", todate.Value)
        End If
        ClosingBalanceSystem = CDec(qclose.CustomSelectScalar("coalesce(sum(debit-credit),0)"))

        Dim qunrec As New MelreDorQuery(Of Gldetail)(ddx)
        qunrec.AddWhere("accountno", glaccountno)
        If fromdate.HasValue Then
            qunrec.AddWhereDate("gldate", "<", fromdate.Value)
        End If
        If todate.HasValue Then
            qunrec.AddWhereDate("gldate", "<=", todate.Value)
        End If
        qunrec.AddCustomWhere("")

        ' Unreconciled ledger lines are those in the period that no bank detail references, either
        ' as an existing ledger detail or by audit number.
        Dim qsql = <q><![CDATA[
select sum(gldetail.debit-gldetail.credit) from gldetail 
left join GL_BANK_DETAIL as existing on (existing.EXISTING_GLDETAILNO = gldetail.detailno)
left join GL_BANK_DETAIL as newmatch on (newmatch.MATCH_AUDITNO = gldetail.auditno)
where accountno = @accountno AND gldate >= @from AND gldate <= @to AND
existing.EXISTING_GLDETAILNO is null AND newmatch.MATCH_AUDITNO is null
                      ]]></q>
        Dim s = qsql.Value.Trim
        ' Missing dates widen the range to the smallest and largest dates, and an empty sum
        ' becomes 0.
        Me.UnreconciledGLTotal = coalesceDecimal(ddx.getSQLvalueDecimal(s, New With {.accountno = glaccountno,
                                                                                   .from = coalesce(Of Date)(fromdate, Date.MinValue),
                                                                                   .[to] = coalesce(Of Date)(todate, Date.MaxValue)}), 0)
        ' Runs after the system balances are set so the differences use the new values.
        UpdateDiff(ddx)
    End Sub

    ''' <summary>
    ''' Scores candidate texts against one target description normalised to lower case with all
    ''' spaces removed; an empty description leaves the target unset.
    ''' </summary>
    Public Class PotentialMatches
        Public Sub New(targetdescriptionraw As String)
            If Not String.IsNullOrEmpty(targetdescriptionraw) Then
                Me.targetdescr = targetdescriptionraw.ToLowerInvariant.Trim.Replace(" ", "")
            End If

        End Sub
        Private targetdescr As String
        Public Class PotentialMatch
            Public glaccountno As Integer? = Nothing
            Public customerno As Integer? = Nothing
            Public distance As Integer
            Public sim As Double
            Public what As String
            Public position As Integer
        End Class
        Dim rs As New List(Of PotentialMatch)
        Public Sub Add(m As PotentialMatch)
            ' Candidates are normalised like the target; position is where the candidate occurs
            ' inside the target, -1 when absent.
            m.what = m.what.ToLowerInvariant.Trim.Replace(" ", "")
            m.distance = m.what.LevenshteinDistance(targetdescr)
            m.sim = m.what.MatchPercentage(targetdescr)
            m.position = targetdescr.IndexOf(m.what)
            ' Adds are locked because FindBestCustomerMatch calls Add from parallel threads.
            SyncLock Me
                rs.Add(m)
            End SyncLock
        End Sub
        Public Function FindBestMatch() As PotentialMatch
            Dim maxents = 5
            ' Later occurrence inside the target ranks first, absent candidates rank last, and
            ' similarity breaks ties; only the top entry is used.
            Dim best = (From row In rs Order By row.position Descending, row.sim Descending).Take(maxents).ToList
            If best.Count = 0 Then Return Nothing
            Dim r = best(0)
            ' A candidate found nowhere or only at the start needs similarity of at least 20, e.g.
            ' position -1 with 15 is rejected, while position 4 is kept regardless.
            If r.position <= 0 AndAlso r.sim < 20 Then
                Return Nothing
            End If
            Return r
        End Function
        ''' <summary>
        ''' Builds a new detail initialised from the target, carrying the winner's ledger account or
        ''' customer number.
        ''' </summary>
        Public Function FindBest(ddx As MelreDorContext, target As Gl_Bank_Transaction) As Gl_Bank_Detail
            Dim m = FindBestMatch()
            If m Is Nothing Then Return Nothing
            'create a detail
            Dim dt As New Gl_Bank_Detail
            dt.Init(ddx, target)
            dt.glaccountno = m.glaccountno
            dt.customerno = m.customerno
            Return dt
        End Function
        ''' <summary>
        ''' Only accounts that allow posting become candidates.
        ''' </summary>
        Public Sub FindBestGLAccountMatch(ddx As MelreDorContext)
            For Each a In ddx.All(Of Glaccount)()
                If Not a.allowpost Then
                    Continue For
                End If
                Dim v As New PotentialMatch
                v.glaccountno = a.accountno
                v.what = a.description
                Me.Add(v)
            Next
        End Sub
        ''' <summary>
        ''' Each customer adds up to three candidates, from its code, name and registered name; null
        ''' columns become empty and are skipped.
        ''' </summary>
        Public Sub FindBestCustomerMatch(ddx As MelreDorContext)
            Dim rows = ddx.getSQLvalues(
<sql>
select dbcode,dbmaster.custno,name,nameregistered 
from dbmaster 
                                      </sql>.Value
                )
            Parallel.ForEach(rows, Sub(row)

                                       Dim dbcode As String = coalesce(row("dbcode"), String.Empty)
                                       Dim name As String = coalesce(row("name"), String.Empty)
                                       Dim nameregistered As String = coalesce(row("nameregistered"), String.Empty)
                                       Dim custno As Integer = row("custno")
                                       If Not String.IsNullOrEmpty(dbcode) Then
                                           Dim v As New PotentialMatch
                                           With v
                                               .customerno = custno
                                               .what = dbcode
                                           End With
                                           Me.Add(v)
                                       End If
                                       If Not String.IsNullOrEmpty(name) Then
                                           Dim v As New PotentialMatch
                                           With v
                                               .customerno = custno
                                               .what = name
                                           End With
                                           Me.Add(v)
                                       End If
                                       If Not String.IsNullOrEmpty(nameregistered) Then
                                           Dim v As New PotentialMatch
                                           With v
                                               .customerno = custno
                                               .what = nameregistered
                                           End With
                                           Me.Add(v)
                                       End If
                                   End Sub)
        End Sub

    End Class


End Class

End Namespace
