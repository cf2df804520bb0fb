' Holds one row of a query that joins customers with their recurring invoice schedules and adds
' dealer, account manager, commission customer and first-invoice details. Each of the 37 columns
' is a private field behind an Overridable property, and each setter calls PropertyHasChanged only
' when the new value really differs. Rows are filled in bulk by _FromSQLReader, from the result of
' __SQL_Select_All, or by _FromDictionary; both write the fields directly and raise no change
' notifications, while _ToDictionary produces the reverse mapping. __SQL_Count_All wraps the same
' SELECT to count rows. Adding or renaming a column therefore touches the SQL text twice, the
' field and property, _Fields and all three mapping methods. The partial class is completed by the
' commission percentage properties, which derive from and write back commission_amount.
Option Explicit On
Option Strict On

Imports System.Data
Imports System.Runtime.Serialization
Imports melredor.Components

Namespace Queries
Partial Public Class invoice_recurring_lookup
    Inherits DDBaseGeneric(Of invoice_recurring_lookup)

#Region " QHash "

	''' <summary>
	''' Returns the same fixed literal for every instance. IgnoreDataMember keeps it out of
	''' data-contract serialization, as it does for the other double-underscore members, so only the
	''' column properties travel in serialized rows.
	''' </summary>
	<IgnoreDataMember>
	Public ReadOnly Property __qhash As String
		Get
			Return "dcf1427b6561e7338f02ecf5e32d27a3c53de149"
		End Get
	End Property

#End Region

#Region " __table "

	''' <summary>
	''' No single table name is returned because the columns come from the multi-table SELECT in
	''' __SQL_Select_All rather than from one table.
	''' </summary>
	<IgnoreDataMember>
	Public Overrides ReadOnly Property __table As String
		Get
			Return Nothing
		End Get
	End Property

#End Region

#Region " __primarykey "

	''' <summary>
	''' The key accessor has no storage. The getter always yields Nothing and the empty setter
	''' discards whatever is assigned, so code that sets a key and reads it back gets Nothing.
	''' </summary>
	<IgnoreDataMember>
	Public Overrides Property __primarykey As Object
		Get
			Return Nothing
		End Get
		Set(value As Object)

		End Set
	End Property

#End Region

#Region " __pkcolname "

	<IgnoreDataMember>
	Public Overrides ReadOnly Property __pkcolname As String
		Get
			Return ""
		End Get
	End Property

#End Region

#Region " dbcode "

	''' <summary>
	''' Like every field below, _dbcode is also written directly by _FromDictionary and
	''' _FromSQLReader, which bypass the setter and so raise no notification.
	''' </summary>
	Private _dbcode As System.String

	<System.Runtime.Serialization.DataMemberAttribute()>
	Public Overridable Property dbcode As System.String
		Get
			Return _dbcode
		End Get
		Set(value As System.String)
			' String change detection works in three cases. Nothing over Nothing is no change.
			' Nothing over a value is a change. Otherwise String.Equals compares ordinally and
			' case-sensitively, so "ab" over "AB" notifies but "ab" over "ab" does not.
			Dim hasChanged As Boolean = False
			If value Is Nothing Then
				If _dbcode IsNot Nothing Then
					hasChanged = True
				End If
			Else
				If Not value.Equals(_dbcode) Then
					hasChanged = True
				End If
			End If
			If hasChanged Then
                ' The field is updated before PropertyHasChanged is called, so anything reacting
                ' to the notification already reads the new value.
                _dbcode = value
                PropertyHasChanged("dbcode")
			End If
		End Set
	End Property

#End Region

#Region " custno "

	''' <summary>
	''' Nullable, so a NULL customer number from the database stays distinguishable from 0. The
	''' query joins DBMASTER to INV_RECUR_INVOICE on this column.
	''' </summary>
	Private _custno As System.Nullable(Of System.Int32)

	<System.Runtime.Serialization.DataMemberAttribute()>
	Public Overridable Property custno As System.Nullable(Of System.Int32)
		Get
			Return _custno
		End Get
		Set(value As System.Nullable(Of System.Int32))
			Dim hasChanged As Boolean = False
			' Nullable change detection: clearing a value that is already empty is no change.
			' Otherwise value.Equals compares against the current field, and that comparison is
			' False when the field is empty. For example, setting 5 over an empty custno notifies,
			' but setting 5 over 5 does not.
			If Not value.HasValue Then
				If _custno.HasValue Then
					hasChanged = True
				End If
			Else
				If Not value.Equals(_custno) Then
					hasChanged = True
				End If
			End If
			If hasChanged Then
                _custno = value
                ' The notification name is the literal property name, so renaming the property
                ' requires renaming this string too.
                PropertyHasChanged("custno")
			End If
		End Set
	End Property

#End Region

#Region " clerkno_empno "

	''' <summary>
	''' In the query this column drives the EMPLOYEES join, so accountmanager_empcode is looked up
	''' from this number, not from rep_empno.
	''' </summary>
	Private _clerkno_empno As System.Nullable(Of System.Int32)

	<System.Runtime.Serialization.DataMemberAttribute()>
	Public Overridable Property clerkno_empno As System.Nullable(Of System.Int32)
		Get
			Return _clerkno_empno
		End Get
		Set(value As System.Nullable(Of System.Int32))
			Dim hasChanged As Boolean = False
			If Not value.HasValue Then
				If _clerkno_empno.HasValue Then
					hasChanged = True
				End If
			Else
				If Not value.Equals(_clerkno_empno) Then
					hasChanged = True
				End If
			End If
			If hasChanged Then
                _clerkno_empno = value
                PropertyHasChanged("clerkno_empno")
			End If
		End Set
	End Property

#End Region

#Region " dealerno "

	''' <summary>
	''' Matched against CREDITORNO in crmaster to produce dealer_crcode. A NULL here leaves
	''' dealer_crcode Nothing.
	''' </summary>
	Private _dealerno As System.Nullable(Of System.Int32)

	<System.Runtime.Serialization.DataMemberAttribute()>
	Public Overridable Property dealerno As System.Nullable(Of System.Int32)
		Get
			Return _dealerno
		End Get
		Set(value As System.Nullable(Of System.Int32))
			Dim hasChanged As Boolean = False
			If Not value.HasValue Then
				If _dealerno.HasValue Then
					hasChanged = True
				End If
			Else
				If Not value.Equals(_dealerno) Then
					hasChanged = True
				End If
			End If
			If hasChanged Then
                _dealerno = value
                PropertyHasChanged("dealerno")
			End If
		End Set
	End Property

#End Region

#Region " invoiceamt "

	''' <summary>
	''' Decimal and not nullable: a NULL from the database or from a dictionary is stored as 0, so a
	''' zero amount and a missing one cannot be told apart here.
	''' </summary>
	Private _invoiceamt As System.Decimal

	<System.Runtime.Serialization.DataMemberAttribute()>
	Public Overridable Property invoiceamt As System.Decimal
		Get
			Return _invoiceamt
		End Get
		Set(value As System.Decimal)
			Dim hasChanged As Boolean = False
			' Decimal <> compares numerically, so 10.0 and 10.00 count as equal. In that case no
			' notification is raised and the previously stored scale is kept.
			If _invoiceamt <> value Then
				hasChanged = True
			End If
			If hasChanged Then
                _invoiceamt = value
                PropertyHasChanged("invoiceamt")
			End If
		End Set
	End Property

#End Region

#Region " recurinvoiceno "

	''' <summary>
	''' The query also uses this number to attach the first-invoice data from finv. A row without it
	''' gets no firstinvoice values.
	''' </summary>
	Private _recurinvoiceno As System.Nullable(Of System.Int32)

	<System.Runtime.Serialization.DataMemberAttribute()>
	Public Overridable Property recurinvoiceno As System.Nullable(Of System.Int32)
		Get
			Return _recurinvoiceno
		End Get
		Set(value As System.Nullable(Of System.Int32))
			Dim hasChanged As Boolean = False
			If Not value.HasValue Then
				If _recurinvoiceno.HasValue Then
					hasChanged = True
				End If
			Else
				If Not value.Equals(_recurinvoiceno) Then
					hasChanged = True
				End If
			End If
			If hasChanged Then
                _recurinvoiceno = value
                PropertyHasChanged("recurinvoiceno")
			End If
		End Set
	End Property

#End Region

#Region " last_processed "

	''' <summary>
	''' Nullable DateTime, so a schedule that has never been processed stays empty instead of
	''' holding DateTime.MinValue.
	''' </summary>
	Private _last_processed As System.Nullable(Of System.DateTime)

	<System.Runtime.Serialization.DataMemberAttribute()>
	Public Overridable Property last_processed As System.Nullable(Of System.DateTime)
		Get
			Return _last_processed
		End Get
		Set(value As System.Nullable(Of System.DateTime))
			Dim hasChanged As Boolean = False
			If Not value.HasValue Then
				If _last_processed.HasValue Then
					hasChanged = True
				End If
			Else
				' DateTime.Equals compares ticks only, so a value that differs from the stored one
				' only in its DateTimeKind is not treated as a change and raises no notification.
				If Not value.Equals(_last_processed) Then
					hasChanged = True
				End If
			End If
			If hasChanged Then
                _last_processed = value
                PropertyHasChanged("last_processed")
			End If
		End Set
	End Property

#End Region

#Region " begin_date "

	''' <summary>
	''' Read straight from INV_RECUR_INVOICE. Nothing in this class checks begin_date against
	''' end_date.
	''' </summary>
	Private _begin_date As System.Nullable(Of System.DateTime)

	<System.Runtime.Serialization.DataMemberAttribute()>
	Public Overridable Property begin_date As System.Nullable(Of System.DateTime)
		Get
			Return _begin_date
		End Get
		Set(value As System.Nullable(Of System.DateTime))
			Dim hasChanged As Boolean = False
			If Not value.HasValue Then
				If _begin_date.HasValue Then
					hasChanged = True
				End If
			Else
				If Not value.Equals(_begin_date) Then
					hasChanged = True
				End If
			End If
			If hasChanged Then
                _begin_date = value
                PropertyHasChanged("begin_date")
			End If
		End Set
	End Property

#End Region

#Region " end_date "

	''' <summary>
	''' End of the schedule. An empty value stays distinct from any real date, and the setter treats
	''' clearing it as a change.
	''' </summary>
	Private _end_date As System.Nullable(Of System.DateTime)

	<System.Runtime.Serialization.DataMemberAttribute()>
	Public Overridable Property end_date As System.Nullable(Of System.DateTime)
		Get
			Return _end_date
		End Get
		Set(value As System.Nullable(Of System.DateTime))
			Dim hasChanged As Boolean = False
			If Not value.HasValue Then
				If _end_date.HasValue Then
					hasChanged = True
				End If
			Else
				If Not value.Equals(_end_date) Then
					hasChanged = True
				End If
			End If
			If hasChanged Then
                _end_date = value
                PropertyHasChanged("end_date")
			End If
		End Set
	End Property

#End Region

#Region " interval "

	''' <summary>
	''' Read as an Int32 and only stored; no arithmetic on it happens in this class.
	''' </summary>
	Private _interval As System.Nullable(Of System.Int32)

	<System.Runtime.Serialization.DataMemberAttribute()>
	Public Overridable Property interval As System.Nullable(Of System.Int32)
		Get
			Return _interval
		End Get
		Set(value As System.Nullable(Of System.Int32))
			Dim hasChanged As Boolean = False
			If Not value.HasValue Then
				If _interval.HasValue Then
					hasChanged = True
				End If
			Else
				If Not value.Equals(_interval) Then
					hasChanged = True
				End If
			End If
			If hasChanged Then
                _interval = value
                PropertyHasChanged("interval")
			End If
		End Set
	End Property

