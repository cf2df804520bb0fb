#Region "Schema"

'<DDL>
'    <PKs>
'        <PK name="courseno" type="integer" />
'    </PKs>
'    <TABLE name="EMP_TRAININGCOURSE">
'        <COLUMN name="courseno" type="integer" required="true" />
'        <COLUMN name="branchno" type="integer" required="true" />
'        <COLUMN name="coursecode" type="string" size="60" required="false" />
'        <COLUMN name="description" type="string" size="250" required="false" />
'        <COLUMN name="editdate" type="date" required="false" />
'        <COLUMN name="nota" type="string" size="255" required="false" />
'        <COLUMN name="serverno" type="integer" required="true" />
'        <COLUMN name="useredit" type="integer" required="true" />
'    </TABLE>
'</DDL>


#End Region

Imports melredor.DataModel

Namespace DD.Employee
''' <summary>
''' Represents one EMP_TRAININGCOURSE row, keyed by courseno, as a DDbase object with a backing
''' field and tracked property for each of its eight columns. Setters cap coursecode, description
''' and nota at 60, 250 and 255 characters, pass values through PropertyModify and report real
''' changes with PropertyHasChanged. Loading from an IDataReader uses those setters, while
''' _FromDictionary fills fields silently. _Fields supplies the name-to-type map for sanitizing, and
''' its keys match those written by _ToDictionary.
''' </summary>
<Serializable>
<Runtime.Serialization.DataContract()>
Public Class Emp_Trainingcourse
	Inherits DDbase

	Private _courseno As Integer
	Private _branchno As Integer
	Private _coursecode As String
	Private _description As String
	Private _editdate As Date?
	Private _nota As String
	Private _serverno As Integer
	Private _useredit As Integer


