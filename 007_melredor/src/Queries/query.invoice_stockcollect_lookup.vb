' Maps one row of an invoice lookup query onto a record whose setters track changes.
' __SQL_Select_All joins each invoice with its customer, payment terms, warehouse, branch,
' currency and rep. _FromSQLReader copies the current reader row into the private fields by column
' name. _FromDictionary and _ToDictionary move the same 39 values into and out of a name-keyed
' dictionary. The loaders write the fields directly, while each property setter calls
' PropertyHasChanged only when its value really differs. The names have to stay in step across the
' properties, _Fields, both loaders, _ToDictionary and the select.
#Region "Imports"

Imports System
Imports System.Data
Imports System.Runtime.Serialization
Imports System.Xml.Linq
#End Region

Namespace Queries

	''' <summary>
	''' invoice_stockcollect_lookup Query
	''' </summary>
	
	Public Class invoice_stockcollect_lookup
    Inherits DDBaseGeneric(Of invoice_stockcollect_lookup)

    
    ''' <summary>
    ''' A fixed string for this query type. IgnoreDataMember keeps it out of data-contract
    ''' serialization.
    ''' </summary>
    <IgnoreDataMember> Public ReadOnly Property __qhash As String
      Get
        ' The value is a literal, so it is the same for every instance and does not depend on any
        ' field or on the row that was loaded.
        Return "b1ee25f3ca49219e1539083e9a6ee838f6fca977"
      End Get
    End Property

#Region " Properties "

    ''' <summary>
    ''' Returns Nothing, because rows come from the joined select in __SQL_Select_All rather than
    ''' from one table.
    ''' </summary>
    <IgnoreDataMember>  Public Overrides ReadOnly Property __table As String
      Get
        Return Nothing
      End Get
    End Property
    ''' <summary>
    ''' Always Nothing. Assigned values are dropped, so setting a key never changes the record or
    ''' raises a change notification.
    ''' </summary>
    <IgnoreDataMember>  Public Overrides Property __primarykey As Object
      Get
        Return Nothing
      End Get
      Set(Value As Object)
        'nothing to do
      End Set
    End Property
    ''' <summary>
    ''' An empty string, in line with the absent primary key above.
    ''' </summary>
    <IgnoreDataMember>  Public Overrides ReadOnly Property __pkcolname As String
      Get
        Return ""
      End Get
    End Property
    ''' <summary>
    ''' In the setter, a change is recorded only when the value differs, so assigning the same value
    ''' twice raises PropertyHasChanged once. Nothing to Nothing is no change; Nothing to a value,
    ''' or a value to Nothing, is a change.
    ''' </summary>
    _
    <DataMember()> Public Overridable Property invoiceno As System.Nullable(Of Integer)
      Get
        Return _invoiceno
      End Get
      Set(value As System.Nullable(Of Integer))
        ' changed starts False and is set only by one of the two branches below. A call that finds
        ' the values equal therefore leaves the field alone and skips PropertyHasChanged.
        Dim changed As Boolean = False
        ' Nothing is tested first. In that branch only a stored value makes the call a change, so
        ' clearing an already empty invoiceno does nothing.
        If value Is Nothing Then
          If _invoiceno IsNot Nothing Then changed = True
        Else
          ' Nullable Equals compares the numbers inside. Setting 42 over 42 is no change, while 42
          ' over Nothing is a change, because an empty nullable never equals a number.
          If Not value.Equals(_invoiceno) Then changed = True
        End If
        If changed Then
          ' The field is written before PropertyHasChanged is called, so any code that reacts to
          ' that call already reads the new value through the getter.
          _invoiceno = value
          PropertyHasChanged("invoiceno")
        End If
      End Set
    End Property
    ''' <summary>
    ''' This is the backing store for invoiceno. The loaders write it directly and skip the
    ''' comparison in the setter.
    ''' </summary>
    Private _invoiceno As System.Nullable(Of Integer)
    ''' <summary>
    ''' The select coalesces IS_STOCK_COLLECTED to 0, so a null in the table reads as not collected.
    ''' The setter compares with &lt;&gt;, so setting False on a new record raises no change, False
    ''' being the default.
    ''' </summary>
    _
    <DataMember()> Public Overridable Property is_stock_collected As Boolean
      Get
        Return _is_stock_collected
      End Get
      Set(value As Boolean)
        Dim changed As Boolean = False
        ' Boolean has no empty state, so the only possible change is a flip between True and
        ' False.
        If _is_stock_collected <> value Then changed = True
        If changed Then
          _is_stock_collected = value
          PropertyHasChanged("is_stock_collected")
        End If
      End Set
    End Property
    ''' <summary>
    ''' Starts as False, the Boolean default, until a loader or the setter writes it.
    ''' </summary>
    Private _is_stock_collected As Boolean
    _
    <DataMember()> Public Overridable Property custno As System.Nullable(Of Integer)
      Get
        Return _custno
      End Get
      Set(value As System.Nullable(Of Integer))
        Dim changed As Boolean = False
        If value Is Nothing Then
          If _custno IsNot Nothing Then changed = True
        Else
          If Not value.Equals(_custno) Then changed = True
        End If
        If changed Then
          ' Only the number is replaced here. dbcode, name and terms, which the select looked up
          ' through CUSTNO, keep the values read for the old number until the row is read again.
          _custno = value
          PropertyHasChanged("custno")
        End If
      End Set
    End Property
    Private _custno As System.Nullable(Of Integer)
    ''' <summary>
    ''' Decimal comparison ignores scale. Going from 1.0 to 1.00 counts as equal, raises no change,
    ''' and the field keeps the scale of the earlier value.
    ''' </summary>
    _
    <DataMember()> Public Overridable Property invoiceamt As Decimal
      Get
        Return _invoiceamt
      End Get
      Set(value As Decimal)
        Dim changed As Boolean = False
        If _invoiceamt <> value Then changed = True
        If changed Then
          _invoiceamt = value
          PropertyHasChanged("invoiceamt")
        End If
      End Set
    End Property
    Private _invoiceamt As Decimal
    ''' <summary>
    ''' Date equality compares ticks only, so two values that differ only in Kind count as equal and
    ''' raise no change.
    ''' </summary>
    _
    <DataMember()> Public Overridable Property invoicedate As System.Nullable(Of Date)
      Get
        Return _invoicedate
      End Get
      Set(value As System.Nullable(Of Date))
        Dim changed As Boolean = False
        If value Is Nothing Then
          If _invoicedate IsNot Nothing Then changed = True
        Else
          If Not value.Equals(_invoicedate) Then changed = True
        End If
        If changed Then
          _invoicedate = value
          PropertyHasChanged("invoicedate")
        End If
      End Set
    End Property
    Private _invoicedate As System.Nullable(Of Date)
    _
    <DataMember()> Public Overridable Property transactiondate As System.Nullable(Of Date)
      Get
        Return _transactiondate
      End Get
      Set(value As System.Nullable(Of Date))
        Dim changed As Boolean = False
        If value Is Nothing Then
          If _transactiondate IsNot Nothing Then changed = True
        Else
          ' The full date and time are compared, so a later time on the same day, such as 09:00 to
          ' 09:01, counts as a change.
          If Not value.Equals(_transactiondate) Then changed = True
        End If
        If changed Then
          _transactiondate = value
          PropertyHasChanged("transactiondate")
        End If
      End Set
    End Property
    Private _transactiondate As System.Nullable(Of Date)
    _
    <DataMember()> Public Overridable Property totalinc As Decimal
      Get
        Return _totalinc
      End Get
      Set(value As Decimal)
        Dim changed As Boolean = False
        If _totalinc <> value Then changed = True
        If changed Then
          ' totalinc is stored on its own. Setting it does not recompute totalex or turnover, and
          ' they do not recompute it.
          _totalinc = value
          PropertyHasChanged("totalinc")
        End If
      End Set
    End Property
    Private _totalinc As Decimal
    ''' <summary>
    ''' String.Equals is ordinal and case-sensitive, so "abc" to "ABC" counts as a change. An empty
    ''' string and Nothing are different values here.
    ''' </summary>
    _
    <DataMember()> Public Overridable Property invoicetype As String
      Get
        Return _invoicetype
      End Get
      Set(value As String)
        Dim changed As Boolean = False
        If value Is Nothing Then
          If _invoicetype IsNot Nothing Then changed = True
        Else
          ' A new invoicetype is compared as text only. Nothing here checks that it is one of the
          ' codes the select's CASE expression knows.
          If Not value.Equals(_invoicetype) Then changed = True
        End If
        If changed Then
          ' Setting invoicetype to 'A' after a load of 'C' leaves invtype still reading Cash until
          ' the row is read again.
          _invoicetype = value
          PropertyHasChanged("invoicetype")
        End If
      End Set
    End Property
    Private _invoicetype As String
    ''' <summary>
    ''' invtype is derived in the select from invoicetype: 'C' gives Cash, 'A' gives Account, and
    ''' any other code or a null gives UNKNOWN. Setting one of the two properties does not update
    ''' the other.
    ''' </summary>
    _
    <DataMember()> Public Overridable Property invtype As String
      Get
        Return _invtype
      End Get
      Set(value As String)
        Dim changed As Boolean = False
        If value Is Nothing Then
          If _invtype IsNot Nothing Then changed = True
        Else
          If Not value.Equals(_invtype) Then changed = True
        End If
        If changed Then
          _invtype = value
          PropertyHasChanged("invtype")
        End If
      End Set
    End Property
    Private _invtype As String
    _
    <DataMember()> Public Overridable Property orderno As String
      Get
        Return _orderno
      End Get
      Set(value As String)
        Dim changed As Boolean = False
        If value Is Nothing Then
          If _orderno IsNot Nothing Then changed = True
        Else
          ' orderno is text, unlike the integer quoteno, jobcardno and salesorderno. So "007" and
          ' "7" count as different values here.
          If Not value.Equals(_orderno) Then changed = True
        End If
        If changed Then
          _orderno = value
          PropertyHasChanged("orderno")
        End If
      End Set
    End Property
    Private _orderno As String
    _
    <DataMember()> Public Overridable Property dbcode As String
      Get
        Return _dbcode
      End Get
      Set(value As String)
        Dim changed As Boolean = False
        If value Is Nothing Then
          If _dbcode IsNot Nothing Then changed = True
        Else
          ' dbcode comes from DBMASTER, so it holds Nothing for an invoice whose CUSTNO matches no
          ' customer row.
          If Not value.Equals(_dbcode) Then changed = True
        End If
        If changed Then
          _dbcode = value
          PropertyHasChanged("dbcode")
        End If
      End Set
    End Property
    Private _dbcode As String
    ''' <summary>
    ''' name is the customer-master name when a DBMASTER row exists with a non-null name. Otherwise
    ''' it falls back to the invoice's own customer_name.
    ''' </summary>
    _
    <DataMember()> Public Overridable Property name As String
      Get
        Return _name
      End Get
      Set(value As String)
        Dim changed As Boolean = False
        If value Is Nothing Then
          If _name IsNot Nothing Then changed = True
        Else
          ' Setting name changes only this field. customer_name, which the select used as the
          ' fallback for name, is left as it was.
          If Not value.Equals(_name) Then changed = True
        End If
        If changed Then
          _name = value
          PropertyHasChanged("name")
        End If
      End Set
    End Property
    Private _name As String
    _
    <DataMember()> Public Overridable Property recurinvoiceno As System.Nullable(Of Integer)
      Get
        Return _recurinvoiceno
      End Get
      Set(value As System.Nullable(Of Integer))
        Dim changed As Boolean = False
        If value Is Nothing Then
          If _recurinvoiceno IsNot Nothing Then changed = True
        Else
          ' Setting Nothing over 12 is a change and stores Nothing. Setting 12 over 12 again is
          ' not a change.
          If Not value.Equals(_recurinvoiceno) Then changed = True
        End If
        If changed Then
          _recurinvoiceno = value
          PropertyHasChanged("recurinvoiceno")
        End If
      End Set
    End Property
    Private _recurinvoiceno As System.Nullable(Of Integer)
    ''' <summary>
    ''' selected is not a stored column. The select always returns the constant 0 for it, so a True
    ''' value exists only in memory.
    ''' </summary>
    _
    <DataMember()> Public Overridable Property selected As Boolean
      Get
        Return _selected
      End Get
      Set(value As Boolean)
        Dim changed As Boolean = False
        ' The setter treats selected like any stored column, so ticking or clearing it calls
        ' PropertyHasChanged in the same way.
        If _selected <> value Then changed = True
        If changed Then
          _selected = value
          PropertyHasChanged("selected")
        End If
      End Set
    End Property
    Private _selected As Boolean
    _
    <DataMember()> Public Overridable Property quoteno As System.Nullable(Of Integer)
      Get
        Return _quoteno
      End Get
      Set(value As System.Nullable(Of Integer))
        Dim changed As Boolean = False
        If value Is Nothing Then
          If _quoteno IsNot Nothing Then changed = True
        Else
          ' As with the other nullable numbers, setting Nothing over Nothing leaves changed False.
          If Not value.Equals(_quoteno) Then changed = True
        End If
        If changed Then
          _quoteno = value
          PropertyHasChanged("quoteno")
        End If
      End Set
    End Property
    Private _quoteno As System.Nullable(Of Integer)
    _
    <DataMember()> Public Overridable Property jobcardno As System.Nullable(Of Integer)
      Get
        Return _jobcardno
      End Get
      Set(value As System.Nullable(Of Integer))
        Dim changed As Boolean = False
        If value Is Nothing Then
          If _jobcardno IsNot Nothing Then changed = True
        Else
          If Not value.Equals(_jobcardno) Then changed = True
        End If
        If changed Then
          _jobcardno = value
          PropertyHasChanged("jobcardno")
        End If
      End Set
    End Property
    Private _jobcardno As System.Nullable(Of Integer)
    _
    <DataMember()> Public Overridable Property empcode As String
      Get
        Return _empcode
      End Get
      Set(value As String)
        Dim changed As Boolean = False
        If value Is Nothing Then
          If _empcode IsNot Nothing Then changed = True
        Else
          If Not value.Equals(_empcode) Then changed = True
        End If
        If changed Then
          _empcode = value
          PropertyHasChanged("empcode")
        End If
      End Set
    End Property
    ''' <summary>
    ''' empcode comes from the EMPLOYEES row joined on REPNO. It is Nothing when the invoice has no
    ''' rep number or no employee matches it.
    ''' </summary>
    Private _empcode As String
    _
    <DataMember()> Public Overridable Property discount_amount As Decimal
      Get
        Return _discount_amount
      End Get
      Set(value As Decimal)
        Dim changed As Boolean = False
        If _discount_amount <> value Then changed = True
        If changed Then
          ' discount_amount also feeds turnover in the select, but setting it here does not
          ' recompute turnover. With totalex at 100.00, moving discount_amount from 12.50 to 20.00
          ' still leaves turnover at 87.50.
          _discount_amount = value
          PropertyHasChanged("discount_amount")
        End If
      End Set
    End Property
    Private _discount_amount As Decimal
    _
    <DataMember()> Public Overridable Property discount_percent As Decimal
      Get
        Return _discount_percent
      End Get
      Set(value As Decimal)
        Dim changed As Boolean = False
        If _discount_percent <> value Then changed = True
        If changed Then
          ' discount_percent and discount_amount are set on their own. Neither setter works out
          ' one from the other.
          _discount_percent = value
          PropertyHasChanged("discount_percent")
        End If
      End Set
    End Property
    Private _discount_percent As Decimal
    ''' <summary>
    ''' Unlike the other dates, editdate is a plain Date. A null from the database or the dictionary
    ''' becomes Date.MinValue rather than Nothing.
    ''' </summary>
    _
    <DataMember()> Public Overridable Property editdate As Date
      Get
        Return _editdate
      End Get
      Set(value As Date)
        Dim changed As Boolean = False
        ' Date <> compares the full date and time, so moving editdate by one second counts as a
        ' change.
        If _editdate <> value Then changed = True
        If changed Then
          _editdate = value
          PropertyHasChanged("editdate")
        End If
      End Set
    End Property
    Private _editdate As Date
    _
    <DataMember()> Public Overridable Property due As Decimal
      Get
        Return _due
      End Get
      Set(value As Decimal)
        Dim changed As Boolean = False
        If _due <> value Then changed = True
        If changed Then
          ' due is a plain Decimal, so a balance of 0 and a due that was null in the table both
          ' read as 0 here.
          _due = value
          PropertyHasChanged("due")
        End If
      End Set
    End Property
    Private _due As Decimal
    _
    <DataMember()> Public Overridable Property total_discount_amt As Decimal
      Get
        Return _total_discount_amt
      End Get
      Set(value As Decimal)
        Dim changed As Boolean = False
        If _total_discount_amt <> value Then changed = True
        If changed Then
          ' The three total_discount fields and the two discount fields are separate values.
          ' Setting one of them never adjusts another.
          _total_discount_amt = value
          PropertyHasChanged("total_discount_amt")
        End If
      End Set
    End Property
    Private _total_discount_amt As Decimal
    _
    <DataMember()> Public Overridable Property total_discount_perc As Decimal
      Get
        Return _total_discount_perc
      End Get
      Set(value As Decimal)
        Dim changed As Boolean = False
        If _total_discount_perc <> value Then changed = True
        If changed Then
          _total_discount_perc = value
          PropertyHasChanged("total_discount_perc")
        End If
      End Set
    End Property
    Private _total_discount_perc As Decimal
    _
    <DataMember()> Public Overridable Property total_discount_line As Decimal
      Get
        Return _total_discount_line
      End Get
      Set(value As Decimal)
        Dim changed As Boolean = False
        If _total_discount_line <> value Then changed = True
        If changed Then
          _total_discount_line = value
          PropertyHasChanged("total_discount_line")
        End If
      End Set
    End Property
    Private _total_discount_line As Decimal
    ''' <summary>
    ''' turnover is computed in the select as TOTALEX minus discount_amount, for example 100.00 -
    ''' 12.50 = 87.50. If either column is null the result is null, and the field becomes 0.
    ''' </summary>
    _
    <DataMember()> Public Overridable Property turnover As Decimal
      Get
        Return _turnover
      End Get
      Set(value As Decimal)
        Dim changed As Boolean = False
        If _turnover <> value Then changed = True
        If changed Then
          ' A value set here can differ from totalex minus discount_amount. The setter checks only
          ' against the old turnover.
          _turnover = value
          PropertyHasChanged("turnover")
        End If
      End Set
    End Property
    Private _turnover As Decimal
    _
    <DataMember()> Public Overridable Property due_date As System.Nullable(Of Date)
      Get
        Return _due_date
      End Get
      Set(value As System.Nullable(Of Date))
        Dim changed As Boolean = False
        If value Is Nothing Then
          If _due_date IsNot Nothing Then changed = True
        Else
          ' due_date is nullable, unlike due, so a missing due date stays Nothing instead of
          ' becoming a default date.
          If Not value.Equals(_due_date) Then changed = True
        End If
        If changed Then
          _due_date = value
          PropertyHasChanged("due_date")
        End If
      End Set
    End Property
    Private _due_date As System.Nullable(Of Date)
    ''' <summary>
    ''' The select coalesces IS_PAID to 0, so a null in the table reads as unpaid.
    ''' </summary>
    _
    <DataMember()> Public Overridable Property is_paid As Boolean
      Get
        Return _is_paid
      End Get
      Set(value As Boolean)
        Dim changed As Boolean = False
        If _is_paid <> value Then changed = True
        If changed Then
          ' is_paid and pay_date are kept apart. Setting is_paid to True does not fill in
          ' pay_date, and clearing it does not empty pay_date.
          _is_paid = value
          PropertyHasChanged("is_paid")
        End If
      End Set
    End Property
    Private _is_paid As Boolean
    _
    <DataMember()> Public Overridable Property pay_date As System.Nullable(Of Date)
      Get
        Return _pay_date
      End Get
      Set(value As System.Nullable(Of Date))
        Dim changed As Boolean = False
        If value Is Nothing Then
          If _pay_date IsNot Nothing Then changed = True
        Else
          If Not value.Equals(_pay_date) Then changed = True
        End If
        If changed Then
          _pay_date = value
          PropertyHasChanged("pay_date")
        End If
      End Set
    End Property
    Private _pay_date As System.Nullable(Of Date)
    ''' <summary>
    ''' terms is reached through the customer row. It is null when the invoice has no matching
    ''' DBMASTER row or that customer has no payment terms.
    ''' </summary>
    _
    <DataMember()> Public Overridable Property terms As String
      Get
        Return _terms
      End Get
      Set(value As String)
        Dim changed As Boolean = False
        If value Is Nothing Then
          If _terms IsNot Nothing Then changed = True
        Else
          If Not value.Equals(_terms) Then changed = True
        End If
        If changed Then
          _terms = value
          PropertyHasChanged("terms")
        End If
      End Set
    End Property
    Private _terms As String
    _
    <DataMember()> Public Overridable Property salesorderno As System.Nullable(Of Integer)
      Get
        Return _salesorderno
      End Get
      Set(value As System.Nullable(Of Integer))
        Dim changed As Boolean = False
        If value Is Nothing Then
          If _salesorderno IsNot Nothing Then changed = True
        Else
          ' The comparison is by number alone. Nothing here checks that the sales order exists.
          If Not value.Equals(_salesorderno) Then changed = True
        End If
        If changed Then
          _salesorderno = value
          PropertyHasChanged("salesorderno")
        End If
      End Set
    End Property
    Private _salesorderno As System.Nullable(Of Integer)
    _
    <DataMember()> Public Overridable Property branchno As System.Nullable(Of Integer)
      Get
        Return _branchno
      End Get
      Set(value As System.Nullable(Of Integer))
        Dim changed As Boolean = False
        If value Is Nothing Then
          If _branchno IsNot Nothing Then changed = True
        Else
          If Not value.Equals(_branchno) Then changed = True
        End If
        If changed Then
          ' branch_name was looked up by BRANCHNO in the select. Setting branchno here does not
          ' refresh branch_name.
          _branchno = value
          PropertyHasChanged("branchno")
        End If
      End Set
    End Property
    Private _branchno As System.Nullable(Of Integer)
    _
    <DataMember()> Public Overridable Property totalex As Decimal
      Get
        Return _totalex
      End Get
      Set(value As Decimal)
        Dim changed As Boolean = False
        If _totalex <> value Then changed = True
        If changed Then
          _totalex = value
          ' totalex is the first term of turnover in the select, but a new value here leaves
          ' turnover as it was.
          PropertyHasChanged("totalex")
        End If
      End Set
    End Property
    Private _totalex As Decimal
    _
    <DataMember()> Public Overridable Property tillno As System.Nullable(Of Integer)
      Get
        Return _tillno
      End Get
      Set(value As System.Nullable(Of Integer))
        Dim changed As Boolean = False
        If value Is Nothing Then
          If _tillno IsNot Nothing Then changed = True
        Else
          If Not value.Equals(_tillno) Then changed = True
        End If
        If changed Then
          _tillno = value
          PropertyHasChanged("tillno")
        End If
      End Set
    End Property
    Private _tillno As System.Nullable(Of Integer)
    _
    <DataMember()> Public Overridable Property note As String
      Get
        Return _note
      End Get
      Set(value As String)
        Dim changed As Boolean = False
        If value Is Nothing Then
          If _note IsNot Nothing Then changed = True
        Else
          ' The comparison is exact, so adding a trailing space to a note counts as a change.
          If Not value.Equals(_note) Then changed = True
        End If
        If changed Then
          _note = value
          PropertyHasChanged("note")
        End If
      End Set
    End Property
    Private _note As String
    _
    <DataMember()> Public Overridable Property warehouse_name As String
      Get
        Return _warehouse_name
      End Get
      Set(value As String)
        Dim changed As Boolean = False
        If value Is Nothing Then
          If _warehouse_name IsNot Nothing Then changed = True
        Else
          ' warehouse_name comes from the warehouse on SENDING_WAREHOUSENO, a column this record
          ' does not carry. The name can only be replaced by setting it directly.
          If Not value.Equals(_warehouse_name) Then changed = True
        End If
        If changed Then
          _warehouse_name = value
          PropertyHasChanged("warehouse_name")
        End If
      End Set
    End Property
    Private _warehouse_name As String
    _
    <DataMember()> Public Overridable Property branch_name As String
      Get
        Return _branch_name
      End Get
      Set(value As String)
        Dim changed As Boolean = False
        If value Is Nothing Then
          If _branch_name IsNot Nothing Then changed = True
        Else
          If Not value.Equals(_branch_name) Then changed = True
        End If
        If changed Then
          _branch_name = value
          PropertyHasChanged("branch_name")
        End If
      End Set
    End Property
    Private _branch_name As String
    _
    <DataMember()> Public Overridable Property currencyname As String
      Get
        Return _currencyname
      End Get
      Set(value As String)
        Dim changed As Boolean = False
        If value Is Nothing Then
          If _currencyname IsNot Nothing Then changed = True
        Else
          ' currencyname and iso_currency_code come from the same C_CURRENCY row but are set
          ' separately. Changing one leaves the other as it was.
          If Not value.Equals(_currencyname) Then changed = True
        End If
        If changed Then
          _currencyname = value
          PropertyHasChanged("currencyname")
        End If
      End Set
    End Property
    Private _currencyname As String
    _
    <DataMember()> Public Overridable Property iso_currency_code As String
      Get
        Return _iso_currency_code
      End Get
      Set(value As String)
        Dim changed As Boolean = False
        If value Is Nothing Then
          If _iso_currency_code IsNot Nothing Then changed = True
        Else
          If Not value.Equals(_iso_currency_code) Then changed = True
        End If
        If changed Then
          _iso_currency_code = value
          PropertyHasChanged("iso_currency_code")
        End If
      End Set
    End Property
    Private _iso_currency_code As String
    _
    <DataMember()> Public Overridable Property customer_name As String
      Get
        Return _customer_name
      End Get
      Set(value As String)
        Dim changed As Boolean = False
        If value Is Nothing Then
          If _customer_name IsNot Nothing Then changed = True
        Else
          ' customer_name is the invoice's own column. The select also used it as the fallback for
          ' name, but setting it here does not update name.
          If Not value.Equals(_customer_name) Then changed = True
        End If
        If changed Then
          _customer_name = value
          PropertyHasChanged("customer_name")
        End If
      End Set
    End Property
    Private _customer_name As String
#End Region 'Properties

    ''' <summary>
    ''' Maps each column name to its CLR type, with the same 39 names in the same order as
    ''' _ToDictionary and both loaders. A new column has to be added here, as a property, in
    ''' _FromDictionary, _ToDictionary, _FromSQLReader and in the select, all together.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
      ' Capacity 39 equals the number of entries added below, so the dictionary never resizes
      ' while being filled.
      Dim tmp As New Dictionary(Of String, Type)(39)
      ' Columns that may be missing use Nullable types. Boolean, Decimal and the one plain Date
      ' have no empty state, so nulls in them load as type defaults.
      tmp("invoiceno") = GetType(System.Nullable(Of Integer))
      tmp("is_stock_collected") = GetType(Boolean)
      tmp("custno") = GetType(System.Nullable(Of Integer))
      tmp("invoiceamt") = GetType(Decimal)
      tmp("invoicedate") = GetType(System.Nullable(Of Date))
      tmp("transactiondate") = GetType(System.Nullable(Of Date))
      tmp("totalinc") = GetType(Decimal)
      tmp("invoicetype") = GetType(String)
      tmp("invtype") = GetType(String)
      tmp("orderno") = GetType(String)
      tmp("dbcode") = GetType(String)
      tmp("name") = GetType(String)
      tmp("recurinvoiceno") = GetType(System.Nullable(Of Integer))
      tmp("selected") = GetType(Boolean)
      tmp("quoteno") = GetType(System.Nullable(Of Integer))
      tmp("jobcardno") = GetType(System.Nullable(Of Integer))
      tmp("empcode") = GetType(String)
      tmp("discount_amount") = GetType(Decimal)
      tmp("discount_percent") = GetType(Decimal)
      ' editdate is the only Date here that is not nullable, which matches its plain Date
      ' property.
      tmp("editdate") = GetType(Date)
      tmp("due") = GetType(Decimal)
      tmp("total_discount_amt") = GetType(Decimal)
      tmp("total_discount_perc") = GetType(Decimal)
      tmp("total_discount_line") = GetType(Decimal)
      tmp("turnover") = GetType(Decimal)
      tmp("due_date") = GetType(System.Nullable(Of Date))
      tmp("is_paid") = GetType(Boolean)
      tmp("pay_date") = GetType(System.Nullable(Of Date))
      tmp("terms") = GetType(String)
      tmp("salesorderno") = GetType(System.Nullable(Of Integer))
      tmp("branchno") = GetType(System.Nullable(Of Integer))
      tmp("totalex") = GetType(Decimal)
      tmp("tillno") = GetType(System.Nullable(Of Integer))
      tmp("note") = GetType(String)
      tmp("warehouse_name") = GetType(String)
      tmp("branch_name") = GetType(String)
      tmp("currencyname") = GetType(String)
      tmp("iso_currency_code") = GetType(String)
      tmp("customer_name") = GetType(String)
      ' Each call builds a new dictionary, so a caller that edits the returned map does not change
      ' what later calls return.
      Return tmp
    End Function 'Fields

    ''' <summary>
    ''' Fields are assigned directly, not through the setters, so no PropertyHasChanged is raised
    ''' for a load. A key missing from dict leaves that field as it was. Keys are matched by the
    ''' lower-case names below, under whatever comparer dict was built with.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)

      ' TryGetValue resets v on a miss, and a field is written only on a hit, so no value carries
      ' over from one key to the next.
      Dim v As Object = Nothing
      ' The lookups follow the order of _Fields, but each one stands alone. A dictionary holding
      ' only a few of the 39 keys updates just those fields and leaves the rest as they were.
      If dict.TryGetValue("invoiceno", v) Then
        ' DBNull marks a database null. For the nullable and String fields it becomes Nothing. For
        ' the Boolean, Decimal and Date fields, Nothing is the type default (False, 0,
        ' Date.MinValue), so a null cannot be told apart from a real false or zero.
        If v Is DBNull.Value Then
          _invoiceno = Nothing
        Else
          ' CType converts the boxed value. A plain Nothing, as _ToDictionary gives for an empty
          ' nullable, becomes Nothing here. A value of the wrong kind throws, and the fields
          ' assigned before it keep their new values.
          _invoiceno = CType(v, System.Nullable(Of Integer))
        End If
      End If
      If dict.TryGetValue("is_stock_collected", v) Then
        If v Is DBNull.Value Then
          ' A DBNull flag stores False here, the same reading that the select's coalesce gives for
          ' a null column.
          _is_stock_collected = Nothing
        Else
          _is_stock_collected = CType(v, Boolean)
        End If
      End If
      If dict.TryGetValue("custno", v) Then
        If v Is DBNull.Value Then
          _custno = Nothing
        Else
          _custno = CType(v, System.Nullable(Of Integer))
        End If
      End If
      If dict.TryGetValue("invoiceamt", v) Then
        If v Is DBNull.Value Then
          ' A null amount becomes 0, because Decimal has no empty state. DBNull for invoiceamt
          ' loads as 0 and comes back out of _ToDictionary as 0, not DBNull.
          _invoiceamt = Nothing
        Else
          _invoiceamt = CType(v, Decimal)
        End If
      End If
      If dict.TryGetValue("invoicedate", v) Then
        If v Is DBNull.Value Then
          _invoicedate = Nothing
        Else
          _invoicedate = CType(v, System.Nullable(Of Date))
        End If
      End If
      If dict.TryGetValue("transactiondate", v) Then
        If v Is DBNull.Value Then
          _transactiondate = Nothing
        Else
          _transactiondate = CType(v, System.Nullable(Of Date))
        End If
      End If
      If dict.TryGetValue("totalinc", v) Then
        If v Is DBNull.Value Then
          _totalinc = Nothing
        Else
          _totalinc = CType(v, Decimal)
        End If
      End If
      If dict.TryGetValue("invoicetype", v) Then
        If v Is DBNull.Value Then
          _invoicetype = Nothing
        Else
          _invoicetype = CType(v, String)
        End If
      End If
      ' invtype is loaded as given. It is not worked out again from invoicetype, so the dictionary
      ' may pair any code with any label.
      If dict.TryGetValue("invtype", v) Then
        If v Is DBNull.Value Then
          _invtype = Nothing
        Else
          _invtype = CType(v, String)
        End If
      End If
      If dict.TryGetValue("orderno", v) Then
        If v Is DBNull.Value Then
          _orderno = Nothing
        Else
          _orderno = CType(v, String)
        End If
      End If
      If dict.TryGetValue("dbcode", v) Then
        If v Is DBNull.Value Then
          _dbcode = Nothing
        Else
          _dbcode = CType(v, String)
        End If
      End If
      If dict.TryGetValue("name", v) Then
        If v Is DBNull.Value Then
          _name = Nothing
        Else
          _name = CType(v, String)
        End If
      End If
      If dict.TryGetValue("recurinvoiceno", v) Then
        If v Is DBNull.Value Then
          _recurinvoiceno = Nothing
        Else
          _recurinvoiceno = CType(v, System.Nullable(Of Integer))
        End If
      End If
      If dict.TryGetValue("selected", v) Then
        If v Is DBNull.Value Then
          ' selected is restored like a stored column. A True saved by _ToDictionary survives the
          ' round trip, even though the select always yields 0.
          _selected = Nothing
        Else
          _selected = CType(v, Boolean)
        End If
      End If
      If dict.TryGetValue("quoteno", v) Then
        If v Is DBNull.Value Then
          _quoteno = Nothing
        Else
          _quoteno = CType(v, System.Nullable(Of Integer))
        End If
      End If
      If dict.TryGetValue("jobcardno", v) Then
        If v Is DBNull.Value Then
          _jobcardno = Nothing
        Else
          _jobcardno = CType(v, System.Nullable(Of Integer))
        End If
      End If
      If dict.TryGetValue("empcode", v) Then
        If v Is DBNull.Value Then
          _empcode = Nothing
        Else
          _empcode = CType(v, String)
        End If
      End If
      If dict.TryGetValue("discount_amount", v) Then
        If v Is DBNull.Value Then
          _discount_amount = Nothing
        Else
          _discount_amount = CType(v, Decimal)
        End If
      End If
      If dict.TryGetValue("discount_percent", v) Then
        If v Is DBNull.Value Then
          _discount_percent = Nothing
        Else
          _discount_percent = CType(v, Decimal)
        End If
      End If
      If dict.TryGetValue("editdate", v) Then
        If v Is DBNull.Value Then
          _editdate = Nothing
        Else
          _editdate = CType(v, Date)
        End If
      End If
      If dict.TryGetValue("due", v) Then
        If v Is DBNull.Value Then
          _due = Nothing
        Else
          _due = CType(v, Decimal)
        End If
      End If
      If dict.TryGetValue("total_discount_amt", v) Then
        If v Is DBNull.Value Then
          _total_discount_amt = Nothing
        Else
          _total_discount_amt = CType(v, Decimal)
        End If
      End If
      If dict.TryGetValue("total_discount_perc", v) Then
        If v Is DBNull.Value Then
          _total_discount_perc = Nothing
        Else
          _total_discount_perc = CType(v, Decimal)
        End If
      End If
      If dict.TryGetValue("total_discount_line", v) Then
        If v Is DBNull.Value Then
          _total_discount_line = Nothing
        Else
          _total_discount_line = CType(v, Decimal)
        End If
      End If
      If dict.TryGetValue("turnover", v) Then
        If v Is DBNull.Value Then
          ' turnover is taken as given and not recomputed, so the dictionary can carry a value
          ' that differs from totalex minus discount_amount.
          _turnover = Nothing
        Else
          _turnover = CType(v, Decimal)
        End If
      End If
      If dict.TryGetValue("due_date", v) Then
        If v Is DBNull.Value Then
          _due_date = Nothing
        Else
          _due_date = CType(v, System.Nullable(Of Date))
        End If
      End If
      If dict.TryGetValue("is_paid", v) Then
        If v Is DBNull.Value Then
          _is_paid = Nothing
        Else
          _is_paid = CType(v, Boolean)
        End If
      End If
      If dict.TryGetValue("pay_date", v) Then
        If v Is DBNull.Value Then
          _pay_date = Nothing
        Else
          _pay_date = CType(v, System.Nullable(Of Date))
        End If
      End If
      If dict.TryGetValue("terms", v) Then
        If v Is DBNull.Value Then
          _terms = Nothing
        Else
          _terms = CType(v, String)
        End If
      End If
      If dict.TryGetValue("salesorderno", v) Then
        If v Is DBNull.Value Then
          _salesorderno = Nothing
        Else
          _salesorderno = CType(v, System.Nullable(Of Integer))
        End If
      End If
      If dict.TryGetValue("branchno", v) Then
        If v Is DBNull.Value Then
          _branchno = Nothing
        Else
          _branchno = CType(v, System.Nullable(Of Integer))
        End If
      End If
      If dict.TryGetValue("totalex", v) Then
        If v Is DBNull.Value Then
          _totalex = Nothing
        Else
          _totalex = CType(v, Decimal)
        End If
      End If
      If dict.TryGetValue("tillno", v) Then
        If v Is DBNull.Value Then
          _tillno = Nothing
        Else
          _tillno = CType(v, System.Nullable(Of Integer))
        End If
      End If
      If dict.TryGetValue("note", v) Then
        If v Is DBNull.Value Then
          _note = Nothing
        Else
          _note = CType(v, String)
        End If
      End If
      If dict.TryGetValue("warehouse_name", v) Then
        If v Is DBNull.Value Then
          _warehouse_name = Nothing
        Else
          _warehouse_name = CType(v, String)
        End If
      End If
      If dict.TryGetValue("branch_name", v) Then
        If v Is DBNull.Value Then
          _branch_name = Nothing
        Else
          _branch_name = CType(v, String)
        End If
      End If
      If dict.TryGetValue("currencyname", v) Then
        If v Is DBNull.Value Then
          _currencyname = Nothing
        Else
          _currencyname = CType(v, String)
        End If
      End If
      If dict.TryGetValue("iso_currency_code", v) Then
        If v Is DBNull.Value Then
          _iso_currency_code = Nothing
        Else
          _iso_currency_code = CType(v, String)
        End If
      End If
      ' The order of the loads makes no difference, because each key writes only its own field.
      If dict.TryGetValue("customer_name", v) Then
        If v Is DBNull.Value Then
          _customer_name = Nothing
        Else
          _customer_name = CType(v, String)
        End If
      End If
    End Sub ' FromDictionary

    ''' <summary>
    ''' Nullable fields with no value box to Nothing, not DBNull.Value. _FromDictionary maps both to
    ''' the same field value, so passing this result back in reproduces the record.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
      ' Each call returns a new dictionary. Its values are boxed copies of value-type fields, or
      ' strings, so editing the dictionary does not alter this record.
      Dim ret As New Dictionary(Of String, Object)(39)
      ' The keys are lower case under the default comparer, so a lookup of "InvoiceNo" in the
      ' result misses.
      ret("invoiceno") = _invoiceno
      ret("is_stock_collected") = _is_stock_collected
      ret("custno") = _custno
      ret("invoiceamt") = _invoiceamt
      ret("invoicedate") = _invoicedate
      ret("transactiondate") = _transactiondate
      ret("totalinc") = _totalinc
      ret("invoicetype") = _invoicetype
      ret("invtype") = _invtype
      ret("orderno") = _orderno
      ret("dbcode") = _dbcode
      ret("name") = _name
      ret("recurinvoiceno") = _recurinvoiceno
      ' selected is included, so its in-memory state travels with the dictionary, though the
      ' select never stores it.
      ret("selected") = _selected
      ret("quoteno") = _quoteno
      ret("jobcardno") = _jobcardno
      ret("empcode") = _empcode
      ret("discount_amount") = _discount_amount
      ret("discount_percent") = _discount_percent
      ' editdate is always present as a Date. A value that was never set appears as Date.MinValue,
      ' not Nothing.
      ret("editdate") = _editdate
      ret("due") = _due
      ret("total_discount_amt") = _total_discount_amt
      ret("total_discount_perc") = _total_discount_perc
      ret("total_discount_line") = _total_discount_line
      ret("turnover") = _turnover
      ret("due_date") = _due_date
      ret("is_paid") = _is_paid
      ret("pay_date") = _pay_date
      ret("terms") = _terms
      ret("salesorderno") = _salesorderno
      ret("branchno") = _branchno
      ret("totalex") = _totalex
      ret("tillno") = _tillno
      ret("note") = _note
      ret("warehouse_name") = _warehouse_name
      ret("branch_name") = _branch_name
      ret("currencyname") = _currencyname
      ret("iso_currency_code") = _iso_currency_code
      ret("customer_name") = _customer_name
      Return ret
    End Function 'ToDictionary

    ''' <summary>
    ''' colidx maps a column name to its reader ordinal. A column not listed leaves its field
    ''' untouched. As in _FromDictionary, fields are assigned directly and no change notification is
    ''' raised. The select must yield, for each field, a column type that suits the typed getter
    ''' used for it.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, colidx As Dictionary(Of String, Integer))
      ' i is overwritten by each successful lookup and read only after one.
      Dim i As Integer = 0
      ' Only the row the reader is on is read. Read is never called here, so the caller positions
      ' the reader before each call. The select returns names such as INVOICENO in upper case, so
      ' these lower-case lookups hit only when colidx has lower-case keys or a comparer that
      ' ignores case.
      If colidx.TryGetValue("invoiceno", i) Then
        ' The null check comes first because the typed getters cannot return a database null.
        If (reader.IsDBNull(i)) Then
          _invoiceno = Nothing
        Else
          ' GetInt32 returns an Integer, which widens into the nullable field without an explicit
          ' conversion.
          _invoiceno = reader.GetInt32(i)
        End If
      End If
      If colidx.TryGetValue("is_stock_collected", i) Then
        If (reader.IsDBNull(i)) Then
          ' With this class's select the column is coalesced and never null, so this branch is
          ' taken only when colidx points at a column from other SQL.
          _is_stock_collected = Nothing
        Else
          _is_stock_collected = reader.GetBoolean(i)
        End If
      End If
      If colidx.TryGetValue("custno", i) Then
        If (reader.IsDBNull(i)) Then
          _custno = Nothing
        Else
          _custno = reader.GetInt32(i)
        End If
      End If
      If colidx.TryGetValue("invoiceamt", i) Then
        If (reader.IsDBNull(i)) Then
          _invoiceamt = Nothing
        Else
          _invoiceamt = reader.GetDecimal(i)
        End If
      End If
      If colidx.TryGetValue("invoicedate", i) Then
        If (reader.IsDBNull(i)) Then
          _invoicedate = Nothing
        Else
          ' The value keeps its time of day as read. Nothing here cuts it down to a date.
          _invoicedate = reader.GetDateTime(i)
        End If
      End If
      If colidx.TryGetValue("transactiondate", i) Then
        If (reader.IsDBNull(i)) Then
          _transactiondate = Nothing
        Else
          _transactiondate = reader.GetDateTime(i)
        End If
      End If
      If colidx.TryGetValue("totalinc", i) Then
        If (reader.IsDBNull(i)) Then
          _totalinc = Nothing
        Else
          _totalinc = reader.GetDecimal(i)
        End If
      End If
      If colidx.TryGetValue("invoicetype", i) Then
        If (reader.IsDBNull(i)) Then
          _invoicetype = Nothing
        Else
          _invoicetype = reader.GetString(i)
        End If
      End If
      If colidx.TryGetValue("invtype", i) Then
        If (reader.IsDBNull(i)) Then
          _invtype = Nothing
        Else
          ' With this select invtype is never null, because the CASE always ends in 'UNKNOWN'.
          _invtype = reader.GetString(i)
        End If
      End If
      If colidx.TryGetValue("orderno", i) Then
        If (reader.IsDBNull(i)) Then
          _orderno = Nothing
        Else
          _orderno = reader.GetString(i)
        End If
      End If
      If colidx.TryGetValue("dbcode", i) Then
        If (reader.IsDBNull(i)) Then
          _dbcode = Nothing
        Else
          _dbcode = reader.GetString(i)
        End If
      End If
      If colidx.TryGetValue("name", i) Then
        If (reader.IsDBNull(i)) Then
          _name = Nothing
        Else
          ' Because of the coalesce in the select, name is null only when DBMASTER.NAME and
          ' CUSTOMER_NAME are both null.
          _name = reader.GetString(i)
        End If
      End If
      If colidx.TryGetValue("recurinvoiceno", i) Then
        If (reader.IsDBNull(i)) Then
          _recurinvoiceno = Nothing
        Else
          _recurinvoiceno = reader.GetInt32(i)
        End If
      End If
      If colidx.TryGetValue("selected", i) Then
        If (reader.IsDBNull(i)) Then
          _selected = Nothing
        Else
          ' The select yields 0 for selected on every row, so a record reloaded from it starts
          ' unselected and loses any selection made in memory.
          _selected = reader.GetBoolean(i)
        End If
      End If
      If colidx.TryGetValue("quoteno", i) Then
        If (reader.IsDBNull(i)) Then
          _quoteno = Nothing
        Else
          _quoteno = reader.GetInt32(i)
        End If
      End If
      If colidx.TryGetValue("jobcardno", i) Then
        If (reader.IsDBNull(i)) Then
          _jobcardno = Nothing
        Else
          _jobcardno = reader.GetInt32(i)
        End If
      End If
      If colidx.TryGetValue("empcode", i) Then
        If (reader.IsDBNull(i)) Then
          _empcode = Nothing
        Else
          _empcode = reader.GetString(i)
        End If
      End If
      If colidx.TryGetValue("discount_amount", i) Then
        If (reader.IsDBNull(i)) Then
          _discount_amount = Nothing
        Else
          _discount_amount = reader.GetDecimal(i)
        End If
      End If
      If colidx.TryGetValue("discount_percent", i) Then
        If (reader.IsDBNull(i)) Then
          _discount_percent = Nothing
        Else
          _discount_percent = reader.GetDecimal(i)
        End If
      End If
      If colidx.TryGetValue("editdate", i) Then
        If (reader.IsDBNull(i)) Then
          _editdate = Nothing
        Else
          ' A null editdate leaves Date.MinValue. Setting Date.MinValue through the property
          ' afterwards counts as no change.
          _editdate = reader.GetDateTime(i)
        End If
      End If
      If colidx.TryGetValue("due", i) Then
        If (reader.IsDBNull(i)) Then
          _due = Nothing
        Else
          _due = reader.GetDecimal(i)
        End If
      End If
      If colidx.TryGetValue("total_discount_amt", i) Then
        If (reader.IsDBNull(i)) Then
          _total_discount_amt = Nothing
        Else
          _total_discount_amt = reader.GetDecimal(i)
        End If
      End If
      If colidx.TryGetValue("total_discount_perc", i) Then
        If (reader.IsDBNull(i)) Then
          _total_discount_perc = Nothing
        Else
          _total_discount_perc = reader.GetDecimal(i)
        End If
      End If
      If colidx.TryGetValue("total_discount_line", i) Then
        If (reader.IsDBNull(i)) Then
          _total_discount_line = Nothing
        Else
          _total_discount_line = reader.GetDecimal(i)
        End If
      End If
      If colidx.TryGetValue("turnover", i) Then
        If (reader.IsDBNull(i)) Then
          _turnover = Nothing
        Else
          _turnover = reader.GetDecimal(i)
        End If
      End If
      If colidx.TryGetValue("due_date", i) Then
        If (reader.IsDBNull(i)) Then
          _due_date = Nothing
        Else
          ' A null due_date stays Nothing here, unlike due, which turns a null into 0.
          _due_date = reader.GetDateTime(i)
        End If
      End If
      If colidx.TryGetValue("is_paid", i) Then
        If (reader.IsDBNull(i)) Then
          _is_paid = Nothing
        Else
          _is_paid = reader.GetBoolean(i)
        End If
      End If
      If colidx.TryGetValue("pay_date", i) Then
        If (reader.IsDBNull(i)) Then
          _pay_date = Nothing
        Else
          _pay_date = reader.GetDateTime(i)
        End If
      End If
      If colidx.TryGetValue("terms", i) Then
        If (reader.IsDBNull(i)) Then
          _terms = Nothing
        Else
          _terms = reader.GetString(i)
        End If
      End If
      If colidx.TryGetValue("salesorderno", i) Then
        If (reader.IsDBNull(i)) Then
          _salesorderno = Nothing
        Else
          _salesorderno = reader.GetInt32(i)
        End If
      End If
      If colidx.TryGetValue("branchno", i) Then
        If (reader.IsDBNull(i)) Then
          _branchno = Nothing
        Else
          _branchno = reader.GetInt32(i)
        End If
      End If
      If colidx.TryGetValue("totalex", i) Then
        If (reader.IsDBNull(i)) Then
          _totalex = Nothing
        Else
          _totalex = reader.GetDecimal(i)
        End If
      End If
      If colidx.TryGetValue("tillno", i) Then
        If (reader.IsDBNull(i)) Then
          _tillno = Nothing
        Else
          _tillno = reader.GetInt32(i)
        End If
      End If
      If colidx.TryGetValue("note", i) Then
        If (reader.IsDBNull(i)) Then
          _note = Nothing
        Else
          _note = reader.GetString(i)
        End If
      End If
      If colidx.TryGetValue("warehouse_name", i) Then
        If (reader.IsDBNull(i)) Then
          _warehouse_name = Nothing
        Else
          ' warehouse_name is null when SENDING_WAREHOUSENO is null or matches no warehouse row.
          _warehouse_name = reader.GetString(i)
        End If
      End If
      If colidx.TryGetValue("branch_name", i) Then
        If (reader.IsDBNull(i)) Then
          _branch_name = Nothing
        Else
          _branch_name = reader.GetString(i)
        End If
      End If
      If colidx.TryGetValue("currencyname", i) Then
        If (reader.IsDBNull(i)) Then
          _currencyname = Nothing
        Else
          _currencyname = reader.GetString(i)
        End If
      End If
      If colidx.TryGetValue("iso_currency_code", i) Then
        If (reader.IsDBNull(i)) Then
          _iso_currency_code = Nothing
        Else
          _iso_currency_code = reader.GetString(i)
        End If
      End If
      If colidx.TryGetValue("customer_name", i) Then
        If (reader.IsDBNull(i)) Then
          _customer_name = Nothing
        Else
          ' customer_name is read even when name already holds the same text through the fallback.
          ' The two fields are loaded and kept apart.
          _customer_name = reader.GetString(i)
        End If
      End If
    End Sub ' FromReader

    ''' <summary>
    ''' The column aliases match the lower-case keys that the loaders look up, once case is ignored.
    ''' A left join yields one row per match, so an invoice appears more than once if, for example,
    ''' two C_BRANCHES rows share its BRANCHNO.
    ''' </summary>
    <IgnoreDataMember> Public Overrides ReadOnly Property __SQL_Select_All As String
      Get
        ' All joins are LEFT, so an invoice stays in the result even with no matching customer,
        ' payment terms, warehouse, branch, currency or rep; the columns from the missing row come
        ' back null. There is no WHERE or ORDER BY, so every invoice is returned. The CDATA
        ' section lets the SQL hold <, > and & as written.
        Dim xml As XElement = <sql><![CDATA[SELECT
  INV_INVOICE.INVOICENO,
  coalesce(INV_INVOICE.IS_STOCK_COLLECTED,0) as IS_STOCK_COLLECTED,
  INV_INVOICE.CUSTNO,
  INV_INVOICE.INVOICEAMT,
  INV_INVOICE.INVOICEDATE,
  INV_INVOICE.TRANSACTIONDATE,
  INV_INVOICE.TOTALINC,
  INV_INVOICE.INVOICETYPE,
  CASE WHEN INV_INVOICE.INVOICETYPE = 'C' THEN 'Cash' WHEN INV_INVOICE.INVOICETYPE = 'A' THEN 'Account' ELSE 'UNKNOWN' END AS INVTYPE,
  INV_INVOICE.ORDERNO,
  DBMASTER.DBCODE,
  coalesce(DBMASTER.NAME,INV_INVOICE.CUSTOMER_NAME ) as name,
  INV_INVOICE.RECURINVOICENO,
  0 as selected,
  INV_INVOICE.QUOTENO,
  INV_INVOICE.JOBCARDNO,
  EMPREP.EMPCODE,
  INV_INVOICE.DISCOUNT_AMOUNT,
  INV_INVOICE.DISCOUNT_PERCENT,
  inv_invoice.editdate,
  inv_invoice.due,
  INV_INVOICE.TOTAL_DISCOUNT_AMT,
  INV_INVOICE.TOTAL_DISCOUNT_PERC,
  INV_INVOICE.TOTAL_DISCOUNT_LINE,
  INV_INVOICE.TOTALEX - INV_INVOICE.discount_amount as turnover,
  INV_INVOICE.due_date,
  coalesce(INV_INVOICE.IS_PAID,0) as IS_PAID,
  INV_INVOICE.PAY_DATE,
  DBPAYMENTTERMS.NAME AS terms,
  INV_INVOICE.SALESORDERNO,
  INV_INVOICE.BRANCHNO,
  INV_INVOICE.TOTALEX,
  INV_INVOICE.TILLNO,
  inv_invoice.note,
  STOCK_WAREHOUSE.NAME as warehouse_name,
  C_BRANCHES.BRANCH_NAME,
  C_CURRENCy.description as currencyname,
  c_currency.ISO_CURRENCY_CODE,
  INV_INVOICE.CUSTOMER_NAME
FROM
  INV_INVOICE
  LEFT JOIN DBMASTER ON INV_INVOICE.CUSTNO = DBMASTER.CUSTNO
  LEFT JOIN DBPAYMENTTERMS ON DBMASTER.PAYMENTTERMSNO = DBPAYMENTTERMS.PAYMENTTERMSNO
  left join STOCK_WAREHOUSE on INV_INVOICE.SENDING_WAREHOUSENO = STOCK_WAREHOUSE.WAREHOUSENO
  left join C_BRANCHES on (INV_INVOICE.BRANCHNO = C_BRANCHES.BRANCHNO)      
  LEFT JOIN C_CURRENCY ON C_CURRENCY.currencyno = INV_INVOICE.currencyno  
  LEFT JOIN EMPLOYEES as EMPREP ON INV_INVOICE.REPNO = EMPREP.EMPNO 
  ]]></sql>
        ' Value returns the text inside the sql element without the tags. The string is built
        ' again on every call.
        Return xml.Value
      End Get
    End Property

    <IgnoreDataMember> Public Overrides ReadOnly Property __SQL_Count_All As String
      Get
        ' Only INV_INVOICE rows are counted, without the joins. The count equals the number of
        ' rows from __SQL_Select_All only when each left join finds at most one row per invoice.
        ' For example, two branch rows with the same BRANCHNO make the select return one row more
        ' than this count.
        Dim xml As XElement = <sql><![CDATA[SELECT count(*) FROM INV_INVOICE]]></sql>
        Return xml.Value
      End Get
    End Property
  End Class 'invoice_stockcollect_lookup

End Namespace
