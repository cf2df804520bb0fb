' Holds part of Stmaster's database fields: five nullable integer keys that each pair with a
' lazily loaded related object, plus two length-capped strings, a nullable date and several
' Boolean flags. Every setter runs the same pipeline: normalize the incoming value, pass it
' through PropertyModify, compare it with the stored field, and only on a real change store it and
' call PropertyHasChanged. For each key, changing it discards the cached object, loadX fills that
' object from the _ddx context, and setX writes object and key together. Reading a related object
' before loadX throws unless __AutoLoad is on, in which case the read loads it on demand.
Imports melredor.Stock

Namespace DD.Stock
Partial Public Class Stmaster
    Inherits DDBase

#Region "Database Fields"
	''' <summary>
	''' Int32? key to a Stmaster_Custom_List1 row; 0 and Nothing both mean no linked row, and only
	''' Nothing is ever stored.
	''' </summary>
	<System.Runtime.Serialization.DataMemberAttribute()> _
Public Overridable Property custom_list1no As Int32?
		Get
			Return _custom_list1no
		End Get
		Set(value As Int32?)
			' For a Nothing value the comparison yields Nothing, which If treats as False, so only
			' a real 0 is converted; assigning 0 to an unset key therefore raises no change.
			If value = 0 Then value = Nothing
			Dim is_changed As Boolean = False
'--- START PROPERTY CHANGED VALIDATION RULES ---
			value = Me.PropertyModify("custom_list1no", value)
'--- END PROPERTY CHANGED VALIDATION RULES ---
			If value Is Nothing Then
				If _custom_list1no Is Nothing Then
					' no change
				Else
					is_changed = True
				End If
			Else
				' Equals on Int32? compares values: 5 against a stored 5 is no change, while 5
				' against a stored Nothing is a change.
				If value.Equals(_custom_list1no) Then
					' no change
				Else
					is_changed = True
				End If
			End If
			If is_changed Then
				' The existence check runs only on a real change to a non-Nothing key, with a
				' context attached, the context not loading and __checkForeignExists on; it throws
				' before any field is written, so a rejected key leaves both key and cached object
				' untouched.
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Stock.Stmaster_Custom_List1)(value) Then Throw New DatabaseNotFoundException(String.Format("STMASTER_CUSTOM_LIST1 #{0} Does Not Exist In Database [Stmaster]",value))
				' Dropping the cached object first means Custom_List1 can never hand back the row
				' for the previous key; the next read reloads or throws.
				_Custom_List1 = Nothing
				_custom_list1no = value
				PropertyHasChanged("custom_list1no")
			End If
			
		End Set
	End Property

	''' <summary>
	''' Excluded from JSON and data-contract serialization, so only custom_list1no travels and the
	''' object must be reloaded on the receiving side.
	''' </summary>
	<System.ComponentModel.Browsable(true)>
