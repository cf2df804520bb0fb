' Maps one row of the C_DESIGNATION table onto a serializable object with an integer key,
' designationno, and one text column capped at 50 characters. Assignments through the properties
' pass through PropertyModify and raise PropertyHasChanged only when the stored value differs. The
' dictionary and data-reader loaders bypass those setters and write the fields directly. _Fields
' and _ToDictionary use the same two column names that the loaders look up.
Imports melredor.DD.XPathHelper

Namespace DD.Common
	<Serializable()> _
	<System.Runtime.Serialization.DataContract()> _
	Public Class C_Designation
		Inherits DDbase

		Private _designationno As Integer

		<System.Runtime.Serialization.IgnoreDataMember()> _
		Public Overrides ReadOnly Property __table As String
			Get
				Return "C_DESIGNATION"
			End Get
		End Property
		''' <summary>
		''' Delegates to the designationno property, so setting the key goes through the same
		''' PropertyModify step and notice.
		''' </summary>
		<System.Runtime.Serialization.IgnoreDataMember()> _
		Public Overrides Property __primarykey() As Object
			Get
				Return designationno
			End Get
			Set(ByVal Value As Object)
				designationno = Value
			End Set
		End Property
		<System.Runtime.Serialization.IgnoreDataMember()> _
		Public Overrides ReadOnly Property __pkcolname As String
			Get
				Return "designationno"
			End Get
		End Property
		Public ReadOnly Property designationno_NiceID() As String
			Get
				Return designationno.ToString
			End Get
		End Property
		<System.Runtime.Serialization.DataMember()> _
		Public Overridable Property designationno() As Integer
			Get
				Return _designationno
			End Get
			Set(ByVal value As Integer)
				' Equality is tested on the value PropertyModify returns, so an unchanged result
				' raises no notice.
				Dim changed As Boolean = False
				value = PropertyModify("designationno", value)
				If Not _designationno = value Then changed = True
				If changed Then
					_designationno = value
					PropertyHasChanged("designationno")
				End If
			End Set
		End Property

		Private _designation As String
		<System.Runtime.Serialization.DataMember()> _
		Public Overridable Property designation() As String
			Get
				Return _designation
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
				' A 60-character value keeps only its first 50 characters and is flagged as
				' changed because of the cut, whatever the stored text is.
				If Not value Is Nothing AndAlso value.Length > 50 Then
					value = value.Substring(0, 50)
					changed = True
				End If
				value = PropertyModify("designation", value)
				' The Nothing case avoids calling Equals on a null reference. Nothing replacing a
				' non-null value counts as a change.
				If value Is Nothing Then
					If Not _designation Is Nothing Then changed = True
				ElseIf Not value.Equals(_designation) Then
					changed = True
				End If
				If changed Then
					_designation = value
					PropertyHasChanged("designation")
				End If
			End Set
		End Property

		''' <summary>
		''' The column-name-to-type map, freshly built each time, is what DDbase.SanitizeDictionary
		''' checks the incoming dictionary against.
		''' </summary>
		Private Shared Function _Fields() As Dictionary(Of String, Type)
			Dim dict As New Dictionary(Of String, Type)(2)
			dict("designationno") = GetType(Integer)
			dict("designation") = GetType(String)
			Return dict
		End Function
		Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
			Return DDbase.SanitizeDictionary(_Fields(), dict)
		End Function
		''' <summary>
		''' Assigns the fields directly, so values longer than 50 characters are kept in full and no
		''' change notice is raised. Keys that are absent are ignored, and DBNull maps to 0 or
		''' Nothing.
		''' </summary>
		Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
			If sanitize Then
				dict = _SanitizeDictionary(dict)
			End If
			Dim o As Object = Nothing
			If dict.TryGetValue("designationno", o) Then
				If o Is DBNull.Value Then
					_designationno = 0
				Else
					_designationno = CInt(o)
				End If
			End If
			If dict.TryGetValue("designation", o) Then
				If o Is DBNull.Value Then
					_designation = Nothing
				Else
					_designation = CStr(o)
				End If
			End If
		End Sub
		''' <summary>
		''' Nulls are returned as Nothing, not DBNull.
		''' </summary>
		Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
			Dim dict As New Dictionary(Of String, Object)(2)
			dict("designationno") = _designationno
			dict("designation") = _designation
			Return dict
		End Function
		''' <summary>
		''' Reads only the columns that colidx names. GetInt32 and GetString do no conversion, so
		''' the column types must already match.
		''' </summary>
		Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
			Dim idx As Integer = 0
			If colidx.TryGetValue("designationno", idx) Then
				If reader.IsDBNull(idx) Then
					_designationno = 0
				Else
					_designationno = reader.GetInt32(idx)
				End If
			End If
			If colidx.TryGetValue("designation", idx) Then
				If reader.IsDBNull(idx) Then
					_designation = Nothing
				Else
					_designation = reader.GetString(idx)
				End If
			End If
		End Sub
	End Class
End Namespace
