' Holds one row of a per-customer debtor ageing report taken at a date passed as the @asofp
' parameter. Each row carries customer master details, names from joined lookup tables, open debit
' amounts split into date bands, a credit balance, and the latest invoice, payment and activity
' dates. __SQL_Select_All produces one row per DBMASTER customer, and __SQL_Count_All counts the
' rows of that same query. _FromSQLReader copies the columns into the backing fields through a
' name-to-index map, while _FromDictionary and _ToDictionary move the same 40 fields to and from a
' string-keyed dictionary, and _Fields lists their names and types. The loaders write fields
' directly, whereas each property setter raises PropertyHasChanged only when the value differs.
Imports System.Collections.Generic
Imports System.Runtime.Serialization

Namespace Queries
''' <summary>
''' Passes its own type to DDBaseGeneric and overrides the base members for the table, the key, the
''' SQL texts and the three loaders or converters, so each instance describes one customer at one
''' asof date.
''' </summary>
Public Class customer_age_analysis_month
    Inherits DDBaseGeneric(Of customer_age_analysis_month)

    ''' <summary>
    ''' Backing fields. A new instance leaves Booleans False, Decimals 0, asof at Date.MinValue and
    ''' the nullable and String fields Nothing. The loaders below write these fields directly, so
    ''' loading never raises PropertyHasChanged.
    ''' </summary>
    Private _custno As Integer?
    ''' <summary>
    ''' Customer code from DBMASTER.DBCODE of the row's own customer; the paying customer's code
    ''' goes to _paidby_dbcode instead.
    ''' </summary>
    Private _dbcode As String
    ''' <summary>
    ''' DBMASTER.name, which the query aliases as customer_name.
    ''' </summary>
    Private _customer_name As String
    ''' <summary>
    ''' DBMASTER.CASHCLIENT, read with GetBoolean, so the provider has to return that column as a
    ''' Boolean.
    ''' </summary>
    Private _is_cash_client As Boolean
    ''' <summary>
    ''' DBMASTER.WORKSHOPCLIENT; like _is_cash_client, a NULL loads as False.
    ''' </summary>
    Private _is_workshop_client As Boolean
    ''' <summary>
    ''' EMPCODE of the EMPLOYEES row whose EMPNO equals DBMASTER.REP_EMPNO. It is Nothing when
    ''' REP_EMPNO is NULL or matches no employee, because the join is a left join.
    ''' </summary>
    Private _rep_empcode As String
    ''' <summary>
    ''' The same lookup as _rep_empcode, but through DBMASTER.CLERKNO_EMPNO and a second alias of
    ''' EMPLOYEES, so the two codes can differ or both be Nothing.
    ''' </summary>
    Private _clerk_empcode As String
    ''' <summary>
    ''' DBMASTER.AKTIEF; a NULL loads as False.
    ''' </summary>
    Private _is_active As Boolean
    Private _asof As Date
    ''' <summary>
    ''' The band fields hold sums of DEBIT minus allocations, so a band can be negative when
    ''' allocations exceed debits. Each band is 0 when the customer has no DBDETAIL rows up to asof,
    ''' through the inner and outer coalesce steps.
    ''' </summary>
    Private _b_0 As Decimal
    Private _b_7 As Decimal
    Private _b_14 As Decimal
    Private _b_30 As Decimal
    Private _b_60 As Decimal
    Private _b_90 As Decimal
    Private _b_120 As Decimal
    Private _b_150 As Decimal
    Private _b_180 As Decimal
    Private _b_total As Decimal
    Private _to_allocate As Decimal
    Private _paidby_custno As Integer?
    Private _paidby_dbcode As String
    ''' <summary>
    ''' STATUSNO from the joined DBSTATUS1 row, not DBMASTER.STATUSNO1 itself, so it is Nothing when
    ''' the customer's status number matches no DBSTATUS1 row.
    ''' </summary>
    Private _status1no As Integer?
    Private _status1description As String
    ''' <summary>
    ''' Works like _status1no, but through DBMASTER.STATUSNO2 and DBSTATUS2.
    ''' </summary>
    Private _status2no As Integer?
    Private _status2description As String
    ''' <summary>
    ''' DBPAYMENTTERMS.DESCRIPTION, found through PAYMENTTERMSNO. It is Nothing when no terms row
    ''' matches, while terms_days then falls back to 0.
    ''' </summary>
    Private _terms_description As String
    Private _terms_days As Decimal
    Private _is_suspended As Boolean
    ''' <summary>
    ''' DBMASTER.BRANCHNO itself, so it can hold a number while _branch_name is Nothing when
    ''' C_BRANCHES has no such branch.
    ''' </summary>
    Private _branchno As Integer?
    ''' <summary>
    ''' C_BRANCHES.BRANCH_NAME, selected without an alias.
    ''' </summary>
    Private _branch_name As String
    Private _has_dtorder As Boolean
    Private _leader As Boolean
    ''' <summary>
    ''' DBMASTER.NAMEREGISTERED, selected without an alias.
    ''' </summary>
    Private _nameregistered As String
    Private _conversationdate As Date?
    ''' <summary>
    ''' NOTA of the same DBCONVERSATIONS row that supplies _conversationdate. Both are Nothing when
    ''' the customer has no conversations.
    ''' </summary>
    Private _conversation_note As String
    Private _creditlimit As Decimal
    Private _last_invoice_date As Date?
    Private _last_payment_date As Date?
    Private _last_activity_date As Date?

    ''' <summary>
    ''' A constant string, the same for every instance, kept out of the data contract by
    ''' IgnoreDataMember.
    ''' </summary>
    <IgnoreDataMember()> Public ReadOnly Property __qhash As String
        Get
            Return "8676701a73967296ca1246c0203371a57f24d1df"
        End Get
    End Property

    ''' <summary>
    ''' Does no work; every field keeps its default until a loader or setter fills it.
    ''' </summary>
    Sub New()


    End Sub

    ''' <summary>
    ''' No table and no primary key. Rows come only from __SQL_Select_All, and a value assigned to
    ''' __primarykey is dropped by its empty setter.
    ''' </summary>
    <IgnoreDataMember()> Public Overrides ReadOnly Property __table As String
        Get
            Return Nothing
        End Get
    End Property

    <IgnoreDataMember()> Public Overrides Property __primarykey As Object
        Get
            Return Nothing
        End Get
        Set(value As Object)

        End Set
    End Property

    <IgnoreDataMember()> Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return ""
        End Get
    End Property


    ''' <summary>
    ''' Setter pattern for nullable fields. When old and new are both Nothing, or both hold the same
    ''' value, nothing is assigned and no change is raised. Any other assignment, including one to
    ''' Nothing, raises PropertyHasChanged. The Is Nothing test comes first, so Equals is only
    ''' called on a field that holds a value.
    ''' </summary>
    <DataMember()> Public Overridable Property custno As Integer?
        Set(value As Integer?)
            If _custno Is Nothing Then
                If value Is Nothing Then GoTo endset
            Else
                ' Example: with the field at 12, a value of 12 jumps to endset, while 15 or
                ' Nothing falls through to the assignment.
                If _custno.Equals(value) Then GoTo endset
            End If
            ' The field is updated before PropertyHasChanged, so a handler that reads custno
            ' already sees the new value. Every setter here keeps this order.
            _custno = value
            PropertyHasChanged("custno")
