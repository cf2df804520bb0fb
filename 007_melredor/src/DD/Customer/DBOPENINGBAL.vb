' Maps one row of the DBOPENINGBAL table to an object with an integer key obdetailno, an integer
' custno and seven decimal amounts. Values come in through the property setters, through
' _FromDictionary, or through _FromSQLReader, and go out through _ToDictionary. Only the setters
' call PropertyModify and PropertyHasChanged; the two loaders write the backing fields directly,
' so they raise no change notification. Decimal setters clamp to the bounds from Main for a 12,2
' column unless _ddx reports loading, while the reader path caps only the upper end. The key and
' table name reach DDbase through the __table, __primarykey and __pkcolname overrides.
Imports System.Data
Imports System.Collections.Generic
Imports System.Runtime.Serialization

Namespace DD.Customer
	''' <summary>
	''' Members marked DataMember are serialized; the IgnoreDataMember metadata properties are left
	''' out.
	''' </summary>
	<Serializable>
	<DataContract>
	Public Class Dbopeningbal
		Inherits DDbase
		
		<System.Runtime.Serialization.IgnoreDataMember>
		Public Overrides ReadOnly Property __table() As String
			Get
				Return "DBOPENINGBAL"
			End Get
		End Property
		''' <summary>
		''' The primary key is exposed as Object but stored in obdetailno, so the setter also runs
		''' PropertyModify and PropertyHasChanged. CInt throws on an unconvertible value and rounds
		''' halves to even, so 7.5 becomes 8 and 6.5 becomes 6.
		''' </summary>
		<System.Runtime.Serialization.IgnoreDataMember>
		Public Overrides Property __primarykey() As Object
			Get
				Return obdetailno
			End Get
			Set(ByVal value As Object)
				obdetailno = CInt(value)
			End Set
		End Property
		''' <summary>
		''' This must match the key string used in _Fields, _FromDictionary, _ToDictionary and
		''' _FromSQLReader; renaming the column means changing all of them together.
		''' </summary>
		<System.Runtime.Serialization.IgnoreDataMember>
		Public Overrides ReadOnly Property __pkcolname() As String
			Get
				Return "obdetailno"
			End Get
		End Property
		''' <summary>
		''' Text form of the key, for example 42 gives "42"; reading it has no side effects.
		''' </summary>
		Public ReadOnly Property obdetailno_NiceID() As String
			Get
				Return obdetailno.ToString
			End Get
		End Property
		<DataMember>
		Public Overridable Property obdetailno() As Integer
			Get
				Return _obdetailno
			End Get
			Set(ByVal value As Integer)
				Dim propertyChanged As Boolean = False
				' PropertyModify runs before the comparison, so its result is what gets compared
				' and stored. Assigning the value already held raises no PropertyHasChanged.
				value = PropertyModify("obdetailno", value)
				If _obdetailno <> value Then
					propertyChanged = True
				End If
				If propertyChanged Then
					_obdetailno = value
					PropertyHasChanged("obdetailno")
				End If
			End Set
		End Property
		''' <summary>
		''' Backing field; the dictionary and reader loaders write it directly and skip the setter.
		''' </summary>
		Private _obdetailno As Integer
		<DataMember>
		Public Overridable Property currentamt() As Decimal
			Get
				Return _currentamt
			End Get
			Set(ByVal value As Decimal)
				Dim propertyChanged As Boolean = False
				' Values above the upper bound are replaced by the bound, except while _ddx exists
				' and is loading; in that case the out-of-range value is kept. With _ddx Nothing,
				' any value over the bound is stored as the bound itself.
				If value > Main.MaxValuePrecisionScale(12,2) Then
					If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12,2)
				End If
				' The lower bound follows the same rule, including the loading exemption.
				If value < Main.MinValuePrecisionScale(12,2) Then
					If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12,2)
				End If
				' PropertyModify sees the already clamped value, and its result is not clamped
				' again.
				value = PropertyModify("currentamt", value)
				If _currentamt <> value Then
					propertyChanged = True
				End If
				If propertyChanged Then
					_currentamt = value
					PropertyHasChanged("currentamt")
				End If
			End Set
		End Property
		Private _currentamt As Decimal
		<DataMember>
		Public Overridable Property custno() As Integer
			Get
				Return _custno
			End Get
			Set(ByVal value As Integer)
				Dim propertyChanged As Boolean = False
				value = PropertyModify("custno", value)
				If _custno <> value Then
					propertyChanged = True
				End If
				If propertyChanged Then
					_custno = value
					PropertyHasChanged("custno")
				End If
			End Set
		End Property
		Private _custno As Integer
		<DataMember>
		Public Overridable Property days120() As Decimal
			Get
				Return _days120
			End Get
			Set(ByVal value As Decimal)
				Dim propertyChanged As Boolean = False
				' The days120 setter and the other aging amount setters repeat the currentamt
				' pattern: the same 12,2 bounds, the same loading exemption and the same change
				' check.
				If value > Main.MaxValuePrecisionScale(12,2) Then
					If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12,2)
				End If
				If value < Main.MinValuePrecisionScale(12,2) Then
					If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12,2)
				End If
				value = PropertyModify("days120", value)
				If _days120 <> value Then
					propertyChanged = True
				End If
				If propertyChanged Then
					_days120 = value
					PropertyHasChanged("days120")
				End If
			End Set
		End Property
		Private _days120 As Decimal
		<DataMember>
		Public Overridable Property days150() As Decimal
			Get
				Return _days150
			End Get
			Set(ByVal value As Decimal)
				Dim propertyChanged As Boolean = False
				If value > Main.MaxValuePrecisionScale(12,2) Then
					If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12,2)
				End If
				If value < Main.MinValuePrecisionScale(12,2) Then
					If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12,2)
				End If
				value = PropertyModify("days150", value)
				If _days150 <> value Then
					propertyChanged = True
				End If
				If propertyChanged Then
					_days150 = value
					PropertyHasChanged("days150")
				End If
			End Set
		End Property
		Private _days150 As Decimal
		<DataMember>
		Public Overridable Property days180plus() As Decimal
			Get
				Return _days180plus
			End Get
			Set(ByVal value As Decimal)
				Dim propertyChanged As Boolean = False
				If value > Main.MaxValuePrecisionScale(12,2) Then
					If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12,2)
				End If
				If value < Main.MinValuePrecisionScale(12,2) Then
					If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12,2)
				End If
				value = PropertyModify("days180plus", value)
				If _days180plus <> value Then
					propertyChanged = True
				End If
				If propertyChanged Then
					_days180plus = value
					PropertyHasChanged("days180plus")
				End If
			End Set
		End Property
		Private _days180plus As Decimal
		<DataMember>
		Public Overridable Property days30() As Decimal
			Get
				Return _days30
			End Get
			Set(ByVal value As Decimal)
				Dim propertyChanged As Boolean = False
				If value > Main.MaxValuePrecisionScale(12,2) Then
					If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12,2)
				End If
				If value < Main.MinValuePrecisionScale(12,2) Then
					If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12,2)
				End If
				value = PropertyModify("days30", value)
				If _days30 <> value Then
					propertyChanged = True
				End If
				If propertyChanged Then
					_days30 = value
					PropertyHasChanged("days30")
				End If
			End Set
		End Property
		Private _days30 As Decimal
		<DataMember>
		Public Overridable Property days60() As Decimal
			Get
				Return _days60
			End Get
			Set(ByVal value As Decimal)
				Dim propertyChanged As Boolean = False
				If value > Main.MaxValuePrecisionScale(12,2) Then
					If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12,2)
				End If
				If value < Main.MinValuePrecisionScale(12,2) Then
					If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12,2)
				End If
				value = PropertyModify("days60", value)
				If _days60 <> value Then
					propertyChanged = True
				End If
				If propertyChanged Then
					_days60 = value
					PropertyHasChanged("days60")
				End If
			End Set
		End Property
		Private _days60 As Decimal
		<DataMember>
		Public Overridable Property days90() As Decimal
			Get
				Return _days90
			End Get
			Set(ByVal value As Decimal)
				Dim propertyChanged As Boolean = False
				If value > Main.MaxValuePrecisionScale(12,2) Then
					If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12,2)
				End If
				If value < Main.MinValuePrecisionScale(12,2) Then
					If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12,2)
				End If
				value = PropertyModify("days90", value)
				If _days90 <> value Then
					propertyChanged = True
				End If
				If propertyChanged Then
					_days90 = value
					PropertyHasChanged("days90")
				End If
			End Set
		End Property
		Private _days90 As Decimal
		''' <summary>
		''' Builds a name-to-type map of all nine columns on each call; the initial capacity of 9
		''' matches the entries. It is used only to feed DDbase.SanitizeDictionary.
		''' </summary>
		Private Shared Function _Fields() As Generic.Dictionary(Of String, Type)
			Dim fields As New Generic.Dictionary(Of String, Type)(9)
			fields("obdetailno")=GetType(Integer)
			fields("currentamt")=GetType(Decimal)
			fields("custno")=GetType(Integer)
			fields("days120")=GetType(Decimal)
			fields("days150")=GetType(Decimal)
			fields("days180plus")=GetType(Decimal)
			fields("days30")=GetType(Decimal)
			fields("days60")=GetType(Decimal)
			fields("days90")=GetType(Decimal)
			Return fields
		End Function
		''' <summary>
		''' Passes this class's field map and the caller's dictionary to DDbase.SanitizeDictionary
		''' and returns that result.
		''' </summary>
		Public Shared Function _SanitizeDictionary(ByVal dict As Generic.Dictionary(Of String, Object)) As Generic.Dictionary(Of String, Object)
			Return DDbase.SanitizeDictionary(_Fields, dict)
		End Function
		''' <summary>
		''' Only keys present in dict are assigned, and missing keys leave the current values
		''' untouched. Sanitizing, when requested, happens before any field is read. Fields are
		''' written directly, so there is no PropertyModify call, no clamping and no change
		''' notification.
		''' </summary>
		Public Overrides Sub _FromDictionary(ByVal dict As Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
			If sanitize Then dict = _SanitizeDictionary(dict)
			Dim tmp As Object = Nothing
'obdetailno
			If dict.TryGetValue("obdetailno", tmp) Then
				' DBNull becomes 0, as it does for every column below.
				If tmp Is DBNull.Value Then
					_obdetailno = 0
				Else
					' CInt rounds halves to even, so 2.5 becomes 2 and 3.5 becomes 4. A Nothing
					' value, as opposed to DBNull, converts to 0.
					_obdetailno = CInt(tmp)
				End If
			End If
'currentamt
			If dict.TryGetValue("currentamt", tmp) Then
				If tmp Is DBNull.Value Then
					_currentamt = 0
				Else
					' Unlike the setter and the reader path, no range check is applied here, so an
					' amount beyond the 12,2 bounds is stored as given.
					_currentamt = CDec(tmp)
				End If
			End If
'custno
			If dict.TryGetValue("custno", tmp) Then
				If tmp Is DBNull.Value Then
					_custno = 0
				Else
					_custno = CInt(tmp)
				End If
			End If
'days120
			If dict.TryGetValue("days120", tmp) Then
				If tmp Is DBNull.Value Then
					_days120 = 0
				Else
					_days120 = CDec(tmp)
				End If
			End If
'days150
			If dict.TryGetValue("days150", tmp) Then
				If tmp Is DBNull.Value Then
					_days150 = 0
				Else
					_days150 = CDec(tmp)
				End If
			End If
'days180plus
			If dict.TryGetValue("days180plus", tmp) Then
				If tmp Is DBNull.Value Then
					_days180plus = 0
				Else
					_days180plus = CDec(tmp)
				End If
			End If
'days30
			If dict.TryGetValue("days30", tmp) Then
				If tmp Is DBNull.Value Then
					_days30 = 0
				Else
					_days30 = CDec(tmp)
				End If
			End If
'days60
			If dict.TryGetValue("days60", tmp) Then
				If tmp Is DBNull.Value Then
					_days60 = 0
				Else
					_days60 = CDec(tmp)
				End If
			End If
'days90
			If dict.TryGetValue("days90", tmp) Then
				If tmp Is DBNull.Value Then
					_days90 = 0
				Else
					_days90 = CDec(tmp)
				End If
			End If
		End Sub
		''' <summary>
		''' Copies all nine backing fields under the same keys that _FromDictionary reads, so
		''' feeding the result back restores the same values. A zero is written as 0, never as
		''' DBNull.
		''' </summary>
		Public Overrides Function _ToDictionary() As Generic.Dictionary(Of String, Object)
			Dim dict As New Generic.Dictionary(Of String, Object)(9)