#End Region

#Region " next_date "

	''' <summary>
	''' days_till_next is derived from this column in SQL at query time only. Assigning next_date
	''' here does not recompute days_till_next.
	''' </summary>
	Private _next_date As System.Nullable(Of System.DateTime)

	<System.Runtime.Serialization.DataMemberAttribute()>
	Public Overridable Property next_date As System.Nullable(Of System.DateTime)
		Get
			Return _next_date
		End Get
		Set(value As System.Nullable(Of System.DateTime))
			Dim hasChanged As Boolean = False
			If Not value.HasValue Then
				If _next_date.HasValue Then
					hasChanged = True
				End If
			Else
				If Not value.Equals(_next_date) Then
					hasChanged = True
				End If
			End If
			If hasChanged Then
                _next_date = value
                PropertyHasChanged("next_date")
			End If
		End Set
	End Property

#End Region

#Region " totalinc "

	''' <summary>
	''' Also serves as the divisor for CommisionPercentageOfTotalIncl. When it is 0 that percentage
	''' reads as 0.
	''' </summary>
	Private _totalinc As System.Decimal

	<System.Runtime.Serialization.DataMemberAttribute()>
	Public Overridable Property totalinc As System.Decimal
		Get
			Return _totalinc
		End Get
		Set(value As System.Decimal)
			Dim hasChanged As Boolean = False
			If _totalinc <> value Then
				hasChanged = True
			End If
			If hasChanged Then
                _totalinc = value
                PropertyHasChanged("totalinc")
			End If
		End Set
	End Property

#End Region

#Region " totalex "

	''' <summary>
	''' Also serves as the divisor for CommisionPercentageOfTotalExcl. When it is 0 that percentage
	''' reads as 0.
	''' </summary>
	Private _totalex As System.Decimal

	<System.Runtime.Serialization.DataMemberAttribute()>
	Public Overridable Property totalex As System.Decimal
		Get
			Return _totalex
		End Get
		Set(value As System.Decimal)
			Dim hasChanged As Boolean = False
			If _totalex <> value Then
				hasChanged = True
			End If
			If hasChanged Then
                _totalex = value
                PropertyHasChanged("totalex")
			End If
		End Set
	End Property

#End Region

#Region " days_till_next "

	''' <summary>
	''' Computed in the query as the day difference between NEXT_DATE and the current date, or -1
	''' when NEXT_DATE is NULL. For example, a NEXT_DATE 7 days ahead gives 7. A NEXT_DATE exactly
	''' one day in the past also gives -1, so -1 alone does not prove NEXT_DATE was empty.
	''' </summary>
	Private _days_till_next As System.Nullable(Of System.Int32)

	<System.Runtime.Serialization.DataMemberAttribute()>
	Public Overridable Property days_till_next As System.Nullable(Of System.Int32)
		Get
			Return _days_till_next
		End Get
		Set(value As System.Nullable(Of System.Int32))
			Dim hasChanged As Boolean = False
			If Not value.HasValue Then
				If _days_till_next.HasValue Then
					hasChanged = True
				End If
			Else
				If Not value.Equals(_days_till_next) Then
					hasChanged = True
				End If
			End If
			If hasChanged Then
                _days_till_next = value
                PropertyHasChanged("days_till_next")
			End If
		End Set
	End Property

#End Region

#Region " has_dtorder "

	''' <summary>
	''' Boolean fields turn a NULL into False in both loaders, so an unknown flag and a false flag
	''' look the same after loading.
	''' </summary>
	Private _has_dtorder As System.Boolean

	<System.Runtime.Serialization.DataMemberAttribute()>
	Public Overridable Property has_dtorder As System.Boolean
		Get
			Return _has_dtorder
		End Get
		Set(value As System.Boolean)
			Dim hasChanged As Boolean = False
			If _has_dtorder <> value Then
				hasChanged = True
			End If
			If hasChanged Then
                _has_dtorder = value
                PropertyHasChanged("has_dtorder")
			End If
		End Set
	End Property

#End Region

#Region " name "

	''' <summary>
	''' The customer's own name from DBMASTER. This is separate from commission_customer_name, which
	''' comes from a second DBMASTER join.
	''' </summary>
	Private _name As System.String

	<System.Runtime.Serialization.DataMemberAttribute()>
	Public Overridable Property name As System.String
		Get
			Return _name
		End Get
		Set(value As System.String)
			Dim hasChanged As Boolean = False
			If value Is Nothing Then
				If _name IsNot Nothing Then
					hasChanged = True
				End If
			Else
				If Not value.Equals(_name) Then
					hasChanged = True
				End If
			End If
			If hasChanged Then
                _name = value
                PropertyHasChanged("name")
			End If
		End Set
	End Property

#End Region

#Region " rep_empno "

	''' <summary>
	''' Carried through unchanged. Unlike clerkno_empno, it is not joined to EMPLOYEES by the query.
	''' </summary>
	Private _rep_empno As System.Nullable(Of System.Int32)

	<System.Runtime.Serialization.DataMemberAttribute()>
	Public Overridable Property rep_empno As System.Nullable(Of System.Int32)
		Get
			Return _rep_empno
		End Get
		Set(value As System.Nullable(Of System.Int32))
			Dim hasChanged As Boolean = False
			If Not value.HasValue Then
				If _rep_empno.HasValue Then
					hasChanged = True
				End If
			Else
				If Not value.Equals(_rep_empno) Then
					hasChanged = True
				End If
			End If
			If hasChanged Then
                _rep_empno = value
                PropertyHasChanged("rep_empno")
			End If
		End Set
	End Property