' A label is local to its accessor, so each setter can declare its own endset without a clash.
endset:
        End Set
        Get
            Return _custno
        End Get
    End Property
    ''' <summary>
    ''' For String fields, Equals is an ordinal, case-sensitive comparison. Changing only the letter
    ''' case therefore counts as a change and raises PropertyHasChanged. Assigning Nothing over a
    ''' held string also raises it.
    ''' </summary>
    <DataMember()> Public Overridable Property dbcode As String
        Set(value As String)
            If _dbcode Is Nothing Then
                If value Is Nothing Then GoTo endset
            Else
                If _dbcode.Equals(value) Then GoTo endset
            End If
            _dbcode = value
            PropertyHasChanged("dbcode")
endset:
        End Set
        Get
            Return _dbcode
        End Get
    End Property
    <DataMember()> Public Overridable Property customer_name As String
        Set(value As String)
            If _customer_name Is Nothing Then
                If value Is Nothing Then GoTo endset
            Else
                If _customer_name.Equals(value) Then GoTo endset
            End If
            _customer_name = value
            PropertyHasChanged("customer_name")
endset:
        End Set
        Get
            Return _customer_name
        End Get
    End Property
    ''' <summary>
    ''' Value-type setter: it compares with =, so assigning the current value raises no change. The
    ''' same holds for every Boolean, Decimal and Date property below.
    ''' </summary>
    <DataMember()> Public Overridable Property is_cash_client As Boolean
        Set(value As Boolean)
            If _is_cash_client = value Then GoTo endset
            _is_cash_client = value
            PropertyHasChanged("is_cash_client")
endset:
        End Set
        Get
            Return _is_cash_client
        End Get
    End Property
    <DataMember()> Public Overridable Property is_workshop_client As Boolean
        Set(value As Boolean)
            If _is_workshop_client = value Then GoTo endset
            _is_workshop_client = value
            PropertyHasChanged("is_workshop_client")
endset:
        End Set
        Get
            Return _is_workshop_client
        End Get
    End Property
    <DataMember()> Public Overridable Property rep_empcode As String
        Set(value As String)
            If _rep_empcode Is Nothing Then
                If value Is Nothing Then GoTo endset
            Else
                If _rep_empcode.Equals(value) Then GoTo endset
            End If
            _rep_empcode = value
            PropertyHasChanged("rep_empcode")
endset:
        End Set
        Get
            Return _rep_empcode
        End Get
    End Property
    <DataMember()> Public Overridable Property clerk_empcode As String
        Set(value As String)
            If _clerk_empcode Is Nothing Then
                If value Is Nothing Then GoTo endset
            Else
                If _clerk_empcode.Equals(value) Then GoTo endset
            End If
            _clerk_empcode = value
            PropertyHasChanged("clerk_empcode")
endset:
        End Set
        Get
            Return _clerk_empcode
        End Get
    End Property
    <DataMember()> Public Overridable Property is_active As Boolean
        Set(value As Boolean)
            If _is_active = value Then GoTo endset
            _is_active = value
            PropertyHasChanged("is_active")
endset:
        End Set
        Get
            Return _is_active
        End Get
    End Property
    <DataMember()> Public Overridable Property asof As Date
        Set(value As Date)
            ' Date = compares the full value, time included. Assigning the loaded midnight date
            ' with any time of day added therefore counts as a change.
            If _asof = value Then GoTo endset
            _asof = value
            PropertyHasChanged("asof")
endset:
        End Set
        Get
            Return _asof
        End Get
    End Property
    ''' <summary>
    ''' Monthly band 0 is the open amount (DEBIT minus allocations) of entries dated from one month
    ''' before asof plus one day, up to and including asof. With asof on the 15th, that is the 16th
    ''' of the previous month through the 15th. The monthly bands b_0, b_30 to b_150 and b_180 do
    ''' not overlap, and together they cover every date up to asof.
    ''' </summary>
    <DataMember()> Public Overridable Property b_0 As Decimal
        Set(value As Decimal)
            ' Decimal = compares numbers, so 5.00 over 5.0 counts as equal and raises nothing, and
            ' the field keeps its old scale.
            If _b_0 = value Then GoTo endset
            _b_0 = value
            PropertyHasChanged("b_0")
endset:
        End Set
        Get
            Return _b_0
        End Get
    End Property
    ''' <summary>
    ''' Weekly band for entries 0 to 7 days before asof, both ends included, so eight days. It
    ''' overlaps b_0: an entry counted here is also counted in its monthly band, so the weekly bands
    ''' must not be added to the monthly ones.
    ''' </summary>
    <DataMember()> Public Overridable Property b_7 As Decimal
        Set(value As Decimal)
            ' Days are counted with datediff by day from DBDATE to @asofp. An entry dated on asof
            ' gives 0, and one dated 7 days back still counts here, while 8 days back moves to
            ' b_14.
            If _b_7 = value Then GoTo endset
            _b_7 = value
            PropertyHasChanged("b_7")
