' Holds one row of a payments query that joins each payment to its customer and to branch, editing
' employee, project, currency and finance-provider names, and supplies the SQL that lists and
' counts those rows. Rows come in through _FromSQLReader, which reads typed columns at ordinals
' the caller maps by name, or through _FromDictionary. Rows go out through _ToDictionary under the
' same 32 lower-case keys. Both loaders write backing fields directly, while each property setter
' compares old and new values and calls the inherited PropertyHasChanged only on a real change.
' Decimal amounts are not nullable, so a null amount from either source becomes 0.
Imports System.Xml.Linq
Imports System.Data
Imports System.Runtime.Serialization

Namespace Queries
''' <summary>
''' Query record for payments joined to their customer and to the branch, editing employee, project,
''' currency and finance provider names. It names no table and no primary key. Only the property
''' setters raise PropertyHasChanged; the loaders below set fields silently.
''' </summary>
Public Class customer_payment_lookup
    Inherits DDBaseGeneric(Of customer_payment_lookup)

#Region " Declarations "
    ''' <summary>
    ''' Fixed literal. It is not computed from the SQL, so editing the queries leaves it unchanged.
    ''' </summary>
    <IgnoreDataMember> _
    Public ReadOnly Property __qhash As String
        Get
            ' The same string comes back on every read. IgnoreDataMember keeps it out of
            ' data-contract serialization, as it does for every double-underscore member here.
            Return "dabad570a5ec1a5626e131bd297e1253eeb59152"
        End Get
    End Property

    ''' <summary>
    ''' Nothing, since rows come from the joined query rather than a single table.
    ''' </summary>
    <IgnoreDataMember> _
    Public Overrides ReadOnly Property __table As String
        Get
            ' Returned on every read with no field behind it, so no assignment or load can change
            ' it.
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Always Nothing. The setter discards any value, so assigning a key has no effect.
    ''' </summary>
    <IgnoreDataMember> _
    Public Overrides Property __primarykey As Object
        Get
            ' The getter reads no field, so a value passed to the setter is never seen again.
            ' Reading right after assigning 42 still gives Nothing.
            Return Nothing
        End Get
        Set(value As Object)
            'N/A  
        End Set
    End Property
    ''' <summary>
    ''' Returns an empty string, where __table and __primarykey return Nothing.
    ''' </summary>
    <IgnoreDataMember> _
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            ' Because it is empty rather than Nothing, it can be concatenated or compared without
            ' a null check, but it names no column.
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Backing field for paymentno. It starts as Nothing and is written only by the setter,
    ''' _FromDictionary and _FromSQLReader.
    ''' </summary>
    Private _paymentno As Integer?

    <DataMember()> _
   Public Overridable Property paymentno() As Integer?
        Get
            ' Returns the nullable as stored. Callers must check HasValue before reading Value,
            ' which throws InvalidOperationException when empty.
            Return _paymentno
        End Get
        Set(ByVal value As Integer?)
            ' A change is raised only when the value differs. Setting Nothing over Nothing, or the
            ' same number again, raises nothing.
            Dim hasChanged As Boolean = False
            ' Nothing over Nothing leaves hasChanged False. Nothing over 12 sets it True and
            ' clears the field.
            If Not value.HasValue Then
                If _paymentno.HasValue Then hasChanged = True
            Else
                ' Equals is False when the stored value has none, so setting 5 over Nothing counts
                ' as a change.
                If Not value.Equals(_paymentno) Then hasChanged = True
            End If
            If hasChanged Then
                ' The field is assigned before PropertyHasChanged runs, so anything that call
                ' triggers and that reads paymentno sees the new value. Swapping the two lines
                ' would show it the old one.
                _paymentno = value
                ' The name is a string literal, so renaming the property without editing this text
                ' would report changes under the old name.
                PropertyHasChanged("paymentno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Backing field for amttendered. As a Decimal it holds 0 on a new instance, the same value a
    ''' null column loads as.
    ''' </summary>
    Private _amttendered As Decimal

    <DataMember()> _
   Public Overridable Property amttendered() As Decimal
        Get
            Return _amttendered
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            ' Decimal equality is numeric, so 1.0 and 1.00 are equal. Setting 1.00 over 1.0 raises
            ' nothing and keeps 1.0 with its original scale.
            If Not _amttendered = value Then
                ' For example, 20.00 over 0 sets this flag, but 0 over 0 does not, so setting an
                ' amount to 0 on a fresh instance raises nothing.
                hasChanged = True
            End If
            If hasChanged Then
                _amttendered = value
                PropertyHasChanged("amttendered")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Backing field for auditno, kept nullable so that an absent number stays distinct from 0.
    ''' </summary>
    Private _auditno As Integer?

    <DataMember()> _
   Public Overridable Property auditno() As Integer?
        Get
            Return _auditno
        End Get
        Set(ByVal value As Integer?)
            Dim hasChanged As Boolean = False
            If Not value.HasValue Then
                ' Clearing 15 to Nothing counts as a change and stores Nothing. Clearing a value
                ' that is already empty raises nothing.
                If _auditno.HasValue Then hasChanged = True
            Else
                ' With a value, 15 over 15 compares equal and raises nothing, while 15 over 16
                ' raises once and stores 16.
                If Not value.Equals(_auditno) Then hasChanged = True
            End If
            If hasChanged Then
                _auditno = value
                PropertyHasChanged("auditno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Backing field for cashamount. No setter in this class checks sign or range, so a negative
    ''' value is stored as given.
    ''' </summary>
    Private _cashamount As Decimal

    <DataMember()> _
   Public Overridable Property cashamount() As Decimal
        Get
            Return _cashamount
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            ' Each amount setter stands alone. Changing cashamount recomputes no other amount,
            ' such as changegiven or amttendered.
            If Not _cashamount = value Then
                hasChanged = True
            End If
            If hasChanged Then
                _cashamount = value
                PropertyHasChanged("cashamount")
            End If
        End Set
    End Property

    Private _changegiven As Decimal

    <DataMember()> _
   Public Overridable Property changegiven() As Decimal
        Get
            Return _changegiven
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            ' The test is plain inequality, so 3.5 over 3.50 raises nothing, while 3.5 over 3.4999
            ' raises once and stores 3.4999.
            If Not _changegiven = value Then
                hasChanged = True
            End If
            If hasChanged Then
                _changegiven = value
                PropertyHasChanged("changegiven")
            End If
        End Set
    End Property

    Private _chequeamount As Decimal

    <DataMember()> _
   Public Overridable Property chequeamount() As Decimal
        Get
            Return _chequeamount
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            ' Setting the same amount twice in a row raises at most one notification, because the
            ' second call finds the field already equal.
            If Not _chequeamount = value Then
                hasChanged = True
            End If
            If hasChanged Then
                _chequeamount = value
                PropertyHasChanged("chequeamount")
            End If
        End Set
    End Property

    Private _creditcardamount As Decimal

    <DataMember()> _
   Public Overridable Property creditcardamount() As Decimal
        Get
            Return _creditcardamount
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            ' The value is kept exactly as given. Nothing rounds it to currency places, so 10.005
            ' stays 10.005.
            If Not _creditcardamount = value Then
                hasChanged = True
            End If
            If hasChanged Then
                _creditcardamount = value
                PropertyHasChanged("creditcardamount")
            End If
        End Set
    End Property

    Private _debitcardamount As Decimal

    <DataMember()> _
   Public Overridable Property debitcardamount() As Decimal
        Get
            Return _debitcardamount
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            ' Decimal zero compares equal whatever its scale, so 0.00 over 0 raises nothing.
            If Not _debitcardamount = value Then
                hasChanged = True
            End If
            If hasChanged Then
                _debitcardamount = value
                PropertyHasChanged("debitcardamount")
            End If
        End Set
    End Property

    Private _directbankamount As Decimal

    <DataMember()> _
   Public Overridable Property directbankamount() As Decimal
        Get
            Return _directbankamount
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            ' Unlike the nullable setters, this one needs no separate Nothing branch. A Decimal
            ' cannot hold Nothing, and assigning Nothing to the property passes 0 in as value.
            If Not _directbankamount = value Then
                hasChanged = True
            End If
            If hasChanged Then
                _directbankamount = value
                PropertyHasChanged("directbankamount")
            End If
        End Set
    End Property

    Private _loyaltyamount As Decimal

    <DataMember()> _
   Public Overridable Property loyaltyamount() As Decimal
        Get
            Return _loyaltyamount
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            ' For example, setting loyaltyamount to Nothing on an instance holding 8 stores 0 and
            ' raises a change. Doing it again raises nothing.
            If Not _loyaltyamount = value Then
                hasChanged = True
            End If
            If hasChanged Then
                _loyaltyamount = value
                PropertyHasChanged("loyaltyamount")
            End If
        End Set
    End Property

    Private _otheramount As Decimal

    <DataMember()> _
   Public Overridable Property otheramount() As Decimal
        Get
            Return _otheramount
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            ' Comparison is exact across the whole Decimal range with no tolerance, so
            ' 0.0000000001 over 0 is a change.
            If Not _otheramount = value Then
                hasChanged = True
            End If
            If hasChanged Then
                _otheramount = value
                PropertyHasChanged("otheramount")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Backing field for reference. Nothing and an empty string are both possible and stay
    ''' distinct, whether the value is set here or loaded.
    ''' </summary>
    Private _reference As String

    <DataMember()> _
   Public Overridable Property reference() As String
        Get
            Return _reference
        End Get
        Set(ByVal value As String)
            Dim hasChanged As Boolean = False
            ' String comparison is ordinal and case-sensitive, so "abc" over "ABC" counts as a
            ' change. An empty string over Nothing also counts as a change, since the two are not
            ' treated as equal.
            If value Is Nothing Then
                ' Nothing over an empty string counts as a change. Nothing over Nothing does not.
                If Not _reference Is Nothing Then hasChanged = True
            Else
                If Not value.Equals(_reference) Then hasChanged = True
            End If
            If hasChanged Then
                _reference = value
                PropertyHasChanged("reference")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Backing field for tillno. It is nullable, so an absent till number is Nothing rather than 0.
    ''' </summary>
    Private _tillno As Integer?

    <DataMember()> _
   Public Overridable Property tillno() As Integer?
        Get
            Return _tillno
        End Get
        Set(ByVal value As Integer?)
            Dim hasChanged As Boolean = False
            If Not value.HasValue Then
                If _tillno.HasValue Then hasChanged = True
            Else
                If Not value.Equals(_tillno) Then hasChanged = True
            End If
            If hasChanged Then
                _tillno = value
                PropertyHasChanged("tillno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Backing field for transactiondate. The reader path stores what GetDateTime returns, and the
    ''' dictionary path stores what CType makes of the stored object.
    ''' </summary>
    Private _transactiondate As Date?

    <DataMember()> _
   Public Overridable Property transactiondate() As Date?
        Get
            ' Callers must test HasValue first, because reading Value of an empty date throws
            ' InvalidOperationException.
            Return _transactiondate
        End Get
        Set(ByVal value As Date?)
            Dim hasChanged As Boolean = False
            If Not value.HasValue Then
                If _transactiondate.HasValue Then hasChanged = True
            Else
                ' Date equality compares ticks only and ignores Kind. The same ticks marked Utc
                ' over ones marked Local raise nothing and keep the old Kind, while a one-tick
                ' difference counts as a change.
                If Not value.Equals(_transactiondate) Then hasChanged = True
            End If
            If hasChanged Then
                _transactiondate = value
                PropertyHasChanged("transactiondate")
            End If
        End Set
    End Property

    Private _voucheramount As Decimal

    <DataMember()> _
   Public Overridable Property voucheramount() As Decimal
        Get
            Return _voucheramount
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            ' The voucher amount is not checked against any other amount or total when it is set.
            If Not _voucheramount = value Then
                hasChanged = True
            End If
            If hasChanged Then
                _voucheramount = value
                PropertyHasChanged("voucheramount")
            End If
        End Set
    End Property

    ''' <summary>
    ''' invoiceno, salesorderno and jobcardno are independent nullable fields. Nothing here requires
    ''' any of them to be set, or only one of them.
    ''' </summary>
    Private _invoiceno As Integer?

    <DataMember()> _
   Public Overridable Property invoiceno() As Integer?
        Get
            Return _invoiceno
        End Get
        Set(ByVal value As Integer?)
            Dim hasChanged As Boolean = False
            If Not value.HasValue Then
                If _invoiceno.HasValue Then hasChanged = True
            Else
                If Not value.Equals(_invoiceno) Then hasChanged = True
            End If
            If hasChanged Then
                _invoiceno = value
                PropertyHasChanged("invoiceno")
            End If
        End Set
    End Property

    Private _salesorderno As Integer?

    <DataMember()> _
   Public Overridable Property salesorderno() As Integer?
        Get
            Return _salesorderno
        End Get
        Set(ByVal value As Integer?)
            Dim hasChanged As Boolean = False
            If Not value.HasValue Then
                If _salesorderno.HasValue Then hasChanged = True
            Else
                ' For example, 88 over 87 raises once. Setting 88 again then finds the values
                ' equal and raises nothing.
                If Not value.Equals(_salesorderno) Then hasChanged = True
            End If
            If hasChanged Then
                _salesorderno = value
                PropertyHasChanged("salesorderno")
            End If
        End Set
    End Property

    Private _jobcardno As Integer?

    <DataMember()> _
   Public Overridable Property jobcardno() As Integer?
        Get
            Return _jobcardno
        End Get
        Set(ByVal value As Integer?)
            Dim hasChanged As Boolean = False
            If Not value.HasValue Then
                If _jobcardno.HasValue Then hasChanged = True
            Else
                ' Like the other nullable setters, this branch compares through Equals, so numbers
                ' are matched by value and not by reference.
                If Not value.Equals(_jobcardno) Then hasChanged = True
            End If
            If hasChanged Then
                _jobcardno = value
                PropertyHasChanged("jobcardno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Backing field for description, kept exactly as loaded. No path trims it, so padded text
    ''' keeps its trailing spaces.
    ''' </summary>
    Private _description As String

    <DataMember()> _
   Public Overridable Property description() As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If Not _description Is Nothing Then hasChanged = True
            Else
                ' Ordinal comparison means "Note " over "Note" is a change, because the trailing
                ' space counts.
                If Not value.Equals(_description) Then hasChanged = True
            End If
            If hasChanged Then
                _description = value
                PropertyHasChanged("description")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Backing field for settlement_discount_amt, a plain Decimal like the other amounts, so null
    ''' loads as 0.
    ''' </summary>
    Private _settlement_discount_amt As Decimal

    <DataMember()> _
   Public Overridable Property settlement_discount_amt() As Decimal
        Get
            Return _settlement_discount_amt
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            If Not _settlement_discount_amt = value Then
                hasChanged = True
            End If
            If hasChanged Then
                _settlement_discount_amt = value
                PropertyHasChanged("settlement_discount_amt")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Backing field for currency_roe_default. A null column loads as 0, and Decimal division by 0
    ''' throws DivideByZeroException, so code that divides by this value must check for 0.
    ''' </summary>
    Private _currency_roe_default As Decimal

    <DataMember()> _
   Public Overridable Property currency_roe_default() As Decimal
        Get
            Return _currency_roe_default
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            If Not _currency_roe_default = value Then
                hasChanged = True
            End If
            If hasChanged Then
                _currency_roe_default = value
                PropertyHasChanged("currency_roe_default")
            End If
        End Set
    End Property

    Private _amount_3rdparty_finance As Decimal

    <DataMember()> _
   Public Overridable Property amount_3rdparty_finance() As Decimal
        Get
            Return _amount_3rdparty_finance
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            If Not _amount_3rdparty_finance = value Then
                hasChanged = True
            End If
            If hasChanged Then
                _amount_3rdparty_finance = value
                PropertyHasChanged("amount_3rdparty_finance")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored apart from amount_3rdparty_finance. No setter derives this fee from that amount or
    ''' the other way round.
    ''' </summary>
    Private _amount_3rdparty_finance_fee As Decimal

    <DataMember()> _
   Public Overridable Property amount_3rdparty_finance_fee() As Decimal
        Get
            Return _amount_3rdparty_finance_fee
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            If Not _amount_3rdparty_finance_fee = value Then
                hasChanged = True
            End If
            If hasChanged Then
                _amount_3rdparty_finance_fee = value
                PropertyHasChanged("amount_3rdparty_finance_fee")
            End If
        End Set
    End Property

    Private _amount_cancellation_fee As Decimal

    <DataMember()> _
   Public Overridable Property amount_cancellation_fee() As Decimal
        Get
            Return _amount_cancellation_fee
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            ' The cancellation fee is compared and stored like every other amount, with no link to
            ' the payment totals.
            If Not _amount_cancellation_fee = value Then
                hasChanged = True
            End If
            If hasChanged Then
                _amount_cancellation_fee = value
                PropertyHasChanged("amount_cancellation_fee")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Backing field for unique_id. Its setter compares ordinally, so values that differ only in
    ''' case count as different.
    ''' </summary>
    Private _unique_id As String

    <DataMember()> _
   Public Overridable Property unique_id() As String
        Get
            Return _unique_id
        End Get
        Set(ByVal value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If Not _unique_id Is Nothing Then hasChanged = True
            Else
                If Not value.Equals(_unique_id) Then hasChanged = True
            End If
            If hasChanged Then
                _unique_id = value
                PropertyHasChanged("unique_id")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Backing field for custno. Rows from __SQL_Select_All always carry a number here, because the
    ''' inner join on CUSTNO excludes nulls, but a dictionary load or the setter can still leave it
    ''' Nothing.
    ''' </summary>
    Private _custno As Integer?

    <DataMember()> _
   Public Overridable Property custno() As Integer?
        Get
            Return _custno
        End Get
        Set(ByVal value As Integer?)
            Dim hasChanged As Boolean = False
            If Not value.HasValue Then
                If _custno.HasValue Then hasChanged = True
            Else
                If Not value.Equals(_custno) Then hasChanged = True
            End If
            If hasChanged Then
                _custno = value
                PropertyHasChanged("custno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Backing field for branch_name. It loads as Nothing whenever the left join to C_BRANCHES
    ''' finds no branch.
    ''' </summary>
    Private _branch_name As String

    <DataMember()> _
   Public Overridable Property branch_name() As String
        Get
            Return _branch_name
        End Get
        Set(ByVal value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If Not _branch_name Is Nothing Then hasChanged = True
            Else
                If Not value.Equals(_branch_name) Then hasChanged = True
            End If
            If hasChanged Then
                _branch_name = value
                PropertyHasChanged("branch_name")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Backing field for edit_empcode, which the query fills from EMPLOYEES.EMPCODE matched on
    ''' USEREDIT. A payment with no match loads it as Nothing.
    ''' </summary>
    Private _edit_empcode As String

    <DataMember()> _
   Public Overridable Property edit_empcode() As String
        Get
            Return _edit_empcode
        End Get
        Set(ByVal value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If Not _edit_empcode Is Nothing Then hasChanged = True
            Else
                If Not value.Equals(_edit_empcode) Then hasChanged = True
            End If
            If hasChanged Then
                _edit_empcode = value
                PropertyHasChanged("edit_empcode")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Backing field for project_name. It loads as Nothing when PROJECTNO matches no C_PROJECTS
    ''' row.
    ''' </summary>
    Private _project_name As String

    <DataMember()> _
   Public Overridable Property project_name() As String
        Get
            Return _project_name
        End Get
        Set(ByVal value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If Not _project_name Is Nothing Then hasChanged = True
            Else
                If Not value.Equals(_project_name) Then hasChanged = True
            End If
            If hasChanged Then
                _project_name = value
                PropertyHasChanged("project_name")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Backing field for iso_currency_code, stored as text with no check of its length or letters.
    ''' </summary>
    Private _iso_currency_code As String

    <DataMember()> _
   Public Overridable Property iso_currency_code() As String
        Get
            Return _iso_currency_code
        End Get
        Set(ByVal value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If Not _iso_currency_code Is Nothing Then hasChanged = True
            Else
                If Not value.Equals(_iso_currency_code) Then hasChanged = True
            End If
            If hasChanged Then
                _iso_currency_code = value
                PropertyHasChanged("iso_currency_code")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Backing field for name_3rdparty_finance, filled from INV_3RDPARTY_FINANCE.NAME matched on
    ''' FINANCE_3RDPARTYNO. Unmatched payments load it as Nothing.
    ''' </summary>
    Private _name_3rdparty_finance As String

    <DataMember()> _
   Public Overridable Property name_3rdparty_finance() As String
        Get
            Return _name_3rdparty_finance
        End Get
        Set(ByVal value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If Not _name_3rdparty_finance Is Nothing Then hasChanged = True
            Else
                If Not value.Equals(_name_3rdparty_finance) Then hasChanged = True
            End If
            If hasChanged Then
                _name_3rdparty_finance = value
                PropertyHasChanged("name_3rdparty_finance")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Backing field for customer_name, taken from DBMASTER.NAME. The inner join guarantees a
    ''' customer row, but the name still loads as Nothing if that column is null.
    ''' </summary>
    Private _customer_name As String

    <DataMember()> _
   Public Overridable Property customer_name() As String
        Get
            Return _customer_name
        End Get
        Set(ByVal value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If Not _customer_name Is Nothing Then hasChanged = True
            Else
                If Not value.Equals(_customer_name) Then hasChanged = True
            End If
            If hasChanged Then
                _customer_name = value
                PropertyHasChanged("customer_name")
            End If
        End Set
    End Property


#End Region

    ''' <summary>
    ''' Name-to-type map of the same 32 fields that _ToDictionary writes and _FromDictionary reads,
    ''' so all three must be kept in step. Amounts are plain Decimal, matching fields that hold 0
    ''' where the source is null.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, System.Type)
        ' Capacity 32 equals the number of entries, so filling the map needs no resize.
        Dim sch As New Dictionary(Of String, System.Type)(32)
        ' The nullable entries mark the fields that can be empty. Decimal entries mark fields that
        ' hold 0 where the source was null.
        sch("paymentno") = GetType(Integer?)
        sch("amttendered") = GetType(Decimal)
        sch("auditno") = GetType(Integer?)
        sch("cashamount") = GetType(Decimal)
        sch("changegiven") = GetType(Decimal)
        sch("chequeamount") = GetType(Decimal)
        sch("creditcardamount") = GetType(Decimal)
        sch("debitcardamount") = GetType(Decimal)
        sch("directbankamount") = GetType(Decimal)
        sch("loyaltyamount") = GetType(Decimal)
        sch("otheramount") = GetType(Decimal)
        sch("reference") = GetType(String)
        sch("tillno") = GetType(Integer?)
        ' Date? matches the transactiondate field, which the reader path fills through
        ' GetDateTime.
        sch("transactiondate") = GetType(Date?)
        sch("voucheramount") = GetType(Decimal)
        sch("invoiceno") = GetType(Integer?)
        sch("salesorderno") = GetType(Integer?)
        sch("jobcardno") = GetType(Integer?)
        sch("description") = GetType(String)
        sch("settlement_discount_amt") = GetType(Decimal)
        sch("currency_roe_default") = GetType(Decimal)
        sch("amount_3rdparty_finance") = GetType(Decimal)
        sch("amount_3rdparty_finance_fee") = GetType(Decimal)
        sch("amount_cancellation_fee") = GetType(Decimal)
        sch("unique_id") = GetType(String)
        sch("custno") = GetType(Integer?)
        sch("branch_name") = GetType(String)
        sch("edit_empcode") = GetType(String)
        sch("project_name") = GetType(String)
        sch("iso_currency_code") = GetType(String)
        sch("name_3rdparty_finance") = GetType(String)
        sch("customer_name") = GetType(String)
        ' Each call returns a new dictionary, so a caller can change it without affecting later
        ' calls.
        Return sch
    End Function
    ''' <summary>
    ''' Keys are the lower-case field names, matched by the dictionary's own comparer. An absent key
    ''' leaves the field unchanged, and DBNull clears it. Backing fields are written directly, so no
    ''' PropertyHasChanged is raised for anything loaded this way.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' tmp is reused for every key. Each TryGetValue overwrites it, so no value carries over
        ' from one field to the next.
        Dim tmp As Object = Nothing
        Dim tmp_integer As Integer? = Nothing
        If dict.TryGetValue("paymentno", tmp) Then
            If tmp Is DBNull.Value Then
                ' DBNull.Value is a single shared instance, so the Is test finds it by reference.
                _paymentno = Nothing
            Else
                ' A key holding Nothing rather than DBNull also ends up empty, because CType of
                ' Nothing to Integer? gives Nothing. This is how an empty nullable written by
                ' _ToDictionary is restored.
                _paymentno = CType(tmp, Integer?)
            End If
        End If
        If dict.TryGetValue("amttendered", tmp) Then
            If tmp Is DBNull.Value Then
                ' DBNull on a Decimal field stores 0, not a null, as with every amount in this
                ' method.
                _amttendered = Nothing
            Else
                _amttendered = CType(tmp, Decimal)
            End If
        End If
        If dict.TryGetValue("auditno", tmp) Then
            If tmp Is DBNull.Value Then
                _auditno = Nothing
            Else
                _auditno = CType(tmp, Integer?)
            End If
        End If
        If dict.TryGetValue("cashamount", tmp) Then
            If tmp Is DBNull.Value Then
                _cashamount = Nothing
            Else
                ' CType from Object to Decimal runs VB's runtime conversion. An Integer or Double
                ' is converted, a key present with Nothing stores 0, and a string that is not a
                ' number throws InvalidCastException.
                _cashamount = CType(tmp, Decimal)
            End If
        End If
        If dict.TryGetValue("changegiven", tmp) Then
            If tmp Is DBNull.Value Then
                _changegiven = Nothing
            Else
                _changegiven = CType(tmp, Decimal)
            End If
        End If
        If dict.TryGetValue("chequeamount", tmp) Then
            If tmp Is DBNull.Value Then
                _chequeamount = Nothing
            Else
                _chequeamount = CType(tmp, Decimal)
            End If
        End If
        If dict.TryGetValue("creditcardamount", tmp) Then
            If tmp Is DBNull.Value Then
                _creditcardamount = Nothing
            Else
                _creditcardamount = CType(tmp, Decimal)
            End If
        End If
        If dict.TryGetValue("debitcardamount", tmp) Then
            If tmp Is DBNull.Value Then
                _debitcardamount = Nothing
            Else
                _debitcardamount = CType(tmp, Decimal)
            End If
        End If
        If dict.TryGetValue("directbankamount", tmp) Then
            If tmp Is DBNull.Value Then
                _directbankamount = Nothing
            Else
                _directbankamount = CType(tmp, Decimal)
            End If
        End If
        If dict.TryGetValue("loyaltyamount", tmp) Then
            If tmp Is DBNull.Value Then
                _loyaltyamount = Nothing
            Else
                _loyaltyamount = CType(tmp, Decimal)
            End If
        End If
        If dict.TryGetValue("otheramount", tmp) Then
            If tmp Is DBNull.Value Then
                _otheramount = Nothing
            Else
                _otheramount = CType(tmp, Decimal)
            End If
        End If
        If dict.TryGetValue("reference", tmp) Then
            If tmp Is DBNull.Value Then
                _reference = Nothing
            Else
                ' CType to String turns other value types into their text rather than failing, and
                ' Nothing stays Nothing.
                _reference = CType(tmp, String)
            End If
        End If
        If dict.TryGetValue("tillno", tmp) Then
            If tmp Is DBNull.Value Then
                _tillno = Nothing
            Else
                _tillno = CType(tmp, Integer?)
            End If
        End If
        Dim tmp_date As Date? = Nothing
        If dict.TryGetValue("transactiondate", tmp) Then
            If tmp Is DBNull.Value Then
                _transactiondate = Nothing
            Else
                ' A boxed Date unwraps into the nullable, so a date written by _ToDictionary
                ' restores with the same ticks and Kind.
                _transactiondate = CType(tmp, Date?)
            End If
        End If
        If dict.TryGetValue("voucheramount", tmp) Then
            If tmp Is DBNull.Value Then
                _voucheramount = Nothing
            Else
                _voucheramount = CType(tmp, Decimal)
            End If
        End If
        If dict.TryGetValue("invoiceno", tmp) Then
            If tmp Is DBNull.Value Then
                _invoiceno = Nothing
            Else
                _invoiceno = CType(tmp, Integer?)
            End If
        End If
        If dict.TryGetValue("salesorderno", tmp) Then
            If tmp Is DBNull.Value Then
                _salesorderno = Nothing
            Else
                _salesorderno = CType(tmp, Integer?)
            End If
        End If
        If dict.TryGetValue("jobcardno", tmp) Then
            If tmp Is DBNull.Value Then
                _jobcardno = Nothing
            Else
                _jobcardno = CType(tmp, Integer?)
            End If
        End If
        If dict.TryGetValue("description", tmp) Then
            If tmp Is DBNull.Value Then
                _description = Nothing
            Else
                _description = CType(tmp, String)
            End If
        End If
        If dict.TryGetValue("settlement_discount_amt", tmp) Then
            If tmp Is DBNull.Value Then
                _settlement_discount_amt = Nothing
            Else
                _settlement_discount_amt = CType(tmp, Decimal)
            End If
        End If
        If dict.TryGetValue("currency_roe_default", tmp) Then
            If tmp Is DBNull.Value Then
                _currency_roe_default = Nothing
            Else
                _currency_roe_default = CType(tmp, Decimal)
            End If
        End If
        If dict.TryGetValue("amount_3rdparty_finance", tmp) Then
            If tmp Is DBNull.Value Then
                _amount_3rdparty_finance = Nothing
            Else
                ' When the dictionary came from _ToDictionary, this key holds a boxed Decimal, so
                ' the conversion simply unwraps it.
                _amount_3rdparty_finance = CType(tmp, Decimal)
            End If
        End If
        If dict.TryGetValue("amount_3rdparty_finance_fee", tmp) Then
            If tmp Is DBNull.Value Then
                _amount_3rdparty_finance_fee = Nothing
            Else
                _amount_3rdparty_finance_fee = CType(tmp, Decimal)
            End If
        End If
        If dict.TryGetValue("amount_cancellation_fee", tmp) Then
            If tmp Is DBNull.Value Then
                _amount_cancellation_fee = Nothing
            Else
                _amount_cancellation_fee = CType(tmp, Decimal)
            End If
        End If
        If dict.TryGetValue("unique_id", tmp) Then
            If tmp Is DBNull.Value Then
                _unique_id = Nothing
            Else
                _unique_id = CType(tmp, String)
            End If
        End If
        If dict.TryGetValue("custno", tmp) Then
            If tmp Is DBNull.Value Then
                _custno = Nothing
            Else
                ' No lookup happens here, so a custno loaded this way need not match any customer.
                _custno = CType(tmp, Integer?)
            End If
        End If
        If dict.TryGetValue("branch_name", tmp) Then
            If tmp Is DBNull.Value Then
                _branch_name = Nothing
            Else
                _branch_name = CType(tmp, String)
            End If
        End If
        If dict.TryGetValue("edit_empcode", tmp) Then
            If tmp Is DBNull.Value Then
                _edit_empcode = Nothing
            Else
                _edit_empcode = CType(tmp, String)
            End If
        End If
        If dict.TryGetValue("project_name", tmp) Then
            If tmp Is DBNull.Value Then
                _project_name = Nothing
            Else
                _project_name = CType(tmp, String)
            End If
        End If
        If dict.TryGetValue("iso_currency_code", tmp) Then
            If tmp Is DBNull.Value Then
                _iso_currency_code = Nothing
            Else
                _iso_currency_code = CType(tmp, String)
            End If
        End If
        If dict.TryGetValue("name_3rdparty_finance", tmp) Then
            If tmp Is DBNull.Value Then
                _name_3rdparty_finance = Nothing
            Else
                _name_3rdparty_finance = CType(tmp, String)
            End If
        End If
        If dict.TryGetValue("customer_name", tmp) Then
            If tmp Is DBNull.Value Then
                _customer_name = Nothing
            Else
                ' Every key is optional, so an empty dictionary leaves the whole instance as it
                ' was.
                _customer_name = CType(tmp, String)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes all 32 fields under the same keys _FromDictionary reads, so the result can be passed
    ''' back to restore the instance. A nullable field with no value boxes to Nothing, not DBNull.
    ''' Amounts that loaded as null appear here as 0.
    ''' </summary>
    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        ' Capacity 32 equals the number of fields written below.
        Dim dict As New Dictionary(Of String, Object)(32)
        ' Value-type fields are boxed as copies, so later changes to this instance do not alter
        ' the returned dictionary.
        dict("paymentno") = _paymentno
        dict("amttendered") = _amttendered
        dict("auditno") = _auditno
        dict("cashamount") = _cashamount
        dict("changegiven") = _changegiven
        dict("chequeamount") = _chequeamount
        dict("creditcardamount") = _creditcardamount
        dict("debitcardamount") = _debitcardamount
        dict("directbankamount") = _directbankamount
        dict("loyaltyamount") = _loyaltyamount
        dict("otheramount") = _otheramount
        dict("reference") = _reference
        dict("tillno") = _tillno
        ' An empty date becomes Nothing, and a set date is boxed as a Date that keeps its Kind.
        dict("transactiondate") = _transactiondate
        dict("voucheramount") = _voucheramount
        dict("invoiceno") = _invoiceno
        dict("salesorderno") = _salesorderno
        dict("jobcardno") = _jobcardno
        dict("description") = _description
        dict("settlement_discount_amt") = _settlement_discount_amt
        dict("currency_roe_default") = _currency_roe_default
        dict("amount_3rdparty_finance") = _amount_3rdparty_finance
        dict("amount_3rdparty_finance_fee") = _amount_3rdparty_finance_fee
        dict("amount_cancellation_fee") = _amount_cancellation_fee
        dict("unique_id") = _unique_id
        dict("custno") = _custno
        dict("branch_name") = _branch_name
        dict("edit_empcode") = _edit_empcode
        dict("project_name") = _project_name
        dict("iso_currency_code") = _iso_currency_code
        dict("name_3rdparty_finance") = _name_3rdparty_finance
        dict("customer_name") = _customer_name
        ' The dictionary uses the default comparer, so lookups in the result are case-sensitive.
        ' "PaymentNo" will not find paymentno.
        Return dict
    End Function
    ''' <summary>
    ''' Loads from the reader's current row. colidx maps column names to ordinals. A name missing
    ''' from it leaves that field as it was, so a reused instance keeps values from its previous
    ''' load. The SELECT returns upper-case names and the mixed-case alias Name_3RDPARTY_FINANCE, so
    ''' these lower-case keys only match if colidx was built with a case-insensitive comparer.
    ''' Fields are written directly, so PropertyHasChanged is never raised here.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As System.Collections.Generic.Dictionary(Of String, Integer))
        ' tmp receives each ordinal from colidx, and the reader is read only at ordinals colidx
        ' supplies, so the column order of the SELECT does not matter here.
        Dim tmp As Integer = 0
        If colidx.TryGetValue("paymentno", tmp) Then
            ' IsDBNull is checked first because the typed getters are not meant to return null for
            ' a null column. A null then becomes Nothing, or 0 for the Decimal fields.
            If reader.IsDBNull(tmp) Then
                _paymentno = Nothing
            Else
                ' The typed getters read the column as their own type and do not convert. A column
                ' of another type, such as a 64-bit integer read with GetInt32, can throw
                ' InvalidCastException.
                _paymentno = reader.GetInt32(tmp)
            End If
        End If
        If colidx.TryGetValue("amttendered", tmp) Then
            If reader.IsDBNull(tmp) Then
                ' Nothing assigned to a Decimal stores 0, so a null amount loads as 0. After
                ' loading, a null amount and a real zero cannot be told apart. The same holds for
                ' every Decimal field below.
                _amttendered = Nothing
            Else
                _amttendered = reader.GetDecimal(tmp)
            End If
        End If
        If colidx.TryGetValue("auditno", tmp) Then
            If reader.IsDBNull(tmp) Then
                _auditno = Nothing
            Else
                _auditno = reader.GetInt32(tmp)
            End If
        End If
        If colidx.TryGetValue("cashamount", tmp) Then
            If reader.IsDBNull(tmp) Then
                _cashamount = Nothing
            Else
                _cashamount = reader.GetDecimal(tmp)
            End If
        End If
        If colidx.TryGetValue("changegiven", tmp) Then
            If reader.IsDBNull(tmp) Then
                _changegiven = Nothing
            Else
                _changegiven = reader.GetDecimal(tmp)
            End If
        End If
        If colidx.TryGetValue("chequeamount", tmp) Then
            If reader.IsDBNull(tmp) Then
                _chequeamount = Nothing
            Else
                _chequeamount = reader.GetDecimal(tmp)
            End If
        End If
        If colidx.TryGetValue("creditcardamount", tmp) Then
            If reader.IsDBNull(tmp) Then
                _creditcardamount = Nothing
            Else
                _creditcardamount = reader.GetDecimal(tmp)
            End If
        End If
        If colidx.TryGetValue("debitcardamount", tmp) Then
            If reader.IsDBNull(tmp) Then
                _debitcardamount = Nothing
            Else
                _debitcardamount = reader.GetDecimal(tmp)
            End If
        End If
        If colidx.TryGetValue("directbankamount", tmp) Then
            If reader.IsDBNull(tmp) Then
                _directbankamount = Nothing
            Else
                _directbankamount = reader.GetDecimal(tmp)
            End If
        End If
        If colidx.TryGetValue("loyaltyamount", tmp) Then
            If reader.IsDBNull(tmp) Then
                _loyaltyamount = Nothing
            Else
                _loyaltyamount = reader.GetDecimal(tmp)
            End If
        End If
        If colidx.TryGetValue("otheramount", tmp) Then
            If reader.IsDBNull(tmp) Then
                _otheramount = Nothing
            Else
                _otheramount = reader.GetDecimal(tmp)
            End If
        End If
        If colidx.TryGetValue("reference", tmp) Then
            If reader.IsDBNull(tmp) Then
                _reference = Nothing
            Else
                ' GetString returns the text as stored, with no trimming or case change.
                _reference = reader.GetString(tmp)
            End If
        End If
        If colidx.TryGetValue("tillno", tmp) Then
            If reader.IsDBNull(tmp) Then
                _tillno = Nothing
            Else
                _tillno = reader.GetInt32(tmp)
            End If
        End If
        If colidx.TryGetValue("transactiondate", tmp) Then
            If reader.IsDBNull(tmp) Then
                _transactiondate = Nothing
            Else
                ' GetDateTime returns a Date, which the assignment wraps into the nullable field.
                _transactiondate = reader.GetDateTime(tmp)
            End If
        End If
        If colidx.TryGetValue("voucheramount", tmp) Then
            If reader.IsDBNull(tmp) Then
                _voucheramount = Nothing
            Else
                _voucheramount = reader.GetDecimal(tmp)
            End If
        End If
        If colidx.TryGetValue("invoiceno", tmp) Then
            If reader.IsDBNull(tmp) Then
                _invoiceno = Nothing
            Else
                _invoiceno = reader.GetInt32(tmp)
            End If
        End If
        If colidx.TryGetValue("salesorderno", tmp) Then
            If reader.IsDBNull(tmp) Then
                _salesorderno = Nothing
            Else
                _salesorderno = reader.GetInt32(tmp)
            End If
        End If
        If colidx.TryGetValue("jobcardno", tmp) Then
            If reader.IsDBNull(tmp) Then
                _jobcardno = Nothing
            Else
                _jobcardno = reader.GetInt32(tmp)
            End If
        End If
        If colidx.TryGetValue("description", tmp) Then
            If reader.IsDBNull(tmp) Then
                _description = Nothing
            Else
                _description = reader.GetString(tmp)
            End If
        End If
        If colidx.TryGetValue("settlement_discount_amt", tmp) Then
            If reader.IsDBNull(tmp) Then
                _settlement_discount_amt = Nothing
            Else
                ' No sign handling happens here, so a negative column value loads as negative.
                _settlement_discount_amt = reader.GetDecimal(tmp)
            End If
        End If
        If colidx.TryGetValue("currency_roe_default", tmp) Then
            If reader.IsDBNull(tmp) Then
                _currency_roe_default = Nothing
            Else
                _currency_roe_default = reader.GetDecimal(tmp)
            End If
        End If
        If colidx.TryGetValue("amount_3rdparty_finance", tmp) Then
            If reader.IsDBNull(tmp) Then
                _amount_3rdparty_finance = Nothing
            Else
                _amount_3rdparty_finance = reader.GetDecimal(tmp)
            End If
        End If
        If colidx.TryGetValue("amount_3rdparty_finance_fee", tmp) Then
            If reader.IsDBNull(tmp) Then
                _amount_3rdparty_finance_fee = Nothing
            Else
                _amount_3rdparty_finance_fee = reader.GetDecimal(tmp)
            End If
        End If
        If colidx.TryGetValue("amount_cancellation_fee", tmp) Then
            If reader.IsDBNull(tmp) Then
                _amount_cancellation_fee = Nothing
            Else
                _amount_cancellation_fee = reader.GetDecimal(tmp)
            End If
        End If
        If colidx.TryGetValue("unique_id", tmp) Then
            If reader.IsDBNull(tmp) Then
                _unique_id = Nothing
            Else
                _unique_id = reader.GetString(tmp)
            End If
        End If
        If colidx.TryGetValue("custno", tmp) Then
            If reader.IsDBNull(tmp) Then
                _custno = Nothing
            Else
                ' custno comes from Dbpayment.CUSTNO. Under the inner join it equals
                ' DBMASTER.CUSTNO in every row __SQL_Select_All returns.
                _custno = reader.GetInt32(tmp)
            End If
        End If
        If colidx.TryGetValue("branch_name", tmp) Then
            If reader.IsDBNull(tmp) Then
                _branch_name = Nothing
            Else
                _branch_name = reader.GetString(tmp)
            End If
        End If
        If colidx.TryGetValue("edit_empcode", tmp) Then
            If reader.IsDBNull(tmp) Then
                _edit_empcode = Nothing
            Else
                _edit_empcode = reader.GetString(tmp)
            End If
        End If
        If colidx.TryGetValue("project_name", tmp) Then
            If reader.IsDBNull(tmp) Then
                _project_name = Nothing
            Else
                _project_name = reader.GetString(tmp)
            End If
        End If
        If colidx.TryGetValue("iso_currency_code", tmp) Then
            If reader.IsDBNull(tmp) Then
                _iso_currency_code = Nothing
            Else
                _iso_currency_code = reader.GetString(tmp)
            End If
        End If
        If colidx.TryGetValue("name_3rdparty_finance", tmp) Then
            If reader.IsDBNull(tmp) Then
                _name_3rdparty_finance = Nothing
            Else
                _name_3rdparty_finance = reader.GetString(tmp)
            End If
        End If
        If colidx.TryGetValue("customer_name", tmp) Then
            If reader.IsDBNull(tmp) Then
                _customer_name = Nothing
            Else
                ' The reader is never advanced. Only the current row is loaded, and moving to the
                ' next row is left to the caller.
                _customer_name = reader.GetString(tmp)
            End If
        End If
    End Sub

#Region " SQL "

    ''' <summary>
    ''' Lists every payment that has a customer row, with no filter or ordering.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Select_All As String
        Get
            ' The inner join to DBMASTER drops any payment whose CUSTNO has no customer row, a
            ' null CUSTNO included. The other joins are left joins, so a payment with no branch,
            ' editor, project, currency or finance provider is kept and that name comes back null.
            ' Each join gives one row per payment only while the joined key is unique in its
            ' table. A repeated key repeats the payment.
            Dim xml As XElement = <sql><![CDATA[select 
Dbpayment.PAYMENTNO,
Dbpayment.AMTTENDERED,
Dbpayment.AUDITNO,
Dbpayment.CASHAMOUNT,
Dbpayment.CHANGEGIVEN,
Dbpayment.CHEQUEAMOUNT,
Dbpayment.CREDITCARDAMOUNT,
Dbpayment.DEBITCARDAMOUNT,
Dbpayment.DIRECTBANKAMOUNT,
Dbpayment.LOYALTYAMOUNT,
Dbpayment.OTHERAMOUNT,
Dbpayment.REFERENCE,
Dbpayment.TILLNO,
Dbpayment.TRANSACTIONDATE,
Dbpayment.VOUCHERAMOUNT,
Dbpayment.INVOICENO,
Dbpayment.SALESORDERNO,
Dbpayment.JOBCARDNO,
Dbpayment.DESCRIPTION,
Dbpayment.SETTLEMENT_DISCOUNT_AMT,
Dbpayment.CURRENCY_ROE_DEFAULT,
Dbpayment.AMOUNT_3RDPARTY_FINANCE,
Dbpayment.AMOUNT_3RDPARTY_FINANCE_FEE,
Dbpayment.AMOUNT_CANCELLATION_FEE,
Dbpayment.UNIQUE_ID,
Dbpayment.CUSTNO,
C_BRANCHES.BRANCH_NAME,
emp_edit.EMPCODE as edit_empcode,
C_PROJECTS.PROJECT_NAME,
C_CURRENCY.ISO_CURRENCY_CODE,
INV_3RDPARTY_FINANCE.NAME as Name_3RDPARTY_FINANCE,
DBMASTER.NAME as customer_name
FROM
Dbpayment
inner join DBMASTER on (Dbpayment.CUSTNO = DBMASTER.CUSTNO)
left join C_BRANCHES on (Dbpayment.BRANCHNO = C_BRANCHES.BRANCHNO)
left join EMPLOYEES as emp_edit on (Dbpayment.USEREDIT = emp_edit.EMPNO)
left join C_PROJECTS on (Dbpayment.PROJECTNO = C_PROJECTS.PROJECTNO)
left join C_CURRENCY on Dbpayment.CURRENCYNO = C_CURRENCY.CURRENCYNO
left join INV_3RDPARTY_FINANCE on (Dbpayment.FINANCE_3RDPARTYNO = INV_3RDPARTY_FINANCE.ID)]]></sql>
            ' Value returns the CDATA text as plain SQL with its line breaks kept. Inside CDATA
            ' the SQL needs no XML escaping, but it must never contain "]]>".
            Return xml.Value
        End Get
    End Property

    ''' <summary>
    ''' Count of the rows __SQL_Select_All returns, taken over the same query as a derived table.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Count_All As String
        Get
            ' The inner query must stay identical to __SQL_Select_All, joins included, or the
            ' count will not match the rows that query lists. It counts result rows, not Dbpayment
            ' rows, so payments without a customer are not counted and repeated join keys are
            ' counted more than once.
            Dim xml As XElement = <sql><![CDATA[SELECT count(*) FROM (select 
Dbpayment.PAYMENTNO,
Dbpayment.AMTTENDERED,
Dbpayment.AUDITNO,
Dbpayment.CASHAMOUNT,
Dbpayment.CHANGEGIVEN,
Dbpayment.CHEQUEAMOUNT,
Dbpayment.CREDITCARDAMOUNT,
Dbpayment.DEBITCARDAMOUNT,
Dbpayment.DIRECTBANKAMOUNT,
Dbpayment.LOYALTYAMOUNT,
Dbpayment.OTHERAMOUNT,
Dbpayment.REFERENCE,
Dbpayment.TILLNO,
Dbpayment.TRANSACTIONDATE,
Dbpayment.VOUCHERAMOUNT,
Dbpayment.INVOICENO,
Dbpayment.SALESORDERNO,
Dbpayment.JOBCARDNO,
Dbpayment.DESCRIPTION,
Dbpayment.SETTLEMENT_DISCOUNT_AMT,
Dbpayment.CURRENCY_ROE_DEFAULT,
Dbpayment.AMOUNT_3RDPARTY_FINANCE,
Dbpayment.AMOUNT_3RDPARTY_FINANCE_FEE,
Dbpayment.AMOUNT_CANCELLATION_FEE,
Dbpayment.UNIQUE_ID,
Dbpayment.CUSTNO,
C_BRANCHES.BRANCH_NAME,
emp_edit.EMPCODE as edit_empcode,
C_PROJECTS.PROJECT_NAME,
C_CURRENCY.ISO_CURRENCY_CODE,
INV_3RDPARTY_FINANCE.NAME as Name_3RDPARTY_FINANCE,
DBMASTER.NAME as customer_name
FROM
Dbpayment
inner join DBMASTER on (Dbpayment.CUSTNO = DBMASTER.CUSTNO)
left join C_BRANCHES on (Dbpayment.BRANCHNO = C_BRANCHES.BRANCHNO)
left join EMPLOYEES as emp_edit on (Dbpayment.USEREDIT = emp_edit.EMPNO)
left join C_PROJECTS on (Dbpayment.PROJECTNO = C_PROJECTS.PROJECTNO)
left join C_CURRENCY on Dbpayment.CURRENCYNO = C_CURRENCY.CURRENCYNO
left join INV_3RDPARTY_FINANCE on (Dbpayment.FINANCE_3RDPARTYNO = INV_3RDPARTY_FINANCE.ID))]]></sql>
            ' Each read builds a new XElement from the literal and returns fresh text. count(*)
            ' counts rows whatever their column values, so a payment whose every looked-up name is
            ' null still counts once.
            Return xml.Value
        End Get
    End Property
#End Region
End Class
End Namespace
