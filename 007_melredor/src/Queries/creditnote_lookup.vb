' Holds one row of a credit-note lookup query and converts it between three forms: a SQL data
' reader, a name-to-value dictionary, and bindable properties that raise change notifications. The
' row comes from a SELECT that joins credit notes to customer, dealer, employee, warehouse and
' currency tables. Because there is no single backing table, the table and key members return no
' value. _FromSQLReader fills the row through the property setters, so changes are reported.
' _FromDictionary writes the backing fields directly, so nothing is reported. _ToDictionary reads
' the same fields back out under the same 26 names that _Fields lists.
Imports System.Text
Imports melredor.Queries.creditnote_lookup
Imports System.Linq
Imports System.Runtime.Serialization
Imports ServiceStack.Text

Namespace Queries
	''' <summary>
	''' A read-only projection of a credit note, produced by a join. It inherits the
	''' change-notification and load/save plumbing of DDBaseGeneric, and overrides the members that
	''' tell that base how to query and map this shape. Property names match the query's column
	''' aliases in lower case, and those names are the keys used by all three conversion methods.
	''' </summary>
	Public Class creditnote_lookup
        Inherits DDBaseGeneric(Of creditnote_lookup)

		''' <summary>
		''' Backing fields, one per query column. Integer keys and dates are Nullable, so a SQL NULL
		''' stays distinguishable from zero. Strings use Nothing for NULL.
		''' </summary>
		Private _creditnoteno As Nullable(Of Int32)
		Private _creditnotedate As Nullable(Of DateTime)
		Private _tillno As Nullable(Of Int32)
		Private _name As String
		''' <summary>
		''' Money columns are plain Decimal rather than Nullable. A NULL from the database or a
		''' DBNull in a dictionary therefore lands here as 0D, and cannot be told apart from a real
		''' zero.
		''' </summary>
		Private _due As Decimal
		Private _invoiceno As Nullable(Of Int32)
		Private _creditnotetype As String
		Private _edit_date As Nullable(Of DateTime)
		Private _totalex As Decimal
		Private _totalinc As Decimal
		Private _discount_amount As Decimal
		Private _discount_percent As Decimal
		Private _note As String
		Private _dealer_nametrading As String
		Private _creditnote_emp_empcode As String
		Private _customer_rep_empcode As String
		Private _creditnote_edit_empcode As String
		''' <summary>
		''' Filled from the query's derived column TOTALEX - DISCOUNT_AMOUNT, not from a stored
		''' column. For example, totalex 100.00 with discount_amount 15.00 gives turnover 85.00.
		''' </summary>
		Private _turnover As Decimal
		Private _warehouse_name As String
		Private _currencyname As String
		Private _iso_currency_code As String
		''' <summary>
		''' Comes from the query's 1/0 flag that counts matching customer contact rows. A NULL
		''' reaches the setter as Nothing, which stores False.
		''' </summary>
		Private _can_email As Boolean
		Private _custno As Nullable(Of Int32)
		Private _customer_name As String
		Private _sent_email_date As Nullable(Of DateTime)
		''' <summary>
		''' The query always returns 0 for this column. Any other value can only come from code that
		''' sets the property or from a dictionary load.
		''' </summary>
		Private _selected As Boolean

		' SPECIAL SQL #####################################################################################################################

		<IgnoreDataMember>
		Public ReadOnly Property __qhash As String
			Get
				' Returns a fixed string constant. It is marked IgnoreDataMember, so serializers
				' using data-contract attributes skip it like the other double-underscore members.
				Return "d9147f5690f80a068ace330552c67fef363b9af1"
			End Get
		End Property

		' #################################################################################################################################

		<IgnoreDataMember>
		Public Overrides ReadOnly Property __table As String
			Get
				' Returns Nothing because the data comes from a multi-table join, not one table.
				' Base-class code that builds statements from a table name has none to use for
				' this type.
				Return Nothing
			End Get
		End Property


        ''' <summary>
        ''' The row has no primary key of its own. The getter always yields Nothing and the setter
        ''' discards whatever it is given, so assigning a key has no effect.
        ''' </summary>
        <IgnoreDataMember>
	    Public Overrides Property __primarykey As Object
	    Get
	        Return Nothing
	    End Get
	    Set(value As Object)

	    End Set
	End Property

	''' <summary>
	''' Returns an empty string, paired with the Nothing key above, so no key column name is
	''' reported for this query shape.
	''' </summary>
	<IgnoreDataMember>
	Public Overrides ReadOnly Property __pkcolname As String
		Get
			Return ""
		End Get
	End Property


		''' <summary>
		''' Each property setter in this class follows one pattern. It compares the incoming value
		''' with the backing field, and only when they differ does it store the value and call
		''' PropertyHasChanged with the property name. Re-assigning the same value therefore raises
		''' no notification.
		''' </summary>
		<DataMember()> Public Overridable Property creditnoteno As Nullable(Of Int32)
			Get
				Return _creditnoteno
			End Get
			Set(value As Nullable(Of Int32))
				Dim changed As Boolean = False
				' Nullable comparison path. Nothing replacing a value counts as a change, and
				' Nothing replacing Nothing does not. A non-empty value is compared with Equals,
				' so 5 replacing Nothing is a change (5.Equals(Nothing) is False), while 5
				' replacing 5 is not.
				If Not value.HasValue Then
					If _creditnoteno.HasValue Then
						changed = True
					End If
				ElseIf Not value.Equals(_creditnoteno) Then
					changed = True
				End If
				If changed Then
					_creditnoteno = value
					PropertyHasChanged("creditnoteno")
				End If
			End Set
		End Property

		''' <summary>
		''' Dates are compared with Nullable Equals, which compares the underlying DateTime ticks.
		''' Two values that differ only by milliseconds still count as a change and raise a
		''' notification.
		''' </summary>
		<DataMember()> Public Overridable Property creditnotedate As Nullable(Of DateTime)
			Get
				Return _creditnotedate
			End Get
			Set(value As Nullable(Of DateTime))
				Dim changed As Boolean = False
				If Not value.HasValue Then
					If _creditnotedate.HasValue Then
						changed = True
					End If
				ElseIf Not value.Equals(_creditnotedate) Then
					changed = True
				End If
				If changed Then
					_creditnotedate = value
					PropertyHasChanged("creditnotedate")
				End If
			End Set
		End Property

		<DataMember()> Public Overridable Property tillno As Nullable(Of Int32)
			Get
				Return _tillno
			End Get
			Set(value As Nullable(Of Int32))
				Dim changed As Boolean = False
				If Not value.HasValue Then
					If _tillno.HasValue Then
						changed = True
					End If
				ElseIf Not value.Equals(_tillno) Then
					changed = True
				End If
				If changed Then
					_tillno = value
					PropertyHasChanged("tillno")
				End If
			End Set
		End Property

		''' <summary>
		''' String setters treat Nothing specially, then use String.Equals. That is an ordinal,
		''' case-sensitive comparison: "abc" replacing "ABC" is a change. An empty string replacing
		''' Nothing is also a change, because value.Equals(Nothing) is False.
		''' </summary>
		<DataMember()> Public Overridable Property name As String
			Get
				Return _name
			End Get
			Set(value As String)
				Dim changed As Boolean = False
				If value Is Nothing Then
					If _name IsNot Nothing Then
						changed = True
					End If
				ElseIf Not value.Equals(_name) Then
					changed = True
				End If
				If changed Then
					_name = value
					PropertyHasChanged("name")
				End If
			End Set
		End Property

		''' <summary>
		''' Decimal setters compare with &lt;&gt;, which compares numeric value and ignores scale.
		''' Assigning 1.00 when the field holds 1.0 is not a change, so the stored value keeps its
		''' old scale and no notification fires.
		''' </summary>
		<DataMember()> Public Overridable Property due As Decimal
			Get
				Return _due
			End Get
			Set(value As Decimal)
				Dim changed As Boolean = False
				' Only a numeric difference sets the flag. For example, 12.50 replacing 12.5
				' leaves the field untouched.
				If _due <> value Then
					changed = True
				End If
				If changed Then
					_due = value
					PropertyHasChanged("due")
				End If
			End Set
		End Property

		<DataMember()> Public Overridable Property invoiceno As Nullable(Of Int32)
			Get
				Return _invoiceno
			End Get
			Set(value As Nullable(Of Int32))
				Dim changed As Boolean = False
				If Not value.HasValue Then
					If _invoiceno.HasValue Then
						changed = True
					End If
				ElseIf Not value.Equals(_invoiceno) Then
					changed = True
				End If
				If changed Then
					_invoiceno = value
					PropertyHasChanged("invoiceno")
				End If
			End Set
		End Property

		''' <summary>
		''' Receives the text produced by the query's CASE expression rather than the raw stored
		''' code. Reader loads therefore see 'Cash', 'Account' or 'UNKNOWN'.
		''' </summary>
		<DataMember()> Public Overridable Property creditnotetype As String
			Get
				Return _creditnotetype
			End Get
			Set(value As String)
				Dim changed As Boolean = False
				If value Is Nothing Then
					If _creditnotetype IsNot Nothing Then
						changed = True
					End If
				ElseIf Not value.Equals(_creditnotetype) Then
					changed = True
				End If
				If changed Then
					_creditnotetype = value
					PropertyHasChanged("creditnotetype")
				End If
			End Set
		End Property

		<DataMember()> Public Overridable Property edit_date As Nullable(Of DateTime)
			Get
				Return _edit_date
			End Get
			Set(value As Nullable(Of DateTime))
				Dim changed As Boolean = False
				If Not value.HasValue Then
					If _edit_date.HasValue Then
						changed = True
					End If
				ElseIf Not value.Equals(_edit_date) Then
					changed = True
				End If
				If changed Then
					_edit_date = value
					PropertyHasChanged("edit_date")
				End If
			End Set
		End Property

		''' <summary>
		''' Same Decimal pattern. The value arrives straight from INV_CREDITNOTE.TOTALEX, and
		''' turnover is derived from it in SQL, not here. Changing totalex on the object does not
		''' update turnover.
		''' </summary>
		<DataMember()> Public Overridable Property totalex As Decimal
			Get
				Return _totalex
			End Get
			Set(value As Decimal)
				Dim changed As Boolean = False
				If _totalex <> value Then
					changed = True
				End If
				If changed Then
					_totalex = value
					PropertyHasChanged("totalex")
				End If
			End Set
		End Property

		<DataMember()> Public Overridable Property totalinc As Decimal
			Get
				Return _totalinc
			End Get
			Set(value As Decimal)
				Dim changed As Boolean = False
				If _totalinc <> value Then
					changed = True
				End If
				If changed Then
					_totalinc = value
					PropertyHasChanged("totalinc")
				End If
			End Set
		End Property

		''' <summary>
		''' Subtracted from totalex in the query to form turnover. A later change to this property
		''' does not recompute turnover on the object.
		''' </summary>
		<DataMember()> Public Overridable Property discount_amount As Decimal
			Get
				Return _discount_amount
			End Get
			Set(value As Decimal)
				Dim changed As Boolean = False
				If _discount_amount <> value Then
					changed = True
				End If
				If changed Then
					_discount_amount = value
					PropertyHasChanged("discount_amount")
				End If
			End Set
		End Property

		<DataMember()> Public Overridable Property discount_percent As Decimal
			Get
				Return _discount_percent
			End Get
			Set(value As Decimal)
				Dim changed As Boolean = False
				If _discount_percent <> value Then
					changed = True
				End If
				If changed Then
					_discount_percent = value
					PropertyHasChanged("discount_percent")
				End If
			End Set
		End Property

		<DataMember()> Public Overridable Property note As String
			Get
				Return _note
			End Get
			Set(value As String)
				Dim changed As Boolean = False
				If value Is Nothing Then
					If _note IsNot Nothing Then
						changed = True
					End If
				ElseIf Not value.Equals(_note) Then
					changed = True
				End If
				If changed Then
					_note = value
					PropertyHasChanged("note")
				End If
			End Set
		End Property

		''' <summary>
		''' Trading name of the dealer linked to the customer. Both joins are LEFT joins, so it is
		''' Nothing when the credit note has no customer or the customer has no dealer.
		''' </summary>
		<DataMember()> Public Overridable Property dealer_nametrading As String
			Get
				Return _dealer_nametrading
			End Get
			Set(value As String)
				Dim changed As Boolean = False
				If value Is Nothing Then
					If _dealer_nametrading IsNot Nothing Then
						changed = True
					End If
				ElseIf Not value.Equals(_dealer_nametrading) Then
					changed = True
				End If
				If changed Then
					_dealer_nametrading = value
					PropertyHasChanged("dealer_nametrading")
				End If
			End Set
		End Property

		''' <summary>
		''' The three employee-code properties come from three separate joins to EMPLOYEES: the
		''' credit note's EMPNO, the customer's REP_EMPNO, and the credit note's EDIT_USER. Any of
		''' them can be Nothing independently when its join finds no row.
		''' </summary>
		<DataMember()> Public Overridable Property creditnote_emp_empcode As String
			Get
				Return _creditnote_emp_empcode
			End Get
			Set(value As String)
				Dim changed As Boolean = False
				If value Is Nothing Then
					If _creditnote_emp_empcode IsNot Nothing Then
						changed = True
					End If
				ElseIf Not value.Equals(_creditnote_emp_empcode) Then
					changed = True
				End If
				If changed Then
					_creditnote_emp_empcode = value
					PropertyHasChanged("creditnote_emp_empcode")
				End If
			End Set
		End Property

		<DataMember()> Public Overridable Property customer_rep_empcode As String
			Get
				Return _customer_rep_empcode
			End Get
			Set(value As String)
				Dim changed As Boolean = False
				If value Is Nothing Then
					If _customer_rep_empcode IsNot Nothing Then
						changed = True
					End If
				ElseIf Not value.Equals(_customer_rep_empcode) Then
					changed = True
				End If
				If changed Then
					_customer_rep_empcode = value
					PropertyHasChanged("customer_rep_empcode")
				End If
			End Set
		End Property

		<DataMember()> Public Overridable Property creditnote_edit_empcode As String
			Get
				Return _creditnote_edit_empcode
			End Get
			Set(value As String)
				Dim changed As Boolean = False
				If value Is Nothing Then
					If _creditnote_edit_empcode IsNot Nothing Then
						changed = True
					End If
				ElseIf Not value.Equals(_creditnote_edit_empcode) Then
					changed = True
				End If
				If changed Then
					_creditnote_edit_empcode = value
					PropertyHasChanged("creditnote_edit_empcode")
				End If
			End Set
		End Property

		<DataMember()> Public Overridable Property turnover As Decimal
			Get
				Return _turnover
			End Get
			Set(value As Decimal)
				Dim changed As Boolean = False
				If _turnover <> value Then
					changed = True
				End If
				If changed Then
					_turnover = value
					PropertyHasChanged("turnover")
				End If
			End Set
		End Property

		<DataMember()> Public Overridable Property warehouse_name As String
			Get
				Return _warehouse_name
			End Get
			Set(value As String)
				Dim changed As Boolean = False
				If value Is Nothing Then
					If _warehouse_name IsNot Nothing Then
						changed = True
					End If
				ElseIf Not value.Equals(_warehouse_name) Then
					changed = True
				End If
				If changed Then
					_warehouse_name = value
					PropertyHasChanged("warehouse_name")
				End If
			End Set
		End Property

		<DataMember()> Public Overridable Property currencyname As String
			Get
				Return _currencyname
			End Get
			Set(value As String)
				Dim changed As Boolean = False
				If value Is Nothing Then
					If _currencyname IsNot Nothing Then
						changed = True
					End If
				ElseIf Not value.Equals(_currencyname) Then
					changed = True
				End If
				If changed Then
					_currencyname = value
					PropertyHasChanged("currencyname")
				End If
			End Set
		End Property

		<DataMember()> Public Overridable Property iso_currency_code As String
			Get
				Return _iso_currency_code
			End Get
			Set(value As String)
				Dim changed As Boolean = False
				If value Is Nothing Then
					If _iso_currency_code IsNot Nothing Then
						changed = True
					End If
				ElseIf Not value.Equals(_iso_currency_code) Then
					changed = True
				End If
				If changed Then
					_iso_currency_code = value
					PropertyHasChanged("iso_currency_code")
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean setters compare with &lt;&gt;. Only a real flip from True to False or back
		''' stores the value and notifies.
		''' </summary>
		<DataMember()> Public Overridable Property can_email As Boolean
			Get
				Return _can_email
			End Get
			Set(value As Boolean)
				Dim changed As Boolean = False
				If _can_email <> value Then
					changed = True
				End If
				If changed Then
					_can_email = value
					PropertyHasChanged("can_email")
				End If
			End Set
		End Property

		''' <summary>
		''' Taken from INV_CREDITNOTE.CUSTNO, not from DBMASTER. It keeps its value even when no
		''' customer master row matched and name or dealer fields are Nothing.
		''' </summary>
		<DataMember()> Public Overridable Property custno As Nullable(Of Int32)
			Get
				Return _custno
			End Get
			Set(value As Nullable(Of Int32))
				Dim changed As Boolean = False
				If Not value.HasValue Then
					If _custno.HasValue Then
						changed = True
					End If
				ElseIf Not value.Equals(_custno) Then
					changed = True
				End If
				If changed Then
					_custno = value
					PropertyHasChanged("custno")
				End If
			End Set
		End Property

		''' <summary>
		''' Taken from INV_CREDITNOTE.CUSTOMER_NAME. It is a separate value from name, which the
		''' query reads from DBMASTER.NAME.
		''' </summary>
		<DataMember()> Public Overridable Property customer_name As String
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

		<DataMember()> Public Overridable Property sent_email_date As Nullable(Of DateTime)
			Get
				Return _sent_email_date
			End Get
			Set(value As Nullable(Of DateTime))
				Dim changed As Boolean = False
				If Not value.HasValue Then
					If _sent_email_date.HasValue Then
						changed = True
					End If
				ElseIf Not value.Equals(_sent_email_date) Then
					changed = True
				End If
				If changed Then
					_sent_email_date = value
					PropertyHasChanged("sent_email_date")
				End If
			End Set
		End Property

        ''' <summary>
        ''' Always loaded as 0 from the query. Any other value is set afterwards through this
        ''' setter, which notifies like every other property.
        ''' </summary>
        <DataMember()> Public Overridable Property selected As Boolean
			Get
				Return _selected
			End Get
			Set(value As Boolean)
				Dim changed As Boolean = False
				If _selected <> value Then
					changed = True
				End If
				If changed Then
					_selected = value
					PropertyHasChanged("selected")
				End If
			End Set
		End Property


        ''' <summary>
        ''' Builds a fresh map from each property name to its declared CLR type on every call. The
        ''' names and order match _ToDictionary and the query aliases in lower case.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String,Type)
                ' The initial capacity of 26 equals the number of Add calls below, so the
                ' dictionary never has to grow while it is filled.
                Dim d As New Dictionary(Of String,Type)(26)
                ' Dictionary.Add throws ArgumentException on a repeated key, so a name added twice
                ' would fail at the first call rather than overwrite.
                d.Add("creditnoteno",GetType(Nullable(Of Int32)))
                d.Add("creditnotedate",GetType(Nullable(Of DateTime)))
                d.Add("tillno",GetType(Nullable(Of Int32)))
                d.Add("name",GetType(String))
                d.Add("due",GetType(Decimal))
                d.Add("invoiceno",GetType(Nullable(Of Int32)))
                d.Add("creditnotetype",GetType(String))
                d.Add("edit_date",GetType(Nullable(Of DateTime)))
                d.Add("totalex",GetType(Decimal))
                d.Add("totalinc",GetType(Decimal))
                d.Add("discount_amount",GetType(Decimal))
                d.Add("discount_percent",GetType(Decimal))
                d.Add("note",GetType(String))
                d.Add("dealer_nametrading",GetType(String))
                d.Add("creditnote_emp_empcode",GetType(String))
                d.Add("customer_rep_empcode",GetType(String))
                d.Add("creditnote_edit_empcode",GetType(String))
                d.Add("turnover",GetType(Decimal))
                d.Add("warehouse_name",GetType(String))
                d.Add("currencyname",GetType(String))
                d.Add("iso_currency_code",GetType(String))
                d.Add("can_email",GetType(Boolean))
                d.Add("custno",GetType(Nullable(Of Int32)))
                d.Add("customer_name",GetType(String))
                d.Add("sent_email_date",GetType(Nullable(Of DateTime)))
                d.Add("selected",GetType(Boolean))

            ' A new instance is returned each time, so a caller that changes it does not affect
            ' later calls.
            Return d
        End Function


        ''' <summary>
        ''' Loads fields from a name-to-value map. It writes the private fields directly instead of
        ''' the properties, so no PropertyHasChanged calls are made and the base class sees no
        ''' changes. A key that is absent leaves its field as it was. A key that is present with
        ''' DBNull clears the field.
        ''' </summary>
        Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            ' The initial object is only a placeholder. Every TryGetValue call overwrites tempObj
            ' before it is read.
            Dim tempObj As Object = New Object()

            ' Lookups use the dictionary's own comparer. With a default Dictionary, "CreditNoteNo"
            ' would not match this key and the field would stay unchanged.
            If dict.TryGetValue("creditnoteno", tempObj) Then
                ' DBNull is checked by reference against the single DBNull.Value instance. A plain
                ' Nothing value is not DBNull, so it falls through to the Else branch. Assigning
                ' Nothing there also clears a Nullable or String field.
                If tempObj Is DBNull.Value Then
                _creditnoteno = Nothing
                Else
                ' Assigning an Object to Nullable(Of Int32) relies on Visual Basic's late-bound
                ' conversion. A boxed Int32 converts directly. A value that cannot convert to
                ' Int32 throws InvalidCastException and stops the load part-way, leaving earlier
                ' fields already written.
                _creditnoteno = tempObj
                End If
                End If

                If dict.TryGetValue("creditnotedate", tempObj) Then
                If tempObj Is DBNull.Value Then
                _creditnotedate = Nothing
                Else
                _creditnotedate = tempObj
                End If
                End If

                If dict.TryGetValue("tillno", tempObj) Then
                If tempObj Is DBNull.Value Then
                _tillno = Nothing
                Else
                _tillno = tempObj
                End If
                End If

                If dict.TryGetValue("name", tempObj) Then
                If tempObj Is DBNull.Value Then
                _name = Nothing
                Else
                ' Strings are cast with CType. A non-string value such as a boxed number is
                ' converted to its text form instead of failing.
                _name = CType(tempObj, String)
                End If
                End If

                ' For non-nullable Decimal fields the DBNull branch assigns Nothing, which Visual
                ' Basic turns into 0D. A NULL total therefore reads back as 0 from _ToDictionary.
                If dict.TryGetValue("due", tempObj) Then
                If tempObj Is DBNull.Value Then
                _due = Nothing
                Else
                ' A boxed Decimal assigns directly. A boxed Double or Int32 is converted by the
                ' runtime, so 15 becomes 15D.
                _due = tempObj
                End If
                End If

                If dict.TryGetValue("invoiceno", tempObj) Then
                If tempObj Is DBNull.Value Then
                _invoiceno = Nothing
                Else
                _invoiceno = tempObj
                End If
                End If

                If dict.TryGetValue("creditnotetype", tempObj) Then
                If tempObj Is DBNull.Value Then
                _creditnotetype = Nothing
                Else
                _creditnotetype = CType(tempObj, String)
                End If
                End If

                If dict.TryGetValue("edit_date", tempObj) Then
                If tempObj Is DBNull.Value Then
                _edit_date = Nothing
                Else
                _edit_date = tempObj
                End If
                End If

                If dict.TryGetValue("totalex", tempObj) Then
                If tempObj Is DBNull.Value Then
                _totalex = Nothing
                Else
                _totalex = tempObj
                End If
                End If

                If dict.TryGetValue("totalinc", tempObj) Then
                If tempObj Is DBNull.Value Then
                _totalinc = Nothing
                Else
                _totalinc = tempObj
                End If
                End If

                If dict.TryGetValue("discount_amount", tempObj) Then
                If tempObj Is DBNull.Value Then
                _discount_amount = Nothing
                Else
                _discount_amount = tempObj
                End If
                End If

                If dict.TryGetValue("discount_percent", tempObj) Then
                If tempObj Is DBNull.Value Then
                _discount_percent = Nothing
                Else
                _discount_percent = tempObj
                End If
                End If

                If dict.TryGetValue("note", tempObj) Then
                If tempObj Is DBNull.Value Then
                _note = Nothing
                Else
                _note = CType(tempObj, String)
                End If
                End If

                If dict.TryGetValue("dealer_nametrading", tempObj) Then
                If tempObj Is DBNull.Value Then
                _dealer_nametrading = Nothing
                Else
                _dealer_nametrading = CType(tempObj, String)
                End If
                End If

                If dict.TryGetValue("creditnote_emp_empcode", tempObj) Then
                If tempObj Is DBNull.Value Then
                _creditnote_emp_empcode = Nothing
                Else
                _creditnote_emp_empcode = CType(tempObj, String)
                End If
                End If

                If dict.TryGetValue("customer_rep_empcode", tempObj) Then
                If tempObj Is DBNull.Value Then
                _customer_rep_empcode = Nothing
                Else
                _customer_rep_empcode = CType(tempObj, String)
                End If
                End If

                If dict.TryGetValue("creditnote_edit_empcode", tempObj) Then
                If tempObj Is DBNull.Value Then
                _creditnote_edit_empcode = Nothing
                Else
                _creditnote_edit_empcode = CType(tempObj, String)
                End If
                End If

                If dict.TryGetValue("turnover", tempObj) Then
                If tempObj Is DBNull.Value Then
                _turnover = Nothing
                Else
                _turnover = tempObj
                End If
                End If

                If dict.TryGetValue("warehouse_name", tempObj) Then
                If tempObj Is DBNull.Value Then
                _warehouse_name = Nothing
                Else
                _warehouse_name = CType(tempObj, String)
                End If
                End If

                If dict.TryGetValue("currencyname", tempObj) Then
                If tempObj Is DBNull.Value Then
                _currencyname = Nothing
                Else
                _currencyname = CType(tempObj, String)
                End If
                End If

                If dict.TryGetValue("iso_currency_code", tempObj) Then
                If tempObj Is DBNull.Value Then
                _iso_currency_code = Nothing
                Else
                _iso_currency_code = CType(tempObj, String)
                End If
                End If

                ' Assigning Nothing to a Boolean in the DBNull branch stores False. A boxed
                ' integer is converted by Visual Basic's rule that 0 is False and any non-zero
                ' value is True.
                If dict.TryGetValue("can_email", tempObj) Then
                If tempObj Is DBNull.Value Then
                _can_email = Nothing
                Else
                _can_email = tempObj
                End If
                End If

                If dict.TryGetValue("custno", tempObj) Then
                If tempObj Is DBNull.Value Then
                _custno = Nothing
                Else
                _custno = tempObj
                End If
                End If

                If dict.TryGetValue("customer_name", tempObj) Then
                If tempObj Is DBNull.Value Then
                _customer_name = Nothing
                Else
                _customer_name = CType(tempObj, String)
                End If
                End If

                If dict.TryGetValue("sent_email_date", tempObj) Then
                If tempObj Is DBNull.Value Then
                _sent_email_date = Nothing
                Else
                _sent_email_date = tempObj
                End If
                End If

                ' Last field handled. Any keys in the dictionary beyond these 26 names are never
                ' read and are ignored.
                If dict.TryGetValue("selected", tempObj) Then
                If tempObj Is DBNull.Value Then
                _selected = Nothing
                Else
                _selected = tempObj
                End If
                End If

            End Sub

            

        ''' <summary>
        ''' Exports the current field values under the same 26 names used by _Fields and
        ''' _FromDictionary. Passing the result back into _FromDictionary restores the same field
        ''' values.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            ' The capacity matches the 26 Add calls below, and Add would throw if a name appeared
            ' twice.
            Dim result As New Dictionary(Of String, Object)(26)

                ' A Nullable field with no value boxes to Nothing, not to DBNull. _FromDictionary
                ' then takes its Else branch and assigns Nothing, which still clears the field on
                ' a round trip.
                result.Add("creditnoteno", _creditnoteno)
                result.Add("creditnotedate", _creditnotedate)
                result.Add("tillno", _tillno)
                result.Add("name", _name)
                result.Add("due", _due)
                result.Add("invoiceno", _invoiceno)
                result.Add("creditnotetype", _creditnotetype)
                result.Add("edit_date", _edit_date)
                result.Add("totalex", _totalex)
                result.Add("totalinc", _totalinc)
                result.Add("discount_amount", _discount_amount)
                result.Add("discount_percent", _discount_percent)
                result.Add("note", _note)
                result.Add("dealer_nametrading", _dealer_nametrading)
                result.Add("creditnote_emp_empcode", _creditnote_emp_empcode)
                result.Add("customer_rep_empcode", _customer_rep_empcode)
                result.Add("creditnote_edit_empcode", _creditnote_edit_empcode)
                result.Add("turnover", _turnover)
                result.Add("warehouse_name", _warehouse_name)
                result.Add("currencyname", _currencyname)
                result.Add("iso_currency_code", _iso_currency_code)
                result.Add("can_email", _can_email)
                result.Add("custno", _custno)
                result.Add("customer_name", _customer_name)
                result.Add("sent_email_date", _sent_email_date)
                result.Add("selected", _selected)

            ' The dictionary holds copies of value-type fields, so later changes to this object do
            ' not alter the returned map.
            Return result
        End Function


		''' <summary>
		''' Reads the current reader row into the properties. It looks up each column's ordinal by
		''' name in colidx, which the caller builds from the result set. Going through the setters
		''' means each column whose value differs from the current one raises PropertyHasChanged.
		''' </summary>
		Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        ' idx is reused for every column. TryGetValue resets it each time, to the found ordinal or
        ' to 0 when the name is missing, and it is only used on success.
        Dim idx As Integer = 0

  			' Each name is looked up exactly as written here. The query emits names in other
  			' cases, such as CREDITNOTENO or creditnote_emp_EMPCODE, so whether they match depends
  			' on the comparer colidx was built with. Names that are not found leave their property
  			' unchanged.
  			If colidx.TryGetValue("creditnoteno", idx ) Then
            ' IsDBNull must be checked first, because the typed getters below throw on a NULL
            ' column instead of returning a default.
            If reader.IsDBNull(idx) Then
                ' Setting Nothing through the Nullable setter clears the value, and notifies only
                ' if a value was present before.
                Me.creditnoteno = Nothing
            Else
                ' GetInt32 requires the provider to expose the column as a 32-bit integer. A
                ' column of another type makes the getter throw InvalidCastException, and
                ' properties set earlier in this method keep their new values.
                Me.creditnoteno = reader.GetInt32(idx)
            End If
        End If

        
  			If colidx.TryGetValue("creditnotedate", idx ) Then
            If reader.IsDBNull(idx) Then
                Me.creditnotedate = Nothing
            Else
                Me.creditnotedate = reader.GetDateTime(idx)
            End If
        End If

        
  			If colidx.TryGetValue("tillno", idx ) Then
            If reader.IsDBNull(idx) Then
                Me.tillno = Nothing
            Else
                Me.tillno = reader.GetInt32(idx)
            End If
        End If

        
  			If colidx.TryGetValue("name", idx ) Then
            If reader.IsDBNull(idx) Then
                Me.name = Nothing
            Else
                Me.name = reader.GetString(idx)
            End If
        End If

        
  			' For the Decimal properties, Nothing becomes 0D before the setter runs. A NULL due
  			' amount therefore notifies only if the previous value was non-zero.
  			If colidx.TryGetValue("due", idx ) Then
            If reader.IsDBNull(idx) Then
                Me.due = Nothing
            Else
                Me.due = reader.GetDecimal(idx)
            End If
        End If

        
  			If colidx.TryGetValue("invoiceno", idx ) Then
            If reader.IsDBNull(idx) Then
                Me.invoiceno = Nothing
            Else
                Me.invoiceno = reader.GetInt32(idx)
            End If
        End If

        
  			If colidx.TryGetValue("creditnotetype", idx ) Then
            If reader.IsDBNull(idx) Then
                Me.creditnotetype = Nothing
            Else
                Me.creditnotetype = reader.GetString(idx)
            End If
        End If

        
  			If colidx.TryGetValue("edit_date", idx ) Then
            If reader.IsDBNull(idx) Then
                Me.edit_date = Nothing
            Else
                Me.edit_date = reader.GetDateTime(idx)
            End If
        End If

        
  			If colidx.TryGetValue("totalex", idx ) Then
            If reader.IsDBNull(idx) Then
                Me.totalex = Nothing
            Else
                Me.totalex = reader.GetDecimal(idx)
            End If
        End If

        
  			If colidx.TryGetValue("totalinc", idx ) Then
            If reader.IsDBNull(idx) Then
                Me.totalinc = Nothing
            Else
                Me.totalinc = reader.GetDecimal(idx)
            End If
        End If

        
  			If colidx.TryGetValue("discount_amount", idx ) Then
            If reader.IsDBNull(idx) Then
                Me.discount_amount = Nothing
            Else
                Me.discount_amount = reader.GetDecimal(idx)
            End If
        End If

        
  			If colidx.TryGetValue("discount_percent", idx ) Then
            If reader.IsDBNull(idx) Then
                Me.discount_percent = Nothing
            Else
                Me.discount_percent = reader.GetDecimal(idx)
            End If
        End If

        
  			If colidx.TryGetValue("note", idx ) Then
            If reader.IsDBNull(idx) Then
                Me.note = Nothing
            Else
                Me.note = reader.GetString(idx)
            End If
        End If

        
  			If colidx.TryGetValue("dealer_nametrading", idx ) Then
            If reader.IsDBNull(idx) Then
                Me.dealer_nametrading = Nothing
            Else
                Me.dealer_nametrading = reader.GetString(idx)
            End If
        End If

        
  			If colidx.TryGetValue("creditnote_emp_empcode", idx ) Then
            If reader.IsDBNull(idx) Then
                Me.creditnote_emp_empcode = Nothing
            Else
                Me.creditnote_emp_empcode = reader.GetString(idx)
            End If
        End If

        
  			If colidx.TryGetValue("customer_rep_empcode", idx ) Then
            If reader.IsDBNull(idx) Then
                Me.customer_rep_empcode = Nothing
            Else
                Me.customer_rep_empcode = reader.GetString(idx)
            End If
        End If

        
  			If colidx.TryGetValue("creditnote_edit_empcode", idx ) Then
            If reader.IsDBNull(idx) Then
                Me.creditnote_edit_empcode = Nothing
            Else
                Me.creditnote_edit_empcode = reader.GetString(idx)
            End If
        End If

        
  			If colidx.TryGetValue("turnover", idx ) Then
            If reader.IsDBNull(idx) Then
                Me.turnover = Nothing
            Else
                Me.turnover = reader.GetDecimal(idx)
            End If
        End If

        
  			If colidx.TryGetValue("warehouse_name", idx ) Then
            If reader.IsDBNull(idx) Then
                Me.warehouse_name = Nothing
            Else
                Me.warehouse_name = reader.GetString(idx)
            End If
        End If

        
  			If colidx.TryGetValue("currencyname", idx ) Then
            If reader.IsDBNull(idx) Then
                Me.currencyname = Nothing
            Else
                Me.currencyname = reader.GetString(idx)
            End If
        End If

        
  			If colidx.TryGetValue("iso_currency_code", idx ) Then
            If reader.IsDBNull(idx) Then
                Me.iso_currency_code = Nothing
            Else
                Me.iso_currency_code = reader.GetString(idx)
            End If
        End If

        
  			' Reads the query's computed can_email column with GetBoolean. A NULL arrives as
  			' Nothing, which the Boolean setter receives as False.
  			If colidx.TryGetValue("can_email", idx ) Then
            If reader.IsDBNull(idx) Then
                Me.can_email = Nothing
            Else
                Me.can_email = reader.GetBoolean(idx)
            End If
        End If

        
  			If colidx.TryGetValue("custno", idx ) Then
            If reader.IsDBNull(idx) Then
                Me.custno = Nothing
            Else
                Me.custno = reader.GetInt32(idx)
            End If
        End If

        
  			If colidx.TryGetValue("customer_name", idx ) Then
            If reader.IsDBNull(idx) Then
                Me.customer_name = Nothing
            Else
                Me.customer_name = reader.GetString(idx)
            End If
        End If

        
  			If colidx.TryGetValue("sent_email_date", idx ) Then
            If reader.IsDBNull(idx) Then
                Me.sent_email_date = Nothing
            Else
                Me.sent_email_date = reader.GetDateTime(idx)
            End If
        End If

        
  			' Last column read. Since the query always returns 0 here, a freshly loaded row
  			' reflects that constant, and a later assignment is the only way to change it.
  			If colidx.TryGetValue("selected", idx ) Then
            If reader.IsDBNull(idx) Then
                Me.selected = Nothing
            Else
                Me.selected = reader.GetBoolean(idx)
            End If
        End If

		End Sub


        ' SQL ####################################################################################################################

		<IgnoreDataMember>
        Public Overrides ReadOnly Property __SQL_Select_All As String
            Get 
                    ' An XML literal whose CDATA section holds the SQL verbatim, so characters
                    ' such as < or & need no escaping. Every credit note is kept through LEFT
                    ' joins even when its customer, dealer, employees, warehouse or currency row
                    ' is missing. The CASE expression turns the stored type code into text: 'C'
                    ' gives 'Cash', 'A' gives 'Account', and anything else, including NULL, gives
                    ' 'UNKNOWN'. turnover is TOTALEX minus DISCOUNT_AMOUNT, so 200 minus 20 gives
                    ' 180, and a NULL on either side makes the result NULL, which the reader loads
                    ' as 0. can_email counts the customer's contact rows that have ALLOWEMAIL = 1,
                    ' a non-null EMAILADDRESS and ACCOUNTS = 1, and yields 1 when there is at
                    ' least one such row and 0 otherwise. With no matching DBMASTER row the
                    ' correlated count sees a NULL custno, finds nothing, and yields 0.
                    Dim sql =
                        <sql><![CDATA[SELECT
  INV_CREDITNOTE.CREDITNOTENO,
  INV_CREDITNOTE.CREDITNOTEDATE,
  INV_CREDITNOTE.TILLNO,
  DBMASTER.NAME,
  INV_CREDITNOTE.DUE,
  INV_CREDITNOTE.INVOICENO,
  CASE WHEN INV_CREDITNOTE.CREDITNOTETYPE = 'C' THEN 'Cash' WHEN INV_CREDITNOTE.CREDITNOTETYPE = 'A' THEN 'Account' ELSE 'UNKNOWN' END AS CREDITNOTETYPE,
  INV_CREDITNOTE.EDIT_DATE,
  INV_CREDITNOTE.TOTALEX,
  INV_CREDITNOTE.TOTALINC,
  INV_CREDITNOTE.DISCOUNT_AMOUNT,
  INV_CREDITNOTE.DISCOUNT_PERCENT, 
  INV_CREDITNOTE.NOTE,
  dealer.NAMETRADING AS dealer_nametrading,
  creditnote_emp.EMPCODE as creditnote_emp_EMPCODE,
  emp_custrep.EMPCODE as customer_rep_empcode,          
  emp_edit.empcode as creditnote_edit_empcode,
  INV_CREDITNOTE.TOTALEX - INV_CREDITNOTE.DISCOUNT_AMOUNT as turnover,
  STOCK_WAREHOUSE.NAME as warehouse_name,
  C_CURRENCy.description as currencyname,
  c_currency.ISO_CURRENCY_CODE,           
  iif(
  (select count(*) from DBCONTACTDETAIL where ALLOWEMAIL = 1 AND EMAILADDRESS is not null and ACCOUNTS = 1 AND DBCONTACTDETAIL.CUSTNO = dbmaster.custno)
  > 0,1,0) as can_email,
  INV_CREDITNOTE.CUSTNO,
  INV_CREDITNOTE.CUSTOMER_NAME,
  INV_CREDITNOTE.SENT_EMAIL_DATE,  
  0 as selected
FROM
  INV_CREDITNOTE
  LEFT OUTER JOIN DBMASTER ON INV_CREDITNOTE.CUSTNO = DBMASTER.CUSTNO
  LEFT JOIN CRMASTER as dealer ON DBMASTER.DEALERNO = dealer.CREDITORNO
  LEFT JOIN EMPLOYEES creditnote_emp ON INV_CREDITNOTE.EMPNO = creditnote_emp.EMPNO
  LEFT JOIN EMPLOYEES emp_custrep ON DBMASTER.REP_EMPNO = emp_custrep.EMPNO  
  LEFT JOIN EMPLOYEES emp_edit ON INV_CREDITNOTE.EDIT_USER = emp_edit.EMPNO
  LEFT JOIN STOCK_WAREHOUSE on INV_CREDITNOTE.RECEIVING_WAREHOUSENO = STOCK_WAREHOUSE.WAREHOUSENO    
  LEFT JOIN C_CURRENCY ON C_CURRENCY.currencyno = INV_CREDITNOTE.currencyno]]></sql>
                    ' .Value returns only the text inside the <sql> element, without the tags. The
                    ' string is rebuilt from the literal on every read of the property.
                    Return sql.Value
               End Get
        End Property

		''' <summary>
		''' Returns the row count for the same query by wrapping the full select as a derived table.
		''' The inner SELECT text must stay identical to __SQL_Select_All. If a join is changed in
		''' one place and not the other, paged totals will no longer match the rows returned.
		''' </summary>
		<IgnoreDataMember>
        Public Overrides ReadOnly Property __SQL_Count_All As String
            Get 
                    ' The column list is repeated inside count(*) only to keep the derived table
                    ' identical to the select. The count depends on the FROM and JOIN clauses, not
                    ' on the selected expressions.
                    Dim sql =
                        <sql><![CDATA[SELECT count(*) FROM (SELECT
  INV_CREDITNOTE.CREDITNOTENO,
  INV_CREDITNOTE.CREDITNOTEDATE,
  INV_CREDITNOTE.TILLNO,
  DBMASTER.NAME,
  INV_CREDITNOTE.DUE,
  INV_CREDITNOTE.INVOICENO,
  CASE WHEN INV_CREDITNOTE.CREDITNOTETYPE = 'C' THEN 'Cash' WHEN INV_CREDITNOTE.CREDITNOTETYPE = 'A' THEN 'Account' ELSE 'UNKNOWN' END AS CREDITNOTETYPE,
  INV_CREDITNOTE.EDIT_DATE,
  INV_CREDITNOTE.TOTALEX,
  INV_CREDITNOTE.TOTALINC,
  INV_CREDITNOTE.DISCOUNT_AMOUNT,
  INV_CREDITNOTE.DISCOUNT_PERCENT, 
  INV_CREDITNOTE.NOTE,
  dealer.NAMETRADING AS dealer_nametrading,
  creditnote_emp.EMPCODE as creditnote_emp_EMPCODE,
  emp_custrep.EMPCODE as customer_rep_empcode,          
  emp_edit.empcode as creditnote_edit_empcode,
  INV_CREDITNOTE.TOTALEX - INV_CREDITNOTE.DISCOUNT_AMOUNT as turnover,
  STOCK_WAREHOUSE.NAME as warehouse_name,
  C_CURRENCy.description as currencyname,
  c_currency.ISO_CURRENCY_CODE,           
  iif(
  (select count(*) from DBCONTACTDETAIL where ALLOWEMAIL = 1 AND EMAILADDRESS is not null and ACCOUNTS = 1 AND DBCONTACTDETAIL.CUSTNO = dbmaster.custno)
  > 0,1,0) as can_email,
  INV_CREDITNOTE.CUSTNO,
  INV_CREDITNOTE.CUSTOMER_NAME,
  INV_CREDITNOTE.SENT_EMAIL_DATE,  
  0 as selected
FROM
  INV_CREDITNOTE
  LEFT OUTER JOIN DBMASTER ON INV_CREDITNOTE.CUSTNO = DBMASTER.CUSTNO
  LEFT JOIN CRMASTER as dealer ON DBMASTER.DEALERNO = dealer.CREDITORNO
  LEFT JOIN EMPLOYEES creditnote_emp ON INV_CREDITNOTE.EMPNO = creditnote_emp.EMPNO
  LEFT JOIN EMPLOYEES emp_custrep ON DBMASTER.REP_EMPNO = emp_custrep.EMPNO  
  LEFT JOIN EMPLOYEES emp_edit ON INV_CREDITNOTE.EDIT_USER = emp_edit.EMPNO
  LEFT JOIN STOCK_WAREHOUSE on INV_CREDITNOTE.RECEIVING_WAREHOUSENO = STOCK_WAREHOUSE.WAREHOUSENO    
  LEFT JOIN C_CURRENCY ON C_CURRENCY.currencyno = INV_CREDITNOTE.currencyno)]]></sql>
                    ' As with the select property, .Value drops the <sql> tags and returns only
                    ' the statement text.
                    Return sql.Value
               End Get
        End Property


	End Class
End Namespace