endset:
        End Set
        Get
            Return _b_7
        End Get
    End Property
    ''' <summary>
    ''' Entries 8 to 14 days before asof. Example: an entry 10 days before asof with DEBIT 500 and
    ''' allocations 200 adds 300 here. It also adds 300 to b_0, because one month back is always at
    ''' least 28 days, and 300 to the summed DEBIT minus allocations.
    ''' </summary>
    <DataMember()> Public Overridable Property b_14 As Decimal
        Set(value As Decimal)
            If _b_14 = value Then GoTo endset
            _b_14 = value
            PropertyHasChanged("b_14")
endset:
        End Set
        Get
            Return _b_14
        End Get
    End Property
    ''' <summary>
    ''' Each later band moves one month further back. b_30 takes entries from two months before asof
    ''' plus one day up to one month before asof. b_60 covers the month before that, and so on,
    ''' until b_150 ends six months before asof.
    ''' </summary>
    <DataMember()> Public Overridable Property b_30 As Decimal
        Set(value As Decimal)
            ' Example with asof on the 15th: the 16th two months back through the 15th of the
            ' previous month, which follows straight on from where b_0 starts.
            If _b_30 = value Then GoTo endset
            _b_30 = value
            PropertyHasChanged("b_30")
endset:
        End Set
        Get
            Return _b_30
        End Get
    End Property
    ''' <summary>
    ''' Entries from three months before asof plus one day up to two months before asof, both ends
    ''' included.
    ''' </summary>
    <DataMember()> Public Overridable Property b_60 As Decimal
        Set(value As Decimal)
            If _b_60 = value Then GoTo endset
            _b_60 = value
            PropertyHasChanged("b_60")
endset:
        End Set
        Get
            Return _b_60
        End Get
    End Property
    ''' <summary>
    ''' Entries from four months before asof plus one day up to three months before asof, both ends
    ''' included.
    ''' </summary>
    <DataMember()> Public Overridable Property b_90 As Decimal
        Set(value As Decimal)
            If _b_90 = value Then GoTo endset
            _b_90 = value
            PropertyHasChanged("b_90")
endset:
        End Set
        Get
            Return _b_90
        End Get
    End Property
    ''' <summary>
    ''' Entries from five months before asof plus one day up to four months before asof, both ends
    ''' included.
    ''' </summary>
    <DataMember()> Public Overridable Property b_120 As Decimal
        Set(value As Decimal)
            If _b_120 = value Then GoTo endset
            _b_120 = value
            PropertyHasChanged("b_120")
endset:
        End Set
        Get
            Return _b_120
        End Get
    End Property
    ''' <summary>
    ''' Entries from six months before asof plus one day up to five months before asof; the next day
    ''' back falls into b_180.
    ''' </summary>
    <DataMember()> Public Overridable Property b_150 As Decimal
        Set(value As Decimal)
            If _b_150 = value Then GoTo endset
            _b_150 = value
            PropertyHasChanged("b_150")
endset:
        End Set
        Get
            Return _b_150
        End Get
    End Property
    ''' <summary>
    ''' Everything dated six months before asof or earlier, with no lower bound, so old debt never
    ''' drops out of the analysis.
    ''' </summary>
    <DataMember()> Public Overridable Property b_180 As Decimal
        Set(value As Decimal)
            ' Example with asof on the 15th: the 15th six months back and every earlier date.
            If _b_180 = value Then GoTo endset
            _b_180 = value
            PropertyHasChanged("b_180")
