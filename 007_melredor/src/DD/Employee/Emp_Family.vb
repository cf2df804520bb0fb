' Holds one row of the EMP_FAMILY table as a DDbase entity with eleven columns, keyed by familyno.
' Each property setter first lets PropertyModify replace the incoming value, cuts strings to 60
' characters, and calls PropertyHasChanged only when the stored value ends up different. The bulk
' paths _FromDictionary and _FromSQLReader write the backing fields directly, so they skip both
' hooks. _ToDictionary writes the fields back out under the same column names that _Fields lists.
' A DBNull from either source becomes the field type's default: 0 for integers, and Nothing for
' the strings and the date.
Imports System
Imports System.Runtime.Serialization

Namespace DD.Employee

	''' <summary>
	''' DataContract serialization covers only the members marked DataMember; the table and key
	''' plumbing properties are excluded with IgnoreDataMember.
	''' </summary>
	<Serializable()> _
	<DataContract()> _
	Public Class Emp_Family

		Inherits DDbase

		''' <summary>
		''' Table 'EMP_FAMILY'
		''' </summary>

		<IgnoreDataMember()> _
		Public Overrides ReadOnly Property __table() As String
			Get
				Return "EMP_FAMILY"
			End Get
		End Property
		
		
		
		''' <summary>
		''' Gives generic key access. A read returns familyno, and a write goes through the familyno
		''' setter, so the Object value is converted to Int32 and PropertyModify and
		''' PropertyHasChanged run as for a normal assignment.
		''' </summary>
		<IgnoreDataMember()> _
		Public Overrides Property __primarykey() As Object
			Get
				Return familyno
			End Get
			Set(ByVal value As Object)
				familyno = value
			End Set
		End Property

		<IgnoreDataMember()> _
		Public Overrides ReadOnly Property __pkcolname() As String
			Get
				' Must match the key name "familyno" used in _Fields, _FromDictionary,
				' _ToDictionary and _FromSQLReader.
				Return "familyno"
			End Get
		End Property

		''' <summary>
		''' Decimal text of the key, for example 42 gives "42"; because familyno is a non-nullable
		''' Int32, this is never Nothing.
		''' </summary>
		Public ReadOnly Property familyno_NiceID() As String
			Get
				Return familyno.ToString()
			End Get
		End Property

		Private _familyno As Int32
		<DataMember()> _
		Public Overridable Property familyno() As Int32
			Get
				Return _familyno
			End Get
			Set(ByVal value As Int32)
				' Every Int32 setter here follows this pattern. PropertyModify may substitute the
				' value first, and PropertyHasChanged is raised only when the result differs from
				' the stored one, so assigning 7 over a stored 7 raises nothing.
				Dim changed As Boolean = False
				value = PropertyModify("familyno", value)
				If _familyno <> value Then changed = True
				If changed Then
					_familyno = value
					PropertyHasChanged("familyno")
				End If
			End Set
		End Property
		
		Private _branchno As Int32
		<DataMember()> _
		Public Overridable Property branchno() As Int32
			Get
				Return _branchno
			End Get
			Set(ByVal value As Int32)
				Dim changed As Boolean = False
				value = PropertyModify("branchno", value)
				If _branchno <> value Then changed = True
				If changed Then
					_branchno = value
					PropertyHasChanged("branchno")
				End If
			End Set
		End Property
		
		Private _cellno As String
		<DataMember()> _
		Public Overridable Property cellno() As String
			Get
				Return _cellno
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
				' A string over 60 characters keeps only its first 60, and changed is forced True.
				' So a 75-character input raises PropertyHasChanged even when its first 60
				' characters equal the stored value; homeno and name use the same 60 limit.
				If value IsNot Nothing AndAlso value.Length > 60 Then
					value = value.Substring(0, 60)
					changed = True
				End If
				value = PropertyModify("cellno", value)
				' Nothing is checked by reference so that Equals is never called on a null value;
				' assigning Nothing over a stored Nothing is no change.
				If value Is Nothing Then
					If _cellno IsNot Nothing Then changed = True
				ElseIf Not value.Equals(_cellno) Then
					changed = True
				End If
				If changed Then
					_cellno = value
					PropertyHasChanged("cellno")
				End If
			End Set
		End Property
		
		Private _editdate As DateTime?
		<DataMember()> _
		Public Overridable Property editdate() As DateTime?
			Get
				Return _editdate
			End Get
			Set(ByVal value As DateTime?)
				Dim changed As Boolean = False
				value = PropertyModify("editdate", value)
				' An empty value counts as a change only when a date was stored. Otherwise
				' Nullable Equals compares the dates, so assigning the same DateTime twice raises
				' nothing the second time.
				If Not value.HasValue Then
					If _editdate.HasValue Then changed = True
				ElseIf Not value.Equals(_editdate) Then
					changed = True
				End If
				If changed Then
					_editdate = value
					PropertyHasChanged("editdate")
				End If
			End Set
		End Property
		
		Private _empfamilyrelno As Int32
		<DataMember()> _
		Public Overridable Property empfamilyrelno() As Int32
			Get
				Return _empfamilyrelno
			End Get
			Set(ByVal value As Int32)
				Dim changed As Boolean = False
				value = PropertyModify("empfamilyrelno", value)
				If _empfamilyrelno <> value Then changed = True
				If changed Then
					_empfamilyrelno = value
					PropertyHasChanged("empfamilyrelno")
				End If
			End Set
		End Property
		
		Private _empno As Int32
		<DataMember()> _
		Public Overridable Property empno() As Int32
			Get
				Return _empno
			End Get
			Set(ByVal value As Int32)
				Dim changed As Boolean = False
				value = PropertyModify("empno", value)
				If _empno <> value Then changed = True
				If changed Then
					_empno = value
					PropertyHasChanged("empno")
				End If
			End Set
		End Property
		
		Private _homeno As String
		<DataMember()> _
		Public Overridable Property homeno() As String
			Get
				Return _homeno
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
				If value IsNot Nothing AndAlso value.Length > 60 Then
					value = value.Substring(0, 60)
					changed = True
				End If
				value = PropertyModify("homeno", value)
				If value Is Nothing Then
					If _homeno IsNot Nothing Then changed = True
				ElseIf Not value.Equals(_homeno) Then
					changed = True
				End If
				If changed Then
					_homeno = value
					PropertyHasChanged("homeno")
				End If
			End Set
		End Property
		
		Private _name As String
		<DataMember()> _
		Public Overridable Property name() As String
			Get
				Return _name
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
				If value IsNot Nothing AndAlso value.Length > 60 Then
					value = value.Substring(0, 60)
					changed = True
				End If
				value = PropertyModify("name", value)
				If value Is Nothing Then
					If _name IsNot Nothing Then changed = True
				ElseIf Not value.Equals(_name) Then
					changed = True
				End If
				If changed Then
					_name = value
					PropertyHasChanged("name")
				End If
			End Set
		End Property
		
		Private _relation As Int32
		<DataMember()> _
		Public Overridable Property relation() As Int32
			Get
				Return _relation
			End Get
			Set(ByVal value As Int32)
				Dim changed As Boolean = False
				value = PropertyModify("relation", value)
				If _relation <> value Then changed = True
				If changed Then
					_relation = value
					PropertyHasChanged("relation")
				End If
			End Set
		End Property
		
		Private _serverno As Int32
		<DataMember()> _
		Public Overridable Property serverno() As Int32
			Get
				Return _serverno
			End Get
			Set(ByVal value As Int32)
				Dim changed As Boolean = False
				value = PropertyModify("serverno", value)
				If _serverno <> value Then changed = True
				If changed Then
					_serverno = value
					PropertyHasChanged("serverno")
				End If
			End Set
		End Property
		
		Private _useredit As Int32
		<DataMember()> _
		Public Overridable Property useredit() As Int32
			Get
				Return _useredit
			End Get
			Set(ByVal value As Int32)
				Dim changed As Boolean = False
				value = PropertyModify("useredit", value)
				If _useredit <> value Then changed = True
				If changed Then
					_useredit = value
					PropertyHasChanged("useredit")
				End If
			End Set
		End Property
		
		''' <summary>
		''' Builds a column-name-to-type map anew on each call, and _SanitizeDictionary hands it to
		''' DDbase.SanitizeDictionary. Its eleven keys are the same names read by _FromDictionary
		''' and written by _ToDictionary.
		''' </summary>
		Private Shared Function _Fields() As Dictionary(Of String, Type)
			Dim d As New Dictionary(Of String, Type)(11)
			d("familyno") = GetType(Int32)
			d("branchno") = GetType(Int32)
			d("cellno") = GetType(String)
			d("editdate") = GetType(DateTime?)
			d("empfamilyrelno") = GetType(Int32)
			d("empno") = GetType(Int32)
			d("homeno") = GetType(String)
			d("name") = GetType(String)
			d("relation") = GetType(Int32)
			d("serverno") = GetType(Int32)
			d("useredit") = GetType(Int32)
			Return d
		End Function

		Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
			Return DDbase.SanitizeDictionary(_Fields(), dict)
		End Function

		''' <summary>
		''' Loads values straight into the backing fields, so PropertyModify, truncation and
		''' PropertyHasChanged are all skipped. Keys absent from dict leave their fields untouched,
		''' and when sanitize is True the dictionary is first replaced by the result of
		''' _SanitizeDictionary.
		''' </summary>
		Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
			If sanitize Then
				dict = _SanitizeDictionary(dict)
			End If
			Dim val As Object = Nothing
			If dict.TryGetValue("familyno", val) Then
				' DBNull maps to the field's default: 0 for the Int32 fields, and Nothing for the
				' strings and an empty editdate. Any other value is converted implicitly from
				' Object to the field's type.
				If val Is DBNull.Value Then
					_familyno = Nothing
				Else
					_familyno = val
				End If
			End If
			If dict.TryGetValue("branchno", val) Then
				If val Is DBNull.Value Then
					_branchno = Nothing
				Else
					_branchno = val
				End If
			End If
			If dict.TryGetValue("cellno", val) Then
				If val Is DBNull.Value Then
					_cellno = Nothing
				Else
					_cellno = val
				End If
			End If
			If dict.TryGetValue("editdate", val) Then
				If val Is DBNull.Value Then
					_editdate = Nothing
				Else
					_editdate = val
				End If
			End If
			If dict.TryGetValue("empfamilyrelno", val) Then
				If val Is DBNull.Value Then
					_empfamilyrelno = Nothing
				Else
					_empfamilyrelno = val
				End If
			End If
			If dict.TryGetValue("empno", val) Then
				If val Is DBNull.Value Then
					_empno = Nothing
				Else
					_empno = val
				End If
			End If
			If dict.TryGetValue("homeno", val) Then
				If val Is DBNull.Value Then
					_homeno = Nothing
				Else
					_homeno = val
				End If
			End If
			If dict.TryGetValue("name", val) Then
				If val Is DBNull.Value Then
					_name = Nothing
				Else
					_name = val
				End If
			End If
			If dict.TryGetValue("relation", val) Then
				If val Is DBNull.Value Then
					_relation = Nothing
				Else
					_relation = val
				End If
			End If
			If dict.TryGetValue("serverno", val) Then
				If val Is DBNull.Value Then
					_serverno = Nothing
				Else
					_serverno = val
				End If
			End If
			If dict.TryGetValue("useredit", val) Then
				If val Is DBNull.Value Then
					_useredit = Nothing
				Else
					_useredit = val
				End If
			End If
		End Sub

		''' <summary>
		''' Writes every field, boxed, under its column name. An empty editdate or a Nothing string
		''' is stored as Nothing rather than DBNull.
		''' </summary>
		Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
			Dim d As New Dictionary(Of String, Object)(11)
			d("familyno") = _familyno
			d("branchno") = _branchno
			d("cellno") = _cellno
			d("editdate") = _editdate
			d("empfamilyrelno") = _empfamilyrelno
			d("empno") = _empno
			d("homeno") = _homeno
			d("name") = _name
			d("relation") = _relation
			d("serverno") = _serverno
			d("useredit") = _useredit
			Return d
		End Function

		''' <summary>
		''' Reads only the columns whose names appear in colidx, using the mapped ordinal. For
		''' example, a colidx holding only "name" mapped to 2 updates _name from column 2 and leaves
		''' every other field as it was. A NULL column stores the field's default, again bypassing
		''' the setters.
		''' </summary>
		Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Int32))
			Dim idx As Int32 = 0
			If colidx.TryGetValue("familyno", idx) Then
				If reader.IsDBNull(idx) Then _familyno = Nothing Else _familyno = reader.GetInt32(idx)
			End If
			If colidx.TryGetValue("branchno", idx) Then
				If reader.IsDBNull(idx) Then _branchno = Nothing Else _branchno = reader.GetInt32(idx)
			End If
			If colidx.TryGetValue("cellno", idx) Then
				If reader.IsDBNull(idx) Then _cellno = Nothing Else _cellno = reader.GetString(idx)
			End If
			If colidx.TryGetValue("editdate", idx) Then
				If reader.IsDBNull(idx) Then _editdate = Nothing Else _editdate = reader.GetDateTime(idx)
			End If
			If colidx.TryGetValue("empfamilyrelno", idx) Then
				If reader.IsDBNull(idx) Then _empfamilyrelno = Nothing Else _empfamilyrelno = reader.GetInt32(idx)
			End If
			If colidx.TryGetValue("empno", idx) Then
				If reader.IsDBNull(idx) Then _empno = Nothing Else _empno = reader.GetInt32(idx)
			End If
			If colidx.TryGetValue("homeno", idx) Then
				If reader.IsDBNull(idx) Then _homeno = Nothing Else _homeno = reader.GetString(idx)
			End If
			If colidx.TryGetValue("name", idx) Then
				If reader.IsDBNull(idx) Then _name = Nothing Else _name = reader.GetString(idx)
			End If
			If colidx.TryGetValue("relation", idx) Then
				If reader.IsDBNull(idx) Then _relation = Nothing Else _relation = reader.GetInt32(idx)
			End If
			If colidx.TryGetValue("serverno", idx) Then
				If reader.IsDBNull(idx) Then _serverno = Nothing Else _serverno = reader.GetInt32(idx)
			End If
			If colidx.TryGetValue("useredit", idx) Then
				If reader.IsDBNull(idx) Then _useredit = Nothing Else _useredit = reader.GetInt32(idx)
			End If
		End Sub

	End Class
	
End Namespace