<Newtonsoft.Json.JsonIgnore()>
<System.Runtime.Serialization.IgnoreDataMember()> _
Public Overridable ReadOnly Property Custom_List1 As Global.melredor.Stock.Stmaster_Custom_List1
		Get
			' An unset key short-circuits to Nothing without consulting the context, so it neither
			' loads nor throws.
			If _custom_list1no Is Nothing Then Return Nothing
			If _Custom_List1 Is Nothing Then
				If __AutoLoad Then
					' With __AutoLoad on but no context, loadCustom_List1 returns quietly, so this
					' getter returns Nothing even though a key is set.
					loadCustom_List1()
				Else
					' Without __AutoLoad, callers must call loadCustom_List1 or setCustom_List1
					' before reading this property.
					Throw New System.Exception("Attempted to access Custom_List1 before calling loadCustom_List1 [STMASTER_CUSTOM_LIST1]")
				End If
			End If
			Return _Custom_List1
		End Get
	End Property

	''' <summary>
	''' Text form of the key for display, for example 12 gives "12"; an unset key gives Nothing
	''' rather than an empty string.
	''' </summary>
	Public ReadOnly Property custom_list1no_NiceID As String
		Get
		If custom_list1no Is Nothing Then Return Nothing
		Return custom_list1no.ToString
		End Get
	End Property

	'''<summary>Check if Custom_List1 object is loaded</summary>
	Public Function isloadedCustom_List1() As Boolean
		' setCustom_List1 relies on this to decide whether a reference comparison against the
		' cached object is meaningful.
		If _Custom_List1 Is Nothing Then Return False
		Return True
	End Function

	'''<summary>Unload Custom_List1 object</summary>
	Public Sub unloadCustom_List1()
		' Only the cached object is dropped; the key and change tracking are untouched, and the
		' next read reloads or throws.
		_Custom_List1 = Nothing
	End Sub

	'''<summary>Load Custom_List1 object</summary>
	Public Overloads Sub loadCustom_List1(Optional reload As Boolean = False, Optional ByVal cached As Boolean = False)
		Dim myddx As MelreDorContext = _ddx
		' Single-line If: with no context this is a silent return under __AutoLoad and an
		' exception otherwise.
		If myddx Is Nothing Then If __AutoLoad Then Exit Sub Else Throw New System.Exception("_ddx DataContext not set - loadCustom_List1")

		' An unset key also clears any stale cached object.
		If _custom_list1no Is Nothing Then
			_Custom_List1 = Nothing
		Else

			' Decides whether to fetch: a cached object is kept unless reload is True or its
			' __primarykey differs from the key, and with nothing cached it always fetches; for
			' example cached key 3, field 3, reload False exits, but field 4 refetches.
			If Not _Custom_List1 Is Nothing Then
				If reload Then
			ElseIf Not _Custom_List1 Is Nothing AndAlso Not DirectCast(_Custom_List1, Stmaster_Custom_List1).__primarykey = _custom_list1no Then
			Else
				Exit Sub
				End If
			End If

			' cached picks myddx.LoadCached instead of myddx.Load; the result replaces whatever
			' was cached.
			If cached Then
				_Custom_List1 = myddx.LoadCached(Of Global.melredor.Stock.Stmaster_Custom_List1)(_custom_list1no)
			Else
				_Custom_List1 = myddx.Load(Of Global.melredor.Stock.Stmaster_Custom_List1)(_custom_list1no)
			End If
		End If

	End Sub

	''' <summary>
	''' Writes object and key together without going through the custom_list1no setter, so zero
	''' normalization, PropertyModify and the existence check are not applied here.
	''' </summary>
	Public Sub setCustom_List1(ob As Global.melredor.Stock.Stmaster_Custom_List1)
		Dim changed As Boolean
		' Starting value of changed: with an object cached, a different reference counts as a
		' change; with none cached, it starts as True.
		If isloadedCustom_List1() Then
			' isloaded is True here, so the getter returns the cached field without triggering a
			' load.
			If Not (Custom_List1 Is ob) Then changed = True
		Else
			changed = True
		End If
		_Custom_List1 = ob
		' Passing Nothing clears the key but keeps changed from above, so clearing with nothing
		' cached notifies even when the key was already Nothing.
		If ob Is Nothing Then
			_custom_list1no = Nothing
		ElseIf Not Me._custom_list1no Is Nothing AndAlso Me._custom_list1no = DirectCast(ob, Stmaster_Custom_List1).__primarykey Then
			changed = False
		Else
			' A differing key is stored, for example __primarykey 9 makes custom_list1no 9, and
			' the change is always reported.
			_custom_list1no = Convert.ToInt32(DirectCast(ob, Stmaster_Custom_List1).__primarykey)
			changed = True
		End If
		' The notification names the key, not the object, since the key is the persisted field.
		If changed Then PropertyHasChanged("custom_list1no")
	End Sub

	''' <summary>
	''' Same pipeline as custom_list1no, validated against Stmaster_Custom_List2 rows.
	''' </summary>
	<System.Runtime.Serialization.DataMemberAttribute()> _
Public Overridable Property custom_list2no As Int32?
		Get
			Return _custom_list2no
		End Get
		Set(value As Int32?)
			If value = 0 Then value = Nothing
			Dim is_changed As Boolean = False
'--- START PROPERTY CHANGED VALIDATION RULES ---
			value = Me.PropertyModify("custom_list2no", value)
'--- END PROPERTY CHANGED VALIDATION RULES ---
			If value Is Nothing Then
				If _custom_list2no Is Nothing Then
					' no change
				Else
					is_changed = True
				End If
			Else
				If value.Equals(_custom_list2no) Then
					' no change
				Else
					is_changed = True
				End If
			End If
			If is_changed Then
				' For example setting 8 with checks active and no row 8 throws with 8 in the
				' message, and _custom_list2no keeps its previous value.
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Stock.Stmaster_Custom_List2)(value) Then Throw New DatabaseNotFoundException(String.Format("STMASTER_CUSTOM_LIST2 #{0} Does Not Exist In Database [Stmaster]",value))
				_Custom_List2 = Nothing
				_custom_list2no = value
				PropertyHasChanged("custom_list2no")
			End If
			
		End Set
	End Property

	<System.ComponentModel.Browsable(true)>
