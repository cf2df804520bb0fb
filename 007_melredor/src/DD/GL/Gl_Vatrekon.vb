' Maps one row of the GL_VATREKON table to an object keyed by the integer vatrekonno, with one
' change-tracked property per column. Each setter passes the incoming value through
' PropertyModify. Decimal setters also clamp to the precision-12, scale-2 bounds unless the data
' context is loading. A setter raises PropertyHasChanged only when the stored value actually
' differs. The nullable keys lastauditno and branchno each pair with a related object that is
' fetched through the _ddx context and dropped when the key changes, while _FromSQLReader,
' _FromDictionary and _ToDictionary move raw field values without going through the setters.
Imports System
Imports System.ComponentModel
Imports System.Data
Imports FirebirdSql.Data.FirebirdClient
Imports Newtonsoft.Json
Imports System.Runtime.Serialization

Namespace DD.GL

''' <summary>
''' Under DataContract only members marked DataMember, the column properties, are serialized; table
''' metadata and the related objects carry IgnoreDataMember, and the _NiceID helpers have no
''' DataMember, so they stay out.
''' </summary>
<Serializable> _
<DataContract> _
Public Class Gl_Vatrekon
	inherits melredor.DDbase
	
	''' <summary>
	''' Leaves every field at its default: zero for the integer and decimal columns, Nothing for the
	''' nullable dates and keys; _ddx is not assigned here.
	''' </summary>
	public sub New()
	end sub
	
	''' <summary>
	''' Fixed table name this class maps to; it must match the real table for the base class's data
	''' access.
	''' </summary>
	<IgnoreDataMember> _
	public Overrides readonly Property __table as string
	get
		return "GL_VATREKON"
	end get
	end property
	''' <summary>
	''' Assigning through this goes through the vatrekonno setter, so PropertyModify and change
	''' notification apply, and the Object value is converted to Integer at runtime.
	''' </summary>
	<IgnoreDataMember> _
	Public Overrides Property __primarykey as Object
	get
		return vatrekonno
	end get
	set(value as Object)
		vatrekonno = value
	end set
	end property
	''' <summary>
	''' Column name of the key; it must match the "vatrekonno" key used in _Fields, _FromDictionary,
	''' _ToDictionary and the reader column index.
	''' </summary>
	<IgnoreDataMember> _
	Public Overrides readonly Property __pkcolname as String
		Get
			Return "vatrekonno"
		End Get
	End Property
	''' <summary>
	''' Text form of the key, e.g. key 42 gives "42"; an unsaved row with key 0 gives "0".
	''' </summary>
	Public readonly Property vatrekonno_NiceID as String
		get
			Return vatrekonno.ToString()
		end get
	end property
	Dim _vatrekonno As integer
	<DataMember> _
	Public Overridable Property vatrekonno As integer
		Get
			Return _vatrekonno
		End Get
		Set(value As integer)
		Dim changed as Boolean = False
		' PropertyModify runs before the comparison, so whatever it returns is what gets compared
		' and stored.
		value = PropertyModify("vatrekonno", value)
			' Equal values leave the field untouched and raise no notification, so reassigning the
			' same number does nothing.
			If _vatrekonno <> value  Then changed = True
			If changed Then
				_vatrekonno = value
				' The field is written before the notification, so handlers that read vatrekonno
				' see the new value.
				PropertyHasChanged("vatrekonno")
			End If
		End Set
	End Property
	Dim _addpenalty As decimal
	<DataMember> _
	Public Overridable Property addpenalty As decimal
		Get
			Return _addpenalty
		End Get
		Set(value As decimal)
		Dim changed as Boolean = False
			' Out-of-range input is clamped rather than rejected: anything above the bound for
			' precision 12, scale 2 is replaced by that bound. The check is skipped while _ddx is
			' loading, so values set during a load are stored unchanged, and it still applies when
			' no context is attached.
			If value > MaxValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MaxValuePrecisionScale(12,2)
			' The lower bound uses the same loading guard as the upper one, so both limits are on
			' or off together.
			If value < MinValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MinValuePrecisionScale(12,2)
		' Clamping happens before PropertyModify, so PropertyModify sees the clamped value, and
		' its own result is not clamped again.
		value = PropertyModify("addpenalty", value)
			If _addpenalty <> value  Then changed = True
			If changed Then
				_addpenalty = value
				PropertyHasChanged("addpenalty")
			End If
		End Set
	End Property
	Dim _editdate As date?
	<DataMember> _
	Public Overridable Property editdate As date?
		Get
			Return _editdate
		End Get
		Set(value As date?)
		Dim changed as Boolean = False
		value = PropertyModify("editdate", value)
		' Nullable comparison in two steps: setting Nothing counts as a change only if a date was
		' stored, and a non-null value is compared with Equals, which is False when nothing was
		' stored, so going from no date to a date is a change.
		if Not value.HasValue Then
			if _editdate.HasValue Then changed=True
		ElseIf Not value.Equals(_editdate) Then
			changed=True
		End If
			If changed Then
				_editdate = value
				PropertyHasChanged("editdate")
			End If
		End Set
	End Property
	''' <summary>
	''' No code here relates fromdate to todate; either may be set in any order, and nothing checks
	''' that one precedes the other.
	''' </summary>
	Dim _fromdate As date?
	<DataMember> _
	Public Overridable Property fromdate As date?
		Get
			Return _fromdate
		End Get
		Set(value As date?)
		Dim changed as Boolean = False
		value = PropertyModify("fromdate", value)
		if Not value.HasValue Then
			if _fromdate.HasValue Then changed=True
		ElseIf Not value.Equals(_fromdate) Then
			changed=True
		End If
			If changed Then
				_fromdate = value
				PropertyHasChanged("fromdate")
			End If
		End Set
	End Property
	''' <summary>
	''' inputother and every decimal column below use the addpenalty setter pattern unchanged. Only
	''' the name string passed to PropertyModify and PropertyHasChanged differs, and it must match
	''' the key used in _Fields, _FromDictionary and _ToDictionary.
	''' </summary>
	Dim _inputother As decimal
	<DataMember> _
	Public Overridable Property inputother As decimal
		Get
			Return _inputother
		End Get
		Set(value As decimal)
		Dim changed as Boolean = False
			If value > MaxValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MaxValuePrecisionScale(12,2)
			If value < MinValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MinValuePrecisionScale(12,2)
		value = PropertyModify("inputother", value)
			If _inputother <> value  Then changed = True
			If changed Then
				_inputother = value
				PropertyHasChanged("inputother")
			End If
		End Set
	End Property
	Dim _interest As decimal
	<DataMember> _
	Public Overridable Property interest As decimal
		Get
			Return _interest
		End Get
		Set(value As decimal)
		Dim changed as Boolean = False
			If value > MaxValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MaxValuePrecisionScale(12,2)
			If value < MinValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MinValuePrecisionScale(12,2)
		value = PropertyModify("interest", value)
			If _interest <> value  Then changed = True
			If changed Then
				_interest = value
				PropertyHasChanged("interest")
			End If
		End Set
	End Property
	Dim _lesscredit As decimal
	<DataMember> _
	Public Overridable Property lesscredit As decimal
		Get
			Return _lesscredit
		End Get
		Set(value As decimal)
		Dim changed as Boolean = False
			If value > MaxValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MaxValuePrecisionScale(12,2)
			If value < MinValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MinValuePrecisionScale(12,2)
		value = PropertyModify("lesscredit", value)
			If _lesscredit <> value  Then changed = True
			If changed Then
				_lesscredit = value
				PropertyHasChanged("lesscredit")
			End If
		End Set
	End Property
	Dim _outputother As decimal
	<DataMember> _
	Public Overridable Property outputother As decimal
		Get
			Return _outputother
		End Get
		Set(value As decimal)
		Dim changed as Boolean = False
			If value > MaxValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MaxValuePrecisionScale(12,2)
			If value < MinValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MinValuePrecisionScale(12,2)
		value = PropertyModify("outputother", value)
			If _outputother <> value  Then changed = True
			If changed Then
				_outputother = value
				PropertyHasChanged("outputother")
			End If
		End Set
	End Property
	''' <summary>
	''' Same null-aware comparison as editdate; assigning Nothing clears the date and notifies only
	''' if one was stored.
	''' </summary>
	Dim _todate As date?
	<DataMember> _
	Public Overridable Property todate As date?
		Get
			Return _todate
		End Get
		Set(value As date?)
		Dim changed as Boolean = False
		value = PropertyModify("todate", value)
		if Not value.HasValue Then
			if _todate.HasValue Then changed=True
		ElseIf Not value.Equals(_todate) Then
			changed=True
		End If
			If changed Then
				_todate = value
				PropertyHasChanged("todate")
			End If
		End Set
	End Property
	''' <summary>
	''' Plain integer with no clamp and no zero normalisation, so an absent value is held as 0
	''' rather than Nothing.
	''' </summary>
	Dim _useredit As integer
	<DataMember> _
	Public Overridable Property useredit As integer
		Get
			Return _useredit
		End Get
		Set(value As integer)
		Dim changed as Boolean = False
		value = PropertyModify("useredit", value)
			If _useredit <> value  Then changed = True
			If changed Then
				_useredit = value
				PropertyHasChanged("useredit")
			End If
		End Set
	End Property
	''' <summary>
	''' The four stdrate* columns are independent; no setter derives or checks one from another.
	''' </summary>
	Dim _stdraterc As decimal
	<DataMember> _
	Public Overridable Property stdraterc As decimal
		Get
			Return _stdraterc
		End Get
		Set(value As decimal)
		Dim changed as Boolean = False
			If value > MaxValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MaxValuePrecisionScale(12,2)
			If value < MinValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MinValuePrecisionScale(12,2)
		value = PropertyModify("stdraterc", value)
			If _stdraterc <> value  Then changed = True
			If changed Then
				_stdraterc = value
				PropertyHasChanged("stdraterc")
			End If
		End Set
	End Property
	Dim _stdratevat As decimal
	<DataMember> _
	Public Overridable Property stdratevat As decimal
		Get
			Return _stdratevat
		End Get
		Set(value As decimal)
		Dim changed as Boolean = False
			If value > MaxValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MaxValuePrecisionScale(12,2)
			If value < MinValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MinValuePrecisionScale(12,2)
		value = PropertyModify("stdratevat", value)
			If _stdratevat <> value  Then changed = True
			If changed Then
				_stdratevat = value
				PropertyHasChanged("stdratevat")
			End If
		End Set
	End Property
	Dim _stdratecaprc As decimal
	<DataMember> _
	Public Overridable Property stdratecaprc As decimal
		Get
			Return _stdratecaprc
		End Get
		Set(value As decimal)
		Dim changed as Boolean = False
			If value > MaxValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MaxValuePrecisionScale(12,2)
			If value < MinValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MinValuePrecisionScale(12,2)
		value = PropertyModify("stdratecaprc", value)
			If _stdratecaprc <> value  Then changed = True
			If changed Then
				_stdratecaprc = value
				PropertyHasChanged("stdratecaprc")
			End If
		End Set
	End Property
	Dim _stdratecapvat As decimal
	<DataMember> _
	Public Overridable Property stdratecapvat As decimal
		Get
			Return _stdratecapvat
		End Get
		Set(value As decimal)
		Dim changed as Boolean = False
			If value > MaxValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MaxValuePrecisionScale(12,2)
			If value < MinValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MinValuePrecisionScale(12,2)
		value = PropertyModify("stdratecapvat", value)
			If _stdratecapvat <> value  Then changed = True
			If changed Then
				_stdratecapvat = value
				PropertyHasChanged("stdratecapvat")
			End If
		End Set
	End Property
	Dim _outputadj As decimal
	<DataMember> _
	Public Overridable Property outputadj As decimal
		Get
			Return _outputadj
		End Get
		Set(value As decimal)
		Dim changed as Boolean = False
			If value > MaxValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MaxValuePrecisionScale(12,2)
			If value < MinValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MinValuePrecisionScale(12,2)
		value = PropertyModify("outputadj", value)
			If _outputadj <> value  Then changed = True
			If changed Then
				_outputadj = value
				PropertyHasChanged("outputadj")
			End If
		End Set
	End Property
	Dim _outputadjvat As decimal
	<DataMember> _
	Public Overridable Property outputadjvat As decimal
		Get
			Return _outputadjvat
		End Get
		Set(value As decimal)
		Dim changed as Boolean = False
			If value > MaxValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MaxValuePrecisionScale(12,2)
			If value < MinValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MinValuePrecisionScale(12,2)
		value = PropertyModify("outputadjvat", value)
			If _outputadjvat <> value  Then changed = True
			If changed Then
				_outputadjvat = value
				PropertyHasChanged("outputadjvat")
			End If
		End Set
	End Property
	''' <summary>
	''' outputexceeding and outputnotexceeding are stored separately; neither setter recomputes the
	''' other.
	''' </summary>
	Dim _outputexceeding As decimal
	<DataMember> _
	Public Overridable Property outputexceeding As decimal
		Get
			Return _outputexceeding
		End Get
		Set(value As decimal)
		Dim changed as Boolean = False
			If value > MaxValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MaxValuePrecisionScale(12,2)
			If value < MinValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MinValuePrecisionScale(12,2)
		value = PropertyModify("outputexceeding", value)
			If _outputexceeding <> value  Then changed = True
			If changed Then
				_outputexceeding = value
				PropertyHasChanged("outputexceeding")
			End If
		End Set
	End Property
	Dim _outputnotexceeding As decimal
	<DataMember> _
	Public Overridable Property outputnotexceeding As decimal
		Get
			Return _outputnotexceeding
		End Get
		Set(value As decimal)
		Dim changed as Boolean = False
			If value > MaxValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MaxValuePrecisionScale(12,2)
			If value < MinValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MinValuePrecisionScale(12,2)
		value = PropertyModify("outputnotexceeding", value)
			If _outputnotexceeding <> value  Then changed = True
			If changed Then
				_outputnotexceeding = value
				PropertyHasChanged("outputnotexceeding")
			End If
		End Set
	End Property
	Dim _baddebt As decimal
	<DataMember> _
	Public Overridable Property baddebt As decimal
		Get
			Return _baddebt
		End Get
		Set(value As decimal)
		Dim changed as Boolean = False
			If value > MaxValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MaxValuePrecisionScale(12,2)
			If value < MinValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MinValuePrecisionScale(12,2)
		value = PropertyModify("baddebt", value)
			If _baddebt <> value  Then changed = True
			If changed Then
				_baddebt = value
				PropertyHasChanged("baddebt")
			End If
		End Set
	End Property
	Dim _inputgoods As decimal
	<DataMember> _
	Public Overridable Property inputgoods As decimal
		Get
			Return _inputgoods
		End Get
		Set(value As decimal)
		Dim changed as Boolean = False
			If value > MaxValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MaxValuePrecisionScale(12,2)
			If value < MinValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MinValuePrecisionScale(12,2)
		value = PropertyModify("inputgoods", value)
			If _inputgoods <> value  Then changed = True
			If changed Then
				_inputgoods = value
				PropertyHasChanged("inputgoods")
			End If
		End Set
	End Property
	Dim _inputadj As decimal
	<DataMember> _
	Public Overridable Property inputadj As decimal
		Get
			Return _inputadj
		End Get
		Set(value As decimal)
		Dim changed as Boolean = False
			If value > MaxValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MaxValuePrecisionScale(12,2)
			If value < MinValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MinValuePrecisionScale(12,2)
		value = PropertyModify("inputadj", value)
			If _inputadj <> value  Then changed = True
			If changed Then
				_inputadj = value
				PropertyHasChanged("inputadj")
			End If
		End Set
	End Property
	Dim _inputcap As decimal
	<DataMember> _
	Public Overridable Property inputcap As decimal
		Get
			Return _inputcap
		End Get
		Set(value As decimal)
		Dim changed as Boolean = False
			If value > MaxValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MaxValuePrecisionScale(12,2)
			If value < MinValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MinValuePrecisionScale(12,2)
		value = PropertyModify("inputcap", value)
			If _inputcap <> value  Then changed = True
			If changed Then
				_inputcap = value
				PropertyHasChanged("inputcap")
			End If
		End Set
	End Property
	Dim _zerorate As decimal
	<DataMember> _
	Public Overridable Property zerorate As decimal
		Get
			Return _zerorate
		End Get
		Set(value As decimal)
		Dim changed as Boolean = False
			If value > MaxValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MaxValuePrecisionScale(12,2)
			If value < MinValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MinValuePrecisionScale(12,2)
		value = PropertyModify("zerorate", value)
			If _zerorate <> value  Then changed = True
			If changed Then
				_zerorate = value
				PropertyHasChanged("zerorate")
			End If
		End Set
	End Property
	Dim _zerorateexportedgoods As decimal
	<DataMember> _
	Public Overridable Property zerorateexportedgoods As decimal
		Get
			Return _zerorateexportedgoods
		End Get
		Set(value As decimal)
		Dim changed as Boolean = False
			If value > MaxValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MaxValuePrecisionScale(12,2)
			If value < MinValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MinValuePrecisionScale(12,2)
		value = PropertyModify("zerorateexportedgoods", value)
			If _zerorateexportedgoods <> value  Then changed = True
			If changed Then
				_zerorateexportedgoods = value
				PropertyHasChanged("zerorateexportedgoods")
			End If
		End Set
	End Property
	Dim _exempt As decimal
	<DataMember> _
	Public Overridable Property exempt As decimal
		Get
			Return _exempt
		End Get
		Set(value As decimal)
		Dim changed as Boolean = False
			If value > MaxValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MaxValuePrecisionScale(12,2)
			If value < MinValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MinValuePrecisionScale(12,2)
		value = PropertyModify("exempt", value)
			If _exempt <> value  Then changed = True
			If changed Then
				_exempt = value
				PropertyHasChanged("exempt")
			End If
		End Set
	End Property
	Dim _credit As decimal
	<DataMember> _
	Public Overridable Property credit As decimal
		Get
			Return _credit
		End Get
		Set(value As decimal)
		Dim changed as Boolean = False
			If value > MaxValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MaxValuePrecisionScale(12,2)
			If value < MinValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MinValuePrecisionScale(12,2)
		value = PropertyModify("credit", value)
			If _credit <> value  Then changed = True
			If changed Then
				_credit = value
				PropertyHasChanged("credit")
			End If
		End Set
	End Property
	Dim _penalty As decimal
	<DataMember> _
	Public Overridable Property penalty As decimal
		Get
			Return _penalty
		End Get
		Set(value As decimal)
		Dim changed as Boolean = False
			If value > MaxValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MaxValuePrecisionScale(12,2)
			If value < MinValuePrecisionScale(12,2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then _
				value = MinValuePrecisionScale(12,2)
		value = PropertyModify("penalty", value)
			If _penalty <> value  Then changed = True
			If changed Then
				_penalty = value
				PropertyHasChanged("penalty")
			End If
		End Set
	End Property
	''' <summary>
	''' Nullable foreign key to C_Audit_Trail; the Lastaudit property below caches the matching row.
	''' </summary>
	Dim _lastauditno As integer?
	<DataMember> _
	Public Overridable Property lastauditno As integer?
		Get
			Return _lastauditno
		End Get
		Set(value As integer?)
		' Zero is normalised to Nothing, so 0 and an absent key both mean no audit link; with a
		' Nothing input the comparison itself is Nothing, which If treats as False.
		If value = 0 Then value = Nothing
		Dim changed as Boolean = False
		value = PropertyModify("lastauditno", value)
		if Not value.HasValue Then
			if _lastauditno.HasValue Then changed=True
		ElseIf Not value.Equals(_lastauditno) Then
			changed=True
		End If
			If changed Then
				' The existence check runs only with a context attached, a key being set, no load
				' in progress and __CheckForeignExists on. Not _ddx._loading And
				' __CheckForeignExists uses non-short-circuit And, so both sides are evaluated. A
				' missing row throws before anything is stored, leaving the old key and cached
				' object in place.
				If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __CheckForeignExists) _
				 AndAlso Not _ddx.Exists(Of melredor.Common.C_Audit_Trail)(value) Then _
					Throw New DatabaseNotFoundException(String.Format("C_AUDIT_TRAIL #{0} Does Not Exist In Database [Gl_Vatrekon]",value))
				' Drops the cached C_Audit_Trail so the next Lastaudit read fetches the row for
				' the new key instead of returning the old one.
				_Lastaudit = Nothing
				_lastauditno = value
				PropertyHasChanged("lastauditno")
			End If
		End Set
	End Property
	''' <summary>
	''' Cache for the related row; Nothing means not loaded, which is what isloadedLastaudit
	''' reports.
	''' </summary>
	Private _Lastaudit As melredor.Common.C_Audit_Trail = Nothing
	''' <summary>
	''' Kept out of DataContract and JSON output so only the key lastauditno travels, while property
	''' grids can still show it.
	''' </summary>
	<ComponentModel.Browsable(true)> _
	<IgnoreDataMember> _
	<JsonIgnoreAttribute()> _
	Public Overridable ReadOnly Property Lastaudit As melredor.Common.C_Audit_Trail
		Get
			' Without a key there is nothing to load, so Nothing is returned whether or not
			' __AutoLoad is on.
			If Not _lastauditno.HasValue Then Return Nothing
			' With __AutoLoad the first read triggers loadLastaudit; that method returns silently
			' when _ddx is Nothing under __AutoLoad, so this getter can still return Nothing.
			' Without __AutoLoad, callers must call loadLastaudit first or the read throws.
			If _Lastaudit Is Nothing AndAlso __AutoLoad Then
				loadLastaudit
			ElseIf _Lastaudit Is Nothing Then
				Throw new Exception("Attempted to access Lastaudit before calling loadLastaudit [C_AUDIT_TRAIL]")
			End If
			Return _Lastaudit
		End Get
	End Property
	''' <summary>
	''' Returns Nothing rather than an empty string when there is no key, e.g. key 7 gives "7".
	''' </summary>
	Public ReadOnly Property lastauditno_NiceID As string
		get
			if not lastauditno.HasValue Then return nothing
			return lastauditno.ToString
		end get
	End Property
	''' <summary>
	''' Reports only whether an object is cached, not whether it belongs to the current key.
	''' </summary>
	Public Function isloadedLastaudit() as boolean
		if _Lastaudit Is Nothing Then return false
		Return True
	End Function
	''' <summary>
	''' Keeps the key; the next Lastaudit read reloads or throws depending on __AutoLoad.
	''' </summary>
	Public Sub unloadLastaudit()
			_Lastaudit = Nothing
	End Sub
	''' <summary>
	''' reload forces a fresh fetch even when a matching object is cached; cached chooses
	''' ddx.LoadCached over ddx.Load.
	''' </summary>
	Public Sub loadLastaudit(Optional reload as Boolean = False, Optional cached As Boolean = False)
		Dim ddx as MelreDorContext = _ddx
		' Without a context the load is a silent no-op under __AutoLoad so the getter does not
		' throw, and an error otherwise.
		If ddx Is Nothing Then 
			If __AutoLoad Then Return
			Throw new Exception("_ddx DataContext not set - loadLastaudit")
		end if
		' A cleared key also clears any cached object so the two stay consistent.
		if Not _lastauditno.HasValue Then
			_Lastaudit = Nothing 
			Return
		End If
		' Skips the fetch only when an object is loaded, reload is False and its __primarykey
		' equals _lastauditno; e.g. a cached row 5 with _lastauditno 7 is fetched again.
		If _Lastaudit IsNot Nothing AndAlso Not reload AndAlso Not (_Lastaudit ISNOT Nothing AndAlso _Lastaudit.__primarykey <> _lastauditno) Then Exit Sub
		If cached Then
			_Lastaudit = ddx.LoadCached(Of melredor.Common.C_Audit_Trail)(_lastauditno)
		Else
			_Lastaudit = ddx.Load(Of melredor.Common.C_Audit_Trail)(_lastauditno)
		End If
	End Sub
	''' <summary>
	''' Assigns the related object directly and derives the key from it, bypassing PropertyModify
	''' and the existence check in the lastauditno setter.
	''' </summary>
	Public Sub setLastaudit(ob As melredor.Common.C_Audit_Trail)
		' Starts as changed when nothing was loaded or a different instance was loaded; the
		' branches below may override it.
		Dim changed as Boolean = Not isloadedLastaudit OrElse Lastaudit IsNot ob
		_Lastaudit = ob
		' Clearing keeps the initial changed value, e.g. with nothing loaded and key 3, passing
		' Nothing clears the key and notifies.
		If ob Is Nothing Then
			_lastauditno = Nothing
		ElseIf _lastauditno.HasValue AndAlso _lastauditno = ob.__primarykey Then
			changed = False
		Else
			' The key comes from the object's __primarykey through Convert.ToInt32, which throws
			' if that key cannot convert to an integer.
			_lastauditno = Convert.ToInt32(ob.__primarykey)
			changed = True
		End If
		' Notification names the key property lastauditno, not Lastaudit.
		If changed Then PropertyHasChanged("lastauditno")
	End Sub
	Dim _last_createdate As date?
	<DataMember> _
	Public Overridable Property last_createdate As date?
		Get
			Return _last_createdate
		End Get
		Set(value As date?)
		Dim changed as Boolean = False
		value = PropertyModify("last_createdate", value)
		if Not value.HasValue Then
			if _last_createdate.HasValue Then changed=True
		ElseIf Not value.Equals(_last_createdate) Then
			changed=True
		End If
			If changed Then
				_last_createdate = value
				PropertyHasChanged("last_createdate")
			End If
		End Set
	End Property
	''' <summary>
	''' branchno follows the lastauditno pattern against C_Branches: 0 becomes Nothing, an optional
	''' existence check runs, and the cached Branch is dropped on change.
	''' </summary>
	Dim _branchno As integer?
	<DataMember> _
	Public Overridable Property branchno As integer?
		Get
			Return _branchno
		End Get
		Set(value As integer?)
		If value = 0 Then value = Nothing
		Dim changed as Boolean = False
		value = PropertyModify("branchno", value)
		if Not value.HasValue Then
			if _branchno.HasValue Then changed=True
		ElseIf Not value.Equals(_branchno) Then
			changed=True
		End If
			If changed Then
				' The error message names both the referenced table and this class, so a failed
				' assignment can be traced to Gl_Vatrekon.
				If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __CheckForeignExists) _
				 AndAlso Not _ddx.Exists(Of melredor.Common.C_Branches)(value) Then _
					Throw New DatabaseNotFoundException(String.Format("C_BRANCHES #{0} Does Not Exist In Database [Gl_Vatrekon]",value))
				_Branch = Nothing
				_branchno = value
				PropertyHasChanged("branchno")
			End If
		End Set
	End Property
	''' <summary>
	''' Branch cache, separate from the audit cache; loading, unloading or setting one never touches
	''' the other.
	''' </summary>
	Private _Branch As melredor.Common.C_Branches = Nothing
	<IgnoreDataMember> _
	<JsonIgnoreAttribute()> _
	<ComponentModel.Browsable(true)> _
	Public Overridable ReadOnly Property Branch As melredor.Common.C_Branches
		Get
			If Not _branchno.HasValue Then Return Nothing
			' Same lazy-load rule as Lastaudit: auto-load when allowed, otherwise throw until
			' loadBranch has been called.
			If _Branch Is Nothing AndAlso __AutoLoad Then
				loadBranch
			ElseIf _Branch Is Nothing Then
				Throw new Exception("Attempted to access Branch before calling loadBranch [C_BRANCHES]")
			End If
			Return _Branch
		End Get
	End Property
	Public ReadOnly Property branchno_NiceID As string
		get
			if not branchno.HasValue Then return nothing
			return branchno.ToString
		end get
	End Property
	Public Function isloadedBranch() as boolean
		if _Branch Is Nothing Then return false
		Return True
	End Function
	Public Sub unloadBranch()
			_Branch = Nothing
	End Sub
	Public Sub loadBranch(Optional reload as Boolean = False, Optional cached As Boolean = False)
		Dim ddx as MelreDorContext = _ddx
		If ddx Is Nothing Then 
			If __AutoLoad Then Return
			Throw new Exception("_ddx DataContext not set - loadBranch")
		end if
		if Not _branchno.HasValue Then
			_Branch = Nothing 
			Return
		End If
		If _Branch IsNot Nothing AndAlso Not reload AndAlso Not (_Branch ISNOT Nothing AndAlso _Branch.__primarykey <> _branchno) Then Exit Sub
		' When both flags are passed, reload only bypasses the early exit; cached still decides
		' which context method fetches the row.
		If cached Then
			_Branch = ddx.LoadCached(Of melredor.Common.C_Branches)(_branchno)
		Else
			_Branch = ddx.Load(Of melredor.Common.C_Branches)(_branchno)
		End If
	End Sub
	''' <summary>
	''' Like setLastaudit, no foreign-key check or PropertyModify runs, so any C_Branches object is
	''' accepted as given.
	''' </summary>
	Public Sub setBranch(ob As melredor.Common.C_Branches)
		Dim changed as Boolean = Not isloadedBranch OrElse Branch IsNot ob
		_Branch = ob
		If ob Is Nothing Then
			_branchno = Nothing
		ElseIf _branchno.HasValue AndAlso _branchno = ob.__primarykey Then
			changed = False
		Else
			_branchno = Convert.ToInt32(ob.__primarykey)
			changed = True
		End If
		If changed Then PropertyHasChanged("branchno")
	End Sub
