' Counts this calendar month's new leads and new customers for the Sales Leads panel. Leads are
' accounts opened this month, while customers are accounts whose first INV entry falls this month.
' The month is taken from Date.Today, not from the shared dashboard period.
Imports AppCore
Namespace Dashboard
Public Class SalesLead
    Implements IDashboardElement

    Public Property NewLeads As Integer
    Public Property NewCustomers As Integer
    Public ReadOnly Property LeadConv As Decimal
        Get
            If Me.NewCustomers = 0 Then Return 0
            If Me.NewLeads = 0 Then Return 0
            ' The result is truncated, not rounded, so 3 customers from 8 leads gives 37.5, shown
            ' as 37.
            Dim c As Decimal = (Me.NewCustomers / Me.NewLeads) * 100
            c = Math.Truncate(c)
            Return c
        End Get
    End Property
    Public Sub Init(ddx As MelreDorContext, dshared As DashboardShared) Implements IDashboardElement.Init

        'new leads
        Dim fromdate As Date = Utils.DateFirstDayOfMonth(Date.Today)
        Dim todate As Date = Utils.DateLastDayOfMonth(Date.Today)

        Dim thismonth = New With {.from = fromdate, .[to] = todate}
        NewLeads = ddx.getSQLvalueInt("select count(*) from DBMASTER where DATEACCOPEN between @from and @to", thismonth)


        'new customers
        Dim sqlx = <sql>
                                    select count(*)
from DBMASTER
left join (SELECT  Min(dbdate) as firstinvoicedate,custno FROM DBDETAIL where module = 'INV' group by custno) finv ON dbmaster.custno = finv.custno 
where finv.firstinvoicedate between @from and @to
                                </sql>
        ' The WHERE filter on finv.firstinvoicedate drops accounts that have no INV rows, so the
        ' left join acts as an inner join.
        Dim m As String = sqlx.Value
        NewCustomers = ddx.getSQLvalueInt(m, thismonth)

    End Sub

    Public ReadOnly Property Name As String Implements IDashboardElement.Name
        Get
            Return "Sales Leads"
        End Get
    End Property
End Class
End Namespace
