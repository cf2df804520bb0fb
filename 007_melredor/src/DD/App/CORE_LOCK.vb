' Maps one row of the CORE_LOCK table onto an object whose properties mirror its columns. Each
' column setter passes the value through PropertyModify and calls PropertyHasChanged only when the
' stored value really changes. String columns are cut to 255 characters first. The nullable empno
' and computerno columns are foreign keys, each backed by a lazily loaded related object (Emp,
' Computer) held in a private cache field. A new key clears that cache, and setEmp/setComputer
' assign object and key together. Rows come in through _FromSQLReader or _FromDictionary, which
' write backing fields directly, and go out through _ToDictionary.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports melredor.Employee
Imports melredor.Common


Namespace DD.App
''' <summary>
''' Only the seven DataMember column properties are serialized; table metadata and the cached
''' related objects are left out.
''' </summary>
<System.Serializable, DataContract()> _
Public Class Core_Lock
	Inherits DDbase

#Region "Properties"
	<IgnoreDataMember()> _
	Public Overrides ReadOnly Property __table As String
		Get
			Return "CORE_LOCK"
		End Get
	End Property


	''' <summary>
	''' Reading returns core_lockno boxed as Object; writing goes through the core_lockno setter, so
	''' it raises a change notification.
	''' </summary>
	<IgnoreDataMember()> _
	Public Overrides Property __primarykey() As Object
		Get
			Return core_lockno
		End Get
		Set(ByVal value As Object)
			core_lockno = value
		End Set
	End Property
	<IgnoreDataMember()> _
	Public Overrides ReadOnly Property __pkcolname() As String
		Get
			Return "core_lockno"
		End Get
	End Property

	'core_lockno (System.Int64)
	''' <summary>
	''' no LONGINT NOT NULL, AUTOINC ;
	''' </summary>
	Public ReadOnly Property core_lockno_NiceID() As String
		Get
			' The key is not nullable, so an unset row gives "0" rather than Nothing.
			Return core_lockno.ToString
		End Get
	End Property
	Private _core_lockno As Int64
	''' <summary>
	''' no LONGINT NOT NULL, AUTOINC ;
	''' </summary>
	<DataMember()> _
	Public Overridable Property core_lockno As Int64
		Get
			Return _core_lockno
		End Get
		Set(ByVal value As Int64)
			' PropertyModify may replace the incoming value before the comparison, so the
			' notification reflects what is actually stored; assigning the current value raises
			' nothing.
			Dim changed As Boolean = False
			value = PropertyModify("core_lockno", value)
			If _core_lockno <> value Then changed = True
			If changed Then
				_core_lockno = value
				PropertyHasChanged("core_lockno")
			End If
		End Set
	End Property

	'lockname (System.String)
	''' <summary>
	''' lockname VARCHAR(255);
	''' </summary>
	Private _lockname As String
	''' <summary>
	''' lockname VARCHAR(255);
	''' </summary>
	<DataMember()> _
	Public Overridable Property lockname As String
		Get
			Return _lockname
		End Get
		Set(ByVal value As String)
			Dim changed As Boolean = False
			' Truncation marks the value changed even if it then equals the stored text. Assigning
			' the same 300-character string twice truncates both times to the same 255 characters,
			' yet each assignment still raises PropertyHasChanged.
			If value IsNot Nothing AndAlso value.Length > 255 Then
				value = value.Substring(0, 255)
				changed = True
			End If
			value = PropertyModify("lockname", value)
			' Nothing over Nothing is no change, and Nothing over text is a change; otherwise
			' String.Equals compares case-sensitively.
			If value Is Nothing Then
				If _lockname Is Nothing Then
				Else
					changed = True
				End If
			ElseIf Not value.Equals(_lockname) Then
					changed = True
				End If
			If changed Then
				_lockname = value
				PropertyHasChanged("lockname")
			End If
		End Set
	End Property

	'empno (System.Int32)
	''' <summary>
	''' empno INTEGER;
	''' </summary>
	Public ReadOnly Property empno_NiceID() As String
		Get
			' Returns Nothing, not an empty string, when no employee is set.
			If empno Is Nothing Then Return Nothing
			Return empno.ToString
		End Get
	End Property
	Private _empno As Nullable(Of Int32)
	''' <summary>
	''' empno INTEGER;
	''' </summary>
	<DataMember()> _
	Public Overridable Property empno As Nullable(Of Int32)
		Get
			Return _empno
		End Get
		Set(ByVal value As Nullable(Of Int32))
			' Zero is treated as no employee and stored as Nothing, so assigning 0 to an empty key
			' raises no notification.
			If value = 0 then value = Nothing
			Dim changed As Boolean = False
			value = PropertyModify("empno", value)
			If Not value.HasValue Then
				If _empno.HasValue Then changed = True
			ElseIf Not value.Equals(_empno) Then
				changed = True
			End If
			If changed Then
				' The existence check runs only with a context attached, outside loading, and with
				' __checkForeignExists set. When it throws, the old key and cached employee stay
				' untouched.
				If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (_ddx._loading = False And __checkForeignExists) AndAlso _ddx.Exists(Of melredor.Employee.Employees)(value) = False Then Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Core_Lock]", value))
				' Dropping the cached employee makes the next Emp access load the employee for the
				' new key.
				_Emp = Nothing
				_empno = value
				PropertyHasChanged("empno")
			End If
		End Set
	End Property
	''' <summary>
	''' Nothing here means either no key or not loaded yet; isloadedEmp reports only this field.
	''' </summary>
	Private _Emp As Employees = Nothing
	<IgnoreDataMember()> _
	<Newtonsoft.Json.JsonIgnore()> _
	<Browsable(True)> _
	Public Overridable ReadOnly Property Emp() As Employees
		Get
			' With no key this returns Nothing without loading. Otherwise a missing cache is
			' loaded on demand under __AutoLoad, or else it throws, so callers must call loadEmp
			' first. Under __AutoLoad with no context, it returns Nothing.
			If Not _empno.HasValue Then Return Nothing
			If _Emp Is Nothing Then

				If __AutoLoad Then
					Me.loadEmp()
				Else
					Throw New Exception("Attempted to access Emp before calling loadEmp [EMPLOYEES]")
				End If
			End If
			Return _Emp
		End Get
	End Property
	Public Function isloadedEmp() As Boolean
		If _Emp Is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadEmp()
		_Emp = Nothing
	End Sub
	''' <summary>
	''' reload forces a fresh fetch even if the cached employee matches. cached chooses LoadCached
	''' over Load on the context.
	''' </summary>
	Public Sub loadEmp(Optional reload As Boolean = False, Optional cached As Boolean = false)
		Dim ddx As MelreDorContext = _ddx
		If ddx Is Nothing Then
			If __AutoLoad Then Exit Sub
			Throw New Exception("_ddx DataContext not set - loadEmp")
		End If

		If _empno Is Nothing OrElse Not _empno.HasValue Then
			_Emp = Nothing
			Exit Sub
		End If
		' The fetch is skipped when reload is False and the cached employee's key still equals
		' _empno.
		If _Emp IsNot Nothing Then
			If reload = False Then
				If _Emp IsNot Nothing AndAlso CType(_Emp, melredor.DD.Employee.Employees).__primarykey = _empno Then Exit Sub
			End If
		End If

		If cached Then
			_Emp = ddx.LoadCached(Of melredor.Employee.Employees)(_empno)
		Else
			_Emp = ddx.Load(Of melredor.Employee.Employees)(_empno)
		End If
	End Sub
	''' <summary>
	''' Sets the cached employee and the key together, bypassing PropertyModify, the zero rule and
	''' the existence check of the empno setter.
	''' </summary>
	Public Sub setEmp(ob As melredor.Employee.Employees)
		Dim changed As Boolean
		If isloadedEmp() Then
			' Passing a different instance with the same key sets changed here, but the key
			' comparison below resets it, so no notification is raised.
			If Emp IsNot ob Then changed = True Else changed = False
		Else
			' When nothing is cached, clearing with Nothing still notifies, even if _empno was
			' already empty.
			changed  = True
		End If
		_Emp = ob
		If ob Is Nothing Then
			_empno = Nothing
		Else
			If _empno IsNot Nothing AndAlso _empno = CType(ob, melredor.DD.Employee.Employees).__primarykey Then
				changed = False
			Else
				' The related key is converted with Convert.ToInt32, so a key outside Int32 range
				' throws OverflowException after _Emp has already been replaced.
				_empno = Convert.ToInt32(CType(ob, melredor.DD.Employee.Employees).__primarykey)
				changed = True
			End If

		End If
		If changed Then PropertyHasChanged("empno")
	End Sub

	'empcode (System.String)
	''' <summary>
	''' empcode VARCHAR(255);
	''' </summary>
	Private _empcode As String
	''' <summary>
	''' empcode VARCHAR(255);
	''' </summary>
	<DataMember()> _
	Public Overridable Property empcode As String
		Get
			Return _empcode
		End Get
		Set(ByVal value As String)
			' Same truncate, PropertyModify and compare sequence as lockname.
			Dim changed As Boolean = False
			If value IsNot Nothing AndAlso value.Length > 255 Then
				value = value.Substring(0, 255)
				changed = True
			End If
			value = PropertyModify("empcode", value)
			If value Is Nothing Then
				If _empcode Is Nothing Then
				Else
					changed = True
				End If
			ElseIf Not value.Equals(_empcode) Then
					changed = True
				End If
			If changed Then
				_empcode = value
				PropertyHasChanged("empcode")
			End If
		End Set
	End Property

	'datum_locked (System.DateTime)
	''' <summary>
	''' datum_locked TIMESTAMP;
	''' </summary>
	Private _datum_locked As Nullable(Of DateTime)
	''' <summary>
	''' datum_locked TIMESTAMP;
	''' </summary>
	<DataMember()> _
	Public Overridable Property datum_locked As Nullable(Of DateTime)
		Get
			Return _datum_locked
		End Get
		Set(ByVal value As Nullable(Of DateTime))
			' Unlike the integer keys, there is no zero rule; Nothing clears the value, and
			' Nullable.Equals compares timestamps exactly.
			Dim changed As Boolean = False
			value = PropertyModify("datum_locked", value)
			If Not value.HasValue Then
				If _datum_locked.HasValue Then changed = True
			ElseIf Not value.Equals(_datum_locked) Then
				changed = True
			End If
			If changed Then
				_datum_locked = value
				PropertyHasChanged("datum_locked")
			End If
		End Set
	End Property

	'computerno (System.Int32)
	''' <summary>
	''' computerno INTEGER;
	''' </summary>
	Public ReadOnly Property computerno_NiceID() As String
		Get
			If computerno Is Nothing Then Return Nothing
			Return computerno.ToString
		End Get
	End Property
	Private _computerno As Nullable(Of Int32)
	''' <summary>
	''' computerno INTEGER;
	''' </summary>
	<DataMember()> _
	Public Overridable Property computerno As Nullable(Of Int32)
		Get
			Return _computerno
		End Get
		Set(ByVal value As Nullable(Of Int32))
			' Zero becomes Nothing, as for empno.
			If value = 0 then value = Nothing
			Dim changed As Boolean = False
			value = PropertyModify("computerno", value)
			If Not value.HasValue Then
				If _computerno.HasValue Then changed = True
			ElseIf Not value.Equals(_computerno) Then
				changed = True
			End If
			If changed Then
				' Same conditional existence check as empno, against C_Computerclients.
				If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (_ddx._loading = False And __checkForeignExists) AndAlso _ddx.Exists(Of melredor.Common.C_Computerclients)(value) = False Then Throw New DatabaseNotFoundException(String.Format("C_COMPUTERCLIENTS #{0} Does Not Exist In Database [Core_Lock]", value))
				' Clearing the cache ensures Computer reloads for the new key.
				_Computer = Nothing
				_computerno = value
				PropertyHasChanged("computerno")
			End If
		End Set
	End Property
	Private _Computer As C_Computerclients = Nothing
	<IgnoreDataMember()> _
	<Newtonsoft.Json.JsonIgnore()> _
	<Browsable(True)> _
	Public Overridable ReadOnly Property Computer() As C_Computerclients
		Get
			' Same on-demand rules as Emp: Nothing without a key, autoload or throw without a
			' cached object.
			If Not _computerno.HasValue Then Return Nothing
			If _Computer Is Nothing Then

				If __AutoLoad Then
					Me.loadComputer()
				Else
					Throw New Exception("Attempted to access Computer before calling loadComputer [C_COMPUTERCLIENTS]")
				End If
			End If
			Return _Computer
		End Get
	End Property
	Public Function isloadedComputer() As Boolean
		If _Computer Is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadComputer()
		_Computer = Nothing
	End Sub
	''' <summary>
	''' Same reload and cached options as loadEmp.
	''' </summary>
	Public Sub loadComputer(Optional reload As Boolean = False, Optional cached As Boolean = false)
		Dim ddx As MelreDorContext = _ddx
		If ddx Is Nothing Then
			If __AutoLoad Then Exit Sub
			Throw New Exception("_ddx DataContext not set - loadComputer")
		End If

		If _computerno Is Nothing OrElse Not _computerno.HasValue Then
			_Computer = Nothing
			Exit Sub
		End If
		If _Computer IsNot Nothing Then
			If reload = False Then
				' A cached computer is kept when its key still matches and no reload is asked for.
				If _Computer IsNot Nothing AndAlso CType(_Computer, melredor.DD.Common.C_Computerclients).__primarykey = _computerno Then Exit Sub
			End If
		End If

		If cached Then
			_Computer = ddx.LoadCached(Of melredor.Common.C_Computerclients)(_computerno)
		Else
			_Computer = ddx.Load(Of melredor.Common.C_Computerclients)(_computerno)
		End If
	End Sub
	''' <summary>
	''' Same rules as setEmp: a same-key instance raises no notification, and clearing an unloaded
	''' reference always does.
	''' </summary>
	Public Sub setComputer(ob As melredor.Common.C_Computerclients)
		Dim changed As Boolean
		If isloadedComputer() Then
			If Computer IsNot ob Then changed = True Else changed = False
		Else
			changed  = True
		End If
		_Computer = ob
		If ob Is Nothing Then
			_computerno = Nothing
		Else
			If _computerno IsNot Nothing AndAlso _computerno = CType(ob, melredor.DD.Common.C_Computerclients).__primarykey Then
				changed = False
			Else
				_computerno = Convert.ToInt32(CType(ob, melredor.DD.Common.C_Computerclients).__primarykey)
				changed = True
			End If

		End If
		If changed Then PropertyHasChanged("computerno")
	End Sub

	'computername (System.String)
	''' <summary>
	''' computername VARCHAR(255);
	''' </summary>
	Private _computername As String
	''' <summary>
	''' computername VARCHAR(255);
	''' </summary>
	<DataMember()> _
	Public Overridable Property computername As String
		Get
			Return _computername
		End Get
		Set(ByVal value As String)
			' Same 255-character truncation, which marks the value changed even when the stored
			' text ends up equal.
			Dim changed As Boolean = False
			If value IsNot Nothing AndAlso value.Length > 255 Then
				value = value.Substring(0, 255)
				changed = True
			End If
			value = PropertyModify("computername", value)
			If value Is Nothing Then
				If _computername Is Nothing Then
				Else
					changed = True
				End If
			ElseIf Not value.Equals(_computername) Then
					changed = True
				End If
			If changed Then
				_computername = value
				PropertyHasChanged("computername")
			End If
		End Set
	End Property

