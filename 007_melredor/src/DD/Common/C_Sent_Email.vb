' Represents one C_SENT_EMAIL row, keyed by the integer sentemailno, holding a subject, recipient
' text, an optional sent time and a byte payload. Setters run each value through PropertyModify
' and raise PropertyHasChanged only when the stored value actually differs, except storage, which
' reports every assignment. _FromSQLReader and _FromDictionary fill the backing fields straight
' from a data reader or a name-keyed dictionary, without notifications. _ToDictionary returns the
' five fields under the same keys, with an empty sent time or payload as Nothing.
Imports melredor.DD.Common
Imports ServiceStack.Text
Imports System.Runtime.Serialization

Namespace DD.Common
<Serializable>
<DataContract>
Public Class C_Sent_Email
	Inherits DDbase

	<IgnoreDataMember>
	Public Overrides ReadOnly Property __table As String
		Get
			Return "C_SENT_EMAIL"
		End Get
	End Property
	''' <summary>
	''' Key access is routed through sentemailno, so setting it via __primarykey gets the same
	''' PropertyModify call and change notification as the typed property.
	''' </summary>
	<IgnoreDataMember>
	Public Overrides Property __primarykey As Object
		Get
			Return sentemailno
		End Get
		Set(ByVal value As Object)
			sentemailno = value
		End Set
	End Property
	<IgnoreDataMember>
	Public Overrides ReadOnly Property __pkcolname As String
		Get
			Return "sentemailno"
		End Get
	End Property

	Public ReadOnly Property sentemailno_NiceID As String
			Get
				Return sentemailno.ToString()
			End Get
	End Property

	Private _sentemailno As Integer
	<DataMember>
	Public Overridable Property sentemailno As Integer
		Get
			Return _sentemailno
		End Get
		Set(ByVal value As Integer)
			Dim changed As Boolean = False
			value = Me.PropertyModify("sentemailno", value)
			If (_sentemailno <> value) Then changed = True

			If changed Then
				_sentemailno = value
				PropertyHasChanged("sentemailno")
			End If
		End Set
	End Property

	Private _subject As String
	<DataMember>
	Public Overridable Property subject As String
		Get
			Return _subject
		End Get
		Set(ByVal value As String)
			Dim changed As Boolean = False
			' Subjects are cut to their first 255 characters, and the cut alone marks the field
			' changed, so a 400-character subject always raises PropertyHasChanged.
			If (Not value Is Nothing) AndAlso (value.Length > 255) Then
				value = value.Substring(0, 255)
				changed = True
			End If
			value = Me.PropertyModify("subject", value)
			If (value Is Nothing) Then
				If (Not _subject Is Nothing) Then changed = True
			Else
				If Not value.Equals(_subject) Then changed = True
			End If

			If changed Then
				_subject = value
				PropertyHasChanged("subject")
			End If
		End Set
	End Property

	Private _to_adr As String
	<DataMember>
	Public Overridable Property to_adr As String
		Get
			Return _to_adr
		End Get
		Set(ByVal value As String)
			Dim changed As Boolean = False
			' Same 255-character cap as subject; the value is then compared with ordinal string
			' Equals, so only an exact match suppresses the notification.
			If (Not value Is Nothing) AndAlso (value.Length > 255) Then
				value = value.Substring(0, 255)
				changed = True
			End If
			value = Me.PropertyModify("to_adr", value)
			If (value Is Nothing) Then
				If (Not _to_adr Is Nothing) Then changed = True
			Else
				If Not value.Equals(_to_adr) Then changed = True
			End If

			If changed Then
				_to_adr = value
				PropertyHasChanged("to_adr")
			End If
		End Set
	End Property

	Private _sent As Date?
	<DataMember>
	Public Overridable Property sent As Date?
		Get
			Return _sent
		End Get
		Set(ByVal value As Date?)
			Dim changed As Boolean = False
			value = Me.PropertyModify("sent", value)
			' An empty Date? and a filled one are checked separately; for two filled values Equals
			' compares the underlying DateTime, so times differing only by ticks still count as a
			' change.
			If value Is Nothing Then
				If (_sent IsNot Nothing) Then changed = True
			Else
				If Not value.Equals(_sent) Then changed = True
			End If

			If changed Then
				_sent = value
				PropertyHasChanged("sent")
			End If
		End Set
	End Property

	Private _storage As Byte()
	<DataMember>
	Public Overridable Property storage As Byte()
		Get
			Return _storage
		End Get
		Set(ByVal value As Byte())
			Dim changed As Boolean = False
			' No comparison is made for the byte array: changed is set unconditionally, so
			' assigning the same array, or Nothing over Nothing, still calls PropertyHasChanged.
			value = Me.PropertyModify("storage", value)
			changed = True

			If changed Then
				_storage = value
				PropertyHasChanged("storage")
			End If
		End Set
	End Property


	''' <summary>
	''' Lists the five field names with their declared types, the map that _SanitizeDictionary
	''' passes to DDbase.SanitizeDictionary.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
		Dim def = New Dictionary(Of String, Type)(5)
		def("sentemailno") = GetType(Integer)
		def("subject") = GetType(String)
		def("to_adr") = GetType(String)
		def("sent") = GetType(Date?)
		def("storage") = GetType(Byte())
		Return def
	End Function

	Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		Return DDbase.SanitizeDictionary(C_Sent_Email._Fields(), dict)
	End Function

	Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
		If sanitize Then
			dict = C_Sent_Email._SanitizeDictionary(dict)
		End If

		' Only keys present in dict are applied, so a partial dictionary leaves the other fields
		' as they were; DBNull clears a field to 0 or Nothing, and a sent value must convert
		' implicitly to Date?.
		Dim val As Object = Nothing
		If dict.TryGetValue("sentemailno", val) Then
			If val Is DBNull.Value Then
				_sentemailno = 0
			Else
				_sentemailno = val
			End If
		End If

		If dict.TryGetValue("subject", val) Then
			If val Is DBNull.Value Then
				_subject = Nothing
			Else
				_subject = val
			End If
		End If

		If dict.TryGetValue("to_adr", val) Then
			If val Is DBNull.Value Then
				_to_adr = Nothing
			Else
				_to_adr = val
			End If
		End If

		If dict.TryGetValue("sent", val) Then
			If val Is DBNull.Value Then
				_sent = Nothing
			Else
				_sent = val
			End If
		End If

		If dict.TryGetValue("storage", val) Then
			If val Is DBNull.Value Then
				_storage = Nothing
			Else
				_storage = val
			End If
		End If
	End Sub

	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		Dim dict = New Dictionary(Of String, Object)(5)

		dict("sentemailno") = _sentemailno
		dict("subject") = _subject
		dict("to_adr") = _to_adr
		dict("sent") = _sent
		dict("storage") = _storage

		Return dict
	End Function

	Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
		Dim i As Integer = 0

		If colidx.TryGetValue("sentemailno", i) Then
		  If reader.IsDBNull(i) Then
		    _sentemailno = 0
		  Else
		    _sentemailno = reader.GetInt32(i)
		  End If
		End If

		If colidx.TryGetValue("subject", i) Then
		  If reader.IsDBNull(i) Then
		    _subject = Nothing
		  Else
		    _subject = reader.GetString(i)
		  End If
		End If

		If colidx.TryGetValue("to_adr", i) Then
		  If reader.IsDBNull(i) Then
		    _to_adr = Nothing
		  Else
		    _to_adr = reader.GetString(i)
		  End If
		End If

		If colidx.TryGetValue("sent", i) Then
		  If reader.IsDBNull(i) Then
		    _sent = Nothing
		  Else
		    ' The column is read as a DateTime and stored in the nullable field; a NULL column
		    ' leaves _sent empty instead.
		    _sent = reader.GetDateTime(i)
		  End If
		End If

		If colidx.TryGetValue("storage", i) Then
		  If reader.IsDBNull(i) Then
		    _storage = Nothing
		  Else
		    ' GetValue returns the column as Object, which is converted implicitly to the Byte()
		    ' field, so the column must hold binary data.
		    _storage = reader.GetValue(i)
		  End If
		End If
	End Sub

End Class
End Namespace