<Newtonsoft.Json.JsonIgnore()>
<System.Runtime.Serialization.IgnoreDataMember()> _
Public Overridable ReadOnly Property Custom_List2 As Global.melredor.Stock.Stmaster_Custom_List2
		Get
			' As with Custom_List1, this reads only the cached field and the key; no context call
			' happens when the key is unset.
			If _custom_list2no Is Nothing Then Return Nothing
			If _Custom_List2 Is Nothing Then
				If __AutoLoad Then
					loadCustom_List2()
				Else
					Throw New System.Exception("Attempted to access Custom_List2 before calling loadCustom_List2 [STMASTER_CUSTOM_LIST2]")
				End If
			End If
			Return _Custom_List2
		End Get
	End Property

	Public ReadOnly Property custom_list2no_NiceID As String
		Get
		If custom_list2no Is Nothing Then Return Nothing
		Return custom_list2no.ToString
		End Get
	End Property

	'''<summary>Check if Custom_List2 object is loaded</summary>
	Public Function isloadedCustom_List2() As Boolean
		If _Custom_List2 Is Nothing Then Return False
		Return True
	End Function

	'''<summary>Unload Custom_List2 object</summary>
	Public Sub unloadCustom_List2()
		_Custom_List2 = Nothing
	End Sub

	'''<summary>Load Custom_List2 object</summary>
	Public Overloads Sub loadCustom_List2(Optional reload As Boolean = False, Optional ByVal cached As Boolean = False)
		Dim myddx As MelreDorContext = _ddx
		' Callers that require a loaded object should not depend on this call under __AutoLoad,
		' since a missing context makes it return without loading.
		If myddx Is Nothing Then If __AutoLoad Then Exit Sub Else Throw New System.Exception("_ddx DataContext not set - loadCustom_List2")

		If _custom_list2no Is Nothing Then
			_Custom_List2 = Nothing
		Else

			If Not _Custom_List2 Is Nothing Then
				' reload True forces a fresh fetch even when the cached object already matches the
				' key.
				If reload Then
			ElseIf Not _Custom_List2 Is Nothing AndAlso Not DirectCast(_Custom_List2, Stmaster_Custom_List2).__primarykey = _custom_list2no Then
			Else
				Exit Sub
				End If
			End If

			If cached Then
				_Custom_List2 = myddx.LoadCached(Of Global.melredor.Stock.Stmaster_Custom_List2)(_custom_list2no)
			Else
				_Custom_List2 = myddx.Load(Of Global.melredor.Stock.Stmaster_Custom_List2)(_custom_list2no)
			End If
		End If

	End Sub

	Public Sub setCustom_List2(ob As Global.melredor.Stock.Stmaster_Custom_List2)
		Dim changed As Boolean
		If isloadedCustom_List2() Then
			' Identity, not equality, of the objects decides this first test.
			If Not (Custom_List2 Is ob) Then changed = True
		Else
			changed = True
		End If
		_Custom_List2 = ob
		If ob Is Nothing Then
			_custom_list2no = Nothing
		ElseIf Not Me._custom_list2no Is Nothing AndAlso Me._custom_list2no = DirectCast(ob, Stmaster_Custom_List2).__primarykey Then
			changed = False
		Else
			_custom_list2no = Convert.ToInt32(DirectCast(ob, Stmaster_Custom_List2).__primarykey)
			changed = True
		End If
		If changed Then PropertyHasChanged("custom_list2no")
	End Sub

	''' <summary>
	''' Same pipeline as custom_list1no, validated against Stmaster_Custom_List3 rows.
	''' </summary>
	<System.Runtime.Serialization.DataMemberAttribute()> _
Public Overridable Property custom_list3no As Int32?
		Get
			Return _custom_list3no
		End Get
		Set(value As Int32?)
			If value = 0 Then value = Nothing
			Dim is_changed As Boolean = False
'--- START PROPERTY CHANGED VALIDATION RULES ---
			value = Me.PropertyModify("custom_list3no", value)