#Region "Properties"

	<Runtime.Serialization.IgnoreDataMember>
	Public Overrides ReadOnly Property __table As String
		Get
			Return "EMP_TRAININGCOURSE"
		End Get
	End Property

	<Runtime.Serialization.IgnoreDataMember>
	Public Overrides Property __primarykey As Object
		Get
			' Returns the typed courseno boxed as Object, so base-class code can read the key
			' without knowing its type.
			Return courseno
		End Get
		Set(value As Object)
			' Uses the courseno setter, so the converted key is still subject to PropertyModify
			' and change reporting.
			courseno = value
		End Set
	End Property

	<Runtime.Serialization.IgnoreDataMember>
	Public Overrides ReadOnly Property __pkcolname As String
		Get
			Return "courseno"
		End Get
	End Property

	Public ReadOnly Property courseno_NiceID As String
		Get
			' Plain integer text: courseno 42 gives "42", and an unkeyed row gives "0".
			Return courseno.ToString
		End Get
	End Property

	<Runtime.Serialization.DataMember()>
	Public Overridable Property courseno As Integer
		Get
			Return _courseno
		End Get
		Set(value As Integer)
			Dim changed As Boolean = False
			' Change detection uses PropertyModify's result, so that hook can replace the caller's
			' value before comparison.
			value = PropertyModify("courseno", value)
			If _courseno <> value Then changed = True
			If changed Then
				_courseno = value
				PropertyHasChanged("courseno")
			End If
		End Set
	End Property

	<Runtime.Serialization.DataMember()>
	Public Overridable Property branchno As Integer
		Get
			Return _branchno
		End Get
		Set(value As Integer)
			Dim changed As Boolean = False
			value = PropertyModify("branchno", value)
			If _branchno <> value Then changed = True
			If changed Then
				_branchno = value
				PropertyHasChanged("branchno")
			End If
		End Set
	End Property

	<Runtime.Serialization.DataMember()>
	Public Overridable Property coursecode As String
		Get
			Return _coursecode
		End Get
		Set(value As String)
			Dim changed As Boolean = False
			' A 75-character code keeps its first 60 characters, matching the column size. It
			' counts as a change even if those 60 already equal the stored code.
			If value IsNot Nothing AndAlso value.Length > 60 Then
				value = value.Substring(0, 60)
				changed = True
			End If
			value = PropertyModify("coursecode", value)
			If value Is Nothing Then
				If _coursecode IsNot Nothing Then changed = True
			ElseIf Not value.Equals(_coursecode) Then
				changed = True
			End If
			If changed Then
				_coursecode = value
				PropertyHasChanged("coursecode")
			End If
		End Set
	End Property

	<Runtime.Serialization.DataMember()>
	Public Overridable Property description As String
		Get
			Return _description
		End Get
		Set(value As String)
			Dim changed As Boolean = False
			' Same rule at 250: a 300-character description is cut to 250 before PropertyModify
			' sees it.
			If value IsNot Nothing AndAlso value.Length > 250 Then
				value = value.Substring(0, 250)
				changed = True
			End If
			value = PropertyModify("description", value)
			' Clearing a set value is a change, but Nothing over Nothing is not. String Equals
			' here is ordinal and case-sensitive, so "ABC" replacing "abc" is reported.
			If value Is Nothing Then
				If _description IsNot Nothing Then changed = True
			ElseIf Not value.Equals(_description) Then
				changed = True
			End If
			If changed Then
				_description = value
				PropertyHasChanged("description")
			End If
		End Set
	End Property

	<Runtime.Serialization.DataMember()>
	Public Overridable Property editdate As Date?
		Get
			Return _editdate
		End Get
		Set(value As Date?)
			Dim changed As Boolean = False
			value = PropertyModify("editdate", value)
			' A set date differs from an empty one, and two dates differ if any part, time
			' included, differs.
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

	<Runtime.Serialization.DataMember()>
	Public Overridable Property nota As String
		Get
			Return _nota
		End Get
		Set(value As String)
			Dim changed As Boolean = False
			' Notes follow the same 255-character cap and forced-change rule as description.
			If value IsNot Nothing AndAlso value.Length > 255 Then
				value = value.Substring(0, 255)
				changed = True
			End If
			value = PropertyModify("nota", value)
			If value Is Nothing Then
				If _nota IsNot Nothing Then changed = True
			ElseIf Not value.Equals(_nota) Then
				changed = True
			End If
			If changed Then
				_nota = value
				PropertyHasChanged("nota")
			End If
		End Set
	End Property

	<Runtime.Serialization.DataMember()>
	Public Overridable Property serverno As Integer
		Get
			Return _serverno
		End Get
		Set(value As Integer)
			Dim changed As Boolean = False
			' There is no range check on serverno here; any Integer returned by PropertyModify is
			' stored.
			value = PropertyModify("serverno", value)
			If _serverno <> value Then changed = True
			If changed Then
				_serverno = value
				PropertyHasChanged("serverno")
			End If
		End Set
	End Property

	<Runtime.Serialization.DataMember()>
	Public Overridable Property useredit As Integer
		Get
			Return _useredit
		End Get
		Set(value As Integer)
			Dim changed As Boolean = False
			value = PropertyModify("useredit", value)
			If _useredit <> value Then changed = True
			If changed Then
				_useredit = value
				PropertyHasChanged("useredit")
			End If
		End Set
	End Property


#End Region

