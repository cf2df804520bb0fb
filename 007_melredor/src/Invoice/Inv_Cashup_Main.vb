' Builds a till cash-up for one date: it gathers till transactions not yet cashed up, up to the
' as-of date, for one till or branch or for all. It compares them with pending till cash-ups and
' with contra account lines, then posts the result to the GL. LoadSummary fills Summary, which
' Update, GetTillCashups and Process all read, so it must run first. Update sets total,
' auditno_end, float_increase and CashTotal. Edits to Details recompute ContraTotal and
' ContraShort through event handlers. Process validates, then in one save transaction saves the
' cash-up, writes GL lines, stamps till transactions and till cash-ups, resets floats and clocks
' out employees, rolling back on any exception.
Imports System.ComponentModel
Imports AppCore
Imports AppCore.Utils
Imports cs
Imports melredor.DD
Imports melredor.Queries
Imports melredor.GL
Imports melredor.DD.Invoice
Imports melredor.Employee
Imports FirebirdSql.Data.FirebirdClient

Namespace Invoice
Public Class Inv_Cashup_Main
        Inherits melredor.DD.Invoice.Inv_Cashup_Main
        Implements ITransportable, ITransportableDictionary

    ''' <summary>
    ''' A new, unsaved cash-up (cashupno 0) of the given date for one till (or all when Nothing) and
    ''' one branch (or all when Nothing).
    ''' </summary>
    Public Overloads Sub Init(ddx As MelreDorContext, datum As Date, tillno As Integer?, branchno As Integer?)
        ' The context is kept so GetTillCashups, isValid and the transport methods can reach it
        ' later; while it is Nothing, GetTillCashups returns an empty list.
        _ddx = ddx
        Me.datum = datum
        ' asof starts equal to datum; the summary, pay-out and till-transaction update filters use
        ' asof, while GL lines are dated with datum.
        Me.asof = datum
        Me.tillno = tillno
        Me.branchno = branchno
        Details.NewMaster()
    End Sub