#End Region

#Region " selected "

	''' <summary>
	''' Not read from any table: the query emits the constant 0 for this column. Any other value in
	''' a row comes only from callers setting it after loading.
	''' </summary>
	Private _selected As System.Boolean

	<System.Runtime.Serialization.DataMemberAttribute()>
	Public Overridable Property selected As System.Boolean
		Get
			Return _selected
		End Get
		Set(value As System.Boolean)
			Dim hasChanged As Boolean = False
			' Plain Boolean comparison: setting the same flag twice raises one notification, and
			' only for the first assignment.
			If _selected <> value Then
				hasChanged = True
			End If
			If hasChanged Then
                _selected = value
                PropertyHasChanged("selected")
			End If
		End Set
	End Property

#End Region

#Region " orderno "

	''' <summary>
	''' Loaded as a string, so any order reference format survives unchanged; comparison in the
	''' setter is case-sensitive.
	''' </summary>
	Private _orderno As System.String

	<System.Runtime.Serialization.DataMemberAttribute()>
	Public Overridable Property orderno As System.String
		Get
			Return _orderno
		End Get
		Set(value As System.String)
			Dim hasChanged As Boolean = False
			If value Is Nothing Then
				If _orderno IsNot Nothing Then
					hasChanged = True
				End If
			Else
				If Not value.Equals(_orderno) Then
					hasChanged = True
				End If
			End If
			If hasChanged Then
                _orderno = value
                PropertyHasChanged("orderno")
			End If
		End Set
	End Property

#End Region

#Region " note "

	''' <summary>
	''' Free text that can be Nothing. Setting an empty string over Nothing counts as a change,
	''' since only Nothing equals Nothing here.
	''' </summary>
	Private _note As System.String

	<System.Runtime.Serialization.DataMemberAttribute()>
	Public Overridable Property note As System.String
		Get
			Return _note
		End Get
		Set(value As System.String)
			Dim hasChanged As Boolean = False
			If value Is Nothing Then
				If _note IsNot Nothing Then
					hasChanged = True
				End If
			Else
				If Not value.Equals(_note) Then
					hasChanged = True
				End If
			End If
			If hasChanged Then
                _note = value
                PropertyHasChanged("note")
			End If
		End Set
	End Property

#End Region

#Region " is_auto_escalation "

	''' <summary>
	''' Escalation settings are only stored here; nothing in this class applies them to invoiceamt
	''' or the totals.
	''' </summary>
	Private _is_auto_escalation As System.Boolean

	<System.Runtime.Serialization.DataMemberAttribute()>
	Public Overridable Property is_auto_escalation As System.Boolean
		Get
			Return _is_auto_escalation
		End Get
		Set(value As System.Boolean)
			Dim hasChanged As Boolean = False
			If _is_auto_escalation <> value Then
				hasChanged = True
			End If
			If hasChanged Then
                _is_auto_escalation = value
                PropertyHasChanged("is_auto_escalation")
			End If
		End Set
	End Property

#End Region

#Region " escalation_date "

	''' <summary>
	''' Nullable, so an escalation without a date stays empty rather than taking a default date.
	''' </summary>
	Private _escalation_date As System.Nullable(Of System.DateTime)

	<System.Runtime.Serialization.DataMemberAttribute()>
	Public Overridable Property escalation_date As System.Nullable(Of System.DateTime)
		Get
			Return _escalation_date
		End Get
		Set(value As System.Nullable(Of System.DateTime))
			Dim hasChanged As Boolean = False
			If Not value.HasValue Then
				If _escalation_date.HasValue Then
					hasChanged = True
				End If
			Else
				If Not value.Equals(_escalation_date) Then
					hasChanged = True
				End If
			End If
			If hasChanged Then
                _escalation_date = value
                PropertyHasChanged("escalation_date")
			End If
		End Set
	End Property

#End Region

#Region " escalation_interval "

	''' <summary>
	''' Read as an Int32 and kept as is. This class does no date arithmetic with it.
	''' </summary>
	Private _escalation_interval As System.Nullable(Of System.Int32)

	<System.Runtime.Serialization.DataMemberAttribute()>
	Public Overridable Property escalation_interval As System.Nullable(Of System.Int32)
		Get
			Return _escalation_interval
		End Get
		Set(value As System.Nullable(Of System.Int32))
			Dim hasChanged As Boolean = False
			If Not value.HasValue Then
				If _escalation_interval.HasValue Then
					hasChanged = True
				End If
			Else
				If Not value.Equals(_escalation_interval) Then
					hasChanged = True
				End If
			End If
			If hasChanged Then
                _escalation_interval = value
                PropertyHasChanged("escalation_interval")
			End If
		End Set
	End Property

#End Region

#Region " escalation_percentage "

	''' <summary>
	''' Decimal, so a NULL percentage loads as 0 and is indistinguishable from a stored zero.
	''' </summary>
	Private _escalation_percentage As System.Decimal

	<System.Runtime.Serialization.DataMemberAttribute()>
	Public Overridable Property escalation_percentage As System.Decimal
		Get
			Return _escalation_percentage
		End Get
		Set(value As System.Decimal)
			Dim hasChanged As Boolean = False
			If _escalation_percentage <> value Then
				hasChanged = True
			End If
			If hasChanged Then
                _escalation_percentage = value
                PropertyHasChanged("escalation_percentage")
			End If
		End Set
	End Property

#End Region

#Region " is_contract_paid "

	''' <summary>
	''' Boolean, so a NULL becomes False on load.
	''' </summary>
	Private _is_contract_paid As System.Boolean

	<System.Runtime.Serialization.DataMemberAttribute()>
	Public Overridable Property is_contract_paid As System.Boolean
		Get
			Return _is_contract_paid
		End Get
		Set(value As System.Boolean)
			Dim hasChanged As Boolean = False
			If _is_contract_paid <> value Then
				hasChanged = True
			End If
			If hasChanged Then
                _is_contract_paid = value
                PropertyHasChanged("is_contract_paid")
			End If
		End Set
	End Property

#End Region

#Region " renewal_date "

	''' <summary>
	''' Nullable date copied from INV_RECUR_INVOICE. An empty value means the column was NULL or not
	''' in the result.
	''' </summary>
	Private _renewal_date As System.Nullable(Of System.DateTime)

	<System.Runtime.Serialization.DataMemberAttribute()>
	Public Overridable Property renewal_date As System.Nullable(Of System.DateTime)
		Get
			Return _renewal_date
		End Get
		Set(value As System.Nullable(Of System.DateTime))
			Dim hasChanged As Boolean = False
			If Not value.HasValue Then
				If _renewal_date.HasValue Then
					hasChanged = True
				End If
			Else
				If Not value.Equals(_renewal_date) Then
					hasChanged = True
				End If
			End If
			If hasChanged Then
                _renewal_date = value
                PropertyHasChanged("renewal_date")
			End If
		End Set
	End Property

#End Region

#Region " intervaltype "

	''' <summary>
	''' Stored as returned. The setter compares it case-sensitively, so a change in letter case
	''' alone raises a notification.
	''' </summary>
	Private _intervaltype As System.String

	<System.Runtime.Serialization.DataMemberAttribute()>
	Public Overridable Property intervaltype As System.String
		Get
			Return _intervaltype
		End Get
		Set(value As System.String)
			Dim hasChanged As Boolean = False
			If value Is Nothing Then
				If _intervaltype IsNot Nothing Then
					hasChanged = True
				End If
			Else
				If Not value.Equals(_intervaltype) Then
					hasChanged = True
				End If
			End If
			If hasChanged Then
                _intervaltype = value
                PropertyHasChanged("intervaltype")
			End If
		End Set
	End Property

#End Region

