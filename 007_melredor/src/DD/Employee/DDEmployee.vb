' Defines three serializable record classes for the EMP_DATEIN, EMP_DAYTYPE and EMP_DEDUCTIONCODES
' tables, each built on DDbase and overriding its table name, primary key and key column name
' members. Every public setter passes the incoming value through the inherited PropertyModify,
' trims strings to a column length, and calls PropertyHasChanged only when the stored value
' differs. The bulk loaders _FromDictionary and _FromSQLReader write the backing fields directly,
' so loading a row raises no change notifications. _ToDictionary reads the same fields back out
' under the same keys. Each class's private _Fields map names the columns and types that
' _SanitizeDictionary hands to DDbase.SanitizeDictionary before an optional sanitized load.
Imports System.Runtime.Serialization
Namespace DD.Employee
''' <summary>
''' Record for the EMP_DATEIN table keyed by the integer datein_no. Only the seven column properties
''' carry DataMember, and the key helpers are excluded with IgnoreDataMember, so data-contract
''' serialization sees just the column values.
''' </summary>
<Serializable, DataContract()> _
Public Class Emp_Datein
	Inherits DDbase
	<System.Diagnostics.DebuggerNonUserCodeAttribute()> _
	Public Sub New()
	End Sub
	<IgnoreDataMember()> _
	Public Overrides ReadOnly Property __table() As String
		Get
			Return "EMP_DATEIN"
		End Get
	End Property
	<IgnoreDataMember()> _
	Public Overrides Property __primarykey() As Object
		Get
			Return datein_no
		End Get
		Set(ByVal value As Object)
			datein_no = value
		End Set
	End Property
	<IgnoreDataMember()> _
	Public Overrides ReadOnly Property __pkcolname() As String
		Get
			Return "datein_no"
		End Get
	End Property
	''' <summary>
	''' Text form of the key, e.g. datein_no 42 gives "42". It has no setter and no DataMember
	''' attribute, so it is not part of the serialized contract.
	''' </summary>
	Public ReadOnly Property datein_no_NiceID As String
		Get
			Return datein_no.ToString
		End Get
	End Property
	Private _datein_no As Integer
	<DataMember()> _
	Public Overridable Property datein_no() As Integer
		Get
			Return _datein_no
		End Get
		Set(ByVal value As Integer)
			Dim _propChanged As Boolean = False
			' PropertyModify runs before the comparison, so the change test uses whatever that
			' call returns rather than the raw argument.
			value = PropertyModify("datein_no", value)
			' Assigning the value already stored leaves the field alone and raises no
			' PropertyHasChanged.
			If Not _datein_no.Equals(value) Then _propChanged = True
			If _propChanged Then
				_datein_no = value
				PropertyHasChanged("datein_no")
			End If
		End Set
	End Property
	Private _branchno As Integer
	<DataMember()> _
	Public Overridable Property branchno() As Integer
		Get
			Return _branchno
		End Get
		Set(ByVal value As Integer)
			Dim _propChanged As Boolean = False
			value = PropertyModify("branchno", value)
			If Not _branchno.Equals(value) Then _propChanged = True
			If _propChanged Then
				_branchno = value
				PropertyHasChanged("branchno")
			End If
		End Set
	End Property
	Private _datein As [Nullable](Of DateTime)
	<DataMember()> _
	Public Overridable Property datein() As [Nullable](Of DateTime)
		Get
			Return _datein
		End Get
		Set(ByVal value As [Nullable](Of DateTime))
			Dim _propChanged As Boolean = False
			value = PropertyModify("datein", value)
			' Nullable dates need two cases. Clearing counts as a change only if a date was
			' stored. Otherwise Nullable.Equals compares the underlying DateTime, so a stored
			' empty value against any date also counts as a change.
			If Not value.HasValue Then
				If _datein.HasValue Then _propChanged = True
			Else
				If Not value.Equals(_datein) Then _propChanged = True
			End If
			If _propChanged Then
				_datein = value
				PropertyHasChanged("datein")
			End If
		End Set
	End Property
	Private _dateout As [Nullable](Of DateTime)
	<DataMember()> _
	Public Overridable Property dateout() As [Nullable](Of DateTime)
		Get
			Return _dateout
		End Get
		Set(ByVal value As [Nullable](Of DateTime))
			Dim _propChanged As Boolean = False
			value = PropertyModify("dateout", value)
			If Not value.HasValue Then
				If _dateout.HasValue Then _propChanged = True
			Else
				If Not value.Equals(_dateout) Then _propChanged = True
			End If
			If _propChanged Then
				_dateout = value
				PropertyHasChanged("dateout")
			End If
		End Set
	End Property
	Private _formname As String
	<DataMember()> _
	Public Overridable Property formname() As String
		Get
			Return _formname
		End Get
		Set(ByVal value As String)
			Dim _propChanged As Boolean = False
			' Strings longer than the 60-character column are cut to their first 60 characters and
			' flagged as changed up front. A 70-character value whose first 60 characters equal
			' the stored text therefore still raises PropertyHasChanged.
			If Not value Is Nothing Then
				If value.Length > 60 Then
					value = value.Substring(0, 60)
					_propChanged = True
				End If
			End If
			value = PropertyModify("formname", value)
			If value Is Nothing Then
				If Not _formname Is Nothing Then _propChanged = True
			Else
				' String.Equals is an ordinal, case-sensitive comparison, so changing only letter
				' case ("abc" to "ABC") counts as a change.
				If Not value.Equals(_formname) Then _propChanged = True
			End If
			If _propChanged Then
				_formname = value
				PropertyHasChanged("formname")
			End If
		End Set
	End Property
	Private _serverno As Integer
	<DataMember()> _
	Public Overridable Property serverno() As Integer
		Get
			Return _serverno
		End Get
		Set(ByVal value As Integer)
			Dim _propChanged As Boolean = False
			value = PropertyModify("serverno", value)
			If Not _serverno.Equals(value) Then _propChanged = True
			If _propChanged Then
				_serverno = value
				PropertyHasChanged("serverno")
			End If
		End Set
	End Property
	Private _useredit As Integer
	<DataMember()> _
	Public Overridable Property useredit() As Integer
		Get
			Return _useredit
		End Get
		Set(ByVal value As Integer)
			Dim _propChanged As Boolean = False
			value = PropertyModify("useredit", value)
			If Not _useredit.Equals(value) Then _propChanged = True
			If _propChanged Then
				_useredit = value
				PropertyHasChanged("useredit")
			End If
		End Set
	End Property
	''' <summary>
	''' Maps each column name to its CLR type for the seven columns and builds a fresh map on each
	''' call. Keep its keys in step with those read by _FromDictionary and _FromSQLReader, or
	''' sanitized data will not reach the fields.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
		Dim f As New Dictionary(Of String, Type)(7)
		f.Add("datein_no", GetType(Integer))
		f.Add("branchno", GetType(Integer))
		f.Add("datein", GetType([Nullable](Of DateTime)))
		f.Add("dateout", GetType([Nullable](Of DateTime)))
		f.Add("formname", GetType(String))
		f.Add("serverno", GetType(Integer))
		f.Add("useredit", GetType(Integer))
		Return f
	End Function
	''' <summary>
	''' Shared, so callers can clean a dictionary without an instance. The filtering itself is done
	''' by DDbase.SanitizeDictionary using this class's field map.
	''' </summary>
	Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		Return DDbase.SanitizeDictionary(_Fields(), dict)
	End Function
	''' <summary>
	''' Loads fields straight from a name-value dictionary and bypasses the property setters, so
	''' PropertyModify, truncation and PropertyHasChanged are all skipped. Keys that are not present
	''' leave the current field values untouched.
	''' </summary>
	Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
		If sanitize Then
			dict = _SanitizeDictionary(dict)
		End If
		Dim tmpval As Object = Nothing
		tmpval = Nothing
		If dict.TryGetValue("datein_no", tmpval) Then
			' DBNull maps to Nothing, which stores 0 in an Integer field. After loading, a
			' database NULL and a real 0 look the same.
			If tmpval Is System.DBNull.Value Then
				_datein_no = Nothing
			Else
				' CType from Object uses VB conversion, so a boxed Long or a numeric string is
				' accepted. A value that can't convert, or that overflows Integer, throws.
				_datein_no = CType(tmpval, Integer)
			End If
		End If
		tmpval = Nothing
		If dict.TryGetValue("branchno", tmpval) Then
			If tmpval Is System.DBNull.Value Then
				_branchno = Nothing
			Else
				_branchno = CType(tmpval, Integer)
			End If
		End If
		tmpval = Nothing
		If dict.TryGetValue("datein", tmpval) Then
			If tmpval Is System.DBNull.Value Then
				_datein = Nothing
			Else
				' A boxed DateTime unboxes into the Nullable field. The DBNull branch above leaves
				' the field with no value rather than a default date.
				_datein = CType(tmpval, [Nullable](Of DateTime))
			End If
		End If
		tmpval = Nothing
		If dict.TryGetValue("dateout", tmpval) Then
			If tmpval Is System.DBNull.Value Then
				_dateout = Nothing
			Else
				_dateout = CType(tmpval, [Nullable](Of DateTime))
			End If
		End If
		tmpval = Nothing
		If dict.TryGetValue("formname", tmpval) Then
			If tmpval Is System.DBNull.Value Then
				_formname = Nothing
			Else
				' There is no length check here, so a loaded formname can be longer than the 60
				' characters the setter allows.
				_formname = CType(tmpval, String)
			End If
		End If
		tmpval = Nothing
		If dict.TryGetValue("serverno", tmpval) Then
			If tmpval Is System.DBNull.Value Then
				_serverno = Nothing
			Else
				_serverno = CType(tmpval, Integer)
			End If
		End If
		tmpval = Nothing
		If dict.TryGetValue("useredit", tmpval) Then
			If tmpval Is System.DBNull.Value Then
				_useredit = Nothing
			Else
				_useredit = CType(tmpval, Integer)
			End If
		End If
	End Sub
	''' <summary>
	''' Builds a seven-entry dictionary from the backing fields under the same keys as _Fields.
	''' Nothing strings and empty dates go in as Nothing, not DBNull.
	''' </summary>
	Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
		Dim dict As New Dictionary(Of String, Object)(7)
		dict.Add("datein_no", _datein_no)
		dict.Add("branchno", _branchno)
		dict.Add("datein", _datein)
		dict.Add("dateout", _dateout)
		dict.Add("formname", _formname)
		dict.Add("serverno", _serverno)
		dict.Add("useredit", _useredit)
		Return dict
	End Function
	''' <summary>
	''' colidx maps column names to ordinals in the reader's current row. Only the columns it lists
	''' are read, and the other fields keep their current values.
	''' </summary>
	Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
		Dim i As Integer = 0
		i = Nothing
		If colidx.TryGetValue("datein_no", i) Then
			' IsDBNull is checked first because the typed getters throw on a NULL column. A NULL
			' integer column ends up as 0.
			If reader.IsDBNull(i) Then
				_datein_no = Nothing
			Else
				_datein_no = reader.GetInt32(i)
			End If
		End If
		i = Nothing
		If colidx.TryGetValue("branchno", i) Then
			If reader.IsDBNull(i) Then
				_branchno = Nothing
			Else
				_branchno = reader.GetInt32(i)
			End If
		End If
		i = Nothing
		If colidx.TryGetValue("datein", i) Then
			If reader.IsDBNull(i) Then
				_datein = Nothing
			Else
				' GetDateTime returns a plain DateTime, which widens into the Nullable field as a
				' present value.
				_datein = reader.GetDateTime(i)
			End If
		End If
		i = Nothing
		If colidx.TryGetValue("dateout", i) Then
			If reader.IsDBNull(i) Then
				_dateout = Nothing
			Else
				_dateout = reader.GetDateTime(i)
			End If
		End If
		i = Nothing
		If colidx.TryGetValue("formname", i) Then
			If reader.IsDBNull(i) Then
				_formname = Nothing
			Else
				' As in _FromDictionary, a string read from the reader is not truncated to the
				' setter's 60-character limit.
				_formname = reader.GetString(i)
			End If
		End If
		i = Nothing
		If colidx.TryGetValue("serverno", i) Then
			If reader.IsDBNull(i) Then
				_serverno = Nothing
			Else
				_serverno = reader.GetInt32(i)
			End If
		End If
		i = Nothing
		If colidx.TryGetValue("useredit", i) Then
			If reader.IsDBNull(i) Then
				_useredit = Nothing
			Else
				_useredit = reader.GetInt32(i)
			End If
		End If
	End Sub