'--- END PROPERTY CHANGED VALIDATION RULES ---
			If value Is Nothing Then
				If _custom_list3no Is Nothing Then
					' no change
				Else
					is_changed = True
				End If
			Else
				' Reached only for a non-Nothing value, so Equals is never called on an empty
				' nullable here.
				If value.Equals(_custom_list3no) Then
					' no change
				Else
					is_changed = True
				End If
			End If
			If is_changed Then
				' While the context is loading the existence check is skipped, so keys read from
				' the database are accepted without extra lookups.
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Stock.Stmaster_Custom_List3)(value) Then Throw New DatabaseNotFoundException(String.Format("STMASTER_CUSTOM_LIST3 #{0} Does Not Exist In Database [Stmaster]",value))
				_Custom_List3 = Nothing
				_custom_list3no = value
				PropertyHasChanged("custom_list3no")
			End If
			
		End Set
	End Property

	<System.ComponentModel.Browsable(true)>
<Newtonsoft.Json.JsonIgnore()>
<System.Runtime.Serialization.IgnoreDataMember()> _
Public Overridable ReadOnly Property Custom_List3 As Global.melredor.Stock.Stmaster_Custom_List3
		Get
			' A set key with no cached object and __AutoLoad off throws here rather than returning
			' Nothing.
			If _custom_list3no Is Nothing Then Return Nothing
			If _Custom_List3 Is Nothing Then
				If __AutoLoad Then
					loadCustom_List3()
				Else
					Throw New System.Exception("Attempted to access Custom_List3 before calling loadCustom_List3 [STMASTER_CUSTOM_LIST3]")
				End If
			End If
			Return _Custom_List3
		End Get
	End Property

	Public ReadOnly Property custom_list3no_NiceID As String
		Get
		If custom_list3no Is Nothing Then Return Nothing
		Return custom_list3no.ToString
		End Get
	End Property

	'''<summary>Check if Custom_List3 object is loaded</summary>
	Public Function isloadedCustom_List3() As Boolean
		If _Custom_List3 Is Nothing Then Return False
		Return True
	End Function

	'''<summary>Unload Custom_List3 object</summary>
	Public Sub unloadCustom_List3()
		_Custom_List3 = Nothing
	End Sub

	'''<summary>Load Custom_List3 object</summary>
	Public Overloads Sub loadCustom_List3(Optional reload As Boolean = False, Optional ByVal cached As Boolean = False)
		Dim myddx As MelreDorContext = _ddx
		' Throws only when no context is attached and __AutoLoad is off.
		If myddx Is Nothing Then If __AutoLoad Then Exit Sub Else Throw New System.Exception("_ddx DataContext not set - loadCustom_List3")

		If _custom_list3no Is Nothing Then
			_Custom_List3 = Nothing
		Else

			' A cached object whose __primarykey no longer matches _custom_list3no is replaced
			' rather than returned.
			If Not _Custom_List3 Is Nothing Then
				If reload Then
			ElseIf Not _Custom_List3 Is Nothing AndAlso Not DirectCast(_Custom_List3, Stmaster_Custom_List3).__primarykey = _custom_list3no Then
			Else
				Exit Sub
				End If
			End If

			If cached Then
				_Custom_List3 = myddx.LoadCached(Of Global.melredor.Stock.Stmaster_Custom_List3)(_custom_list3no)
			Else
				_Custom_List3 = myddx.Load(Of Global.melredor.Stock.Stmaster_Custom_List3)(_custom_list3no)
			End If
		End If

	End Sub

	Public Sub setCustom_List3(ob As Global.melredor.Stock.Stmaster_Custom_List3)
		Dim changed As Boolean
		If isloadedCustom_List3() Then
			' Different reference marks a change for now; the key comparison below may reverse it.
			If Not (Custom_List3 Is ob) Then changed = True
		Else
			changed = True
		End If
		_Custom_List3 = ob
		If ob Is Nothing Then
			_custom_list3no = Nothing
		ElseIf Not Me._custom_list3no Is Nothing AndAlso Me._custom_list3no = DirectCast(ob, Stmaster_Custom_List3).__primarykey Then
			changed = False
		Else
			' The key comes from the object's __primarykey converted with Convert.ToInt32, not
			' from a separate lookup.
			_custom_list3no = Convert.ToInt32(DirectCast(ob, Stmaster_Custom_List3).__primarykey)
			changed = True
		End If
		If changed Then PropertyHasChanged("custom_list3no")
	End Sub

	''' <summary>
	''' Same pipeline as custom_list1no, validated against Stmaster_Custom_List4 rows.
	''' </summary>
	<System.Runtime.Serialization.DataMemberAttribute()> _
Public Overridable Property custom_list4no As Int32?
		Get
			Return _custom_list4no
		End Get
		Set(value As Int32?)
			If value = 0 Then value = Nothing
			Dim is_changed As Boolean = False
'--- START PROPERTY CHANGED VALIDATION RULES ---
			value = Me.PropertyModify("custom_list4no", value)
