' Maps one CRGROUPS row to an object with an integer key and a description of at most 255
' characters. Public setters pass each value through PropertyModify and call PropertyHasChanged
' only when the stored value differs. Loading from a dictionary or a data reader writes the
' backing fields directly, so it skips truncation, PropertyModify and notification. _ToDictionary
' emits the same two keys the loaders read.
Imports System.Runtime.Serialization


Namespace DD.Supplier
	<Serializable()>
	<DataContract()>
	Public Class Crgroups
		Inherits DDbase

		<IgnoreDataMember()>
		Public Overrides ReadOnly Property __table As String
			Get
				Return "CRGROUPS"
			End Get
		End Property
	
		''' <summary>
		''' Setting the generic key goes through the crgroupno setter, so the value must convert to
		''' Integer.
		''' </summary>
		<IgnoreDataMember()>
		Public Overrides Property __primarykey As Object
			Get
				Return crgroupno
			End Get
			Set(value As Object)
				crgroupno = CType(value, Integer)
			End Set
		End Property
	
		<IgnoreDataMember()>
		Public Overrides ReadOnly Property __pkcolname As String
			Get
				Return "crgroupno"
			End Get
		End Property
	
	
		Public ReadOnly Property crgroupno_NiceID As String
			Get
				Return crgroupno.ToString()
			End Get
		End Property
		Private _crgroupno As Integer
		<DataMember()>
		Public Overridable Property crgroupno As Integer
			Get
				Return _crgroupno
			End Get
			Set(value As Integer)
				Dim changed As Boolean = False
				' PropertyModify runs before the comparison, so its rewritten value is what gets
				' compared and stored.
				value = CInt(PropertyModify("crgroupno", value))
				If _crgroupno <> value Then changed = True
				If changed Then
					_crgroupno = value
					PropertyHasChanged("crgroupno")
				End If
			End Set
		End Property
	

		Private _description As String
		<DataMember()>
		Public Overridable Property description As String
			Get
				Return _description
			End Get
			Set(value As String)
				Dim changed As Boolean = False
				' A 300-character string keeps its first 255 characters, and the cut alone marks
				' the property as changed.
				If Not value Is Nothing AndAlso value.Length > 255 Then
					value = value.Substring(0, 255)
					changed = True
				End If
				value = CStr(PropertyModify("description", value))
				' Nothing counts as a change only if a description is already stored, and an equal
				' string raises no notification.
				If value Is Nothing Then
					If Not _description Is Nothing Then
					changed = True
					End If
				ElseIf Not value.Equals(_description) Then
					changed = True
				End If
				If changed Then
					_description = value
					PropertyHasChanged("description")
				End If
			End Set
		End Property
	
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim dict As Dictionary(Of String, Type) = New Dictionary(Of String, Type)(2)
            dict("crgroupno") = GetType(Integer)
            dict("description") = GetType(String)
            Return dict
        End Function
        ''' <summary>
        ''' Hands SanitizeDictionary the name-to-type map of both columns.
        ''' </summary>
        Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return SanitizeDictionary(_Fields(), dict)
        End Function
		Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
            If sanitize Then
                dict = _SanitizeDictionary(dict)
            End If
			Dim o As Object = Nothing
			If dict.TryGetValue("crgroupno", o) Then
				' DBNull sets the key to Nothing, which for an Integer is 0, and a missing key
				' keeps the current value.
				If o Is DBNull.Value Then
					_crgroupno = Nothing
				Else
					_crgroupno = CType(o, Integer)
				End If
			End If
			If dict.TryGetValue("description", o) Then
				If o Is DBNull.Value Then
					_description = Nothing
				Else
					_description = CType(o, String)
				End If
			End If
		End Sub
	
		Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
			Dim dict As Dictionary(Of String, Object) = New Dictionary(Of String, Object)(2)
			dict("crgroupno") = _crgroupno
			dict("description") = _description
			Return dict
		End Function
	
		Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
			Dim i As Integer = 0
			' Columns absent from colidx are left unchanged.
			If colidx.TryGetValue("crgroupno", i) Then
				If reader.IsDBNull(i) Then
					_crgroupno = Nothing
				Else
					_crgroupno = reader.GetInt32(i)
				End If
			End If
			If colidx.TryGetValue("description", i) Then
				If reader.IsDBNull(i) Then
					_description = Nothing
				Else
					_description = reader.GetString(i)
				End If
			End If
		End Sub
	
	End Class
End Namespace