End Class
''' <summary>
''' Record for EMP_DAYTYPE keyed by daytypeno, with a 30-character description and a 150-character
''' note. It follows the same setter and loading pattern as Emp_Datein.
''' </summary>
<Serializable, DataContract()> _
Public Class Emp_Daytype
	Inherits DDbase
	<System.Diagnostics.DebuggerNonUserCodeAttribute()> _
	Public Sub New()
	End Sub
	<IgnoreDataMember()> _
	Public Overrides ReadOnly Property __table() As String
		Get
			Return "EMP_DAYTYPE"
		End Get
	End Property
	<IgnoreDataMember()> _
	Public Overrides Property __primarykey() As Object
		Get
			Return daytypeno
		End Get
		Set(ByVal value As Object)
			' Writing the key goes through the daytypeno property, so it passes PropertyModify and
			' may raise PropertyHasChanged.
			daytypeno = value
		End Set
	End Property
	<IgnoreDataMember()> _
	Public Overrides ReadOnly Property __pkcolname() As String
		Get
			Return "daytypeno"
		End Get
	End Property
	Public ReadOnly Property daytypeno_NiceID As String
		Get
			Return daytypeno.ToString
		End Get
	End Property
	Private _daytypeno As Integer
	<DataMember()> _
	Public Overridable Property daytypeno() As Integer
		Get
			Return _daytypeno
		End Get
		Set(ByVal value As Integer)
			Dim _propChanged As Boolean = False
			value = PropertyModify("daytypeno", value)
			If Not _daytypeno.Equals(value) Then _propChanged = True
			If _propChanged Then
				_daytypeno = value
				PropertyHasChanged("daytypeno")
			End If
		End Set
	End Property
	Private _daytypedescription As String
	<DataMember()> _
	Public Overridable Property daytypedescription() As String
		Get
			Return _daytypedescription
		End Get
		Set(ByVal value As String)
			Dim _propChanged As Boolean = False
			If Not value Is Nothing Then
				' Descriptions over 30 characters are cut, e.g. a 35-character text keeps its
				' first 30. The cut alone marks the property changed.
				If value.Length > 30 Then
					value = value.Substring(0, 30)
					_propChanged = True
				End If
			End If
			value = PropertyModify("daytypedescription", value)
			If value Is Nothing Then
				If Not _daytypedescription Is Nothing Then _propChanged = True
			Else
				If Not value.Equals(_daytypedescription) Then _propChanged = True
			End If
			If _propChanged Then
				_daytypedescription = value
				PropertyHasChanged("daytypedescription")
			End If
		End Set
	End Property
	Private _nota As String
	<DataMember()> _
	Public Overridable Property nota() As String
		Get
			Return _nota
		End Get
		Set(ByVal value As String)
			Dim _propChanged As Boolean = False
			If Not value Is Nothing Then
				' Notes are capped at 150 characters. Nothing skips the length check and is then
				' tested by reference against the stored note.
				If value.Length > 150 Then
					value = value.Substring(0, 150)
					_propChanged = True
				End If
			End If
			value = PropertyModify("nota", value)
			If value Is Nothing Then
				If Not _nota Is Nothing Then _propChanged = True
			Else
				If Not value.Equals(_nota) Then _propChanged = True
			End If
			If _propChanged Then
				_nota = value
				PropertyHasChanged("nota")
			End If
		End Set
	End Property
	''' <summary>
	''' Three-column map that _SanitizeDictionary passes to DDbase. Its keys match those used by the
	''' loaders and by _ToDictionary.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
		Dim f As New Dictionary(Of String, Type)(3)
		f.Add("daytypeno", GetType(Integer))
		f.Add("daytypedescription", GetType(String))
		f.Add("nota", GetType(String))
		Return f
	End Function
	Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		Return DDbase.SanitizeDictionary(_Fields(), dict)
	End Function
	''' <summary>
	''' Same direct load as Emp_Datein: missing keys are skipped, DBNull becomes 0 or Nothing, and
	''' the setters and their length limits are bypassed.
	''' </summary>
	Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
		If sanitize Then
			dict = _SanitizeDictionary(dict)
		End If
		Dim tmpval As Object = Nothing
		tmpval = Nothing
		If dict.TryGetValue("daytypeno", tmpval) Then
			If tmpval Is System.DBNull.Value Then
				_daytypeno = Nothing
			Else
				_daytypeno = CType(tmpval, Integer)
			End If
		End If
		tmpval = Nothing
		If dict.TryGetValue("daytypedescription", tmpval) Then
			If tmpval Is System.DBNull.Value Then
				_daytypedescription = Nothing
			Else
				_daytypedescription = CType(tmpval, String)
			End If
		End If
		tmpval = Nothing
		If dict.TryGetValue("nota", tmpval) Then
			If tmpval Is System.DBNull.Value Then
				_nota = Nothing
			Else
				_nota = CType(tmpval, String)
			End If
		End If
	End Sub
	''' <summary>
	''' Returns a three-entry dictionary keyed by column name, suitable for feeding back into
	''' _FromDictionary.
	''' </summary>
	Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
		Dim dict As New Dictionary(Of String, Object)(3)
		dict.Add("daytypeno", _daytypeno)
		dict.Add("daytypedescription", _daytypedescription)
		dict.Add("nota", _nota)
		Return dict
	End Function
	''' <summary>
	''' Reads only the columns present in colidx. A NULL description or note becomes Nothing instead
	''' of an empty string.
	''' </summary>
	Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
		Dim i As Integer = 0
		i = Nothing
		If colidx.TryGetValue("daytypeno", i) Then
			If reader.IsDBNull(i) Then
				_daytypeno = Nothing
			Else
				_daytypeno = reader.GetInt32(i)
			End If
		End If
		i = Nothing
		If colidx.TryGetValue("daytypedescription", i) Then
			If reader.IsDBNull(i) Then
				_daytypedescription = Nothing
			Else
				_daytypedescription = reader.GetString(i)
			End If
		End If
		i = Nothing
		If colidx.TryGetValue("nota", i) Then
			If reader.IsDBNull(i) Then
				_nota = Nothing
			Else
				_nota = reader.GetString(i)
			End If
		End If
	End Sub
End Class
''' <summary>
''' Record for EMP_DEDUCTIONCODES keyed by deductioncodeno, with a 60-character code and a
''' 150-character note.
''' </summary>
<Serializable, DataContract()> _
Public Class Emp_Deductioncodes
	Inherits DDbase
	<System.Diagnostics.DebuggerNonUserCodeAttribute()> _
	Public Sub New()
	End Sub
	<IgnoreDataMember()> _
	Public Overrides ReadOnly Property __table() As String
		Get
			Return "EMP_DEDUCTIONCODES"
		End Get
	End Property
	<IgnoreDataMember()> _
	Public Overrides Property __primarykey() As Object
		Get
			Return deductioncodeno
		End Get
		Set(ByVal value As Object)
			' Assigning the key goes through the deductioncodeno setter, so the Object is
			' converted to Integer and change tracking applies.
			deductioncodeno = value
		End Set
	End Property
	<IgnoreDataMember()> _
	Public Overrides ReadOnly Property __pkcolname() As String
		Get
			Return "deductioncodeno"
		End Get
	End Property
	Public ReadOnly Property deductioncodeno_NiceID As String
		Get
			Return deductioncodeno.ToString
		End Get
	End Property
	Private _deductioncodeno As Integer
	<DataMember()> _
	Public Overridable Property deductioncodeno() As Integer
		Get
			Return _deductioncodeno
		End Get
		Set(ByVal value As Integer)
			Dim _propChanged As Boolean = False
			value = PropertyModify("deductioncodeno", value)
			If Not _deductioncodeno.Equals(value) Then _propChanged = True
			If _propChanged Then
				_deductioncodeno = value
				PropertyHasChanged("deductioncodeno")
			End If
		End Set
	End Property
	Private _deductioncode As String
	<DataMember()> _
	Public Overridable Property deductioncode() As String
		Get
			Return _deductioncode
		End Get
		Set(ByVal value As String)
			Dim _propChanged As Boolean = False
			If Not value Is Nothing Then
				' A code longer than 60 characters keeps only its first 60, e.g. 65 characters
				' become 60. It is reported as a change even if those 60 match the stored code.
				If value.Length > 60 Then
					value = value.Substring(0, 60)
					_propChanged = True
				End If
			End If
			value = PropertyModify("deductioncode", value)
			If value Is Nothing Then
				If Not _deductioncode Is Nothing Then _propChanged = True
			Else
				If Not value.Equals(_deductioncode) Then _propChanged = True
			End If
			If _propChanged Then
				_deductioncode = value
				PropertyHasChanged("deductioncode")
			End If
		End Set
	End Property
	Private _nota As String
	<DataMember()> _
	Public Overridable Property nota() As String
		Get
			Return _nota
		End Get
		Set(ByVal value As String)
			Dim _propChanged As Boolean = False
			If Not value Is Nothing Then
				' Same 150-character cap as Emp_Daytype.nota. Shorter values are compared
				' ordinally before being stored.
				If value.Length > 150 Then
					value = value.Substring(0, 150)
					_propChanged = True
				End If
			End If
			value = PropertyModify("nota", value)
			If value Is Nothing Then
				If Not _nota Is Nothing Then _propChanged = True
			Else
				If Not value.Equals(_nota) Then _propChanged = True
			End If
			If _propChanged Then
				_nota = value
				PropertyHasChanged("nota")
			End If
		End Set
	End Property
	''' <summary>
	''' Field map for the three columns, used only through _SanitizeDictionary.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
		Dim f As New Dictionary(Of String, Type)(3)
		f.Add("deductioncodeno", GetType(Integer))
		f.Add("deductioncode", GetType(String))
		f.Add("nota", GetType(String))
		Return f
	End Function
	Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		Return DDbase.SanitizeDictionary(_Fields(), dict)
	End Function
	''' <summary>
	''' When sanitize is True, the dictionary is first filtered by DDbase against _Fields. The loads
	''' below then assign fields without notifications.
	''' </summary>
	Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
		If sanitize Then
			dict = _SanitizeDictionary(dict)
		End If
		Dim tmpval As Object = Nothing
		tmpval = Nothing
		If dict.TryGetValue("deductioncodeno", tmpval) Then
			If tmpval Is System.DBNull.Value Then
				_deductioncodeno = Nothing
			Else
				_deductioncodeno = CType(tmpval, Integer)
			End If
		End If
		tmpval = Nothing
		If dict.TryGetValue("deductioncode", tmpval) Then
			If tmpval Is System.DBNull.Value Then
				_deductioncode = Nothing
			Else
				' Strings loaded here skip the 60- and 150-character limits that the setters
				' enforce.
				_deductioncode = CType(tmpval, String)
			End If
		End If
		tmpval = Nothing
		If dict.TryGetValue("nota", tmpval) Then
			If tmpval Is System.DBNull.Value Then
				_nota = Nothing
			Else
				_nota = CType(tmpval, String)
			End If
		End If
	End Sub
	''' <summary>
	''' Mirrors _FromDictionary's keys, so a record can be copied by passing this result to another
	''' instance's _FromDictionary.
	''' </summary>
	Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
		Dim dict As New Dictionary(Of String, Object)(3)
		dict.Add("deductioncodeno", _deductioncodeno)
		dict.Add("deductioncode", _deductioncode)
		dict.Add("nota", _nota)
		Return dict
	End Function
	''' <summary>
	''' The reader must be positioned on a row. Each listed column is checked for NULL before its
	''' typed getter is called.
	''' </summary>
	Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
		Dim i As Integer = 0
		i = Nothing
		If colidx.TryGetValue("deductioncodeno", i) Then
			If reader.IsDBNull(i) Then
				_deductioncodeno = Nothing
			Else
				_deductioncodeno = reader.GetInt32(i)
			End If
		End If
		i = Nothing
		If colidx.TryGetValue("deductioncode", i) Then
			If reader.IsDBNull(i) Then
				_deductioncode = Nothing
			Else
				_deductioncode = reader.GetString(i)
			End If
		End If
		i = Nothing
		' A NULL note column clears _nota to Nothing. If colidx has no nota entry, the existing
		' note stays.
		If colidx.TryGetValue("nota", i) Then
			If reader.IsDBNull(i) Then
				_nota = Nothing
			Else
				_nota = reader.GetString(i)
			End If
		End If
	End Sub
End Class
End Namespace
