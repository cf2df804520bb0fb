' Maps rows of a query over GL_EFT_BATCH, left-joined to GLACCOUNT for the bank account's C_PATH,
' onto an object built on DDBaseGeneric. Data comes in through one of two loaders. _FromSQLReader
' reads an IDataReader using a name-to-ordinal map, and _FromDictionary reads a name-keyed
' dictionary. Data goes out through _ToDictionary. All three use the same ten lowercase keys. The
' loaders write the private fields directly, while the public setters compare with the stored
' value and call PropertyHasChanged only on a real change. The listing and counting SQL comes from
' __SQL_Select_All and __SQL_Count_All, and no table or primary key is declared.
Imports System.Runtime.Serialization

Namespace Queries
	Public Class gl_eft_batch_lookup
		Inherits DDBaseGeneric(Of gl_eft_batch_lookup)
		''' <summary>
		''' Backing fields for one loaded row; the loaders assign them directly, so loading raises
		''' no PropertyHasChanged.
		''' </summary>
		Private _eftbatchno As Nullable(Of Integer)
		Private _description As String
		Private _action_date As Nullable(Of DateTime)
		Private _reference_customer As String
		Private _bank_glaccountno As Nullable(Of Integer)
		Private _is_completed As Boolean
		Private _is_processed As Boolean
		Private _auditno As Nullable(Of Integer)
		Private _customerjournalno As Nullable(Of Integer)
		''' <summary>
		''' Filled from GLACCOUNT.C_PATH, which the select aliases as BankAccDescr; it is null when
		''' the left join finds no account.
		''' </summary>
		Private _bankaccdescr As String

		''' <summary>
		''' A fixed identifier string, kept out of data-contract serialization like the other
		''' double-underscore members.
		''' </summary>
		<IgnoreDataMember()> Public ReadOnly Property __qhash() As String
			Get
				Return "03e7fdcbe9459322898ba85972aac016cce85ea8"
			End Get
		End Property

		''' <summary>
		''' Names no single table, since the rows come from the join in __SQL_Select_All.
		''' </summary>
		<IgnoreDataMember()> Public Overrides ReadOnly Property __table As String
			Get
				Return Nothing
			End Get
		End Property

		''' <summary>
		''' No primary key: the getter returns Nothing and the setter discards whatever is assigned.
		''' </summary>
		<IgnoreDataMember()> Public Overrides Property __primarykey As Object
			Get
				Return Nothing
			End Get
			Set(ByVal value As Object)

			End Set
		End Property

		''' <summary>
		''' An empty key column name, matching the absent primary key.
		''' </summary>
		<IgnoreDataMember()> Public Overrides ReadOnly Property __pkcolname As String
			Get
				Return ""
			End Get
		End Property

		<DataMember()> Public Overridable Property eftbatchno() As Nullable(Of Integer)
			Get
				Return _eftbatchno
			End Get
			Set(ByVal value As Nullable(Of Integer))
				' Nothing over Nothing is no change. Otherwise Equals compares with the stored
				' value, so 7 over Nothing or 7 over 8 notifies, and 7 over 7 does not.
				Dim _changed As Boolean = False
				If Not value.HasValue Then
					If _eftbatchno.HasValue Then
						_changed = True
					End If
				ElseIf Not value.Equals(_eftbatchno) Then
					_changed = True
				End If
				If _changed Then
					_eftbatchno = value
					PropertyHasChanged("eftbatchno")
				End If
			End Set
		End Property

		<DataMember()> Public Overridable Property description() As String
			Get
				Return _description
			End Get
			Set(ByVal value As String)
				' String.Equals is ordinal and case-sensitive, so replacing "Abc" with "ABC"
				' notifies, while assigning an equal string again does not.
				Dim _changed As Boolean = False
				If value Is Nothing Then
					If Not _description Is Nothing Then
						_changed = True
					End If
				ElseIf Not value.Equals(_description) Then
					_changed = True
				End If
				If _changed Then
					_description = value
					PropertyHasChanged("description")
				End If
			End Set
		End Property

		<DataMember()> Public Overridable Property action_date() As Nullable(Of DateTime)
			Get
				Return _action_date
			End Get
			Set(ByVal value As Nullable(Of DateTime))
				' DateTime equality compares ticks, so a value that differs from the stored one by
				' a single tick still counts as a change.
				Dim _changed As Boolean = False
				If Not value.HasValue Then
					If _action_date.HasValue Then
						_changed = True
					End If
				ElseIf Not value.Equals(_action_date) Then
					_changed = True
				End If
				If _changed Then
					_action_date = value
					PropertyHasChanged("action_date")
				End If
			End Set
		End Property

		<DataMember()> Public Overridable Property reference_customer() As String
			Get
				Return _reference_customer
			End Get
			Set(ByVal value As String)
				Dim _changed As Boolean = False
				If value Is Nothing Then
					If Not _reference_customer Is Nothing Then
						_changed = True
					End If
				ElseIf Not value.Equals(_reference_customer) Then
					_changed = True
				End If
				If _changed Then
					_reference_customer = value
					PropertyHasChanged("reference_customer")
				End If
			End Set
		End Property

		<DataMember()> Public Overridable Property bank_glaccountno() As Nullable(Of Integer)
			Get
				Return _bank_glaccountno
			End Get
			Set(ByVal value As Nullable(Of Integer))
				Dim _changed As Boolean = False
				If Not value.HasValue Then
					If _bank_glaccountno.HasValue Then
						_changed = True
					End If
				ElseIf Not value.Equals(_bank_glaccountno) Then
					_changed = True
				End If
				If _changed Then
					_bank_glaccountno = value
					PropertyHasChanged("bank_glaccountno")
				End If
			End Set
		End Property

		<DataMember()> Public Overridable Property is_completed() As Boolean
			Get
				Return _is_completed
			End Get
			Set(ByVal value As Boolean)
				' Booleans need no null branch, and any differing value notifies.
				Dim _changed As Boolean = False
				If _is_completed <> value Then
					_changed = True
				End If
				If _changed Then
					_is_completed = value
					PropertyHasChanged("is_completed")
				End If
			End Set
		End Property

		<DataMember()> Public Overridable Property is_processed() As Boolean
			Get
				Return _is_processed
			End Get
			Set(ByVal value As Boolean)
				Dim _changed As Boolean = False
				If _is_processed <> value Then
					_changed = True
				End If
				If _changed Then
					_is_processed = value
					PropertyHasChanged("is_processed")
				End If
			End Set
		End Property

		<DataMember()> Public Overridable Property auditno() As Nullable(Of Integer)
			Get
				Return _auditno
			End Get
			Set(ByVal value As Nullable(Of Integer))
				Dim _changed As Boolean = False
				If Not value.HasValue Then
					If _auditno.HasValue Then
						_changed = True
					End If
				ElseIf Not value.Equals(_auditno) Then
					_changed = True
				End If
				If _changed Then
					_auditno = value
					PropertyHasChanged("auditno")
				End If
			End Set
		End Property

		<DataMember()> Public Overridable Property customerjournalno() As Nullable(Of Integer)
			Get
				Return _customerjournalno
			End Get
			Set(ByVal value As Nullable(Of Integer))
				Dim _changed As Boolean = False
				If Not value.HasValue Then
					If _customerjournalno.HasValue Then
						_changed = True
					End If
				ElseIf Not value.Equals(_customerjournalno) Then
					_changed = True
				End If
				If _changed Then
					_customerjournalno = value
					PropertyHasChanged("customerjournalno")
				End If
			End Set
		End Property

		<DataMember()> Public Overridable Property bankaccdescr() As String
			Get
				Return _bankaccdescr
			End Get
			Set(ByVal value As String)
				Dim _changed As Boolean = False
				If value Is Nothing Then
					If Not _bankaccdescr Is Nothing Then
						_changed = True
					End If
				ElseIf Not value.Equals(_bankaccdescr) Then
					_changed = True
				End If
				If _changed Then
					_bankaccdescr = value
					PropertyHasChanged("bankaccdescr")
				End If
			End Set
		End Property

		''' <summary>
		''' Pairs each field name with its CLR type, using the same ten keys as _ToDictionary; the
		''' initial capacity of 10 matches the entry count.
		''' </summary>
		Private Shared Function _Fields() As Dictionary(Of String, Type)
			Dim _d As New Dictionary(Of String, Type)(10)
			_d("eftbatchno") = GetType(Nullable(Of Integer))
			_d("description") = GetType(String)
			_d("action_date") = GetType(Nullable(Of DateTime))
			_d("reference_customer") = GetType(String)
			_d("bank_glaccountno") = GetType(Nullable(Of Integer))
			_d("is_completed") = GetType(Boolean)
			_d("is_processed") = GetType(Boolean)
			_d("auditno") = GetType(Nullable(Of Integer))
			_d("customerjournalno") = GetType(Nullable(Of Integer))
			_d("bankaccdescr") = GetType(String)
			Return _d
		End Function

		''' <summary>
		''' Loads fields from a name-keyed dictionary without going through the setters, so no
		''' change notifications fire. A key missing from dict leaves its field as it was.
		''' </summary>
		Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
			Dim o As Object = Nothing
			If dict.TryGetValue("eftbatchno", o) Then
				' DBNull becomes Nothing. Any other value is converted to the field's type by
				' Visual Basic's late-bound conversion, which throws if it cannot convert.
				If (o Is DBNull.Value) Then
					_eftbatchno = Nothing
				Else
					_eftbatchno = o
				End If
			End If
			If dict.TryGetValue("description", o) Then
				If (o Is DBNull.Value) Then
					_description = Nothing
				Else
					_description = o
				End If
			End If
			If dict.TryGetValue("action_date", o) Then
				If (o Is DBNull.Value) Then
					_action_date = Nothing
				Else
					_action_date = o
				End If
			End If
			If dict.TryGetValue("reference_customer", o) Then
				If (o Is DBNull.Value) Then
					_reference_customer = Nothing
				Else
					_reference_customer = o
				End If
			End If
			If dict.TryGetValue("bank_glaccountno", o) Then
				If (o Is DBNull.Value) Then
					_bank_glaccountno = Nothing
				Else
					_bank_glaccountno = o
				End If
			End If
			If dict.TryGetValue("is_completed", o) Then
				If (o Is DBNull.Value) Then
					' Assigning Nothing to a Boolean stores False, so a null is_completed or
					' is_processed reads as False.
					_is_completed = Nothing
				Else
					_is_completed = o
				End If
			End If
			If dict.TryGetValue("is_processed", o) Then
				If (o Is DBNull.Value) Then
					_is_processed = Nothing
				Else
					_is_processed = o
				End If
			End If
			If dict.TryGetValue("auditno", o) Then
				If (o Is DBNull.Value) Then
					_auditno = Nothing
				Else
					_auditno = o
				End If
			End If
			If dict.TryGetValue("customerjournalno", o) Then
				If (o Is DBNull.Value) Then
					_customerjournalno = Nothing
				Else
					_customerjournalno = o
				End If
			End If
			If dict.TryGetValue("bankaccdescr", o) Then
				If (o Is DBNull.Value) Then
					_bankaccdescr = Nothing
				Else
					_bankaccdescr = o
				End If
			End If
		End Sub

		''' <summary>
		''' Returns the current field values under the loader keys. Null nullable fields box to
		''' Nothing rather than DBNull, and passing the result back to _FromDictionary restores the
		''' same values.
		''' </summary>
		Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
			Dim _d As New Dictionary(Of String, Object)(10)
			_d("eftbatchno") = _eftbatchno
			_d("description") = _description
			_d("action_date") = _action_date
			_d("reference_customer") = _reference_customer
			_d("bank_glaccountno") = _bank_glaccountno
			_d("is_completed") = _is_completed
			_d("is_processed") = _is_processed
			_d("auditno") = _auditno
			_d("customerjournalno") = _customerjournalno
			_d("bankaccdescr") = _bankaccdescr
			Return _d
		End Function

		''' <summary>
		''' Reads the row the reader is already positioned on, since no Read call happens here.
		''' colidx maps each key to a column ordinal, and a key absent from colidx leaves its field
		''' unchanged.
		''' </summary>
		Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
			Dim i As Integer = 0
			If colidx.TryGetValue("eftbatchno", i) Then
				If reader.IsDBNull(i) Then
					_eftbatchno = Nothing
				Else
					' The typed getters expect the column's provider type to fit: GetInt32 for the
					' number fields, and GetString, GetDateTime or GetBoolean for the rest. A
					' mismatched column type can throw.
					_eftbatchno = reader.GetInt32(i)
				End If
			End If
			If colidx.TryGetValue("description", i) Then
				If reader.IsDBNull(i) Then
					_description = Nothing
				Else
					_description = reader.GetString(i)
				End If
			End If
			If colidx.TryGetValue("action_date", i) Then
				If reader.IsDBNull(i) Then
					_action_date = Nothing
				Else
					_action_date = reader.GetDateTime(i)
				End If
			End If
			If colidx.TryGetValue("reference_customer", i) Then
				If reader.IsDBNull(i) Then
					_reference_customer = Nothing
				Else
					_reference_customer = reader.GetString(i)
				End If
			End If
			If colidx.TryGetValue("bank_glaccountno", i) Then
				If reader.IsDBNull(i) Then
					_bank_glaccountno = Nothing
				Else
					_bank_glaccountno = reader.GetInt32(i)
				End If
			End If
			If colidx.TryGetValue("is_completed", i) Then
				If reader.IsDBNull(i) Then
					' As in _FromDictionary, a null flag column becomes False.
					_is_completed = Nothing
				Else
					_is_completed = reader.GetBoolean(i)
				End If
			End If
			If colidx.TryGetValue("is_processed", i) Then
				If reader.IsDBNull(i) Then
					_is_processed = Nothing
				Else
					_is_processed = reader.GetBoolean(i)
				End If
			End If
			If colidx.TryGetValue("auditno", i) Then
				If reader.IsDBNull(i) Then
					_auditno = Nothing
				Else
					_auditno = reader.GetInt32(i)
				End If
			End If
			If colidx.TryGetValue("customerjournalno", i) Then
				If reader.IsDBNull(i) Then
					_customerjournalno = Nothing
				Else
					_customerjournalno = reader.GetInt32(i)
				End If
			End If
			If colidx.TryGetValue("bankaccdescr", i) Then
				If reader.IsDBNull(i) Then
					_bankaccdescr = Nothing
				Else
					_bankaccdescr = reader.GetString(i)
				End If
			End If
		End Sub

		<IgnoreDataMember()> Public Overrides ReadOnly Property __SQL_Select_All As String
			Get
				' The LEFT JOIN keeps batches that have no matching GLACCOUNT row, and returns
				' them with a null BankAccDescr.
				Return <sql><![CDATA[SELECT
  GL_EFT_BATCH.EFTBATCHNO,
  GL_EFT_BATCH.DESCRIPTION,
  GL_EFT_BATCH.ACTION_DATE,
  GL_EFT_BATCH.REFERENCE_CUSTOMER,
  GL_EFT_BATCH.BANK_GLACCOUNTNO,
  GL_EFT_BATCH.IS_COMPLETED,
  GL_EFT_BATCH.IS_PROCESSED,
  GL_EFT_BATCH.AUDITNO,
  GL_EFT_BATCH.CUSTOMERJOURNALNO,
  GLACCOUNT.C_PATH AS BankAccDescr
FROM
  GL_EFT_BATCH
  LEFT JOIN GLACCOUNT ON GL_EFT_BATCH.BANK_GLACCOUNTNO = GLACCOUNT.ACCOUNTNO]]></sql>.Value
			End Get
		End Property

		<IgnoreDataMember()> Public Overrides ReadOnly Property __SQL_Count_All As String
			Get
				' Wraps the same select as a subquery, so the count equals the number of rows
				' __SQL_Select_All returns, including batches without an account.
				Return <sql><![CDATA[SELECT count(*) FROM (SELECT
  GL_EFT_BATCH.EFTBATCHNO,
  GL_EFT_BATCH.DESCRIPTION,
  GL_EFT_BATCH.ACTION_DATE,
  GL_EFT_BATCH.REFERENCE_CUSTOMER,
  GL_EFT_BATCH.BANK_GLACCOUNTNO,
  GL_EFT_BATCH.IS_COMPLETED,
  GL_EFT_BATCH.IS_PROCESSED,
  GL_EFT_BATCH.AUDITNO,
  GL_EFT_BATCH.CUSTOMERJOURNALNO,
  GLACCOUNT.C_PATH AS BankAccDescr
FROM
  GL_EFT_BATCH
  LEFT JOIN GLACCOUNT ON GL_EFT_BATCH.BANK_GLACCOUNTNO = GLACCOUNT.ACCOUNTNO)]]></sql>.Value
			End Get
		End Property

	End Class


End Namespace
