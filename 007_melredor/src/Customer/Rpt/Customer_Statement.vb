' Builds the data for one customer's statement over a date range, all inside the constructor, by
' running a series of queries against the supplied context and storing each result in a property.
' Current transactions and open-item payments cover fromdate to todate, unallocated debits run up
' to todate, and the transaction history covers roughly the customer's latest 200 detail rows. The
' history's running balance starts from the sum of everything dated before that window. Two age
' analyses are taken: one gives the amount due and the amount left to allocate, and one ending the
' day before fromdate gives the opening balance.
Imports melredor.Queries
Imports AppCore.Utils

Namespace Customer.Rpt
    Public Class Customer_Statement

        Property Customer As Dbmaster
        Property Unallocated As MelreDorBindingList(Of customer_statement_detail)
        Property Payments As MelreDorBindingList(Of customer_statement_detail)
        Property CurrentTransactions As MelreDorBindingList(Of customer_statement_detail)
        Property TransactionHistory As MelreDorBindingList(Of Customer_Statement_Transaction)

        Property TransactionHistoryOpeningBalance As Decimal = 0
        Property AgeAnalysis As customer_age_analysis
        Property OpeningBalance As Decimal = 0
        Property BillingAddresAsLine As String = ""
        Property BillingAddres As String = ""
        Property AmountLeftToAllocate As Decimal = 0
        Property ASOF As Date

        Property Message As String
        Property DueAndPayable As Decimal = 0
        Sub New(ddx As MelreDorContext, customer As Dbmaster, fromdate As Date, todate As Date, Optional openitem As Boolean? = Nothing)

            Me.Customer = customer
            Me.ASOF = todate
            ' A customer without a billing address gets empty strings, so the report never has to
            ' handle Nothing for either address form.
            If customer.BillingAddress Is Nothing Then
                Me.BillingAddres = ""
                Me.BillingAddresAsLine = ""
            Else
                Me.BillingAddres = customer.BillingAddress.asString()
                Me.BillingAddresAsLine = customer.BillingAddress.asStringLine()
            End If
            Me.Message = ddx.Config.getConfigStr("customer.statement.message", True)
            ' Collapses any run of four consecutive line breaks in the configured message into a
            ' single one.
            Me.Message = Me.Message.Replace(vbCrLf & vbCrLf & vbCrLf & vbCrLf, vbCrLf)

            customer.loadPaymentterms(False, False)

            Dim qrydet As New customer_statement_detail_qry(ddx)
            qrydet.AddWhere("custno", customer.custno)
            qrydet.AddWhereBetweenDates("dbdate", fromdate, todate)
            qrydet.Run()
            Me.CurrentTransactions = qrydet.List

            'TRANSACTION HISTORY
            Dim datum = ddx.getSQLvalueDate("select min(dbdate) from (select dbdate from dbdetail where custno = @custno order by dbdate desc rows 200)", New With {customer.custno})

            ' datum is the earliest date among the customer's 200 most recent detail rows, so the
            ' history window spans those rows through todate.
            Dim history As New MelreDorQuery(Of Customer_Statement_Transaction)(ddx)
            history.AddWhere("custno", customer.custno)
            history.AddWhereBetweenDates("dbdate", datum, todate)
            history.AddOrderBy("dbdate asc")
            history.Run()


            Me.TransactionHistory = history.List

            ' The running balance is only filled when the customer has detail rows. It starts at
            ' the sum of debit minus credit before datum and adds each row's netdc in the date
            ' order set above, e.g. opening 100 with netdc 50 then -30 gives 150 then 120.
            If datum IsNot Nothing Then
                Me.TransactionHistoryOpeningBalance = coalesceDecimal(ddx.getSQLvalueDecimal("select sum(debit-credit) from dbdetail where custno = @custno and dbdate < @datum", New With {customer.custno, .datum = datum.Value}), 0)
                Dim curbal As Decimal = TransactionHistoryOpeningBalance
                For Each row In TransactionHistory
                    curbal += row.netdc
                    row.RunningBalance = curbal
                Next
            End If

            'AGEANALYSIS
            Dim cnt As Integer?
            ' A config switch decides whether ageing is measured as of today or as of the
            ' statement's end date.
            If ddx.Config.getConfigBool("customer.statement.ageanalysis.use_current_date", True) Then
                AgeAnalysis = DbMasterExtended.AgeAnalysis(ddx, customer.custno, Date.Today, cnt, True)
            Else
                AgeAnalysis = DbMasterExtended.AgeAnalysis(ddx, customer.custno, todate, cnt, True)
            End If

            ' to_allocate is negated before it is shown.
            Me.AmountLeftToAllocate = AgeAnalysis.to_allocate * -1


            ' The day before fromdate, e.g. a fromdate on the 1st gives the previous month's last
            ' day, so the opening balance covers everything before the period.
            Dim yesterday_asof = fromdate - New TimeSpan(1, 0, 0, 0)

            Dim bf = DbMasterExtended.AgeAnalysis(ddx, customer.custno, yesterday_asof, cnt, False)

            'print bf in statement
            Me.OpeningBalance = bf.b_total

            Me.DueAndPayable = AgeAnalysis.due

            'UNALLOCATED
            Dim qrytoallocate As New Queries.customer_statement_detail_qry(ddx)
            qrytoallocate.AddWhere("custno", customer.custno)
            ' Picks debit-side rows whose allocations have not yet covered the debit, with no
            ' lower date bound.
            qrytoallocate.AddCustomWhere("DEBIT > CREDIT  AND ALLOCATIONS < DEBIT")
            qrytoallocate.AddWhere("dbdate", "<=", todate)
            qrytoallocate.Run()
            Me.Unallocated = qrytoallocate.List

            'PAYMENTS
            If openitem Is Nothing Then openitem = customer.openitem
            ' A Nothing argument falls back to the customer's own open-item flag. When neither
            ' asks for open item, Payments stays Nothing.
            If openitem Then
                Dim qry As New Queries.customer_statement_detail_qry(ddx)
                qry.AddWhere("custno", customer.custno)
                qry.AddCustomWhere("CREDIT > DEBIT")
                qry.AddWhereBetweenDates("dbdate", fromdate, todate)
                qry.Run()
                Me.Payments = qry.List
            End If

        End Sub



    End Class
End Namespace