'--- END PROPERTY CHANGED VALIDATION RULES ---
			If value Is Nothing Then
				If _custom_list4no Is Nothing Then
					' no change
				Else
					is_changed = True
				End If
			Else
				If value.Equals(_custom_list4no) Then
					' no change
				Else
					is_changed = True
				End If
			End If
			If is_changed Then
				' Exists is called only after a change is detected, so reassigning the current key
				' costs no database round trip.
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Stock.Stmaster_Custom_List4)(value) Then Throw New DatabaseNotFoundException(String.Format("STMASTER_CUSTOM_LIST4 #{0} Does Not Exist In Database [Stmaster]",value))
				_Custom_List4 = Nothing
				_custom_list4no = value
				PropertyHasChanged("custom_list4no")
			End If
			
		End Set
	End Property

	<System.ComponentModel.Browsable(true)>
<Newtonsoft.Json.JsonIgnore()>
<System.Runtime.Serialization.IgnoreDataMember()> _
Public Overridable ReadOnly Property Custom_List4 As Global.melredor.Stock.Stmaster_Custom_List4
		Get
			If _custom_list4no Is Nothing Then Return Nothing
			' Lazy load point for Custom_List4; the loaded object stays cached until the key
			' changes or unloadCustom_List4 runs.
			If _Custom_List4 Is Nothing Then
				If __AutoLoad Then
					loadCustom_List4()
				Else
					Throw New System.Exception("Attempted to access Custom_List4 before calling loadCustom_List4 [STMASTER_CUSTOM_LIST4]")
				End If
			End If
			Return _Custom_List4
		End Get
	End Property

	Public ReadOnly Property custom_list4no_NiceID As String
		Get
		If custom_list4no Is Nothing Then Return Nothing
		Return custom_list4no.ToString
		End Get
	End Property

	'''<summary>Check if Custom_List4 object is loaded</summary>
	Public Function isloadedCustom_List4() As Boolean
		If _Custom_List4 Is Nothing Then Return False
		Return True
	End Function

	'''<summary>Unload Custom_List4 object</summary>
	Public Sub unloadCustom_List4()
		_Custom_List4 = Nothing
	End Sub

	'''<summary>Load Custom_List4 object</summary>
	Public Overloads Sub loadCustom_List4(Optional reload As Boolean = False, Optional ByVal cached As Boolean = False)
		Dim myddx As MelreDorContext = _ddx
		If myddx Is Nothing Then If __AutoLoad Then Exit Sub Else Throw New System.Exception("_ddx DataContext not set - loadCustom_List4")

		If _custom_list4no Is Nothing Then
			_Custom_List4 = Nothing
		Else

			' Nothing cached means no comparison is possible, so the code falls through to load.
			If Not _Custom_List4 Is Nothing Then
				If reload Then
			ElseIf Not _Custom_List4 Is Nothing AndAlso Not DirectCast(_Custom_List4, Stmaster_Custom_List4).__primarykey = _custom_list4no Then
			Else
				Exit Sub
				End If
			End If

			If cached Then
				_Custom_List4 = myddx.LoadCached(Of Global.melredor.Stock.Stmaster_Custom_List4)(_custom_list4no)
			Else
				_Custom_List4 = myddx.Load(Of Global.melredor.Stock.Stmaster_Custom_List4)(_custom_list4no)
			End If
		End If

	End Sub

	Public Sub setCustom_List4(ob As Global.melredor.Stock.Stmaster_Custom_List4)
		Dim changed As Boolean
		If isloadedCustom_List4() Then
			If Not (Custom_List4 Is ob) Then changed = True
		Else
			changed = True
		End If
		_Custom_List4 = ob
		If ob Is Nothing Then
			' Setting Nothing leaves no key and no cached object, so Custom_List4 then returns
			' Nothing.
			_custom_list4no = Nothing
		ElseIf Not Me._custom_list4no Is Nothing AndAlso Me._custom_list4no = DirectCast(ob, Stmaster_Custom_List4).__primarykey Then
			changed = False
		Else
			_custom_list4no = Convert.ToInt32(DirectCast(ob, Stmaster_Custom_List4).__primarykey)
			changed = True
		End If
		If changed Then PropertyHasChanged("custom_list4no")
	End Sub

	''' <summary>
	''' Free text capped at 255 characters; no related object or existence check.
	''' </summary>
	<System.Runtime.Serialization.DataMemberAttribute()> _
