' Maps each row of a till cashup summary query onto one object with 24 typed properties. The row
' comes from __SQL_Select_All, which takes till transactions dated on or before @asofp and groups
' them by till, cashup number, branch and branch name. It sums each payment type, then attaches
' the matching cashup record, its end float and the till's employee code. _FromSQLReader and
' _FromDictionary fill the backing fields directly, so they raise no change notices, while each
' public setter calls PropertyHasChanged only when the new value differs. _Fields, _ToDictionary
' and both loaders share the same 24 column names, and __SQL_Count_All counts the rows that the
' select statement returns.
Imports System.Linq.Enumerable
Imports MelreDor.CoreObjects.Helpers

Namespace Queries
Partial Public Class cashup_till_summary
Inherits DDBaseGeneric(Of cashup_till_summary)


    ''' <summary>
    ''' This is a constant. Nothing in this class derives it from the SQL text, so editing the SQL
    ''' leaves it unchanged.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public ReadOnly Property __qhash As String
		Get
			Return "45bc414ae146f7f2c6aa1ef33a3dd809eca43898"
		End Get
	End Property
    ''' <summary>
    ''' No table is named here, and rows come only from the query text below.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table As String
		Get
			Return Nothing
		End Get
	End Property
    ''' <summary>
    ''' Reads always give Nothing, and any assigned key is discarded.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides Property __primarykey As Object
        Get
			Return Nothing 
        End Get
        Set(ByVal value As Object)

        End Set
    End Property
    ''' <summary>
    ''' Returns an empty name rather than Nothing, to go with the absent key.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname As String
        Get
			Return ""
        End Get
    End Property

	''' <summary>
	''' Only the DataMember properties are serialized. The __ members above are excluded with
	''' IgnoreDataMember.
	''' </summary>
	<System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property tillno() As System.Nullable(Of Int32)
        Get
            Return _tillno
		End Get
		Set(ByVal value As System.Nullable(Of Int32))
			' bChanged starts False, so a call that assigns the value already held neither touches
			' the field nor raises an event.
			Dim bChanged As Boolean = false
			' With an empty Nullable, only a previously held number counts as a change. Equals is
			' reached only when value holds a number.
			If value Is Nothing Then
			If _tillno IsNot Nothing Then bChanged = True
			ElseIf Not value.Equals(_tillno) Then
				' Example: assigning 5 when 5 is held makes Equals return True, and nothing
				' happens. Assigning 5 when nothing is held makes Equals return False, so 5 is
				' stored and "tillno" is raised.
				bChanged = True
			End If
			If bChanged Then
				' The value is stored before PropertyHasChanged so handlers that read tillno see
				' the new value.
				_tillno = value
				PropertyHasChanged("tillno")
			End If
		End Set
    End Property
    ''' <summary>
    ''' Holds INV_TILL_TRANSACTION.tillno, one of the four columns the query groups on. The trailing
    ''' joins also use it to find the cashup record, the MT link rows and the till's employee.
    ''' </summary>
    Private _tillno As System.Nullable(Of Int32)

	''' <summary>
	''' Holds the grouping value INV_TILL_TRANSACTION.CASHUPNO, which may be NULL. The outer joins
	''' compare it through coalesce(...,0), so a NULL here matches a cashup record whose CASHUP_NO
	''' is NULL or 0.
	''' </summary>
	<System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property cashupno() As System.Nullable(Of Int32)
        Get
            Return _cashupno
		End Get
		Set(ByVal value As System.Nullable(Of Int32))
			Dim bChanged As Boolean = false
			' Example: assigning Nothing while Nothing is held raises nothing. Assigning Nothing
			' over 7 stores Nothing and raises "cashupno".
			If value Is Nothing Then
			If _cashupno IsNot Nothing Then bChanged = True
			ElseIf Not value.Equals(_cashupno) Then
				bChanged = True
			End If
			If bChanged Then
				_cashupno = value
				PropertyHasChanged("cashupno")
			End If
		End Set
    End Property
    Private _cashupno As System.Nullable(Of Int32)

	''' <summary>
	''' Sum of AMOUNT_CASH over the group's joined rows. SQL Sum skips NULL amounts, so the result
	''' is NULL only when every amount in the group is NULL.
	''' </summary>
	<System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property cash() As Decimal
        Get
            Return _cash
		End Get
		Set(ByVal value As Decimal)
			Dim bChanged As Boolean = false
			' Decimal equality ignores scale. Assigning 1.00 over 1.0 counts as no change, no
			' event fires, and the stored value keeps the old scale.
			If _cash <> value Then bChanged = True
			If bChanged Then
				' The value is stored before PropertyHasChanged so handlers that read cash see the
				' new amount.
				_cash = value
				PropertyHasChanged("cash")
			End If
		End Set
    End Property
    Private _cash As Decimal

	''' <summary>
	''' Sum of AMOUNT_CHEQUE. It follows the same rules as cash: NULL amounts are skipped by Sum,
	''' and the setter raises only on a numeric difference.
	''' </summary>
	<System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property cheque() As Decimal
        Get
            Return _cheque
		End Get
		Set(ByVal value As Decimal)
			Dim bChanged As Boolean = false
			If _cheque <> value Then bChanged = True
			If bChanged Then
				_cheque = value
				PropertyHasChanged("cheque")
			End If
		End Set
    End Property
    Private _cheque As Decimal

	''' <summary>
	''' Sum of AMOUNT_CREDITCARD over the group's rows, loaded and compared in the same way as the
	''' other Decimal totals.
	''' </summary>
	<System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property creditcard() As Decimal
        Get
            Return _creditcard
		End Get
		Set(ByVal value As Decimal)
			Dim bChanged As Boolean = false
			If _creditcard <> value Then bChanged = True
			If bChanged Then
				_creditcard = value
				PropertyHasChanged("creditcard")
			End If
		End Set
    End Property
    Private _creditcard As Decimal

	''' <summary>
	''' Sum of AMOUNT_DEBITCARD over the group's rows.
	''' </summary>
	<System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property debitcard() As Decimal
        Get
            Return _debitcard
		End Get
		Set(ByVal value As Decimal)
			Dim bChanged As Boolean = false
			If _debitcard <> value Then bChanged = True
			If bChanged Then
				_debitcard = value
				PropertyHasChanged("debitcard")
			End If
		End Set
    End Property
    Private _debitcard As Decimal

	''' <summary>
	''' Sum of AMOUNT_DIRECTBANK over the group's rows.
	''' </summary>
	<System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property directbank() As Decimal
        Get
            Return _directbank
		End Get
		Set(ByVal value As Decimal)
			Dim bChanged As Boolean = false
			If _directbank <> value Then bChanged = True
			If bChanged Then
				_directbank = value
				PropertyHasChanged("directbank")
			End If
		End Set
    End Property
    Private _directbank As Decimal

	''' <summary>
	''' Sum of AMOUNT_VOUCHER over the group's rows.
	''' </summary>
	<System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property voucher() As Decimal
        Get
            Return _voucher
		End Get
		Set(ByVal value As Decimal)
			Dim bChanged As Boolean = false
			If _voucher <> value Then bChanged = True
			If bChanged Then
				_voucher = value
				PropertyHasChanged("voucher")
			End If
		End Set
    End Property
    Private _voucher As Decimal

	''' <summary>
	''' Sum of AMOUNT_OTHER over the group's rows.
	''' </summary>
	<System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property other() As Decimal
        Get
            Return _other
		End Get
		Set(ByVal value As Decimal)
			Dim bChanged As Boolean = false
			If _other <> value Then bChanged = True
			If bChanged Then
				_other = value
				PropertyHasChanged("other")
			End If
		End Set
    End Property
    Private _other As Decimal

	''' <summary>
	''' Sum of AMOUNT_payout over the group's rows. It is carried as its own column, and nothing in
	''' this class combines it with the other totals.
	''' </summary>
	<System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property payout() As Decimal
        Get
            Return _payout
		End Get
		Set(ByVal value As Decimal)
			Dim bChanged As Boolean = false
			If _payout <> value Then bChanged = True
			If bChanged Then
				_payout = value
				PropertyHasChanged("payout")
			End If
		End Set
    End Property
    Private _payout As Decimal

	''' <summary>
	''' Sum of the transactions' own TOTAL column, read as delivered. Nothing in this class computes
	''' it from the payment fields or checks it against them.
	''' </summary>
	<System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property total() As Decimal
        Get
            Return _total
		End Get
		Set(ByVal value As Decimal)
			Dim bChanged As Boolean = false
			' Example: 250 over 249.99 raises "total", while 250.00 over 250 compares equal and
			' raises nothing.
			If _total <> value Then bChanged = True
			If bChanged Then
				_total = value
				PropertyHasChanged("total")
			End If
		End Set
    End Property
    Private _total As Decimal

	<System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property from_date() As System.Nullable(Of Date)
        Get
            Return _from_date
		End Get
		Set(ByVal value As System.Nullable(Of Date))
			Dim bChanged As Boolean = false
			' Nullable(Of Date).Equals compares the full date and time, so two values on the same
			' day that differ by one second count as a change.
			If value Is Nothing Then
			If _from_date IsNot Nothing Then bChanged = True
			ElseIf Not value.Equals(_from_date) Then
				bChanged = True
			End If
			If bChanged Then
				_from_date = value
				PropertyHasChanged("from_date")
			End If
		End Set
    End Property
    Private _from_date As System.Nullable(Of Date)

	<System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property to_date() As System.Nullable(Of Date)
        Get
            Return _to_date
		End Get
		Set(ByVal value As System.Nullable(Of Date))
			Dim bChanged As Boolean = false
			If value Is Nothing Then
			If _to_date IsNot Nothing Then bChanged = True
			ElseIf Not value.Equals(_to_date) Then
				bChanged = True
			End If
			If bChanged Then
				_to_date = value
				PropertyHasChanged("to_date")
			End If
		End Set
    End Property
    Private _to_date As System.Nullable(Of Date)

	<System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property transactioncount() As System.Nullable(Of Int32)
        Get
            ' Holds Count(*) for the group, which is at least 1 whenever the row comes from the
            ' query.
            Return _transactioncount
		End Get
		Set(ByVal value As System.Nullable(Of Int32))
			Dim bChanged As Boolean = false
			If value Is Nothing Then
			If _transactioncount IsNot Nothing Then bChanged = True
			ElseIf Not value.Equals(_transactioncount) Then
				bChanged = True
			End If
			If bChanged Then
				_transactioncount = value
				PropertyHasChanged("transactioncount")
			End If
		End Set
    End Property
    Private _transactioncount As System.Nullable(Of Int32)

	<System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property to_auditno() As System.Nullable(Of Int32)
        Get
            ' Holds the highest audit number in the group. It is NULL only when every audit number
            ' in the group is NULL.
            Return _to_auditno
		End Get
		Set(ByVal value As System.Nullable(Of Int32))
			Dim bChanged As Boolean = false
			If value Is Nothing Then
			If _to_auditno IsNot Nothing Then bChanged = True
			ElseIf Not value.Equals(_to_auditno) Then
				bChanged = True
			End If
			If bChanged Then
				_to_auditno = value
				PropertyHasChanged("to_auditno")
			End If
		End Set
    End Property
    Private _to_auditno As System.Nullable(Of Int32)

	''' <summary>
	''' Holds the grouping value INV_TILL_TRANSACTION.branchno. The INV_CASHUP_TILL join also
	''' requires this branch, so a cashup record stored under another branch leaves newfloat at 0
	''' and cashuptillno at Nothing.
	''' </summary>
	<System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property branchno() As System.Nullable(Of Int32)
        Get
            Return _branchno
		End Get
		Set(ByVal value As System.Nullable(Of Int32))
			Dim bChanged As Boolean = false
			If value Is Nothing Then
			If _branchno IsNot Nothing Then bChanged = True
			ElseIf Not value.Equals(_branchno) Then
				bChanged = True
			End If
			If bChanged Then
				_branchno = value
				PropertyHasChanged("branchno")
			End If
		End Set
    End Property
    Private _branchno As System.Nullable(Of Int32)

	''' <summary>
	''' Comes from C_BRANCHES through a left join, so it is Nothing when the transaction's branch
	''' number has no C_BRANCHES row. It is also a grouping column.
	''' </summary>
	<System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property branch_name() As String
        Get
            Return _branch_name
		End Get
		Set(ByVal value As String)
			Dim bChanged As Boolean = false
			' Nothing is tested first because calling Equals on a Nothing string would throw.
			' Setting Nothing over Nothing raises no change.
			If value Is Nothing Then
			If _branch_name IsNot Nothing Then bChanged = True
			ElseIf Not value.Equals(_branch_name) Then
				bChanged = True
			End If
			If bChanged Then
				_branch_name = value
				PropertyHasChanged("branch_name")
			End If
		End Set
    End Property
    Private _branch_name As String

	''' <summary>
	''' For each joined row the query takes the invoice's AMOUNT_ONACCOUNT minus the credit note's
	''' AMOUNT_ONACCOUNT, with a missing side as 0, then sums. Example: a row with invoice 50 and no
	''' credit note plus a row with credit note 20 and no invoice give 50 + (0 - 20) = 30.
	''' </summary>
	<System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property onaccount() As Decimal
        Get
            Return _onaccount
		End Get
		Set(ByVal value As Decimal)
			Dim bChanged As Boolean = false
			If _onaccount <> value Then bChanged = True
			If bChanged Then
				_onaccount = value
				PropertyHasChanged("onaccount")
			End If
		End Set
    End Property
    Private _onaccount As Decimal

	''' <summary>
	''' Sum of INV_INVOICE.due, with a missing invoice counted as 0. A group always has at least one
	''' row and every summand goes through coalesce, so this column never comes back NULL from the
	''' query.
	''' </summary>
	<System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property invoice_total() As Decimal
        Get
            Return _invoice_total
		End Get
		Set(ByVal value As Decimal)
			Dim bChanged As Boolean = false
			If _invoice_total <> value Then bChanged = True
			If bChanged Then
				_invoice_total = value
				PropertyHasChanged("invoice_total")
			End If
		End Set
    End Property
    Private _invoice_total As Decimal

	''' <summary>
	''' Sum of INV_CREDITNOTE.DUE, with 0 for rows without a credit note. Like invoice_total, the
	''' query never returns NULL for it.
	''' </summary>
	<System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property creditnote_total() As Decimal
        Get
            Return _creditnote_total
		End Get
		Set(ByVal value As Decimal)
			Dim bChanged As Boolean = false
			If _creditnote_total <> value Then bChanged = True
			If bChanged Then
				_creditnote_total = value
				PropertyHasChanged("creditnote_total")
			End If
		End Set
    End Property
    Private _creditnote_total As Decimal

	''' <summary>
	''' INV_CASHUP_TILL.FLOAT_END of the cashup record matched on till, branch and cashup number.
	''' With no match the column is NULL and the loader stores 0, which reads the same as a real
	''' zero float.
	''' </summary>
	<System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property newfloat() As Decimal
        Get
            Return _newfloat
		End Get
		Set(ByVal value As Decimal)
			Dim bChanged As Boolean = false
			If _newfloat <> value Then bChanged = True
			If bChanged Then
				_newfloat = value
				PropertyHasChanged("newfloat")
			End If
		End Set
    End Property
    Private _newfloat As Decimal

	''' <summary>
	''' INV_CASHUP_TILL.CASHUPTILLNO from that same direct match. It is Nothing when no cashup
	''' record has this till, branch and cashup number.
	''' </summary>
	<System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property cashuptillno() As System.Nullable(Of Int32)
        Get
            Return _cashuptillno
		End Get
		Set(ByVal value As System.Nullable(Of Int32))
			Dim bChanged As Boolean = false
			If value Is Nothing Then
			If _cashuptillno IsNot Nothing Then bChanged = True
			ElseIf Not value.Equals(_cashuptillno) Then
				bChanged = True
			End If
			If bChanged Then
				_cashuptillno = value
				PropertyHasChanged("cashuptillno")
			End If
		End Set
    End Property
    Private _cashuptillno As System.Nullable(Of Int32)

	''' <summary>
	''' empcode of the employee linked to the till through INV_TILLNO.EMPLOYEENO. It belongs to the
	''' till, not to any single transaction, and is Nothing when the till or its employee has no
	''' row.
	''' </summary>
	<System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property emp_till_empcode() As String
        Get
            Return _emp_till_empcode
		End Get
		Set(ByVal value As String)
			Dim bChanged As Boolean = false
			' Uses the same Nothing-first order as branch_name, for the same reason.
			If value Is Nothing Then
			If _emp_till_empcode IsNot Nothing Then bChanged = True
			ElseIf Not value.Equals(_emp_till_empcode) Then
				bChanged = True
			End If
			If bChanged Then
				_emp_till_empcode = value
				PropertyHasChanged("emp_till_empcode")
			End If
		End Set
    End Property
    Private _emp_till_empcode As String

	''' <summary>
	''' CASHUPTILLNO found through INV_CASHUP_TILL_LINK, the MT part of the query, matched on till
	''' and cashup number but not branch. It can hold a value while cashuptillno is Nothing. Each
	''' matching MT row yields its own output row.
	''' </summary>
	<System.Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property cashuptillno_multi() As System.Nullable(Of Int32)
        Get
            Return _cashuptillno_multi
		End Get
		Set(ByVal value As System.Nullable(Of Int32))
			Dim bChanged As Boolean = false
			If value Is Nothing Then
			If _cashuptillno_multi IsNot Nothing Then bChanged = True
			ElseIf Not value.Equals(_cashuptillno_multi) Then
				bChanged = True
			End If
			If bChanged Then
				_cashuptillno_multi = value
				PropertyHasChanged("cashuptillno_multi")
			End If
		End Set
    End Property
    Private _cashuptillno_multi As System.Nullable(Of Int32)

    ''' <summary>
    ''' Lists the 24 data columns with their types. The names must stay identical to the keys used
    ''' in _ToDictionary, _FromDictionary and _FromSQLReader.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, System.Type)
        ' 24 is only the initial capacity, and adding a column still works without changing it.
        _Fields = New Dictionary(Of String, System.Type)(24)
        ' Item assignment adds the key, or replaces it if present, so a repeated name would
        ' overwrite the earlier type rather than throw as Add would.
        _Fields.Item("tillno") = GetType(System.Nullable(Of Int32))
        _Fields.Item("cashupno") = GetType(System.Nullable(Of Int32))
        ' Money columns are registered as plain Decimal while the integer and date columns are
        ' Nullable, in line with how the loaders turn a NULL total into 0.
        _Fields.Item("cash") = GetType(Decimal)
        _Fields.Item("cheque") = GetType(Decimal)
        _Fields.Item("creditcard") = GetType(Decimal)
        _Fields.Item("debitcard") = GetType(Decimal)
        _Fields.Item("directbank") = GetType(Decimal)
        _Fields.Item("voucher") = GetType(Decimal)
        _Fields.Item("other") = GetType(Decimal)
        _Fields.Item("payout") = GetType(Decimal)
        _Fields.Item("total") = GetType(Decimal)
        _Fields.Item("from_date") = GetType(System.Nullable(Of Date))
        _Fields.Item("to_date") = GetType(System.Nullable(Of Date))
        _Fields.Item("transactioncount") = GetType(System.Nullable(Of Int32))
        _Fields.Item("to_auditno") = GetType(System.Nullable(Of Int32))
        _Fields.Item("branchno") = GetType(System.Nullable(Of Int32))
        _Fields.Item("branch_name") = GetType(String)
        _Fields.Item("onaccount") = GetType(Decimal)
        _Fields.Item("invoice_total") = GetType(Decimal)
        _Fields.Item("creditnote_total") = GetType(Decimal)
        _Fields.Item("newfloat") = GetType(Decimal)
        _Fields.Item("cashuptillno") = GetType(System.Nullable(Of Int32))
        _Fields.Item("emp_till_empcode") = GetType(String)
        _Fields.Item("cashuptillno_multi") = GetType(System.Nullable(Of Int32))
    End Function
    
    ''' <summary>
    ''' Copies only the keys present in dict, and missing keys keep their current value. It assigns
    ''' the backing fields directly, so no change notification fires.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        ' o is reused for every key and read only when TryGetValue returns True, so no value
        ' carries over from one key to the next.
        Dim o As Object = Nothing
        ' dict must not be Nothing, since the first TryGetValue call on it would throw a
        ' NullReferenceException before any field is set.
        If dict.TryGetValue("tillno", o) Then
            ' The DBNull branch and an entry holding Nothing both end as Nothing, because
            ' CType(Nothing, T) gives T's default. For the Decimal fields that default is 0.
            If o Is DBNull.Value Then
                _tillno = Nothing
            Else
                ' CType converts the boxed value at run time. A value that cannot convert throws,
                ' and fields earlier in this method stay assigned while later ones stay unloaded.
                _tillno = CType(o,System.Nullable(Of Int32))
            End If
        End If
        If dict.TryGetValue("cashupno", o) Then
            If o Is DBNull.Value Then
                _cashupno = Nothing
            Else
                _cashupno = CType(o,System.Nullable(Of Int32))
            End If
        End If
        If dict.TryGetValue("cash", o) Then
            If o Is DBNull.Value Then
                ' Nothing assigned to a Decimal stores 0.
                _cash = Nothing
            Else
                ' CType on an Object uses Visual Basic's run-time conversion, so a boxed Integer
                ' or Double is also accepted and converted to Decimal.
                _cash = CType(o,Decimal)
            End If
        End If
        If dict.TryGetValue("cheque", o) Then
            If o Is DBNull.Value Then
                _cheque = Nothing
            Else
                _cheque = CType(o,Decimal)
            End If
        End If
        If dict.TryGetValue("creditcard", o) Then
            If o Is DBNull.Value Then
                _creditcard = Nothing
            Else
                _creditcard = CType(o,Decimal)
            End If
        End If
        If dict.TryGetValue("debitcard", o) Then
            If o Is DBNull.Value Then
                _debitcard = Nothing
            Else
                _debitcard = CType(o,Decimal)
            End If
        End If
        If dict.TryGetValue("directbank", o) Then
            If o Is DBNull.Value Then
                _directbank = Nothing
            Else
                _directbank = CType(o,Decimal)
            End If
        End If
        If dict.TryGetValue("voucher", o) Then
            If o Is DBNull.Value Then
                _voucher = Nothing
            Else
                _voucher = CType(o,Decimal)
            End If
        End If
        If dict.TryGetValue("other", o) Then
            If o Is DBNull.Value Then
                _other = Nothing
            Else
                _other = CType(o,Decimal)
            End If
        End If
        If dict.TryGetValue("payout", o) Then
            If o Is DBNull.Value Then
                _payout = Nothing
            Else
                _payout = CType(o,Decimal)
            End If
        End If
        If dict.TryGetValue("total", o) Then
            If o Is DBNull.Value Then
                _total = Nothing
            Else
                _total = CType(o,Decimal)
            End If
        End If
        If dict.TryGetValue("from_date", o) Then
            If o Is DBNull.Value Then
                _from_date = Nothing
            Else
                ' A Date boxed by _ToDictionary unboxes straight back into the Nullable(Of Date)
                ' field here.
                _from_date = CType(o,System.Nullable(Of Date))
            End If
        End If
        If dict.TryGetValue("to_date", o) Then
            If o Is DBNull.Value Then
                _to_date = Nothing
            Else
                _to_date = CType(o,System.Nullable(Of Date))
            End If
        End If
        If dict.TryGetValue("transactioncount", o) Then
            If o Is DBNull.Value Then
                _transactioncount = Nothing
            Else
                _transactioncount = CType(o,System.Nullable(Of Int32))
            End If
        End If
        If dict.TryGetValue("to_auditno", o) Then
            If o Is DBNull.Value Then
                _to_auditno = Nothing
            Else
                _to_auditno = CType(o,System.Nullable(Of Int32))
            End If
        End If
        If dict.TryGetValue("branchno", o) Then
            If o Is DBNull.Value Then
                _branchno = Nothing
            Else
                _branchno = CType(o,System.Nullable(Of Int32))
            End If
        End If
        If dict.TryGetValue("branch_name", o) Then
            If o Is DBNull.Value Then
                _branch_name = Nothing
            Else
                ' CType to String converts a non-string boxed value to its text form instead of
                ' rejecting it.
                _branch_name = CType(o,String)
            End If
        End If
        If dict.TryGetValue("onaccount", o) Then
            If o Is DBNull.Value Then
                _onaccount = Nothing
            Else
                _onaccount = CType(o,Decimal)
            End If
        End If
        If dict.TryGetValue("invoice_total", o) Then
            If o Is DBNull.Value Then
                _invoice_total = Nothing
            Else
                _invoice_total = CType(o,Decimal)
            End If
        End If
        If dict.TryGetValue("creditnote_total", o) Then
            If o Is DBNull.Value Then
                _creditnote_total = Nothing
            Else
                _creditnote_total = CType(o,Decimal)
            End If
        End If
        If dict.TryGetValue("newfloat", o) Then
            If o Is DBNull.Value Then
                _newfloat = Nothing
            Else
                _newfloat = CType(o,Decimal)
            End If
        End If
        If dict.TryGetValue("cashuptillno", o) Then
            If o Is DBNull.Value Then
                _cashuptillno = Nothing
            Else
                _cashuptillno = CType(o,System.Nullable(Of Int32))
            End If
        End If
        If dict.TryGetValue("emp_till_empcode", o) Then
            If o Is DBNull.Value Then
                _emp_till_empcode = Nothing
            Else
                _emp_till_empcode = CType(o,String)
            End If
        End If
        ' Last of the 24 keys. A key that is added to _Fields and _ToDictionary also needs a block
        ' here, or it is silently never loaded.
        If dict.TryGetValue("cashuptillno_multi", o) Then
            If o Is DBNull.Value Then
                _cashuptillno_multi = Nothing
            Else
                _cashuptillno_multi = CType(o,System.Nullable(Of Int32))
            End If
        End If
    End Sub

	''' <summary>
	''' Always emits all 24 keys. A Nullable field with no value is boxed as Nothing, not DBNull.
	''' </summary>
	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		' The capacity matches the 24 keys, so no resize happens. Passing this result back to
		' _FromDictionary restores every field, because each key is present and Nothing entries
		' load as Nothing.
		_ToDictionary = New Dictionary(Of String, Object)(24)
		' A Nullable(Of Int32) assigned to Object boxes its inner Int32 when it has a value, so
		' consumers see a plain Integer or Nothing.
		_ToDictionary.Item("tillno") = _tillno
		_ToDictionary.Item("cashupno") = _cashupno
		' Decimal fields are always boxed as numbers, so a total that was loaded from NULL goes
		' out as 0.
		_ToDictionary.Item("cash") = _cash
		_ToDictionary.Item("cheque") = _cheque
		_ToDictionary.Item("creditcard") = _creditcard
		_ToDictionary.Item("debitcard") = _debitcard
		_ToDictionary.Item("directbank") = _directbank
		_ToDictionary.Item("voucher") = _voucher
		_ToDictionary.Item("other") = _other
		_ToDictionary.Item("payout") = _payout
		_ToDictionary.Item("total") = _total
		_ToDictionary.Item("from_date") = _from_date
		_ToDictionary.Item("to_date") = _to_date
		_ToDictionary.Item("transactioncount") = _transactioncount
		_ToDictionary.Item("to_auditno") = _to_auditno
		_ToDictionary.Item("branchno") = _branchno
		' The string is stored as a reference, so the dictionary entry and the field refer to the
		' same string instance.
		_ToDictionary.Item("branch_name") = _branch_name
		_ToDictionary.Item("onaccount") = _onaccount
		_ToDictionary.Item("invoice_total") = _invoice_total
		_ToDictionary.Item("creditnote_total") = _creditnote_total
		_ToDictionary.Item("newfloat") = _newfloat
		_ToDictionary.Item("cashuptillno") = _cashuptillno
		_ToDictionary.Item("emp_till_empcode") = _emp_till_empcode
		_ToDictionary.Item("cashuptillno_multi") = _cashuptillno_multi
	End Function
	
    ''' <summary>
    ''' Loads only the columns named in colidx, and fields with no entry keep their current value.
    ''' It writes the backing fields, so PropertyHasChanged is never raised here.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        ' The reader must already sit on a row after a successful Read. This method reads only the
        ' current row and never advances it, and i is used only after its TryGetValue succeeds.
        Dim i As Integer = 0
        If colidx.TryGetValue("tillno", i) Then
            ' IsDBNull is tested first because the typed getters below do not return NULL. A NULL
            ' becomes Nothing, which is 0 for the Decimal fields.
            If reader.IsDBNull(i) Then
                _tillno = Nothing
            Else
                ' Each typed getter must match the type the column arrives as. If a column's SQL
                ' type changes, its getter here has to change with it.
                _tillno = CType(reader.GetInt32(i),System.Nullable(Of Int32))
            End If
        End If
        If colidx.TryGetValue("cashupno", i) Then
            If reader.IsDBNull(i) Then
                _cashupno = Nothing
            Else
                _cashupno = CType(reader.GetInt32(i),System.Nullable(Of Int32))
            End If
        End If
        If colidx.TryGetValue("cash", i) Then
            If reader.IsDBNull(i) Then
                _cash = Nothing
            Else
                ' A NULL cash sum is stored as 0.00, so it cannot be told apart from a real zero.
                _cash = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("cheque", i) Then
            If reader.IsDBNull(i) Then
                _cheque = Nothing
            Else
                _cheque = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("creditcard", i) Then
            If reader.IsDBNull(i) Then
                _creditcard = Nothing
            Else
                _creditcard = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("debitcard", i) Then
            If reader.IsDBNull(i) Then
                _debitcard = Nothing
            Else
                _debitcard = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("directbank", i) Then
            If reader.IsDBNull(i) Then
                _directbank = Nothing
            Else
                _directbank = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("voucher", i) Then
            If reader.IsDBNull(i) Then
                _voucher = Nothing
            Else
                _voucher = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("other", i) Then
            If reader.IsDBNull(i) Then
                _other = Nothing
            Else
                _other = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("payout", i) Then
            If reader.IsDBNull(i) Then
                _payout = Nothing
            Else
                _payout = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("total", i) Then
            If reader.IsDBNull(i) Then
                _total = Nothing
            Else
                _total = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("from_date", i) Then
            If reader.IsDBNull(i) Then
                _from_date = Nothing
            Else
                ' GetDateTime returns whatever Kind the provider supplies, and no time zone
                ' conversion happens here.
                _from_date = CType(reader.GetDateTime(i),System.Nullable(Of Date))
            End If
        End If
        If colidx.TryGetValue("to_date", i) Then
            If reader.IsDBNull(i) Then
                _to_date = Nothing
            Else
                _to_date = CType(reader.GetDateTime(i),System.Nullable(Of Date))
            End If
        End If
        If colidx.TryGetValue("transactioncount", i) Then
            If reader.IsDBNull(i) Then
                _transactioncount = Nothing
            Else
                _transactioncount = CType(reader.GetInt32(i),System.Nullable(Of Int32))
            End If
        End If
        If colidx.TryGetValue("to_auditno", i) Then
            If reader.IsDBNull(i) Then
                _to_auditno = Nothing
            Else
                _to_auditno = CType(reader.GetInt32(i),System.Nullable(Of Int32))
            End If
        End If
        If colidx.TryGetValue("branchno", i) Then
            If reader.IsDBNull(i) Then
                _branchno = Nothing
            Else
                _branchno = CType(reader.GetInt32(i),System.Nullable(Of Int32))
            End If
        End If
        If colidx.TryGetValue("branch_name", i) Then
            If reader.IsDBNull(i) Then
                _branch_name = Nothing
            Else
                ' GetString is reached only after the IsDBNull test, so a NULL branch name arrives
                ' as Nothing rather than an empty string.
                _branch_name = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("onaccount", i) Then
            If reader.IsDBNull(i) Then
                _onaccount = Nothing
            Else
                _onaccount = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("invoice_total", i) Then
            If reader.IsDBNull(i) Then
                _invoice_total = Nothing
            Else
                _invoice_total = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("creditnote_total", i) Then
            If reader.IsDBNull(i) Then
                _creditnote_total = Nothing
            Else
                _creditnote_total = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("newfloat", i) Then
            If reader.IsDBNull(i) Then
                _newfloat = Nothing
            Else
                _newfloat = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("cashuptillno", i) Then
            If reader.IsDBNull(i) Then
                _cashuptillno = Nothing
            Else
                _cashuptillno = CType(reader.GetInt32(i),System.Nullable(Of Int32))
            End If
        End If
        If colidx.TryGetValue("emp_till_empcode", i) Then
            If reader.IsDBNull(i) Then
                _emp_till_empcode = Nothing
            Else
                _emp_till_empcode = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("cashuptillno_multi", i) Then
            If reader.IsDBNull(i) Then
                _cashuptillno_multi = Nothing
            Else
                ' Last of the 24 columns. A column that is added to the query must also be added
                ' here and in the other three maps.
                _cashuptillno_multi = CType(reader.GetInt32(i),System.Nullable(Of Int32))
            End If
        End If
    End Sub

	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public Overrides ReadOnly Property __SQL_Select_All As String
		Get
			' The XElement only carries the text. The statement is stored as CDATA, so its <=
			' needs no escaping. Inside the statement, systotals does all grouping and summing,
			' and the outer left joins never drop a systotals row, though one row repeats for each
			' matching MT or INV_CASHUP_TILL row.
			Dim s As New XElement(XNamespace.Get("").GetName("sql"))
			' Yields one row per till, cashup number, branch and branch name, built only from
			' transactions dated on or before @asofp. The caller must bind @asofp, and later
			' transactions are left out of every total.
			s.Add(New XCData("with MT as " & vbLf & "(select INV_CASHUP_TILL.CASHUPTILLNO,INV_CASHUP_TILL.CASHUP_NO,INV_CASHUP_TILL_LINK.tillno" & vbLf & "FROM INV_CASHUP_TILL" & vbLf & "inner join INV_CASHUP_TILL_LINK on INV_CASHUP_TILL.CASHUPTILLNO = INV_CASHUP_TILL_LINK.CASHUPTILLNO)" & vbLf & "" & vbLf & "select systotals.*,INV_CASHUP_TILL.FLOAT_END as newfloat,INV_CASHUP_TILL.CASHUPTILLNO," & vbLf & "emp_till.empcode as emp_till_empcode," & vbLf & "MT.CASHUPTILLNO as CASHUPTILLNO_MULTI " & vbLf & "from" & vbLf & "(" & vbLf & "SELECT" & vbLf & "  INV_TILL_TRANSACTION.tillno as tillno, " & vbLf & "  INV_TILL_TRANSACTION.CASHUPNO as cashupno," & vbLf & "  Sum(INV_TILL_TRANSACTION.AMOUNT_CASH) AS cash," & vbLf & "  Sum(INV_TILL_TRANSACTION.AMOUNT_CHEQUE) AS cheque," & vbLf & "  Sum(INV_TILL_TRANSACTION.AMOUNT_CREDITCARD) AS creditcard," & vbLf & "  Sum(INV_TILL_TRANSACTION.AMOUNT_DEBITCARD) AS debitcard," & vbLf & "  Sum(INV_TILL_TRANSACTION.AMOUNT_DIRECTBANK) AS directbank," & vbLf & "  Sum(INV_TILL_TRANSACTION.AMOUNT_VOUCHER) AS voucher,   " & vbLf & "  Sum(INV_TILL_TRANSACTION.AMOUNT_OTHER) AS other, " & vbLf & "  Sum(INV_TILL_TRANSACTION.AMOUNT_payout) AS payout," & vbLf & "  Sum(INV_TILL_TRANSACTION.TOTAL) AS total," & vbLf & "  Min(INV_TILL_TRANSACTION.TRANSACTION_DATE) AS from_date," & vbLf & "  Max(INV_TILL_TRANSACTION.TRANSACTION_DATE) AS to_date," & vbLf & "  Count(*) AS transactioncount," & vbLf & "  max(INV_TILL_TRANSACTION.auditno) as to_auditno," & vbLf & "  INV_TILL_TRANSACTION.branchno,       " & vbLf & "  C_BRANCHES.BRANCH_NAME," & vbLf & "  sum(coalesce(INV_INVOICE.AMOUNT_ONACCOUNT,0)-coalesce(INV_CREDITNOTE.AMOUNT_ONACCOUNT,0)) as onaccount," & vbLf & "  sum(coalesce(INV_INVOICE.due,0)) as invoice_total," & vbLf & "  sum(coalesce(INV_CREDITNOTE.DUE,0)) as creditnote_total" & vbLf & "  " & vbLf & "FROM" & vbLf & "  INV_TILL_TRANSACTION             " & vbLf & "  left JOIN C_BRANCHES ON INV_TILL_TRANSACTION.BRANCHNO = C_BRANCHES.BRANCHNO" & vbLf & "  left join INV_INVOICE on (INV_TILL_TRANSACTION.INVOICENO = INV_INVOICE.INVOICENO)" & vbLf & "  left join INV_CREDITNOTE on (INV_TILL_TRANSACTION.CREDITNOTENO = INV_CREDITNOTE.CREDITNOTENO)" & vbLf & "  " & vbLf & "WHERE" & vbLf & "  INV_TILL_TRANSACTION.TRANSACTION_DATE <= @asofp" & vbLf & "GROUP BY" & vbLf & "  INV_TILL_TRANSACTION.tillno," & vbLf & "  INV_TILL_TRANSACTION.CASHUPNO," & vbLf & "  INV_TILL_TRANSACTION.branchno," & vbLf & "  C_BRANCHES.BRANCH_NAME" & vbLf & ") as systotals" & vbLf & "left join INV_CASHUP_TILL on INV_CASHUP_TILL.TILLNO = systotals.tillno AND INV_CASHUP_TILL.branchno = systotals.branchno  and coalesce(INV_CASHUP_TILL.CASHUP_NO,0)=coalesce(systotals.CASHUPNO,0)" & vbLf & "left join MT on coalesce(MT.CASHUP_NO,0)=coalesce(systotals.CASHUPNO,0) AND MT.tillno = systotals.tillno" & vbLf & "left join INV_TILLNO on (INV_TILLNO.TILLNO = systotals.tillno)" & vbLf & "left join EMPLOYEES as emp_till on (INV_TILLNO.EMPLOYEENO = emp_till.EMPNO)" & vbLf & ""))
			' s.Value returns the CDATA text exactly, line feeds included.
			Return s.Value
		End Get
	End Property
	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public Overrides ReadOnly Property __SQL_Count_All As String 
		Get
			Dim s As New XElement(XNamespace.Get("").GetName("sql"))
			' This holds the same statement text as __SQL_Select_All. Any edit there has to be
			' copied here so the count matches the rows that query returns for the same @asofp.
			s.Add(New XCData("SELECT count(*) FROM (with MT as " & vbLf & "(select INV_CASHUP_TILL.CASHUPTILLNO,INV_CASHUP_TILL.CASHUP_NO,INV_CASHUP_TILL_LINK.tillno" & vbLf & "FROM INV_CASHUP_TILL" & vbLf & "inner join INV_CASHUP_TILL_LINK on INV_CASHUP_TILL.CASHUPTILLNO = INV_CASHUP_TILL_LINK.CASHUPTILLNO)" & vbLf & "" & vbLf & "select systotals.*,INV_CASHUP_TILL.FLOAT_END as newfloat,INV_CASHUP_TILL.CASHUPTILLNO," & vbLf & "emp_till.empcode as emp_till_empcode," & vbLf & "MT.CASHUPTILLNO as CASHUPTILLNO_MULTI " & vbLf & "from" & vbLf & "(" & vbLf & "SELECT" & vbLf & "  INV_TILL_TRANSACTION.tillno as tillno, " & vbLf & "  INV_TILL_TRANSACTION.CASHUPNO as cashupno," & vbLf & "  Sum(INV_TILL_TRANSACTION.AMOUNT_CASH) AS cash," & vbLf & "  Sum(INV_TILL_TRANSACTION.AMOUNT_CHEQUE) AS cheque," & vbLf & "  Sum(INV_TILL_TRANSACTION.AMOUNT_CREDITCARD) AS creditcard," & vbLf & "  Sum(INV_TILL_TRANSACTION.AMOUNT_DEBITCARD) AS debitcard," & vbLf & "  Sum(INV_TILL_TRANSACTION.AMOUNT_DIRECTBANK) AS directbank," & vbLf & "  Sum(INV_TILL_TRANSACTION.AMOUNT_VOUCHER) AS voucher,   " & vbLf & "  Sum(INV_TILL_TRANSACTION.AMOUNT_OTHER) AS other, " & vbLf & "  Sum(INV_TILL_TRANSACTION.AMOUNT_payout) AS payout," & vbLf & "  Sum(INV_TILL_TRANSACTION.TOTAL) AS total," & vbLf & "  Min(INV_TILL_TRANSACTION.TRANSACTION_DATE) AS from_date," & vbLf & "  Max(INV_TILL_TRANSACTION.TRANSACTION_DATE) AS to_date," & vbLf & "  Count(*) AS transactioncount," & vbLf & "  max(INV_TILL_TRANSACTION.auditno) as to_auditno," & vbLf & "  INV_TILL_TRANSACTION.branchno,       " & vbLf & "  C_BRANCHES.BRANCH_NAME," & vbLf & "  sum(coalesce(INV_INVOICE.AMOUNT_ONACCOUNT,0)-coalesce(INV_CREDITNOTE.AMOUNT_ONACCOUNT,0)) as onaccount," & vbLf & "  sum(coalesce(INV_INVOICE.due,0)) as invoice_total," & vbLf & "  sum(coalesce(INV_CREDITNOTE.DUE,0)) as creditnote_total" & vbLf & "  " & vbLf & "FROM" & vbLf & "  INV_TILL_TRANSACTION             " & vbLf & "  left JOIN C_BRANCHES ON INV_TILL_TRANSACTION.BRANCHNO = C_BRANCHES.BRANCHNO" & vbLf & "  left join INV_INVOICE on (INV_TILL_TRANSACTION.INVOICENO = INV_INVOICE.INVOICENO)" & vbLf & "  left join INV_CREDITNOTE on (INV_TILL_TRANSACTION.CREDITNOTENO = INV_CREDITNOTE.CREDITNOTENO)" & vbLf & "  " & vbLf & "WHERE" & vbLf & "  INV_TILL_TRANSACTION.TRANSACTION_DATE <= @asofp" & vbLf & "GROUP BY" & vbLf & "  INV_TILL_TRANSACTION.tillno," & vbLf & "  INV_TILL_TRANSACTION.CASHUPNO," & vbLf & "  INV_TILL_TRANSACTION.branchno," & vbLf & "  C_BRANCHES.BRANCH_NAME" & vbLf & ") as systotals" & vbLf & "left join INV_CASHUP_TILL on INV_CASHUP_TILL.TILLNO = systotals.tillno AND INV_CASHUP_TILL.branchno = systotals.branchno  and coalesce(INV_CASHUP_TILL.CASHUP_NO,0)=coalesce(systotals.CASHUPNO,0)" & vbLf & "left join MT on coalesce(MT.CASHUP_NO,0)=coalesce(systotals.CASHUPNO,0) AND MT.tillno = systotals.tillno" & vbLf & "left join INV_TILLNO on (INV_TILLNO.TILLNO = systotals.tillno)" & vbLf & "left join EMPLOYEES as emp_till on (INV_TILLNO.EMPLOYEENO = emp_till.EMPNO)" & vbLf & ")"))
			' The outer SELECT count(*) counts the rows of the whole inner statement, so rows
			' repeated by the trailing joins are counted too, just as the select returns them.
			Return s.Value
		End Get
	End Property

End Class
End Namespace