#Region " last_invoiceno "

	''' <summary>
	''' The most recent invoice number recorded on the schedule row itself. This differs from the
	''' first-invoice data, which the query derives from INV_INVOICE.
	''' </summary>
	Private _last_invoiceno As System.Nullable(Of System.Int32)

	<System.Runtime.Serialization.DataMemberAttribute()>
	Public Overridable Property last_invoiceno As System.Nullable(Of System.Int32)
		Get
			Return _last_invoiceno
		End Get
		Set(value As System.Nullable(Of System.Int32))
			Dim hasChanged As Boolean = False
			If Not value.HasValue Then
				If _last_invoiceno.HasValue Then
					hasChanged = True
				End If
			Else
				If Not value.Equals(_last_invoiceno) Then
					hasChanged = True
				End If
			End If
			If hasChanged Then
                _last_invoiceno = value
                PropertyHasChanged("last_invoiceno")
			End If
		End Set
	End Property

#End Region

#Region " last_invoice_date "

	''' <summary>
	''' Nullable, so a schedule with no recorded invoice keeps this empty.
	''' </summary>
	Private _last_invoice_date As System.Nullable(Of System.DateTime)

	<System.Runtime.Serialization.DataMemberAttribute()>
	Public Overridable Property last_invoice_date As System.Nullable(Of System.DateTime)
		Get
			Return _last_invoice_date
		End Get
		Set(value As System.Nullable(Of System.DateTime))
			Dim hasChanged As Boolean = False
			If Not value.HasValue Then
				If _last_invoice_date.HasValue Then
					hasChanged = True
				End If
			Else
				If Not value.Equals(_last_invoice_date) Then
					hasChanged = True
				End If
			End If
			If hasChanged Then
                _last_invoice_date = value
                PropertyHasChanged("last_invoice_date")
			End If
		End Set
	End Property

#End Region

#Region " aktief "

	''' <summary>
	''' The column name is kept exactly as the database spells it. The dictionary keys, the reader
	''' lookup and the notification string all depend on it.
	''' </summary>
	Private _aktief As System.Boolean

	<System.Runtime.Serialization.DataMemberAttribute()>
	Public Overridable Property aktief As System.Boolean
		Get
			Return _aktief
		End Get
		Set(value As System.Boolean)
			Dim hasChanged As Boolean = False
			If _aktief <> value Then
				hasChanged = True
			End If
			If hasChanged Then
                _aktief = value
                PropertyHasChanged("aktief")
			End If
		End Set
	End Property

#End Region

#Region " is_suspended "

	''' <summary>
	''' Boolean, so a NULL in DBMASTER loads as False.
	''' </summary>
	Private _is_suspended As System.Boolean

	<System.Runtime.Serialization.DataMemberAttribute()>
	Public Overridable Property is_suspended As System.Boolean
		Get
			Return _is_suspended
		End Get
		Set(value As System.Boolean)
			Dim hasChanged As Boolean = False
			If _is_suspended <> value Then
				hasChanged = True
			End If
			If hasChanged Then
                _is_suspended = value
                PropertyHasChanged("is_suspended")
			End If
		End Set
	End Property

#End Region

#Region " dealer_crcode "

	''' <summary>
	''' Nothing when DEALERNO is NULL or has no matching crmaster row, because the dealer join is a
	''' left join.
	''' </summary>
	Private _dealer_crcode As System.String

	<System.Runtime.Serialization.DataMemberAttribute()>
	Public Overridable Property dealer_crcode As System.String
		Get
			Return _dealer_crcode
		End Get
		Set(value As System.String)
			Dim hasChanged As Boolean = False
			If value Is Nothing Then
				If _dealer_crcode IsNot Nothing Then
					hasChanged = True
				End If
			Else
				If Not value.Equals(_dealer_crcode) Then
					hasChanged = True
				End If
			End If
			If hasChanged Then
                _dealer_crcode = value
                PropertyHasChanged("dealer_crcode")
			End If
		End Set
	End Property

#End Region

#Region " accountmanager_empcode "

	''' <summary>
	''' Nothing when CLERKNO_EMPNO is NULL or matches no EMPLOYEES row, because that join is a left
	''' join.
	''' </summary>
	Private _accountmanager_empcode As System.String

	<System.Runtime.Serialization.DataMemberAttribute()>
	Public Overridable Property accountmanager_empcode As System.String
		Get
			Return _accountmanager_empcode
		End Get
		Set(value As System.String)
			Dim hasChanged As Boolean = False
			If value Is Nothing Then
				If _accountmanager_empcode IsNot Nothing Then
					hasChanged = True
				End If
			Else
				If Not value.Equals(_accountmanager_empcode) Then
					hasChanged = True
				End If
			End If
			If hasChanged Then
                _accountmanager_empcode = value
                PropertyHasChanged("accountmanager_empcode")
			End If
		End Set
	End Property

#End Region

#Region " commission_amount "

	''' <summary>
	''' Also written by the commission percentage setters in the other half of the class. Those
	''' route through this property, so they raise a notification for commission_amount.
	''' </summary>
	Private _commission_amount As System.Decimal

	<System.Runtime.Serialization.DataMemberAttribute()>
	Public Overridable Property commission_amount As System.Decimal
		Get
			Return _commission_amount
		End Get
		Set(value As System.Decimal)
			Dim hasChanged As Boolean = False
			If _commission_amount <> value Then
				hasChanged = True
			End If
			If hasChanged Then
                _commission_amount = value
                PropertyHasChanged("commission_amount")
			End If
		End Set
	End Property

#End Region

#Region " commission_customer_name "

	''' <summary>
	''' Comes from a second DBMASTER join on INV_RECUR_INVOICE.COMMISSION_CUSTOMERNO. It is Nothing
	''' when no commission customer is linked or found.
	''' </summary>
	Private _commission_customer_name As System.String

	<System.Runtime.Serialization.DataMemberAttribute()>
	Public Overridable Property commission_customer_name As System.String
		Get
			Return _commission_customer_name
		End Get
		Set(value As System.String)
			Dim hasChanged As Boolean = False
			If value Is Nothing Then
				If _commission_customer_name IsNot Nothing Then
					hasChanged = True
				End If
			Else
				If Not value.Equals(_commission_customer_name) Then
					hasChanged = True
				End If
			End If
			If hasChanged Then
                _commission_customer_name = value
                PropertyHasChanged("commission_customer_name")
			End If
		End Set
	End Property

#End Region

#Region " firstinvoice_date "

	''' <summary>
	''' Date of the first INV_INVOICE row linked to this RECURINVOICENO, as chosen by finv. It is
	''' Nothing when no invoice carries this recurring invoice number.
	''' </summary>
	Private _firstinvoice_date As System.Nullable(Of System.DateTime)

	<System.Runtime.Serialization.DataMemberAttribute()>
	Public Overridable Property firstinvoice_date As System.Nullable(Of System.DateTime)
		Get
			Return _firstinvoice_date
		End Get
		Set(value As System.Nullable(Of System.DateTime))
			Dim hasChanged As Boolean = False
			If Not value.HasValue Then
				If _firstinvoice_date.HasValue Then
					hasChanged = True
				End If
			Else
				If Not value.Equals(_firstinvoice_date) Then
					hasChanged = True
				End If
			End If
			If hasChanged Then
                _firstinvoice_date = value
                PropertyHasChanged("firstinvoice_date")
			End If
		End Set
	End Property

#End Region

#Region " firstinvoice_due "

	''' <summary>
	''' DUE of that same first invoice. With no first invoice the left join yields NULL, which loads
	''' as 0.
	''' </summary>
	Private _firstinvoice_due As System.Decimal

	<System.Runtime.Serialization.DataMemberAttribute()>
	Public Overridable Property firstinvoice_due As System.Decimal
		Get
			Return _firstinvoice_due
		End Get
		Set(value As System.Decimal)
			Dim hasChanged As Boolean = False
			If _firstinvoice_due <> value Then
				hasChanged = True
			End If
			If hasChanged Then
                _firstinvoice_due = value
                PropertyHasChanged("firstinvoice_due")
			End If
		End Set
	End Property

#End Region

