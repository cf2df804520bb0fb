' Holds one customer row of a debtor age analysis taken as of a single date: open debit per
' customer is summed into calendar-month buckets and two short day buckets, credit still to
' allocate is netted off in the total, and reference data such as staff codes, statuses, payment
' terms, branch, latest conversation and latest ledger dates comes along with it. Every value is
' decided by the SQL in __SQL_Select_All, whose one parameter is @asofp. _FromSQLReader,
' _FromDictionary and _ToDictionary move values between the private fields and a data reader or a
' name-keyed dictionary. Each public setter calls PropertyHasChanged only when the value really
' changes. _Fields lists the same 40 names with their types, and the SELECT aliases, the three
' loaders and that map must all be changed together when a column is added or renamed.
Namespace Queries

    ''' <summary>
    ''' The class passes its own type to DDBaseGeneric as the type argument, and the members marked
    ''' Overrides below supply the table, key, SQL and loading behaviour for this query-only row.
    ''' </summary>
    Public Class customer_age_analysis_calendar_month
        Inherits DDBaseGeneric(Of customer_age_analysis_calendar_month)

        ''' <summary>
        ''' custno is nullable although the query reads it from DBMASTER, the table every row starts
        ''' from. The loaders leave it empty only when that column itself is NULL.
        ''' </summary>
        Private _custno As Integer?
        Private _dbcode As String
        Private _customer_name As String
        Private _is_cash_client As Boolean
        Private _is_workshop_client As Boolean
        ''' <summary>
        ''' _rep_empcode and _clerk_empcode come from two separate joins of EMPLOYEES, emp_rep and
        ''' emp_clerk, so swapping the aliases in the SELECT would swap the two codes without any
        ''' error.
        ''' </summary>
        Private _rep_empcode As String
        Private _clerk_empcode As String
        Private _is_active As Boolean
        Private _asof As Date
        Private _b_0 As Decimal
        Private _b_7 As Decimal
        Private _b_14 As Decimal
        Private _b_30 As Decimal
        Private _b_60 As Decimal
        Private _b_90 As Decimal
        Private _b_120 As Decimal
        Private _b_150 As Decimal
        Private _b_180 As Decimal
        ''' <summary>
        ''' _b_total already has _to_allocate taken off in SQL. Nothing in this class recomputes it
        ''' from the buckets, so setting a bucket leaves the total as it was.
        ''' </summary>
        Private _b_total As Decimal
        Private _to_allocate As Decimal
        Private _paidby_custno As Integer?
        Private _paidby_dbcode As String
        Private _status1no As Integer?
        Private _status1description As String
        Private _status2no As Integer?
        Private _status2description As String
        Private _terms_description As String
        ''' <summary>
        ''' _terms_days is Decimal and is read with GetDecimal, so the coalesced PAIDWITHINDAYS
        ''' column must reach the reader as a type that getter accepts.
        ''' </summary>
        Private _terms_days As Decimal
        Private _is_suspended As Boolean
        Private _branchno As Integer?
        Private _branch_name As String
        Private _has_dtorder As Boolean
        Private _leader As Boolean
        Private _nameregistered As String
        Private _conversationdate As Date?
        Private _conversation_note As String
        Private _creditlimit As Decimal
        ''' <summary>
        ''' Each of the three _last_ fields comes from its own CTE, which groups DBDETAIL by custno
        ''' apart from the bucket subquery. A customer with no matching rows gets an empty value
        ''' through the left join.
        ''' </summary>
        Private _last_invoice_date As Date?
        Private _last_payment_date As Date?
        Private _last_activity_date As Date?

        ''' <summary>
        ''' Returns a fixed string. Editing either SQL text below leaves it unchanged.
        ''' </summary>
        <Runtime.Serialization.IgnoreDataMember()> _
        Public ReadOnly Property __qhash As String
            Get
                Return "c426468cbb7e78f6978c90b1264452f52e5432d7"
            End Get
        End Property

        ''' <summary>
        ''' There is no backing table, because every row comes from __SQL_Select_All.
        ''' </summary>
        <Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides ReadOnly Property __table As String
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' There is no primary key. The getter returns Nothing, and the setter discards whatever it
        ''' is given.
        ''' </summary>
        <Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides Property __primarykey As Object
            Get
                Return Nothing
            End Get
            Set(value As Object)

            End Set
        End Property

        ''' <summary>
        ''' There is no key column, for the same reason as __primarykey.
        ''' </summary>
        <Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                ' Here the absence of a key is an empty string, while __table and __primarykey
                ' report it as Nothing.
                Return ""
            End Get
        End Property

        ''' <summary>
        ''' Nullable setters treat Nothing over Nothing as no change. Any value over Nothing, or a
        ''' different value, calls PropertyHasChanged once, and assigning the current value calls
        ''' nothing.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property custno As Integer?
            Get
                ' custno is the key that the DBDETAIL subquery, the three CTEs and the
                ' conversation lookup join on, so it identifies the row even though __primarykey
                ' does not expose it.
                Return _custno
            End Get
            Set(value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _custno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_custno) Then
                    changed = True
                End If
                If changed Then
                    ' The field is written before PropertyHasChanged is called, so anything that
                    ' call triggers already reads the new custno.
                    _custno = value
                    PropertyHasChanged("custno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' String setters compare with String.Equals, which is ordinal and case-sensitive. A change
        ''' of case counts as a change, and so does an empty string replacing Nothing, or Nothing
        ''' replacing an empty string.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property dbcode As String
            Get
                ' This is the DBCODE of the customer itself. paidby_dbcode is the DBCODE of the
                ' paying customer and comes from the self-join.
                Return _dbcode
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _dbcode IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_dbcode) Then
                    changed = True
                End If
                If changed Then
                    _dbcode = value
                    PropertyHasChanged("dbcode")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Comes from dbmaster.name without a coalesce, so a NULL name stays Nothing instead of
        ''' becoming an empty string.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property customer_name As String
            Get
                Return _customer_name
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _customer_name IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_customer_name) Then
                    changed = True
                End If
                If changed Then
                    _customer_name = value
                    PropertyHasChanged("customer_name")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Mapped from CASHCLIENT. The query does not filter on it, so cash and account customers
        ''' appear side by side and are aged the same way.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property is_cash_client As Boolean
            Get
                Return _is_cash_client
            End Get
            Set(value As Boolean)
                Dim changed As Boolean = False
                ' A Boolean has no empty state, so a plain inequality covers every case, and
                ' assigning True over True calls nothing.
                If _is_cash_client <> value Then
                    changed = True
                End If
                If changed Then
                    _is_cash_client = value
                    PropertyHasChanged("is_cash_client")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Mapped from WORKSHOPCLIENT. Like is_cash_client it only describes the customer, and no
        ''' bucket or total depends on it.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property is_workshop_client As Boolean
            Get
                Return _is_workshop_client
            End Get
            Set(value As Boolean)
                Dim changed As Boolean = False
                If _is_workshop_client <> value Then
                    changed = True
                End If
                If changed Then
                    _is_workshop_client = value
                    PropertyHasChanged("is_workshop_client")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The EMPCODE of the employee in REP_EMPNO. It is empty when no employee matches.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property rep_empcode As String
            Get
                Return _rep_empcode
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _rep_empcode IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_rep_empcode) Then
                    changed = True
                End If
                If changed Then
                    _rep_empcode = value
                    PropertyHasChanged("rep_empcode")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The EMPCODE of the employee in CLERKNO_EMPNO. It is empty when no employee matches.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property clerk_empcode As String
            Get
                Return _clerk_empcode
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _clerk_empcode IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_clerk_empcode) Then
                    changed = True
                End If
                If changed Then
                    _clerk_empcode = value
                    PropertyHasChanged("clerk_empcode")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Read from AKTIEF. Inactive customers are still returned by the query.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property is_active As Boolean
            Get
                Return _is_active
            End Get
            Set(value As Boolean)
                Dim changed As Boolean = False
                If _is_active <> value Then
                    changed = True
                End If
                If changed Then
                    _is_active = value
                    PropertyHasChanged("is_active")
                End If
            End Set
        End Property

        <Runtime.Serialization.DataMember()> _
        Public Overridable Property asof As Date
            Get
                Return _asof
            End Get
            Set(value As Date)
                Dim changed As Boolean = False
                ' Date comparison goes by ticks and ignores DateTimeKind, so a value that differs
                ' only in Kind counts as unchanged and the old Kind is kept.
                If _asof <> value Then
                    changed = True
                End If
                If changed Then
                    _asof = value
                    PropertyHasChanged("asof")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Decimal equality ignores scale, so setting 1.00 over 1.0 counts as no change and keeps
        ''' the stored 1.0. The same holds for every Decimal property here.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property b_0 As Decimal
            Get
                ' Open debit from rows in the same calendar month as @asofp. For example, with
                ' @asofp on the 20th, rows from the 1st to the 20th land here, but a row from the
                ' last day of the previous month lands in b_30 although it is only about three
                ' weeks old.
                Return _b_0
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _b_0 <> value Then
                    changed = True
                End If
                If changed Then
                    _b_0 = value
                    PropertyHasChanged("b_0")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Open debit aged 0 to 7 days. It is already counted inside b_0 or b_30, so it must not be
        ''' added to the month buckets.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property b_7 As Decimal
            Get
                ' A datediff(day) of 0 counts, so a row dated on the @asofp day itself is in b_7,
                ' and the window covers eight day values, 0 through 7. Rows after @asofp are
                ' excluded by the WHERE clause, so negative ages never reach this test.
                Return _b_7
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _b_7 <> value Then
                    changed = True
                End If
                If changed Then
                    _b_7 = value
                    PropertyHasChanged("b_7")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Open debit aged 8 to 14 days. It overlaps the month buckets in the same way b_7 does.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property b_14 As Decimal
            Get
                ' For example, a row 10 days before @asofp goes to b_14 and, by month, to b_0 or
                ' b_30. A row 7 days back goes to b_7 instead, and a row 15 days back goes to
                ' neither short bucket.
                Return _b_14
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _b_14 <> value Then
                    changed = True
                End If
                If changed Then
                    _b_14 = value
                    PropertyHasChanged("b_14")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Open debit from the calendar month before asof. b_60, b_90, b_120 and b_150 step back
        ''' one month each.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property b_30 As Decimal
            Get
                ' datediff(month) counts month boundaries crossed, not 30-day spans. A row from
                ' the last day of the previous month is one day old and counts here. A row from
                ' the first day of that month, with @asofp late in the current month, is nearly
                ' two months old and counts here too.
                Return _b_30
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _b_30 <> value Then
                    changed = True
                End If
                If changed Then
                    _b_30 = value
                    PropertyHasChanged("b_30")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Like every bucket, the per-row amount is DEBIT - allocations with no lower bound, so a
        ''' row whose allocations exceed its DEBIT lowers this month's sum.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property b_60 As Decimal
            Get
                Return _b_60
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _b_60 <> value Then
                    changed = True
                End If
                If changed Then
                    _b_60 = value
                    PropertyHasChanged("b_60")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Ageing is by calendar month only, so a row three month boundaries back lands here
        ''' whatever its day of the month.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property b_90 As Decimal
            Get
                Return _b_90
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _b_90 <> value Then
                    changed = True
                End If
                If changed Then
                    _b_90 = value
                    PropertyHasChanged("b_90")
                End If
            End Set
        End Property

        <Runtime.Serialization.DataMember()> _
        Public Overridable Property b_120 As Decimal
            Get
                Return _b_120
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _b_120 <> value Then
                    changed = True
                End If
                If changed Then
                    _b_120 = value
                    PropertyHasChanged("b_120")
                End If
            End Set
        End Property

        ''' <summary>
        ''' This is the last bounded bucket. A row at datediff(month) 6 moves on to b_180.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property b_150 As Decimal
            Get
                Return _b_150
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _b_150 <> value Then
                    changed = True
                End If
                If changed Then
                    _b_150 = value
                    PropertyHasChanged("b_150")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Open debit dated six or more calendar months before asof. This is the only open-ended
        ''' bucket.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property b_180 As Decimal
            Get
                ' For example, with @asofp in month M, rows from month M-6 and every earlier month
                ' add up here, so old unsettled rows keep accumulating in this one value.
                Return _b_180
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _b_180 <> value Then
                    changed = True
                End If
                If changed Then
                    _b_180 = value
                    PropertyHasChanged("b_180")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The sum of b_0 through b_180 minus to_allocate. It is therefore not the plain sum of the
        ''' buckets.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property b_total As Decimal
            Get
                ' Only the seven month buckets are summed, because b_7 and b_14 repeat amounts
                ' already in them. For example, b_0 = 100 with b_7 = 40 inside it, b_30 = 50 and
                ' to_allocate = 30 gives b_total = 100 + 50 - 30 = 120.
                Return _b_total
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _b_total <> value Then
                    changed = True
                End If
                If changed Then
                    _b_total = value
                    PropertyHasChanged("b_total")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The total of credit - allocations over ledger rows dated on or before asof. It is
        ''' subtracted once in b_total.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property to_allocate As Decimal
            Get
                ' Sums credit - allocations over every row up to @asofp, with no filter on the row
                ' type. For example, a row with credit 200 and allocations 150 adds 50. The
                ' coalesce makes a customer without such rows read 0.
                Return _to_allocate
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _to_allocate <> value Then
                    changed = True
                End If
                If changed Then
                    _to_allocate = value
                    PropertyHasChanged("to_allocate")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Comes from DBMASTER joined to itself on PAIDBYNO. It is empty when PAIDBYNO matches no
        ''' customer, and when it is set it can differ from custno.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property paidby_custno As Integer?
            Get
                Return _paidby_custno
            End Get
            Set(value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _paidby_custno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_paidby_custno) Then
                    changed = True
                End If
                If changed Then
                    _paidby_custno = value
                    PropertyHasChanged("paidby_custno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' This is the DBCODE of the paying customer, empty when paidby_custno is empty.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property paidby_dbcode As String
            Get
                Return _paidby_dbcode
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _paidby_dbcode IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_paidby_dbcode) Then
                    changed = True
                End If
                If changed Then
                    _paidby_dbcode = value
                    PropertyHasChanged("paidby_dbcode")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Empty when STATUSNO1 matches no DBSTATUS1 row. The description then is empty too.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property status1no As Integer?
            Get
                Return _status1no
            End Get
            Set(value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _status1no.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_status1no) Then
                    changed = True
                End If
                If changed Then
                    _status1no = value
                    PropertyHasChanged("status1no")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Taken from the DBSTATUS1 row matched on STATUSNO1, so a NULL DESCRIPTION in that row
        ''' also gives Nothing while status1no is set.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property status1description As String
            Get
                Return _status1description
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _status1description IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_status1description) Then
                    changed = True
                End If
                If changed Then
                    _status1description = value
                    PropertyHasChanged("status1description")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same as status1no, but from STATUSNO2 and DBSTATUS2.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property status2no As Integer?
            Get
                Return _status2no
            End Get
            Set(value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _status2no.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_status2no) Then
                    changed = True
                End If
                If changed Then
                    _status2no = value
                    PropertyHasChanged("status2no")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Mirrors status1description, using the DBSTATUS2 row matched on STATUSNO2.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property status2description As String
            Get
                Return _status2description
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _status2description IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_status2description) Then
                    changed = True
                End If
                If changed Then
                    _status2description = value
                    PropertyHasChanged("status2description")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Empty when the customer has no matching DBPAYMENTTERMS row. terms_days is then 0, not
        ''' empty.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property terms_description As String
            Get
                Return _terms_description
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _terms_description IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_terms_description) Then
                    changed = True
                End If
                If changed Then
                    _terms_description = value
                    PropertyHasChanged("terms_description")
                End If
            End Set
        End Property

        ''' <summary>
        ''' PAIDWITHINDAYS, coalesced to 0 in SQL, so 0 can mean either no terms or zero days.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property terms_days As Decimal
            Get
                Return _terms_days
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _terms_days <> value Then
                    changed = True
                End If
                If changed Then
                    _terms_days = value
                    PropertyHasChanged("terms_days")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Read from DBMASTER.IS_SUSPENDED without an alias. The query neither filters on it nor
        ''' ages suspended customers differently.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property is_suspended As Boolean
            Get
                Return _is_suspended
            End Get
            Set(value As Boolean)
                Dim changed As Boolean = False
                If _is_suspended <> value Then
                    changed = True
                End If
                If changed Then
                    _is_suspended = value
                    PropertyHasChanged("is_suspended")
                End If
            End Set
        End Property

        ''' <summary>
        ''' BRANCHNO as stored on the customer. branch_name is empty when no C_BRANCHES row matches,
        ''' even if branchno is set.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property branchno As Integer?
            Get
                Return _branchno
            End Get
            Set(value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _branchno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_branchno) Then
                    changed = True
                End If
                If changed Then
                    _branchno = value
                    PropertyHasChanged("branchno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Looked up from C_BRANCHES by the stored BRANCHNO, so changing branchno on an instance
        ''' does not refresh this name.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property branch_name As String
            Get
                Return _branch_name
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _branch_name IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_branch_name) Then
                    changed = True
                End If
                If changed Then
                    _branch_name = value
                    PropertyHasChanged("branch_name")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBMASTER.HAS_DTORDER is selected without an alias, so the reader column carries the
        ''' table's own column name.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property has_dtorder As Boolean
            Get
                Return _has_dtorder
            End Get
            Set(value As Boolean)
                Dim changed As Boolean = False
                If _has_dtorder <> value Then
                    changed = True
                End If
                If changed Then
                    _has_dtorder = value
                    PropertyHasChanged("has_dtorder")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBMASTER.LEADER as stored, and no other part of the query uses it.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property leader As Boolean
            Get
                Return _leader
            End Get
            Set(value As Boolean)
                Dim changed As Boolean = False
                If _leader <> value Then
                    changed = True
                End If
                If changed Then
                    _leader = value
                    PropertyHasChanged("leader")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DBMASTER.NAMEREGISTERED is a separate column from the name column behind customer_name,
        ''' so the two can differ.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property nameregistered As String
            Get
                Return _nameregistered
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _nameregistered IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_nameregistered) Then
                    changed = True
                End If
                If changed Then
                    _nameregistered = value
                    PropertyHasChanged("nameregistered")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Taken from the conversation with the highest CONVERSATIONSNO, so it may not be the
        ''' latest date.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property conversationdate As Date?
            Get
                Return _conversationdate
            End Get
            Set(value As Date?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _conversationdate.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_conversationdate) Then
                    changed = True
                End If
                If changed Then
                    _conversationdate = value
                    PropertyHasChanged("conversationdate")
                End If
            End Set
        End Property

        ''' <summary>
        ''' NOTA of the same conversation row as conversationdate. Both are empty for a customer
        ''' with no conversations.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property conversation_note As String
            Get
                Return _conversation_note
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _conversation_note IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_conversation_note) Then
                    changed = True
                End If
                If changed Then
                    _conversation_note = value
                    PropertyHasChanged("conversation_note")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Not coalesced in SQL. A NULL limit loads as 0, the same as a real zero limit.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property creditlimit As Decimal
            Get
                ' The query returns it unchanged and does not compare it with b_total or any
                ' bucket.
                Return _creditlimit
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _creditlimit <> value Then
                    changed = True
                End If
                If changed Then
                    _creditlimit = value
                    PropertyHasChanged("creditlimit")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The latest DBDATE of any MODULE 'INV' ledger row, ignoring asof.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property last_invoice_date As Date?
            Get
                ' The CTE has no date filter, so an invoice dated after @asofp sets this date
                ' while its amount is left out of every bucket.
                Return _last_invoice_date
            End Get
            Set(value As Date?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _last_invoice_date.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_last_invoice_date) Then
                    changed = True
                End If
                If changed Then
                    _last_invoice_date = value
                    PropertyHasChanged("last_invoice_date")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The latest DBDATE of a row with credit &gt; 0 outside MODULE 'CRN', ignoring asof.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property last_payment_date As Date?
            Get
                ' Rows with a NULL MODULE are excluded too, because NULL <> 'CRN' is not true. A
                ' zero or negative credit never counts.
                Return _last_payment_date
            End Get
            Set(value As Date?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _last_payment_date.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_last_payment_date) Then
                    changed = True
                End If
                If changed Then
                    _last_payment_date = value
                    PropertyHasChanged("last_payment_date")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The latest DBDATE of any ledger row for the customer, ignoring asof. It is never earlier
        ''' than last_invoice_date or last_payment_date.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property last_activity_date As Date?
            Get
                ' Counts every DBDETAIL row with no test on amount or MODULE, including rows whose
                ' amounts are zero.
                Return _last_activity_date
            End Get
            Set(value As Date?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _last_activity_date.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_last_activity_date) Then
                    changed = True
                End If
                If changed Then
                    _last_activity_date = value
                    PropertyHasChanged("last_activity_date")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Name-to-type map of the 40 row columns, in the same order as _ToDictionary.
        ''' Dictionary.Add throws ArgumentException on a duplicate name, so each field may appear
        ''' only once.
        ''' </summary>
        Private Shared Function _Fields() As Generic.Dictionary(Of String, Type)
            ' The capacity of 40 matches the entries below.
            Dim retval = New Generic.Dictionary(Of String, Type)(40)
            ' Integer? is stored as the Nullable(Of Integer) type, so a reader of this map can
            ' tell the five nullable integer columns from the plain value types.
            retval.Add("custno", GetType(Integer?))
            retval.Add("dbcode", GetType(String))
            retval.Add("customer_name", GetType(String))
            retval.Add("is_cash_client", GetType(Boolean))
            retval.Add("is_workshop_client", GetType(Boolean))
            retval.Add("rep_empcode", GetType(String))
            retval.Add("clerk_empcode", GetType(String))
            retval.Add("is_active", GetType(Boolean))
            ' asof is typed Date, not Date?, so a user of this map cannot expect an empty asof
            ' value.
            retval.Add("asof", GetType(Date))
            retval.Add("b_0", GetType(Decimal))
            retval.Add("b_7", GetType(Decimal))
            retval.Add("b_14", GetType(Decimal))
            retval.Add("b_30", GetType(Decimal))
            retval.Add("b_60", GetType(Decimal))
            retval.Add("b_90", GetType(Decimal))
            retval.Add("b_120", GetType(Decimal))
            retval.Add("b_150", GetType(Decimal))
            retval.Add("b_180", GetType(Decimal))
            ' b_total is listed as a plain Decimal like the buckets, and the map gives no sign
            ' that it is net of to_allocate.
            retval.Add("b_total", GetType(Decimal))
            retval.Add("to_allocate", GetType(Decimal))
            retval.Add("paidby_custno", GetType(Integer?))
            retval.Add("paidby_dbcode", GetType(String))
            retval.Add("status1no", GetType(Integer?))
            retval.Add("status1description", GetType(String))
            retval.Add("status2no", GetType(Integer?))
            retval.Add("status2description", GetType(String))
            retval.Add("terms_description", GetType(String))
            retval.Add("terms_days", GetType(Decimal))
            retval.Add("is_suspended", GetType(Boolean))
            retval.Add("branchno", GetType(Integer?))
            retval.Add("branch_name", GetType(String))
            retval.Add("has_dtorder", GetType(Boolean))
            retval.Add("leader", GetType(Boolean))
            retval.Add("nameregistered", GetType(String))
            ' The four Date? entries are conversationdate and the three last_ dates. asof is the
            ' only non-nullable date.
            retval.Add("conversationdate", GetType(Date?))
            retval.Add("conversation_note", GetType(String))
            retval.Add("creditlimit", GetType(Decimal))
            retval.Add("last_invoice_date", GetType(Date?))
            retval.Add("last_payment_date", GetType(Date?))
            retval.Add("last_activity_date", GetType(Date?))
            ' A new dictionary is built on every call, so a caller can change the result without
            ' affecting later calls.
            Return retval
        End Function

        ''' <summary>
        ''' Loads fields from a dictionary of column values, using the same key names as
        ''' _ToDictionary. A missing key leaves its field as it was, and DBNull.Value maps to
        ''' Nothing. Key lookups follow the comparer that dict was built with.
        ''' </summary>
        Public Overrides Sub _FromDictionary(dict As Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            ' value is reused for every key. TryGetValue overwrites it on each call, so nothing
            ' carries over from one field to the next.
            Dim value As Object = Nothing
            ' Fields are written directly and the setters are bypassed, so loading neither
            ' compares with the current value nor calls PropertyHasChanged.
            If dict.TryGetValue("custno", value) Then
                If value Is DBNull.Value Then
                    _custno = Nothing
                Else
                    ' A plain Nothing, as _ToDictionary produces for an empty nullable, passes the
                    ' DBNull test and is assigned as Nothing, so the round trip still gives an
                    ' empty value.
                    _custno = value
                End If
            End If
            If dict.TryGetValue("dbcode", value) Then
                If value Is DBNull.Value Then
                    _dbcode = Nothing
                Else
                    ' The Object is converted at run time, so a non-string such as a boxed number
                    ' is stored as its string form and not rejected.
                    _dbcode = value
                End If
            End If
            If dict.TryGetValue("customer_name", value) Then
                If value Is DBNull.Value Then
                    _customer_name = Nothing
                Else
                    _customer_name = value
                End If
            End If
            If dict.TryGetValue("is_cash_client", value) Then
                If value Is DBNull.Value Then
                    ' DBNull here gives False, matching what the reader loader does.
                    _is_cash_client = False
                Else
                    ' A boxed number also converts, zero to False and any other value to True. A
                    ' string must parse as a Boolean, or the conversion throws and leaves the
                    ' fields above already loaded.
                    _is_cash_client = value
                End If
            End If
            If dict.TryGetValue("is_workshop_client", value) Then
                If value Is DBNull.Value Then
                    _is_workshop_client = False
                Else
                    _is_workshop_client = value
                End If
            End If
            If dict.TryGetValue("rep_empcode", value) Then
                If value Is DBNull.Value Then
                    _rep_empcode = Nothing
                Else
                    _rep_empcode = value
                End If
            End If
            If dict.TryGetValue("clerk_empcode", value) Then
                If value Is DBNull.Value Then
                    _clerk_empcode = Nothing
                Else
                    _clerk_empcode = value
                End If
            End If
            If dict.TryGetValue("is_active", value) Then
                If value Is DBNull.Value Then
                    _is_active = False
                Else
                    _is_active = value
                End If
            End If
            If dict.TryGetValue("asof", value) Then
                If value Is DBNull.Value Then
                    ' DBNull here gives Date.MinValue, because asof is not nullable.
                    _asof = Nothing
                Else
                    ' A string here is parsed as a date under the current culture, so the same
                    ' text can load differently under other regional settings.
                    _asof = value
                End If
            End If
            If dict.TryGetValue("b_0", value) Then
                If value Is DBNull.Value Then
                    ' DBNull here gives 0, so a missing amount and a zero amount end up the same.
                    _b_0 = Nothing
                Else
                    ' A plain Nothing, as opposed to DBNull.Value, also converts to 0 on this
                    ' path.
                    _b_0 = value
                End If
            End If
            If dict.TryGetValue("b_7", value) Then
                If value Is DBNull.Value Then
                    _b_7 = Nothing
                Else
                    _b_7 = value
                End If
            End If
            If dict.TryGetValue("b_14", value) Then
                If value Is DBNull.Value Then
                    _b_14 = Nothing
                Else
                    _b_14 = value
                End If
            End If
            If dict.TryGetValue("b_30", value) Then
                If value Is DBNull.Value Then
                    _b_30 = Nothing
                Else
                    _b_30 = value
                End If
            End If
            If dict.TryGetValue("b_60", value) Then
                If value Is DBNull.Value Then
                    _b_60 = Nothing
                Else
                    _b_60 = value
                End If
            End If
            If dict.TryGetValue("b_90", value) Then
                If value Is DBNull.Value Then
                    _b_90 = Nothing
                Else
                    _b_90 = value
                End If
            End If
            If dict.TryGetValue("b_120", value) Then
                If value Is DBNull.Value Then
                    _b_120 = Nothing
                Else
                    _b_120 = value
                End If
            End If
            If dict.TryGetValue("b_150", value) Then
                If value Is DBNull.Value Then
                    _b_150 = Nothing
                Else
                    _b_150 = value
                End If
            End If
            If dict.TryGetValue("b_180", value) Then
                If value Is DBNull.Value Then
                    _b_180 = Nothing
                Else
                    _b_180 = value
                End If
            End If
            If dict.TryGetValue("b_total", value) Then
                If value Is DBNull.Value Then
                    _b_total = Nothing
                Else
                    ' b_total is loaded as given and is not checked against the buckets or
                    ' to_allocate, so a dictionary can carry a total that the query would never
                    ' produce.
                    _b_total = value
                End If
            End If
            If dict.TryGetValue("to_allocate", value) Then
                If value Is DBNull.Value Then
                    _to_allocate = Nothing
                Else
                    ' to_allocate is loaded separately from b_total, so a dictionary holding only
                    ' to_allocate changes it without adjusting b_total.
                    _to_allocate = value
                End If
            End If
            If dict.TryGetValue("paidby_custno", value) Then
                If value Is DBNull.Value Then
                    _paidby_custno = Nothing
                Else
                    _paidby_custno = value
                End If
            End If
            If dict.TryGetValue("paidby_dbcode", value) Then
                If value Is DBNull.Value Then
                    _paidby_dbcode = Nothing
                Else
                    _paidby_dbcode = value
                End If
            End If
            If dict.TryGetValue("status1no", value) Then
                If value Is DBNull.Value Then
                    _status1no = Nothing
                Else
                    _status1no = value
                End If
            End If
            If dict.TryGetValue("status1description", value) Then
                If value Is DBNull.Value Then
                    _status1description = Nothing
                Else
                    _status1description = value
                End If
            End If
            If dict.TryGetValue("status2no", value) Then
                If value Is DBNull.Value Then
                    _status2no = Nothing
                Else
                    _status2no = value
                End If
            End If
            If dict.TryGetValue("status2description", value) Then
                If value Is DBNull.Value Then
                    _status2description = Nothing
                Else
                    _status2description = value
                End If
            End If
            If dict.TryGetValue("terms_description", value) Then
                If value Is DBNull.Value Then
                    _terms_description = Nothing
                Else
                    _terms_description = value
                End If
            End If
            If dict.TryGetValue("terms_days", value) Then
                If value Is DBNull.Value Then
                    _terms_days = Nothing
                Else
                    _terms_days = value
                End If
            End If
            If dict.TryGetValue("is_suspended", value) Then
                If value Is DBNull.Value Then
                    _is_suspended = False
                Else
                    _is_suspended = value
                End If
            End If
            If dict.TryGetValue("branchno", value) Then
                If value Is DBNull.Value Then
                    _branchno = Nothing
                Else
                    _branchno = value
                End If
            End If
            If dict.TryGetValue("branch_name", value) Then
                If value Is DBNull.Value Then
                    _branch_name = Nothing
                Else
                    _branch_name = value
                End If
            End If
            If dict.TryGetValue("has_dtorder", value) Then
                If value Is DBNull.Value Then
                    _has_dtorder = False
                Else
                    _has_dtorder = value
                End If
            End If
            If dict.TryGetValue("leader", value) Then
                If value Is DBNull.Value Then
                    _leader = False
                Else
                    _leader = value
                End If
            End If
            If dict.TryGetValue("nameregistered", value) Then
                If value Is DBNull.Value Then
                    _nameregistered = Nothing
                Else
                    _nameregistered = value
                End If
            End If
            If dict.TryGetValue("conversationdate", value) Then
                If value Is DBNull.Value Then
                    _conversationdate = Nothing
                Else
                    _conversationdate = value
                End If
            End If
            If dict.TryGetValue("conversation_note", value) Then
                If value Is DBNull.Value Then
                    _conversation_note = Nothing
                Else
                    _conversation_note = value
                End If
            End If
            If dict.TryGetValue("creditlimit", value) Then
                If value Is DBNull.Value Then
                    _creditlimit = Nothing
                Else
                    ' A dictionary Nothing ends up as 0 here, the same as a real zero limit and
                    ' the same as a NULL column read by _FromSQLReader.
                    _creditlimit = value
                End If
            End If
            If dict.TryGetValue("last_invoice_date", value) Then
                If value Is DBNull.Value Then
                    _last_invoice_date = Nothing
                Else
                    _last_invoice_date = value
                End If
            End If
            If dict.TryGetValue("last_payment_date", value) Then
                If value Is DBNull.Value Then
                    _last_payment_date = Nothing
                Else
                    _last_payment_date = value
                End If
            End If
            ' Keys not handled by name in this method are ignored without error, and an unknown or
            ' misspelled key is never reported.
            If dict.TryGetValue("last_activity_date", value) Then
                If value Is DBNull.Value Then
                    _last_activity_date = Nothing
                Else
                    _last_activity_date = value
                End If
            End If
        End Sub

        ''' <summary>
        ''' Returns all 40 fields keyed by the same lower-case names that _FromDictionary and
        ''' _Fields use. Empty nullables are boxed as Nothing, not DBNull.Value. Value-type fields
        ''' are always present, so a default Date or 0 is indistinguishable from a real value.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Generic.Dictionary(Of String, Object)
            ' The capacity of 40 equals the number of entries added. Adding a field means raising
            ' it here and in _Fields.
            Dim retval = New Generic.Dictionary(Of String, Object)(40)
            ' Each field is boxed as it is now. A nullable that holds a value is boxed as its
            ' plain Integer, so a consumer sees Integer and not Integer?.
            retval.Add("custno", _custno)
            retval.Add("dbcode", _dbcode)
            retval.Add("customer_name", _customer_name)
            retval.Add("is_cash_client", _is_cash_client)
            retval.Add("is_workshop_client", _is_workshop_client)
            retval.Add("rep_empcode", _rep_empcode)
            retval.Add("clerk_empcode", _clerk_empcode)
            retval.Add("is_active", _is_active)
            retval.Add("asof", _asof)
            retval.Add("b_0", _b_0)
            retval.Add("b_7", _b_7)
            retval.Add("b_14", _b_14)
            retval.Add("b_30", _b_30)
            retval.Add("b_60", _b_60)
            retval.Add("b_90", _b_90)
            retval.Add("b_120", _b_120)
            retval.Add("b_150", _b_150)
            retval.Add("b_180", _b_180)
            ' b_total is written as stored, already net of to_allocate, so b_total plus
            ' to_allocate gives back the sum of the seven month buckets.
            retval.Add("b_total", _b_total)
            retval.Add("to_allocate", _to_allocate)
            retval.Add("paidby_custno", _paidby_custno)
            retval.Add("paidby_dbcode", _paidby_dbcode)
            retval.Add("status1no", _status1no)
            retval.Add("status1description", _status1description)
            retval.Add("status2no", _status2no)
            retval.Add("status2description", _status2description)
            retval.Add("terms_description", _terms_description)
            retval.Add("terms_days", _terms_days)
            retval.Add("is_suspended", _is_suspended)
            retval.Add("branchno", _branchno)
            retval.Add("branch_name", _branch_name)
            retval.Add("has_dtorder", _has_dtorder)
            retval.Add("leader", _leader)
            retval.Add("nameregistered", _nameregistered)
            retval.Add("conversationdate", _conversationdate)
            retval.Add("conversation_note", _conversation_note)
            retval.Add("creditlimit", _creditlimit)
            retval.Add("last_invoice_date", _last_invoice_date)
            retval.Add("last_payment_date", _last_payment_date)
            retval.Add("last_activity_date", _last_activity_date)

            ' The dictionary is new on every call and the value-type fields are boxed copies, so
            ' changing an entry does not touch this object.
            Return retval
        End Function

        ''' <summary>
        ''' Fills the fields from the current reader row. colidx maps a column name to its ordinal
        ''' and must match the lower-case names used here against Firebird's upper-case column
        ''' names. A name that is missing from colidx leaves that field unchanged, so a reused
        ''' instance keeps its old value.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Generic.Dictionary(Of String, Integer))
            ' i is reused for each ordinal lookup. When a name is missing, TryGetValue resets it
            ' and that field's branch is skipped.
            Dim i As Integer = 0
            ' Fields are assigned directly, so loading a row calls no PropertyHasChanged and does
            ' not compare with earlier state.
            If colidx.TryGetValue("custno", i) Then
                If reader.IsDBNull(i) Then
                    _custno = Nothing
                Else
                    ' GetInt32, GetString, GetBoolean, GetDecimal and GetDateTime each require the
                    ' provider to return that type for the column. Changing a column's SQL type or
                    ' alias means changing the getter used here.
                    _custno = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("dbcode", i) Then
                If reader.IsDBNull(i) Then
                    _dbcode = Nothing
                Else
                    _dbcode = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("customer_name", i) Then
                If reader.IsDBNull(i) Then
                    _customer_name = Nothing
                Else
                    _customer_name = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("is_cash_client", i) Then
                If reader.IsDBNull(i) Then
                    ' A NULL flag becomes False, so a NULL in the database cannot be told apart
                    ' from false. The SELECT does not coalesce CASHCLIENT, WORKSHOPCLIENT, AKTIEF,
                    ' IS_SUSPENDED, HAS_DTORDER or LEADER.
                    _is_cash_client = False
                Else
                    _is_cash_client = reader.GetBoolean(i)
                End If
            End If
            If colidx.TryGetValue("is_workshop_client", i) Then
                If reader.IsDBNull(i) Then
                    _is_workshop_client = False
                Else
                    _is_workshop_client = reader.GetBoolean(i)
                End If
            End If
            If colidx.TryGetValue("rep_empcode", i) Then
                If reader.IsDBNull(i) Then
                    _rep_empcode = Nothing
                Else
                    ' emp_rep.EMPCODE is NULL both when REP_EMPNO is NULL and when it matches no
                    ' employee, and both cases load as Nothing.
                    _rep_empcode = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("clerk_empcode", i) Then
                If reader.IsDBNull(i) Then
                    _clerk_empcode = Nothing
                Else
                    _clerk_empcode = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("is_active", i) Then
                If reader.IsDBNull(i) Then
                    _is_active = False
                Else
                    _is_active = reader.GetBoolean(i)
                End If
            End If
            If colidx.TryGetValue("asof", i) Then
                If reader.IsDBNull(i) Then
                    ' Nothing for a Date is Date.MinValue, not a null. The query always fills asof
                    ' from the parameter, so a NULL here means @asofp itself was NULL.
                    _asof = Nothing
                Else
                    ' The column is cast(@asofp as date), so GetDateTime returns midnight of that
                    ' day.
                    _asof = reader.GetDateTime(i)
                End If
            End If
            If colidx.TryGetValue("b_0", i) Then
                If reader.IsDBNull(i) Then
                    ' Nothing for a Decimal is 0. The buckets are coalesced in SQL and never
                    ' arrive NULL, but creditlimit is not coalesced and reads 0 when the column is
                    ' NULL.
                    _b_0 = Nothing
                Else
                    _b_0 = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("b_7", i) Then
                If reader.IsDBNull(i) Then
                    _b_7 = Nothing
                Else
                    ' b_7 and b_14 are read like the month buckets but overlap them. A total built
                    ' from all nine bucket columns would count short-term debt twice.
                    _b_7 = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("b_14", i) Then
                If reader.IsDBNull(i) Then
                    _b_14 = Nothing
                Else
                    _b_14 = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("b_30", i) Then
                If reader.IsDBNull(i) Then
                    _b_30 = Nothing
                Else
                    _b_30 = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("b_60", i) Then
                If reader.IsDBNull(i) Then
                    _b_60 = Nothing
                Else
                    _b_60 = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("b_90", i) Then
                If reader.IsDBNull(i) Then
                    _b_90 = Nothing
                Else
                    _b_90 = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("b_120", i) Then
                If reader.IsDBNull(i) Then
                    _b_120 = Nothing
                Else
                    _b_120 = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("b_150", i) Then
                If reader.IsDBNull(i) Then
                    _b_150 = Nothing
                Else
                    _b_150 = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("b_180", i) Then
                If reader.IsDBNull(i) Then
                    _b_180 = Nothing
                Else
                    _b_180 = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("b_total", i) Then
                If reader.IsDBNull(i) Then
                    _b_total = Nothing
                Else
                    ' b_total and to_allocate are read as two separate columns, and the class
                    ' never derives one from the other, so both must stay in the SELECT.
                    _b_total = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("to_allocate", i) Then
                If reader.IsDBNull(i) Then
                    _to_allocate = Nothing
                Else
                    ' Each value is fetched by its ordinal from colidx, so the column order in the
                    ' SELECT does not affect which field it fills.
                    _to_allocate = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("paidby_custno", i) Then
                If reader.IsDBNull(i) Then
                    _paidby_custno = Nothing
                Else
                    ' Read with GetInt32 like custno, because both come from a DBMASTER.CUSTNO
                    ' column, one of them through the self-join.
                    _paidby_custno = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("paidby_dbcode", i) Then
                If reader.IsDBNull(i) Then
                    _paidby_dbcode = Nothing
                Else
                    _paidby_dbcode = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("status1no", i) Then
                If reader.IsDBNull(i) Then
                    _status1no = Nothing
                Else
                    _status1no = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("status1description", i) Then
                If reader.IsDBNull(i) Then
                    _status1description = Nothing
                Else
                    _status1description = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("status2no", i) Then
                If reader.IsDBNull(i) Then
                    _status2no = Nothing
                Else
                    _status2no = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("status2description", i) Then
                If reader.IsDBNull(i) Then
                    _status2description = Nothing
                Else
                    _status2description = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("terms_description", i) Then
                If reader.IsDBNull(i) Then
                    _terms_description = Nothing
                Else
                    _terms_description = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("terms_days", i) Then
                If reader.IsDBNull(i) Then
                    _terms_days = Nothing
                Else
                    ' PAIDWITHINDAYS is coalesced to 0 in SQL, so a customer without payment terms
                    ' gets 0 here, not NULL.
                    _terms_days = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("is_suspended", i) Then
                If reader.IsDBNull(i) Then
                    _is_suspended = False
                Else
                    _is_suspended = reader.GetBoolean(i)
                End If
            End If
            If colidx.TryGetValue("branchno", i) Then
                If reader.IsDBNull(i) Then
                    _branchno = Nothing
                Else
                    _branchno = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("branch_name", i) Then
                If reader.IsDBNull(i) Then
                    _branch_name = Nothing
                Else
                    _branch_name = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("has_dtorder", i) Then
                If reader.IsDBNull(i) Then
                    _has_dtorder = False
                Else
                    _has_dtorder = reader.GetBoolean(i)
                End If
            End If
            If colidx.TryGetValue("leader", i) Then
                If reader.IsDBNull(i) Then
                    _leader = False
                Else
                    _leader = reader.GetBoolean(i)
                End If
            End If
            If colidx.TryGetValue("nameregistered", i) Then
                If reader.IsDBNull(i) Then
                    _nameregistered = Nothing
                Else
                    ' Read with GetString like customer_name, though the two come from different
                    ' DBMASTER columns.
                    _nameregistered = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("conversationdate", i) Then
                If reader.IsDBNull(i) Then
                    _conversationdate = Nothing
                Else
                    _conversationdate = reader.GetDateTime(i)
                End If
            End If
            If colidx.TryGetValue("conversation_note", i) Then
                If reader.IsDBNull(i) Then
                    _conversation_note = Nothing
                Else
                    ' NOTA is read with GetString, so that column must come back as text the
                    ' provider can return through that getter.
                    _conversation_note = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("creditlimit", i) Then
                If reader.IsDBNull(i) Then
                    _creditlimit = Nothing
                Else
                    _creditlimit = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("last_invoice_date", i) Then
                If reader.IsDBNull(i) Then
                    _last_invoice_date = Nothing
                Else
                    _last_invoice_date = reader.GetDateTime(i)
                End If
            End If
            If colidx.TryGetValue("last_payment_date", i) Then
                If reader.IsDBNull(i) Then
                    _last_payment_date = Nothing
                Else
                    _last_payment_date = reader.GetDateTime(i)
                End If
            End If
            ' Reader columns with no entry in colidx are never read, and an entry in colidx that
            ' no branch in this method uses is ignored.
            If colidx.TryGetValue("last_activity_date", i) Then
                If reader.IsDBNull(i) Then
                    _last_activity_date = Nothing
                Else
                    _last_activity_date = reader.GetDateTime(i)
                End If
            End If
        End Sub

        ''' <summary>
        ''' This SQL is not serialized. It is the only source of rows for this class, and
        ''' __SQL_Count_All holds a copy of it.
        ''' </summary>
        <Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides ReadOnly Property __SQL_Select_All As String
            Get
                ' One row per DBMASTER customer, inactive ones included. Every other source is
                ' left-joined, so a customer with no ledger rows, no staff links, no status or no
                ' conversations still appears, with NULLs or the coalesced zeros. The three CTEs
                ' and detailgrouped are grouped by custno, so each adds at most one row per
                ' customer.
                Return <sql><![CDATA[with last_invoice as 
(
select custno,max(dbdate) as last_invoice_date from DBDETAIL where MODULE = 'INV' group by custno
),
last_payment as
(
select custno,max(dbdate) as last_payment_date from DBDETAIL where credit > 0 AND MODULE <> 'CRN' group by custno
),
last_activity as
(
select custno,max(dbdate) as last_activity_date from DBDETAIL group by custno
)

SELECT
DBMASTER.custno as custno,
DBMASTER.DBCODE as DBCODE,
dbmaster.name as customer_name,
DBMASTER.CASHCLIENT as is_cash_client,
DBMASTER.WORKSHOPCLIENT as is_workshop_client,
emp_rep.EMPCODE AS rep_empcode,
emp_clerk.EMPCODE AS clerk_empcode,
DBMASTER.AKTIEF as is_active,
cast(@asofp as date)  as asof,
coalesce(detailgrouped.B_0,0) as B_0,
coalesce(detailgrouped.B_7,0) as B_7,
coalesce(detailgrouped.B_14,0) as B_14,
coalesce(detailgrouped.B_30,0) as B_30,
coalesce(detailgrouped.B_60,0) as B_60,
coalesce(detailgrouped.B_90,0) as B_90,
coalesce(detailgrouped.B_120,0) as B_120,
coalesce(detailgrouped.B_150,0) as B_150,
coalesce(detailgrouped.B_180,0) as B_180,
coalesce(detailgrouped.B_TOTAL,0)-coalesce(detailgrouped.toallocate,0) as B_TOTAL,
coalesce(detailgrouped.toallocate,0) as To_Allocate,
DBMASTER_paidby.CUSTNO as paidby_custno,
DBMASTER_paidby.DBCODE as paidby_dbcode,
DBSTATUS1.STATUSNO as status1no,
DBSTATUS1.DESCRIPTION as status1description,
DBSTATUS2.STATUSNO as status2no,
DBSTATUS2.DESCRIPTION as status2description,
DBPAYMENTTERMS.DESCRIPTION as terms_description,
coalesce(DBPAYMENTTERMS.PAIDWITHINDAYS,0) as terms_days,
DBMASTER.IS_SUSPENDED,
DBMASTER.BRANCHNO,
C_BRANCHES.BRANCH_NAME,
DBMASTER.HAS_DTORDER,
DBMASTER.LEADER,
DBMASTER.NAMEREGISTERED,
last_conv.CONVERSATIONDATE,
last_conv.NOTA as conversation_note,
DBMASTER.CREDITLIMIT,
last_invoice.last_invoice_date,
last_payment.last_payment_date,
last_activity.last_activity_date 
FROM
DBMASTER
LEFT JOIN EMPLOYEES AS emp_clerk ON DBMASTER.CLERKNO_EMPNO = emp_clerk.EMPNO
LEFT JOIN EMPLOYEES AS emp_rep ON DBMASTER.REP_EMPNO = emp_rep.EMPNO
LEFT JOIN DBSTATUS1 ON DBMASTER.STATUSNO1 = DBSTATUS1.STATUSNO
LEFT JOIN DBSTATUS2 ON DBMASTER.STATUSNO2 = DBSTATUS2.STATUSNO
LEFT JOIN DBMASTER DBMASTER_paidby ON DBMASTER.PAIDBYNO = DBMASTER_paidby.CUSTNO
LEFT JOIN DBPAYMENTTERMS ON dbmaster.PAYMENTTERMSNO = DBPAYMENTTERMS.PAYMENTTERMSNO
left join C_BRANCHES on DBMASTER.BRANCHNO = C_BRANCHES.BRANCHNO
left join last_invoice on last_invoice.custno = dbmaster.custno
left join last_payment on last_payment.custno = dbmaster.custno
left join last_activity on last_activity.custno = dbmaster.custno

LEFT JOIN (
-- +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
select custno,
coalesce(sum(B_0),0) as B_0,
coalesce(sum(B_7),0) as B_7,
coalesce(sum(B_14),0) as B_14,
coalesce(sum(B_30),0) as B_30,
coalesce(sum(B_60),0) as B_60,
coalesce(sum(B_90),0) as B_90,
coalesce(sum(B_120),0) as B_120,
coalesce(sum(B_150),0) as B_150,
coalesce(sum(B_180),0) as B_180,
coalesce(sum(B_TOTAL),0) as B_TOTAL,
coalesce(sum(ToAllocate),0) as ToAllocate
from
(
 SELECT    
 DBDETAIL.DBDETAILNO,
  DBDETAIL.CUSTNO AS custno,
  DBDETAIL.DBDATE,
  credit-allocations as ToAllocate,
  
  iif(
  datediff(day,DBDETAIL.DBDATE,@asofp)
  <= 7,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_7,  
  
  datediff(day,DBDETAIL.DBDATE,@asofp) as days,
    
  iif(
  datediff(day,DBDETAIL.DBDATE,@asofp) > 7 and datediff(day,DBDETAIL.DBDATE,@asofp) between 8 and 14
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_14,  
  
  iif(
  datediff(month,DBDETAIL.DBDATE,@asofp) = 0
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_0,     
  
  iif(
  datediff(month,DBDETAIL.DBDATE,@asofp) = 1
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_30,  
  
  iif(
  datediff(month,DBDETAIL.DBDATE,@asofp) = 2  
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_60,
  
  iif(
  datediff(month,DBDETAIL.DBDATE,@asofp) = 3 
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_90,
  
  iif(
  datediff(month,DBDETAIL.DBDATE,@asofp) = 4  
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_120,
  
  iif(
  datediff(month,DBDETAIL.DBDATE,@asofp) = 5  
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_150,   
  
  iif(
  datediff(month,DBDETAIL.DBDATE,@asofp) >= 6  
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_180,
  
  (DBDETAIL.DEBIT - DBDETAIL.allocations) as b_total
FROM
  DBDETAIL
WHERE
  DBDETAIL.DBDATE <= @asofp OR 1 = 0
  --AND
  --dbdetail.debit > 0         
  
)

group by custno )
as detailgrouped 
-- +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
ON DBMASTER.custno = detailgrouped.custno    
left join DBCONVERSATIONS as last_conv on  CONVERSATIONSNO = (select max(dbl.CONVERSATIONSNO) from DBCONVERSATIONS as dbl where dbl.custno = dbmaster.custno )
]]></sql>.Value
            End Get
        End Property

        ''' <summary>
        ''' Neither query filters on AKTIEF, IS_SUSPENDED or any balance, so no customer is left out
        ''' of the count for being inactive, suspended or having nothing open.
        ''' </summary>
        <Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides ReadOnly Property __SQL_Count_All As String
            Get
                ' This wraps a full copy of the __SQL_Select_All text in SELECT count(*). Any edit
                ' to one query needs the same edit here, or counts and rows disagree. @asofp must
                ' be bound here too, even though it cannot change the number of customers.
                Return <sql><![CDATA[SELECT count(*) FROM (with last_invoice as 
(
select custno,max(dbdate) as last_invoice_date from DBDETAIL where MODULE = 'INV' group by custno
),
last_payment as
(
select custno,max(dbdate) as last_payment_date from DBDETAIL where credit > 0 AND MODULE <> 'CRN' group by custno
),
last_activity as
(
select custno,max(dbdate) as last_activity_date from DBDETAIL group by custno
)

SELECT
DBMASTER.custno as custno,
DBMASTER.DBCODE as DBCODE,
dbmaster.name as customer_name,
DBMASTER.CASHCLIENT as is_cash_client,
DBMASTER.WORKSHOPCLIENT as is_workshop_client,
emp_rep.EMPCODE AS rep_empcode,
emp_clerk.EMPCODE AS clerk_empcode,
DBMASTER.AKTIEF as is_active,
cast(@asofp as date)  as asof,
coalesce(detailgrouped.B_0,0) as B_0,
coalesce(detailgrouped.B_7,0) as B_7,
coalesce(detailgrouped.B_14,0) as B_14,
coalesce(detailgrouped.B_30,0) as B_30,
coalesce(detailgrouped.B_60,0) as B_60,
coalesce(detailgrouped.B_90,0) as B_90,
coalesce(detailgrouped.B_120,0) as B_120,
coalesce(detailgrouped.B_150,0) as B_150,
coalesce(detailgrouped.B_180,0) as B_180,
coalesce(detailgrouped.B_TOTAL,0)-coalesce(detailgrouped.toallocate,0) as B_TOTAL,
coalesce(detailgrouped.toallocate,0) as To_Allocate,
DBMASTER_paidby.CUSTNO as paidby_custno,
DBMASTER_paidby.DBCODE as paidby_dbcode,
DBSTATUS1.STATUSNO as status1no,
DBSTATUS1.DESCRIPTION as status1description,
DBSTATUS2.STATUSNO as status2no,
DBSTATUS2.DESCRIPTION as status2description,
DBPAYMENTTERMS.DESCRIPTION as terms_description,
coalesce(DBPAYMENTTERMS.PAIDWITHINDAYS,0) as terms_days,
DBMASTER.IS_SUSPENDED,
DBMASTER.BRANCHNO,
C_BRANCHES.BRANCH_NAME,
DBMASTER.HAS_DTORDER,
DBMASTER.LEADER,
DBMASTER.NAMEREGISTERED,
last_conv.CONVERSATIONDATE,
last_conv.NOTA as conversation_note,
DBMASTER.CREDITLIMIT,
last_invoice.last_invoice_date,
last_payment.last_payment_date,
last_activity.last_activity_date 
FROM
DBMASTER
LEFT JOIN EMPLOYEES AS emp_clerk ON DBMASTER.CLERKNO_EMPNO = emp_clerk.EMPNO
LEFT JOIN EMPLOYEES AS emp_rep ON DBMASTER.REP_EMPNO = emp_rep.EMPNO
LEFT JOIN DBSTATUS1 ON DBMASTER.STATUSNO1 = DBSTATUS1.STATUSNO
LEFT JOIN DBSTATUS2 ON DBMASTER.STATUSNO2 = DBSTATUS2.STATUSNO
LEFT JOIN DBMASTER DBMASTER_paidby ON DBMASTER.PAIDBYNO = DBMASTER_paidby.CUSTNO
LEFT JOIN DBPAYMENTTERMS ON dbmaster.PAYMENTTERMSNO = DBPAYMENTTERMS.PAYMENTTERMSNO
left join C_BRANCHES on DBMASTER.BRANCHNO = C_BRANCHES.BRANCHNO
left join last_invoice on last_invoice.custno = dbmaster.custno
left join last_payment on last_payment.custno = dbmaster.custno
left join last_activity on last_activity.custno = dbmaster.custno

LEFT JOIN (
-- +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
select custno,
coalesce(sum(B_0),0) as B_0,
coalesce(sum(B_7),0) as B_7,
coalesce(sum(B_14),0) as B_14,
coalesce(sum(B_30),0) as B_30,
coalesce(sum(B_60),0) as B_60,
coalesce(sum(B_90),0) as B_90,
coalesce(sum(B_120),0) as B_120,
coalesce(sum(B_150),0) as B_150,
coalesce(sum(B_180),0) as B_180,
coalesce(sum(B_TOTAL),0) as B_TOTAL,
coalesce(sum(ToAllocate),0) as ToAllocate
from
(
 SELECT    
 DBDETAIL.DBDETAILNO,
  DBDETAIL.CUSTNO AS custno,
  DBDETAIL.DBDATE,
  credit-allocations as ToAllocate,
  
  iif(
  datediff(day,DBDETAIL.DBDATE,@asofp)
  <= 7,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_7,  
  
  datediff(day,DBDETAIL.DBDATE,@asofp) as days,
    
  iif(
  datediff(day,DBDETAIL.DBDATE,@asofp) > 7 and datediff(day,DBDETAIL.DBDATE,@asofp) between 8 and 14
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_14,  
  
  iif(
  datediff(month,DBDETAIL.DBDATE,@asofp) = 0
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_0,     
  
  iif(
  datediff(month,DBDETAIL.DBDATE,@asofp) = 1
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_30,  
  
  iif(
  datediff(month,DBDETAIL.DBDATE,@asofp) = 2  
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_60,
  
  iif(
  datediff(month,DBDETAIL.DBDATE,@asofp) = 3 
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_90,
  
  iif(
  datediff(month,DBDETAIL.DBDATE,@asofp) = 4  
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_120,
  
  iif(
  datediff(month,DBDETAIL.DBDATE,@asofp) = 5  
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_150,   
  
  iif(
  datediff(month,DBDETAIL.DBDATE,@asofp) >= 6  
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_180,
  
  (DBDETAIL.DEBIT - DBDETAIL.allocations) as b_total
FROM
  DBDETAIL
WHERE
  DBDETAIL.DBDATE <= @asofp OR 1 = 0
  --AND
  --dbdetail.debit > 0         
  
)

group by custno )
as detailgrouped 
-- +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
ON DBMASTER.custno = detailgrouped.custno    
left join DBCONVERSATIONS as last_conv on  CONVERSATIONSNO = (select max(dbl.CONVERSATIONSNO) from DBCONVERSATIONS as dbl where dbl.custno = dbmaster.custno )
)]]></sql>.Value
            End Get
        End Property

    End Class


End Namespace
