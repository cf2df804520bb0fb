' Maps one row of the C_DOCUMENT_IMAGE table onto a serializable object that holds a binary
' payload in bits, along with its name, description, short type code, tag, remote hash and
' ordering number, all keyed by the integer docimgno. The property setters cap each string at its
' column width, pass values through PropertyModify, and call PropertyHasChanged on a change. The
' bits setter, however, reports a change on every assignment. _FromDictionary and _FromSQLReader
' write the nine backing fields directly, without capping or notices. _ToDictionary emits the same
' nine keys that _Fields types and the loaders read.
Imports melredor.DD.XPathHelper

Namespace DD.Common
	<Serializable()> _
	<System.Runtime.Serialization.DataContract()> _
	Public Class C_Document_Image
		Inherits DDbase

		Private _docimgno As Integer

		<System.Runtime.Serialization.IgnoreDataMember()> _
		Public Overrides ReadOnly Property __table As String
			Get
				Return "C_DOCUMENT_IMAGE"
			End Get
		End Property
		''' <summary>
		''' Goes through the docimgno property, so assigning the key is subject to PropertyModify
		''' and raises a notice only when the number changes.
		''' </summary>
		<System.Runtime.Serialization.IgnoreDataMember()> _
		Public Overrides Property __primarykey() As Object
			Get
				Return docimgno
			End Get
			Set(ByVal Value As Object)
				docimgno = Value
			End Set
		End Property
		<System.Runtime.Serialization.IgnoreDataMember()> _
		Public Overrides ReadOnly Property __pkcolname As String
			Get
				Return "docimgno"
			End Get
		End Property
		Public ReadOnly Property docimgno_NiceID() As String
			Get
				Return docimgno.ToString
			End Get
		End Property
		<System.Runtime.Serialization.DataMember()> _
		Public Overridable Property docimgno() As Integer
			Get
				Return _docimgno
			End Get
			Set(ByVal value As Integer)
				' The comparison uses the value after PropertyModify, so a call that leaves the
				' stored number in place stays silent.
				Dim changed As Boolean = False
				value = PropertyModify("docimgno", value)
				If Not _docimgno = value Then changed = True
				If changed Then
					_docimgno = value
					PropertyHasChanged("docimgno")
				End If
			End Set
		End Property

		Private _name As String
		<System.Runtime.Serialization.DataMember()> _
		Public Overridable Property name() As String
			Get
				Return _name
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
				' The name is capped at 50 characters. For example, 70 characters become 50, and
				' the cut by itself counts as a change.
				If Not value Is Nothing AndAlso value.Length > 50 Then
					value = value.Substring(0, 50)
					changed = True
				End If
				value = PropertyModify("name", value)
				If value Is Nothing Then
					If Not _name Is Nothing Then changed = True
				ElseIf Not value.Equals(_name) Then
					changed = True
				End If
				If changed Then
					_name = value
					PropertyHasChanged("name")
				End If
			End Set
		End Property
		Private _description As String
		<System.Runtime.Serialization.DataMember()> _
		Public Overridable Property description() As String
			Get
				Return _description
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
				' The description is capped at 255 characters, and a truncated value is always
				' treated as changed.
				If Not value Is Nothing AndAlso value.Length > 255 Then
					value = value.Substring(0, 255)
					changed = True
				End If
				value = PropertyModify("description", value)
				' Nothing is compared separately, and non-null text uses case-sensitive ordinal
				' String.Equals against the stored description.
				If value Is Nothing Then
					If Not _description Is Nothing Then changed = True
				ElseIf Not value.Equals(_description) Then
					changed = True
				End If
				If changed Then
					_description = value
					PropertyHasChanged("description")
				End If
			End Set
		End Property
		Private _bits() As Byte
		<System.Runtime.Serialization.DataMember()> _
		Public Overridable Property bits() As Byte()
			Get
				Return _bits
			End Get
			Set(ByVal value As Byte())
				' The byte array is never compared with the stored one, so every assignment, even
				' of the same array or of Nothing, replaces the field and calls
				' PropertyHasChanged.
				Dim changed As Boolean = False
				value = PropertyModify("bits", value)
				changed = True
				If changed Then
					_bits = value
					PropertyHasChanged("bits")
				End If
			End Set
		End Property
		Private _is_image As Boolean
		<System.Runtime.Serialization.DataMember()> _
		Public Overridable Property is_image() As Boolean
			Get
				Return _is_image
			End Get
			Set(ByVal value As Boolean)
				' The flag raises a notice only when the Boolean actually flips after
				' PropertyModify.
				Dim changed As Boolean = False
				value = PropertyModify("is_image", value)
				If Not _is_image = value Then changed = True
				If changed Then
					_is_image = value
					PropertyHasChanged("is_image")
				End If
			End Set
		End Property
		Private _type As String
		<System.Runtime.Serialization.DataMember()> _
		Public Overridable Property type() As String
			Get
				Return _type
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
				' The type column holds at most 4 characters. For example, a 5-character value
				' keeps its first 4, and that cut marks a change.
				If Not value Is Nothing AndAlso value.Length > 4 Then
					value = value.Substring(0, 4)
					changed = True
				End If
				value = PropertyModify("type", value)
				If value Is Nothing Then
					If Not _type Is Nothing Then changed = True
				ElseIf Not value.Equals(_type) Then
					changed = True
				End If
				If changed Then
					_type = value
					PropertyHasChanged("type")
				End If
			End Set
		End Property
		Private _tag As String
		<System.Runtime.Serialization.DataMember()> _
		Public Overridable Property tag() As String
			Get
				Return _tag
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
				' The tag is cut to 255 characters, with the same Nothing and equality handling as
				' the other text columns.
				If Not value Is Nothing AndAlso value.Length > 255 Then
					value = value.Substring(0, 255)
					changed = True
				End If
				value = PropertyModify("tag", value)
				If value Is Nothing Then
					If Not _tag Is Nothing Then changed = True
				ElseIf Not value.Equals(_tag) Then
					changed = True
				End If
				If changed Then
					_tag = value
					PropertyHasChanged("tag")
				End If
			End Set
		End Property
		Private _web_remotehash As String
		<System.Runtime.Serialization.DataMember()> _
		Public Overridable Property web_remotehash() As String
			Get
				Return _web_remotehash
			End Get
			Set(ByVal value As String)
				Dim changed As Boolean = False
				' The remote hash is stored as text of up to 255 characters. Longer input is
				' truncated and flagged as changed.
				If Not value Is Nothing AndAlso value.Length > 255 Then
					value = value.Substring(0, 255)
					changed = True
				End If
				value = PropertyModify("web_remotehash", value)
				If value Is Nothing Then
					If Not _web_remotehash Is Nothing Then changed = True
				ElseIf Not value.Equals(_web_remotehash) Then
					changed = True
				End If
				If changed Then
					_web_remotehash = value
					PropertyHasChanged("web_remotehash")
				End If
			End Set
		End Property
		Private _orderer As Integer
		<System.Runtime.Serialization.DataMember()> _
		Public Overridable Property orderer() As Integer
			Get
				Return _orderer
			End Get
			Set(ByVal value As Integer)
				' Like the key, the integer orderer is compared after PropertyModify, and a notice
				' is raised only when the value differs.
				Dim changed As Boolean = False
				value = PropertyModify("orderer", value)
				If Not _orderer = value Then changed = True
				If changed Then
					_orderer = value
					PropertyHasChanged("orderer")
				End If
			End Set
		End Property

		''' <summary>
		''' Types every column for DDbase.SanitizeDictionary. bits is typed as Byte() and is_image
		''' as Boolean, and a new map is built per call.
		''' </summary>
		Private Shared Function _Fields() As Dictionary(Of String, Type)
			Dim dict As New Dictionary(Of String, Type)(9)
			dict("docimgno") = GetType(Integer)
			dict("name") = GetType(String)
			dict("description") = GetType(String)
			dict("bits") = GetType(Byte())
			dict("is_image") = GetType(Boolean)
			dict("type") = GetType(String)
			dict("tag") = GetType(String)
			dict("web_remotehash") = GetType(String)
			dict("orderer") = GetType(Integer)
			Return dict
		End Function
		Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
			Return DDbase.SanitizeDictionary(_Fields(), dict)
		End Function
		''' <summary>
		''' Fills fields without the setters, so there are no length caps, no PropertyModify step
		''' and no notices. Missing keys leave fields as they were. When sanitize is True, the input
		''' is first run through _SanitizeDictionary.
		''' </summary>
		Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
			If sanitize Then
				dict = _SanitizeDictionary(dict)
			End If
			Dim o As Object = Nothing
			If dict.TryGetValue("docimgno", o) Then
				If o Is DBNull.Value Then
					_docimgno = 0
				Else
					_docimgno = CInt(o)
				End If
			End If
			If dict.TryGetValue("name", o) Then
				If o Is DBNull.Value Then
					_name = Nothing
				Else
					_name = CStr(o)
				End If
			End If
			If dict.TryGetValue("description", o) Then
				If o Is DBNull.Value Then
					_description = Nothing
				Else
					_description = CStr(o)
				End If
			End If
			' CType requires the value to already be a Byte array and throws otherwise. DBNull
			' clears bits to Nothing.
			If dict.TryGetValue("bits", o) Then
				If o Is DBNull.Value Then
					_bits = Nothing
				Else
					_bits = CType(o, Byte())
				End If
			End If
			' DBNull becomes False. Any other value goes through CBool, which throws when the
			' value is not convertible.
			If dict.TryGetValue("is_image", o) Then
				If o Is DBNull.Value Then
					_is_image = False
				Else
					_is_image = CBool(o)
				End If
			End If
			If dict.TryGetValue("type", o) Then
				If o Is DBNull.Value Then
					_type = Nothing
				Else
					_type = CStr(o)
				End If
			End If
			If dict.TryGetValue("tag", o) Then
				If o Is DBNull.Value Then
					_tag = Nothing
				Else
					_tag = CStr(o)
				End If
			End If
			If dict.TryGetValue("web_remotehash", o) Then
				If o Is DBNull.Value Then
					_web_remotehash = Nothing
				Else
					_web_remotehash = CStr(o)
				End If
			End If
			If dict.TryGetValue("orderer", o) Then
				If o Is DBNull.Value Then
					_orderer = 0
				Else
					_orderer = CInt(o)
				End If
			End If
		End Sub
		''' <summary>
		''' Returns the array reference held in _bits along with the other fields. Null strings and
		''' a null bits array come out as Nothing rather than DBNull.
		''' </summary>
		Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
			Dim dict As New Dictionary(Of String, Object)(9)
			dict("docimgno") = _docimgno
			dict("name") = _name
			dict("description") = _description
			dict("bits") = _bits
			dict("is_image") = _is_image
			dict("type") = _type
			dict("tag") = _tag
			dict("web_remotehash") = _web_remotehash
			dict("orderer") = _orderer
			Return dict
		End Function
		''' <summary>
		''' colidx gives each column's ordinal, and columns it does not list are left untouched.
		''' DBNull maps to 0, Nothing or False depending on the field type.
		''' </summary>
		Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
			Dim idx As Integer = 0
			If colidx.TryGetValue("docimgno", idx) Then
				If reader.IsDBNull(idx) Then
					_docimgno = 0
				Else
					_docimgno = reader.GetInt32(idx)
				End If
			End If
			If colidx.TryGetValue("name", idx) Then
				If reader.IsDBNull(idx) Then
					_name = Nothing
				Else
					_name = reader.GetString(idx)
				End If
			End If
			If colidx.TryGetValue("description", idx) Then
				If reader.IsDBNull(idx) Then
					_description = Nothing
				Else
					_description = reader.GetString(idx)
				End If
			End If
			' The reader has no typed byte-array getter used here, so the raw value from GetValue
			' is cast to Byte(), which requires a binary column.
			If colidx.TryGetValue("bits", idx) Then
				If reader.IsDBNull(idx) Then
					_bits = Nothing
				Else
					_bits = CType(reader.GetValue(idx), Byte())
				End If
			End If
			' GetBoolean expects a column the provider reports as Boolean and does no conversion
			' from other types.
			If colidx.TryGetValue("is_image", idx) Then
				If reader.IsDBNull(idx) Then
					_is_image = False
				Else
					_is_image = reader.GetBoolean(idx)
				End If
			End If
			If colidx.TryGetValue("type", idx) Then
				If reader.IsDBNull(idx) Then
					_type = Nothing
				Else
					_type = reader.GetString(idx)
				End If
			End If
			If colidx.TryGetValue("tag", idx) Then
				If reader.IsDBNull(idx) Then
					_tag = Nothing
				Else
					_tag = reader.GetString(idx)
				End If
			End If
			If colidx.TryGetValue("web_remotehash", idx) Then
				If reader.IsDBNull(idx) Then
					_web_remotehash = Nothing
				Else
					_web_remotehash = reader.GetString(idx)
				End If
			End If
			If colidx.TryGetValue("orderer", idx) Then
				If reader.IsDBNull(idx) Then
					_orderer = 0
				Else
					_orderer = reader.GetInt32(idx)
				End If
			End If
		End Sub
	End Class
End Namespace