Public Overridable Property product_url As String
		Get
			Return _product_url
		End Get
		Set(value As String)
			Dim is_changed As Boolean = False
			' Truncation marks the value as changed outright, so a 300-character input whose first
			' 255 characters equal the stored text still raises PropertyHasChanged; PropertyModify
			' then sees the truncated text and its result is not truncated again.
			If Not value Is Nothing AndAlso value.Length > 255 Then value = value.Substring(0,255) : is_changed = True
'--- START PROPERTY CHANGED VALIDATION RULES ---
			value = Me.PropertyModify("product_url", value)
'--- END PROPERTY CHANGED VALIDATION RULES ---
			If value Is Nothing Then
				If _product_url Is Nothing Then
					' no change
				Else
					is_changed = True
				End If
			Else
				' Ordinal String.Equals, so a difference only in letter case counts as a change.
				If value.Equals(_product_url) Then
					' no change
				Else
					is_changed = True
				End If
			End If
			If is_changed Then
				_product_url = value
				PropertyHasChanged("product_url")
			End If
			
		End Set
	End Property

	''' <summary>
	''' Plain Boolean with no null state; only a flip of the stored value is reported.
	''' </summary>
	<System.Runtime.Serialization.DataMemberAttribute()> _
Public Overridable Property webshop_virtualitem As Boolean
		Get
			Return _webshop_virtualitem
		End Get
		Set(value As Boolean)
			' PropertyModify runs before the comparison, so a rule returning the current value
			' suppresses the change.
			Dim is_changed As Boolean = False
'--- START PROPERTY CHANGED VALIDATION RULES ---
			value = Me.PropertyModify("webshop_virtualitem", value)
'--- END PROPERTY CHANGED VALIDATION RULES ---
			If _webshop_virtualitem = value Then
				' no change 
			Else
				is_changed = True
			End If
			If is_changed Then
				_webshop_virtualitem = value
				PropertyHasChanged("webshop_virtualitem")
			End If
			
		End Set
	End Property

	''' <summary>
	''' Int32? key to a Stock_Status row, following the same zero-to-Nothing, PropertyModify,
	''' existence-check and cache-clearing steps as the custom list keys.
	''' </summary>
	<System.Runtime.Serialization.DataMemberAttribute()> _
Public Overridable Property statusno As Int32?
		Get
			Return _statusno
		End Get
		Set(value As Int32?)
			If value = 0 Then value = Nothing
			Dim is_changed As Boolean = False
'--- START PROPERTY CHANGED VALIDATION RULES ---
			value = Me.PropertyModify("statusno", value)
'--- END PROPERTY CHANGED VALIDATION RULES ---
			If value Is Nothing Then
				If _statusno Is Nothing Then
					' no change
				Else
					is_changed = True
				End If
			Else
				If value.Equals(_statusno) Then
					' no change
				Else
					is_changed = True
				End If
			End If
			If is_changed Then
				' The error message names STOCK_STATUS and the rejected number, for example
				' STOCK_STATUS #4 when row 4 is absent.
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Stock.Stock_Status)(value) Then Throw New DatabaseNotFoundException(String.Format("STOCK_STATUS #{0} Does Not Exist In Database [Stmaster]",value))
				' Clearing _Status ensures the Status property reflects the new key on its next
				' read.
				_Status = Nothing
				_statusno = value
				PropertyHasChanged("statusno")
			End If
			
		End Set
	End Property

	<System.Runtime.Serialization.IgnoreDataMember()> _
<Newtonsoft.Json.JsonIgnore()> _
<System.ComponentModel.Browsable(true)> _
Public Overridable ReadOnly Property Status As Global.melredor.Stock.Stock_Status
		Get
			' Status shares the lazy-load rule: Nothing for an unset key, load under __AutoLoad,
			' otherwise an exception.
			If _statusno Is Nothing Then Return Nothing
			If _Status Is Nothing Then
				If __AutoLoad Then
					loadStatus()
				Else
					Throw New System.Exception("Attempted to access Status before calling loadStatus [STOCK_STATUS]")
				End If
			End If
			Return _Status
		End Get
	End Property

	Public ReadOnly Property statusno_NiceID As String
		Get
		If statusno Is Nothing Then Return Nothing
		Return statusno.ToString
		End Get
	End Property

	'''<summary>Check if Status object is loaded</summary>
	Public Function isloadedStatus() As Boolean
		If _Status Is Nothing Then Return False
		Return True
	End Function

	'''<summary>Unload Status object</summary>
	Public Sub unloadStatus()
		_Status = Nothing
	End Sub

	'''<summary>Load Status object</summary>
	Public Overloads Sub loadStatus(Optional reload As Boolean = False, Optional ByVal cached As Boolean = False)
		Dim myddx As MelreDorContext = _ddx
		' Same context guard as the custom list loaders.
		If myddx Is Nothing Then If __AutoLoad Then Exit Sub Else Throw New System.Exception("_ddx DataContext not set - loadStatus")

		If _statusno Is Nothing Then
			_Status = Nothing
		Else

			' The cached Stock_Status is reused unless reload is requested or its __primarykey
			' differs from _statusno.
			If Not _Status Is Nothing Then
				If reload Then
			ElseIf Not _Status Is Nothing AndAlso Not DirectCast(_Status, Stock_Status).__primarykey = _statusno Then
			Else
				Exit Sub
				End If
			End If

			If cached Then
				_Status = myddx.LoadCached(Of Global.melredor.Stock.Stock_Status)(_statusno)
			Else
				_Status = myddx.Load(Of Global.melredor.Stock.Stock_Status)(_statusno)
			End If
		End If

	End Sub

	Public Sub setStatus(ob As Global.melredor.Stock.Stock_Status)
		Dim changed As Boolean
		If isloadedStatus() Then
			' A different Stock_Status instance counts as a change here unless its key matches
			' below.
			If Not (Status Is ob) Then changed = True
		Else
			changed = True
		End If
		_Status = ob
		If ob Is Nothing Then
			_statusno = Nothing
		ElseIf Not Me._statusno Is Nothing AndAlso Me._statusno = DirectCast(ob, Stock_Status).__primarykey Then
			' Same key means no notification, even when a different instance was assigned.
			changed = False
		Else
			' New key taken from the object; for example a Stock_Status with __primarykey 2 sets
			' statusno to 2 and reports statusno.
			_statusno = Convert.ToInt32(DirectCast(ob, Stock_Status).__primarykey)
			changed = True
		End If
		If changed Then PropertyHasChanged("statusno")
	End Sub

	''' <summary>
	''' Text capped at 255 characters, handled exactly like product_url.
	''' </summary>
	<System.Runtime.Serialization.DataMemberAttribute()> _
Public Overridable Property webshop_itemname As String
		Get
			Return _webshop_itemname
		End Get
		Set(value As String)
			Dim is_changed As Boolean = False
			' Truncation forces is_changed to True regardless of the stored text.
			If Not value Is Nothing AndAlso value.Length > 255 Then value = value.Substring(0,255) : is_changed = True
'--- START PROPERTY CHANGED VALIDATION RULES ---
			value = Me.PropertyModify("webshop_itemname", value)
'--- END PROPERTY CHANGED VALIDATION RULES ---
			If value Is Nothing Then
				If _webshop_itemname Is Nothing Then
					' no change
				Else
					is_changed = True
				End If
			Else
				If value.Equals(_webshop_itemname) Then
					' no change
				Else
					is_changed = True
				End If
			End If
			If is_changed Then
				_webshop_itemname = value
				PropertyHasChanged("webshop_itemname")
			End If
			
		End Set
	End Property

	''' <summary>
	''' Only a flip of the flag is stored and reported.
	''' </summary>
	<System.Runtime.Serialization.DataMemberAttribute()> _
