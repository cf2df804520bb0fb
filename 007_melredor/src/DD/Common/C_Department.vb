' Maps one row of the C_DEPARTMENT table onto a serializable object with an integer key,
' departmentno, and one text column capped at 100 characters. The setters route values through
' PropertyModify and signal PropertyHasChanged only on a real change. The dictionary and
' data-reader loaders skip the setters and fill the fields directly. _ToDictionary and _Fields
' describe the same two columns, and the loaders read them back.
Imports melredor.DD.XPathHelper

Namespace DD.Common
	<Serializable()> _
	<System.Runtime.Serialization.DataContract()> _
	Public Class C_Department
		Inherits DDbase

		Private _departmentno As Integer

		<System.Runtime.Serialization.IgnoreDataMember()> _
		Public Overrides ReadOnly Property __table As String
			Get
				Return "C_DEPARTMENT"
			End Get
		End Property
		''' <summary>
		''' Uses the departmentno property, so assigning the key also runs PropertyModify and the
		''' change notice.
		''' </summary>
		<System.Runtime.Serialization.IgnoreDataMember()> _
		Public Overrides Property __primarykey() As Object
			Get
				Return departmentno
			End Get
			Set(ByVal Value As Object)
				departmentno = Value
			End Set
		End Property
		<System.Runtime.Serialization.IgnoreDataMember()> _
		Public Overrides ReadOnly Property __pkcolname As String
			Get
				Return "departmentno"
			End Get
		End Property
		Public ReadOnly Property departmentno_NiceID() As String
			Get
				Return departmentno.ToString
			End Get
		End Property
		<System.Runtime.Serialization.DataMember()> _
		Public Overridable Property departmentno() As Integer
			Get
				Return _departmentno
			End Get
			Set(ByVal value As Integer)
				' The comparison is made against the value returned by PropertyModify, not the
				' caller's original value.
				Dim changed As Boolean = False
				value = PropertyModify("departmentno", value)
				If Not _departmentno = value Then changed = True
				If changed Then
					_departmentno = value
					PropertyHasChanged("departmentno")
				End If
			End Set
		End Property

		Private _department As String
		<System.Runtime.Serialization.DataMember()> _
		Public Overridable Property department() As String
			Get
				Return _department
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
				' Text over 100 characters is cut to its first 100, and any cut counts as a
				' change. For example, 120 characters become 100, and a notice is raised even if
				' those 100 already match the stored text.
				If Not value Is Nothing AndAlso value.Length > 100 Then
					value = value.Substring(0, 100)
					changed = True
				End If
				value = PropertyModify("department", value)
				If value Is Nothing Then
					If Not _department Is Nothing Then changed = True
				ElseIf Not value.Equals(_department) Then
					changed = True
				End If
				If changed Then
					_department = value
					PropertyHasChanged("department")
				End If
			End Set
		End Property

		''' <summary>
		''' Lists each column with its CLR type and is rebuilt on each call. This is the schema
		''' passed to DDbase.SanitizeDictionary.
		''' </summary>
		Private Shared Function _Fields() As Dictionary(Of String, Type)
			Dim dict As New Dictionary(Of String, Type)(2)
			dict("departmentno") = GetType(Integer)
			dict("department") = GetType(String)
			Return dict
		End Function
		Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
			Return DDbase.SanitizeDictionary(_Fields(), dict)
		End Function
		''' <summary>
		''' Sets fields without the setters, so there is no 100-character cap and no change notice.
		''' An absent key leaves its field untouched, and DBNull yields 0 or Nothing.
		''' </summary>
		Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
			If sanitize Then
				dict = _SanitizeDictionary(dict)
			End If
			Dim o As Object = Nothing
			If dict.TryGetValue("departmentno", o) Then
				If o Is DBNull.Value Then
					_departmentno = 0
				Else
					_departmentno = CInt(o)
				End If
			End If
			If dict.TryGetValue("department", o) Then
				If o Is DBNull.Value Then
					_department = Nothing
				Else
					_department = CStr(o)
				End If
			End If
		End Sub
		''' <summary>
		''' A null department is emitted as Nothing rather than DBNull.
		''' </summary>
		Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
			Dim dict As New Dictionary(Of String, Object)(2)
			dict("departmentno") = _departmentno
			dict("department") = _department
			Return dict
		End Function
		''' <summary>
		''' Only columns listed in colidx are read. The rest keep their current field values, and
		''' GetInt32 and GetString expect columns already typed as integer and string.
		''' </summary>
		Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
			Dim idx As Integer = 0
			If colidx.TryGetValue("departmentno", idx) Then
				If reader.IsDBNull(idx) Then
					_departmentno = 0
				Else
					_departmentno = reader.GetInt32(idx)
				End If
			End If
			If colidx.TryGetValue("department", idx) Then
				If reader.IsDBNull(idx) Then
					_department = Nothing
				Else
					_department = reader.GetString(idx)
				End If
			End If
		End Sub
	End Class
End Namespace