#Region " Summary "
    ''' <summary>
    ''' Stays Nothing until LoadSummary runs; Update and GetTillCashups loop over it without a
    ''' check, while ActualCashTotal returns 0 instead.
    ''' </summary>
    Public Summary As MelreDorBindingList(Of CashupSummary) = Nothing
    Private Function GetSummary(ddx As MelreDorContext) As MelreDorBindingList(Of CashupSummary)
        Dim qry As New CashupSummary_qry(ddx, asof)
        ' A cashupno of 0 marks an unsaved cash-up, so it selects rows with no cash-up yet; a
        ' saved one re-reads only the rows stamped with its own number.
        If cashupno = 0 Then
            qry.AddWhere("cashupno", Nothing)
        Else
            qry.AddWhere("cashupno", cashupno)
        End If
        If tillno IsNot Nothing Then qry.AddWhere("tillno", tillno)
        If branchno IsNot Nothing Then qry.AddWhere("branchno", branchno)
        qry.Run()
        Return qry.List
    End Function
    Public Sub LoadSummary(ddx As MelreDorContext)
        Dim lst = GetSummary(ddx)
        For Each itm In lst
            ' Pay-outs are loaded onto every row before the list is published to Summary.
            itm.LoadPayOuts(ddx)
        Next
        Summary = lst
    End Sub

    Public Property CashTotal As Decimal
    Public Property TotalDiff As Decimal
    Public Sub Update()
        Dim total As Decimal = 0
        For Each line In Summary
            total += line.total
        Next
        Me.total = total
        ' Process closes the till transactions up to the last audit number summarised here.
        auditno_end = Summary.Select(Function(l) l.to_auditno.GetValueOrDefault).DefaultIfEmpty(0).Max()
        Dim ft As Decimal = 0
        Dim cb As Decimal = 0
        Dim ctls = GetTillCashups()
        ' With no pending till cash-ups there is no float change and the whole summary total is
        ' taken as cash to bank, so TotalDiff comes out 0.
        If ctls.Count = 0 Then
            ft = 0
            cb = Me.total
        Else
            ' Each pending till cash-up recalculates itself first; for example tills banking 500
            ' and 300 against a total of 820 give CashTotal 800 and TotalDiff -20.
            For Each till As Inv_Cashup_Till In ctls
                till.Calc()
                ft += till.FloatIncrease
                cb += till.CashToBank
            Next
        End If
        float_increase = ft
        CashTotal = cb
        TotalDiff = cb - Me.total
        ' Runs last because ContraShort is derived from the CashTotal just set.
        CalcContraTotal()
    End Sub
    ''' <summary>
    ''' True as soon as one pending till cash-up names a single till rather than a combined group
    ''' with no tillno.
    ''' </summary>
    Public Function HasPendingNonCombinedTillCashups() As Boolean
        Dim ctls = GetTillCashups()
        For Each c In ctls
            If c.tillno IsNot Nothing Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' True when any till number occurs in more than one pending till cash-up; for example groups
    ''' {1,2} and {2,3} share till 2.
    ''' </summary>
    Public Function HasMultipleTillCashups() As Boolean
        Dim ctls = GetTillCashups()
        Dim t1 As New HashSet(Of Integer)
        For Each c In ctls
            Dim t2 = c.GetTillNos
            For Each tno In t2
                If t1.Contains(tno) Then Return True
                t1.Add(tno)
            Next
        Next
        Return False
    End Function
    ''' <summary>
    ''' Returns till cash-ups not yet linked to a main cash-up, filtered by branch, keeping only
    ''' those whose every till is in Summary or is this cash-up's own till.
    ''' </summary>
    Private Function GetTillCashups() As MelreDorBindingList(Of Inv_Cashup_Till)
        If _ddx Is Nothing Then Return New MelreDorBindingList(Of Inv_Cashup_Till)
        Dim ddx = _ddx
        Dim qry As MelreDorQuery(Of Inv_Cashup_Till)
        Dim tills1 As New List(Of Integer)
        For Each row In Summary
            tills1.Add(row.tillno)
        Next
        If tillno IsNot Nothing AndAlso Not tills1.Contains(tillno) Then tills1.Add(tillno)
        qry = New MelreDorQuery(Of Inv_Cashup_Till)(ddx)
        If branchno IsNot Nothing Then qry.AddWhere("branchno", branchno)
        qry.AddWhere("cashup_no", Nothing)
        qry.Run()
        Dim remove As New List(Of Inv_Cashup_Till)
        For Each row In qry.List
            Dim tills2 = row.GetTillNos
            For Each tno In tills2
                ' One till outside the list is enough to drop a row; with tills1 {1,2}, a row
                ' covering tills {2,3} is removed.
                If Not tills1.Contains(tno) Then remove.Add(row) 'different till combos can be cashed up at same time
            Next
        Next
        ' Removal is deferred until after the scan so qry.List is not changed while it is being
        ' enumerated.
        For Each row In remove
            qry.List.Remove(row)
        Next
        Return qry.List
    End Function
#End Region