Public Overridable Property is_consignment As Boolean
		Get
			Return _is_consignment
		End Get
		Set(value As Boolean)
			Dim is_changed As Boolean = False
'--- START PROPERTY CHANGED VALIDATION RULES ---
			value = Me.PropertyModify("is_consignment", value)
'--- END PROPERTY CHANGED VALIDATION RULES ---
			If _is_consignment = value Then
				' no change 
			Else
				is_changed = True
			End If
			If is_changed Then
				_is_consignment = value
				PropertyHasChanged("is_consignment")
			End If
			
		End Set
	End Property

	''' <summary>
	''' Nullable date with no zero normalization; Nothing is a valid stored value.
	''' </summary>
	<System.Runtime.Serialization.DataMemberAttribute()> _
Public Overridable Property date_added As Date?
		Get
			Return _date_added
		End Get
		Set(value As Date?)
			' No length or range limit is applied before PropertyModify.
			Dim is_changed As Boolean = False
'--- START PROPERTY CHANGED VALIDATION RULES ---
			value = Me.PropertyModify("date_added", value)
'--- END PROPERTY CHANGED VALIDATION RULES ---
			If value Is Nothing Then
				If _date_added Is Nothing Then
					' no change
				Else
					is_changed = True
				End If
			Else
				' Equals compares the full Date value including time, so the same day at a
				' different time counts as a change.
				If value.Equals(_date_added) Then
					' no change
				Else
					is_changed = True
				End If
			End If
			If is_changed Then
				_date_added = value
				PropertyHasChanged("date_added")
			End If
			
		End Set
	End Property

	''' <summary>
	''' Boolean flag; only a flip of the stored value is reported.
	''' </summary>
	<System.Runtime.Serialization.DataMemberAttribute()> _
