' Holds one DBEQUIPMENTINUSE row with seven columns: three integers, two nullable dates and two
' strings, keyed by dbeqinno. Each property setter passes the incoming value through
' PropertyModify and stores whatever comes back. It calls PropertyHasChanged only when the stored
' value actually differs. _FromDictionary and _FromSQLReader write the backing fields directly, so
' loading runs no PropertyModify, no change notification and no string truncation. _ToDictionary
' exports the same seven keys that _Fields declares, which lets a dictionary round-trip through
' _FromDictionary.
Namespace DD.Customer
	<Serializable(), Runtime.Serialization.DataContractAttribute> _
	Public Class Dbequipmentinuse
	Inherits melredor.DDbase

		<DebuggerNonUserCode()> _
		Public Sub New()

		End Sub


		<Runtime.Serialization.IgnoreDataMember> _
		Public Overrides ReadOnly Property __table() As String
			Get
				Return "DBEQUIPMENTINUSE"
			End Get
		End Property

		''' <summary>
		''' Goes through the dbeqinno property, so setting the key runs PropertyModify and change
		''' notification. CInt turns Nothing into 0 and throws for non-numeric text.
		''' </summary>
		<Runtime.Serialization.IgnoreDataMember> _
		Public Overrides Property __primarykey() As Object
			Get
				Return Me.dbeqinno
			End Get
			Set(ByVal value As Object)
				Me.dbeqinno = CInt(value)
			End Set
		End Property

		<Runtime.Serialization.IgnoreDataMember> _
		Public Overrides ReadOnly Property __pkcolname() As String
			Get
				Return "dbeqinno"
			End Get
		End Property

		''' <summary>
		''' Carries no DataMember attribute, so DataContract serialization leaves it out even though
		''' it is public.
		''' </summary>
		Public ReadOnly Property dbeqinno_NiceID() As String
			Get
				Return Me.dbeqinno.ToString()
			End Get
		End Property
		<Runtime.Serialization.DataMember()> _
		Public Overridable Property dbeqinno() As Integer
			Get
				Return _dbeqinno
			End Get
			Set(ByVal value As Integer)
				Dim haschanged As Boolean = False
				Dim oldv, newv As Object
				oldv = value
				' The object returned here is the value that gets compared and stored, so
				' PropertyModify can replace what the caller passed.
				newv = PropertyModify("dbeqinno", oldv)
				value = CInt(oldv)
				value = CInt(newv)
				' Notification fires only on a real difference, so assigning the current value
				' again is a silent no-op.
				If _dbeqinno <> value Then
					haschanged = True
				End If

				If haschanged Then
					_dbeqinno = value
					PropertyHasChanged("dbeqinno")
				End If
			End Set
		End Property
		<Runtime.Serialization.DataMember()> _
		Public Overridable Property datebought() As Nullable(Of Date)
			Get
				Return _datebought
			End Get
			Set(ByVal value As Nullable(Of Date))
				Dim haschanged As Boolean = False
				Dim oldv, newv As Object
				oldv = value
				newv = PropertyModify("datebought", oldv)
				value = CType(oldv, Nullable(Of Date))
				value = CType(newv, Nullable(Of Date))
				' Nothing and a date are compared separately: Nothing to Nothing is no change, and
				' a date is compared by value against the stored nullable.
				If value Is Nothing Then
					If _datebought IsNot Nothing Then
						haschanged = True
					End If
				Else
					If Not value.Equals(_datebought) Then
						haschanged = True
					End If
				End If

				If haschanged Then
					_datebought = value
					PropertyHasChanged("datebought")
				End If
			End Set
		End Property
		<Runtime.Serialization.DataMember()> _
		Public Overridable Property dateexpire() As Nullable(Of Date)
			Get
				Return _dateexpire
			End Get
			Set(ByVal value As Nullable(Of Date))
				Dim haschanged As Boolean = False
				Dim oldv, newv As Object
				oldv = value
				newv = PropertyModify("dateexpire", oldv)
				value = CType(oldv, Nullable(Of Date))
				value = CType(newv, Nullable(Of Date))
				If value Is Nothing Then
					If _dateexpire IsNot Nothing Then
						haschanged = True
					End If
				Else
					If Not value.Equals(_dateexpire) Then
						haschanged = True
					End If
				End If

				If haschanged Then
					_dateexpire = value
					PropertyHasChanged("dateexpire")
				End If
			End Set
		End Property
		<Runtime.Serialization.DataMember()> _
		Public Overridable Property description() As String
			Get
				Return _description
			End Get
			Set(ByVal value As String)
				Dim haschanged As Boolean = False
				' Text longer than 80 characters keeps only its first 80. haschanged is forced
				' true, so PropertyHasChanged fires even when the stored value already equals the
				' truncated text.
				If Not value Is Nothing AndAlso value.Length > 80 Then
					value = value.Substring(0, 80)
					haschanged = True
				End If
				Dim oldv, newv As Object
				oldv = value
				newv = PropertyModify("description", oldv)
				value = CStr(oldv)
				value = CStr(newv)
				If value Is Nothing Then
					If _description IsNot Nothing Then
						haschanged = True
					End If
				Else
					If Not value.Equals(_description) Then
						haschanged = True
					End If
				End If

				If haschanged Then
					_description = value
					PropertyHasChanged("description")
				End If
			End Set
		End Property
		<Runtime.Serialization.DataMember()> _
		Public Overridable Property equipmentno() As Integer
			Get
				Return _equipmentno
			End Get
			Set(ByVal value As Integer)
				Dim haschanged As Boolean = False
				Dim oldv, newv As Object
				oldv = value
				newv = PropertyModify("equipmentno", oldv)
				value = CInt(oldv)
				value = CInt(newv)
				If _equipmentno <> value Then
					haschanged = True
				End If

				If haschanged Then
					_equipmentno = value
					PropertyHasChanged("equipmentno")
				End If
			End Set
		End Property
		<Runtime.Serialization.DataMember()> _
		Public Overridable Property nota() As String
			Get
				Return _nota
			End Get
			Set(ByVal value As String)
				Dim haschanged As Boolean = False
				' Same rule as description with a 255-character limit: a 300-character note keeps
				' characters 0 through 254, and a change is always reported.
				If Not value Is Nothing AndAlso value.Length > 255 Then
					value = value.Substring(0, 255)
					haschanged = True
				End If
				Dim oldv, newv As Object
				oldv = value
				newv = PropertyModify("nota", oldv)
				value = CStr(oldv)
				value = CStr(newv)
				If value Is Nothing Then
					If _nota IsNot Nothing Then
						haschanged = True
					End If
				Else
					If Not value.Equals(_nota) Then
						haschanged = True
					End If
				End If

				If haschanged Then
					_nota = value
					PropertyHasChanged("nota")
				End If
			End Set
		End Property
		<Runtime.Serialization.DataMember()> _
		Public Overridable Property stockno() As Integer
			Get
				Return _stockno
			End Get
			Set(ByVal value As Integer)
				Dim haschanged As Boolean = False
				Dim oldv, newv As Object
				oldv = value
				newv = PropertyModify("stockno", oldv)
				value = CInt(oldv)
				value = CInt(newv)
				If _stockno <> value Then
					haschanged = True
				End If

				If haschanged Then
					_stockno = value
					PropertyHasChanged("stockno")
				End If
			End Set
		End Property
		''' <summary>
		''' Builds a new name-to-type map on every call, listing the seven columns with their
		''' declared types for DDbase.SanitizeDictionary.
		''' </summary>
		Private Shared Function _Fields() As Dictionary(Of String, System.Type)
			Dim dict As New Dictionary(Of String, System.Type)(7)
			dict("dbeqinno") = GetType(Integer)
			dict("datebought") = GetType(Nullable(Of Date))
			dict("dateexpire") = GetType(Nullable(Of Date))
			dict("description") = GetType(String)
			dict("equipmentno") = GetType(Integer)
			dict("nota") = GetType(String)
			dict("stockno") = GetType(Integer)
			Return dict
		End Function
		Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
			Return DDbase.SanitizeDictionary(_Fields(), dict)
		End Function

		''' <summary>
		''' A key absent from dict leaves its field untouched, so a partial dictionary updates only
		''' the columns it names. Fields are set directly, so string limits are not applied here.
		''' </summary>
		Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
			If sanitize Then
				' The caller's dictionary is replaced by the sanitized result before any key is
				' read.
				dict = _SanitizeDictionary(dict)
			End If
			Dim o As Object = Nothing
			If dict.TryGetValue("dbeqinno", o) Then
				' DBNull maps to 0 for integer columns and to Nothing for dates and strings. A
				' plain Nothing also works, because CInt(Nothing) gives 0 and CType(Nothing,
				' Nullable(Of Date)) gives an empty date.
				If o Is DBNull.Value Then
					_dbeqinno = 0
				Else
					' CInt converts compatible values such as the string "12" to 12, but throws
					' InvalidCastException for text that is not numeric.
					_dbeqinno = CInt(o)
				End If
			End If
			If dict.TryGetValue("datebought", o) Then
				If o Is DBNull.Value Then
					_datebought = Nothing
				Else
					_datebought = CType(o, Nullable(Of Date))
				End If
			End If
			If dict.TryGetValue("dateexpire", o) Then
				If o Is DBNull.Value Then
					_dateexpire = Nothing
				Else
					_dateexpire = CType(o, Nullable(Of Date))
				End If
			End If
			If dict.TryGetValue("description", o) Then
				If o Is DBNull.Value Then
					_description = Nothing
				Else
					_description = CStr(o)
				End If
			End If
			If dict.TryGetValue("equipmentno", o) Then
				If o Is DBNull.Value Then
					_equipmentno = 0
				Else
					_equipmentno = CInt(o)
				End If
			End If
			If dict.TryGetValue("nota", o) Then
				If o Is DBNull.Value Then
					_nota = Nothing
				Else
					_nota = CStr(o)
				End If
			End If
			If dict.TryGetValue("stockno", o) Then
				If o Is DBNull.Value Then
					_stockno = 0
				Else
					_stockno = CInt(o)
				End If
			End If
		End Sub

		Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
			' Null dates and strings are written as Nothing rather than DBNull. _FromDictionary
			' reads them back as Nothing, so a round trip keeps null fields null.
			Dim dict As New Dictionary(Of String, Object)(7)
			dict("dbeqinno") = _dbeqinno
			dict("datebought") = _datebought
			dict("dateexpire") = _dateexpire
			dict("description") = _description
			dict("equipmentno") = _equipmentno
			dict("nota") = _nota
			dict("stockno") = _stockno
			Return dict
		End Function

		''' <summary>
		''' colidx maps column names to reader ordinals; a column missing from it leaves its field
		''' unchanged. The typed getters expect matching column types, for example GetInt32 for an
		''' int column.
		''' </summary>
		Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
			Dim i As Integer = 0
			If colidx.TryGetValue("dbeqinno", i) Then
				' IsDBNull must be checked first, because the typed getters throw on a null column
				' value.
				If reader.IsDBNull(i) Then
					_dbeqinno = 0
				Else
					_dbeqinno = reader.GetInt32(i)
				End If
			End If
			If colidx.TryGetValue("datebought", i) Then
				If reader.IsDBNull(i) Then
					_datebought = Nothing
				Else
					_datebought = reader.GetDateTime(i)
				End If
			End If
			If colidx.TryGetValue("dateexpire", i) Then
				If reader.IsDBNull(i) Then
					_dateexpire = Nothing
				Else
					_dateexpire = reader.GetDateTime(i)
				End If
			End If
			If colidx.TryGetValue("description", i) Then
				If reader.IsDBNull(i) Then
					_description = Nothing
				Else
					' Strings are stored as read without the 80-character cut the setter applies,
					' so loaded text can be longer than the limit.
					_description = reader.GetString(i)
				End If
			End If
			If colidx.TryGetValue("equipmentno", i) Then
				If reader.IsDBNull(i) Then
					_equipmentno = 0
				Else
					_equipmentno = reader.GetInt32(i)
				End If
			End If
			If colidx.TryGetValue("nota", i) Then
				If reader.IsDBNull(i) Then
					_nota = Nothing
				Else
					_nota = reader.GetString(i)
				End If
			End If
			If colidx.TryGetValue("stockno", i) Then
				If reader.IsDBNull(i) Then
					_stockno = 0
				Else
					_stockno = reader.GetInt32(i)
				End If
			End If
		End Sub

#Region " member variables "
		''' <summary>
		''' Backing fields start at 0 or Nothing for a new instance. The loaders write them
		''' directly, bypassing the property setters.
		''' </summary>
		Dim _dbeqinno As Integer
		Dim _datebought As Nullable(Of Date)
		Dim _dateexpire As Nullable(Of Date)
		Dim _description As String
		Dim _equipmentno As Integer
		Dim _nota As String
		Dim _stockno As Integer

#End Region

	End Class
End Namespace
