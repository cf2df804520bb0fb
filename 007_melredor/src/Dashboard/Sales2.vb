' Builds the Sales dashboard panel from the shared income statements and from SQL sums over the
' current month's invoices and credit notes. The six-month series comes from the twelve-period
' income statement, and its last two points give the current and previous month totals. Credit
' notes are summed separately for types A and C, then subtracted from the on-account and cash
' invoice totals of the same type. Their sum gives net sales, which feeds both the new-sales
' figure and the credit note percentage. Init must run before any property is read, because the
' properties hold nothing until then.
Namespace Dashboard
Public Class Sales2
    Implements IDashboardElement

    Public ReadOnly Property Name As String Implements IDashboardElement.Name
        Get
            Return "Sales"
        End Get
    End Property

    Public Property CurrentMonthSales As Decimal
    Public Property PrevMonthSales As Decimal
    Public Property PrevMonthSalesSameDay As Decimal
    Public Property ChangePerc As Decimal
    Public Property ChangePercSameDay As Decimal

    Public Property SalesLast6Months As List(Of KeyValue)

    Public Property CashSales As Decimal
    Public Property OnAccountSales As Decimal
    Public Property RecurringSales As Decimal
    Public Property NewSales As Decimal

    Public Property CreditNoteTotal As Decimal
    Public Property CreditNotePercentage As Decimal

    Public Property OnAccountSales_CreditLimit As Decimal
    Public Property OnAccountSales_NoCreditLimit As Decimal

    Public Sub Init(ddx As MelreDorContext, dshared As DashboardShared) Implements IDashboardElement.Init

        'SALES LAST 6 MONTHS

        Dim salesl6m As New List(Of KeyValue)
        ' Data(0) through Data(5) are paired with Header_1 through Header_6, and the Reverse below
        ' puts Data(0) last, so the series reads oldest to newest.
        salesl6m.Add(New KeyValue(dshared.IncomeStatement12.Sales.Header_1, dshared.IncomeStatement12.Data(0).AllSalesTotal))
        salesl6m.Add(New KeyValue(dshared.IncomeStatement12.Sales.Header_2, dshared.IncomeStatement12.Data(1).AllSalesTotal))
        salesl6m.Add(New KeyValue(dshared.IncomeStatement12.Sales.Header_3, dshared.IncomeStatement12.Data(2).AllSalesTotal))
        salesl6m.Add(New KeyValue(dshared.IncomeStatement12.Sales.Header_4, dshared.IncomeStatement12.Data(3).AllSalesTotal))
        salesl6m.Add(New KeyValue(dshared.IncomeStatement12.Sales.Header_5, dshared.IncomeStatement12.Data(4).AllSalesTotal))
        salesl6m.Add(New KeyValue(dshared.IncomeStatement12.Sales.Header_6, dshared.IncomeStatement12.Data(5).AllSalesTotal))
        salesl6m.Reverse()
        SalesLast6Months = salesl6m


        ' After the reverse, the last entry is Data(0) and the one before it is Data(1), so these
        ' read the two most recent periods.
        Me.CurrentMonthSales = salesl6m(salesl6m.Count - 1).Value
        Me.PrevMonthSales = salesl6m(salesl6m.Count - 2).Value
        ' A zero previous month would divide by zero, so growth is pinned to 100 unless both
        ' months are zero; otherwise, for example, 200 then 250 gives (50 / 200) * 100 = 25.00.
        If Me.PrevMonthSales = 0 Then
            If Me.CurrentMonthSales = 0 Then
                ChangePerc = 0
            Else
                ChangePerc = 100
            End If
        Else
            ChangePerc = Math.Round(((Me.CurrentMonthSales - Me.PrevMonthSales) / Me.PrevMonthSales) * 100, 2)
        End If

        ' Compares the current month with the previous month cut at the same day, using the same
        ' zero guard and rounding as the full-month change.
        PrevMonthSalesSameDay = dshared.IncomeStatementLastMonthSameDay.AllSalesTotal
        If Me.PrevMonthSalesSameDay = 0 Then
            If Me.CurrentMonthSales = 0 Then
                ChangePercSameDay = 0
            Else
                ChangePercSameDay = 100
            End If
        Else
            ChangePercSameDay = Math.Round(((Me.CurrentMonthSales - Me.PrevMonthSalesSameDay) / Me.PrevMonthSalesSameDay) * 100, 2)
        End If

        'CREDIT NOTE 

        Dim creditnotea As Decimal = ddx.getSQLvalue("select sum(TOTALEX-DISCOUNT_AMOUNT) FROM INV_CREDITNOTE where CREDITNOTEDATE >= @fd AND CREDITNOTEDATE <= @td AND CREDITNOTETYPE=@type", New With {.type = "A", .fd = dshared.CurrentMonth.FromDate, .td = dshared.CurrentMonth.ToDate})
        ' Type A and type C credit notes are kept apart because each is later netted against
        ' invoices of the matching type.
        Dim creditnotec As Decimal = ddx.getSQLvalue("select sum(TOTALEX-DISCOUNT_AMOUNT) FROM INV_CREDITNOTE where CREDITNOTEDATE >= @fd AND CREDITNOTEDATE <= @td AND CREDITNOTETYPE=@type", New With {.type = "C", .fd = dshared.CurrentMonth.FromDate, .td = dshared.CurrentMonth.ToDate})
        Me.CreditNoteTotal = creditnotea + creditnotec

        'ONACCOUNT SALES
        Dim onaccountsales As Decimal = ddx.getSQLvalue("select sum(INV_INVOICE.TOTALEX - INV_INVOICE.discount_amount) as turnover from inv_invoice where invoicetype=@type AND invoicedate >= @fd AND invoicedate <= @td", New With {.type = "A", .fd = dshared.CurrentMonth.FromDate, .td = dshared.CurrentMonth.ToDate})

        Dim cashsales As Decimal = ddx.getSQLvalue("select sum(INV_INVOICE.TOTALEX - INV_INVOICE.discount_amount) as turnover from inv_invoice where invoicetype=@type AND invoicedate >= @fd AND invoicedate <= @td", New With {.type = "C", .fd = dshared.CurrentMonth.FromDate, .td = dshared.CurrentMonth.ToDate})
        ' Net on-account and cash sales each subtract only their own credit note type, so gs below
        ' equals gross invoices minus all credit notes.
        Me.OnAccountSales = onaccountsales - creditnotea
        Me.CashSales = cashsales - creditnotec

        'ONACCOUNT SALES BY CREDIT LIMIT

        OnAccountSales_CreditLimit = ddx.getSQLvalue("select sum(INV_INVOICE.TOTALEX - INV_INVOICE.discount_amount) as turnover from inv_invoice inner join DBMASTER on (inv_invoice.CUSTNO = DBMASTER.CUSTNO) where DBMASTER.CREDITLIMIT > 0 AND invoicetype=@type AND invoicedate >= @fd AND invoicedate <= @td", New With {.type = "A", .fd = dshared.CurrentMonth.FromDate, .td = dshared.CurrentMonth.ToDate})

        ' Both credit-limit splits sum gross on-account invoices with no credit notes taken off,
        ' so together they need not equal OnAccountSales.
        OnAccountSales_NoCreditLimit = ddx.getSQLvalue("select sum(INV_INVOICE.TOTALEX - INV_INVOICE.discount_amount) as turnover from inv_invoice inner join DBMASTER on (inv_invoice.CUSTNO = DBMASTER.CUSTNO) where DBMASTER.CREDITLIMIT <= 0 AND invoicetype=@type AND invoicedate >= @fd AND invoicedate <= @td", New With {.type = "A", .fd = dshared.CurrentMonth.FromDate, .td = dshared.CurrentMonth.ToDate})

        ' NewSales is gs minus RecurringSales, and the recurring sum covers invoices of every type
        ' with no credit notes subtracted.
        Dim gs As Decimal = Me.OnAccountSales + Me.CashSales

        'RECURRING SALES
        RecurringSales = ddx.getSQLvalue("select sum(INV_INVOICE.TOTALEX - INV_INVOICE.discount_amount) as turnover from inv_invoice where RECURINVOICENO is not null AND invoicedate >= @fd AND invoicedate <= @td", New With {.fd = dshared.CurrentMonth.FromDate, .td = dshared.CurrentMonth.ToDate})

        'NEW SALES
        NewSales = gs - RecurringSales

        ' Adding the credit notes back rebuilds gross sales as the denominator; for example, gs
        ' 900 and credit notes 100 give 100 / 1000 * 100 = 10 percent.
        If gs + CreditNoteTotal = 0 Then
            CreditNotePercentage = 0
        Else
            CreditNotePercentage = (CreditNoteTotal / (gs + CreditNoteTotal)) * 100
        End If

    End Sub


End Class

End Namespace