Public Overridable Property is_quicksale As Boolean
		Get
			Return _is_quicksale
		End Get
		Set(value As Boolean)
			Dim is_changed As Boolean = False
'--- START PROPERTY CHANGED VALIDATION RULES ---
			value = Me.PropertyModify("is_quicksale", value)
'--- END PROPERTY CHANGED VALIDATION RULES ---
			If _is_quicksale = value Then
				' no change 
			Else
				is_changed = True
			End If
			If is_changed Then
				_is_quicksale = value
				PropertyHasChanged("is_quicksale")
			End If
			
		End Set
	End Property

	''' <summary>
	''' Boolean flag handled the same way: PropertyModify first, then store and notify on a real
	''' change.
	''' </summary>
	<System.Runtime.Serialization.DataMemberAttribute()> _
Public Overridable Property is_quicksell_jobcard As Boolean
		Get
			Return _is_quicksell_jobcard
		End Get
		Set(value As Boolean)
			Dim is_changed As Boolean = False
'--- START PROPERTY CHANGED VALIDATION RULES ---
			value = Me.PropertyModify("is_quicksell_jobcard", value)
'--- END PROPERTY CHANGED VALIDATION RULES ---
			If _is_quicksell_jobcard = value Then
				' no change 
			Else
				is_changed = True
			End If
			If is_changed Then
				_is_quicksell_jobcard = value
				PropertyHasChanged("is_quicksell_jobcard")
			End If
			
		End Set
	End Property

	''' <summary>
	''' Boolean flag; reassigning the current value raises no notification.
	''' </summary>
	<System.Runtime.Serialization.DataMemberAttribute()> _
Public Overridable Property is_discontinued As Boolean
		Get
			Return _is_discontinued
		End Get
		Set(value As Boolean)
			Dim is_changed As Boolean = False
'--- START PROPERTY CHANGED VALIDATION RULES ---
			value = Me.PropertyModify("is_discontinued", value)
'--- END PROPERTY CHANGED VALIDATION RULES ---
			If _is_discontinued = value Then
				' no change 
			Else
				is_changed = True
			End If
			If is_changed Then
				_is_discontinued = value
				PropertyHasChanged("is_discontinued")
			End If
			
		End Set
	End Property

	''' <summary>
	''' Boolean flag; the notification uses the field name so listeners can tell this flag apart
	''' from the others.
	''' </summary>
	<System.Runtime.Serialization.DataMemberAttribute()> _
Public Overridable Property is_exclude_shippingcosts As Boolean
		Get
			Return _is_exclude_shippingcosts
		End Get
		Set(value As Boolean)
			Dim is_changed As Boolean = False
'--- START PROPERTY CHANGED VALIDATION RULES ---
			value = Me.PropertyModify("is_exclude_shippingcosts", value)
'--- END PROPERTY CHANGED VALIDATION RULES ---
			If _is_exclude_shippingcosts = value Then
				' no change 
			Else
				is_changed = True
			End If
			If is_changed Then
				_is_exclude_shippingcosts = value
				PropertyHasChanged("is_exclude_shippingcosts")
			End If
			
		End Set
	End Property

	''' <summary>
	''' Boolean flag; only a flip of the stored value is stored and reported.
	''' </summary>
	<System.Runtime.Serialization.DataMemberAttribute()> _
Public Overridable Property is_lot_tracking As Boolean
		Get
			Return _is_lot_tracking
		End Get
		Set(value As Boolean)
			Dim is_changed As Boolean = False
'--- START PROPERTY CHANGED VALIDATION RULES ---
			value = Me.PropertyModify("is_lot_tracking", value)
'--- END PROPERTY CHANGED VALIDATION RULES ---
			If _is_lot_tracking = value Then
				' no change 
			Else
				is_changed = True
			End If
			If is_changed Then
				' The field is written before PropertyHasChanged so listeners read the new value.
				_is_lot_tracking = value
				PropertyHasChanged("is_lot_tracking")
			End If
			
		End Set
	End Property

	
#End Region


End Class
End Namespace