#Region " _Fields "

	''' <summary>
	''' Builds a new name-to-type map of all 37 columns on every call, in the same order as the
	''' SELECT list. Each type matches its field exactly, nullable where the field is nullable. The
	''' capacity of 37 only presizes the dictionary.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
		Dim dict As New Dictionary(Of String, Type)(37)

		dict("dbcode") = GetType(System.String)
		dict("custno") = GetType(System.Nullable(Of System.Int32))
		dict("clerkno_empno") = GetType(System.Nullable(Of System.Int32))
		dict("dealerno") = GetType(System.Nullable(Of System.Int32))
		dict("invoiceamt") = GetType(System.Decimal)
		dict("recurinvoiceno") = GetType(System.Nullable(Of System.Int32))
		dict("last_processed") = GetType(System.Nullable(Of System.DateTime))
		dict("begin_date") = GetType(System.Nullable(Of System.DateTime))
		dict("end_date") = GetType(System.Nullable(Of System.DateTime))
		dict("interval") = GetType(System.Nullable(Of System.Int32))
		dict("next_date") = GetType(System.Nullable(Of System.DateTime))
		dict("totalinc") = GetType(System.Decimal)
		dict("totalex") = GetType(System.Decimal)
		dict("days_till_next") = GetType(System.Nullable(Of System.Int32))
		dict("has_dtorder") = GetType(System.Boolean)
		dict("name") = GetType(System.String)
		dict("rep_empno") = GetType(System.Nullable(Of System.Int32))
		dict("selected") = GetType(System.Boolean)
		dict("orderno") = GetType(System.String)
		dict("note") = GetType(System.String)
		dict("is_auto_escalation") = GetType(System.Boolean)
		dict("escalation_date") = GetType(System.Nullable(Of System.DateTime))
		dict("escalation_interval") = GetType(System.Nullable(Of System.Int32))
		dict("escalation_percentage") = GetType(System.Decimal)
		dict("is_contract_paid") = GetType(System.Boolean)
		dict("renewal_date") = GetType(System.Nullable(Of System.DateTime))
		dict("intervaltype") = GetType(System.String)
		dict("last_invoiceno") = GetType(System.Nullable(Of System.Int32))
		dict("last_invoice_date") = GetType(System.Nullable(Of System.DateTime))
		dict("aktief") = GetType(System.Boolean)
		dict("is_suspended") = GetType(System.Boolean)
		dict("dealer_crcode") = GetType(System.String)
		dict("accountmanager_empcode") = GetType(System.String)
		dict("commission_amount") = GetType(System.Decimal)
		dict("commission_customer_name") = GetType(System.String)
		dict("firstinvoice_date") = GetType(System.Nullable(Of System.DateTime))
		dict("firstinvoice_due") = GetType(System.Decimal)
		Return dict
	End Function

#End Region

#Region " _FromDictionary "

	''' <summary>
	''' Copies values for whichever keys are present into the backing fields. Absent keys leave the
	''' current value untouched, so a partial dictionary patches a row instead of resetting it.
	''' Because fields are written directly, no PropertyHasChanged calls are made. Key matching
	''' follows the comparer of the dictionary passed in.
	''' </summary>
	Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
		' A single temporary receives the value for every TryGetValue below, and each block
		' overwrites it.
		Dim _tmp As Object = Nothing

		If dict.TryGetValue("dbcode", _tmp) Then
			' DBNull.Value is a singleton, so a reference comparison with Is identifies database
			' NULLs.
			If _tmp Is System.DBNull.Value Then
                _dbcode = Nothing
			Else
                ' CType converts the stored object at run time. A value that cannot convert throws
                ' here, and the fields after it in this method stay unloaded.
                _dbcode = CType(_tmp, System.String)
			End If
		End If

		If dict.TryGetValue("custno", _tmp) Then
			If _tmp Is System.DBNull.Value Then
                _custno = Nothing
			Else
                ' A boxed Int32 becomes a Nullable with HasValue True.
                _custno = CType(_tmp, System.Nullable(Of System.Int32))
			End If
		End If

		If dict.TryGetValue("clerkno_empno", _tmp) Then
			If _tmp Is System.DBNull.Value Then
                _clerkno_empno = Nothing
			Else
                _clerkno_empno = CType(_tmp, System.Nullable(Of System.Int32))
			End If
		End If

		If dict.TryGetValue("dealerno", _tmp) Then
			If _tmp Is System.DBNull.Value Then
                _dealerno = Nothing
			Else
                _dealerno = CType(_tmp, System.Nullable(Of System.Int32))
			End If
		End If

		If dict.TryGetValue("invoiceamt", _tmp) Then
			If _tmp Is System.DBNull.Value Then
                ' Assigning Nothing to a Decimal stores 0D, so a DBNull entry turns into zero, not
                ' an absent value.
                _invoiceamt = Nothing
			Else
                _invoiceamt = CType(_tmp, System.Decimal)
			End If
		End If

		If dict.TryGetValue("recurinvoiceno", _tmp) Then
			If _tmp Is System.DBNull.Value Then
                _recurinvoiceno = Nothing
			Else
                _recurinvoiceno = CType(_tmp, System.Nullable(Of System.Int32))
			End If
		End If

		If dict.TryGetValue("last_processed", _tmp) Then
			If _tmp Is System.DBNull.Value Then
                _last_processed = Nothing
			Else
                _last_processed = CType(_tmp, System.Nullable(Of System.DateTime))
			End If
		End If

		If dict.TryGetValue("begin_date", _tmp) Then
			If _tmp Is System.DBNull.Value Then
                _begin_date = Nothing
			Else
                _begin_date = CType(_tmp, System.Nullable(Of System.DateTime))
			End If
		End If

		If dict.TryGetValue("end_date", _tmp) Then
			If _tmp Is System.DBNull.Value Then
                _end_date = Nothing
			Else
                _end_date = CType(_tmp, System.Nullable(Of System.DateTime))
			End If
		End If

		If dict.TryGetValue("interval", _tmp) Then
			If _tmp Is System.DBNull.Value Then
                _interval = Nothing
			Else
                _interval = CType(_tmp, System.Nullable(Of System.Int32))
			End If
		End If

		If dict.TryGetValue("next_date", _tmp) Then
			If _tmp Is System.DBNull.Value Then
                _next_date = Nothing
			Else
                _next_date = CType(_tmp, System.Nullable(Of System.DateTime))
			End If
		End If

		If dict.TryGetValue("totalinc", _tmp) Then
			If _tmp Is System.DBNull.Value Then
                _totalinc = Nothing
			Else
                _totalinc = CType(_tmp, System.Decimal)
			End If
		End If

		If dict.TryGetValue("totalex", _tmp) Then
			If _tmp Is System.DBNull.Value Then
                _totalex = Nothing
			Else
                _totalex = CType(_tmp, System.Decimal)
			End If
		End If

		If dict.TryGetValue("days_till_next", _tmp) Then
			If _tmp Is System.DBNull.Value Then
                _days_till_next = Nothing
			Else
                _days_till_next = CType(_tmp, System.Nullable(Of System.Int32))
			End If
		End If

		If dict.TryGetValue("has_dtorder", _tmp) Then
			If _tmp Is System.DBNull.Value Then
                ' Boolean entries map DBNull to False explicitly.
                _has_dtorder = False
			Else
                _has_dtorder = CType(_tmp, System.Boolean)
			End If
		End If

		If dict.TryGetValue("name", _tmp) Then
			If _tmp Is System.DBNull.Value Then
                _name = Nothing
			Else
                _name = CType(_tmp, System.String)
			End If
		End If

		If dict.TryGetValue("rep_empno", _tmp) Then
			If _tmp Is System.DBNull.Value Then
                _rep_empno = Nothing
			Else
                _rep_empno = CType(_tmp, System.Nullable(Of System.Int32))
			End If
		End If

		If dict.TryGetValue("selected", _tmp) Then
			If _tmp Is System.DBNull.Value Then
                _selected = False
			Else
                _selected = CType(_tmp, System.Boolean)
			End If
		End If

		If dict.TryGetValue("orderno", _tmp) Then
			If _tmp Is System.DBNull.Value Then
                _orderno = Nothing
			Else
                _orderno = CType(_tmp, System.String)
			End If
		End If

		If dict.TryGetValue("note", _tmp) Then
			If _tmp Is System.DBNull.Value Then
                _note = Nothing
			Else
                _note = CType(_tmp, System.String)
			End If
		End If

		If dict.TryGetValue("is_auto_escalation", _tmp) Then
			If _tmp Is System.DBNull.Value Then
                _is_auto_escalation = False
			Else
                _is_auto_escalation = CType(_tmp, System.Boolean)
			End If
		End If

		If dict.TryGetValue("escalation_date", _tmp) Then
			If _tmp Is System.DBNull.Value Then
                _escalation_date = Nothing
			Else
                _escalation_date = CType(_tmp, System.Nullable(Of System.DateTime))
			End If
		End If

		If dict.TryGetValue("escalation_interval", _tmp) Then
			If _tmp Is System.DBNull.Value Then
                _escalation_interval = Nothing
			Else
                _escalation_interval = CType(_tmp, System.Nullable(Of System.Int32))
			End If
		End If

		If dict.TryGetValue("escalation_percentage", _tmp) Then
			If _tmp Is System.DBNull.Value Then
                _escalation_percentage = Nothing
			Else
                _escalation_percentage = CType(_tmp, System.Decimal)
			End If
		End If

		If dict.TryGetValue("is_contract_paid", _tmp) Then
			If _tmp Is System.DBNull.Value Then
                _is_contract_paid = False
			Else
                _is_contract_paid = CType(_tmp, System.Boolean)
			End If
		End If

		If dict.TryGetValue("renewal_date", _tmp) Then
			If _tmp Is System.DBNull.Value Then
                _renewal_date = Nothing
			Else
                _renewal_date = CType(_tmp, System.Nullable(Of System.DateTime))
			End If
		End If

		If dict.TryGetValue("intervaltype", _tmp) Then
			If _tmp Is System.DBNull.Value Then
                _intervaltype = Nothing
			Else
                _intervaltype = CType(_tmp, System.String)
			End If
		End If

		If dict.TryGetValue("last_invoiceno", _tmp) Then
			If _tmp Is System.DBNull.Value Then
                _last_invoiceno = Nothing
			Else
                _last_invoiceno = CType(_tmp, System.Nullable(Of System.Int32))
			End If
		End If

		If dict.TryGetValue("last_invoice_date", _tmp) Then
			If _tmp Is System.DBNull.Value Then
                _last_invoice_date = Nothing
			Else
                _last_invoice_date = CType(_tmp, System.Nullable(Of System.DateTime))
			End If
		End If

		If dict.TryGetValue("aktief", _tmp) Then
			If _tmp Is System.DBNull.Value Then
                _aktief = False
			Else
                _aktief = CType(_tmp, System.Boolean)
			End If
		End If

		If dict.TryGetValue("is_suspended", _tmp) Then
			If _tmp Is System.DBNull.Value Then
                _is_suspended = False
			Else
                _is_suspended = CType(_tmp, System.Boolean)
			End If
		End If

		If dict.TryGetValue("dealer_crcode", _tmp) Then
			If _tmp Is System.DBNull.Value Then
                _dealer_crcode = Nothing
			Else
                _dealer_crcode = CType(_tmp, System.String)
			End If
		End If

		If dict.TryGetValue("accountmanager_empcode", _tmp) Then
			If _tmp Is System.DBNull.Value Then
                _accountmanager_empcode = Nothing
			Else
                _accountmanager_empcode = CType(_tmp, System.String)
			End If
		End If

		If dict.TryGetValue("commission_amount", _tmp) Then
			If _tmp Is System.DBNull.Value Then
                _commission_amount = Nothing
			Else
                _commission_amount = CType(_tmp, System.Decimal)
			End If
		End If

		If dict.TryGetValue("commission_customer_name", _tmp) Then
			If _tmp Is System.DBNull.Value Then
                _commission_customer_name = Nothing
			Else
                _commission_customer_name = CType(_tmp, System.String)
			End If
		End If

		If dict.TryGetValue("firstinvoice_date", _tmp) Then
			If _tmp Is System.DBNull.Value Then
                _firstinvoice_date = Nothing
			Else
                _firstinvoice_date = CType(_tmp, System.Nullable(Of System.DateTime))
			End If
		End If

		If dict.TryGetValue("firstinvoice_due", _tmp) Then
			If _tmp Is System.DBNull.Value Then
                ' As with the other Decimal columns, DBNull becomes 0D.
                _firstinvoice_due = Nothing
			Else
                _firstinvoice_due = CType(_tmp, System.Decimal)
			End If
		End If

	End Sub