#Region "Details"
    ''' <summary>
    ''' Both fields are set only through their properties so PropertyHasChanged notifies bindings.
    ''' </summary>
    Private _ContraTotal As Decimal
    Private _contrashort As Decimal
    Public Property ContraTotal As Decimal
        Get
            Return _ContraTotal
        End Get
        Set(value As Decimal)
            _ContraTotal = value
            PropertyHasChanged("ContraTotal")
        End Set
    End Property
    Public Property ContraShort As Decimal
        Get
            Return _contrashort
        End Get
        Set(value As Decimal)
            _contrashort = value
            PropertyHasChanged("ContraShort")
        End Set
    End Property
    ''' <summary>
    ''' Contra lines are tied to this master by cashup_no; WithEvents lets the handlers below
    ''' recompute ContraTotal when lines are added, removed or deleted.
    ''' </summary>
    Public WithEvents Details As New MelreDorDetailBindingList(Of Inv_Cashup_Main, Inv_Cashup_Contra)("cashup_no", Me, Nothing)

    ''' <summary>
    ''' For example CashTotal 800 with contra lines of 500 and 250 gives ContraTotal 750 and
    ''' ContraShort 50, which makes isValid fail.
    ''' </summary>
    Public Sub CalcContraTotal()
        Dim ContraTotal As Decimal = 0
        For Each contra In Details
            ContraTotal += contra.amount
        Next
        ' The local variable shadows the property, so Me. is needed here to raise the change
        ' notification.
        Me.ContraTotal = ContraTotal
        ContraShort = CashTotal - ContraTotal
    End Sub
#End Region

#Region "Process"
    ''' <summary>
    ''' The first failing check sets _error and returns False, so the message reported is the first
    ''' rule broken in this order.
    ''' </summary>
    Public Function isValid() As Boolean
        If ContraShort <> 0 Then _error = "CashUp total does not match contra account total" : Return False
        ' The float and shortage GL accounts are required only when Process will post those lines,
        ' and only checked when a context is attached.
        If OverShort <> 0 Or float_increase <> 0 Then
            If _ddx IsNot Nothing Then
                If _ddx.Config.getConfigInt("gl.acc.floatcontrol") = 0 Then _error = "GL Default Float Control Not Set" : Return False
                If _ddx.Config.getConfigInt("gl.acc.tillshortages") = 0 Then _error = "GL Default Till Shortage Not Set" : Return False
            End If
        End If
        If asof Is Nothing Then _error = "Asof date required!" : Return False
        For Each row In Details
            If row.accountno Is Nothing Then _error = "Account required!" : Return False
            If row.vatno Is Nothing Then _error = "VAT required!" : Return False
            If row.amount = 0 Then _error = "Amount required" : Return False
        Next
        Return True
    End Function
    ''' <summary>
    ''' For example contra 800 plus float increase 20 minus total 820 gives 0; a positive value is
    ''' posted as till over, a negative one as till short.
    ''' </summary>
    Public ReadOnly Property OverShort As Decimal
        Get
            Return ContraTotal + float_increase - total
        End Get
    End Property
    ''' <summary>
    ''' Throws InvalidBizException with the isValid message before any save starts.
    ''' </summary>
    Public Overloads Sub Process(ByVal ddx As MelreDorContext)
        If Not isValid() Then Throw New InvalidBizException(_error)
        Dim auditno As Integer

        Dim msgb As List(Of String)
        Dim Msg As String
        Dim GLBranchNo, CashAccount As Integer
        Dim GLLine As GL.Gldetail, sql As String
        Dim cmd As FbCommand
        Dim cts As MelreDorBindingList(Of Inv_Cashup_Till)
        Dim f As Decimal
        Try
            ' Pending till cash-ups are fetched before the transaction begins, from Summary and
            ' the till and branch filters.
            cts = GetTillCashups()

            ' Cash-ups covering all branches post under the configured default branch.
            GLBranchNo = coalesce(Of Integer)(branchno, ddx.Config.Branch_Default_No)

            ddx.BeginSave(False, False, Nothing, Nothing)
            ' The audit number is taken inside the save transaction and stamped on the cash-up and
            ' on every GL line written below.
            auditno = ddx.getAuditNo("CU")
            CashAccount = ddx.Config.getConfigInt("gl.acc.cashcontrol")

            Me.auditno = auditno
            Me.edit_userno = ddx.ActiveUserNo
            Me.edit_datetime = DateTime.Now
            ' The master is saved before its GL lines and the transaction update, which all use
            ' cashupno as their document reference.
            ddx.Save(Me)

            Details.Save(ddx)


            'once off gldetail
            msgb = New List(Of String)
            msgb.Add("Daily Close")
            If tillno IsNot Nothing Then msgb.Add(String.Format("Till:{0}", tillno))
            If branchno IsNot Nothing Then msgb.Add(String.Format("Branch:{0}", Branch.branch_name))
            Msg = Join(msgb.ToArray, ", ")

            GLLine = New GL.Gldetail
            With GLLine
                .auditno = auditno
                ' A positive total is credited to the cash control account, a negative one
                ' debited; for example 820 gives credit 820, and a zero total writes no line.
                If total > 0 Then
                    .debit = 0.0
                    .credit = total
                Else
                    .debit = Math.Abs(total)
                    .credit = 0.0
                End If
                .description = Msg
                .gldate = datum
                .docrefno = cashupno
                .module_ = "CU"
                .accountno = CashAccount 'full control account -- defined in config "gl.acc.cashcontrol"
                .branchno = GLBranchNo
            End With
            If total = 0 Then
                ' don't save
            Else
                ddx.Save(GLLine)
            End If


            ' A float increase is debited to the float control account and a decrease credited; no
            ' line is written when it is 0.
            If float_increase <> 0 Then
                GLLine = New GL.Gldetail
                GLLine.auditno = auditno
                If float_increase > 0 Then
                    GLLine.debit = Math.Abs(float_increase)
                    GLLine.credit = 0.0
                    GLLine.description = "Daily Close - Float Increase"
                Else
                    GLLine.debit = 0.0
                    GLLine.credit = Math.Abs(float_increase)
                    GLLine.description = "Daily Close - Float Decrease"
                End If
                GLLine.gldate = datum
                GLLine.docrefno = cashupno
                GLLine.module_ = "CU"
                GLLine.accountno = ddx.Config.getConfigInt("gl.acc.floatcontrol")
                GLLine.branchno = GLBranchNo
                ddx.Save(GLLine)
            End If

            ' A till over is credited and a till short debited to the till shortage account.
            f = OverShort
            If f <> 0 Then
                GLLine = New GL.Gldetail
                GLLine.auditno = auditno
                If f > 0 Then
                    GLLine.debit = 0
                    GLLine.credit = Math.Abs(f)
                    GLLine.description = "Daily Close - Till Over"
                Else
                    GLLine.debit = Math.Abs(f)
                    GLLine.credit = 0
                    GLLine.description = "Daily Close - Till Short"
                End If
                GLLine.gldate = datum
                GLLine.docrefno = cashupno
                GLLine.module_ = "CU"
                GLLine.accountno = ddx.Config.getConfigInt("gl.acc.tillshortages")
                GLLine.branchno = GLBranchNo
                ddx.Save(GLLine)
            End If

            For Each conrow In Details   '**** DETAIL LINES HERE
                GLLine = New GL.Gldetail
                GLLine.auditno = auditno
                ' For example amount 100 with VAT 15 debits 115, while amount -100 with VAT -15
                ' credits 100 - (-15) = 115.
                If conrow.amount > 0 Then
                    GLLine.debit = conrow.amount + conrow.vat_amount
                    GLLine.credit = 0
                Else
                    GLLine.debit = 0.0
                    GLLine.credit = Math.Abs(conrow.amount) - conrow.vat_amount
                End If
                GLLine.description = coalesceJoin(" ", conrow.description, Msg)
                GLLine.reference = conrow.reference
                GLLine.gldate = datum
                GLLine.docrefno = cashupno
                GLLine.module_ = "CU"
                GLLine.accountno = conrow.accountno
                GLLine.vatno = conrow.vatno
                GLLine.vatamount = conrow.vat_amount
                GLLine.branchno = GLBranchNo
                ddx.Save(GLLine)
                'vat
                If conrow.vat_amount = 0 Then
                Else
                    conrow.loadVat(False, False)
                    GLLine = New GL.Gldetail
                    GLLine.auditno = auditno
                    ' The VAT goes to the account returned by the line's Vat lookup, on the
                    ' opposite side: positive VAT is credited, negative VAT debited.
                    If conrow.vat_amount > 0 Then
                        GLLine.debit = 0
                        GLLine.credit = Math.Abs(conrow.vat_amount)
                    Else
                        GLLine.debit = Math.Abs(conrow.vat_amount)
                        GLLine.credit = 0
                    End If
                    GLLine.description = coalesceJoin(" ", "VAT", conrow.description, Msg)
                    GLLine.gldate = datum
                    GLLine.docrefno = cashupno
                    GLLine.module_ = "CU"
                    GLLine.accountno = conrow.Vat(ddx)
                    GLLine.branchno = GLBranchNo
                    ddx.Save(GLLine)
                End If
            Next

            'update and get details
            sql = "UPDATE inv_till_transaction SET cashupno = @cashupno WHERE cashupno is null AND TRANSACTION_DATE <= @asof "
            ' The update uses the same till, branch and date filters as the summary, and stops at
            ' auditno_end so transactions recorded after the summary was built wait for the next
            ' cash-up; rows with no audit number are included.
            If tillno IsNot Nothing Then sql &= " AND tillno = @tillno"
            If branchno IsNot Nothing Then sql &= " AND branchno = @branchno"
            sql &= " AND (auditno <= @auditno or auditno is null)"
            cmd = ddx.SQLCommand(sql)
            cmd.Parameters.Add("cashupno", cashupno)
            cmd.Parameters.Add("asof", asof)
            If tillno IsNot Nothing Then cmd.Parameters.Add("tillno", tillno)
            If branchno IsNot Nothing Then cmd.Parameters.Add("branchno", branchno)
            cmd.Parameters.Add("auditno", auditno_end)
            cmd.ExecuteNonQuery()

            ' Runs after all GL lines and the transaction update are saved, before floats are
            ' reset and employees clocked out.
            BValidation.AssertCheckAudit(ddx, auditno)

            Dim cuma As New List(Of Inv_Tillno)
            ' A single-till cash-up sets its till's float to float_end; a combined one splits
            ' float_end over its linked tills, rounded to 2 places, so 100 over 3 tills gives
            ' 33.33 each.
            For Each ctl In cts
                If ctl.tillno IsNot Nothing Then
                    cuma.Add(ctl.Till)
                    ddx.runSQL("UPDATE INV_TILLNO SET FLOAT_AMOUNT=@float WHERE tillno=@tillno", New With {.float = ctl.float_end, .tillno = ctl.tillno})
                Else
                    ctl.LinkedTills.Load(ddx, False)
                    For Each row In ctl.LinkedTills
                        cuma.Add(row.Till)
                    Next
                    ' The count check keeps the division from running with no linked tills.
                    If ctl.LinkedTills.Count > 0 Then
                        Dim floatPerTill = Math.Round(ctl.float_end / ctl.LinkedTills.Count, 2)
                        For Each row In ctl.LinkedTills
                            ddx.runSQL("UPDATE INV_TILLNO SET FLOAT_AMOUNT=@float WHERE tillno=@tillno", New With {.float = floatPerTill, .tillno = row.tillno})
                        Next
                    End If
                End If
                ' Setting cashup_no keeps this till cash-up out of later GetTillCashups queries,
                ' which select cashup_no Nothing.
                ctl.cashup_no = cashupno
                ddx.Save(ctl)
            Next

            ' Clock-out is on unless the config says otherwise; it covers each till's own employee
            ' and its linked employees.
            If ddx.Config.getConfigBool("employee.timeclock.clockout.after_tillcashup_processtoholding", True) Then
                Dim emps As New List(Of Employees)
                For Each till As Inv_Tillno In cuma
                    ' Entries whose Till did not load are skipped.
                    If till Is Nothing Then Continue For
                    If till.employeeno IsNot Nothing Then
                        till.loadEmployee(False, False)
                        emps.Add(till.Employee)
                    End If
                    till.LinkedEmployees.Load(ddx, False)
                    For Each row In till.LinkedEmployees
                        If row.employeeno IsNot Nothing Then
                            row.loadEmployee(False, False)
                            emps.Add(row.Employee)
                        End If
                    Next
                Next
                For Each e In emps
                    If e Is Nothing Then Continue For
                    e.ClockOut(ddx)
                Next
            End If

            ' The transaction is committed only after every step above has succeeded.
            ddx.EndSave(False)

        Catch ex As Exception
            ' The whole transaction is rolled back and the original exception rethrown with its
            ' stack trace kept.
            ddx.RollbackTransaction()
            PreserveStackTrace(ex) : Throw
        End Try
    End Sub

    ''' <summary>
    ''' A change to total recomputes ContraShort through CalcContraTotal.
    ''' </summary>
    Private Sub Inv_Cashup_Main_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        Select Case e.PropertyName
            Case "total"
                CalcContraTotal()
        End Select
    End Sub

    Private Sub Details_ItemAddedOrRemoved() Handles Details.ItemAddedOrRemoved
        CalcContraTotal()
    End Sub
    Private Sub Details_ItemAfterDeleted(ddx As MelreDorContext, itm As Inv_Cashup_Contra) Handles Details.ItemAfterDeleted
        CalcContraTotal()
    End Sub

    ''' <summary>
    ''' Lines with no account and a zero amount are deleted; a line with an amount but no account
    ''' stays and is caught by isValid.
    ''' </summary>
    Public Sub RemoveEmptyLines(ddx As MelreDorContext)
        ' Looping over a copy lets DeleteItem remove lines from Details during the loop.
        For Each row In Details.Copy
            If row.accountno Is Nothing And row.amount = 0 Then Details.DeleteItem(ddx, row)
        Next
    End Sub

#End Region

#Region "PayOuts"
    ''' <summary>
    ''' Uses the same cash-up, till, branch and as-of filters as the summary, keeping only
    ''' transactions with a non-zero pay-out.
    ''' </summary>
    Public Function PayOuts(ddx As MelreDorContext) As MelreDorBindingList(Of Queries.invoice_till_transactions)
        Dim qry As New invoice_till_transactions_qry(ddx)
        qry.AddWhereDate("transaction_date", "<=", asof)
        If cashupno = 0 Then
            qry.AddWhere("cashupno", Nothing)
        Else
            qry.AddWhere("cashupno", cashupno)
        End If
        If tillno IsNot Nothing Then qry.AddWhere("tillno", tillno)
        If branchno IsNot Nothing Then qry.AddWhere("branchno", branchno)
        qry.AddWhere("amount_payout", "<>", 0)
        qry.Run()
        Return qry.List
    End Function
    Public Function PayOutTotal(ddx As MelreDorContext) As Decimal
        Dim l = PayOuts(ddx)
        Dim total As Decimal = 0
        For Each row In l
            total += row.amount_payout
        Next
        Return total
    End Function
    ''' <summary>
    ''' Sums cash plus pay-out for each summary row, and returns 0 before LoadSummary has run.
    ''' </summary>
    Public Function ActualCashTotal() As Decimal
        If Summary Is Nothing Then Return 0
        Dim total As Decimal = 0
        For Each row In Summary
            total += row.cash + row.payout
        Next
        Return total
    End Function
