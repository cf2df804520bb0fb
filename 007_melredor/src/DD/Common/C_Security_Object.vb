' Maps one row of the C_SECURITY_OBJECT table, keyed by the integer secobno, onto a tracked object
' with a name and two flags. Public setters pass each value through PropertyModify, compare the
' result with the stored field and call PropertyHasChanged only when they differ. Rows come in
' from a data reader through _FromSQLReader or from a name-keyed dictionary through
' _FromDictionary. Both write the backing fields directly, so loading raises no change
' notifications. _ToDictionary emits the same four keys back out.
Imports melredor.DD.Common
Imports ServiceStack.Text
Imports System.Runtime.Serialization

Namespace DD.Common
<Serializable>
<DataContract>
Public Class C_Security_Object
	Inherits DDbase

	<IgnoreDataMember>
	Public Overrides ReadOnly Property __table As String
		Get
			Return "C_SECURITY_OBJECT"
		End Get
	End Property
	''' <summary>
	''' Reads and writes of the key go through secobno, so a write here gets the same PropertyModify
	''' call and change notification as a direct assignment; the Object value is converted
	''' implicitly to Integer on the way in.
	''' </summary>
	<IgnoreDataMember>
	Public Overrides Property __primarykey As Object
		Get
			Return secobno
		End Get
		Set(ByVal value As Object)
			secobno = value
		End Set
	End Property
	<IgnoreDataMember>
	Public Overrides ReadOnly Property __pkcolname As String
		Get
			Return "secobno"
		End Get
	End Property

	Public ReadOnly Property secobno_NiceID As String
			Get
				Return secobno.ToString()
			End Get
	End Property

	Private _secobno As Integer
	<DataMember>
	Public Overridable Property secobno As Integer
		Get
			Return _secobno
		End Get
		Set(ByVal value As Integer)
			' The value returned by PropertyModify, not the caller's, is what gets compared and
			' stored, so assigning the current number again raises no notification.
			Dim changed As Boolean = False
			value = Me.PropertyModify("secobno", value)
			If (_secobno <> value) Then changed = True

			If changed Then
				_secobno = value
				PropertyHasChanged("secobno")
			End If
		End Set
	End Property

	Private _name As String
	<DataMember>
	Public Overridable Property name As String
		Get
			Return _name
		End Get
		Set(ByVal value As String)
			Dim changed As Boolean = False
			' Names longer than 255 characters keep only their first 255, and changed is forced
			' True here, so a 300-character input always raises PropertyHasChanged even if its cut
			' form matches the stored name.
			If (Not value Is Nothing) AndAlso (value.Length > 255) Then
				value = value.Substring(0, 255)
				changed = True
			End If
			value = Me.PropertyModify("name", value)
			' Nothing is checked apart because Equals cannot be called on it; the string
			' comparison is ordinal and case-sensitive, so "Admin" replacing "admin" counts as a
			' change.
			If (value Is Nothing) Then
				If (Not _name Is Nothing) Then changed = True
			Else
				If Not value.Equals(_name) Then changed = True
			End If

			If changed Then
				_name = value
				PropertyHasChanged("name")
			End If
		End Set
	End Property

	Private _is_form As Boolean
	<DataMember>
	Public Overridable Property is_form As Boolean
		Get
			Return _is_form
		End Get
		Set(ByVal value As Boolean)
			Dim changed As Boolean = False
			value = Me.PropertyModify("is_form", value)
			If (_is_form <> value) Then changed = True

			If changed Then
				_is_form = value
				PropertyHasChanged("is_form")
			End If
		End Set
	End Property

	Private _is_object As Boolean
	<DataMember>
	Public Overridable Property is_object As Boolean
		Get
			Return _is_object
		End Get
		Set(ByVal value As Boolean)
			Dim changed As Boolean = False
			value = Me.PropertyModify("is_object", value)
			If (_is_object <> value) Then changed = True

			If changed Then
				_is_object = value
				PropertyHasChanged("is_object")
			End If
		End Set
	End Property


	''' <summary>
	''' Field names with their declared types, the map that _SanitizeDictionary hands to
	''' DDbase.SanitizeDictionary.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
		Dim def = New Dictionary(Of String, Type)(4)
		def("secobno") = GetType(Integer)
		def("name") = GetType(String)
		def("is_form") = GetType(Boolean)
		def("is_object") = GetType(Boolean)
		Return def
	End Function

	Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		Return DDbase.SanitizeDictionary(C_Security_Object._Fields(), dict)
	End Function

	Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
		If sanitize Then
			dict = C_Security_Object._SanitizeDictionary(dict)
		End If

		' A key missing from dict leaves its field untouched, so a partial dictionary updates only
		' the fields it names; DBNull becomes 0, Nothing or False, and any other value is
		' converted implicitly to the field's type.
		Dim val As Object = Nothing
		If dict.TryGetValue("secobno", val) Then
			If val Is DBNull.Value Then
				_secobno = 0
			Else
				_secobno = val
			End If
		End If

		If dict.TryGetValue("name", val) Then
			If val Is DBNull.Value Then
				_name = Nothing
			Else
				_name = val
			End If
		End If

		If dict.TryGetValue("is_form", val) Then
			If val Is DBNull.Value Then
				_is_form = False
			Else
				_is_form = val
			End If
		End If

		If dict.TryGetValue("is_object", val) Then
			If val Is DBNull.Value Then
				_is_object = False
			Else
				_is_object = val
			End If
		End If
	End Sub

	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		Dim dict = New Dictionary(Of String, Object)(4)

		dict("secobno") = _secobno
		dict("name") = _name
		dict("is_form") = _is_form
		dict("is_object") = _is_object

		Return dict
	End Function

	Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
		' colidx maps column names to reader ordinals; a column absent from it is skipped and its
		' field keeps its current value, while a NULL column resets the field to its default.
		Dim i As Integer = 0

		If colidx.TryGetValue("secobno", i) Then
		  If reader.IsDBNull(i) Then
		    _secobno = 0
		  Else
		    _secobno = reader.GetInt32(i)
		  End If
		End If

		If colidx.TryGetValue("name", i) Then
		  If reader.IsDBNull(i) Then
		    _name = Nothing
		  Else
		    _name = reader.GetString(i)
		  End If
		End If

		If colidx.TryGetValue("is_form", i) Then
		  If reader.IsDBNull(i) Then
		    _is_form = False
		  Else
		    _is_form = reader.GetBoolean(i)
		  End If
		End If

		If colidx.TryGetValue("is_object", i) Then
		  If reader.IsDBNull(i) Then
		    _is_object = False
		  Else
		    _is_object = reader.GetBoolean(i)
		  End If
		End If
	End Sub

End Class
End Namespace
