' Maps each row of a return-to-supplier select onto an object that raises change notifications,
' and provides a query class that loads every such row. stock_rts_lookup_qry.All builds a query
' over the given context, runs it and returns the query's bound list of stock_rts_lookup rows. A
' row is filled either from a data reader, through a map from column name to index, or from a
' name/value dictionary. Both loaders write the backing fields directly, while the public setters
' notify only when a value really differs. _ToDictionary emits the same seventeen keys that the
' loaders read, so a row can be copied out and loaded back in.
Namespace Queries

Public Class stock_rts_lookup_qry
Inherits MelreDorQuery(Of stock_rts_lookup)

Public Sub New(ByVal ddx As MelreDorContext)
	MyBase.New(ddx)
	' This is set after MyBase.New, so the base constructor cannot overwrite it, and every
	' instance, including the one All creates, has _readonly_fast_mode True.
	Me._readonly_fast_mode = True
End Sub

' Small cache fetch
Public Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of stock_rts_lookup)
	' A new query is built and run on each call, so two calls run twice and return separate lists;
	' nothing here keeps a result between calls.
	Dim q = New stock_rts_lookup_qry(ddx)
	q.Run()
	Return q.List
End Function

End Class

''' <summary>
''' One row of the select in __SQL_Select_All, with one property per selected column under its
''' lower-case name; the SQL, _Fields, both loaders and _ToDictionary must all list the same
''' seventeen columns.
''' </summary>
Public Class stock_rts_lookup
	Inherits DDBaseGeneric(Of stock_rts_lookup)
	Public Sub New()
	End Sub

	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public ReadOnly Property __qhash As String
		Get
			' A fixed literal returned as is; it is not computed from the SQL text, so editing the
			' SQL leaves it unchanged.
			Return "788cc34f97ad075020e84a9a7023462e3df41e86"
		End Get
	End Property

	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public ReadOnly Overrides Property __table As String
		Get
			' No single backing table is named, since the row is assembled from a join of three
			' tables.
			Return Nothing
		End Get
	End Property

	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public Overrides Property __primarykey As Object
		Get
			' The row reports no key: reads give Nothing and the setter discards what it is given,
			' so assigning a key and reading it back yields Nothing.
			Return Nothing
		End Get
		Set
			return
		End Set
	End Property

	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public ReadOnly Overrides Property __pkcolname As String
		Get
			Return ""
		End Get
	End Property
	Private _nametrading As String
	<System.Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property nametrading() As String
		Get
			Return Me._nametrading
		End Get
		Set(ByVal value As String)
			' Change is judged by ordinal, case-sensitive String.Equals: "abc" over "ABC"
			' notifies, the same text again does not, Nothing over Nothing is no change, and
			' Nothing over any string is a change.
			Dim changed As Boolean = false
			If value Is Nothing Then
				If _nametrading IsNot Nothing Then changed = true
			Else
				If Not value.Equals(_nametrading) Then changed = True
			End If
			If changed Then
				_nametrading = value
				' The field is written before the notification, so handlers that read the property
				' already see the new value.
				PropertyHasChanged("nametrading")
			End If
		End Set
	End Property
	''' <summary>
	''' NULL stays distinguishable here as an empty Integer?, unlike the Boolean and Decimal columns
	''' below.
	''' </summary>
	Private _rtsno As System.Nullable(Of Integer)
	<System.Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property rtsno() As System.Nullable(Of Integer)
		Get
			Return Me._rtsno
		End Get
		Set(ByVal value As System.Nullable(Of Integer))
			Dim changed As Boolean = false
			If Not value.HasValue Then
				If _rtsno.HasValue Then changed = true
			Else
				' With a value present, Nullable.Equals compares contents: 7 over 7 raises
				' nothing, while 7 over 8 or over an empty value notifies.
				If Not value.Equals(_rtsno) Then changed = True
			End If
			If changed Then
				_rtsno = value
				PropertyHasChanged("rtsno")
			End If
		End Set
	End Property
	Private _grvno As System.Nullable(Of Integer)
	<System.Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property grvno() As System.Nullable(Of Integer)
		Get
			Return Me._grvno
		End Get
		Set(ByVal value As System.Nullable(Of Integer))
			Dim changed As Boolean = false
			If Not value.HasValue Then
				If _grvno.HasValue Then changed = true
			Else
				If Not value.Equals(_grvno) Then changed = True
			End If
			If changed Then
				_grvno = value
				PropertyHasChanged("grvno")
			End If
		End Set
	End Property
	Private _jobno As System.Nullable(Of Integer)
	<System.Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property jobno() As System.Nullable(Of Integer)
		Get
			Return Me._jobno
		End Get
		Set(ByVal value As System.Nullable(Of Integer))
			Dim changed As Boolean = false
			If Not value.HasValue Then
				If _jobno.HasValue Then changed = true
			Else
				If Not value.Equals(_jobno) Then changed = True
			End If
			If changed Then
				_jobno = value
				PropertyHasChanged("jobno")
			End If
		End Set
	End Property
	Private _datum As System.Nullable(Of DateTime)
	<System.Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property datum() As System.Nullable(Of DateTime)
		Get
			Return Me._datum
		End Get
		Set(ByVal value As System.Nullable(Of DateTime))
			Dim changed As Boolean = false
			If Not value.HasValue Then
				If _datum.HasValue Then changed = true
			Else
				' DateTime equality compares ticks only, so the same instant with a different Kind
				' counts as unchanged and raises nothing.
				If Not value.Equals(_datum) Then changed = True
			End If
			If changed Then
				_datum = value
				PropertyHasChanged("datum")
			End If
		End Set
	End Property
	Private _description As String
	<System.Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property description() As String
		Get
			Return Me._description
		End Get
		Set(ByVal value As String)
			Dim changed As Boolean = false
			If value Is Nothing Then
				If _description IsNot Nothing Then changed = true
			Else
				If Not value.Equals(_description) Then changed = True
			End If
			If changed Then
				_description = value
				PropertyHasChanged("description")
			End If
		End Set
	End Property
	''' <summary>
	''' Non-nullable, so both loaders turn a NULL column into False, and after loading a NULL cannot
	''' be told apart from a stored False.
	''' </summary>
	Private _sent As Boolean
	<System.Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property sent() As Boolean
		Get
			Return Me._sent
		End Get
		Set(ByVal value As Boolean)
			Dim changed As Boolean = false
			If _sent <> value Then
				changed = True
			End If
			If changed Then
				_sent = value
				PropertyHasChanged("sent")
			End If
		End Set
	End Property
	Private _returned As Boolean
	<System.Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property returned() As Boolean
		Get
			Return Me._returned
		End Get
		Set(ByVal value As Boolean)
			Dim changed As Boolean = false
			If _returned <> value Then
				changed = True
			End If
			If changed Then
				_returned = value
				PropertyHasChanged("returned")
			End If
		End Set
	End Property
	''' <summary>
	''' Filled from DBMASTER.NAME through its alias; it is Nothing when the row's customer number
	''' matches no master record.
	''' </summary>
	Private _db_customer_name As String
	<System.Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property db_customer_name() As String
		Get
			Return Me._db_customer_name
		End Get
		Set(ByVal value As String)
			Dim changed As Boolean = false
			If value Is Nothing Then
				If _db_customer_name IsNot Nothing Then changed = true
			Else
				If Not value.Equals(_db_customer_name) Then changed = True
			End If
			If changed Then
				_db_customer_name = value
				PropertyHasChanged("db_customer_name")
			End If
		End Set
	End Property
	''' <summary>
	''' The return row's own customer name column, kept apart from the joined master name above.
	''' </summary>
	Private _customer_name As String
	<System.Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property customer_name() As String
		Get
			Return Me._customer_name
		End Get
		Set(ByVal value As String)
			Dim changed As Boolean = false
			If value Is Nothing Then
				If _customer_name IsNot Nothing Then changed = true
			Else
				If Not value.Equals(_customer_name) Then changed = True
			End If
			If changed Then
				_customer_name = value
				PropertyHasChanged("customer_name")
			End If
		End Set
	End Property
	Private _is_letter_alone As Boolean
	<System.Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property is_letter_alone() As Boolean
		Get
			Return Me._is_letter_alone
		End Get
		Set(ByVal value As Boolean)
			Dim changed As Boolean = false
			If _is_letter_alone <> value Then
				changed = True
			End If
			If changed Then
				_is_letter_alone = value
				PropertyHasChanged("is_letter_alone")
			End If
		End Set
	End Property
	Private _is_pending As Boolean
	<System.Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property is_pending() As Boolean
		Get
			Return Me._is_pending
		End Get
		Set(ByVal value As Boolean)
			Dim changed As Boolean = false
			If _is_pending <> value Then
				changed = True
			End If
			If changed Then
				_is_pending = value
				PropertyHasChanged("is_pending")
			End If
		End Set
	End Property
	Private _supplier_docno As String
	<System.Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property supplier_docno() As String
		Get
			Return Me._supplier_docno
		End Get
		Set(ByVal value As String)
			Dim changed As Boolean = false
			If value Is Nothing Then
				If _supplier_docno IsNot Nothing Then changed = true
			Else
				If Not value.Equals(_supplier_docno) Then changed = True
			End If
			If changed Then
				_supplier_docno = value
				PropertyHasChanged("supplier_docno")
			End If
		End Set
	End Property
	Private _custom_bool_1 As Boolean
	<System.Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property custom_bool_1() As Boolean
		Get
			Return Me._custom_bool_1
		End Get
		Set(ByVal value As Boolean)
			Dim changed As Boolean = false
			If _custom_bool_1 <> value Then
				changed = True
			End If
			If changed Then
				_custom_bool_1 = value
				PropertyHasChanged("custom_bool_1")
			End If
		End Set
	End Property
	Private _custom_bool_2 As Boolean
	<System.Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property custom_bool_2() As Boolean
		Get
			Return Me._custom_bool_2
		End Get
		Set(ByVal value As Boolean)
			Dim changed As Boolean = false
			If _custom_bool_2 <> value Then
				changed = True
			End If
			If changed Then
				_custom_bool_2 = value
				PropertyHasChanged("custom_bool_2")
			End If
		End Set
	End Property
	''' <summary>
	''' Non-nullable Decimal: a NULL total loads as 0 and looks the same as a real zero.
	''' </summary>
	Private _total_exc As Decimal
	<System.Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property total_exc() As Decimal
		Get
			Return Me._total_exc
		End Get
		Set(ByVal value As Decimal)
			Dim changed As Boolean = false
			' Decimal comparison ignores scale, so setting 1.00 over 1.0 counts as unchanged and
			' raises nothing.
			If _total_exc <> value Then
				changed = True
			End If
			If changed Then
				_total_exc = value
				PropertyHasChanged("total_exc")
			End If
		End Set
	End Property
	Private _total_inc As Decimal
	<System.Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property total_inc() As Decimal
		Get
			Return Me._total_inc
		End Get
		Set(ByVal value As Decimal)
			Dim changed As Boolean = false
			If _total_inc <> value Then
				changed = True
			End If
			If changed Then
				_total_inc = value
				PropertyHasChanged("total_inc")
			End If
		End Set
	End Property
	''' <summary>
	''' Name-to-type map of the seventeen columns, using the same keys as the loaders and
	''' _ToDictionary; a capacity of 17 matches the entry count, so filling it needs no resize.
	''' </summary>
	Private  Shared Function _Fields() As Dictionary(Of String, Type)
		Dim dict as New Dictionary(Of String, Type)(17)
		dict("nametrading") = GetType(String)
		dict("rtsno") = GetType(System.Nullable(Of Integer))
		dict("grvno") = GetType(System.Nullable(Of Integer))
		dict("jobno") = GetType(System.Nullable(Of Integer))
		dict("datum") = GetType(System.Nullable(Of DateTime))
		dict("description") = GetType(String)
		dict("sent") = GetType(Boolean)
		dict("returned") = GetType(Boolean)
		dict("db_customer_name") = GetType(String)
		dict("customer_name") = GetType(String)
		dict("is_letter_alone") = GetType(Boolean)
		dict("is_pending") = GetType(Boolean)
		dict("supplier_docno") = GetType(String)
		dict("custom_bool_1") = GetType(Boolean)
		dict("custom_bool_2") = GetType(Boolean)
		dict("total_exc") = GetType(Decimal)
		dict("total_inc") = GetType(Decimal)
		Return dict
	End Function

	''' <summary>
	''' Fills the backing fields straight from a name/value map without PropertyHasChanged, so
	''' loading raises no notifications. An absent key leaves its field as it was. DBNull or Nothing
	''' clears the field: strings and nullables become Nothing, Booleans False, and Decimals 0,
	''' because Nothing assigned to a Decimal is its default.
	''' </summary>
	Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
		Dim value As Object = Nothing
		If dict.TryGetValue("nametrading", value) Then
			If value Is DBNull.Value Then
				_nametrading = Nothing
			Else
				_nametrading = CStr(value)
			End If
		End If
		If dict.TryGetValue("rtsno", value) Then
			If value Is DBNull.Value Then
				_rtsno = Nothing
			Else
				' DirectCast only unboxes, so a boxed Integer or Integer? works, but a boxed Long
				' or a numeric string throws InvalidCastException, unlike the converting CStr,
				' CBool and CDec used for other columns.
				_rtsno = DirectCast(value, System.Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("grvno", value) Then
			If value Is DBNull.Value Then
				_grvno = Nothing
			Else
				_grvno = DirectCast(value, System.Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("jobno", value) Then
			If value Is DBNull.Value Then
				_jobno = Nothing
			Else
				_jobno = DirectCast(value, System.Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("datum", value) Then
			If value Is DBNull.Value Then
				_datum = Nothing
			Else
				_datum = DirectCast(value, System.Nullable(Of DateTime))
			End If
		End If
		If dict.TryGetValue("description", value) Then
			If value Is DBNull.Value Then
				_description = Nothing
			Else
				_description = CStr(value)
			End If
		End If
		If dict.TryGetValue("sent", value) Then
			If value Is DBNull.Value Then
				_sent = False
			Else
				' CBool converts rather than casts: 1 or the string "True" give True, 0 gives
				' False, and a string that is neither a Boolean word nor a number throws.
				_sent = CBool(value)
			End If
		End If
		If dict.TryGetValue("returned", value) Then
			If value Is DBNull.Value Then
				_returned = False
			Else
				_returned = CBool(value)
			End If
		End If
		If dict.TryGetValue("db_customer_name", value) Then
			If value Is DBNull.Value Then
				_db_customer_name = Nothing
			Else
				_db_customer_name = CStr(value)
			End If
		End If
		If dict.TryGetValue("customer_name", value) Then
			If value Is DBNull.Value Then
				_customer_name = Nothing
			Else
				_customer_name = CStr(value)
			End If
		End If
		If dict.TryGetValue("is_letter_alone", value) Then
			If value Is DBNull.Value Then
				_is_letter_alone = False
			Else
				_is_letter_alone = CBool(value)
			End If
		End If
		If dict.TryGetValue("is_pending", value) Then
			If value Is DBNull.Value Then
				_is_pending = False
			Else
				_is_pending = CBool(value)
			End If
		End If
		If dict.TryGetValue("supplier_docno", value) Then
			If value Is DBNull.Value Then
				_supplier_docno = Nothing
			Else
				_supplier_docno = CStr(value)
			End If
		End If
		If dict.TryGetValue("custom_bool_1", value) Then
			If value Is DBNull.Value Then
				_custom_bool_1 = False
			Else
				_custom_bool_1 = CBool(value)
			End If
		End If
		If dict.TryGetValue("custom_bool_2", value) Then
			If value Is DBNull.Value Then
				_custom_bool_2 = False
			Else
				_custom_bool_2 = CBool(value)
			End If
		End If
		If dict.TryGetValue("total_exc", value) Then
			If value Is DBNull.Value Then
				' Assigning Nothing to a Decimal stores 0, so a NULL total reads back as 0.
				_total_exc = Nothing
			Else
				_total_exc = CDec(value)
			End If
		End If
		If dict.TryGetValue("total_inc", value) Then
			If value Is DBNull.Value Then
				_total_inc = Nothing
			Else
				_total_inc = CDec(value)
			End If
		End If
	End Sub

	''' <summary>
	''' Snapshot of all seventeen fields under the loader keys. Empty nullables and Nothing strings
	''' go in as Nothing rather than DBNull, and _FromDictionary treats Nothing the same as DBNull,
	''' so passing this result back restores the same values.
	''' </summary>
	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		Dim dict As New Dictionary(Of String, Object)(17)
		dict("nametrading") = _nametrading
		dict("rtsno") = _rtsno
		dict("grvno") = _grvno
		dict("jobno") = _jobno
		dict("datum") = _datum
		dict("description") = _description
		dict("sent") = _sent
		dict("returned") = _returned
		dict("db_customer_name") = _db_customer_name
		dict("customer_name") = _customer_name
		dict("is_letter_alone") = _is_letter_alone
		dict("is_pending") = _is_pending
		dict("supplier_docno") = _supplier_docno
		dict("custom_bool_1") = _custom_bool_1
		dict("custom_bool_2") = _custom_bool_2
		dict("total_exc") = _total_exc
		dict("total_inc") = _total_inc
		Return dict
	End Function
	''' <summary>
	''' colidx maps a column name to its reader ordinal, and columns it lacks are skipped, keeping
	''' their previous field values. Each present column is tested with IsDBNull before its typed
	''' getter is called, because typed getters cannot return NULL. As in _FromDictionary, fields
	''' are set directly and no notification is raised.
	''' </summary>
	Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
		Dim idx As Integer = 0
		If colidx.TryGetValue("nametrading", idx) Then
			If reader.IsDBNull(idx) Then
				_nametrading = Nothing
			Else
				_nametrading = reader.GetString(idx)
			End If
		End If		
		If colidx.TryGetValue("rtsno", idx) Then
			If reader.IsDBNull(idx) Then
				_rtsno = Nothing
			Else
				' GetInt32 reads without converting, so the column must arrive as a 32-bit
				' integer; the Integer then widens implicitly to Integer?.
				_rtsno = reader.GetInt32(idx)
			End If
		End If		
		If colidx.TryGetValue("grvno", idx) Then
			If reader.IsDBNull(idx) Then
				_grvno = Nothing
			Else
				_grvno = reader.GetInt32(idx)
			End If
		End If		
		If colidx.TryGetValue("jobno", idx) Then
			If reader.IsDBNull(idx) Then
				_jobno = Nothing
			Else
				_jobno = reader.GetInt32(idx)
			End If
		End If		
		If colidx.TryGetValue("datum", idx) Then
			If reader.IsDBNull(idx) Then
				_datum = Nothing
			Else
				_datum = reader.GetDateTime(idx)
			End If
		End If		
		If colidx.TryGetValue("description", idx) Then
			If reader.IsDBNull(idx) Then
				_description = Nothing
			Else
				_description = reader.GetString(idx)
			End If
		End If		
		If colidx.TryGetValue("sent", idx) Then
			If reader.IsDBNull(idx) Then
				_sent = False
			Else
				_sent = reader.GetBoolean(idx)
			End If
		End If		
		If colidx.TryGetValue("returned", idx) Then
			If reader.IsDBNull(idx) Then
				_returned = False
			Else
				_returned = reader.GetBoolean(idx)
			End If
		End If		
		If colidx.TryGetValue("db_customer_name", idx) Then
			If reader.IsDBNull(idx) Then
				_db_customer_name = Nothing
			Else
				_db_customer_name = reader.GetString(idx)
			End If
		End If		
		If colidx.TryGetValue("customer_name", idx) Then
			If reader.IsDBNull(idx) Then
				_customer_name = Nothing
			Else
				_customer_name = reader.GetString(idx)
			End If
		End If		
		If colidx.TryGetValue("is_letter_alone", idx) Then
			If reader.IsDBNull(idx) Then
				_is_letter_alone = False
			Else
				_is_letter_alone = reader.GetBoolean(idx)
			End If
		End If		
		If colidx.TryGetValue("is_pending", idx) Then
			If reader.IsDBNull(idx) Then
				_is_pending = False
			Else
				_is_pending = reader.GetBoolean(idx)
			End If
		End If		
		If colidx.TryGetValue("supplier_docno", idx) Then
			If reader.IsDBNull(idx) Then
				_supplier_docno = Nothing
			Else
				_supplier_docno = reader.GetString(idx)
			End If
		End If		
		If colidx.TryGetValue("custom_bool_1", idx) Then
			If reader.IsDBNull(idx) Then
				_custom_bool_1 = False
			Else
				_custom_bool_1 = reader.GetBoolean(idx)
			End If
		End If		
		If colidx.TryGetValue("custom_bool_2", idx) Then
			If reader.IsDBNull(idx) Then
				_custom_bool_2 = False
			Else
				_custom_bool_2 = reader.GetBoolean(idx)
			End If
		End If		
		If colidx.TryGetValue("total_exc", idx) Then
			If reader.IsDBNull(idx) Then
				_total_exc = Nothing
			Else
				' NULL becomes 0 here too, matching _FromDictionary.
				_total_exc = reader.GetDecimal(idx)
			End If
		End If		
		If colidx.TryGetValue("total_inc", idx) Then
			If reader.IsDBNull(idx) Then
				_total_inc = Nothing
			Else
				_total_inc = reader.GetDecimal(idx)
			End If
		End If		
	End Sub

	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public ReadOnly Overrides Property __SQL_Select_All As String
		Get
			' The SQL sits in the CDATA section of an XML literal, so it can span lines and
			' contain < or & without escaping, and .Value returns the bare text without the
			' markers. The LEFT JOINs keep every return row even when its customer or supplier
			' number has no master record; in that case nametrading and db_customer_name come back
			' NULL and load as Nothing. DBMASTER.NAME is aliased so it does not clash with the
			' return's own CUSTOMER_NAME column.
			Dim xml As XElement = <sql><![CDATA[SELECT
  CRMASTER.NAMETRADING,
  ST_RETURN_TO_SUPPLIER.RTSNO,
  ST_RETURN_TO_SUPPLIER.GRVNO,
  ST_RETURN_TO_SUPPLIER.JOBNO,
  ST_RETURN_TO_SUPPLIER.DATUM,
  ST_RETURN_TO_SUPPLIER.DESCRIPTION,
  ST_RETURN_TO_SUPPLIER.SENT,
  ST_RETURN_TO_SUPPLIER.RETURNED,
  DBMASTER.NAME AS db_customer_name,
  ST_RETURN_TO_SUPPLIER.CUSTOMER_NAME,
  ST_RETURN_TO_SUPPLIER.IS_LETTER_ALONE,
  ST_RETURN_TO_SUPPLIER.is_pending,
  ST_RETURN_TO_SUPPLIER.SUPPLIER_DOCNO,
  ST_RETURN_TO_SUPPLIER.CUSTOM_BOOL_1,
  ST_RETURN_TO_SUPPLIER.CUSTOM_BOOL_2,
  ST_RETURN_TO_SUPPLIER.TOTAL_EXC,
  ST_RETURN_TO_SUPPLIER.TOTAL_INC
FROM
  ST_RETURN_TO_SUPPLIER
  LEFT JOIN DBMASTER ON ST_RETURN_TO_SUPPLIER.CUSTNO = DBMASTER.CUSTNO
  LEFT JOIN CRMASTER ON ST_RETURN_TO_SUPPLIER.SUPPLIERNO = CRMASTER.CREDITORNO]]></sql>
			Return xml.Value
		End Get
	End Property

	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public ReadOnly Overrides Property __SQL_Count_All As String
		Get
			' Counts the rows of the select above by wrapping the same text as a subquery,
			' including any rows multiplied by the joins; both copies must be edited together, or
			' the count will disagree with the loaded list.
			Dim xml As XElement = <sql><![CDATA[SELECT count(*) FROM (SELECT
  CRMASTER.NAMETRADING,
  ST_RETURN_TO_SUPPLIER.RTSNO,
  ST_RETURN_TO_SUPPLIER.GRVNO,
  ST_RETURN_TO_SUPPLIER.JOBNO,
  ST_RETURN_TO_SUPPLIER.DATUM,
  ST_RETURN_TO_SUPPLIER.DESCRIPTION,
  ST_RETURN_TO_SUPPLIER.SENT,
  ST_RETURN_TO_SUPPLIER.RETURNED,
  DBMASTER.NAME AS db_customer_name,
  ST_RETURN_TO_SUPPLIER.CUSTOMER_NAME,
  ST_RETURN_TO_SUPPLIER.IS_LETTER_ALONE,
  ST_RETURN_TO_SUPPLIER.is_pending,
  ST_RETURN_TO_SUPPLIER.SUPPLIER_DOCNO,
  ST_RETURN_TO_SUPPLIER.CUSTOM_BOOL_1,
  ST_RETURN_TO_SUPPLIER.CUSTOM_BOOL_2,
  ST_RETURN_TO_SUPPLIER.TOTAL_EXC,
  ST_RETURN_TO_SUPPLIER.TOTAL_INC
FROM
  ST_RETURN_TO_SUPPLIER
  LEFT JOIN DBMASTER ON ST_RETURN_TO_SUPPLIER.CUSTNO = DBMASTER.CUSTNO
  LEFT JOIN CRMASTER ON ST_RETURN_TO_SUPPLIER.SUPPLIERNO = CRMASTER.CREDITORNO)]]></sql>
			Return xml.Value
		End Get
	End Property
End Class


End Namespace