''' <summary>
''' Builds a new name-to-type map on every call and passes it to SanitizeDictionary as the schema
''' for incoming dictionaries.
''' </summary>
Private Shared Function _Fields() As Dictionary(Of String, Type)
	Dim _f As Dictionary(Of String , Type) = New Dictionary(Of String, Type)(30)
	_f.Add("vatrekonno", GetType(integer))
	_f.Add("addpenalty", GetType(decimal))
	_f.Add("editdate", GetType(date?))
	_f.Add("fromdate", GetType(date?))
	_f.Add("inputother", GetType(decimal))
	_f.Add("interest", GetType(decimal))
	_f.Add("lesscredit", GetType(decimal))
	_f.Add("outputother", GetType(decimal))
	_f.Add("todate", GetType(date?))
	_f.Add("useredit", GetType(integer))
	_f.Add("stdraterc", GetType(decimal))
	_f.Add("stdratevat", GetType(decimal))
	_f.Add("stdratecaprc", GetType(decimal))
	_f.Add("stdratecapvat", GetType(decimal))
	_f.Add("outputadj", GetType(decimal))
	_f.Add("outputadjvat", GetType(decimal))
	_f.Add("outputexceeding", GetType(decimal))
	_f.Add("outputnotexceeding", GetType(decimal))
	_f.Add("baddebt", GetType(decimal))
	_f.Add("inputgoods", GetType(decimal))
	_f.Add("inputadj", GetType(decimal))
	_f.Add("inputcap", GetType(decimal))
	_f.Add("zerorate", GetType(decimal))
	_f.Add("zerorateexportedgoods", GetType(decimal))
	_f.Add("exempt", GetType(decimal))
	_f.Add("credit", GetType(decimal))
	_f.Add("penalty", GetType(decimal))
	_f.Add("lastauditno", GetType(integer?))
	' The navigation names Lastaudit and Branch are listed too, typed like their keys, although
	' _FromDictionary never reads those names.
	_f.Add("Lastaudit", GetType(integer?))
	_f.Add("last_createdate", GetType(date?))
	_f.Add("branchno", GetType(integer?))
	_f.Add("Branch", GetType(integer?))
	Return _f
