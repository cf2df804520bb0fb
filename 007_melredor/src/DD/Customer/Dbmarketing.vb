' Holds one DBMARKETING row as an object with 22 typed values. It keeps them in sync with three
' other forms: a name-to-value dictionary, a data reader row, and DataContract serialization.
' Property setters route each incoming value through PropertyModify and call PropertyHasChanged
' only when the stored value actually differs. The decimal setters also clamp to a precision/scale
' range first, and the string setter truncates first. The dictionary and reader loaders instead
' write the backing fields directly, so those paths skip PropertyModify, the clamping and the
' change notification. The field names in _Fields, _ToDictionary and _FromDictionary are the same
' 22 keys, which lets a dictionary produced by one be consumed by the others.
Namespace DD.Customer
<Serializable()> _
<System.Runtime.Serialization.DataContract()> _
Public Class Dbmarketing
	Inherits DDbase

	#Region " Fields enums and defaults "

	#Region	" _SanitizeDictionary "
	''' <summary>
	''' Passes this class's name-to-type map from _Fields to the shared DDbase.SanitizeDictionary,
	''' so the result depends on those 22 keys and types; _FromDictionary calls this only when its
	''' sanitize flag is True.
	''' </summary>
	Public Overloads Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		Return DDbase.SanitizeDictionary(_Fields(), dict)
	End Function
	#End Region

#End Region


#Region " Properties "

	''' <summary>
	''' The DataContract serializer creates instances without running constructors, so any setup
	''' placed here would be skipped on that path; fields start at their type defaults (0, False,
	''' Nothing).
	''' </summary>
	<System.Diagnostics.DebuggerNonUserCode()> _
	Public Sub New()

	End Sub

	''' <summary>
	''' Marked IgnoreDataMember, like the other double-underscore members, so the table name, key
	''' and key column name are not serialized with the row data.
	''' </summary>
	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public Overloads Overrides ReadOnly Property __table() As String
		Get
			Return "DBMARKETING"
		End Get
	End Property
	
''' <summary>
''' Both accessors go through the marketingno property, so setting the key runs PropertyModify and
''' raises the change notice like any other edit; the Object value is converted to Integer on
''' assignment and throws if it can't be.
''' </summary>
<System.Runtime.Serialization.IgnoreDataMember()> _
	Public Overloads Overrides Property __primarykey() As Object
		Get
			Return marketingno
		End Get
		Set(ByVal Value As Object)
			marketingno = value
		End Set
	End Property

	''' <summary>
	''' Must stay equal to the marketingno key used in _Fields, _ToDictionary and _FromSQLReader,
	''' since the same name identifies the key column everywhere.
	''' </summary>
	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public Overloads Overrides ReadOnly Property __pkcolname() As String
		Get
			Return "marketingno"
		End Get
	End Property
	
	''' <summary>
	''' Formats the integer key with ToString, so an unsaved row whose key is still 0 yields "0"
	''' rather than an empty string.
	''' </summary>
	Public ReadOnly Property marketingno_NiceID() As String
		Get
			Return marketingno.ToString
		End Get
	End Property

	Private _marketingno As Integer
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property marketingno() As Integer
		Get
			Return _marketingno
		End Get
		Set(ByVal Value As Integer)
			' Every setter below follows this pattern: PropertyModify may replace the incoming
			' value, the result is compared with the stored one, and only a real difference stores
			' it and calls PropertyHasChanged, so assigning the current value again does nothing.
			Dim valueHasChanged As Boolean = False
			' PropertyModify runs before the comparison, so any change it makes to the value
			' decides whether a change is recorded.
			Value = PropertyModify("marketingno", Value)
			If _marketingno <> Value Then
				valueHasChanged = True
			End If
			If valueHasChanged Then
				_marketingno = Value
				PropertyHasChanged("marketingno")
			End If
		End Set
	End Property

	Private _branchno As Integer
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property branchno() As Integer
		Get
			Return _branchno
		End Get
		Set(ByVal Value As Integer)
			Dim valueHasChanged As Boolean = False
			Value = PropertyModify("branchno", Value)
			If _branchno <> Value Then
				valueHasChanged = True
			End If
			If valueHasChanged Then
				_branchno = Value
				PropertyHasChanged("branchno")
			End If
		End Set
	End Property

	Private _custno As Integer
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property custno() As Integer
		Get
			Return _custno
		End Get
		Set(ByVal Value As Integer)
			Dim valueHasChanged As Boolean = False
			Value = PropertyModify("custno", Value)
			If _custno <> Value Then
				valueHasChanged = True
			End If
			If valueHasChanged Then
				_custno = Value
				PropertyHasChanged("custno")
			End If
		End Set
	End Property

	Private _dateend As Date?
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property dateend() As Date?
		Get
			Return _dateend
		End Get
		Set(ByVal Value As Date?)
			' Nullable dates need two branches: clearing an empty value is not a change, clearing
			' a set value is, and a set value is compared by Equals on the nullable, which also
			' returns False when the stored side is empty.
			Dim valueHasChanged As Boolean = False
			Value = PropertyModify("dateend", Value)
			If Not Value.HasValue Then
				If _dateend.HasValue Then
					valueHasChanged = True
				End If
			Else
				' Example: stored Nothing and incoming 2020-01-01 gives Equals False, so the date
				' is stored and flagged; the same date twice gives True and nothing happens.
				If Not Value.Equals(_dateend) Then
					valueHasChanged = True
				End If
			End If
			If valueHasChanged Then
				_dateend = Value
				PropertyHasChanged("dateend")
			End If
		End Set
	End Property

	Private _datefollowup As Date?
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property datefollowup() As Date?
		Get
			Return _datefollowup
		End Get
		Set(ByVal Value As Date?)
			Dim valueHasChanged As Boolean = False
			Value = PropertyModify("datefollowup", Value)
			If Not Value.HasValue Then
				If _datefollowup.HasValue Then
					valueHasChanged = True
				End If
			Else
				If Not Value.Equals(_datefollowup) Then
					valueHasChanged = True
				End If
			End If
			If valueHasChanged Then
				_datefollowup = Value
				PropertyHasChanged("datefollowup")
			End If
		End Set
	End Property

	Private _datestart As Date?
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property datestart() As Date?
		Get
			Return _datestart
		End Get
		Set(ByVal Value As Date?)
			Dim valueHasChanged As Boolean = False
			Value = PropertyModify("datestart", Value)
			If Not Value.HasValue Then
				If _datestart.HasValue Then
					valueHasChanged = True
				End If
			Else
				If Not Value.Equals(_datestart) Then
					valueHasChanged = True
				End If
			End If
			If valueHasChanged Then
				_datestart = Value
				PropertyHasChanged("datestart")
			End If
		End Set
	End Property

	Private _editdate As Date?
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property editdate() As Date?
		Get
			Return _editdate
		End Get
		Set(ByVal Value As Date?)
			Dim valueHasChanged As Boolean = False
			Value = PropertyModify("editdate", Value)
			If Not Value.HasValue Then
				If _editdate.HasValue Then
					valueHasChanged = True
				End If
			Else
				If Not Value.Equals(_editdate) Then
					valueHasChanged = True
				End If
			End If
			If valueHasChanged Then
				_editdate = Value
				PropertyHasChanged("editdate")
			End If
		End Set
	End Property

	Private _empno As Integer
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property empno() As Integer
		Get
			Return _empno
		End Get
		Set(ByVal Value As Integer)
			Dim valueHasChanged As Boolean = False
			Value = PropertyModify("empno", Value)
			If _empno <> Value Then
				valueHasChanged = True
			End If
			If valueHasChanged Then
				_empno = Value
				PropertyHasChanged("empno")
			End If
		End Set
	End Property

	Private _endamount As Decimal
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property endamount() As Decimal
		Get
			Return _endamount
		End Get
		Set(ByVal Value As Decimal)
			Dim valueHasChanged As Boolean = False
			' Clamping is skipped while _ddx exists and reports _loading, so loaded values pass
			' through unchanged; otherwise a value above the 11,2 maximum is replaced by that
			' maximum.
			If Value > MaxValuePrecisionScale(11, 2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then Value = MaxValuePrecisionScale(11, 2)
			' The lower bound mirrors the upper one, and both run before PropertyModify, so
			' PropertyModify sees the clamped value and its own result is not clamped again.
			If Value < MinValuePrecisionScale(11, 2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then Value = MinValuePrecisionScale(11, 2)
			Value = PropertyModify("endamount", Value)
			If _endamount <> Value Then
				valueHasChanged = True
			End If
			If valueHasChanged Then
				_endamount = Value
				PropertyHasChanged("endamount")
			End If
		End Set
	End Property

	Private _estclosingdate As Date?
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property estclosingdate() As Date?
		Get
			Return _estclosingdate
		End Get
		Set(ByVal Value As Date?)
			Dim valueHasChanged As Boolean = False
			Value = PropertyModify("estclosingdate", Value)
			If Not Value.HasValue Then
				If _estclosingdate.HasValue Then
					valueHasChanged = True
				End If
			Else
				If Not Value.Equals(_estclosingdate) Then
					valueHasChanged = True
				End If
			End If
			If valueHasChanged Then
				_estclosingdate = Value
				PropertyHasChanged("estclosingdate")
			End If
		End Set
	End Property

	Private _estimateamount As Decimal
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property estimateamount() As Decimal
		Get
			Return _estimateamount
		End Get
		Set(ByVal Value As Decimal)
			Dim valueHasChanged As Boolean = False
			' Same 11,2 range and loading exception as endamount; the result is compared only
			' after clamping, so an out-of-range input that clamps to the stored value records no
			' change.
			If Value > MaxValuePrecisionScale(11, 2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then Value = MaxValuePrecisionScale(11, 2)
			If Value < MinValuePrecisionScale(11, 2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then Value = MinValuePrecisionScale(11, 2)
			Value = PropertyModify("estimateamount", Value)
			If _estimateamount <> Value Then
				valueHasChanged = True
			End If
			If valueHasChanged Then
				_estimateamount = Value
				PropertyHasChanged("estimateamount")
			End If
		End Set
	End Property

	Private _leadratingno As Integer
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property leadratingno() As Integer
		Get
			Return _leadratingno
		End Get
		Set(ByVal Value As Integer)
			Dim valueHasChanged As Boolean = False
			Value = PropertyModify("leadratingno", Value)
			If _leadratingno <> Value Then
				valueHasChanged = True
			End If
			If valueHasChanged Then
				_leadratingno = Value
				PropertyHasChanged("leadratingno")
			End If
		End Set
	End Property

	Private _leadstatusno As Integer
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property leadstatusno() As Integer
		Get
			Return _leadstatusno
		End Get
		Set(ByVal Value As Integer)
			Dim valueHasChanged As Boolean = False
			Value = PropertyModify("leadstatusno", Value)
			If _leadstatusno <> Value Then
				valueHasChanged = True
			End If
			If valueHasChanged Then
				_leadstatusno = Value
				PropertyHasChanged("leadstatusno")
			End If
		End Set
	End Property

	Private _mtype1no As Integer
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property mtype1no() As Integer
		Get
			Return _mtype1no
		End Get
		Set(ByVal Value As Integer)
			Dim valueHasChanged As Boolean = False
			Value = PropertyModify("mtype1no", Value)
			If _mtype1no <> Value Then
				valueHasChanged = True
			End If
			If valueHasChanged Then
				_mtype1no = Value
				PropertyHasChanged("mtype1no")
			End If
		End Set
	End Property

	Private _mtype2no As Integer
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property mtype2no() As Integer
		Get
			Return _mtype2no
		End Get
		Set(ByVal Value As Integer)
			Dim valueHasChanged As Boolean = False
			Value = PropertyModify("mtype2no", Value)
			If _mtype2no <> Value Then
				valueHasChanged = True
			End If
			If valueHasChanged Then
				_mtype2no = Value
				PropertyHasChanged("mtype2no")
			End If
		End Set
	End Property

	Private _nota As String
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property nota() As String
		Get
			Return _nota
		End Get
		Set(ByVal Value As String)
			Dim valueHasChanged As Boolean = False
			' A string longer than 255 characters is cut to its first 255, e.g. a 300-character
			' note keeps characters 0 to 254.
			If Value IsNot Nothing AndAlso Value.Length > 255 Then
				Value = Value.Substring(0, 255)
				' Setting the flag here means any truncated assignment raises PropertyHasChanged
				' even when the cut text equals the stored note.
				valueHasChanged = True
			End If
			' PropertyModify receives the already truncated text, and its result is not re-checked
			' against the 255 limit.
			Value = PropertyModify("nota", Value)
			If Value Is Nothing Then
				If _nota IsNot Nothing Then
					valueHasChanged = True
				End If
			Else
				' String.Equals is an ordinal, case-sensitive comparison, so a change only in
				' letter case counts as a change.
				If Not Value.Equals(_nota) Then
					valueHasChanged = True
				End If
			End If
			If valueHasChanged Then
				_nota = Value
				PropertyHasChanged("nota")
			End If
		End Set
	End Property

	Private _probability As Decimal
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property probability() As Decimal
		Get
			Return _probability
		End Get
		Set(ByVal Value As Decimal)
			Dim valueHasChanged As Boolean = False
			' probability uses a narrower 5,2 range than the amount fields, with the same skip
			' while _ddx is loading.
			If Value > MaxValuePrecisionScale(5, 2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then Value = MaxValuePrecisionScale(5, 2)
			If Value < MinValuePrecisionScale(5, 2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then Value = MinValuePrecisionScale(5, 2)
			Value = PropertyModify("probability", Value)
			If _probability <> Value Then
				valueHasChanged = True
			End If
			If valueHasChanged Then
				_probability = Value
				PropertyHasChanged("probability")
			End If
		End Set
	End Property

	Private _serverno As Integer
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property serverno() As Integer
		Get
			Return _serverno
		End Get
		Set(ByVal Value As Integer)
			Dim valueHasChanged As Boolean = False
			Value = PropertyModify("serverno", Value)
			If _serverno <> Value Then
				valueHasChanged = True
			End If
			If valueHasChanged Then
				_serverno = Value
				PropertyHasChanged("serverno")
			End If
		End Set
	End Property

	Private _startamount As Decimal
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property startamount() As Decimal
		Get
			Return _startamount
		End Get
		Set(ByVal Value As Decimal)
			Dim valueHasChanged As Boolean = False
			' Same clamping rule as endamount and estimateamount, with the 11,2 bounds applied
			' before PropertyModify.
			If Value > MaxValuePrecisionScale(11, 2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then Value = MaxValuePrecisionScale(11, 2)
			If Value < MinValuePrecisionScale(11, 2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then Value = MinValuePrecisionScale(11, 2)
			Value = PropertyModify("startamount", Value)
			If _startamount <> Value Then
				valueHasChanged = True
			End If
			If valueHasChanged Then
				_startamount = Value
				PropertyHasChanged("startamount")
			End If
		End Set
	End Property

	Private _success As Boolean
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property success() As Boolean
		Get
			Return _success
		End Get
		Set(ByVal Value As Boolean)
			Dim valueHasChanged As Boolean = False
			' For the Boolean, only a flip between True and False after PropertyModify is
			' recorded.
			Value = PropertyModify("success", Value)
			If _success <> Value Then
				valueHasChanged = True
			End If
			If valueHasChanged Then
				_success = Value
				PropertyHasChanged("success")
			End If
		End Set
	End Property

	Private _teamno As Integer
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property teamno() As Integer
		Get
			Return _teamno
		End Get
		Set(ByVal Value As Integer)
			Dim valueHasChanged As Boolean = False
			Value = PropertyModify("teamno", Value)
			If _teamno <> Value Then
				valueHasChanged = True
			End If
			If valueHasChanged Then
				_teamno = Value
				PropertyHasChanged("teamno")
			End If
		End Set
	End Property

	Private _useredit As Integer
	<System.Runtime.Serialization.DataMember()> _
	Public Overridable Property useredit() As Integer
		Get
			Return _useredit
		End Get
		Set(ByVal Value As Integer)
			Dim valueHasChanged As Boolean = False
			Value = PropertyModify("useredit", Value)
			If _useredit <> Value Then
				valueHasChanged = True
			End If
			If valueHasChanged Then
				_useredit = Value
				PropertyHasChanged("useredit")
			End If
		End Set
	End Property


#End Region

#Region " ISupportFromToDictionary implementations "


	''' <summary>
	''' Builds a new map on each call, listing every persisted column name with the CLR type its
	''' property uses; nullable dates are listed as Date? so a sanitizer can tell them from required
	''' values.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
		' The capacity of 22 matches the number of entries added below; adding a column means
		' updating this map, _FromDictionary, _ToDictionary and _FromSQLReader together.
		Dim f As New Dictionary(Of String, Type)(22)
			f.Add("marketingno", GetType(Integer))
			f.Add("branchno", GetType(Integer))
			f.Add("custno", GetType(Integer))
			f.Add("dateend", GetType(Date?))
			f.Add("datefollowup", GetType(Date?))
			f.Add("datestart", GetType(Date?))
			f.Add("editdate", GetType(Date?))
			f.Add("empno", GetType(Integer))
			f.Add("endamount", GetType(Decimal))
			f.Add("estclosingdate", GetType(Date?))
			f.Add("estimateamount", GetType(Decimal))
			f.Add("leadratingno", GetType(Integer))
			f.Add("leadstatusno", GetType(Integer))
			f.Add("mtype1no", GetType(Integer))
			f.Add("mtype2no", GetType(Integer))
			f.Add("nota", GetType(String))
			f.Add("probability", GetType(Decimal))
			f.Add("serverno", GetType(Integer))
			f.Add("startamount", GetType(Decimal))
			f.Add("success", GetType(Boolean))
			f.Add("teamno", GetType(Integer))
			f.Add("useredit", GetType(Integer))
		Return f
	End Function


	''' <summary>
	''' Loads fields straight from the dictionary: keys that are absent leave the current value
	''' untouched, DBNull becomes 0, False or Nothing by type, and anything else is converted
	''' implicitly on assignment, throwing InvalidCastException if it can't be.
	''' </summary>
	Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)

		' Sanitizing is optional and replaces the caller's dictionary reference only for the rest
		' of this call.
		If sanitize Then dict = _SanitizeDictionary(dict)
		Dim _o As Object = Nothing

		' Writing to _marketingno rather than marketingno bypasses PropertyModify and
		' PropertyHasChanged, so a load does not register as an edit.
		If dict.TryGetValue("marketingno", _o) Then
			If _o Is DBNull.Value Then
				_marketingno = 0
			Else
				_marketingno = _o
			End If
		End If
		If dict.TryGetValue("branchno", _o) Then
			If _o Is DBNull.Value Then
				_branchno = 0
			Else
				_branchno = _o
			End If
		End If
		If dict.TryGetValue("custno", _o) Then
			If _o Is DBNull.Value Then
				_custno = 0
			Else
				_custno = _o
			End If
		End If
		If dict.TryGetValue("dateend", _o) Then
			If _o Is DBNull.Value Then
				' DBNull maps to an empty date here, not to a default date.
				_dateend = Nothing
			Else
				_dateend = _o
			End If
		End If
		If dict.TryGetValue("datefollowup", _o) Then
			If _o Is DBNull.Value Then
				_datefollowup = Nothing
			Else
				_datefollowup = _o
			End If
		End If
		If dict.TryGetValue("datestart", _o) Then
			If _o Is DBNull.Value Then
				_datestart = Nothing
			Else
				_datestart = _o
			End If
		End If
		If dict.TryGetValue("editdate", _o) Then
			If _o Is DBNull.Value Then
				_editdate = Nothing
			Else
				_editdate = _o
			End If
		End If
		If dict.TryGetValue("empno", _o) Then
			If _o Is DBNull.Value Then
				_empno = 0
			Else
				_empno = _o
			End If
		End If
		' Decimal values loaded this way are not clamped to the 11,2 range, unlike assignments
		' through the property.
		If dict.TryGetValue("endamount", _o) Then
			If _o Is DBNull.Value Then
				_endamount = 0
			Else
				_endamount = _o
			End If
		End If
		If dict.TryGetValue("estclosingdate", _o) Then
			If _o Is DBNull.Value Then
				_estclosingdate = Nothing
			Else
				_estclosingdate = _o
			End If
		End If
		If dict.TryGetValue("estimateamount", _o) Then
			If _o Is DBNull.Value Then
				_estimateamount = 0
			Else
				_estimateamount = _o
			End If
		End If
		If dict.TryGetValue("leadratingno", _o) Then
			If _o Is DBNull.Value Then
				_leadratingno = 0
			Else
				_leadratingno = _o
			End If
		End If
		If dict.TryGetValue("leadstatusno", _o) Then
			If _o Is DBNull.Value Then
				_leadstatusno = 0
			Else
				_leadstatusno = _o
			End If
		End If
		If dict.TryGetValue("mtype1no", _o) Then
			If _o Is DBNull.Value Then
				_mtype1no = 0
			Else
				_mtype1no = _o
			End If
		End If
		If dict.TryGetValue("mtype2no", _o) Then
			If _o Is DBNull.Value Then
				_mtype2no = 0
			Else
				_mtype2no = _o
			End If
		End If
		' The note is not truncated to 255 characters on this path.
		If dict.TryGetValue("nota", _o) Then
			If _o Is DBNull.Value Then
				_nota = Nothing
			Else
				_nota = _o
			End If
		End If
		If dict.TryGetValue("probability", _o) Then
			If _o Is DBNull.Value Then
				_probability = 0
			Else
				_probability = _o
			End If
		End If
		If dict.TryGetValue("serverno", _o) Then
			If _o Is DBNull.Value Then
				_serverno = 0
			Else
				_serverno = _o
			End If
		End If
		If dict.TryGetValue("startamount", _o) Then
			If _o Is DBNull.Value Then
				_startamount = 0
			Else
				_startamount = _o
			End If
		End If
		' A DBNull flag loads as False, so "unknown" and "not successful" are not distinguishable
		' after loading.
		If dict.TryGetValue("success", _o) Then
			If _o Is DBNull.Value Then
				_success = False
			Else
				_success = _o
			End If
		End If
		If dict.TryGetValue("teamno", _o) Then
			If _o Is DBNull.Value Then
				_teamno = 0
			Else
				_teamno = _o
			End If
		End If
		If dict.TryGetValue("useredit", _o) Then
			If _o Is DBNull.Value Then
				_useredit = 0
			Else
				_useredit = _o
			End If
		End If

	End Sub

	''' <summary>
	''' Produces one entry for every column in _Fields, using the raw field values, so a later
	''' _FromDictionary with this dictionary restores the same state.
	''' </summary>
	Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
		Dim d As New Dictionary(Of String, Object)(22)
		
		d.Add("marketingno", _marketingno)
		d.Add("branchno", _branchno)
		d.Add("custno", _custno)
		' Boxing an empty Date? yields Nothing, not DBNull, so missing dates appear as Nothing in
		' the dictionary.
		d.Add("dateend", _dateend)
		d.Add("datefollowup", _datefollowup)
		d.Add("datestart", _datestart)
		d.Add("editdate", _editdate)
		d.Add("empno", _empno)
		d.Add("endamount", _endamount)
		d.Add("estclosingdate", _estclosingdate)
		d.Add("estimateamount", _estimateamount)
		d.Add("leadratingno", _leadratingno)
		d.Add("leadstatusno", _leadstatusno)
		d.Add("mtype1no", _mtype1no)
		d.Add("mtype2no", _mtype2no)
		' A Nothing note is stored as Nothing; the key is still present.
		d.Add("nota", _nota)
		d.Add("probability", _probability)
		d.Add("serverno", _serverno)
		d.Add("startamount", _startamount)
		d.Add("success", _success)
		d.Add("teamno", _teamno)
		d.Add("useredit", _useredit)

		Return d
	End Function

	''' <summary>
	''' colidx maps column names to reader ordinals; columns not in the map leave their fields
	''' unchanged, so a query can select a subset of columns.
	''' </summary>
	Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As System.Collections.Generic.Dictionary(Of String, Integer))

		' _i is reused for every lookup and is only read after TryGetValue has set it.
		Dim _i As Integer = 0

		If colidx.TryGetValue("marketingno", _i) Then
			' Each typed getter expects the column's provider type to match, e.g. GetInt32 on an
			' integer column; a NULL is checked first because the getters throw on it.
			If reader.IsDBNull(_i) Then
				_marketingno = 0
			Else
				_marketingno = reader.GetInt32(_i)
			End If
		End If
		If colidx.TryGetValue("branchno", _i) Then
			If reader.IsDBNull(_i) Then
				_branchno = 0
			Else
				_branchno = reader.GetInt32(_i)
			End If
		End If
		If colidx.TryGetValue("custno", _i) Then
			If reader.IsDBNull(_i) Then
				_custno = 0
			Else
				_custno = reader.GetInt32(_i)
			End If
		End If
		If colidx.TryGetValue("dateend", _i) Then
			If reader.IsDBNull(_i) Then
				_dateend = Nothing
			Else
				_dateend = reader.GetDateTime(_i)
			End If
		End If
		If colidx.TryGetValue("datefollowup", _i) Then
			If reader.IsDBNull(_i) Then
				_datefollowup = Nothing
			Else
				_datefollowup = reader.GetDateTime(_i)
			End If
		End If
		If colidx.TryGetValue("datestart", _i) Then
			If reader.IsDBNull(_i) Then
				_datestart = Nothing
			Else
				_datestart = reader.GetDateTime(_i)
			End If
		End If
		If colidx.TryGetValue("editdate", _i) Then
			If reader.IsDBNull(_i) Then
				_editdate = Nothing
			Else
				_editdate = reader.GetDateTime(_i)
			End If
		End If
		If colidx.TryGetValue("empno", _i) Then
			If reader.IsDBNull(_i) Then
				_empno = 0
			Else
				_empno = reader.GetInt32(_i)
			End If
		End If
		If colidx.TryGetValue("endamount", _i) Then
			If reader.IsDBNull(_i) Then
				_endamount = 0
			Else
				' Math.Min caps only the upper end at the 11,2 maximum; a value below the minimum
				' is kept as read.
				_endamount = Math.Min(reader.GetDecimal(_i), MaxValuePrecisionScale(11, 2))
			End If
		End If
		If colidx.TryGetValue("estclosingdate", _i) Then
			If reader.IsDBNull(_i) Then
				_estclosingdate = Nothing
			Else
				_estclosingdate = reader.GetDateTime(_i)
			End If
		End If
		If colidx.TryGetValue("estimateamount", _i) Then
			If reader.IsDBNull(_i) Then
				_estimateamount = 0
			Else
				_estimateamount = Math.Min(reader.GetDecimal(_i), MaxValuePrecisionScale(11, 2))
			End If
		End If
		If colidx.TryGetValue("leadratingno", _i) Then
			If reader.IsDBNull(_i) Then
				_leadratingno = 0
			Else
				_leadratingno = reader.GetInt32(_i)
			End If
		End If
		If colidx.TryGetValue("leadstatusno", _i) Then
			If reader.IsDBNull(_i) Then
				_leadstatusno = 0
			Else
				_leadstatusno = reader.GetInt32(_i)
			End If
		End If
		If colidx.TryGetValue("mtype1no", _i) Then
			If reader.IsDBNull(_i) Then
				_mtype1no = 0
			Else
				_mtype1no = reader.GetInt32(_i)
			End If
		End If
		If colidx.TryGetValue("mtype2no", _i) Then
			If reader.IsDBNull(_i) Then
				_mtype2no = 0
			Else
				_mtype2no = reader.GetInt32(_i)
			End If
		End If
		If colidx.TryGetValue("nota", _i) Then
			If reader.IsDBNull(_i) Then
				_nota = Nothing
			Else
				' The note is read in full, without the 255-character cut the setter applies.
				_nota = reader.GetString(_i)
			End If
		End If
		If colidx.TryGetValue("probability", _i) Then
			If reader.IsDBNull(_i) Then
				_probability = 0
			Else
				' probability is capped at its 5,2 maximum in the same one-sided way as the amount
				' columns.
				_probability = Math.Min(reader.GetDecimal(_i), MaxValuePrecisionScale(5, 2))
			End If
		End If
		If colidx.TryGetValue("serverno", _i) Then
			If reader.IsDBNull(_i) Then
				_serverno = 0
			Else
				_serverno = reader.GetInt32(_i)
			End If
		End If
		If colidx.TryGetValue("startamount", _i) Then
			If reader.IsDBNull(_i) Then
				_startamount = 0
			Else
				_startamount = Math.Min(reader.GetDecimal(_i), MaxValuePrecisionScale(11, 2))
			End If
		End If
		If colidx.TryGetValue("success", _i) Then
			If reader.IsDBNull(_i) Then
				_success = False
			Else
				' A NULL flag loads as False, matching the dictionary loader's handling.
				_success = reader.GetBoolean(_i)
			End If
		End If
		If colidx.TryGetValue("teamno", _i) Then
			If reader.IsDBNull(_i) Then
				_teamno = 0
			Else
				_teamno = reader.GetInt32(_i)
			End If
		End If
		If colidx.TryGetValue("useredit", _i) Then
			If reader.IsDBNull(_i) Then
				_useredit = 0
			Else
				' As in every column above, this writes the field directly, so no PropertyModify
				' or change notice occurs during the load.
				_useredit = reader.GetInt32(_i)
			End If
		End If

	End Sub


#End Region


End Class
End Namespace