#End Region

#Region "Transport"
    Public Function TransportID() As String Implements ITransportable.TransportID
        ' The cash-up number serves as the transport id.
        Return cashupno
    End Function

    Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        ' Returns Nothing for any id, so no local record is matched.
        Return Nothing
    End Function
    ''' <summary>
    ''' Reloads the summary and reruns Update through _ddx so the derived totals are current, then
    ''' adds the contra lines under "[lines]".
    ''' </summary>
    Public Function GetTransportableDictionary() As System.Collections.Generic.Dictionary(Of String, Object) Implements ITransportableDictionary.GetTransportableDictionary
        LoadSummary(_ddx)
        Update()
        Dim rtn = DDbase.TransportDictionary(Of Inv_Cashup_Main)(Me)
        rtn("[cashup.id]") = TransportID()
        Dim lines As New List(Of Dictionary(Of String, Object))
        Details.Load(Nothing, False)
        For Each row In Details
            lines.Add(row.GetTransportableDictionary())
        Next
        rtn("[lines]") = lines
        Return rtn
    End Function
    Public Sub LoadFromTransportableDictionary(d As System.Collections.Generic.Dictionary(Of String, Object)) Implements ITransportableDictionary.LoadFromTransportableDictionary
        ' Events stay suspended while lines are rebuilt so CalcContraTotal is not triggered for
        ' each added line.
        SuspendPropertyChangeEvent()
        DDbase.BaseLoadFromTransportableDictionary(Of Inv_Cashup_Main)(Me, d)
        Details.NewMaster()
        ' The dictionary must hold a "[lines]" entry; each line gets this context and its link to
        ' this cash-up before it is added.
        For Each line As Dictionary(Of String, Object) In d("[lines]")
            Dim l As New Inv_Cashup_Contra With {._ddx = _ddx}
            l.LoadFromTransportableDictionary(line)
            l.setCashup_(Me)
            Details.Add(l)
        Next
        ResumePropertyChangeEvent()
    End Sub
#End Region
End Class
End Namespace
