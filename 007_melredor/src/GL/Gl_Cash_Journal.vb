' Adds to a cash journal header the behaviour for its lines, which are grouped into entries by
' sequence number, each entry having to balance on its own. Init sets defaults for a new payment
' journal, and addLine numbers lines so that a new entry starts only once the journal balances.
' isValid checks balance per entry, each line and date consistency within entries before the bank
' account. Reverse undoes a posted journal by clearing audit numbers and deleting their audit
' trail rows. Deletion is refused if any stored line is already posted.
Imports AppCore
Imports melredor.GL.Utils
Imports melredor.Utils

Namespace GL
Public Class Gl_Cash_Journal
    Inherits DD.GL.Gl_Cash_Journal

    Public WithEvents Details As New MelreDorDetailBindingList(Of Gl_Cash_Journal, Gl_Cash_Journal_Detail)("journalno", Me)

    Public _loaded As Boolean = False
    Public Sub New()
        editdate = Date.Now
    End Sub
    ''' <summary>
    ''' The bank account is preset only when exactly one bank exists. Journals start unapproved when
    ''' approval is enabled (default on) and always as payments, type "P".
    ''' </summary>
    Public Sub Init(ddx As MelreDorContext)
        Me._ddx = ddx
        Me.setBranch(ddx.DefaultBranch)
        Me.edituser = ddx.ActiveUserNo
        Dim banks As MelreDorBindingList(Of Glaccount) = GL.Glaccount.Banks(ddx)
        If banks.Count = 1 Then
            Dim bank As Glaccount = banks(0)
            setGlaccount(bank)
        End If
        Me.description = "s" & AppCore.Utils.date2string(Date.Today)
        If ddx.Config.getConfigBool("gl.cashjournal.approval", True) Then
            Me.is_approved = False
        Else
            Me.is_approved = True
        End If
        Me.jtype = "P"
        Me.Details.NewMaster()
    End Sub

    Function Balance() As Decimal
        Dim result As Decimal = 0
        For Each detail As Gl_Cash_Journal_Detail In Me.Details
            result += detail.debit - detail.credit
        Next
        Return result
    End Function

    Function MaxSeqNumber() As Integer
        Dim theMax As Decimal = 0
        For Each detail As Gl_Cash_Journal_Detail In Me.Details
            theMax = Math.Max(theMax, detail.sequenceno)
        Next
        Return theMax
    End Function

    ''' <summary>
    ''' While the journal is unbalanced the new line joins the highest sequence, completing the open
    ''' entry; once balanced it starts the next. For example, seq 1 with debit 100 gives the next
    ''' line seq 1; after a credit of 100 the next gets seq 2. An empty journal's first line gets 1.
    ''' </summary>
    Function addLine() As Gl_Cash_Journal_Detail
        Dim newitem As New Gl_Cash_Journal_Detail
        newitem.setJournal(Me)
        newitem.Init(Me._ddx)
        newitem.sequenceno = Me.MaxSeqNumber()
        If Me.Balance = 0 Then
            newitem.sequenceno += 1
        End If
        Me.Details.Add(newitem)
        Return newitem
    End Function

    ''' <summary>
    ''' Stamps edit time and user on every modified save; this needs _ddx, which Init sets.
    ''' </summary>
    Private Sub Gl_Cash_Journal_ModifiedBeforeSave() Handles Me.ModifiedBeforeSave
        editdate = Date.Now
        edituser = Me._ddx.ActiveUserNo
    End Sub

    ReadOnly Property isPayment As Boolean
        Get
            Return Me.jtype = "P"
        End Get
    End Property

    ''' <summary>
    ''' Empty lines are gathered first and deleted afterwards, so the list is not changed while it
    ''' is being enumerated.
    ''' </summary>
    Sub removeEmptyRows()
        Dim lst As New ArrayList
        For Each gd As Gl_Cash_Journal_Detail In Me.Details
            If gd.isEmpty Then lst.Add(gd)
        Next
        For Each detail As Gl_Cash_Journal_Detail In lst
            Me.Details.DeleteItem(_ddx, detail)
        Next

    End Sub

    Function isEmpty() As Boolean
        If Me.Details.Count = 0 Then Return True
        ' A journal not yet saved counts as empty even if its lines carry amounts.
        If Me.journalno = 0 Then Return True
        Dim debSum, credSum As Decimal
        For Each gd As Gl_Cash_Journal_Detail In Me.Details
            debSum += gd.debit
            credSum += gd.credit
        Next
        If debSum = 0 And credSum = 0 Then Return True
        Return False
    End Function

    Private Function sumOfDebits() As Decimal
        Dim theSum As Decimal = 0
        For Each entry In Me.Details
            theSum += entry.debit
        Next
        Return theSum
    End Function
    Private Function sumOfCredits() As Decimal
        Dim theSum As Decimal = 0
        For Each entry In Me.Details
            theSum += entry.credit
        Next
        Return theSum
    End Function
    Private Function netDebits() As Decimal
        Return Me.sumOfDebits - Me.sumOfCredits

    End Function
    Private Function netCredits() As Decimal
        Return Me.sumOfCredits - Me.sumOfDebits

    End Function

    ''' <summary>
    ''' Completed journals pass without checks. Otherwise the first failing check sets _error and
    ''' returns False; for line errors _errdetailidx holds the failing line's position.
    ''' </summary>
    Function isValid() As Boolean
        Me.ClearErrors()

        Dim sumDebs, sumCreds, balance As Decimal
        sumDebs = Me.sumOfDebits()
        sumCreds = Me.sumOfCredits()
        balance = 0

        If Me.completed Then Return True

        If Me.Details.Count = 0 Then
            Me._error = "No Details"
            Return False
        End If

        'check sequence number balance
        Dim seqDates As New Dictionary(Of Integer, Date)
        Me._errdetailidx = 0
        Dim match As Integer = -1

        ' Net amount per sequence: seq 1 with debit 100 and credit 60 leaves 40, so validation
        ' fails naming sequence 1.
        Dim sequences As New Dictionary(Of Integer, Decimal)

        For Each detail As Gl_Cash_Journal_Detail In Me.Details
            If sequences.ContainsKey(detail.sequenceno) Then
                sequences(detail.sequenceno) += detail.debit - detail.credit
            Else
                sequences(detail.sequenceno) = (detail.debit - detail.credit)
            End If
        Next
        For Each sequence In sequences.Keys
            If sequences(sequence) <> 0 Then
                Me._error = "Debits and credits do not match in sequence " & sequence
                Return False
            End If
        Next
        For Each detail As Gl_Cash_Journal_Detail In Me.Details
            detail.isValid()
            ' The first dated line of a sequence fixes its date; later lines on a different day
            ' get a column error on gldate.
            If Not detail.transdate Is Nothing Then
                If seqDates.ContainsKey(detail.sequenceno) Then
                    Dim d As Date = seqDates(detail.sequenceno)
                    If detail.transdate.Value.Date <> d.Date Then
                        detail.SetColumnError("gldate", String.Format("Dates cannot differ within sequence #{0}", detail.sequenceno))
                    End If
                Else
                    seqDates(detail.sequenceno) = detail.transdate
                End If
            End If
            If Not String.IsNullOrEmpty(detail.Error) Then
                Me._error = detail.Error
                Me._errdetailidx = Me.Details.IndexOf(detail)
                Return False
            End If
        Next

        If Me.glaccountno Is Nothing Then
            Me._error = "Bank Account not selected"
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Refuses unposted journals and any whose lines' audit numbers are VAT-reconciled. Each line
    ''' is saved with its audit number cleared before those audit trail rows are deleted; then the
    ''' journal is marked not completed and saved.
    ''' </summary>
    Sub Reverse(ddx As MelreDorContext)
        If Not Me.completed Then
            Throw New InvalidBizException("Not Posted")
        End If
        Dim noVatFlag = False
        For Each gd As Gl_Cash_Journal_Detail In Me.Details
            If Gldetail.IsAuditNoVatReconciled(ddx, gd.auditno) Then
                noVatFlag = True
            End If
        Next
        If noVatFlag Then
            Throw New InvalidBizException("Vat Report done for this auditno - can't reverse")
        End If
        Dim auditList As New List(Of Integer)
        For Each gd As Gl_Cash_Journal_Detail In Me.Details
            If Not gd.auditno Is Nothing Then
                auditList.Add(gd.auditno)
            End If

            gd.auditno = Nothing
            ddx.Save(gd)
        Next

        For Each au As Integer In auditList
            ddx.runSQL("DELETE FROM c_audit_trail WHERE auditno = " & au)
        Next

        Me.completed = False
        ddx.Save(Me)

    End Sub



    ''' <summary>
    ''' Column headings follow the journal type: payments label debits "Split Amount" and credits
    ''' "Cheque Total", receipts label them "Deposit Total" and "Split Amount". Empty lines are
    ''' skipped, and account, tax code and cash account are written only when set.
    ''' </summary>
    Public Sub ExportToXLSX(fn As String)
        Dim debitColumn As String = "Debit"
        Dim creditColumn As String = "Credit"
        If Me.isPayment Then
            debitColumn = "Split Amount"
            creditColumn = "Cheque Total"
        Else
            debitColumn = "Deposit Total"
            creditColumn = "Split Amount"
        End If


        Dim recs As New List(Of Dictionary(Of String, Object))
        For Each gd As Gl_Cash_Journal_Detail In Me.Details
            If gd.isEmpty Then Continue For

            Dim rs As New Dictionary(Of String, Object)
            rs("seq") = gd.sequenceno
            rs("date") = gd.transdate
            If Not gd.glaccno Is Nothing Then
                rs("account") = gd.Glacc.c_path
            End If
            rs("description") = gd.description
            rs("reference") = gd.reference
            rs(debitColumn) = gd.debit
            rs(creditColumn) = gd.credit
            rs("note") = gd.note

            rs("tax_amount") = gd.vatamount
            If Not gd.vattypeno Is Nothing Then
                rs("tax_code") = gd.Vattype.vatkode
            End If

            If Not Me.glaccountno Is Nothing Then
                rs("cash_account") = Me.Glaccount.c_path
            End If
            rs("journal_description") = Me.description

            recs.Add(rs)
        Next
        AppCore.XLSWriter.WriteRSToXLS(fn, recs, Nothing)
    End Sub
    ''' <summary>
    ''' Reads the lines from the database rather than from memory, so a posting made elsewhere since
    ''' loading is detected. New journals are skipped.
    ''' </summary>
    Private Sub ConcurrentEditCheck()
        If Me.journalno = 0 Then Exit Sub ' new record
        Dim dbjournal As MelreDorBindingList(Of Gl_Cash_Journal_Detail) = Me._ddx.AllWhereProp(Of Gl_Cash_Journal_Detail)("journalno", Me.journalno)
        For Each detail As Gl_Cash_Journal_Detail In dbjournal
            If Not detail.auditno Is Nothing Then
                Throw New InvalidBizException("Concurrent Edit: Already Posted")
            End If
        Next

    End Sub
    Private Sub Gl_Cash_Journal_BeforeDelete() Handles Me.BeforeDelete
        ConcurrentEditCheck()
    End Sub

End Class

End Namespace