endset:
        End Set
        Get
            Return _b_180
        End Get
    End Property
    ''' <summary>
    ''' This is not the sum of the bands. The query returns the summed DEBIT minus allocations, less
    ''' To_Allocate. Example: monthly bands summing to 1,000 and a To_Allocate of 250 give a b_total
    ''' of 750.
    ''' </summary>
    <DataMember()> Public Overridable Property b_total As Decimal
        Set(value As Decimal)
            If _b_total = value Then GoTo endset
            _b_total = value
            PropertyHasChanged("b_total")
endset:
        End Set
        Get
            Return _b_total
        End Get
    End Property
    ''' <summary>
    ''' Summed credit minus allocations over all entries dated up to asof, or 0 when the customer
    ''' has none. It is kept as its own column and is also subtracted inside b_total.
    ''' </summary>
    <DataMember()> Public Overridable Property to_allocate As Decimal
        Set(value As Decimal)
            If _to_allocate = value Then GoTo endset
            _to_allocate = value
            PropertyHasChanged("to_allocate")
endset:
        End Set
        Get
            Return _to_allocate
        End Get
    End Property
    ''' <summary>
    ''' The customer that pays for this one, from a self-join of DBMASTER on PAIDBYNO. It is Nothing
    ''' when PAIDBYNO is null or matches no customer.
    ''' </summary>
    <DataMember()> Public Overridable Property paidby_custno As Integer?
        Set(value As Integer?)
            If _paidby_custno Is Nothing Then
                If value Is Nothing Then GoTo endset
            Else
                If _paidby_custno.Equals(value) Then GoTo endset
            End If
            _paidby_custno = value
            PropertyHasChanged("paidby_custno")
endset:
        End Set
        Get
            Return _paidby_custno
        End Get
    End Property
    <DataMember()> Public Overridable Property paidby_dbcode As String
        Set(value As String)
            If _paidby_dbcode Is Nothing Then
                If value Is Nothing Then GoTo endset
            Else
                If _paidby_dbcode.Equals(value) Then GoTo endset
            End If
            _paidby_dbcode = value
            PropertyHasChanged("paidby_dbcode")
endset:
        End Set
        Get
            Return _paidby_dbcode
        End Get
    End Property
    <DataMember()> Public Overridable Property status1no As Integer?
        Set(value As Integer?)
            If _status1no Is Nothing Then
                If value Is Nothing Then GoTo endset
            Else
                If _status1no.Equals(value) Then GoTo endset
            End If
            _status1no = value
            PropertyHasChanged("status1no")
endset:
        End Set
        Get
            Return _status1no
        End Get
    End Property
    <DataMember()> Public Overridable Property status1description As String
        Set(value As String)
            If _status1description Is Nothing Then
                If value Is Nothing Then GoTo endset
            Else
                If _status1description.Equals(value) Then GoTo endset
            End If
            _status1description = value
            PropertyHasChanged("status1description")
endset:
        End Set
        Get
            Return _status1description
        End Get
    End Property
    <DataMember()> Public Overridable Property status2no As Integer?
        Set(value As Integer?)
            If _status2no Is Nothing Then
                If value Is Nothing Then GoTo endset
            Else
                If _status2no.Equals(value) Then GoTo endset
            End If
            _status2no = value
            PropertyHasChanged("status2no")
endset:
        End Set
        Get
            Return _status2no
        End Get
    End Property
    <DataMember()> Public Overridable Property status2description As String
        Set(value As String)
            If _status2description Is Nothing Then
                If value Is Nothing Then GoTo endset
            Else
                If _status2description.Equals(value) Then GoTo endset
            End If
            _status2description = value
            PropertyHasChanged("status2description")
endset:
        End Set
        Get
            Return _status2description
        End Get
    End Property
    <DataMember()> Public Overridable Property terms_description As String
        Set(value As String)
            If _terms_description Is Nothing Then
                If value Is Nothing Then GoTo endset
            Else
                If _terms_description.Equals(value) Then GoTo endset
            End If
            _terms_description = value
            PropertyHasChanged("terms_description")
endset:
        End Set
        Get
            Return _terms_description
        End Get
    End Property
    ''' <summary>
    ''' PAIDWITHINDAYS of the customer's payment terms. It is 0 when the customer has no terms or
    ''' the terms row has no value, because the query coalesces it.
    ''' </summary>
    <DataMember()> Public Overridable Property terms_days As Decimal
        Set(value As Decimal)
            If _terms_days = value Then GoTo endset
            _terms_days = value
            PropertyHasChanged("terms_days")
endset:
        End Set
        Get
            Return _terms_days
        End Get
    End Property
    ''' <summary>
    ''' IS_SUSPENDED is not coalesced in the query, so a NULL loads as False. The same applies to
    ''' HAS_DTORDER and LEADER.
    ''' </summary>
    <DataMember()> Public Overridable Property is_suspended As Boolean
        Set(value As Boolean)
            If _is_suspended = value Then GoTo endset
            _is_suspended = value
            PropertyHasChanged("is_suspended")
endset:
        End Set
        Get
            Return _is_suspended
        End Get
    End Property
    <DataMember()> Public Overridable Property branchno As Integer?
        Set(value As Integer?)
            If _branchno Is Nothing Then
                If value Is Nothing Then GoTo endset
            Else
                If _branchno.Equals(value) Then GoTo endset
            End If
            _branchno = value
            PropertyHasChanged("branchno")
endset:
        End Set
        Get
            Return _branchno
        End Get
    End Property
    <DataMember()> Public Overridable Property branch_name As String
        Set(value As String)
            If _branch_name Is Nothing Then
                If value Is Nothing Then GoTo endset
            Else
                If _branch_name.Equals(value) Then GoTo endset
            End If
            _branch_name = value
            PropertyHasChanged("branch_name")
endset:
        End Set
        Get
            Return _branch_name
        End Get
    End Property
    <DataMember()> Public Overridable Property has_dtorder As Boolean
        Set(value As Boolean)
            If _has_dtorder = value Then GoTo endset
            _has_dtorder = value
            PropertyHasChanged("has_dtorder")
endset:
        End Set
        Get
            Return _has_dtorder
        End Get
    End Property
    <DataMember()> Public Overridable Property leader As Boolean
        Set(value As Boolean)
            If _leader = value Then GoTo endset
            _leader = value
            PropertyHasChanged("leader")
endset:
        End Set
        Get
            Return _leader
        End Get
    End Property
    <DataMember()> Public Overridable Property nameregistered As String
        Set(value As String)
            If _nameregistered Is Nothing Then
                If value Is Nothing Then GoTo endset
            Else
                If _nameregistered.Equals(value) Then GoTo endset
            End If
            _nameregistered = value
            PropertyHasChanged("nameregistered")
endset:
        End Set
        Get
            Return _nameregistered
        End Get
    End Property
    ''' <summary>
    ''' Taken from the DBCONVERSATIONS row with the highest CONVERSATIONSNO for the customer. That
    ''' is the latest by number, not necessarily the latest by CONVERSATIONDATE, and it is not
    ''' limited by asof.
    ''' </summary>
    <DataMember()> Public Overridable Property conversationdate As Date?
        Set(value As Date?)
            ' Example: a held date and the same date with a different time are not equal, so the
            ' assignment raises conversationdate.
            If _conversationdate Is Nothing Then
                If value Is Nothing Then GoTo endset
            Else
                If _conversationdate.Equals(value) Then GoTo endset
            End If
            _conversationdate = value
            PropertyHasChanged("conversationdate")
endset:
        End Set
        Get
            Return _conversationdate
        End Get
    End Property
    <DataMember()> Public Overridable Property conversation_note As String
        Set(value As String)
            If _conversation_note Is Nothing Then
                If value Is Nothing Then GoTo endset
            Else
                If _conversation_note.Equals(value) Then GoTo endset
            End If
            _conversation_note = value
            PropertyHasChanged("conversation_note")
endset:
        End Set
        Get
            Return _conversation_note
        End Get
    End Property
    ''' <summary>
    ''' CREDITLIMIT is not coalesced in the query. A NULL credit limit loads as 0 and cannot be told
    ''' apart from a limit of 0.
    ''' </summary>
    <DataMember()> Public Overridable Property creditlimit As Decimal
        Set(value As Decimal)
            If _creditlimit = value Then GoTo endset
            _creditlimit = value
            PropertyHasChanged("creditlimit")