#End Region

#Region " _ToDictionary "

	''' <summary>
	''' Returns a snapshot of all 37 fields under the same keys that _FromDictionary reads. Nullable
	''' fields box to their underlying type when set. An empty nullable boxes to Nothing, not to
	''' DBNull.Value.
	''' </summary>
	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		' A new dictionary is built on every call, so changing it afterwards does not affect this
		' row.
		Dim dict As New Dictionary(Of String, Object)(37)

		dict("dbcode") = _dbcode
		dict("custno") = _custno
		dict("clerkno_empno") = _clerkno_empno
		dict("dealerno") = _dealerno
		dict("invoiceamt") = _invoiceamt
		dict("recurinvoiceno") = _recurinvoiceno
		dict("last_processed") = _last_processed
		dict("begin_date") = _begin_date
		dict("end_date") = _end_date
		dict("interval") = _interval
		dict("next_date") = _next_date
		dict("totalinc") = _totalinc
		dict("totalex") = _totalex
		dict("days_till_next") = _days_till_next
		dict("has_dtorder") = _has_dtorder
		dict("name") = _name
		dict("rep_empno") = _rep_empno
		dict("selected") = _selected
		dict("orderno") = _orderno
		dict("note") = _note
		dict("is_auto_escalation") = _is_auto_escalation
		dict("escalation_date") = _escalation_date
		dict("escalation_interval") = _escalation_interval
		dict("escalation_percentage") = _escalation_percentage
		dict("is_contract_paid") = _is_contract_paid
		dict("renewal_date") = _renewal_date
		dict("intervaltype") = _intervaltype
		dict("last_invoiceno") = _last_invoiceno
		dict("last_invoice_date") = _last_invoice_date
		dict("aktief") = _aktief
		dict("is_suspended") = _is_suspended
		dict("dealer_crcode") = _dealer_crcode
		dict("accountmanager_empcode") = _accountmanager_empcode
		dict("commission_amount") = _commission_amount
		dict("commission_customer_name") = _commission_customer_name
		dict("firstinvoice_date") = _firstinvoice_date
		dict("firstinvoice_due") = _firstinvoice_due

		Return dict
	End Function

#End Region

#Region " _FromSQLReader "

	''' <summary>
	''' colidx maps a column name to its reader ordinal, and only columns present in it are read;
	''' all others keep their current value. Each non-NULL column is read with the typed getter for
	''' its field, so the provider must return Int32, Decimal, DateTime, Boolean or String for those
	''' columns respectively, otherwise the getter may throw and later fields stay unloaded.
	''' </summary>
	Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
		' One ordinal variable is reused for every lookup and is overwritten by each successful
		' TryGetValue.
		Dim idx As Integer = 0
		If colidx.TryGetValue("dbcode", idx) Then
			' IsDBNull has to be checked first because a typed getter returns a plain value and
			' cannot report a NULL as Nothing.
			If reader.IsDBNull(idx) Then
				_dbcode = Nothing
			Else
				_dbcode = CType(reader.GetString(idx), System.String)
			End If
		End If
		If colidx.TryGetValue("custno", idx) Then
			If reader.IsDBNull(idx) Then
				_custno = Nothing
			Else
				' GetInt32 returns a plain Integer. Assigning it to the Nullable field wraps it
				' with HasValue True.
				_custno = CType(reader.GetInt32(idx), System.Int32)
			End If
		End If
		If colidx.TryGetValue("clerkno_empno", idx) Then
			If reader.IsDBNull(idx) Then
				_clerkno_empno = Nothing
			Else
				_clerkno_empno = CType(reader.GetInt32(idx), System.Int32)
			End If
		End If
		If colidx.TryGetValue("dealerno", idx) Then
			If reader.IsDBNull(idx) Then
				_dealerno = Nothing
			Else
				_dealerno = CType(reader.GetInt32(idx), System.Int32)
			End If
		End If
		If colidx.TryGetValue("invoiceamt", idx) Then
			If reader.IsDBNull(idx) Then
				_invoiceamt = Nothing
			Else
				' Decimal NULLs are handled above by storing 0D, so only real values reach
				' GetDecimal.
				_invoiceamt = CType(reader.GetDecimal(idx), System.Decimal)
			End If
		End If
		If colidx.TryGetValue("recurinvoiceno", idx) Then
			If reader.IsDBNull(idx) Then
				_recurinvoiceno = Nothing
			Else
				_recurinvoiceno = CType(reader.GetInt32(idx), System.Int32)
			End If
		End If
		If colidx.TryGetValue("last_processed", idx) Then
			If reader.IsDBNull(idx) Then
				_last_processed = Nothing
			Else
				' GetDateTime returns a plain DateTime, which becomes a filled Nullable when
				' stored.
				_last_processed = CType(reader.GetDateTime(idx), System.DateTime)
			End If
		End If
		If colidx.TryGetValue("begin_date", idx) Then
			If reader.IsDBNull(idx) Then
				_begin_date = Nothing
			Else
				_begin_date = CType(reader.GetDateTime(idx), System.DateTime)
			End If
		End If
		If colidx.TryGetValue("end_date", idx) Then
			If reader.IsDBNull(idx) Then
				_end_date = Nothing
			Else
				_end_date = CType(reader.GetDateTime(idx), System.DateTime)
			End If
		End If
		If colidx.TryGetValue("interval", idx) Then
			If reader.IsDBNull(idx) Then
				_interval = Nothing
			Else
				_interval = CType(reader.GetInt32(idx), System.Int32)
			End If
		End If
		If colidx.TryGetValue("next_date", idx) Then
			If reader.IsDBNull(idx) Then
				_next_date = Nothing
			Else
				_next_date = CType(reader.GetDateTime(idx), System.DateTime)
			End If
		End If
		If colidx.TryGetValue("totalinc", idx) Then
			If reader.IsDBNull(idx) Then
				_totalinc = Nothing
			Else
				_totalinc = CType(reader.GetDecimal(idx), System.Decimal)
			End If
		End If
		If colidx.TryGetValue("totalex", idx) Then
			If reader.IsDBNull(idx) Then
				_totalex = Nothing
			Else
				_totalex = CType(reader.GetDecimal(idx), System.Decimal)
			End If
		End If
		If colidx.TryGetValue("days_till_next", idx) Then
			If reader.IsDBNull(idx) Then
				_days_till_next = Nothing
			Else
				' days_till_next is a computed expression in the SQL, so its result type depends
				' on how the database types a date difference, and it is read here as Int32.
				_days_till_next = CType(reader.GetInt32(idx), System.Int32)
			End If
		End If
		If colidx.TryGetValue("has_dtorder", idx) Then
			If reader.IsDBNull(idx) Then
				_has_dtorder = False
			Else
				_has_dtorder = CType(reader.GetBoolean(idx), System.Boolean)
			End If
		End If
		If colidx.TryGetValue("name", idx) Then
			If reader.IsDBNull(idx) Then
				_name = Nothing
			Else
				_name = CType(reader.GetString(idx), System.String)
			End If
		End If
		If colidx.TryGetValue("rep_empno", idx) Then
			If reader.IsDBNull(idx) Then
				_rep_empno = Nothing
			Else
				_rep_empno = CType(reader.GetInt32(idx), System.Int32)
			End If
		End If
		If colidx.TryGetValue("selected", idx) Then
			If reader.IsDBNull(idx) Then
				_selected = False
			Else
				' The query supplies a literal 0 for this column instead of a stored value.
				_selected = CType(reader.GetBoolean(idx), System.Boolean)
			End If
		End If
		If colidx.TryGetValue("orderno", idx) Then
			If reader.IsDBNull(idx) Then
				_orderno = Nothing
			Else
				_orderno = CType(reader.GetString(idx), System.String)
			End If
		End If
		If colidx.TryGetValue("note", idx) Then
			If reader.IsDBNull(idx) Then
				_note = Nothing
			Else
				_note = CType(reader.GetString(idx), System.String)
			End If
		End If
		If colidx.TryGetValue("is_auto_escalation", idx) Then
			If reader.IsDBNull(idx) Then
				_is_auto_escalation = False
			Else
				_is_auto_escalation = CType(reader.GetBoolean(idx), System.Boolean)
			End If
		End If
		If colidx.TryGetValue("escalation_date", idx) Then
			If reader.IsDBNull(idx) Then
				_escalation_date = Nothing
			Else
				_escalation_date = CType(reader.GetDateTime(idx), System.DateTime)
			End If
		End If
		If colidx.TryGetValue("escalation_interval", idx) Then
			If reader.IsDBNull(idx) Then
				_escalation_interval = Nothing
			Else
				_escalation_interval = CType(reader.GetInt32(idx), System.Int32)
			End If
		End If
		If colidx.TryGetValue("escalation_percentage", idx) Then
			If reader.IsDBNull(idx) Then
				_escalation_percentage = Nothing
			Else
				_escalation_percentage = CType(reader.GetDecimal(idx), System.Decimal)
			End If
		End If
		If colidx.TryGetValue("is_contract_paid", idx) Then
			If reader.IsDBNull(idx) Then
				_is_contract_paid = False
			Else
				_is_contract_paid = CType(reader.GetBoolean(idx), System.Boolean)
			End If
		End If
		If colidx.TryGetValue("renewal_date", idx) Then
			If reader.IsDBNull(idx) Then
				_renewal_date = Nothing
			Else
				_renewal_date = CType(reader.GetDateTime(idx), System.DateTime)
			End If
		End If
		If colidx.TryGetValue("intervaltype", idx) Then
			If reader.IsDBNull(idx) Then
				_intervaltype = Nothing
			Else
				_intervaltype = CType(reader.GetString(idx), System.String)
			End If
		End If
		If colidx.TryGetValue("last_invoiceno", idx) Then
			If reader.IsDBNull(idx) Then
				_last_invoiceno = Nothing
			Else
				_last_invoiceno = CType(reader.GetInt32(idx), System.Int32)
			End If
		End If
		If colidx.TryGetValue("last_invoice_date", idx) Then
			If reader.IsDBNull(idx) Then
				_last_invoice_date = Nothing
			Else
				_last_invoice_date = CType(reader.GetDateTime(idx), System.DateTime)
			End If
		End If
		If colidx.TryGetValue("aktief", idx) Then
			If reader.IsDBNull(idx) Then
				_aktief = False
			Else
				_aktief = CType(reader.GetBoolean(idx), System.Boolean)
			End If
		End If
		If colidx.TryGetValue("is_suspended", idx) Then
			If reader.IsDBNull(idx) Then
				_is_suspended = False
			Else
				_is_suspended = CType(reader.GetBoolean(idx), System.Boolean)
			End If
		End If
		If colidx.TryGetValue("dealer_crcode", idx) Then
			If reader.IsDBNull(idx) Then
				_dealer_crcode = Nothing
			Else
				_dealer_crcode = CType(reader.GetString(idx), System.String)
			End If
		End If
		If colidx.TryGetValue("accountmanager_empcode", idx) Then
			If reader.IsDBNull(idx) Then
				_accountmanager_empcode = Nothing
			Else
				_accountmanager_empcode = CType(reader.GetString(idx), System.String)
			End If
		End If
		If colidx.TryGetValue("commission_amount", idx) Then
			If reader.IsDBNull(idx) Then
				_commission_amount = Nothing
			Else
				_commission_amount = CType(reader.GetDecimal(idx), System.Decimal)
			End If
		End If
		If colidx.TryGetValue("commission_customer_name", idx) Then
			If reader.IsDBNull(idx) Then
				_commission_customer_name = Nothing
			Else
				_commission_customer_name = CType(reader.GetString(idx), System.String)
			End If
		End If
		If colidx.TryGetValue("firstinvoice_date", idx) Then
			If reader.IsDBNull(idx) Then
				_firstinvoice_date = Nothing
			Else
				_firstinvoice_date = CType(reader.GetDateTime(idx), System.DateTime)
			End If
		End If
		If colidx.TryGetValue("firstinvoice_due", idx) Then
			If reader.IsDBNull(idx) Then
				_firstinvoice_due = Nothing
			Else
				' Last column in the list, read the same way as the other Decimal columns.
				_firstinvoice_due = CType(reader.GetDecimal(idx), System.Decimal)
			End If
		End If
	End Sub

#End Region

#Region " __SQL_Select_All "

	''' <summary>
	''' finv handles the first invoice in two steps. For each recurring invoice it finds the
	''' earliest INV_INVOICE date carrying that RECURINVOICENO, then takes the lowest invoice number
	''' among the invoices on that date. For example, invoices 12 and 15 both on the minimum date
	''' give firstinvoiceno 12. Its WHERE on the left-joined INV_INVOICE keeps only matching dates,
	''' so recurring invoices without any invoice are absent from finv.
	''' </summary>
	<IgnoreDataMember>
	Public Overrides ReadOnly Property __SQL_Select_All As String
		Get
			' The main SELECT yields one row per customer and recurring invoice pair, because
			' DBMASTER is inner-joined on CUSTNO; customers without a recurring invoice are left
			' out. The dealer, account manager, commission customer, finv and first-invoice joins
			' are all left joins, so their columns are NULL when unmatched. The output column
			' names line up with the keys in _FromSQLReader. The XML literal holds the SQL
			' verbatim, and .Value returns its text without the sql tags.
			Return <sql><![CDATA[with finv as (
SELECT
INV_RECUR_INVOICE.RECURINVOICENO, 
min(inv_invoice.invoiceno) as firstinvoiceno
FROM INV_RECUR_INVOICE
left join (select min(invoicedate) as mindate,RECURINVOICENO FROM inv_invoice Y group by RECURINVOICENO) MININVD on MININVD.RECURINVOICENO = INV_RECUR_INVOICE.RECURINVOICENO
left join INV_INVOICE on inv_invoice.RECURINVOICENO = INV_RECUR_INVOICE.RECURINVOICENO
where INV_INVOICE.invoicedate =  MININVD.mindate
group by INV_RECUR_INVOICE.RECURINVOICENO
)

SELECT
  DBMASTER.DBCODE,
  DBMASTER.CUSTNO,
  DBMASTER.CLERKNO_EMPNO,
  DBMASTER.DEALERNO,
  INV_RECUR_INVOICE.INVOICEAMT,
  INV_RECUR_INVOICE.RECURINVOICENO,
  INV_RECUR_INVOICE.LAST_PROCESSED,
  INV_RECUR_INVOICE.BEGIN_DATE,
  INV_RECUR_INVOICE.END_DATE,
  INV_RECUR_INVOICE.INTERVAL,
  INV_RECUR_INVOICE.NEXT_DATE,
  INV_RECUR_INVOICE.TOTALINC,
  INV_RECUR_INVOICE.TOTALEX,
  coalesce(CAST(INV_RECUR_INVOICE.NEXT_DATE AS DATE) - Current_Date, -1) AS days_till_next,
  DBMASTER.HAS_DTORDER,
  DBMASTER.NAME,
  DBMASTER.REP_EMPNO,
  0 AS selected,
  INV_RECUR_INVOICE.ORDERNO,
  INV_RECUR_INVOICE.NOTE,
  INV_RECUR_INVOICE.IS_AUTO_ESCALATION,
  INV_RECUR_INVOICE.ESCALATION_DATE,
  INV_RECUR_INVOICE.ESCALATION_INTERVAL,
  INV_RECUR_INVOICE.ESCALATION_PERCENTAGE,
  INV_RECUR_INVOICE.IS_CONTRACT_PAID,
  INV_RECUR_INVOICE.RENEWAL_DATE,
  INV_RECUR_INVOICE.INTERVALTYPE,
  INV_RECUR_INVOICE.LAST_INVOICENO,
  INV_RECUR_INVOICE.LAST_INVOICE_DATE,
  DBMASTER.AKTIEF,
  DBMASTER.IS_SUSPENDED,
  dealer.crcode as dealer_crcode,
  accountmanager.empcode as accountmanager_empcode,
  INV_RECUR_INVOICE.COMMISSION_AMOUNT, 
  commision_customer.NAME as commission_customer_name,
  firstinvoice.INVOICEDATE as firstinvoice_date,
  firstinvoice.due as firstinvoice_due
FROM
  DBMASTER
  INNER JOIN INV_RECUR_INVOICE ON INV_RECUR_INVOICE.CUSTNO = DBMASTER.CUSTNO
  left join crmaster as dealer on (DBMASTER.DEALERNO = dealer.CREDITORNO)
  left join EMPLOYEES as accountmanager on (DBMASTER.CLERKNO_EMPNO = accountmanager.EMPNO)
  left join dbmaster as commision_customer on (INV_RECUR_INVOICE.COMMISSION_CUSTOMERNO = commision_customer.CUSTNO)
  left join finv on finv.RECURINVOICENO = INV_RECUR_INVOICE.RECURINVOICENO
  left join inv_invoice firstinvoice on firstinvoice.invoiceno = finv.firstinvoiceno]]></sql>.Value
		End Get
	End Property