#Region "Serialisation"

	''' <summary>
	''' Lists all eight columns with their .NET types, with editdate as a nullable Date. The map is
	''' rebuilt on every call.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
		Dim dict = New Dictionary(Of String, Type)(8)
		Dim T As Type = Nothing
		T = GetType(Integer) : dict.Add("courseno", T)
		T = GetType(Integer) : dict.Add("branchno", T)
		T = GetType(String) : dict.Add("coursecode", T)
		T = GetType(String) : dict.Add("description", T)
		T = GetType(Date?) : dict.Add("editdate", T)
		T = GetType(String) : dict.Add("nota", T)
		T = GetType(Integer) : dict.Add("serverno", T)
		T = GetType(Integer) : dict.Add("useredit", T)
		Return dict
	End Function

	Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		Return DDbase.SanitizeDictionary(_Fields(), dict)
	End Function

	Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
		' With sanitize False, raw values go straight to CType, so each must already convert to
		' its field type.
		If sanitize = True Then dict = _SanitizeDictionary(dict)
		Dim obj As Object = Nothing
		' Direct field writes skip the setters' length caps and notifications. Absent keys keep
		' current values, so a dictionary holding only courseno changes nothing else. DBNull
		' yields 0 for Integer fields.
		If dict.TryGetValue("courseno", obj) Then If obj Is DBNull.Value Then _courseno = Nothing Else _courseno = CType(obj, Integer)
		If dict.TryGetValue("branchno", obj) Then If obj Is DBNull.Value Then _branchno = Nothing Else _branchno = CType(obj, Integer)
		If dict.TryGetValue("coursecode", obj) Then If obj Is DBNull.Value Then _coursecode = Nothing Else _coursecode = CType(obj, String)
		If dict.TryGetValue("description", obj) Then If obj Is DBNull.Value Then _description = Nothing Else _description = CType(obj, String)
		If dict.TryGetValue("editdate", obj) Then If obj Is DBNull.Value Then _editdate = Nothing Else _editdate = CType(obj, Date?)
		If dict.TryGetValue("nota", obj) Then If obj Is DBNull.Value Then _nota = Nothing Else _nota = CType(obj, String)
		If dict.TryGetValue("serverno", obj) Then If obj Is DBNull.Value Then _serverno = Nothing Else _serverno = CType(obj, Integer)
		If dict.TryGetValue("useredit", obj) Then If obj Is DBNull.Value Then _useredit = Nothing Else _useredit = CType(obj, Integer)
	End Sub

	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		Dim dict = New Dictionary(Of String, Object)(8)
		' Boxes each field under its column name. An empty editdate boxes to Nothing rather than
		' DBNull, and _FromDictionary reads it back as Nothing.
		dict.Add("courseno", _courseno)
		dict.Add("branchno", _branchno)
		dict.Add("coursecode", _coursecode)
		dict.Add("description", _description)
		dict.Add("editdate", _editdate)
		dict.Add("nota", _nota)
		dict.Add("serverno", _serverno)
		dict.Add("useredit", _useredit)
		Return dict
	End Function

	Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
		Dim i As Integer = Nothing
		' Each present column goes through its setter. A NULL integer column becomes 0, and a NULL
		' string or date becomes Nothing.
		If colidx.TryGetValue("courseno", i) Then If reader.IsDBNull(i) Then courseno = Nothing Else courseno = reader.GetInt32(i)
		If colidx.TryGetValue("branchno", i) Then If reader.IsDBNull(i) Then branchno = Nothing Else branchno = reader.GetInt32(i)
		If colidx.TryGetValue("coursecode", i) Then If reader.IsDBNull(i) Then coursecode = Nothing Else coursecode = reader.GetString(i)
		If colidx.TryGetValue("description", i) Then If reader.IsDBNull(i) Then description = Nothing Else description = reader.GetString(i)
		If colidx.TryGetValue("editdate", i) Then If reader.IsDBNull(i) Then editdate = Nothing Else editdate = reader.GetDateTime(i)
		If colidx.TryGetValue("nota", i) Then If reader.IsDBNull(i) Then nota = Nothing Else nota = reader.GetString(i)
		If colidx.TryGetValue("serverno", i) Then If reader.IsDBNull(i) Then serverno = Nothing Else serverno = reader.GetInt32(i)
		If colidx.TryGetValue("useredit", i) Then If reader.IsDBNull(i) Then useredit = Nothing Else useredit = reader.GetInt32(i)
	End Sub

#End Region

End Class
End Namespace