endset:
        End Set
        Get
            Return _creditlimit
        End Get
    End Property
    ''' <summary>
    ''' Latest DBDATE of entries with MODULE 'INV'. The three last-date CTEs read all of DBDETAIL
    ''' without the asof filter, so any of these dates can be later than asof.
    ''' </summary>
    <DataMember()> Public Overridable Property last_invoice_date As Date?
        Set(value As Date?)
            If _last_invoice_date Is Nothing Then
                If value Is Nothing Then GoTo endset
            Else
                If _last_invoice_date.Equals(value) Then GoTo endset
            End If
            _last_invoice_date = value
            PropertyHasChanged("last_invoice_date")
endset:
        End Set
        Get
            Return _last_invoice_date
        End Get
    End Property
    ''' <summary>
    ''' Latest DBDATE of entries with credit above 0 and a MODULE other than 'CRN'. Entries whose
    ''' MODULE is NULL are left out too, because &lt;&gt; against NULL is never true.
    ''' </summary>
    <DataMember()> Public Overridable Property last_payment_date As Date?
        Set(value As Date?)
            If _last_payment_date Is Nothing Then
                If value Is Nothing Then GoTo endset
            Else
                If _last_payment_date.Equals(value) Then GoTo endset
            End If
            _last_payment_date = value
            PropertyHasChanged("last_payment_date")