'obdetailno
			dict("obdetailno") = _obdetailno
'currentamt
			dict("currentamt") = _currentamt
'custno
			dict("custno") = _custno
'days120
			dict("days120") = _days120
'days150
			dict("days150") = _days150
'days180plus
			dict("days180plus") = _days180plus
'days30
			dict("days30") = _days30
'days60
			dict("days60") = _days60
'days90
			dict("days90") = _days90
			Return dict
		End Function
		''' <summary>
		''' colidx maps column names to reader ordinals. A column missing from colidx leaves its
		''' field unchanged, so a partial select loads only the columns it returned. tmppos is
		''' reused for every lookup.
		''' </summary>
		Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
			Dim tmppos As Integer = 0
'obdetailno
			If colidx.TryGetValue("obdetailno", tmppos) Then
				If reader.IsDBNull(tmppos) Then
					_obdetailno = 0
				Else
					' The typed getter expects the column to already hold an Int32-compatible
					' value; the code does no conversion of its own.
					_obdetailno = reader.GetInt32(tmppos)
				End If
			End If
'currentamt
			If colidx.TryGetValue("currentamt", tmppos) Then
				If reader.IsDBNull(tmppos) Then
					_currentamt = 0
				Else
					' Math.Min caps only the upper side. A value below the lower bound is stored
					' unchanged, and _ddx._loading is not consulted here.
					_currentamt = Math.Min(reader.GetDecimal(tmppos), Main.MaxValuePrecisionScale(12,2))
				End If
			End If
'custno
			If colidx.TryGetValue("custno", tmppos) Then
				If reader.IsDBNull(tmppos) Then
					_custno = 0
				Else
					_custno = reader.GetInt32(tmppos)
				End If
			End If
'days120
			If colidx.TryGetValue("days120", tmppos) Then
				If reader.IsDBNull(tmppos) Then
					_days120 = 0
				Else
					_days120 = Math.Min(reader.GetDecimal(tmppos), Main.MaxValuePrecisionScale(12,2))
				End If
			End If
'days150
			If colidx.TryGetValue("days150", tmppos) Then
				If reader.IsDBNull(tmppos) Then
					_days150 = 0
				Else
					_days150 = Math.Min(reader.GetDecimal(tmppos), Main.MaxValuePrecisionScale(12,2))
				End If
			End If
'days180plus
			If colidx.TryGetValue("days180plus", tmppos) Then
				If reader.IsDBNull(tmppos) Then
					_days180plus = 0
				Else
					_days180plus = Math.Min(reader.GetDecimal(tmppos), Main.MaxValuePrecisionScale(12,2))
				End If
			End If
'days30
			If colidx.TryGetValue("days30", tmppos) Then
				If reader.IsDBNull(tmppos) Then
					_days30 = 0
				Else
					_days30 = Math.Min(reader.GetDecimal(tmppos), Main.MaxValuePrecisionScale(12,2))
				End If
			End If
'days60
			If colidx.TryGetValue("days60", tmppos) Then
				If reader.IsDBNull(tmppos) Then
					_days60 = 0
				Else
					_days60 = Math.Min(reader.GetDecimal(tmppos), Main.MaxValuePrecisionScale(12,2))
				End If
			End If
'days90
			If colidx.TryGetValue("days90", tmppos) Then
				If reader.IsDBNull(tmppos) Then
					' Because NULL becomes 0, a NULL amount and a zero amount cannot be told apart
					' after loading; this holds for every column this method reads.
					_days90 = 0
				Else
					' This is the last column read; a new column needs a matching block here as
					' well as in _Fields, _FromDictionary and _ToDictionary.
					_days90 = Math.Min(reader.GetDecimal(tmppos), Main.MaxValuePrecisionScale(12,2))
				End If
			End If
		End Sub
	End Class
End Namespace
