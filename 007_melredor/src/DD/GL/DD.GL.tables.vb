' Maps the GLACCTYPE and GLDEPOSITO tables onto serializable row classes that override DDbase's
' table-name, key-column and key members. Rows are filled either from a data reader, using a
' column-name-to-ordinal map, or from a name-keyed dictionary. Both loaders write the private
' backing fields directly, so they skip the setters' truncation, clamping, PropertyModify and
' PropertyHasChanged. Edits made through the public properties are first bounded, then passed
' through PropertyModify, and are stored with PropertyHasChanged only when they count as a change.
' _ToDictionary exports the fields under the same keys that _Fields registers for
' SanitizeDictionary.
Namespace DD.GL

''' <summary>
''' A GLACCTYPE row whose key is the string acctype; only members marked DataMember join the data
''' contract, and the override members are excluded with IgnoreDataMember.
''' </summary>
<Serializable()>
<System.Runtime.Serialization.DataContract()>
Public Class Glacctype
	Inherits DDbase
	<System.Runtime.Serialization.IgnoreDataMember>
	Public Overrides ReadOnly Property __table As String
		Get
			Return "GLACCTYPE"
		End Get
	End Property
	''' <summary>
	''' Reads and writes go through the acctype property, so assigning the key gets the same
	''' truncation, PropertyModify pass and change notification as a normal edit.
	''' </summary>
	<System.Runtime.Serialization.IgnoreDataMember>
	Public Overrides Property __primarykey As Object
		Get
			Return acctype
		End Get
		Set(value As Object)
			acctype = CType(value, String)
		End Set
	End Property
	<System.Runtime.Serialization.IgnoreDataMember>
	Public Overrides ReadOnly Property __pkcolname As String
		Get
			Return "acctype"
		End Get
	End Property
	''' <summary>
	''' Returns the key as text for display.
	''' </summary>
	Public ReadOnly Property acctype_NiceID As String
		Get
			Return acctype.ToString
		End Get
	End Property

	''' <summary>
	''' Written directly by _FromDictionary and _FromSQLReader, which bypass the setter's bounds and
	''' notification.
	''' </summary>
	Private _acctype As String
	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property acctype As String
		Get
			Return _acctype
		End Get
		Set(value As String)
			' tmp becomes True for either of two reasons: the input was truncated, or the result
			' differs from the stored value.
			Dim tmp As Boolean = False
			If Not value Is Nothing Then
				' Input is cut to the first 255 characters before anything else, so PropertyModify
				' only ever receives a value that fits.
				If value.Length > 255 Then
					value = value.Substring(0, 255)
					tmp = True
				End If
			End If
			' PropertyModify's return replaces the input and is not truncated again, so the length
			' limit only covers what came in.
			value = Me.PropertyModify("acctype", value)

			' Nothing replacing Nothing is not a change; Nothing replacing a string is.
			If value Is Nothing Then
				If Not _acctype Is Nothing Then
					tmp = True
				End If
			ElseIf Not value.Equals(_acctype) Then
				tmp = True
			End If

			' The field is updated and PropertyHasChanged raised only when tmp is set, so an
			' unchanged assignment raises nothing.
			If tmp Then
				_acctype = value
				PropertyHasChanged("acctype")
			End If

		End Set
	End Property
	Private _accesskey As String
	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property accesskey As String
		Get
			Return _accesskey
		End Get
		Set(value As String)
			Dim tmp As Boolean = False
			If Not value Is Nothing Then
				' Limit of 5: setting "ABCDEFG" stores "ABCDE". Because truncation already set
				' tmp, PropertyHasChanged fires even if "ABCDE" was stored before.
				If value.Length > 5 Then
					value = value.Substring(0, 5)
					tmp = True
				End If
			End If
			value = Me.PropertyModify("accesskey", value)

			If value Is Nothing Then
				If Not _accesskey Is Nothing Then
					tmp = True
				End If
			ElseIf Not value.Equals(_accesskey) Then
				tmp = True
			End If

			If tmp Then
				_accesskey = value
				PropertyHasChanged("accesskey")
			End If

		End Set
	End Property
	Private _accountingtype As String
	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property accountingtype As String
		Get
			Return _accountingtype
		End Get
		Set(value As String)
			Dim tmp As Boolean = False
			If Not value Is Nothing Then
				' Single-character limit: "XY" becomes "X", and the change is flagged because of
				' the truncation.
				If value.Length > 1 Then
					value = value.Substring(0, 1)
					tmp = True
				End If
			End If
			value = Me.PropertyModify("accountingtype", value)

			If value Is Nothing Then
				If Not _accountingtype Is Nothing Then
					tmp = True
				End If
			ElseIf Not value.Equals(_accountingtype) Then
				tmp = True
			End If

			If tmp Then
				_accountingtype = value
				PropertyHasChanged("accountingtype")
			End If

		End Set
	End Property
	Private _description As String
	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property description As String
		Get
			Return _description
		End Get
		Set(value As String)
			Dim tmp As Boolean = False
			If Not value Is Nothing Then
				If value.Length > 255 Then
					value = value.Substring(0, 255)
					tmp = True
				End If
			End If
			value = Me.PropertyModify("description", value)

			If value Is Nothing Then
				If Not _description Is Nothing Then
					tmp = True
				End If
			ElseIf Not value.Equals(_description) Then
				tmp = True
			End If

			If tmp Then
				_description = value
				PropertyHasChanged("description")
			End If

		End Set
	End Property
	Private _link As Integer
	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property link As Integer
		Get
			Return _link
		End Get
		Set(value As Integer)
			Dim tmp As Boolean = False
			' Integer fields have no range check; the value from PropertyModify is compared with
			' <> and stored only if it differs.
			value = Me.PropertyModify("link", value)

			If _link <> value Then
				tmp = True
			End If

			If tmp Then
				_link = value
				PropertyHasChanged("link")
			End If

		End Set
	End Property
	Private _nota As String
	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property nota As String
		Get
			Return _nota
		End Get
		Set(value As String)
			Dim tmp As Boolean = False
			If Not value Is Nothing Then
				If value.Length > 255 Then
					value = value.Substring(0, 255)
					tmp = True
				End If
			End If
			value = Me.PropertyModify("nota", value)

			If value Is Nothing Then
				If Not _nota Is Nothing Then
					tmp = True
				End If
			ElseIf Not value.Equals(_nota) Then
				tmp = True
			End If

			If tmp Then
				_nota = value
				PropertyHasChanged("nota")
			End If

		End Set
	End Property
	Private _sorter As Integer
	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property sorter As Integer
		Get
			Return _sorter
		End Get
		Set(value As Integer)
			Dim tmp As Boolean = False
			value = Me.PropertyModify("sorter", value)

			If _sorter <> value Then
				tmp = True
			End If

			If tmp Then
				_sorter = value
				PropertyHasChanged("sorter")
			End If

		End Set
	End Property

	''' <summary>
	''' Name-to-type map for SanitizeDictionary. Its keys must match those used by _FromDictionary,
	''' _ToDictionary and _FromSQLReader. A new field has to be added in all four places, and the
	''' initial capacity of 7 should follow the field count. A duplicate key would make Add throw.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
		Dim result As New Dictionary(Of String, Type)(7)
		result.Add("acctype", GetType(String))
		result.Add("accesskey", GetType(String))
		result.Add("accountingtype", GetType(String))
		result.Add("description", GetType(String))
		result.Add("link", GetType(Integer))
		result.Add("nota", GetType(String))
		result.Add("sorter", GetType(Integer))
		Return result
	End Function
	''' <summary>
	''' A new map is built by _Fields on every call, so nothing is cached or shared between calls.
	''' </summary>
	Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		Return SanitizeDictionary(_Fields, dict)
	End Function

	''' <summary>
	''' With sanitize True, the dictionary is replaced by SanitizeDictionary's result before any
	''' lookup. Keys that are absent leave their fields untouched, so a partial dictionary updates
	''' only the fields it names.
	''' </summary>
	Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
		If sanitize Then dict = _SanitizeDictionary(dict)

		Dim tmpobj As Object = Nothing
		If dict.TryGetValue("acctype", tmpobj) Then
			' DBNull becomes Nothing, so a NULL column ends up as a null string.
			If tmpobj Is DBNull.Value Then
				Me._acctype = Nothing
			Else
				Me._acctype = CType(tmpobj, String)
			End If
		End If
		If dict.TryGetValue("accesskey", tmpobj) Then
			If tmpobj Is DBNull.Value Then
				Me._accesskey = Nothing
			Else
				Me._accesskey = CType(tmpobj, String)
			End If
		End If
		If dict.TryGetValue("accountingtype", tmpobj) Then
			If tmpobj Is DBNull.Value Then
				Me._accountingtype = Nothing
			Else
				Me._accountingtype = CType(tmpobj, String)
			End If
		End If
		If dict.TryGetValue("description", tmpobj) Then
			If tmpobj Is DBNull.Value Then
				Me._description = Nothing
			Else
				Me._description = CType(tmpobj, String)
			End If
		End If
		If dict.TryGetValue("link", tmpobj) Then
			If tmpobj Is DBNull.Value Then
				' Assigning Nothing to an Integer stores 0, so a NULL link cannot be told apart
				' from an actual 0 afterwards.
				Me._link = Nothing
			Else
				' CType converts the boxed value with VB rules: a boxed Long 5 becomes 5, while a
				' non-numeric string throws InvalidCastException.
				Me._link = CType(tmpobj, Integer)
			End If
		End If
		If dict.TryGetValue("nota", tmpobj) Then
			If tmpobj Is DBNull.Value Then
				Me._nota = Nothing
			Else
				Me._nota = CType(tmpobj, String)
			End If
		End If
		If dict.TryGetValue("sorter", tmpobj) Then
			If tmpobj Is DBNull.Value Then
				Me._sorter = Nothing
			Else
				Me._sorter = CType(tmpobj, Integer)
			End If
		End If
	End Sub

	''' <summary>
	''' Exports the backing fields under the same seven keys. Null strings stay Nothing rather than
	''' DBNull, and the Integers are boxed.
	''' </summary>
	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		Dim result As New Dictionary(Of String, Object)(7)
		result.Add("acctype", Me._acctype)
		result.Add("accesskey", Me._accesskey)
		result.Add("accountingtype", Me._accountingtype)
		result.Add("description", Me._description)
		result.Add("link", Me._link)
		result.Add("nota", Me._nota)
		result.Add("sorter", Me._sorter)
		Return result
	End Function

	''' <summary>
	''' colidx maps column names to reader ordinals. A field whose name is absent from the map keeps
	''' its current value, so a query may select only some columns.
	''' </summary>
	Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
		Dim tmpidx As Integer = -1
		If colidx.TryGetValue("acctype", tmpidx) Then
			If reader.IsDBNull(tmpidx) Then
				Me._acctype = Nothing
			Else
				' GetString expects a text column at that ordinal; a column of another type is not
				' converted here.
				Me._acctype = reader.GetString(tmpidx)
			End If
		End If
		If colidx.TryGetValue("accesskey", tmpidx) Then
			If reader.IsDBNull(tmpidx) Then
				Me._accesskey = Nothing
			Else
				Me._accesskey = reader.GetString(tmpidx)
			End If
		End If
		If colidx.TryGetValue("accountingtype", tmpidx) Then
			If reader.IsDBNull(tmpidx) Then
				Me._accountingtype = Nothing
			Else
				Me._accountingtype = reader.GetString(tmpidx)
			End If
		End If
		If colidx.TryGetValue("description", tmpidx) Then
			If reader.IsDBNull(tmpidx) Then
				Me._description = Nothing
			Else
				Me._description = reader.GetString(tmpidx)
			End If
		End If
		If colidx.TryGetValue("link", tmpidx) Then
			If reader.IsDBNull(tmpidx) Then
				' A NULL column becomes 0 here, the same result as in _FromDictionary.
				Me._link = Nothing
			Else
				Me._link = reader.GetInt32(tmpidx)
			End If
		End If
		If colidx.TryGetValue("nota", tmpidx) Then
			If reader.IsDBNull(tmpidx) Then
				Me._nota = Nothing
			Else
				Me._nota = reader.GetString(tmpidx)
			End If
		End If
		If colidx.TryGetValue("sorter", tmpidx) Then
			If reader.IsDBNull(tmpidx) Then
				Me._sorter = Nothing
			Else
				Me._sorter = reader.GetInt32(tmpidx)
			End If
		End If
	End Sub
End Class

''' <summary>
''' A GLDEPOSITO row keyed by the Integer depno, with the same load, export and change-tracking
''' structure as Glacctype.
''' </summary>
<Serializable()>
<System.Runtime.Serialization.DataContract()>
Public Class Gldeposito
	Inherits DDbase
	<System.Runtime.Serialization.IgnoreDataMember>
	Public Overrides ReadOnly Property __table As String
		Get
			Return "GLDEPOSITO"
		End Get
	End Property
	''' <summary>
	''' The key setter converts with CType to Integer, so a boxed numeric or numeric string works
	''' and other values throw; the value then goes through the depno setter.
	''' </summary>
	<System.Runtime.Serialization.IgnoreDataMember>
	Public Overrides Property __primarykey As Object
		Get
			Return depno
		End Get
		Set(value As Object)
			depno = CType(value, Integer)
		End Set
	End Property
	<System.Runtime.Serialization.IgnoreDataMember>
	Public Overrides ReadOnly Property __pkcolname As String
		Get
			Return "depno"
		End Get
	End Property
	''' <summary>
	''' Formats the integer key, e.g. depno 42 yields "42".
	''' </summary>
	Public ReadOnly Property depno_NiceID As String
		Get
			Return depno.ToString
		End Get
	End Property

	''' <summary>
	''' Set directly by both loaders; only the property setter notifies.
	''' </summary>
	Private _depno As Integer
	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property depno As Integer
		Get
			Return _depno
		End Get
		Set(value As Integer)
			Dim tmp As Boolean = False
			value = Me.PropertyModify("depno", value)

			If _depno <> value Then
				tmp = True
			End If

			If tmp Then
				_depno = value
				PropertyHasChanged("depno")
			End If

		End Set
	End Property
	Private _bank As Integer
	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property bank As Integer
		Get
			Return _bank
		End Get
		Set(value As Integer)
			Dim tmp As Boolean = False
			value = Me.PropertyModify("bank", value)

			If _bank <> value Then
				tmp = True
			End If

			If tmp Then
				_bank = value
				PropertyHasChanged("bank")
			End If

		End Set
	End Property
	''' <summary>
	''' Stored no longer than 20 characters when set through the property; the loaders may still
	''' store longer text.
	''' </summary>
	Private _bankaccno As String
	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property bankaccno As String
		Get
			Return _bankaccno
		End Get
		Set(value As String)
			Dim tmp As Boolean = False
			If Not value Is Nothing Then
				' A 25-character input keeps its first 20 characters and is always flagged as
				' changed.
				If value.Length > 20 Then
					value = value.Substring(0, 20)
					tmp = True
				End If
			End If
			value = Me.PropertyModify("bankaccno", value)

			If value Is Nothing Then
				If Not _bankaccno Is Nothing Then
					tmp = True
				End If
			ElseIf Not value.Equals(_bankaccno) Then
				tmp = True
			End If

			If tmp Then
				_bankaccno = value
				PropertyHasChanged("bankaccno")
			End If

		End Set
	End Property
	''' <summary>
	''' Nullable date: Nothing means no date, and the loaders store Nothing for NULL rather than a
	''' default date.
	''' </summary>
	Private _depdate As Date?
	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property depdate As Date?
		Get
			Return _depdate
		End Get
		Set(value As Date?)
			Dim tmp As Boolean = False
			value = Me.PropertyModify("depdate", value)

			' A nullable with no value tests as Nothing, so clearing an empty date raises nothing.
			If value Is Nothing Then
				If Not _depdate Is Nothing Then
					tmp = True
				End If
			ElseIf Not value.Equals(_depdate) Then
				tmp = True
			End If

			If tmp Then
				_depdate = value
				PropertyHasChanged("depdate")
			End If

		End Set
	End Property
	Private _editdate As Date?
	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property editdate As Date?
		Get
			Return _editdate
		End Get
		Set(value As Date?)
			Dim tmp As Boolean = False
			value = Me.PropertyModify("editdate", value)

			If value Is Nothing Then
				If Not _editdate Is Nothing Then
					tmp = True
				End If
			ElseIf Not value.Equals(_editdate) Then
				tmp = True
			End If

			If tmp Then
				_editdate = value
				PropertyHasChanged("editdate")
			End If

		End Set
	End Property
	Private _empno As Integer
	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property empno As Integer
		Get
			Return _empno
		End Get
		Set(value As Integer)
			Dim tmp As Boolean = False
			value = Me.PropertyModify("empno", value)

			If _empno <> value Then
				tmp = True
			End If

			If tmp Then
				_empno = value
				PropertyHasChanged("empno")
			End If

		End Set
	End Property
	''' <summary>
	''' Decimal amount whose setter bounds it by Main's precision-9, scale-2 limits, except while
	''' loading.
	''' </summary>
	Private _munte As Decimal
	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property munte As Decimal
		Get
			Return _munte
		End Get
		Set(value As Decimal)
			Dim tmp As Boolean = False
			' A value above the MaxValuePrecisionScale(9, 2) result is replaced by that maximum,
			' unless the object is attached to a _ddx whose _loading flag is set.
			If value > Main.MaxValuePrecisionScale(9, 2) Then
				' The check is skipped when _ddx is Nothing, so a detached object is always
				' clamped.
				If Me._ddx Is Nothing OrElse Not Me._ddx._loading Then
					value = Main.MaxValuePrecisionScale(9, 2)
				End If
			End If
			' The lower bound works the same way as the upper bound, using
			' MinValuePrecisionScale(9, 2).
			If value < Main.MinValuePrecisionScale(9, 2) Then
				If Me._ddx Is Nothing OrElse Not Me._ddx._loading Then
					value = Main.MinValuePrecisionScale(9, 2)
				End If
			End If
			value = Me.PropertyModify("munte", value)

			' Unlike string truncation, clamping does not force tmp: if the maximum is already
			' stored, setting a larger value raises no notification.
			If _munte <> value Then
				tmp = True
			End If

			If tmp Then
				_munte = value
				PropertyHasChanged("munte")
			End If

		End Set
	End Property
	''' <summary>
	''' The Integer fields r10 to r500 follow the plain compare-and-notify pattern with no range
	''' check.
	''' </summary>
	Private _r10 As Integer
	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property r10 As Integer
		Get
			Return _r10
		End Get
		Set(value As Integer)
			Dim tmp As Boolean = False
			value = Me.PropertyModify("r10", value)

			If _r10 <> value Then
				tmp = True
			End If

			If tmp Then
				_r10 = value
				PropertyHasChanged("r10")
			End If

		End Set
	End Property
	Private _r100 As Integer
	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property r100 As Integer
		Get
			Return _r100
		End Get
		Set(value As Integer)
			Dim tmp As Boolean = False
			value = Me.PropertyModify("r100", value)

			If _r100 <> value Then
				tmp = True
			End If

			If tmp Then
				_r100 = value
				PropertyHasChanged("r100")
			End If

		End Set
	End Property
	Private _r20 As Integer
	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property r20 As Integer
		Get
			Return _r20
		End Get
		Set(value As Integer)
			Dim tmp As Boolean = False
			value = Me.PropertyModify("r20", value)

			If _r20 <> value Then
				tmp = True
			End If

			If tmp Then
				_r20 = value
				PropertyHasChanged("r20")
			End If

		End Set
	End Property
	Private _r200 As Integer
	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property r200 As Integer
		Get
			Return _r200
		End Get
		Set(value As Integer)
			Dim tmp As Boolean = False
			value = Me.PropertyModify("r200", value)

			If _r200 <> value Then
				tmp = True
			End If

			If tmp Then
				_r200 = value
				PropertyHasChanged("r200")
			End If

		End Set
	End Property
	Private _r50 As Integer
	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property r50 As Integer
		Get
			Return _r50
		End Get
		Set(value As Integer)
			Dim tmp As Boolean = False
			value = Me.PropertyModify("r50", value)

			If _r50 <> value Then
				tmp = True
			End If

			If tmp Then
				_r50 = value
				PropertyHasChanged("r50")
			End If

		End Set
	End Property
	Private _r500 As Integer
	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property r500 As Integer
		Get
			Return _r500
		End Get
		Set(value As Integer)
			Dim tmp As Boolean = False
			value = Me.PropertyModify("r500", value)

			If _r500 <> value Then
				tmp = True
			End If

			If tmp Then
				_r500 = value
				PropertyHasChanged("r500")
			End If

		End Set
	End Property
	Private _useredit As Integer
	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property useredit As Integer
		Get
			Return _useredit
		End Get
		Set(value As Integer)
			Dim tmp As Boolean = False
			value = Me.PropertyModify("useredit", value)

			If _useredit <> value Then
				tmp = True
			End If

			If tmp Then
				_useredit = value
				PropertyHasChanged("useredit")
			End If

		End Set
	End Property

	''' <summary>
	''' Fourteen entries, matching the capacity. The two dates are registered as Date?, so the
	''' sanitizer sees them as nullable.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
		Dim result As New Dictionary(Of String, Type)(14)
		result.Add("depno", GetType(Integer))
		result.Add("bank", GetType(Integer))
		result.Add("bankaccno", GetType(String))
		result.Add("depdate", GetType(Date?))
		result.Add("editdate", GetType(Date?))
		result.Add("empno", GetType(Integer))
		result.Add("munte", GetType(Decimal))
		result.Add("r10", GetType(Integer))
		result.Add("r100", GetType(Integer))
		result.Add("r20", GetType(Integer))
		result.Add("r200", GetType(Integer))
		result.Add("r50", GetType(Integer))
		result.Add("r500", GetType(Integer))
		result.Add("useredit", GetType(Integer))
		Return result
	End Function
	Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		Return SanitizeDictionary(_Fields, dict)
	End Function

	''' <summary>
	''' Works like Glacctype's loader: sanitize first if asked, then fill only the keys that are
	''' present, writing fields directly with no clamping or notification.
	''' </summary>
	Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
		If sanitize Then dict = _SanitizeDictionary(dict)

		Dim tmpobj As Object = Nothing
		If dict.TryGetValue("depno", tmpobj) Then
			If tmpobj Is DBNull.Value Then
				Me._depno = Nothing
			Else
				Me._depno = CType(tmpobj, Integer)
			End If
		End If
		If dict.TryGetValue("bank", tmpobj) Then
			If tmpobj Is DBNull.Value Then
				Me._bank = Nothing
			Else
				Me._bank = CType(tmpobj, Integer)
			End If
		End If
		If dict.TryGetValue("bankaccno", tmpobj) Then
			If tmpobj Is DBNull.Value Then
				Me._bankaccno = Nothing
			Else
				Me._bankaccno = CType(tmpobj, String)
			End If
		End If
		If dict.TryGetValue("depdate", tmpobj) Then
			If tmpobj Is DBNull.Value Then
				Me._depdate = Nothing
			Else
				' A boxed Date unboxes into Date?, and a Nothing value leaves the date empty.
				Me._depdate = CType(tmpobj, Date?)
			End If
		End If
		If dict.TryGetValue("editdate", tmpobj) Then
			If tmpobj Is DBNull.Value Then
				Me._editdate = Nothing
			Else
				Me._editdate = CType(tmpobj, Date?)
			End If
		End If
		If dict.TryGetValue("empno", tmpobj) Then
			If tmpobj Is DBNull.Value Then
				Me._empno = Nothing
			Else
				Me._empno = CType(tmpobj, Integer)
			End If
		End If
		If dict.TryGetValue("munte", tmpobj) Then
			If tmpobj Is DBNull.Value Then
				Me._munte = Nothing
			Else
				' munte is taken as given here; neither bound of the setter is applied.
				Me._munte = CType(tmpobj, Decimal)
			End If
		End If
		If dict.TryGetValue("r10", tmpobj) Then
			If tmpobj Is DBNull.Value Then
				Me._r10 = Nothing
			Else
				Me._r10 = CType(tmpobj, Integer)
			End If
		End If
		If dict.TryGetValue("r100", tmpobj) Then
			If tmpobj Is DBNull.Value Then
				Me._r100 = Nothing
			Else
				Me._r100 = CType(tmpobj, Integer)
			End If
		End If
		If dict.TryGetValue("r20", tmpobj) Then
			If tmpobj Is DBNull.Value Then
				Me._r20 = Nothing
			Else
				Me._r20 = CType(tmpobj, Integer)
			End If
		End If
		If dict.TryGetValue("r200", tmpobj) Then
			If tmpobj Is DBNull.Value Then
				Me._r200 = Nothing
			Else
				Me._r200 = CType(tmpobj, Integer)
			End If
		End If
		If dict.TryGetValue("r50", tmpobj) Then
			If tmpobj Is DBNull.Value Then
				Me._r50 = Nothing
			Else
				Me._r50 = CType(tmpobj, Integer)
			End If
		End If
		If dict.TryGetValue("r500", tmpobj) Then
			If tmpobj Is DBNull.Value Then
				Me._r500 = Nothing
			Else
				Me._r500 = CType(tmpobj, Integer)
			End If
		End If
		If dict.TryGetValue("useredit", tmpobj) Then
			If tmpobj Is DBNull.Value Then
				Me._useredit = Nothing
			Else
				Me._useredit = CType(tmpobj, Integer)
			End If
		End If
	End Sub

	''' <summary>
	''' Exports all fourteen fields. An empty Date? is boxed as Nothing, and a set date as a plain
	''' Date.
	''' </summary>
	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		Dim result As New Dictionary(Of String, Object)(14)
		result.Add("depno", Me._depno)
		result.Add("bank", Me._bank)
		result.Add("bankaccno", Me._bankaccno)
		' These keys must stay identical to the ones in _Fields and _FromDictionary, so that
		' exporting and reloading the dictionary restores the same values.
		result.Add("depdate", Me._depdate)
		result.Add("editdate", Me._editdate)
		result.Add("empno", Me._empno)
		result.Add("munte", Me._munte)
		result.Add("r10", Me._r10)
		result.Add("r100", Me._r100)
		result.Add("r20", Me._r20)
		result.Add("r200", Me._r200)
		result.Add("r50", Me._r50)
		result.Add("r500", Me._r500)
		result.Add("useredit", Me._useredit)
		Return result
	End Function

	''' <summary>
	''' Same contract as Glacctype's reader: colidx supplies ordinals, missing names are skipped,
	''' and NULLs become Nothing or 0.
	''' </summary>
	Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
		Dim tmpidx As Integer = -1
		If colidx.TryGetValue("depno", tmpidx) Then
			If reader.IsDBNull(tmpidx) Then
				Me._depno = Nothing
			Else
				Me._depno = reader.GetInt32(tmpidx)
			End If
		End If
		If colidx.TryGetValue("bank", tmpidx) Then
			If reader.IsDBNull(tmpidx) Then
				Me._bank = Nothing
			Else
				Me._bank = reader.GetInt32(tmpidx)
			End If
		End If
		If colidx.TryGetValue("bankaccno", tmpidx) Then
			If reader.IsDBNull(tmpidx) Then
				Me._bankaccno = Nothing
			Else
				Me._bankaccno = reader.GetString(tmpidx)
			End If
		End If
		If colidx.TryGetValue("depdate", tmpidx) Then
			If reader.IsDBNull(tmpidx) Then
				Me._depdate = Nothing
			Else
				' GetDateTime's result is wrapped into Date?; only a NULL column leaves the date
				' empty.
				Me._depdate = reader.GetDateTime(tmpidx)
			End If
		End If
		If colidx.TryGetValue("editdate", tmpidx) Then
			If reader.IsDBNull(tmpidx) Then
				Me._editdate = Nothing
			Else
				Me._editdate = reader.GetDateTime(tmpidx)
			End If
		End If
		If colidx.TryGetValue("empno", tmpidx) Then
			If reader.IsDBNull(tmpidx) Then
				Me._empno = Nothing
			Else
				Me._empno = reader.GetInt32(tmpidx)
			End If
		End If
		If colidx.TryGetValue("munte", tmpidx) Then
			If reader.IsDBNull(tmpidx) Then
				Me._munte = Nothing
			Else
				' Only the upper bound is applied while reading: a stored value above the maximum
				' is capped, and values below the minimum are kept as read.
				Me._munte = Math.Min(reader.GetDecimal(tmpidx), Main.MaxValuePrecisionScale(9, 2))
			End If
		End If
		If colidx.TryGetValue("r10", tmpidx) Then
			If reader.IsDBNull(tmpidx) Then
				Me._r10 = Nothing
			Else
				Me._r10 = reader.GetInt32(tmpidx)
			End If
		End If
		If colidx.TryGetValue("r100", tmpidx) Then
			If reader.IsDBNull(tmpidx) Then
				Me._r100 = Nothing
			Else
				Me._r100 = reader.GetInt32(tmpidx)
			End If
		End If
		If colidx.TryGetValue("r20", tmpidx) Then
			If reader.IsDBNull(tmpidx) Then
				Me._r20 = Nothing
			Else
				Me._r20 = reader.GetInt32(tmpidx)
			End If
		End If
		If colidx.TryGetValue("r200", tmpidx) Then
			If reader.IsDBNull(tmpidx) Then
				Me._r200 = Nothing
			Else
				Me._r200 = reader.GetInt32(tmpidx)
			End If
		End If
		If colidx.TryGetValue("r50", tmpidx) Then
			If reader.IsDBNull(tmpidx) Then
				Me._r50 = Nothing
			Else
				Me._r50 = reader.GetInt32(tmpidx)
			End If
		End If
		If colidx.TryGetValue("r500", tmpidx) Then
			If reader.IsDBNull(tmpidx) Then
				Me._r500 = Nothing
			Else
				Me._r500 = reader.GetInt32(tmpidx)
			End If
		End If
		' Last column: a NULL useredit becomes 0, like every other Integer field loaded here.
		If colidx.TryGetValue("useredit", tmpidx) Then
			If reader.IsDBNull(tmpidx) Then
				Me._useredit = Nothing
			Else
				Me._useredit = reader.GetInt32(tmpidx)
			End If
		End If
	End Sub
End Class

End Namespace