#End Region

#Region " __SQL_Count_All "

	''' <summary>
	''' Counts the rows of the same SELECT by wrapping it as a derived table, so the count reflects
	''' exactly the same joins. The inner text is a copy of __SQL_Select_All and must be edited
	''' alongside it.
	''' </summary>
	<IgnoreDataMember>
	Public Overrides ReadOnly Property __SQL_Count_All As String
		Get
			' Because the full joined select is counted, a customer with two recurring invoices
			' counts as two rows, not one.
			Return <sql><![CDATA[SELECT count(*) FROM (with finv as (
SELECT
INV_RECUR_INVOICE.RECURINVOICENO, 
min(inv_invoice.invoiceno) as firstinvoiceno
FROM INV_RECUR_INVOICE
left join (select min(invoicedate) as mindate,RECURINVOICENO FROM inv_invoice Y group by RECURINVOICENO) MININVD on MININVD.RECURINVOICENO = INV_RECUR_INVOICE.RECURINVOICENO
left join INV_INVOICE on inv_invoice.RECURINVOICENO = INV_RECUR_INVOICE.RECURINVOICENO
where INV_INVOICE.invoicedate =  MININVD.mindate
group by INV_RECUR_INVOICE.RECURINVOICENO
)

SELECT
  DBMASTER.DBCODE,
  DBMASTER.CUSTNO,
  DBMASTER.CLERKNO_EMPNO,
  DBMASTER.DEALERNO,
  INV_RECUR_INVOICE.INVOICEAMT,
  INV_RECUR_INVOICE.RECURINVOICENO,
  INV_RECUR_INVOICE.LAST_PROCESSED,
  INV_RECUR_INVOICE.BEGIN_DATE,
  INV_RECUR_INVOICE.END_DATE,
  INV_RECUR_INVOICE.INTERVAL,
  INV_RECUR_INVOICE.NEXT_DATE,
  INV_RECUR_INVOICE.TOTALINC,
  INV_RECUR_INVOICE.TOTALEX,
  coalesce(CAST(INV_RECUR_INVOICE.NEXT_DATE AS DATE) - Current_Date, -1) AS days_till_next,
  DBMASTER.HAS_DTORDER,
  DBMASTER.NAME,
  DBMASTER.REP_EMPNO,
  0 AS selected,
  INV_RECUR_INVOICE.ORDERNO,
  INV_RECUR_INVOICE.NOTE,
  INV_RECUR_INVOICE.IS_AUTO_ESCALATION,
  INV_RECUR_INVOICE.ESCALATION_DATE,
  INV_RECUR_INVOICE.ESCALATION_INTERVAL,
  INV_RECUR_INVOICE.ESCALATION_PERCENTAGE,
  INV_RECUR_INVOICE.IS_CONTRACT_PAID,
  INV_RECUR_INVOICE.RENEWAL_DATE,
  INV_RECUR_INVOICE.INTERVALTYPE,
  INV_RECUR_INVOICE.LAST_INVOICENO,
  INV_RECUR_INVOICE.LAST_INVOICE_DATE,
  DBMASTER.AKTIEF,
  DBMASTER.IS_SUSPENDED,
  dealer.crcode as dealer_crcode,
  accountmanager.empcode as accountmanager_empcode,
  INV_RECUR_INVOICE.COMMISSION_AMOUNT, 
  commision_customer.NAME as commission_customer_name,
  firstinvoice.INVOICEDATE as firstinvoice_date,
  firstinvoice.due as firstinvoice_due
FROM
  DBMASTER
  INNER JOIN INV_RECUR_INVOICE ON INV_RECUR_INVOICE.CUSTNO = DBMASTER.CUSTNO
  left join crmaster as dealer on (DBMASTER.DEALERNO = dealer.CREDITORNO)
  left join EMPLOYEES as accountmanager on (DBMASTER.CLERKNO_EMPNO = accountmanager.EMPNO)
  left join dbmaster as commision_customer on (INV_RECUR_INVOICE.COMMISSION_CUSTOMERNO = commision_customer.CUSTNO)
  left join finv on finv.RECURINVOICENO = INV_RECUR_INVOICE.RECURINVOICENO
  left join inv_invoice firstinvoice on firstinvoice.invoiceno = finv.firstinvoiceno)]]></sql>.Value
		End Get
	End Property

#End Region

End Class
End Namespace
