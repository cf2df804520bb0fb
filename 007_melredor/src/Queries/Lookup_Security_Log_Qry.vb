Imports melredor.qryBuilder
Imports ServiceStack.Text
Imports System.Runtime.Serialization
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports FirebirdSql.Data.FirebirdClient
Imports System.Linq.Expressions
Imports melredor.Queries

Namespace Queries
	''' <summary>
	''' A row of the security log joined with user codes, the object name and any extra right.
	''' Filled from a reader or a dictionary and turned back into one.
	''' </summary>
	Public Class security_log_lookup
		Inherits DDBaseGeneric(Of security_log_lookup)

		''' <summary>
		''' Kept out of the data contract, like the other double-underscore members, so it is never
		''' serialized with the row.
		''' </summary>
		<IgnoreDataMember()>
		Public ReadOnly Property __qhash() As String
			Get
				Return "24d79c1a352d225f89cc28ad1d65f9d14e0d11ae"
			End Get
		End Property

		<IgnoreDataMember()>
		Public Overrides ReadOnly Property __table() As String
			Get
				' No table and no primary key are declared, so this row is bound to no single
				' table and is only filled from the joined select below.
				Return Nothing
			End Get
		End Property

		''' <summary>
		''' The setter discards any value, so the key always reads as Nothing.
		''' </summary>
		<IgnoreDataMember()>
		Public Overrides Property __primarykey() As Object
			Get
				Return Nothing
			End Get
			Set(ByVal value As Object)
			End Set
		End Property

		<IgnoreDataMember()>
		Public Overrides ReadOnly Property __pkcolname() As String
			Get
				Return ""
			End Get
		End Property

		Private _seclogno As Integer?
		''' <summary>
		''' Use this property to set the selection criteria for Seclogno
		''' </summary>
		<DataMember()>
		Public Overridable Property seclogno() As Integer?
			Get
				Return _seclogno
			End Get
			Set(ByVal value As Integer?)
				' A change notice is raised only when the value really differs. Setting null over
				' null, or the same number again, raises nothing.
				Dim changed As Boolean = False
				If Not value.HasValue Then
					If _seclogno.HasValue Then
						changed = True
					End If
				ElseIf Not value.Equals(_seclogno) Then
					changed = True
				End If
				If changed Then
					_seclogno = value
					PropertyHasChanged("seclogno")
				End If
			End Set
		End Property

		Private _datum As Date?
		''' <summary>
		''' Use this property to set the selection criteria for Datum
		''' </summary>
		<DataMember()>
		Public Overridable Property datum() As Date?
			Get
				Return _datum
			End Get
			Set(ByVal value As Date?)
				Dim changed As Boolean = False
				If Not value.HasValue Then
					If _datum.HasValue Then
						changed = True
					End If
				ElseIf Not value.Equals(_datum) Then
					changed = True
				End If
				If changed Then
					_datum = value
					PropertyHasChanged("datum")
				End If
			End Set
		End Property

		Private _secobno As Integer?
		''' <summary>
		''' Use this property to set the selection criteria for Secobno
		''' </summary>
		<DataMember()>
		Public Overridable Property secobno() As Integer?
			Get
				Return _secobno
			End Get
			Set(ByVal value As Integer?)
				Dim changed As Boolean = False
				If Not value.HasValue Then
					If _secobno.HasValue Then
						changed = True
					End If
				ElseIf Not value.Equals(_secobno) Then
					changed = True
				End If
				If changed Then
					_secobno = value
					PropertyHasChanged("secobno")
				End If
			End Set
		End Property

		Private _userno As Integer?
		''' <summary>
		''' Use this property to set the selection criteria for Userno
		''' </summary>
		<DataMember()>
		Public Overridable Property userno() As Integer?
			Get
				Return _userno
			End Get
			Set(ByVal value As Integer?)
				Dim changed As Boolean = False
				If Not value.HasValue Then
					If _userno.HasValue Then
						changed = True
					End If
				ElseIf Not value.Equals(_userno) Then
					changed = True
				End If
				If changed Then
					_userno = value
					PropertyHasChanged("userno")
				End If
			End Set
		End Property

		Private _is_override As Boolean
		''' <summary>
		''' Use this property to set the selection criteria for Is_override
		''' </summary>
		<DataMember()>
		Public Overridable Property is_override() As Boolean
			Get
				Return _is_override
			End Get
			Set(ByVal value As Boolean)
				Dim changed As Boolean = False
				' This flag is not nullable, so a plain inequality test is enough to detect a
				' change.
				If _is_override <> value Then
					changed = True
				End If
				If changed Then
					_is_override = value
					PropertyHasChanged("is_override")
				End If
			End Set
		End Property

		Private _authorizedbyuserno As Integer?
		''' <summary>
		''' Use this property to set the selection criteria for Authorizedbyuserno
		''' </summary>
		<DataMember()>
		Public Overridable Property authorizedbyuserno() As Integer?
			Get
				Return _authorizedbyuserno
			End Get
			Set(ByVal value As Integer?)
				Dim changed As Boolean = False
				If Not value.HasValue Then
					If _authorizedbyuserno.HasValue Then
						changed = True
					End If
				ElseIf Not value.Equals(_authorizedbyuserno) Then
					changed = True
				End If
				If changed Then
					_authorizedbyuserno = value
					PropertyHasChanged("authorizedbyuserno")
				End If
			End Set
		End Property

		Private _docrefno As Integer?
		''' <summary>
		''' Use this property to set the selection criteria for Docrefno
		''' </summary>
		<DataMember()>
		Public Overridable Property docrefno() As Integer?
			Get
				Return _docrefno
			End Get
			Set(ByVal value As Integer?)
				Dim changed As Boolean = False
				If Not value.HasValue Then
					If _docrefno.HasValue Then
						changed = True
					End If
				ElseIf Not value.Equals(_docrefno) Then
					changed = True
				End If
				If changed Then
					_docrefno = value
					PropertyHasChanged("docrefno")
				End If
			End Set
		End Property

		Private _unique_id As String
		''' <summary>
		''' Use this property to set the selection criteria for Unique_id
		''' </summary>
		<DataMember()>
		Public Overridable Property unique_id() As String
			Get
				Return _unique_id
			End Get
			Set(ByVal value As String)
				' String comparison here is ordinal and case sensitive, so changing only the case
				' counts as a change and raises a notice.
				Dim changed As Boolean = False
				If value Is Nothing Then
					If _unique_id IsNot Nothing Then
						changed = True
					End If
				ElseIf Not value.Equals(_unique_id) Then
					changed = True
				End If
				If changed Then
					_unique_id = value
					PropertyHasChanged("unique_id")
				End If
			End Set
		End Property

		Private _secextrano As Integer?
		''' <summary>
		''' Use this property to set the selection criteria for Secextrano
		''' </summary>
		<DataMember()>
		Public Overridable Property secextrano() As Integer?
			Get
				Return _secextrano
			End Get
			Set(ByVal value As Integer?)
				Dim changed As Boolean = False
				If Not value.HasValue Then
					If _secextrano.HasValue Then
						changed = True
					End If
				ElseIf Not value.Equals(_secextrano) Then
					changed = True
				End If
				If changed Then
					_secextrano = value
					PropertyHasChanged("secextrano")
				End If
			End Set
		End Property

		Private _usercode As String
		''' <summary>
		''' Use this property to set the selection criteria for Usercode
		''' </summary>
		<DataMember()>
		Public Overridable Property usercode() As String
			Get
				Return _usercode
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
				If value Is Nothing Then
					If _usercode IsNot Nothing Then
						changed = True
					End If
				ElseIf Not value.Equals(_usercode) Then
					changed = True
				End If
				If changed Then
					_usercode = value
					PropertyHasChanged("usercode")
				End If
			End Set
		End Property

		Private _authusercode As String
		''' <summary>
		''' Use this property to set the selection criteria for Authusercode
		''' </summary>
		<DataMember()>
		Public Overridable Property authusercode() As String
			Get
				Return _authusercode
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
				If value Is Nothing Then
					If _authusercode IsNot Nothing Then
						changed = True
					End If
				ElseIf Not value.Equals(_authusercode) Then
					changed = True
				End If
				If changed Then
					_authusercode = value
					PropertyHasChanged("authusercode")
				End If
			End Set
		End Property

		Private _securityobjectname As String
		''' <summary>
		''' Use this property to set the selection criteria for Securityobjectname
		''' </summary>
		<DataMember()>
		Public Overridable Property securityobjectname() As String
			Get
				Return _securityobjectname
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
				If value Is Nothing Then
					If _securityobjectname IsNot Nothing Then
						changed = True
					End If
				ElseIf Not value.Equals(_securityobjectname) Then
					changed = True
				End If
				If changed Then
					_securityobjectname = value
					PropertyHasChanged("securityobjectname")
				End If
			End Set
		End Property

		Private _extra_right As String
		''' <summary>
		''' Use this property to set the selection criteria for Extra_right
		''' </summary>
		<DataMember()>
		Public Overridable Property extra_right() As String
			Get
				Return _extra_right
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
				If value Is Nothing Then
					If _extra_right IsNot Nothing Then
						changed = True
					End If
				ElseIf Not value.Equals(_extra_right) Then
					changed = True
				End If
				If changed Then
					_extra_right = value
					PropertyHasChanged("extra_right")
				End If
			End Set
		End Property


		Private Shared Shadows Function _Fields() As Dictionary(Of String, System.Type)
			' The capacity of 13 equals the number of fields listed. Keep it in step if a column
			' is added.
			Dim ret As New Dictionary(Of String, System.Type)(13)
			ret("seclogno") = GetType(Integer?)
			ret("datum") = GetType(Date?)
			ret("secobno") = GetType(Integer?)
			ret("userno") = GetType(Integer?)
			' is_override is the only non-nullable field, which is why its loaders map NULL to
			' False.
			ret("is_override") = GetType(Boolean)
			ret("authorizedbyuserno") = GetType(Integer?)
			ret("docrefno") = GetType(Integer?)
			ret("unique_id") = GetType(String)
			ret("secextrano") = GetType(Integer?)
			ret("usercode") = GetType(String)
			ret("authusercode") = GetType(String)
			ret("securityobjectname") = GetType(String)
			ret("extra_right") = GetType(String)
			Return ret
		End Function

		''' <summary>
		''' Populate the object's properties values from the DD_row(s)(as deserialized from JSON for example)
		''' </summary>
		''' <param name="dict">The dictionary containing the fields=>values which are to be loaded into this object</param>
		Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
			' Fields are written directly, bypassing the setters, so no PropertyHasChanged notice
			' is raised while loading.
			Dim column As Object = Nothing
			Dim _defInt As Integer?  'For default values for nullable fields have to set them to a variable of the correct type first for VB to be able to resolve the type properly.
			Dim _defDate As Date?  'For default values for nullable fields have to set them to a variable of the correct type first for VB to be able to resolve the type properly.
			If dict.TryGetValue("seclogno", column) Then
				' Keys absent from dict leave their fields as they were. Both DBNull and Nothing
				' end up as null, since If() falls back to the typed null default for Nothing.
				If column Is DBNull.Value Then
					_seclogno = Nothing
				Else
					_seclogno = If(column, _defInt)
				End If
			End If
			If dict.TryGetValue("datum", column) Then
				If column Is DBNull.Value Then
					_datum = Nothing
				Else
					_datum = If(column, _defDate)
				End If
			End If
			If dict.TryGetValue("secobno", column) Then
				If column Is DBNull.Value Then
					_secobno = Nothing
				Else
					_secobno = If(column, _defInt)
				End If
			End If
			If dict.TryGetValue("userno", column) Then
				If column Is DBNull.Value Then
					_userno = Nothing
				Else
					_userno = If(column, _defInt)
				End If
			End If
			If dict.TryGetValue("is_override", column) Then
				If column Is DBNull.Value Then
					' A database NULL becomes False here, because the Boolean field cannot hold
					' null, so a NULL flag and a false flag read back the same and _ToDictionary
					' writes False, not DBNull.
					_is_override = Nothing
				Else
					_is_override = CType(column, Boolean)
				End If
			End If
			If dict.TryGetValue("authorizedbyuserno", column) Then
				If column Is DBNull.Value Then
					_authorizedbyuserno = Nothing
				Else
					_authorizedbyuserno = If(column, _defInt)
				End If
			End If
			If dict.TryGetValue("docrefno", column) Then
				If column Is DBNull.Value Then
					_docrefno = Nothing
				Else
					_docrefno = If(column, _defInt)
				End If
			End If
			If dict.TryGetValue("unique_id", column) Then
				If column Is DBNull.Value Then
					_unique_id = Nothing
				Else
					_unique_id = CType(column, String)
				End If
			End If
			If dict.TryGetValue("secextrano", column) Then
				If column Is DBNull.Value Then
					_secextrano = Nothing
				Else
					_secextrano = If(column, _defInt)
				End If
			End If
			If dict.TryGetValue("usercode", column) Then
				If column Is DBNull.Value Then
					_usercode = Nothing
				Else
					_usercode = CType(column, String)
				End If
			End If
			If dict.TryGetValue("authusercode", column) Then
				If column Is DBNull.Value Then
					_authusercode = Nothing
				Else
					_authusercode = CType(column, String)
				End If
			End If
			If dict.TryGetValue("securityobjectname", column) Then
				If column Is DBNull.Value Then
					_securityobjectname = Nothing
				Else
					_securityobjectname = CType(column, String)
				End If
			End If
			If dict.TryGetValue("extra_right", column) Then
				If column Is DBNull.Value Then
					_extra_right = Nothing
				Else
					_extra_right = CType(column, String)
				End If
			End If

		End Sub

		''' <summary>
		''' Return a Dictionary of fields=>values that can be used to create a DD_row for this object
		''' </summary>
		''' <returns>Dictionary(Of String, Object)</returns>
		Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
			' Null nullable fields go in as Nothing rather than DBNull. _FromDictionary treats
			' both as null, so a round trip keeps them null. The keys must stay the same as those
			' in _Fields and the reader names.
			Dim ret As New Dictionary(Of String, Object)(13)
			ret("seclogno") = _seclogno
			ret("datum") = _datum
			ret("secobno") = _secobno
			ret("userno") = _userno
			ret("is_override") = _is_override
			ret("authorizedbyuserno") = _authorizedbyuserno
			ret("docrefno") = _docrefno
			ret("unique_id") = _unique_id
			ret("secextrano") = _secextrano
			ret("usercode") = _usercode
			ret("authusercode") = _authusercode
			ret("securityobjectname") = _securityobjectname
			ret("extra_right") = _extra_right
			Return ret
		End Function

		''' <summary>
		''' Populate the object's properties values from the current SQL reader
		''' </summary>
		''' <param name="reader">The reader for the result set from which the properties will be pulled</param>
		''' <param name="colidx">Dictionary of column name keys to ordinal position values</param>
		Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
			' As when loading a dictionary, fields are set directly and no change notices are
			' raised.
			Dim idx As Integer = 0

			' Columns missing from colidx are skipped and keep their earlier values, so a narrower
			' select leaves the rest of the object untouched.
			If colidx.TryGetValue("seclogno", idx) Then
				If reader.IsDBNull(idx) Then
					_seclogno = Nothing
				Else
					_seclogno = reader.GetInt32(idx)
				End If
			End If

			If colidx.TryGetValue("datum", idx) Then
				If reader.IsDBNull(idx) Then
					_datum = Nothing
				Else
					_datum = reader.GetDateTime(idx)
				End If
			End If

			If colidx.TryGetValue("secobno", idx) Then
				If reader.IsDBNull(idx) Then
					_secobno = Nothing
				Else
					_secobno = reader.GetInt32(idx)
				End If
			End If

			If colidx.TryGetValue("userno", idx) Then
				If reader.IsDBNull(idx) Then
					_userno = Nothing
				Else
					_userno = reader.GetInt32(idx)
				End If
			End If

			If colidx.TryGetValue("is_override", idx) Then
				If reader.IsDBNull(idx) Then
					' As in _FromDictionary, a NULL flag is stored as False, since this Boolean
					' field cannot hold null.
					_is_override = Nothing
				Else
					_is_override = reader.GetBoolean(idx)
				End If
			End If

			If colidx.TryGetValue("authorizedbyuserno", idx) Then
				If reader.IsDBNull(idx) Then
					_authorizedbyuserno = Nothing
				Else
					_authorizedbyuserno = reader.GetInt32(idx)
				End If
			End If

			If colidx.TryGetValue("docrefno", idx) Then
				If reader.IsDBNull(idx) Then
					_docrefno = Nothing
				Else
					_docrefno = reader.GetInt32(idx)
				End If
			End If

			If colidx.TryGetValue("unique_id", idx) Then
				If reader.IsDBNull(idx) Then
					_unique_id = Nothing
				Else
					_unique_id = reader.GetString(idx)
				End If
			End If

			If colidx.TryGetValue("secextrano", idx) Then
				If reader.IsDBNull(idx) Then
					_secextrano = Nothing
				Else
					_secextrano = reader.GetInt32(idx)
				End If
			End If

			If colidx.TryGetValue("usercode", idx) Then
				If reader.IsDBNull(idx) Then
					_usercode = Nothing
				Else
					_usercode = reader.GetString(idx)
				End If
			End If

			If colidx.TryGetValue("authusercode", idx) Then
				If reader.IsDBNull(idx) Then
					_authusercode = Nothing
				Else
					_authusercode = reader.GetString(idx)
				End If
			End If

			If colidx.TryGetValue("securityobjectname", idx) Then
				If reader.IsDBNull(idx) Then
					_securityobjectname = Nothing
				Else
					_securityobjectname = reader.GetString(idx)
				End If
			End If

			If colidx.TryGetValue("extra_right", idx) Then
				If reader.IsDBNull(idx) Then
					_extra_right = Nothing
				Else
					_extra_right = reader.GetString(idx)
				End If
			End If

		End Sub

		''' <summary>
		''' When this is implemented in a derived class the SQL that will be used to select all rows to fill a List(Of <derived from DDBase>) will be returned.  
		''' </summary>
		<IgnoreDataMember()>
		Public Overrides ReadOnly Property __SQL_Select_All() As String
			Get
				' Every join is a left join, so a log row is still listed when its user,
				' authoriser, object or extra right has no match, with the joined name columns
				' then null. EMPLOYEES is joined twice under separate aliases so the user's code
				' and the authoriser's code come from separate rows. The aliases must match the
				' property names read by _FromSQLReader.
				Return <sql><![CDATA[select C_SECURITY_LOG.*,
empuser.empcode as usercode,
empauth.empcode as authusercode,
C_SECURITY_OBJECT.name as securityobjectname,
c_security_access_extra.EXTRAKEY as extra_right 
from C_SECURITY_LOG
left join EMPLOYEES as empuser on (C_SECURITY_LOG.USERNO = empuser.EMPNO)
left join EMPLOYEES as empauth on (C_SECURITY_LOG.AUTHORIZEDBYUSERNO = empauth.EMPNO)
left join C_SECURITY_OBJECT on (C_SECURITY_LOG.SECOBNO = C_SECURITY_OBJECT.SECOBNO)
left join c_security_access_extra on c_security_access_extra.secextrano = C_SECURITY_LOG.secextrano]]></sql>.Value
			End Get
		End Property

		''' <summary>
		''' When this is implemented in a derived class the SQL that will be used to determine how many rows are represented in the table without actually fetching them will be returned.  This is used occasionally to decide if the result set is too large to fetch directly for performance reasons, and is only called from code when explicitly asked.
		''' </summary>
		<IgnoreDataMember()>
		Public Overrides ReadOnly Property __SQL_Count_All() As String
			Get
				' The same select is wrapped as a derived table, so the count matches the rows
				' __SQL_Select_All would return. The two texts must be changed together.
				Return <sql><![CDATA[SELECT count(*) FROM (select C_SECURITY_LOG.*,
empuser.empcode as usercode,
empauth.empcode as authusercode,
C_SECURITY_OBJECT.name as securityobjectname,
c_security_access_extra.EXTRAKEY as extra_right 
from C_SECURITY_LOG
left join EMPLOYEES as empuser on (C_SECURITY_LOG.USERNO = empuser.EMPNO)
left join EMPLOYEES as empauth on (C_SECURITY_LOG.AUTHORIZEDBYUSERNO = empauth.EMPNO)
left join C_SECURITY_OBJECT on (C_SECURITY_LOG.SECOBNO = C_SECURITY_OBJECT.SECOBNO)
left join c_security_access_extra on c_security_access_extra.secextrano = C_SECURITY_LOG.secextrano)]]></sql>.Value
			End Get
		End Property


	End Class

	Public Class si_license_lookup_qry
		Inherits MelreDorQuery(Of si_license_lookup)

		Public Sub New(ddx As MelreDorContext)
			MyBase.New(ddx)
			' Set in the constructor, so it is already in force before any Run on a query built
			' here.
			_readonly_fast_mode = True
		End Sub

		''' <summary>
		''' Builds a fresh query on each call, runs it with no criteria and returns that query's
		''' list.
		''' </summary>
		Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of si_license_lookup)
			Dim q As New si_license_lookup_qry(ddx)
			q.Run()
			Return q.List
		End Function
	End Class

End Namespace