endset:
        End Set
        Get
            Return _last_payment_date
        End Get
    End Property
    ''' <summary>
    ''' Latest DBDATE of any DBDETAIL entry for the customer, whatever its module or amount.
    ''' </summary>
    <DataMember()> Public Overridable Property last_activity_date As Date?
        Set(value As Date?)
            If _last_activity_date Is Nothing Then
                If value Is Nothing Then GoTo endset
            Else
                If _last_activity_date.Equals(value) Then GoTo endset
            End If
            _last_activity_date = value
            PropertyHasChanged("last_activity_date")
endset:
        End Set
        Get
            Return _last_activity_date
        End Get
    End Property

    ''' <summary>
    ''' Names and types of the 40 fields, with the same spelling and order as _ToDictionary and the
    ''' loaders. The nullable types mark the fields that can be Nothing. A new column has to be
    ''' added here, in both loaders, in _ToDictionary, as a field and property, and in both SQL
    ''' texts.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' The capacity equals the number of entries, so the dictionary fills without growing.
        Dim ret As New Dictionary(Of String, Type)(40)
        ' Dictionary.Add throws ArgumentException on a repeated key, so each name may appear only
        ' once.
        ret.Add("custno", GetType(Integer?))
        ret.Add("dbcode", GetType(String))
        ret.Add("customer_name", GetType(String))
        ret.Add("is_cash_client", GetType(Boolean))
        ret.Add("is_workshop_client", GetType(Boolean))
        ret.Add("rep_empcode", GetType(String))
        ret.Add("clerk_empcode", GetType(String))
        ret.Add("is_active", GetType(Boolean))
        ' asof is a plain Date because every row carries it from the parameter. The last-date
        ' columns are Date?, because their CTEs may have no row for the customer.
        ret.Add("asof", GetType(Date))
        ret.Add("b_0", GetType(Decimal))
        ret.Add("b_7", GetType(Decimal))
        ret.Add("b_14", GetType(Decimal))
        ret.Add("b_30", GetType(Decimal))
        ret.Add("b_60", GetType(Decimal))
        ret.Add("b_90", GetType(Decimal))
        ret.Add("b_120", GetType(Decimal))
        ret.Add("b_150", GetType(Decimal))
        ret.Add("b_180", GetType(Decimal))
        ret.Add("b_total", GetType(Decimal))
        ret.Add("to_allocate", GetType(Decimal))
        ret.Add("paidby_custno", GetType(Integer?))
        ret.Add("paidby_dbcode", GetType(String))
        ret.Add("status1no", GetType(Integer?))
        ret.Add("status1description", GetType(String))
        ret.Add("status2no", GetType(Integer?))
        ret.Add("status2description", GetType(String))
        ret.Add("terms_description", GetType(String))
        ' terms_days is Decimal, matching the GetDecimal call in _FromSQLReader.
        ret.Add("terms_days", GetType(Decimal))
        ret.Add("is_suspended", GetType(Boolean))
        ret.Add("branchno", GetType(Integer?))
        ret.Add("branch_name", GetType(String))
        ret.Add("has_dtorder", GetType(Boolean))
        ret.Add("leader", GetType(Boolean))
        ret.Add("nameregistered", GetType(String))
        ret.Add("conversationdate", GetType(Date?))
        ret.Add("conversation_note", GetType(String))
        ret.Add("creditlimit", GetType(Decimal))
        ret.Add("last_invoice_date", GetType(Date?))
        ret.Add("last_payment_date", GetType(Date?))
        ret.Add("last_activity_date", GetType(Date?))
        ' A new dictionary is built on every call, so a caller may change it without affecting
        ' other callers.
        Return ret
    End Function
    ''' <summary>
    ''' Loads only the keys present in dict. A missing key leaves its field unchanged. DBNull
    ''' becomes Nothing, which means False, 0 and Date.MinValue for the Boolean, Decimal and Date
    ''' fields. Fields are written directly, so no PropertyHasChanged is raised. Each value is
    ''' assigned from Object through Visual Basic's implicit conversion. A value of an unexpected
    ''' type can therefore throw InvalidCastException partway through, leaving the earlier fields
    ''' already set.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' One variable is reused, and each TryGetValue overwrites it, so a value never carries
        ' over from one key to the next.
        Dim o As Object = Nothing

        If dict.TryGetValue("custno", o) Then
            ' Is DBNull.Value is a reference test, which works because DBNull has a single
            ' instance.
            If o Is DBNull.Value Then
                _custno = Nothing
            Else
                ' Assigning Object to a typed field compiles only with Option Strict Off and
                ' converts at run time. A boxed Integer is unboxed, and Nothing leaves the
                ' nullable empty.
                _custno = o
            End If
        End If
        If dict.TryGetValue("dbcode", o) Then
            If o Is DBNull.Value Then
                _dbcode = Nothing
            Else
                ' A String field takes any non-null value through Visual Basic's string
                ' conversion, so a boxed number arrives as its text.
                _dbcode = o
            End If
        End If
        If dict.TryGetValue("customer_name", o) Then
            If o Is DBNull.Value Then
                _customer_name = Nothing
            Else
                _customer_name = o
            End If
        End If
        If dict.TryGetValue("is_cash_client", o) Then
            If o Is DBNull.Value Then
                _is_cash_client = Nothing
            Else
                ' A boxed Boolean passes through unchanged, and a value of Nothing gives False.
                _is_cash_client = o
            End If
        End If
        If dict.TryGetValue("is_workshop_client", o) Then
            If o Is DBNull.Value Then
                _is_workshop_client = Nothing
            Else
                _is_workshop_client = o
            End If
        End If
        If dict.TryGetValue("rep_empcode", o) Then
            If o Is DBNull.Value Then
                _rep_empcode = Nothing
            Else
                _rep_empcode = o
            End If
        End If
        If dict.TryGetValue("clerk_empcode", o) Then
            If o Is DBNull.Value Then
                _clerk_empcode = Nothing
            Else
                _clerk_empcode = o
            End If
        End If
        If dict.TryGetValue("is_active", o) Then
            If o Is DBNull.Value Then
                _is_active = Nothing
            Else
                _is_active = o
            End If
        End If
        If dict.TryGetValue("asof", o) Then
            If o Is DBNull.Value Then
                _asof = Nothing
            Else
                ' A boxed Date is unboxed, while a string is parsed by Visual Basic's date
                ' conversion and throws when it cannot be parsed.
                _asof = o
            End If
        End If
        If dict.TryGetValue("b_0", o) Then
            If o Is DBNull.Value Then
                _b_0 = Nothing
            Else
                ' Decimal fields accept other boxed numbers through conversion; for example, a
                ' Double 12.5 becomes 12.5.
                _b_0 = o
            End If
        End If
        If dict.TryGetValue("b_7", o) Then
            If o Is DBNull.Value Then
                _b_7 = Nothing
            Else
                _b_7 = o
            End If
        End If
        If dict.TryGetValue("b_14", o) Then
            If o Is DBNull.Value Then
                _b_14 = Nothing
            Else
                _b_14 = o
            End If
        End If
        If dict.TryGetValue("b_30", o) Then
            If o Is DBNull.Value Then
                _b_30 = Nothing
            Else
                _b_30 = o
            End If
        End If
        If dict.TryGetValue("b_60", o) Then
            If o Is DBNull.Value Then
                _b_60 = Nothing
            Else
                _b_60 = o
            End If
        End If
        If dict.TryGetValue("b_90", o) Then
            If o Is DBNull.Value Then
                _b_90 = Nothing
            Else
                _b_90 = o
            End If
        End If
        If dict.TryGetValue("b_120", o) Then
            If o Is DBNull.Value Then
                _b_120 = Nothing
            Else
                _b_120 = o
            End If
        End If
        If dict.TryGetValue("b_150", o) Then
            If o Is DBNull.Value Then
                _b_150 = Nothing
            Else
                _b_150 = o
            End If
        End If
        If dict.TryGetValue("b_180", o) Then
            If o Is DBNull.Value Then
                _b_180 = Nothing
            Else
                _b_180 = o
            End If
        End If
        If dict.TryGetValue("b_total", o) Then
            If o Is DBNull.Value Then
                _b_total = Nothing
            Else
                _b_total = o
            End If
        End If
        If dict.TryGetValue("to_allocate", o) Then
            If o Is DBNull.Value Then
                _to_allocate = Nothing
            Else
                _to_allocate = o
            End If
        End If
        If dict.TryGetValue("paidby_custno", o) Then
            If o Is DBNull.Value Then
                _paidby_custno = Nothing
            Else
                _paidby_custno = o
            End If
        End If
        If dict.TryGetValue("paidby_dbcode", o) Then
            If o Is DBNull.Value Then
                _paidby_dbcode = Nothing
            Else
                _paidby_dbcode = o
            End If
        End If
        If dict.TryGetValue("status1no", o) Then
            If o Is DBNull.Value Then
                _status1no = Nothing
            Else
                _status1no = o
            End If
        End If
        If dict.TryGetValue("status1description", o) Then
            If o Is DBNull.Value Then
                _status1description = Nothing
            Else
                _status1description = o
            End If
        End If
        If dict.TryGetValue("status2no", o) Then
            If o Is DBNull.Value Then
                _status2no = Nothing
            Else
                _status2no = o
            End If
        End If
        If dict.TryGetValue("status2description", o) Then
            If o Is DBNull.Value Then
                _status2description = Nothing
            Else
                _status2description = o
            End If
        End If
        If dict.TryGetValue("terms_description", o) Then
            If o Is DBNull.Value Then
                _terms_description = Nothing
            Else
                _terms_description = o
            End If
        End If
        If dict.TryGetValue("terms_days", o) Then
            If o Is DBNull.Value Then
                _terms_days = Nothing
            Else
                _terms_days = o
            End If
        End If
        If dict.TryGetValue("is_suspended", o) Then
            If o Is DBNull.Value Then
                _is_suspended = Nothing
            Else
                _is_suspended = o
            End If
        End If
        If dict.TryGetValue("branchno", o) Then
            If o Is DBNull.Value Then
                _branchno = Nothing
            Else
                _branchno = o
            End If
        End If
        If dict.TryGetValue("branch_name", o) Then
            If o Is DBNull.Value Then
                _branch_name = Nothing
            Else
                _branch_name = o
            End If
        End If
        If dict.TryGetValue("has_dtorder", o) Then
            If o Is DBNull.Value Then
                _has_dtorder = Nothing
            Else
                _has_dtorder = o
            End If
        End If
        If dict.TryGetValue("leader", o) Then
            If o Is DBNull.Value Then
                _leader = Nothing
            Else
                _leader = o
            End If
        End If
        If dict.TryGetValue("nameregistered", o) Then
            If o Is DBNull.Value Then
                _nameregistered = Nothing
            Else
                _nameregistered = o
            End If
        End If
        If dict.TryGetValue("conversationdate", o) Then
            If o Is DBNull.Value Then
                _conversationdate = Nothing
            Else
                ' A boxed Date fills the Date? field, and Nothing, as _ToDictionary writes for an
                ' empty date, leaves it empty.
                _conversationdate = o
            End If
        End If
        If dict.TryGetValue("conversation_note", o) Then
            If o Is DBNull.Value Then
                _conversation_note = Nothing
            Else
                _conversation_note = o
            End If
        End If
        If dict.TryGetValue("creditlimit", o) Then
            If o Is DBNull.Value Then
                _creditlimit = Nothing
            Else
                _creditlimit = o
            End If
        End If
        If dict.TryGetValue("last_invoice_date", o) Then
            If o Is DBNull.Value Then
                _last_invoice_date = Nothing
            Else
                _last_invoice_date = o
            End If
        End If
        If dict.TryGetValue("last_payment_date", o) Then
            If o Is DBNull.Value Then
                _last_payment_date = Nothing
            Else
                _last_payment_date = o
            End If
        End If
        If dict.TryGetValue("last_activity_date", o) Then
            If o Is DBNull.Value Then
                _last_activity_date = Nothing
            Else
                _last_activity_date = o
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes all 40 fields under the same keys that _FromDictionary reads. Nullable fields without
    ''' a value go in as Nothing, not DBNull, and _FromDictionary turns Nothing back into Nothing
    ''' for them. Booleans and Decimals always carry a value, so a NULL read earlier comes back as
    ''' False or 0. The capacity of 40 matches the number of Adds.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim ret As New Dictionary(Of String, Object)(40)

        ' Value types are boxed as they are added, so the returned dictionary is a snapshot that
        ' later setter calls do not change.
        ret.Add("custno", _custno)
        ret.Add("dbcode", _dbcode)
        ret.Add("customer_name", _customer_name)
        ret.Add("is_cash_client", _is_cash_client)
        ret.Add("is_workshop_client", _is_workshop_client)
        ret.Add("rep_empcode", _rep_empcode)
        ret.Add("clerk_empcode", _clerk_empcode)
        ret.Add("is_active", _is_active)
        ' asof goes in as a Date, so a round trip through _FromDictionary returns it unchanged,
        ' including Date.MinValue on a row that was never loaded.
        ret.Add("asof", _asof)
        ret.Add("b_0", _b_0)
        ret.Add("b_7", _b_7)
        ret.Add("b_14", _b_14)
        ret.Add("b_30", _b_30)
        ret.Add("b_60", _b_60)
        ret.Add("b_90", _b_90)
        ret.Add("b_120", _b_120)
        ret.Add("b_150", _b_150)
        ret.Add("b_180", _b_180)
        ret.Add("b_total", _b_total)
        ret.Add("to_allocate", _to_allocate)
        ret.Add("paidby_custno", _paidby_custno)
        ret.Add("paidby_dbcode", _paidby_dbcode)
        ret.Add("status1no", _status1no)
        ret.Add("status1description", _status1description)
        ret.Add("status2no", _status2no)
        ret.Add("status2description", _status2description)
        ret.Add("terms_description", _terms_description)
        ret.Add("terms_days", _terms_days)
        ret.Add("is_suspended", _is_suspended)
        ret.Add("branchno", _branchno)
        ret.Add("branch_name", _branch_name)
        ret.Add("has_dtorder", _has_dtorder)
        ret.Add("leader", _leader)
        ret.Add("nameregistered", _nameregistered)
        ret.Add("conversationdate", _conversationdate)
        ret.Add("conversation_note", _conversation_note)
        ret.Add("creditlimit", _creditlimit)
        ret.Add("last_invoice_date", _last_invoice_date)
        ret.Add("last_payment_date", _last_payment_date)
        ret.Add("last_activity_date", _last_activity_date)
        ' Returns a new dictionary on each call.
        Return ret
    End Function
    ''' <summary>
    ''' Reads only the columns named in colidx, looked up by the lower-case keys written here.
    ''' Firebird reports unquoted aliases in upper case, so DBCODE, B_0 and To_Allocate arrive as
    ''' DBCODE, B_0 and TO_ALLOCATE. colidx therefore has to match names case-insensitively or be
    ''' built from lower-cased names, or these fields are never read. A NULL column sets Nothing,
    ''' which gives False or 0 for the Boolean and Decimal fields. The typed getters expect matching
    ''' column types: GetInt32 for the customer, status and branch numbers, and GetDecimal for the
    ''' bands, terms_days and creditlimit.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        ' TryGetValue rewrites i for every key, so each read uses the ordinal found for its own
        ' column.
        Dim i As Integer = 0

        ' The method reads only the reader's current row and never advances it, so the caller has
        ' to call Read before each row.
        If colidx.TryGetValue("custno", i) Then
            ' IsDBNull comes first because the typed getters cannot return a NULL column.
            If reader.IsDBNull(i) Then
                _custno = Nothing
            Else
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
                _is_cash_client = Nothing
            Else
                ' CASHCLIENT must come back as a Boolean for GetBoolean. The same holds for
                ' WORKSHOPCLIENT, AKTIEF, IS_SUSPENDED, HAS_DTORDER and LEADER.
                _is_cash_client = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("is_workshop_client", i) Then
            If reader.IsDBNull(i) Then
                _is_workshop_client = Nothing
            Else
                _is_workshop_client = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("rep_empcode", i) Then
            If reader.IsDBNull(i) Then
                _rep_empcode = Nothing
            Else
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
                _is_active = Nothing
            Else
                _is_active = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("asof", i) Then
            If reader.IsDBNull(i) Then
                _asof = Nothing
            Else
                ' asof is cast to date in the query, so GetDateTime returns a value at midnight.
                _asof = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("b_0", i) Then
            If reader.IsDBNull(i) Then
                _b_0 = Nothing
            Else
                ' Every band column is coalesced to 0 in the query, so the NULL branch is reached
                ' only if the query stops coalescing it.
                _b_0 = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("b_7", i) Then
            If reader.IsDBNull(i) Then
                _b_7 = Nothing
            Else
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
                ' B_TOTAL is the difference of two coalesced sums, so it is not NULL either.
                _b_total = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("to_allocate", i) Then
            If reader.IsDBNull(i) Then
                _to_allocate = Nothing
            Else
                _to_allocate = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("paidby_custno", i) Then
            If reader.IsDBNull(i) Then
                _paidby_custno = Nothing
            Else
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
                ' terms_days is coalesced in the query, so a customer without terms reads 0 here.
                _terms_days = reader.GetDecimal(i)
            End If
        End If
        ' IS_SUSPENDED has no alias, so its column name is the source column name, which equals
        ' the field name apart from case. BRANCHNO, BRANCH_NAME, HAS_DTORDER, LEADER,
        ' NAMEREGISTERED, CONVERSATIONDATE and CREDITLIMIT are matched the same way.
        If colidx.TryGetValue("is_suspended", i) Then
            If reader.IsDBNull(i) Then
                _is_suspended = Nothing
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
                _has_dtorder = Nothing
            Else
                _has_dtorder = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("leader", i) Then
            If reader.IsDBNull(i) Then
                _leader = Nothing
            Else
                _leader = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("nameregistered", i) Then
            If reader.IsDBNull(i) Then
                _nameregistered = Nothing
            Else
                _nameregistered = reader.GetString(i)
            End If
        End If
        ' CONVERSATIONDATE comes from last_conv, the left-joined conversation row, so it is NULL
        ' for customers with no conversations.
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
                ' conversation_note is the alias given to NOTA.
                _conversation_note = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("creditlimit", i) Then
            If reader.IsDBNull(i) Then
                _creditlimit = Nothing
            Else
                ' CREDITLIMIT is read with GetDecimal, so its column must be a numeric type that
                ' the provider returns as Decimal.
                _creditlimit = reader.GetDecimal(i)
            End If
        End If
        ' The three last-date columns keep the names given in their CTEs, which already match the
        ' field names.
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
        If colidx.TryGetValue("last_activity_date", i) Then
            If reader.IsDBNull(i) Then
                _last_activity_date = Nothing
            Else
                _last_activity_date = reader.GetDateTime(i)
            End If
        End If
    End Sub
    <IgnoreDataMember()> Public Overrides ReadOnly Property __SQL_Select_All As String
        Get
            ' Each DBDETAIL row dated up to @asofp yields DEBIT minus allocations for every band
            ' whose test it meets, credit minus allocations as ToAllocate, and its full DEBIT
            ' minus allocations as b_total, and the outer select sums these per custno. Example:
            ' an entry 3 days before asof with DEBIT 100 and allocations 40 adds 60 to b_7, to b_0
            ' and to the summed b_total. An entry with a NULL DEBIT or allocations gives a NULL
            ' difference, which SUM skips.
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
  DBDETAIL.DBDATE between (dateadd(month,-1, @asofp)+1) and (dateadd(month,0, @asofp)+0)  
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_0,     
  
  iif(
  DBDETAIL.DBDATE between (dateadd(month,-2, @asofp)+1) and (dateadd(month,-1, @asofp)+0)  
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_30,  
  
  iif(
  DBDETAIL.DBDATE between (dateadd(month,-3, @asofp)+1) and (dateadd(month,-2, @asofp)+0)  
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_60,
  
  iif(
  DBDETAIL.DBDATE between (dateadd(month,-4, @asofp)+1) and (dateadd(month,-3, @asofp)+0) 
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_90,
  
  iif(
  DBDETAIL.DBDATE between (dateadd(month,-5, @asofp)+1) and (dateadd(month,-4, @asofp)+0)  
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_120,
  
  iif(
  DBDETAIL.DBDATE between (dateadd(month,-6, @asofp)+1) and (dateadd(month,-5, @asofp)+0)  
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_150,   
  
  iif(
  DBDETAIL.DBDATE <= dateadd(month,-6, @asofp)   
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
--GROUP BY 
--DBMASTER.custno,DBMASTER.DBCODE,DBMASTER.name,DBMASTER.CASHCLIENT,DBMASTER.WORKSHOPCLIENT,DBMASTER.AKTIEF
]]></sql>.Value
        End Get
    End Property
    ''' <summary>
    ''' The same query text wrapped in SELECT count(*). Any change to __SQL_Select_All has to be
    ''' copied here too, or the count will not match the number of rows that query returns.
    ''' </summary>
    <IgnoreDataMember()> Public Overrides ReadOnly Property __SQL_Count_All As String
        Get
            ' detailgrouped and the CTEs give at most one row per custno and are left-joined, so
            ' @asofp changes the banded values but not how many rows match. The text still refers
            ' to @asofp, so the parameter has to be bound for the count as well.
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
  DBDETAIL.DBDATE between (dateadd(month,-1, @asofp)+1) and (dateadd(month,0, @asofp)+0)  
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_0,     
  
  iif(
  DBDETAIL.DBDATE between (dateadd(month,-2, @asofp)+1) and (dateadd(month,-1, @asofp)+0)  
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_30,  
  
  iif(
  DBDETAIL.DBDATE between (dateadd(month,-3, @asofp)+1) and (dateadd(month,-2, @asofp)+0)  
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_60,
  
  iif(
  DBDETAIL.DBDATE between (dateadd(month,-4, @asofp)+1) and (dateadd(month,-3, @asofp)+0) 
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_90,
  
  iif(
  DBDETAIL.DBDATE between (dateadd(month,-5, @asofp)+1) and (dateadd(month,-4, @asofp)+0)  
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_120,
  
  iif(
  DBDETAIL.DBDATE between (dateadd(month,-6, @asofp)+1) and (dateadd(month,-5, @asofp)+0)  
  ,(DBDETAIL.DEBIT - DBDETAIL.allocations),0) as b_150,   
  
  iif(
  DBDETAIL.DBDATE <= dateadd(month,-6, @asofp)   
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
--GROUP BY 
--DBMASTER.custno,DBMASTER.DBCODE,DBMASTER.name,DBMASTER.CASHCLIENT,DBMASTER.WORKSHOPCLIENT,DBMASTER.AKTIEF
)]]></sql>.Value
        End Get
    End Property

End Class
End Namespace
