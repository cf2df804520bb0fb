#Region "Schema"

'<DDL>
'    <PKs>
'        <PK name="statusno" type="integer" />
'    </PKs>
'    <TABLE name="EMP_TRAININGCOMPLETIONSTATUS">
'        <COLUMN name="statusno" type="integer" required="true" />
'        <COLUMN name="completionstatus" type="string" size="80" required="false" />
'        <COLUMN name="editdate" type="date" required="false" />
'        <COLUMN name="nota" type="string" size="255" required="false" />
'        <COLUMN name="useredit" type="integer" required="true" />
'    </TABLE>
'</DDL>


#End Region

Imports melredor.DataModel

Namespace DD.Employee
''' <summary>
''' Holds one EMP_TRAININGCOMPLETIONSTATUS row as a change-tracked object on DDbase, keyed by the
''' integer statusno. Each setter trims strings to the column size in the schema block and passes
''' the value through PropertyModify. It calls PropertyHasChanged only when the stored value
''' changes. Rows come either from a data reader, which uses those setters, or from a dictionary,
''' which writes the backing fields directly. _ToDictionary emits the same keys that _Fields and
''' _FromDictionary use, so the two round-trip.
''' </summary>
<Serializable>
<Runtime.Serialization.DataContract()>
Public Class Emp_Trainingcompletionstatus
	Inherits DDbase

	Private _statusno As Integer
	Private _completionstatus As String
	Private _editdate As Date?
	Private _nota As String
	Private _useredit As Integer


#Region "Properties"

	<Runtime.Serialization.IgnoreDataMember>
	Public Overrides ReadOnly Property __table As String
		Get
			Return "EMP_TRAININGCOMPLETIONSTATUS"
		End Get
	End Property

	<Runtime.Serialization.IgnoreDataMember>
	Public Overrides Property __primarykey As Object
		Get
			Return statusno
		End Get
		Set(value As Object)
			' Goes through the statusno setter after an implicit Object-to-Integer conversion, so
			' a key set this way still passes PropertyModify and change reporting.
			statusno = value
		End Set
	End Property

	<Runtime.Serialization.IgnoreDataMember>
	Public Overrides ReadOnly Property __pkcolname As String
		Get
			Return "statusno"
		End Get
	End Property

	Public ReadOnly Property statusno_NiceID As String
		Get
			Return statusno.ToString
		End Get
	End Property

	<Runtime.Serialization.DataMember()>
	Public Overridable Property statusno As Integer
		Get
			Return _statusno
		End Get
		Set(value As Integer)
			Dim changed As Boolean = False
			' The result of PropertyModify, not the caller's value, is what gets compared and
			' stored.
			value = PropertyModify("statusno", value)
			If _statusno <> value Then changed = True
			If changed Then
				_statusno = value
				PropertyHasChanged("statusno")
			End If
		End Set
	End Property

	<Runtime.Serialization.DataMember()>
	Public Overridable Property completionstatus As String
		Get
			Return _completionstatus
		End Get
		Set(value As String)
			Dim changed As Boolean = False
			' Truncation to 80 characters forces a change on its own. A 90-character input whose
			' first 80 characters equal the stored text still raises PropertyHasChanged.
			If value IsNot Nothing AndAlso value.Length > 80 Then
				value = value.Substring(0, 80)
				changed = True
			End If
			value = PropertyModify("completionstatus", value)
			' The Nothing branch avoids calling Equals on Nothing. Nothing over Nothing is no
			' change, and an empty string counts as different from Nothing.
			If value Is Nothing Then
				If _completionstatus IsNot Nothing Then changed = True
			ElseIf Not value.Equals(_completionstatus) Then
				changed = True
			End If
			If changed Then
				_completionstatus = value
				PropertyHasChanged("completionstatus")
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
			' When both dates are empty there is no change. Otherwise Equals compares presence and
			' the full date, time included.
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
	''' Maps each column to its .NET type. A new dictionary is built per call and handed to
	''' DDbase.SanitizeDictionary.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
		Dim dict = New Dictionary(Of String, Type)(5)
		Dim T As Type = Nothing
		T = GetType(Integer) : dict.Add("statusno", T)
		T = GetType(String) : dict.Add("completionstatus", T)
		T = GetType(Date?) : dict.Add("editdate", T)
		T = GetType(String) : dict.Add("nota", T)
		T = GetType(Integer) : dict.Add("useredit", T)
		Return dict
	End Function

	Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		Return DDbase.SanitizeDictionary(_Fields(), dict)
	End Function

	Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
		If sanitize = True Then dict = _SanitizeDictionary(dict)
		Dim obj As Object = Nothing
		' Writes fields directly, bypassing truncation, PropertyModify and PropertyHasChanged. A
		' missing key leaves the field untouched, and DBNull gives 0 for Integer fields and
		' Nothing for strings and dates.
		If dict.TryGetValue("statusno", obj) Then If obj Is DBNull.Value Then _statusno = Nothing Else _statusno = CType(obj, Integer)
		If dict.TryGetValue("completionstatus", obj) Then If obj Is DBNull.Value Then _completionstatus = Nothing Else _completionstatus = CType(obj, String)
		If dict.TryGetValue("editdate", obj) Then If obj Is DBNull.Value Then _editdate = Nothing Else _editdate = CType(obj, Date?)
		If dict.TryGetValue("nota", obj) Then If obj Is DBNull.Value Then _nota = Nothing Else _nota = CType(obj, String)
		If dict.TryGetValue("useredit", obj) Then If obj Is DBNull.Value Then _useredit = Nothing Else _useredit = CType(obj, Integer)
	End Sub

	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		Dim dict = New Dictionary(Of String, Object)(5)
		dict.Add("statusno", _statusno)
		dict.Add("completionstatus", _completionstatus)
		dict.Add("editdate", _editdate)
		dict.Add("nota", _nota)
		dict.Add("useredit", _useredit)
		Return dict
	End Function

	''' <summary>
	''' colidx maps column names to reader ordinals, and columns not in it are skipped. Each value
	''' goes through its setter, so strings are capped and changes are reported. A NULL integer
	''' column becomes 0.
	''' </summary>
	Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
		Dim i As Integer = Nothing
		If colidx.TryGetValue("statusno", i) Then If reader.IsDBNull(i) Then statusno = Nothing Else statusno = reader.GetInt32(i)
		If colidx.TryGetValue("completionstatus", i) Then If reader.IsDBNull(i) Then completionstatus = Nothing Else completionstatus = reader.GetString(i)
		If colidx.TryGetValue("editdate", i) Then If reader.IsDBNull(i) Then editdate = Nothing Else editdate = reader.GetDateTime(i)
		If colidx.TryGetValue("nota", i) Then If reader.IsDBNull(i) Then nota = Nothing Else nota = reader.GetString(i)
		If colidx.TryGetValue("useredit", i) Then If reader.IsDBNull(i) Then useredit = Nothing Else useredit = reader.GetInt32(i)
	End Sub

#End Region

End Class
End Namespace
