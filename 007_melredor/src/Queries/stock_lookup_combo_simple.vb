' Holds one row of a read-only stock lookup. Each row joins a stock item to its group's display
' text and, where one exists, its primary supplier's trading name. Rows are filled from a
' dictionary or from a data reader, and both paths write the backing fields directly. The public
' setters compare the old and new values and call PropertyHasChanged only when the value really
' changes. The class carries its own select and count SQL, and its table and key members return
' empty values, so a row does not map back to a single table.
Namespace Queries
	'''Generated DDBase for SQLView
	Public Class stock_lookup_combo_simple
		Inherits DDBaseGeneric(Of stock_lookup_combo_simple)

		''' <summary>
		''' A fixed string constant, returned unchanged on every call. Like every other
		''' double-underscore member here, it is left out of data-contract serialization.
		''' </summary>
		<System.Runtime.Serialization.IgnoreDataMember> Public ReadOnly Property __qhash As String
			Get
				Return "129f0a97fe3a06e6a3f83c47ca7591bd55d579e5"
			End Get
		End Property

		'''View/CTE has no underlying table column(s) - editing disabled
		<System.Runtime.Serialization.IgnoreDataMember> Public Overrides ReadOnly Property __table As String
			Get
				Return Nothing
			End Get
		End Property

		'''View/CTE has no underlying table column(s) - editing disabled
		<System.Runtime.Serialization.IgnoreDataMember> Public Overrides Property __primarykey As Object
			Get
				' The getter returns Nothing unconditionally and the empty setter discards
				' whatever is assigned, so writing a key has no effect.
				Return Nothing
			End Get
			Set(value As Object)
			End Set
		End Property

		'''View/CTE has no underlying table column(s) - editing disabled
		<System.Runtime.Serialization.IgnoreDataMember> Public Overrides ReadOnly Property __pkcolname As String
			Get
				' Returns an empty string rather than Nothing, unlike __table and __primarykey.
				Return ""
			End Get
		End Property


		''' <summary>
		''' Backing field for stockno. HasValue is False when the column was null or has not been
		''' loaded.
		''' </summary>
		Dim _stockno As System.Nullable(Of Integer)
		<System.Runtime.Serialization.DataMember> Public Overridable Property stockno() As System.Nullable(Of Integer)
			Get
				Return Me._stockno
			End Get
			Set(value As System.Nullable(Of Integer))
				' A change is recorded only when null-ness differs or, if the new value has one,
				' when Equals fails. With the field at 5, assigning 5 does nothing, while
				' assigning Nothing or 6 stores the value and raises the notification.
				Dim haschanged As Boolean = False
				If Not(value.HasValue) Then
					If(Me._stockno.HasValue) Then haschanged = True
				Else
					If Not(value.Equals(Me._stockno)) Then haschanged = True
				End If

				If haschanged Then
					Me._stockno = value
					' The field is updated before the notification, so handlers that read stockno
					' see the new value.
					PropertyHasChanged("stockno")
				End If
			End Set
		End Property

		Dim _description1 As String
		<System.Runtime.Serialization.DataMember> Public Overridable Property description1() As String
			Get
				Return Me._description1
			End Get
			Set(value As String)
				Dim haschanged As Boolean = False
				If (value Is Nothing) Then
					If Not(Me._description1 Is Nothing) Then haschanged = True
				Else
					' String.Equals compares ordinally, so a case-only difference such as "ab" to
					' "AB" counts as a change. An identical string leaves the field alone and
					' raises no notification.
					If Not(value.Equals(Me._description1)) Then haschanged = True
				End If

				If haschanged Then
					Me._description1 = value
					PropertyHasChanged("description1")
				End If
			End Set
		End Property

		Dim _stcode As String
		<System.Runtime.Serialization.DataMember> Public Overridable Property stcode() As String
			Get
				Return Me._stcode
			End Get
			Set(value As String)
				Dim haschanged As Boolean = False
				If (value Is Nothing) Then
					If Not(Me._stcode Is Nothing) Then haschanged = True
				Else
					If Not(value.Equals(Me._stcode)) Then haschanged = True
				End If

				If haschanged Then
					Me._stcode = value
					PropertyHasChanged("stcode")
				End If
			End Set
		End Property

		Dim _serialno As Boolean
		<System.Runtime.Serialization.DataMember> Public Overridable Property serialno() As Boolean
			Get
				Return Me._serialno
			End Get
			Set(value As Boolean)
				Dim haschanged As Boolean = False
				' Booleans have no null state, so a plain inequality decides whether to store and
				' notify.
				If Not(Me._serialno = value) Then haschanged = True

				If haschanged Then
					Me._serialno = value
					PropertyHasChanged("serialno")
				End If
			End Set
		End Property

		Dim _stockgroupdescr As String
		<System.Runtime.Serialization.DataMember> Public Overridable Property stockgroupdescr() As String
			Get
				Return Me._stockgroupdescr
			End Get
			Set(value As String)
				Dim haschanged As Boolean = False
				If (value Is Nothing) Then
					If Not(Me._stockgroupdescr Is Nothing) Then haschanged = True
				Else
					If Not(value.Equals(Me._stockgroupdescr)) Then haschanged = True
				End If

				If haschanged Then
					Me._stockgroupdescr = value
					PropertyHasChanged("stockgroupdescr")
				End If
			End Set
		End Property

		Dim _isactive As Boolean
		<System.Runtime.Serialization.DataMember> Public Overridable Property isactive() As Boolean
			Get
				Return Me._isactive
			End Get
			Set(value As Boolean)
				Dim haschanged As Boolean = False
				If Not(Me._isactive = value) Then haschanged = True

				If haschanged Then
					Me._isactive = value
					PropertyHasChanged("isactive")
				End If
			End Set
		End Property

		Dim _serviceitem As Boolean
		<System.Runtime.Serialization.DataMember> Public Overridable Property serviceitem() As Boolean
			Get
				Return Me._serviceitem
			End Get
			Set(value As Boolean)
				Dim haschanged As Boolean = False
				If Not(Me._serviceitem = value) Then haschanged = True

				If haschanged Then
					Me._serviceitem = value
					PropertyHasChanged("serviceitem")
				End If
			End Set
		End Property

		Dim _supplierno As System.Nullable(Of Integer)
		<System.Runtime.Serialization.DataMember> Public Overridable Property supplierno() As System.Nullable(Of Integer)
			Get
				Return Me._supplierno
			End Get
			Set(value As System.Nullable(Of Integer))
				Dim haschanged As Boolean = False
				If Not(value.HasValue) Then
					If(Me._supplierno.HasValue) Then haschanged = True
				Else
					If Not(value.Equals(Me._supplierno)) Then haschanged = True
				End If

				If haschanged Then
					Me._supplierno = value
					PropertyHasChanged("supplierno")
				End If
			End Set
		End Property

		''' <summary>
		''' Comes from the left-joined creditor trading name. It is Nothing when no creditor matches
		''' the supplier number, and also when supplierno itself is null.
		''' </summary>
		Dim _primary_supplier As String
		<System.Runtime.Serialization.DataMember> Public Overridable Property primary_supplier() As String
			Get
				Return Me._primary_supplier
			End Get
			Set(value As String)
				Dim haschanged As Boolean = False
				If (value Is Nothing) Then
					If Not(Me._primary_supplier Is Nothing) Then haschanged = True
				Else
					If Not(value.Equals(Me._primary_supplier)) Then haschanged = True
				End If

				If haschanged Then
					Me._primary_supplier = value
					PropertyHasChanged("primary_supplier")
				End If
			End Set
		End Property


		''' <summary>
		''' Maps each of the nine column names to its CLR type. The initial capacity of 9 matches
		''' the entry count, and the keys are the same names the dictionary and reader loaders use.
		''' </summary>
		Private Shared Function _Fields() As System.Collections.Generic.Dictionary(Of String, System.Type)
			Dim dict As New System.Collections.Generic.Dictionary(Of String, System.Type)(9)
			dict("stockno") = GetType(System.Nullable(Of Integer))
			dict("description1") = GetType(String)
			dict("stcode") = GetType(String)
			dict("serialno") = GetType(Boolean)
			dict("stockgroupdescr") = GetType(String)
			dict("isactive") = GetType(Boolean)
			dict("serviceitem") = GetType(Boolean)
			dict("supplierno") = GetType(System.Nullable(Of Integer))
			dict("primary_supplier") = GetType(String)
			Return dict
		End Function

		''' <summary>
		''' Copies values from dict straight into the backing fields, bypassing the setters, so no
		''' PropertyHasChanged call is made. A key that is absent leaves its field as it was.
		''' </summary>
		Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
			Dim _tempval As Object = Nothing

			If dict.TryGetValue("stockno", _tempval) Then
				' DBNull marks a SQL null and clears the field. Any other value goes through
				' CType, which throws if it cannot convert to the field's type.
				If _tempval Is DBNull.Value Then
					_stockno = Nothing
				Else
					_stockno = CType(_tempval, System.Nullable(Of Integer))
				End If
			End If

			If dict.TryGetValue("description1", _tempval) Then
				If _tempval Is DBNull.Value Then
					_description1 = Nothing
				Else
					_description1 = CType(_tempval, String)
				End If
			End If

			If dict.TryGetValue("stcode", _tempval) Then
				If _tempval Is DBNull.Value Then
					_stcode = Nothing
				Else
					_stcode = CType(_tempval, String)
				End If
			End If

			If dict.TryGetValue("serialno", _tempval) Then
				If _tempval Is DBNull.Value Then
					' Assigning Nothing to a Boolean stores False, so a DBNull flag becomes False
					' rather than an empty value. The same applies to isactive and serviceitem.
					_serialno = Nothing
				Else
					_serialno = CType(_tempval, Boolean)
				End If
			End If

			If dict.TryGetValue("stockgroupdescr", _tempval) Then
				If _tempval Is DBNull.Value Then
					_stockgroupdescr = Nothing
				Else
					_stockgroupdescr = CType(_tempval, String)
				End If
			End If

			If dict.TryGetValue("isactive", _tempval) Then
				If _tempval Is DBNull.Value Then
					_isactive = Nothing
				Else
					_isactive = CType(_tempval, Boolean)
				End If
			End If

			If dict.TryGetValue("serviceitem", _tempval) Then
				If _tempval Is DBNull.Value Then
					_serviceitem = Nothing
				Else
					_serviceitem = CType(_tempval, Boolean)
				End If
			End If

			If dict.TryGetValue("supplierno", _tempval) Then
				If _tempval Is DBNull.Value Then
					_supplierno = Nothing
				Else
					_supplierno = CType(_tempval, System.Nullable(Of Integer))
				End If
			End If

			If dict.TryGetValue("primary_supplier", _tempval) Then
				If _tempval Is DBNull.Value Then
					_primary_supplier = Nothing
				Else
					_primary_supplier = CType(_tempval, String)
				End If
			End If

		End Sub

		''' <summary>
		''' Builds a new dictionary of the nine fields under the same keys that _FromDictionary
		''' reads. A nullable with no value boxes to Nothing rather than DBNull, and CType in
		''' _FromDictionary turns that Nothing back into no value.
		''' </summary>
		Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
			Dim dict As New System.Collections.Generic.Dictionary(Of String, Object)(9)
			dict("stockno") = Me._stockno
			dict("description1") = Me._description1
			dict("stcode") = Me._stcode
			dict("serialno") = Me._serialno
			dict("stockgroupdescr") = Me._stockgroupdescr
			dict("isactive") = Me._isactive
			dict("serviceitem") = Me._serviceitem
			dict("supplierno") = Me._supplierno
			dict("primary_supplier") = Me._primary_supplier
			Return dict
		End Function

		''' <summary>
		''' Reads the reader's current row, using colidx to look up each column's ordinal by name.
		''' Names missing from colidx are skipped and their fields keep their values. The typed
		''' getters expect 32-bit integer, string and boolean column types.
		''' </summary>
		Public Overrides Sub _FromSQLReader(Byval reader As System.Data.IDataReader, Byval colidx As System.Collections.Generic.Dictionary(Of String,Integer))
			Dim _tempidx_ As Integer = 0
			If colidx.TryGetValue("stockno", _tempidx_) Then
				' IsDBNull is checked first because the typed getters cannot return a null.
				If reader.IsDBNull(_tempidx_) Then
					_stockno = Nothing
				Else
					' GetInt32 returns a plain Integer, which widens implicitly into the nullable
					' field.
					_stockno = reader.GetInt32(_tempidx_)
				End If
			End If
			If colidx.TryGetValue("description1", _tempidx_) Then
				If reader.IsDBNull(_tempidx_) Then
					_description1 = Nothing
				Else
					_description1 = reader.GetString(_tempidx_)
				End If
			End If
			If colidx.TryGetValue("stcode", _tempidx_) Then
				If reader.IsDBNull(_tempidx_) Then
					_stcode = Nothing
				Else
					_stcode = reader.GetString(_tempidx_)
				End If
			End If
			If colidx.TryGetValue("serialno", _tempidx_) Then
				If reader.IsDBNull(_tempidx_) Then
					_serialno = Nothing
				Else
					_serialno = reader.GetBoolean(_tempidx_)
				End If
			End If
			If colidx.TryGetValue("stockgroupdescr", _tempidx_) Then
				If reader.IsDBNull(_tempidx_) Then
					_stockgroupdescr = Nothing
				Else
					_stockgroupdescr = reader.GetString(_tempidx_)
				End If
			End If
			If colidx.TryGetValue("isactive", _tempidx_) Then
				If reader.IsDBNull(_tempidx_) Then
					_isactive = Nothing
				Else
					_isactive = reader.GetBoolean(_tempidx_)
				End If
			End If
			If colidx.TryGetValue("serviceitem", _tempidx_) Then
				If reader.IsDBNull(_tempidx_) Then
					_serviceitem = Nothing
				Else
					_serviceitem = reader.GetBoolean(_tempidx_)
				End If
			End If
			If colidx.TryGetValue("supplierno", _tempidx_) Then
				If reader.IsDBNull(_tempidx_) Then
					_supplierno = Nothing
				Else
					_supplierno = reader.GetInt32(_tempidx_)
				End If
			End If
			If colidx.TryGetValue("primary_supplier", _tempidx_) Then
				If reader.IsDBNull(_tempidx_) Then
					_primary_supplier = Nothing
				Else
					_primary_supplier = reader.GetString(_tempidx_)
				End If
			End If
		End Sub

		''' <summary>
		''' The inner join to STGROUPS keeps only stock rows whose GROUPNO has a matching group. The
		''' left join to CRMASTER keeps rows with no matching creditor and leaves primary_supplier
		''' null. The two aliases produce the names stockgroupdescr and primary_supplier, which
		''' match the property names.
		''' </summary>
		<System.Runtime.Serialization.IgnoreDataMember> Public Overrides ReadOnly Property __SQL_Select_All As String
			Get
				' The CDATA section inside an XML literal lets the multi-line SQL be written
				' verbatim, and .Value returns it as plain text.
				Return <sql><![CDATA[SELECT
  STMASTER.STOCKNO,
  STMASTER.DESCRIPTION1,
  STMASTER.STCODE,
  STMASTER.SERIALNO,
  STGROUPS.DISPLAY_TEXT as stockgroupdescr,
  STMASTER.ISACTIVE,
  STMASTER.SERVICEITEM,
  STMASTER.SUPPLIERNO,
  CRMASTER.NAMETRADING as primary_supplier  
FROM
  STMASTER           
inner join STGROUPS on (stmaster.GROUPNO = STGROUPS.GROUPNO)  
left join CRMASTER on (STMASTER.SUPPLIERNO = CRMASTER.CREDITORNO)
]]></sql>.Value
			End Get
		End Property

		<System.Runtime.Serialization.IgnoreDataMember> Public Overrides ReadOnly Property __SQL_Count_All As String
			Get
				' Wraps the same select as a derived table and counts its rows, so the count
				' follows the same join filtering. This text has to be kept in step with
				' __SQL_Select_All by hand.
				Return <sql><![CDATA[SELECT count(*) FROM (SELECT
  STMASTER.STOCKNO,
  STMASTER.DESCRIPTION1,
  STMASTER.STCODE,
  STMASTER.SERIALNO,
  STGROUPS.DISPLAY_TEXT as stockgroupdescr,
  STMASTER.ISACTIVE,
  STMASTER.SERVICEITEM,
  STMASTER.SUPPLIERNO,
  CRMASTER.NAMETRADING as primary_supplier  
FROM
  STMASTER           
inner join STGROUPS on (stmaster.GROUPNO = STGROUPS.GROUPNO)  
left join CRMASTER on (STMASTER.SUPPLIERNO = CRMASTER.CREDITORNO)
)]]></sql>.Value
			End Get
		End Property

	End Class

End Namespace