End Function
''' <summary>
''' Shared, so a dictionary can be sanitized before any instance exists; it rebuilds the _Fields map
''' on each call.
''' </summary>
Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, object)) As Dictionary(Of String, object)
	Return SanitizeDictionary(_Fields(), dict)
End Function
''' <summary>
''' Writes straight to backing fields, so no clamping, PropertyModify, change notification or
''' foreign-key check happens. Keys absent from dict leave the field as it was, and DBNull resets
''' it.
''' </summary>
Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, object), Optional Sanitize As Boolean = False)
	If Sanitize Then dict = _SanitizeDictionary(dict)
	Dim _o As Object = Nothing
		If dict.TryGetValue("vatrekonno", _o) Then
			If _o Is DBNull.Value Then
				' Assigning Nothing to an Integer field yields 0, and to a nullable field yields
				' no value; e.g. DBNull for vatrekonno gives key 0.
				_vatrekonno = Nothing
			Else
				' Late-bound conversion from Object; a value that cannot convert to Integer throws
				' InvalidCastException.
				_vatrekonno = _o
			End If
		End If
		If dict.TryGetValue("addpenalty", _o) Then
			If _o Is DBNull.Value Then
				_addpenalty = Nothing
			Else
				' Decimals from a dictionary are stored unclamped, unlike the values taken by the
				' setter and by _FromSQLReader.
				_addpenalty = _o
			End If
		End If
		If dict.TryGetValue("editdate", _o) Then
			If _o Is DBNull.Value Then
				_editdate = Nothing
			Else
				_editdate = _o
			End If
		End If
		If dict.TryGetValue("fromdate", _o) Then
			If _o Is DBNull.Value Then
				_fromdate = Nothing
			Else
				_fromdate = _o
			End If
		End If
		If dict.TryGetValue("inputother", _o) Then
			If _o Is DBNull.Value Then
				_inputother = Nothing
			Else
				_inputother = _o
			End If
		End If
		If dict.TryGetValue("interest", _o) Then
			If _o Is DBNull.Value Then
				_interest = Nothing
			Else
				_interest = _o
			End If
		End If
		If dict.TryGetValue("lesscredit", _o) Then
			If _o Is DBNull.Value Then
				_lesscredit = Nothing
			Else
				_lesscredit = _o
			End If
		End If
		If dict.TryGetValue("outputother", _o) Then
			If _o Is DBNull.Value Then
				_outputother = Nothing
			Else
				_outputother = _o
			End If
		End If
		If dict.TryGetValue("todate", _o) Then
			If _o Is DBNull.Value Then
				_todate = Nothing
			Else
				_todate = _o
			End If
		End If
		If dict.TryGetValue("useredit", _o) Then
			If _o Is DBNull.Value Then
				_useredit = Nothing
			Else
				_useredit = _o
			End If
		End If
		If dict.TryGetValue("stdraterc", _o) Then
			If _o Is DBNull.Value Then
				_stdraterc = Nothing
			Else
				_stdraterc = _o
			End If
		End If
		If dict.TryGetValue("stdratevat", _o) Then
			If _o Is DBNull.Value Then
				_stdratevat = Nothing
			Else
				_stdratevat = _o
			End If
		End If
		If dict.TryGetValue("stdratecaprc", _o) Then
			If _o Is DBNull.Value Then
				_stdratecaprc = Nothing
			Else
				_stdratecaprc = _o
			End If
		End If
		If dict.TryGetValue("stdratecapvat", _o) Then
			If _o Is DBNull.Value Then
				_stdratecapvat = Nothing
			Else
				_stdratecapvat = _o
			End If
		End If
		If dict.TryGetValue("outputadj", _o) Then
			If _o Is DBNull.Value Then
				_outputadj = Nothing
			Else
				_outputadj = _o
			End If
		End If
		If dict.TryGetValue("outputadjvat", _o) Then
			If _o Is DBNull.Value Then
				_outputadjvat = Nothing
			Else
				_outputadjvat = _o
			End If
		End If
		If dict.TryGetValue("outputexceeding", _o) Then
			If _o Is DBNull.Value Then
				_outputexceeding = Nothing
			Else
				_outputexceeding = _o
			End If
		End If
		If dict.TryGetValue("outputnotexceeding", _o) Then
			If _o Is DBNull.Value Then
				_outputnotexceeding = Nothing
			Else
				_outputnotexceeding = _o
			End If
		End If
		If dict.TryGetValue("baddebt", _o) Then
			If _o Is DBNull.Value Then
				_baddebt = Nothing
			Else
				_baddebt = _o
			End If
		End If
		If dict.TryGetValue("inputgoods", _o) Then
			If _o Is DBNull.Value Then
				_inputgoods = Nothing
			Else
				_inputgoods = _o
			End If
		End If
		If dict.TryGetValue("inputadj", _o) Then
			If _o Is DBNull.Value Then
				_inputadj = Nothing
			Else
				_inputadj = _o
			End If
		End If
		If dict.TryGetValue("inputcap", _o) Then
			If _o Is DBNull.Value Then
				_inputcap = Nothing
			Else
				_inputcap = _o
			End If
		End If
		If dict.TryGetValue("zerorate", _o) Then
			If _o Is DBNull.Value Then
				_zerorate = Nothing
			Else
				_zerorate = _o
			End If
		End If
		If dict.TryGetValue("zerorateexportedgoods", _o) Then
			If _o Is DBNull.Value Then
				_zerorateexportedgoods = Nothing
			Else
				_zerorateexportedgoods = _o
			End If
		End If
		If dict.TryGetValue("exempt", _o) Then
			If _o Is DBNull.Value Then
				_exempt = Nothing
			Else
				_exempt = _o
			End If
		End If
		If dict.TryGetValue("credit", _o) Then
			If _o Is DBNull.Value Then
				_credit = Nothing
			Else
				_credit = _o
			End If
		End If
		If dict.TryGetValue("penalty", _o) Then
			If _o Is DBNull.Value Then
				_penalty = Nothing
			Else
				_penalty = _o
			End If
		End If
		' Stored as given, without the 0-to-Nothing normalisation, and the cached Lastaudit object
		' is not cleared, so it may refer to the previous key until reloaded.
		If dict.TryGetValue("lastauditno", _o) Then
			If _o Is DBNull.Value Then
				_lastauditno = Nothing
			Else
				_lastauditno = _o
			End If
		End If
		If dict.TryGetValue("last_createdate", _o) Then
			If _o Is DBNull.Value Then
				_last_createdate = Nothing
			Else
				_last_createdate = _o
			End If
		End If
		' Same as lastauditno: no normalisation and the cached Branch is left in place.
		If dict.TryGetValue("branchno", _o) Then
			If _o Is DBNull.Value Then
				_branchno = Nothing
			Else
				_branchno = _o
			End If
		End If
End Sub
''' <summary>
''' Emits the 30 column fields under the same keys _FromDictionary reads, so a round trip restores
''' every column. Nullable fields with no value are stored as Nothing, not DBNull.
''' </summary>
Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
	Dim dict As Dictionary(Of String, Object) = New Dictionary(Of String, Object)(30) 
	dict.Add("vatrekonno", _vatrekonno)
	dict.Add("addpenalty", _addpenalty)
	dict.Add("editdate", _editdate)
	dict.Add("fromdate", _fromdate)
	dict.Add("inputother", _inputother)
	dict.Add("interest", _interest)
	dict.Add("lesscredit", _lesscredit)
	dict.Add("outputother", _outputother)
	dict.Add("todate", _todate)
	dict.Add("useredit", _useredit)
	dict.Add("stdraterc", _stdraterc)
	dict.Add("stdratevat", _stdratevat)
	dict.Add("stdratecaprc", _stdratecaprc)
	dict.Add("stdratecapvat", _stdratecapvat)
	dict.Add("outputadj", _outputadj)
	dict.Add("outputadjvat", _outputadjvat)
	dict.Add("outputexceeding", _outputexceeding)
	dict.Add("outputnotexceeding", _outputnotexceeding)
	dict.Add("baddebt", _baddebt)
	dict.Add("inputgoods", _inputgoods)
	dict.Add("inputadj", _inputadj)
	dict.Add("inputcap", _inputcap)
	dict.Add("zerorate", _zerorate)
	dict.Add("zerorateexportedgoods", _zerorateexportedgoods)
	dict.Add("exempt", _exempt)
	dict.Add("credit", _credit)
	dict.Add("penalty", _penalty)
	dict.Add("lastauditno", _lastauditno)
	dict.Add("last_createdate", _last_createdate)
	dict.Add("branchno", _branchno)
	Return dict
End Function
''' <summary>
''' colidx maps column name to ordinal; columns missing from the result set are skipped, so a
''' partial select leaves the other fields untouched.
''' </summary>
Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of string, Integer))
		Dim _i As Integer = 0
		If colidx.TryGetValue("vatrekonno", _i) Then
			if reader.isDBNull(_i) Then
				_vatrekonno = Nothing 
			else
				' GetInt32 expects the column to hold a 32-bit integer; another provider type can
				' throw here.
				_vatrekonno = reader.GetInt32(_i)
			end if
		End If
		If colidx.TryGetValue("addpenalty", _i) Then
			if reader.isDBNull(_i) Then
				_addpenalty = Nothing 
			else
				' Only the upper bound is applied when reading: a stored value above the maximum
				' is capped, while a value below the minimum is kept as read.
				_addpenalty = Math.Min(reader.GetDecimal(_i),MaxValuePrecisionScale(12,2))
			end if
		End If
		If colidx.TryGetValue("editdate", _i) Then
			if reader.isDBNull(_i) Then
				_editdate = Nothing 
			else
				' Dates come back as DateTime and are wrapped into the nullable field; DBNull is
				' the only way to get no value.
				_editdate = reader.GetDateTime(_i)
			end if
		End If
		If colidx.TryGetValue("fromdate", _i) Then
			if reader.isDBNull(_i) Then
				_fromdate = Nothing 
			else
				_fromdate = reader.GetDateTime(_i)
			end if
		End If
		If colidx.TryGetValue("inputother", _i) Then
			if reader.isDBNull(_i) Then
				_inputother = Nothing 
			else
				_inputother = Math.Min(reader.GetDecimal(_i),MaxValuePrecisionScale(12,2))
			end if
		End If
		If colidx.TryGetValue("interest", _i) Then
			if reader.isDBNull(_i) Then
				_interest = Nothing 
			else
				_interest = Math.Min(reader.GetDecimal(_i),MaxValuePrecisionScale(12,2))
			end if
		End If
		If colidx.TryGetValue("lesscredit", _i) Then
			if reader.isDBNull(_i) Then
				_lesscredit = Nothing 
			else
				_lesscredit = Math.Min(reader.GetDecimal(_i),MaxValuePrecisionScale(12,2))
			end if
		End If
		If colidx.TryGetValue("outputother", _i) Then
			if reader.isDBNull(_i) Then
				_outputother = Nothing 
			else
				_outputother = Math.Min(reader.GetDecimal(_i),MaxValuePrecisionScale(12,2))
			end if
		End If
		If colidx.TryGetValue("todate", _i) Then
			if reader.isDBNull(_i) Then
				_todate = Nothing 
			else
				_todate = reader.GetDateTime(_i)
			end if
		End If
		If colidx.TryGetValue("useredit", _i) Then
			if reader.isDBNull(_i) Then
				_useredit = Nothing 
			else
				' A DBNull useredit becomes 0, since the field is a plain Integer.
				_useredit = reader.GetInt32(_i)
			end if
		End If
		If colidx.TryGetValue("stdraterc", _i) Then
			if reader.isDBNull(_i) Then
				_stdraterc = Nothing 
			else
				_stdraterc = Math.Min(reader.GetDecimal(_i),MaxValuePrecisionScale(12,2))
			end if
		End If
		If colidx.TryGetValue("stdratevat", _i) Then
			if reader.isDBNull(_i) Then
				_stdratevat = Nothing 
			else
				_stdratevat = Math.Min(reader.GetDecimal(_i),MaxValuePrecisionScale(12,2))
			end if
		End If
		If colidx.TryGetValue("stdratecaprc", _i) Then
			if reader.isDBNull(_i) Then
				_stdratecaprc = Nothing 
			else
				_stdratecaprc = Math.Min(reader.GetDecimal(_i),MaxValuePrecisionScale(12,2))
			end if
		End If
		If colidx.TryGetValue("stdratecapvat", _i) Then
			if reader.isDBNull(_i) Then
				_stdratecapvat = Nothing 
			else
				_stdratecapvat = Math.Min(reader.GetDecimal(_i),MaxValuePrecisionScale(12,2))
			end if
		End If
		If colidx.TryGetValue("outputadj", _i) Then
			if reader.isDBNull(_i) Then
				_outputadj = Nothing 
			else
				_outputadj = Math.Min(reader.GetDecimal(_i),MaxValuePrecisionScale(12,2))
			end if
		End If
		If colidx.TryGetValue("outputadjvat", _i) Then
			if reader.isDBNull(_i) Then
				_outputadjvat = Nothing 
			else
				_outputadjvat = Math.Min(reader.GetDecimal(_i),MaxValuePrecisionScale(12,2))
			end if
		End If
		If colidx.TryGetValue("outputexceeding", _i) Then
			if reader.isDBNull(_i) Then
				_outputexceeding = Nothing 
			else
				_outputexceeding = Math.Min(reader.GetDecimal(_i),MaxValuePrecisionScale(12,2))
			end if
		End If
		If colidx.TryGetValue("outputnotexceeding", _i) Then
			if reader.isDBNull(_i) Then
				_outputnotexceeding = Nothing 
			else
				_outputnotexceeding = Math.Min(reader.GetDecimal(_i),MaxValuePrecisionScale(12,2))
			end if
		End If
		If colidx.TryGetValue("baddebt", _i) Then
			if reader.isDBNull(_i) Then
				_baddebt = Nothing 
			else
				_baddebt = Math.Min(reader.GetDecimal(_i),MaxValuePrecisionScale(12,2))
			end if
		End If
		If colidx.TryGetValue("inputgoods", _i) Then
			if reader.isDBNull(_i) Then
				_inputgoods = Nothing 
			else
				_inputgoods = Math.Min(reader.GetDecimal(_i),MaxValuePrecisionScale(12,2))
			end if
		End If
		If colidx.TryGetValue("inputadj", _i) Then
			if reader.isDBNull(_i) Then
				_inputadj = Nothing 
			else
				_inputadj = Math.Min(reader.GetDecimal(_i),MaxValuePrecisionScale(12,2))
			end if
		End If
		If colidx.TryGetValue("inputcap", _i) Then
			if reader.isDBNull(_i) Then
				_inputcap = Nothing 
			else
				_inputcap = Math.Min(reader.GetDecimal(_i),MaxValuePrecisionScale(12,2))
			end if
		End If
		If colidx.TryGetValue("zerorate", _i) Then
			if reader.isDBNull(_i) Then
				_zerorate = Nothing 
			else
				_zerorate = Math.Min(reader.GetDecimal(_i),MaxValuePrecisionScale(12,2))
			end if
		End If
		If colidx.TryGetValue("zerorateexportedgoods", _i) Then
			if reader.isDBNull(_i) Then
				_zerorateexportedgoods = Nothing 
			else
				_zerorateexportedgoods = Math.Min(reader.GetDecimal(_i),MaxValuePrecisionScale(12,2))
			end if
		End If
		If colidx.TryGetValue("exempt", _i) Then
			if reader.isDBNull(_i) Then
				_exempt = Nothing 
			else
				_exempt = Math.Min(reader.GetDecimal(_i),MaxValuePrecisionScale(12,2))
			end if
		End If
		If colidx.TryGetValue("credit", _i) Then
			if reader.isDBNull(_i) Then
				_credit = Nothing 
			else
				_credit = Math.Min(reader.GetDecimal(_i),MaxValuePrecisionScale(12,2))
			end if
		End If
		If colidx.TryGetValue("penalty", _i) Then
			if reader.isDBNull(_i) Then
				_penalty = Nothing 
			else
				_penalty = Math.Min(reader.GetDecimal(_i),MaxValuePrecisionScale(12,2))
			end if
		End If
		If colidx.TryGetValue("lastauditno", _i) Then
			if reader.isDBNull(_i) Then
				_lastauditno = Nothing 
			else
				' The raw key is stored without clearing _Lastaudit or checking that the row
				' exists.
				_lastauditno = reader.GetInt32(_i)
			end if
		End If
		If colidx.TryGetValue("last_createdate", _i) Then
			if reader.isDBNull(_i) Then
				_last_createdate = Nothing 
			else
				_last_createdate = reader.GetDateTime(_i)
			end if
		End If
		If colidx.TryGetValue("branchno", _i) Then
			if reader.isDBNull(_i) Then
				_branchno = Nothing 
			else
				' As with lastauditno, the cached Branch is not cleared when the reader supplies a
				' new key.
				_branchno = reader.GetInt32(_i)
			end if
		End If
End Sub
End Class

End Namespace