#End Region

#Region "Dictionary Functions"
	''' <summary>
	''' Name-to-type map handed to SanitizeDictionary. Emp and Computer are listed with their key
	''' types, giving nine entries; the capacity of 7 is only an initial size.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, System.Type)
		Dim ret As New Dictionary(Of String, System.Type)(7)
		ret("core_lockno") = GetType(System.Int64)
		ret("lockname") = GetType(System.String)
		ret("empno") = GetType(Nullable(Of System.Int32))
		ret("Emp") = GetType(Nullable(Of System.Int32))
		ret("empcode") = GetType(System.String)
		ret("datum_locked") = GetType(Nullable(Of System.DateTime))
		ret("computerno") = GetType(Nullable(Of System.Int32))
		ret("Computer") = GetType(Nullable(Of System.Int32))
		ret("computername") = GetType(System.String)
		Return ret
	End Function
	Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		Return DDbase.SanitizeDictionary(_Fields(), dict)
	End Function

	''' <summary>
	''' Writes backing fields directly, so no truncation, zero rule, existence check or notification
	''' applies. Cached Emp and Computer are not cleared either. A key missing from dict leaves its
	''' field unchanged, and DBNull clears it.
	''' </summary>
	Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
		If sanitize Then dict = _SanitizeDictionary(dict)

		Dim obj As Object = Nothing

		If dict.TryGetValue("core_lockno", obj) Then
			If obj Is DBNull.Value Then
				' core_lockno cannot hold Nothing, so DBNull yields 0.
				_core_lockno = Nothing
			Else
				' Assigning from Object relies on a runtime conversion, so a value that cannot
				' convert to the field's type throws here.
				_core_lockno = obj
			End If
		End If
		If dict.TryGetValue("lockname", obj) Then
			If obj Is DBNull.Value Then
				_lockname = Nothing
			Else
				_lockname = obj
			End If
		End If
		If dict.TryGetValue("empno", obj) Then
			If obj Is DBNull.Value Then
				_empno = Nothing
			Else
				_empno = obj
			End If
		End If
		If dict.TryGetValue("empcode", obj) Then
			If obj Is DBNull.Value Then
				_empcode = Nothing
			Else
				_empcode = obj
			End If
		End If
		If dict.TryGetValue("datum_locked", obj) Then
			If obj Is DBNull.Value Then
				_datum_locked = Nothing
			Else
				_datum_locked = obj
			End If
		End If
		If dict.TryGetValue("computerno", obj) Then
			If obj Is DBNull.Value Then
				_computerno = Nothing
			Else
				_computerno = obj
			End If
		End If
		If dict.TryGetValue("computername", obj) Then
			If obj Is DBNull.Value Then
				_computername = Nothing
			Else
				_computername = obj
			End If
		End If
	End Sub

	''' <summary>
	''' Holds only the seven columns, not Emp or Computer. An empty nullable is stored as Nothing,
	''' because boxing an empty Nullable gives Nothing, not DBNull.
	''' </summary>
	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		Dim dict As New Dictionary(Of String, Object)(7)

		dict("core_lockno") = _core_lockno
		dict("lockname") = _lockname
		dict("empno") = _empno
		dict("empcode") = _empcode
		dict("datum_locked") = _datum_locked
		dict("computerno") = _computerno
		dict("computername") = _computername

		Return dict
	End Function

	''' <summary>
	''' colidx maps column names to reader ordinals. A column absent from colidx leaves its field
	''' unchanged, which allows partial selects. Like _FromDictionary, this bypasses the setters and
	''' notifications.
	''' </summary>
	Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
		Dim idx As Integer = 0

		If colidx.TryGetValue("core_lockno", idx) Then
			If reader.IsDBNull(idx) Then
				' DBNull gives 0 for the non-nullable key.
				_core_lockno = Nothing
			Else
				' The typed getters expect each column's provider type to match; GetInt64,
				' GetInt32, GetString and GetDateTime are called per column.
				_core_lockno = reader.GetInt64(idx)
			End If
		End If
		If colidx.TryGetValue("lockname", idx) Then
			If reader.IsDBNull(idx) Then
				_lockname = Nothing
			Else
				_lockname = reader.GetString(idx)
			End If
		End If
		If colidx.TryGetValue("empno", idx) Then
			If reader.IsDBNull(idx) Then
				_empno = Nothing
			Else
				_empno = reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("empcode", idx) Then
			If reader.IsDBNull(idx) Then
				_empcode = Nothing
			Else
				_empcode = reader.GetString(idx)
			End If
		End If
		If colidx.TryGetValue("datum_locked", idx) Then
			If reader.IsDBNull(idx) Then
				_datum_locked = Nothing
			Else
				_datum_locked = reader.GetDateTime(idx)
			End If
		End If
		If colidx.TryGetValue("computerno", idx) Then
			If reader.IsDBNull(idx) Then
				_computerno = Nothing
			Else
				_computerno = reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("computername", idx) Then
			If reader.IsDBNull(idx) Then
				_computername = Nothing
			Else
				_computername = reader.GetString(idx)
			End If
		End If
	End Sub

#End Region

End Class
End Namespace
