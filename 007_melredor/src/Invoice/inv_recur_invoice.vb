' Keeps recurring invoice templates, turns the due ones into real invoices, and repairs their
' last-invoice links. Inv_Recur_Invoice holds the header and its Details lines, keeps the totals
' current through Calc, and moves next_date and escalation_date along as invoices are issued.
' Invoice_Recurring_Runner selects templates due by a run date and escalates each one before
' building and processing an Inv_Invoice from it. Processing failures are collected in Errors
' rather than stopping the run. A maintenance task fills in last invoice details from existing
' invoices when a template was processed but never recorded them.
Imports melredor.DD
Imports MelreDorClient

Namespace Invoice
Public Class Inv_Recur_Invoice
    Inherits DD.Invoice.Inv_Recur_Invoice

    ''' <summary>
    ''' Lines are tied to this header through RECURINVOICENO. The "orderer" name matches the field
    ''' that addLine, addHeadingLine and Details_ListChanged keep equal to each line's position in
    ''' the list.
    ''' </summary>
    Public WithEvents Details As New MelreDorDetailBindingList(Of Inv_Recur_Invoice, Inv_Recur_Invoice_Detail)("RECURINVOICENO", Me, "orderer")

    ''' <summary>
    ''' Must be called before first use, because it stores the context that Calc, addLine and the
    ''' save handler read. Billing defaults to monthly at an interval of 1, with a yearly escalation
    ''' that is switched off.
    ''' </summary>
    Public Sub Init(ByVal ddx As MelreDorContext)
        _ddx = ddx
        setBranch(ddx.DefaultBranch)
        setTaxsystem(ddx.DefaultTaxSystem)

        intervaltype = IntervalTypes.Monthly
        interval = 1

        escalation_interval = 12
        is_auto_escalation = False

        ' The first invoice falls on the first day of next month. In December the month cannot
        ' become 13, so the date rolls to 1 January of the next year.
        If Date.Today.Month = 12 Then
            begin_date = New Date(Date.Today.Year + 1, 1, 1)
        Else
            begin_date = New Date(Date.Today.Year, Date.Today.Month + 1, 1)
        End If

        next_date = begin_date

        Details.NewMaster()
    End Sub

    ''' <summary>
    ''' An escalation_interval of 0 is treated as 12 months, and a missing tax system falls back to
    ''' the context default.
    ''' </summary>
    Private Sub Inv_Recur_Invoice_AfterLoad() Handles Me.AfterLoad
        ' If setting to zero can use a database trigger
        If escalation_interval = 0 Then
            escalation_interval = 12
        End If
        If taxsystemno Is Nothing Then
            setTaxsystem(_ddx.DefaultTaxSystem)
        End If
    End Sub

    ''' <summary>
    ''' Adding the line raises ListChanged, which runs Calc and renumbers orderer. When no unit is
    ''' given, the stock record is loaded and its main unit is used. Quantity starts at 1.
    ''' </summary>
    Public Function addLine(ByVal stockno As Integer, ByVal unitno? As Integer) As Inv_Recur_Invoice_Detail
        Dim li As New Inv_Recur_Invoice_Detail
        li.Init(_ddx)
        li.stockno = stockno
        Details.Add(li)
        li.orderer = Details.IndexOf(li)
        li.setRecurinvoice(Me)

        If unitno Is Nothing Then
            'Get defaults
            li.loadStock(False, False)
            unitno = li.Stock.main_unitno
        End If
        li.stock_unitno = unitno
        li.quantity = 1

        li.Reset()
        Return li
    End Function

    ''' <summary>
    ''' Heading lines are marked is_grouper. A negative index is clamped to 0, and an empty list
    ''' always appends whatever index was passed.
    ''' </summary>
    Public Function addHeadingLine(ByVal insertidx As Integer) As Inv_Recur_Invoice_Detail
        Dim s As New Inv_Recur_Invoice_Detail
        s.is_grouper = True
        s.setRecurinvoice(Me)
        s._ddx = _ddx
        insertidx = Math.Max(0, insertidx)
        If Details.Count = 0 Then
            Details.Add(s)
        Else
            Details.Insert(insertidx, s)
        End If
        s.orderer = Details.IndexOf(s)
        Return s
    End Function

    ''' <summary>
    ''' Does nothing until Init or load has set the context. Totals are summed from every line, and
    ''' invoiceamt takes the inclusive total.
    ''' </summary>
    Sub Calc()
        If _ddx Is Nothing Then Return
        Details.Load(_ddx, False)
        Dim extot As Decimal = 0
        Dim inctot As Decimal = 0
        Dim vattot As Decimal = 0

        For Each ln As Inv_Recur_Invoice_Detail In Details
            extot += ln.linetotal_exc
            inctot += ln.linetotal_inc
            vattot += ln.vatamount
        Next
        totalex = extot
        totalinc = inctot
        taxtotal = vattot
        invoiceamt = totalinc

        ' Do this last!
        If last_processed Is Nothing And next_date Is Nothing And begin_date IsNot Nothing Then
            next_date = begin_date
        End If
    End Sub


    ''' <summary>
    ''' Stops at the first bad line and reports its 1-based position, description and error. It then
    ''' builds a trial invoice from this template so the errors an actual invoice would raise are
    ''' caught here too.
    ''' </summary>
    Function isValid() As Boolean
        ClearErrors()
        For Each li In Details
            If li.isValid = False Then
                SetColumnError("", String.Format("Line#{0}[{1}] - {2}", Details.IndexOf(li) + 1,
                                                 li.description, li.Error))
                Return False
            End If
        Next
        Dim inv As New Inv_Invoice
        inv.InitFromRecurringInvoice(_ddx, Me)
        If inv.isValid = False Then
            SetColumnError("", inv.Error)
            Return False
        End If

        Return True
    End Function

    Private Sub Inv_Recur_Invoice_ModifiedBeforeSave() Handles Me.ModifiedBeforeSave
        editdate = Date.Now
        usereditno = _ddx.ActiveUserNo
    End Sub

    Private Sub Inv_Recur_Invoice_PropertyChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs) _
        Handles Me.PropertyChanged
        ' While the template is unprocessed, moving begin_date also moves next_date, and
        ' escalation_date becomes begin_date plus escalation_interval months, for example 1 March
        ' plus 12 months gives 1 March of the next year. After the first run, next_date changes
        ' only when it is empty.
        If e.PropertyName = "begin_date" Then
            ' Only if not already processed at least one
            If last_processed Is Nothing Or next_date Is Nothing Then
                next_date = begin_date
            End If
            If last_processed Is Nothing Then
                escalation_date = begin_date.Value.AddMonths(escalation_interval)
            End If
        End If

    End Sub

    Private Sub Details_ListChanged(sender As Object, e As ComponentModel.ListChangedEventArgs) _
        Handles Details.ListChanged
        ' A Reset event is fired on load, and will cause stack overflow
        If e.ListChangedType <> ComponentModel.ListChangedType.Reset Then
            Calc()
        End If
        If e.ListChangedType = ComponentModel.ListChangedType.ItemAdded Or
           e.ListChangedType = ComponentModel.ListChangedType.ItemDeleted Or
           e.ListChangedType = ComponentModel.ListChangedType.ItemMoved Then
            For Each li In Details.asList
                li.orderer = Details.IndexOf(li)
            Next
        End If
    End Sub

    ''' <summary>
    ''' MemberwiseClone copies references, so the copy shares the same Details list object.
    ''' </summary>
    Function ShallowCopy() As Inv_Recur_Invoice
        Return MemberwiseClone()
    End Function


    ''' <summary>
    ''' Called once an invoice has been issued from this template. It records the invoice number,
    ''' date and processing time, then moves next_date on by one interval.
    ''' </summary>
    Public Sub OnInvoice(ByVal ddx As MelreDorContext, ByVal inv As Inv_Invoice)
        last_invoiceno = inv.invoiceno
        last_invoice_date = inv.invoicedate
        last_processed = Date.Now
        ' Update next date
        If intervaltype = IntervalTypes.Monthly Then
            ' AddMonths rolls an overflowing month into the next year, so December plus 1 becomes
            ' January of the following year. A day past the end of the target month is clamped.
            next_date = next_date.Value.AddMonths(interval)
        ElseIf intervaltype = IntervalTypes.Weekly Then
            ' DateSerial carries an overflowing day into the following month. With an interval of
            ' 1, a next_date of 28 January gives day 35 of January, which becomes 4 February.
            next_date = DateSerial(next_date.Value.Year, next_date.Value.Month, next_date.Value.Day + (interval * 7))
        End If

        ' Issue Commission
        If commission_customerno IsNot Nothing AndAlso commission_glaccountno IsNot Nothing AndAlso commission_amount > 0 Then
            Dim desc As String = "Recurring Inv Commission"

            Dim gldr As New GL.Gldetail
            With gldr
                .gldate = inv.invoicedate
                .auditno = inv.auditno
                .accountno = commission_glaccountno
                .branchno = inv.branchno
                .description = desc
                .docrefno = inv.invoiceno
                .module_ = "INV"
                .dbcrno = commission_customerno
                .usereditno = ddx.ActiveUserNo
                .editdate = Date.Now
                .reference = $"RINV {recurinvoiceno}"
                .debit = commission_amount
            End With
            ddx.Save(gldr)

            Dim gl As New GL.Gldetail
            With gl
                .gldate = inv.invoicedate
                .auditno = inv.auditno
                .accountno = ddx.Config.GL_Debtor_Control
                .branchno = inv.branchno
                .description = desc
                .docrefno = inv.invoiceno
                .module_ = "INV"
                .dbcrno = commission_customerno
                .usereditno = ddx.ActiveUserNo
                .editdate = Date.Now
                .reference = $"RINV {recurinvoiceno}"
                .credit = commission_amount
            End With
            ddx.Save(gl)

            Dim cdb As New Customer.Dbdetail
            With cdb
                .description = desc
                .branchno = inv.branchno
                .dbdate = inv.invoicedate
                .auditno = inv.auditno
                .custno = commission_customerno
                .module_ = "INV"
                .docrefno = inv.invoiceno
                .usereditno = ddx.ActiveUserNo
                .empno = ddx.ActiveUserNo
                .editdate = Date.Now
                .reference = $"RINV {recurinvoiceno}"
                .credit = commission_amount
            End With
            ddx.Save(cdb)
        End If
    End Sub

    ''' <summary>
    ''' Escalation applies when it is switched on and escalation_date is on or before next_date, the
    ''' date of the invoice about to be issued. Each inclusive unit price rises by
    ''' escalation_percentage. With the default config it is floored, so 100 at 7.5% becomes 107.5
    ''' and then 107. escalation_date then moves forward one escalation interval, and the lines and
    ''' header are saved together between BeginSave and EndSave.
    ''' </summary>
    Public Sub AutoEscalate(ByVal ddx As MelreDorContext)
        If escalation_date Is Nothing Then Return
        If next_date Is Nothing Then Return

        ' Has past escalation date (next_date to be new invoice date) then increase
        If Not (is_auto_escalation And escalation_date <= next_date) Then Return

        Details.Load(Nothing, False)
        For Each dr In Details
            'theres no way to exterpolate unit price from line totals
            ' also this is currently an inclusive system
            dr.unitprice_inc += (dr.unitprice_inc * escalation_percentage / 100)
            If ddx.Config.getConfigBool("invoice.recurring.autoincrese.round_down", True) Then
                dr.unitprice_inc = Math.Floor(dr.unitprice_inc)
            Else
                dr.unitprice_inc = AppCore.Utils.SmartRound(dr.unitprice_inc, 2)
            End If
        Next
        escalation_date = escalation_date.Value.AddMonths(escalation_interval)
        ddx.BeginSave(False, False, Nothing, Nothing)

        Details.Save(ddx)
        ddx.Save(Me)
        ddx.EndSave(False)
    End Sub

    ''' <summary>
    ''' Perform price increase on recurring invoice
    ''' </summary>
    ''' <param name="perc">Percentage to increase by ie 7.1</param>
    ''' <param name="roundup">to round up or not</param>
    ''' <remarks>CanEdit to be checked in UI layer</remarks>
    Public Sub PriceIncrease(ByVal ddx As MelreDorContext, ByVal perc As Decimal,
                             ByVal roundup As Boolean)
        ' The increase itself is rounded to 2 decimals with Math.Round's default to-even rule. For
        ' example, 99.99 at 7.1% adds 7.10 to give 107.09, and with roundup set this becomes 108.
        ' Totals are recalculated before the save.
        Details.Load(Nothing, False)
        For Each dr In Details
            'theres no way to exterpolate unit price from line totals
            ' also this is currently an inclusive system
            dr.unitprice_inc += Math.Round(dr.unitprice_inc * perc / 100, 2)
            If roundup Then
                dr.unitprice_inc = Math.Ceiling(dr.unitprice_inc)
            End If
        Next
        Calc()
        ddx.BeginSave(False, False, Nothing, Nothing)
        Details.Save(ddx)
        ddx.Save(Me)
        ddx.EndSave(False)
    End Sub

    ''' <summary>
    ''' Commission as percentage UI conveniance
    ''' </summary>
    Public Property CommisionPercentageOfTotalExcl As Decimal
        Get
            ' A zero total gives 0 instead of dividing by zero. For example, a commission of 15 on
            ' 200 gives 7.5.
            If totalex = 0 Then Return 0
            Return CDec(Math.Round(CDbl(commission_amount / totalex) * 100, 2))
        End Get
        Set(value As Decimal)
            ' Setting 7.5 on a total of 200 stores a commission of 15.00. The setter depends on
            ' the current totalex, so Calc should run first.
            commission_amount = CDec(Math.Round(CDbl(totalex * value) / 100, 2))
        End Set
    End Property
    ''' <summary>
    ''' Commission as percentage UI conveniance
    ''' </summary>
    Public Property CommisionPercentageOfTotalIncl As Decimal
        Get
            If totalinc = 0 Then Return 0
            Return CDec(Math.Round(CDbl(commission_amount / totalinc) * 100, 2))
        End Get
        Set(value As Decimal)
            commission_amount = CDec(Math.Round(CDbl(totalinc * value) / 100, 2))
        End Set
    End Property

End Class

''' <summary>
''' Callers use RunDate or RunList. The events report progress before and after each template, and
''' the Running flag blocks overlapping runs.
''' </summary>
Public Class Invoice_Recurring_Runner
    Public Event RunProgress(perc As Integer, msg As String)
    Public Event RunProgressAfter(perc As Integer, msg As String)
    Public Event RunComplete(msg As String)
    Public Property Running As Boolean = False

    Public Sub _Build_Due_Query(ByVal qry As MelreDorQuery(Of Inv_Recur_Invoice), ByVal rundate As Date)
        ' The number of days between the run date and today widens both due windows in the query
        ' below.
        Dim fromdt As TimeSpan = rundate - Date.Today

        ' Monthly: add 25 days
        ' Weekly: add 7 days

        qry.AddCustomWhere(String.Format(
            "(coalesce(cast(NEXT_DATE as date)-CURRENT_DATE,-1) <= {0} AND intervaltype='M') OR " &
            "((coalesce(cast(NEXT_DATE as date)-CURRENT_DATE,-1) <= {1} AND intervaltype='W'))",
            25 + fromdt.TotalDays, (7 + fromdt.TotalDays) - 1))

        ' A template stays eligible while it has no end date or its end date falls after the run
        ' date.
        qry.AddWhere("END_DATE", ">", rundate).OrValue(Nothing)
        qry.AddWhere("next_date", "is not", Nothing)
    End Sub

    Public Sub ProcessOne(ByVal ddx As MelreDorContext)

    End Sub

    Public Sub RunList(ByVal ddx As MelreDorContext, ByVal lst As MelreDorBindingList(Of Inv_Recur_Invoice))

        ' Running stops a second run from starting while one is active. The Finally clears it
        ' again, also when the empty-list exception is thrown.
        If Running Then Throw New InvalidBizException("Already running!")
        Running = True
        Try
        ' Errors holds only the messages from the latest run.
        Errors.Clear()
        If lst.Count = 0 Then
            Throw New InvalidBizException("No recurring invoices due for processing!")
        End If

        Dim msg As String
        For Each ri In lst
            Dim orderer As Integer = lst.IndexOf(ri) + 1
            ' The division gives a Double, which is rounded when stored in an Integer, so item 1
            ' of 3 reports 33.
            Dim perc As Integer = orderer / lst.Count * 100
            msg = $"Processing {orderer} of {lst.Count}"
            RaiseEvent RunProgress(perc, msg)

            ' The query can still return a template whose next invoice would fall on or after its
            ' end date. Such templates are logged and skipped.
            If ri.end_date IsNot Nothing AndAlso ri.next_date IsNot Nothing AndAlso ri.next_date >= ri.end_date Then
                Errors.Add($"Rinvno:{ri.recurinvoiceno} After End Date")
                Continue For
            End If

            ' Escalation runs before the invoice is built so that the new prices appear on it.
            ri.AutoEscalate(ddx)

            Dim inv As New Inv_Invoice
            inv.InitFromRecurringInvoice(ddx, ri)
            Try
                ' Only InvalidException is caught and logged. Any other exception ends the run,
                ' though the Finally block still clears Running.
                inv.Process(Nothing, False)
            Catch iex As AppCore.Exceptions.InvalidException
                Dim emsg As String = iex.Message.Replace(vbCrLf, " - ")
                emsg = $"Rinvno:{ri.recurinvoiceno} {emsg}"
                ' dont throw error
                Errors.Add(emsg)
            End Try

            msg = $"Processed {orderer} of {lst.Count}"
            RaiseEvent RunProgressAfter(perc, msg)

        Next
        msg = $"Complete Processed {lst.Count}"
        RaiseEvent RunComplete(msg)
        Finally
            Running = False
        End Try


    End Sub

    ''' <summary>
    ''' Builds and runs the due query for the given date, then processes every row it returns.
    ''' </summary>
    Public Sub RunDate(ByVal ddx As MelreDorContext, ByVal rundate As Date)
        Dim qry As New MelreDorQuery(Of Inv_Recur_Invoice)(ddx)
        _Build_Due_Query(qry, rundate)
        qry.Run()
        RunList(ddx, qry.List)
    End Sub

    Public Errors As New List(Of String)

End Class

''' <summary>
''' Backfills last_invoice_date and last_invoiceno on templates that were processed but never
''' recorded them, using the invoices linked by RECURINVOICENO. The maximum date and the maximum
''' number are each taken separately.
''' </summary>
Public Class Inv_Recur_InvoiceMaintenance
    Inherits MaintenanceBase

    Public Overrides Sub Run(ddx As MelreDorContext)

        ddx.runSQL(<sql>update INV_RECUR_INVOICE SET 
last_invoice_date = (select max(INVOICEDATE) FROM inv_invoice WHERE inv_invoice.RECURINVOICENO = INV_RECUR_INVOICE.RECURINVOICENO),
last_invoiceno = (select max(INVOICENO) FROM inv_invoice WHERE inv_invoice.RECURINVOICENO = INV_RECUR_INVOICE.RECURINVOICENO)   
where LAST_PROCESSED is not null AND last_invoice_date is null</sql>.Value)

    End Sub
End Class


End Namespace
