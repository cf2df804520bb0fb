' Holds one INV_CASHUP_TILL record as a change-tracked object. Each property setter passes its
' value through PropertyModify and compares the result with the backing field; only when they
' differ does it store the value and call PropertyHasChanged under the column's name. The four
' nullable link keys cashup_no, tillno, branchno and edit_userno each pair with a cached related
' object. Its load method fills that object from the attached MelreDorContext, its key setter
' empties it, and its set method replaces it together with the key. The bulk paths skip the
' setters: _FromDictionary and _FromSQLReader write backing fields straight from a dictionary or a
' data reader, _ToDictionary reads them back out, and none of them raises notifications or touches
' a cached related object. A column only travels through all of these paths if its name string is
' identical in the setter, _Fields, _ToDictionary, _FromDictionary and _FromSQLReader.
Imports melredor.DD.Common

Namespace DD.Invoice
'------------------------------------------------------------------------------
' Table: INV_CASHUP_TILL, Class Inv_Cashup_Till
'------------------------------------------------------------------------------
<Serializable()> _
<Runtime.Serialization.DataContractAttribute()> _
Public Class Inv_Cashup_Till
	Inherits DDBase

	''' <summary>
	''' One row of INV_CASHUP_TILL. Link keys are validated and mapped from 0 to null on set,
	''' related records are cached and loaded on demand, and every Decimal column is clamped to
	''' precision 12, scale 2 outside of loading.
	''' </summary>
	<Runtime.Serialization.IgnoreDataMember> _
	Public Overrides ReadOnly Property __table As String
		Get
			' Table name for INV_CASHUP_TILL, read through DDBase.
			Return "INV_CASHUP_TILL"
		End Get
	End Property
	''' <summary>
	''' Exposes cashuptillno as Object. The setter goes through the cashuptillno property, so
	''' PropertyModify and change tracking apply, and the value must convert to Integer.
	''' </summary>
	<Runtime.Serialization.IgnoreDataMember> _
	Public Overrides Property __primarykey As Object
		Get
			' Boxes the plain Integer field, so a record whose key was never assigned reports 0,
			' not Nothing.
			Return cashuptillno
		End Get
		Set(ByVal value As Object)
			' Assigning an Object to the Integer property converts it implicitly. A boxed 12 or
			' the string "12" becomes 12 and Nothing becomes 0. A value that cannot convert throws
			' before the cashuptillno setter starts, so the key stays unchanged.
			cashuptillno = value
		End Set
	End Property
	<Runtime.Serialization.IgnoreDataMember> _
	Public Overrides ReadOnly Property __pkcolname As String
		Get
			' Must keep matching the 'cashuptillno' key used by _ToDictionary, _FromDictionary and
			' _FromSQLReader.
			Return "cashuptillno"
		End Get
	End Property

	''' <summary>
	''' Always returns a string, so an unset key reads as '0'.
	''' </summary>
	Public ReadOnly Property cashuptillno_NiceID As String
		Get
			Return Me.cashuptillno.ToString
		End Get
	End Property
	''' <summary>
	''' A new object starts with 0 here. The cashuptillno setter is the one path that notifies,
	''' while _FromDictionary and _FromSQLReader overwrite this field without any notification.
	''' </summary>
	Private _cashuptillno As Integer
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property cashuptillno() As Integer
		Get
			Return _cashuptillno
		End Get
		Set(ByVal value As Integer)
			' The own key gets no zero-to-null step and no range check, unlike the link keys, so 0
			' is stored as 0.
			Dim nv As Boolean = False
			' Whatever PropertyModify hands back is what the rest of the setter works with.
			' Example: the stored key is 7, the caller assigns 9 and PropertyModify returns 7. The
			' comparison then finds no difference, and neither the field nor any listener is
			' touched.
			value = Me.PropertyModify("cashuptillno", value)
			If Me._cashuptillno <> value Then nv = True
			If nv Then
				Me._cashuptillno = value
				' The notification follows the assignment, so a listener that reads cashuptillno
				' or __primarykey while handling it already sees the new key.
				Me.PropertyHasChanged("cashuptillno")
			End If
		End Set
	End Property
	''' <summary>
	''' Three members read this field. Cashup_ and loadCashup_ use it to decide whether there is
	''' anything to load, and setCashup_ uses it to decide whether ob's key is new. A null here
	''' makes Cashup_ return Nothing however the cache stands.
	''' </summary>
	Private _cashup_no? As Integer
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property cashup_no() As Integer?
		Get
			Return _cashup_no
		End Get
		Set(ByVal value As Integer?)
			' A 0 is turned into Nothing before anything else, so 0 and null both mean no linked
			' cash-up. When value is already Nothing the comparison gives Nothing, which If treats
			' as False, so a null passes through unchanged.
			If value = 0 Then value = Nothing
			Dim nv As Boolean = False
			' PropertyModify sees the value after the zero-to-null step. Whatever it returns is
			' what gets compared, checked against the database and stored.
			value = Me.PropertyModify("cashup_no", value)
			' A change is detected both ways: null replacing a set key, and any differing value.
			' Assigning the same key again raises no change and keeps the cached Cashup_.
			If Not value.HasValue Then
				' Example: the stored key is 5 and the caller assigns 0. By now the value is
				' Nothing and the old key has a value, so nv becomes True and the key is cleared
				' below. Assigning Nothing over an already null key leaves nv False and raises
				' nothing.
				If Me._cashup_no.HasValue Then nv = True
			ElseIf Not value.Equals(Me._cashup_no) Then
				' Integer?.Equals compares with the stored nullable. 6 against a stored 5, or
				' against a stored null, gives False and marks a change. 6 against 6 gives True
				' and leaves everything as it was.
				nv = True
			End If
			If nv Then
				' The existence check runs only when a context is attached, the key is not null,
				' the context is not loading and __checkForeignExists is on. It throws before any
				' field is touched, so on failure both cashup_no and the cached Cashup_ keep their
				' old values.
				If Not _ddx Is Nothing _
				AndAlso value.HasValue _
				AndAlso (Not _ddx._loading And __checkForeignExists) _
				AndAlso Not _ddx.Exists(Of Global.melredor.Invoice.Inv_Cashup_Main)(value) Then Throw New DatabaseNotFoundException(String.Format("INV_CASHUP_MAIN #{0} Does Not Exist In Database [Inv_Cashup_Till]", value))
				' The cached object is dropped before the key changes, so Cashup_ never returns
				' the record of the previous key. The next access loads the record for the new
				' key.
				Me._Cashup_ = Nothing
				' A key reaches this assignment only after the existence check passed or was
				' skipped. So a stored value was either confirmed against INV_CASHUP_MAIN or
				' assigned while detached, while loading, or with __checkForeignExists off.
				Me._cashup_no = value
				' Raised after both the cache drop and the new key. A listener that reads Cashup_
				' under __AutoLoad therefore gets the record for the new key, loaded on demand.
				Me.PropertyHasChanged("cashup_no")
			End If
		End Set
	End Property

	''' <summary>
	''' Gives Nothing for a null key, not an empty string.
	''' </summary>
	Public ReadOnly Property cashup_no_NiceID As String
		Get
			' Goes through the Overridable cashup_no getter rather than the backing field. Is
			' Nothing on an Integer? is True exactly when it holds no value.
			If Me.cashup_no Is Nothing Then
				Return Nothing
			Else
				' ToString of a set key gives its plain digits, so a key of 42 returns "42".
				Return Me.cashup_no.ToString
			End If
		End Get
	End Property
	''' <summary>
	''' Binary serialization under &lt;Serializable&gt; still writes this cache field, because it
	''' has no NonSerialized mark.
	''' </summary>
	Private _Cashup_ As Global.melredor.Invoice.Inv_Cashup_Main = Nothing
	''' <summary>
	''' JsonIgnore and IgnoreDataMember keep the linked object out of serialized output, so only
	''' cashup_no is written. Browsable(True) keeps it visible in property grids.
	''' </summary>
	<ComponentModel.Browsable(True)> _
	<Newtonsoft.Json.JsonIgnore()> <Runtime.Serialization.IgnoreDataMember> _
	Public ReadOnly Overridable Property Cashup_() As Global.melredor.Invoice.Inv_Cashup_Main
		Get
			' A null key returns Nothing at once, without touching the context or the __AutoLoad
			' setting.
			If Not _cashup_no.HasValue Then Return Nothing
			' Only emptiness is tested here. After _FromDictionary or _FromSQLReader rewrites the
			' key, the cached object's key may no longer match cashup_no, and it is returned as it
			' is. The key comparison lives in loadCashup_, which this path does not call while
			' something is cached.
			If Me._Cashup_ Is Nothing Then
				' With __AutoLoad on but no context, loadCashup_ exits quietly. So this getter can
				' return Nothing even while cashup_no holds a value.
				If Me.__AutoLoad Then
					' Called with its defaults, so the context's Load is used, not LoadCached. The
					' cache is empty at this point, so the key comparison inside loadCashup_ does
					' not come into play.
					Me.loadCashup_()
				Else
					' Without __AutoLoad, callers must call loadCashup_ first. Reading the
					' property while a key is set and nothing is cached throws.
					Throw New Exception("Attempted to access Cashup_ before calling loadCashup_ [INV_CASHUP_MAIN]")
				End If
			End If
			' Returns whatever loadCashup_ left in the cache. That stays Nothing when loadCashup_
			' returned early for want of a context.
			Return Me._Cashup_
		End Get
	End Property

	''' <summary>
	''' Returns True whenever any object is cached. It does not check that the object's key matches
	''' cashup_no.
	''' </summary>
	Public Function isloadedCashup_() As Boolean
		' Reads the field, not the Cashup_ property, so asking never starts a load and never
		' throws the not-loaded exception.
		If Me._Cashup_ Is Nothing Then Return False Else Return True
	End Function
	''' <summary>
	''' Drops only the cache. cashup_no is kept, and the next access reloads the record under
	''' __AutoLoad.
	''' </summary>
	Public Sub unloadCashup_()
		' With __AutoLoad on, the next Cashup_ read fetches the record again through loadCashup_.
		' With __AutoLoad off, that read throws until loadCashup_ is called.
		Me._Cashup_ = Nothing
	End Sub
	''' <summary>
	''' Fills the cached Cashup_ for the current key. reload forces a fresh load even when the
	''' cached record already matches, and cached chooses the context's LoadCached over Load.
	''' </summary>
	Public Sub loadCashup_(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
		' The context is read once, so the null test below and the later Load or LoadCached call
		' use the same instance.
		Dim c As MelreDorContext = Me._ddx
		' With no context, the load is silently skipped under __AutoLoad and is an error
		' otherwise.
		If c Is Nothing Then
			If Me.__AutoLoad Then
				Exit Sub
			Else
				' Raised before the key or the cache is looked at, so a detached record without
				' __AutoLoad fails here even when cashup_no is null.
				Throw New Exception("_ddx DataContext not set - loadCashup_")
			End If
		End If
		' A null key also clears the cache, so an object left from an earlier key is not kept.
		If Not Me._cashup_no.HasValue Then Me._Cashup_ = Nothing : Exit Sub
		' Example: record 5 is cached. With cashup_no 5 and reload False, the sub returns at once.
		' With cashup_no 6 it falls through and loads 6. With reload True it loads 5 again even
		' though the cache already matches.
		If Not Me._Cashup_ Is Nothing Then
			If Not reload Then
				' The load is skipped only when the cached record's key equals the current key. A
				' cached object for a different key is replaced.
				If Me._Cashup_.__primarykey = Me._cashup_no Then
					Exit Sub
				End If
			End If
		End If
		' The result replaces the cache outright. Nothing here tests what LoadCached or Load
		' returned before storing it.
		If cached Then
			Me._Cashup_ = c.LoadCached(Of Global.melredor.Invoice.Inv_Cashup_Main)(Me._cashup_no)
		Else
			Me._Cashup_ = c.Load(Of Global.melredor.Invoice.Inv_Cashup_Main)(Me._cashup_no)
		End If
	End Sub
	''' <summary>
	''' Links by object rather than by key: stores ob as the cache and copies its primary key. This
	''' bypasses the cashup_no setter, so there is no zero-to-null step, no PropertyModify call and
	''' no existence check. A key of 0 on ob is stored as 0.
	''' </summary>
	Public Sub setCashup_(ByVal ob As Global.melredor.Invoice.Inv_Cashup_Main)
		' Declared without a value, so it starts False, but both branches below assign it before
		' it is read.
		Dim nv As Boolean
		' isloadedCashup_ has already confirmed that an object is cached, so reading Cashup_ here
		' cannot start a load.
		If Me.isloadedCashup_ Then
			' Is compares references. Passing the very object already cached gives False at this
			' point, and any other instance, even one for the same row, gives True.
			nv = Not ((Me.Cashup_ Is ob))
		Else
			' With nothing cached, the call is treated as a change until the key comparison below
			' decides otherwise.
			nv = True
		End If
		' Replaced before the key is examined, so from here on Cashup_ returns ob whatever happens
		' to the key next.
		Me._Cashup_ = ob
		' Passing Nothing clears the key and always reports a change, even when the key was
		' already null.
		If ob Is Nothing Then
			' Writes the backing field directly, so the cashup_no setter's PropertyModify and
			' existence check are skipped. Example: with key 5 stored, setCashup_(Nothing) makes
			' the key null and announces cashup_no.
			Me._cashup_no = Nothing
		Else
			' A matching key suppresses the change notification even when ob is a different
			' instance from the cached one. The new instance still replaces the cache.
			If Me._cashup_no.HasValue AndAlso Me._cashup_no = ob.__primarykey Then
				nv = False
			Else
				' Convert.ToInt32 throws if ob's primary key cannot become an Integer. By then the
				' cache already holds ob while cashup_no still has its old value.
				Me._cashup_no = Convert.ToInt32(ob.__primarykey)
				nv = True
			End If
		End If
		' The notification names cashup_no alone; no separate name is raised for the Cashup_
		' object.
		If nv Then Me.PropertyHasChanged("cashup_no")
	End Sub
	''' <summary>
	''' Nullable link to INV_TILLNO. A null here makes Till return Nothing and makes loadTill clear
	''' whatever till is cached.
	''' </summary>
	Private _tillno? As Integer
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property tillno() As Integer?
		Get
			Return _tillno
		End Get
		Set(ByVal value As Integer?)
			' As with cashup_no, zero maps to null, so a till number of 0 cannot be stored through
			' this setter.
			If value = 0 Then value = Nothing
			Dim nv As Boolean = False
			' PropertyModify sees the value after the zero mapping, so a caller's 0 reaches it as
			' Nothing. It cannot receive 0 from this setter.
			value = Me.PropertyModify("tillno", value)
			If Not value.HasValue Then
				' Example: the stored till is 3 and the caller assigns 0. By now the value is
				' Nothing and the old key has a value, so the change proceeds and tillno ends up
				' null.
				If Me._tillno.HasValue Then nv = True
			ElseIf Not value.Equals(Me._tillno) Then
				' A different number, or any number over a null key, marks the change. Assigning 3
				' over a stored 3 does not, and the cached Till survives.
				nv = True
			End If
			If nv Then
				' Checked against INV_TILLNO only outside loading and with __checkForeignExists
				' on. A throw leaves both tillno and Till unchanged.
				If Not _ddx Is Nothing _
				AndAlso value.HasValue _
				AndAlso (Not _ddx._loading And __checkForeignExists) _
				AndAlso Not _ddx.Exists(Of Invoice.Inv_Tillno)(value) Then Throw New DatabaseNotFoundException(String.Format("INV_TILLNO #{0} Does Not Exist In Database [Inv_Cashup_Till]", value))
				' Cleared before the new key is stored, so Till cannot return the till of the old
				' key.
				Me._Till = Nothing
				' Reached only after the check. A failing key 4 throws with the text INV_TILLNO #4
				' Does Not Exist In Database [Inv_Cashup_Till] and never gets this far.
				Me._tillno = value
				' Announced once the new key and the emptied cache are both in place, so a
				' listener sees them in step.
				Me.PropertyHasChanged("tillno")
			End If
		End Set
	End Property

	''' <summary>
	''' Reads tillno through its getter: a null key gives Nothing and a key of 3 gives "3".
	''' </summary>
	Public ReadOnly Property tillno_NiceID As String
		Get
			If Me.tillno Is Nothing Then
				Return Nothing
			Else
				Return Me.tillno.ToString
			End If
		End Get
	End Property
	''' <summary>
	''' Cache behind Till. The tillno setter and unloadTill empty it, loadTill and setTill fill it,
	''' and _FromDictionary and _FromSQLReader leave it untouched.
	''' </summary>
	Private _Till As Invoice.Inv_Tillno = Nothing
	<ComponentModel.Browsable(True)> _
	<Newtonsoft.Json.JsonIgnore()> <Runtime.Serialization.IgnoreDataMember> _
	Public ReadOnly Overridable Property Till() As Invoice.Inv_Tillno
		Get
			' The key is tested first. With tillno null, the getter returns Nothing even if a till
			' object is still cached, and neither loadTill nor the exception is reached.
			If Not _tillno.HasValue Then Return Nothing
			If Me._Till Is Nothing Then
				' Under __AutoLoad with no context this silently yields Nothing even though tillno
				' is set.
				If Me.__AutoLoad Then
					' Default arguments again: a plain Load without reload.
					Me.loadTill()
				Else
					' Raised only when tillno has a value, nothing is cached and __AutoLoad is
					' off. Calling loadTill beforehand avoids it.
					Throw New Exception("Attempted to access Till before calling loadTill [INV_TILLNO]")
				End If
			End If
			Return Me._Till
		End Get
	End Property

	''' <summary>
	''' Tests the cache field alone. If _FromDictionary or _FromSQLReader moved tillno to another
	''' key, the previous till is still cached and this reports True for it.
	''' </summary>
	Public Function isloadedTill() As Boolean
		If Me._Till Is Nothing Then Return False Else Return True
	End Function
	''' <summary>
	''' tillno keeps its value; only the next Till read or loadTill call fetches a till again.
	''' </summary>
	Public Sub unloadTill()
		Me._Till = Nothing
	End Sub
	''' <summary>
	''' Same rules as loadCashup_: reload forces a fresh load, cached uses LoadCached, and a null
	''' key clears the cache.
	''' </summary>
	Public Sub loadTill(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
		' Read once so that the context test and the Load or LoadCached call below agree on the
		' same instance.
		Dim c As MelreDorContext = Me._ddx
		If c Is Nothing Then
			If Me.__AutoLoad Then
				Exit Sub
			Else
				' Comes before the key test, so a detached record with __AutoLoad off throws here
				' even when tillno is null.
				Throw New Exception("_ddx DataContext not set - loadTill")
			End If
		End If
		' Example: tillno is null and a till is left in the cache. The cache is cleared and the
		' sub ends, after which isloadedTill returns False.
		If Not Me._tillno.HasValue Then Me._Till = Nothing : Exit Sub
		If Not Me._Till Is Nothing Then
			If Not reload Then
				' A cached till whose key no longer equals tillno falls through and is reloaded.
				If Me._Till.__primarykey = Me._tillno Then
					Exit Sub
				End If
			End If
		End If
		' reload True together with cached True still asks LoadCached, so whether that gives a
		' fresh read is decided by the context.
		If cached Then
			Me._Till = c.LoadCached(Of Invoice.Inv_Tillno)(Me._tillno)
		Else
			Me._Till = c.Load(Of Invoice.Inv_Tillno)(Me._tillno)
		End If
	End Sub
	''' <summary>
	''' Bypasses the tillno setter, so there is no zero mapping, PropertyModify call or INV_TILLNO
	''' existence check. Nothing always raises a change, and a matching key never does.
	''' </summary>
	Public Sub setTill(ByVal ob As Invoice.Inv_Tillno)
		' Declared without a value, so it starts False; both branches below assign it before use.
		Dim nv As Boolean
		If Me.isloadedTill Then
			' Example: till A with key 3 is cached. setTill(A) gives False here, and the key test
			' below keeps it False, so nothing is raised. setTill(B) with key 4 gives True here
			' and again below, so tillno becomes 4 and is announced.
			nv = Not ((Me.Till Is ob))
		Else
			nv = True
		End If
		' Replaced ahead of the key handling, as in setCashup_, so isloadedTill is True afterwards
		' unless ob was Nothing.
		Me._Till = ob
		If ob Is Nothing Then
			' Direct field write with no zero mapping and no INV_TILLNO check; the key simply
			' follows ob being absent.
			Me._tillno = Nothing
		Else
			' The Object-typed __primarykey is compared at run time, so a stored 3 against an ob
			' key of 3 is a match.
			If Me._tillno.HasValue AndAlso Me._tillno = ob.__primarykey Then
				nv = False
			Else
				' The cache is already set to ob before this conversion, so a failure here leaves
				' Till and tillno out of step.
				Me._tillno = Convert.ToInt32(ob.__primarykey)
				nv = True
			End If
		End If
		' One notification under the name tillno covers both the key and the Till object.
		If nv Then Me.PropertyHasChanged("tillno")
	End Sub
	''' <summary>
	''' Nullable link to C_BRANCHES. A null here makes Branch return Nothing and makes loadBranch
	''' clear any cached branch.
	''' </summary>
	Private _branchno? As Integer
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property branchno() As Integer?
		Get
			Return _branchno
		End Get
		Set(ByVal value As Integer?)
			' Zero maps to null here too, so a branch number of 0 means no branch.
			If value = 0 Then value = Nothing
			Dim nv As Boolean = False
			' Example: a caller's 0 arrives here as Nothing and a caller's 2 arrives as 2.
			' Whatever PropertyModify returns is then compared with the stored branch.
			value = Me.PropertyModify("branchno", value)
			If Not value.HasValue Then
				If Me._branchno.HasValue Then nv = True
			ElseIf Not value.Equals(Me._branchno) Then
				' Example: 2 over a stored 2 leaves nv False and keeps the cached Branch. 2 over a
				' stored null or a stored 5 marks the change.
				nv = True
			End If
			If nv Then
				' Checked against C_BRANCHES only outside loading and with __checkForeignExists
				' on. A failed check throws before any state changes.
				If Not _ddx Is Nothing _
				AndAlso value.HasValue _
				AndAlso (Not _ddx._loading And __checkForeignExists) _
				AndAlso Not _ddx.Exists(Of Global.melredor.Common.C_Branches)(value) Then Throw New DatabaseNotFoundException(String.Format("C_BRANCHES #{0} Does Not Exist In Database [Inv_Cashup_Till]", value))
				' Cleared before the key moves, so Branch reloads for the new key on the next
				' access.
				Me._Branch = Nothing
				' Reached only after the check. A missing branch 8 throws with C_BRANCHES #8 Does
				' Not Exist In Database [Inv_Cashup_Till], leaving _Branch and _branchno as they
				' were.
				Me._branchno = value
				' Notified after the emptied cache and the new key are both in place.
				Me.PropertyHasChanged("branchno")
			End If
		End Set
	End Property

	''' <summary>
	''' Goes through the branchno getter: null gives Nothing and a key of 2 gives "2".
	''' </summary>
	Public ReadOnly Property branchno_NiceID As String
		Get
			If Me.branchno Is Nothing Then
				Return Nothing
			Else
				Return Me.branchno.ToString
			End If
		End Get
	End Property
	''' <summary>
	''' Cache behind Branch. The branchno setter and unloadBranch empty it, loadBranch and setBranch
	''' fill it, and the bulk loaders leave it untouched.
	''' </summary>
	Private _Branch As Global.melredor.Common.C_Branches = Nothing
	<ComponentModel.Browsable(True)> _
	<Newtonsoft.Json.JsonIgnore()> <Runtime.Serialization.IgnoreDataMember> _
	Public ReadOnly Overridable Property Branch() As Global.melredor.Common.C_Branches
		Get
			' With branchno null this returns Nothing at once, even if a branch object is still
			' cached.
			If Not _branchno.HasValue Then Return Nothing
			If Me._Branch Is Nothing Then
				If Me.__AutoLoad Then
					' With __AutoLoad on and no context, the getter returns Nothing for a set
					' branchno.
					Me.loadBranch()
				Else
					' Thrown only with branchno set, no branch cached and __AutoLoad off.
					Throw New Exception("Attempted to access Branch before calling loadBranch [C_BRANCHES]")
				End If
			End If
			Return Me._Branch
		End Get
	End Property

	''' <summary>
	''' Tests only that something is cached, not that its key equals branchno.
	''' </summary>
	Public Function isloadedBranch() As Boolean
		If Me._Branch Is Nothing Then Return False Else Return True
	End Function
	''' <summary>
	''' branchno keeps its value; the next Branch read or loadBranch call fetches again.
	''' </summary>
	Public Sub unloadBranch()
		Me._Branch = Nothing
	End Sub
	''' <summary>
	''' Checks run in the same order as in loadTill: context, key, cached match, then Load or
	''' LoadCached. Example: with branchno 2, branch 2 cached and reload False, the sub returns
	''' without calling either loader.
	''' </summary>
	Public Sub loadBranch(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
		Dim c As MelreDorContext = Me._ddx
		If c Is Nothing Then
			If Me.__AutoLoad Then
				Exit Sub
			Else
				Throw New Exception("_ddx DataContext not set - loadBranch")
			End If
		End If
		' A null branchno clears the cache first, so isloadedBranch returns False afterwards.
		If Not Me._branchno.HasValue Then Me._Branch = Nothing : Exit Sub
		If Not Me._Branch Is Nothing Then
			If Not reload Then
				' The cached branch is kept only when its key still equals branchno.
				If Me._Branch.__primarykey = Me._branchno Then
					Exit Sub
				End If
			End If
		End If
		' cached True picks LoadCached, and the returned object replaces the cache whatever it is.
		If cached Then
			Me._Branch = c.LoadCached(Of Global.melredor.Common.C_Branches)(Me._branchno)
		Else
			Me._Branch = c.Load(Of Global.melredor.Common.C_Branches)(Me._branchno)
		End If
	End Sub
	''' <summary>
	''' Does not pass through the branchno setter, so neither PropertyModify nor the existence check
	''' runs. A branch whose key is 0 is stored as 0.
	''' </summary>
	Public Sub setBranch(ByVal ob As Global.melredor.Common.C_Branches)
		Dim nv As Boolean
		If Me.isloadedBranch Then
			' Is tests identity, so only the very object already cached gives False here.
			nv = Not ((Me.Branch Is ob))
		Else
			nv = True
		End If
		' Replaced before the key is checked, so Branch returns ob from this point on.
		Me._Branch = ob
		If ob Is Nothing Then
			Me._branchno = Nothing
		Else
			' The match is resolved at run time against the Object-typed __primarykey. A stored 2
			' and an ob key of 2 suppress the notification.
			If Me._branchno.HasValue AndAlso Me._branchno = ob.__primarykey Then
				nv = False
			Else
				' Example: ob with key 6 over a stored 2 stores 6 here, and branchno is announced
				' below.
				Me._branchno = Convert.ToInt32(ob.__primarykey)
				nv = True
			End If
		End If
		' A single notification named branchno covers both the key and the Branch object.
		If nv Then Me.PropertyHasChanged("branchno")
	End Sub
	''' <summary>
	''' Decimal backing fields start at 0 on a new object, before any setter or bulk load has run.
	''' </summary>
	Private _amount_cash As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property amount_cash() As Decimal
		Get
			Return _amount_cash
		End Get
		Set(ByVal value As Decimal)
			' nv is set only by the comparison made after PropertyModify, so a value clamped back
			' to what is already stored raises nothing.
			Dim nv As Boolean = False
			' Out-of-range values are clamped to the precision-12, scale-2 bounds from Main
			' instead of raising an error. This happens only when detached or not loading; while
			' the context is loading, values are stored as given.
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			' When _ddx is Nothing, OrElse stops before _ddx._loading is read, so a detached
			' object clamps without touching the absent context.
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			' PropertyModify runs after the clamp, so a value it returns is stored without being
			' clamped again.
			value = Me.PropertyModify("amount_cash", value)
			' Decimal comparison is by value, so 1.00 over 1.0 counts as no change: the field
			' keeps its old scale and no notification is raised.
			If Me._amount_cash <> value Then nv = True
			If nv Then
				' The field changes before the notification, so listeners that read amount_cash
				' see the new value.
				Me._amount_cash = value
				Me.PropertyHasChanged("amount_cash")
			End If
		End Set
	End Property
	''' <summary>
	''' Each amount_ column stands alone: assigning one raises PropertyHasChanged under its own name
	''' only and changes no other field.
	''' </summary>
	Private _amount_cheque As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property amount_cheque() As Decimal
		Get
			Return _amount_cheque
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("amount_cheque", value)
			' The comparison uses the clamped and modified value, not the one the caller passed.
			If Me._amount_cheque <> value Then nv = True
			If nv Then
				Me._amount_cheque = value
				Me.PropertyHasChanged("amount_cheque")
			End If
		End Set
	End Property
	''' <summary>
	''' Overridable, so a subclass can replace this property. _FromDictionary, _FromSQLReader and
	''' _ToDictionary still read and write _amount_creditcard directly, around any override.
	''' </summary>
	Private _amount_creditcard As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property amount_creditcard() As Decimal
		Get
			Return _amount_creditcard
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			' While the context is loading, both bound checks are skipped, but PropertyModify and
			' PropertyHasChanged still run. A load that goes through setters therefore still
			' raises notifications.
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("amount_creditcard", value)
			If Me._amount_creditcard <> value Then nv = True
			If nv Then
				Me._amount_creditcard = value
				Me.PropertyHasChanged("amount_creditcard")
			End If
		End Set
	End Property
	''' <summary>
	''' The name amount_debitcard appears in the PropertyModify and PropertyHasChanged calls, in
	''' _Fields, in _ToDictionary, in _FromDictionary and in _FromSQLReader. Renaming the column
	''' means changing all of them together.
	''' </summary>
	Private _amount_debitcard As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property amount_debitcard() As Decimal
		Get
			Return _amount_debitcard
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("amount_debitcard", value)
			If Me._amount_debitcard <> value Then nv = True
			If nv Then
				Me._amount_debitcard = value
				Me.PropertyHasChanged("amount_debitcard")
			End If
		End Set
	End Property
	Private _amount_directbank As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property amount_directbank() As Decimal
		Get
			Return _amount_directbank
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("amount_directbank", value)
			' Example: holding 0 and assigning 0 leaves nv False, so resetting an untouched field
			' raises no notification.
			If Me._amount_directbank <> value Then nv = True
			If nv Then
				Me._amount_directbank = value
				Me.PropertyHasChanged("amount_directbank")
			End If
		End Set
	End Property
	Private _amount_voucher As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property amount_voucher() As Decimal
		Get
			Return _amount_voucher
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("amount_voucher", value)
			If Me._amount_voucher <> value Then nv = True
			If nv Then
				Me._amount_voucher = value
				Me.PropertyHasChanged("amount_voucher")
			End If
		End Set
	End Property
	Private _amount_other As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property amount_other() As Decimal
		Get
			Return _amount_other
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("amount_other", value)
			If Me._amount_other <> value Then nv = True
			If nv Then
				' The new value is stored before amount_other is announced, and no other amount is
				' touched.
				Me._amount_other = value
				Me.PropertyHasChanged("amount_other")
			End If
		End Set
	End Property
	''' <summary>
	''' A column of its own. Nothing in this class adds it to total or subtracts it.
	''' </summary>
	Private _amount_payout As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property amount_payout() As Decimal
		Get
			Return _amount_payout
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("amount_payout", value)
			If Me._amount_payout <> value Then nv = True
			If nv Then
				Me._amount_payout = value
				Me.PropertyHasChanged("amount_payout")
			End If
		End Set
	End Property
	''' <summary>
	''' total is stored as set. It is not computed from the amount_ fields here, so callers must
	''' keep it in step.
	''' </summary>
	Private _total As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property total() As Decimal
		Get
			Return _total
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("total", value)
			' Example: the amount_ fields change and total keeps whatever it held. A notification
			' for total comes only from assigning total itself.
			If Me._total <> value Then nv = True
			If nv Then
				Me._total = value
				Me.PropertyHasChanged("total")
			End If
		End Set
	End Property
	''' <summary>
	''' No clamp and no zero mapping apply, so any DateTime is stored. Nothing in this class sets it
	''' when other fields change.
	''' </summary>
	Private _edit_datetime? As DateTime
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property edit_datetime() As DateTime?
		Get
			Return _edit_datetime
		End Get
		Set(ByVal value As DateTime?)
			Dim nv As Boolean = False
			value = Me.PropertyModify("edit_datetime", value)
			' DateTime equality compares ticks only. A Utc value and a Local value with the same
			' ticks therefore count as equal, raise no change, and the stored Kind stays as it
			' was.
			If Not value.HasValue Then
				If Me._edit_datetime.HasValue Then nv = True
			ElseIf Not value.Equals(Me._edit_datetime) Then
				nv = True
			End If
			If nv Then
				' Only this setter notifies; _FromDictionary and _FromSQLReader write
				' edit_datetime without a change event.
				Me._edit_datetime = value
				Me.PropertyHasChanged("edit_datetime")
			End If
		End Set
	End Property
	''' <summary>
	''' Nullable link to EMPLOYEES. A null here makes Edit_User return Nothing and makes
	''' loadEdit_User clear its cache.
	''' </summary>
	Private _edit_userno? As Integer
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property edit_userno() As Integer?
		Get
			Return _edit_userno
		End Get
		Set(ByVal value As Integer?)
			' Zero maps to null, so 0 means no editing employee.
			If value = 0 Then value = Nothing
			Dim nv As Boolean = False
			' Example: a caller's 0 reaches PropertyModify as Nothing, and a caller's 14 reaches
			' it as 14.
			value = Me.PropertyModify("edit_userno", value)
			If Not value.HasValue Then
				' Example: the stored employee is 14 and the caller assigns Nothing. The old key
				' has a value, so the change goes ahead and Edit_User is emptied.
				If Me._edit_userno.HasValue Then nv = True
			ElseIf Not value.Equals(Me._edit_userno) Then
				' 14 over 14 raises nothing and keeps Edit_User cached; 15 over 14 marks the
				' change.
				nv = True
			End If
			If nv Then
				' Checked against EMPLOYEES only outside loading and with __checkForeignExists on.
				' The throw leaves edit_userno unchanged.
				If Not _ddx Is Nothing _
				AndAlso value.HasValue _
				AndAlso (Not _ddx._loading And __checkForeignExists) _
				AndAlso Not _ddx.Exists(Of Global.melredor.Employee.Employees)(value) Then Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Inv_Cashup_Till]", value))
				' Cleared before the key changes, so Edit_User reloads for the new employee.
				Me._Edit_User = Nothing
				' A failing employee 15 throws above with EMPLOYEES #15 Does Not Exist In Database
				' [Inv_Cashup_Till] and is never stored.
				Me._edit_userno = value
				Me.PropertyHasChanged("edit_userno")
			End If
		End Set
	End Property

	''' <summary>
	''' Cache behind Edit_User. The edit_userno setter and unloadEdit_User empty it, loadEdit_User
	''' and setEdit_User fill it, and the bulk loaders leave it as it is.
	''' </summary>
	Private _Edit_User As Global.melredor.Employee.Employees = Nothing
	<ComponentModel.Browsable(True)> _
	<Newtonsoft.Json.JsonIgnore()> <Runtime.Serialization.IgnoreDataMember> _
	Public ReadOnly Overridable Property Edit_User() As Global.melredor.Employee.Employees
		Get
			' With edit_userno null this returns Nothing at once, even if an employee object is
			' still cached.
			If Not _edit_userno.HasValue Then Return Nothing
			If Me._Edit_User Is Nothing Then
				If Me.__AutoLoad Then
					' Under __AutoLoad with no context this returns Nothing even when edit_userno
					' is set.
					Me.loadEdit_User()
				Else
					' Thrown only when edit_userno is set, nothing is cached and __AutoLoad is
					' off.
					Throw New Exception("Attempted to access Edit_User before calling loadEdit_User [EMPLOYEES]")
				End If
			End If
			Return Me._Edit_User
		End Get
	End Property

	''' <summary>
	''' Goes through the edit_userno getter: null gives Nothing and 14 gives "14".
	''' </summary>
	Public ReadOnly Property edit_userno_NiceID As String
		Get
			If Me.edit_userno Is Nothing Then
				Return Nothing
			Else
				Return Me.edit_userno.ToString
			End If
		End Get
	End Property
	''' <summary>
	''' Tests only that an employee is cached, not that its key equals edit_userno.
	''' </summary>
	Public Function isloadedEdit_User() As Boolean
		If Me._Edit_User Is Nothing Then Return False Else Return True
	End Function
	''' <summary>
	''' edit_userno keeps its value; the next Edit_User read or loadEdit_User call fetches again.
	''' </summary>
	Public Sub unloadEdit_User()
		Me._Edit_User = Nothing
	End Sub
	''' <summary>
	''' Checks run in the same order as in the other load methods. Example: with edit_userno 14 and
	''' employee 14 cached, reload False returns at once, while reload True calls Load or LoadCached
	''' again.
	''' </summary>
	Public Sub loadEdit_User(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
		Dim c As MelreDorContext = Me._ddx
		If c Is Nothing Then
			If Me.__AutoLoad Then
				Exit Sub
			Else
				' Thrown before the key is looked at, so it fires even when edit_userno is null.
				Throw New Exception("_ddx DataContext not set - loadEdit_User")
			End If
		End If
		' Clearing on a null key means isloadedEdit_User returns False afterwards.
		If Not Me._edit_userno.HasValue Then Me._Edit_User = Nothing : Exit Sub
		If Not Me._Edit_User Is Nothing Then
			If Not reload Then
				' A cached employee is reused only when its key still equals edit_userno.
				If Me._Edit_User.__primarykey = Me._edit_userno Then
					Exit Sub
				End If
			End If
		End If
		If cached Then
			Me._Edit_User = c.LoadCached(Of Global.melredor.Employee.Employees)(Me._edit_userno)
		Else
			Me._Edit_User = c.Load(Of Global.melredor.Employee.Employees)(Me._edit_userno)
		End If
	End Sub
	''' <summary>
	''' Sets the link without the setter's zero mapping, PropertyModify call or existence check. It
	''' also leaves edit_datetime as it is.
	''' </summary>
	Public Sub setEdit_User(ByVal ob As Global.melredor.Employee.Employees)
		Dim nv As Boolean
		If Me.isloadedEdit_User Then
			' Example: employee E with key 14 is cached. setEdit_User(E) leaves nv False.
			' setEdit_User(F) with key 15 makes edit_userno 15 and announces it once.
			nv = Not ((Me.Edit_User Is ob))
		Else
			nv = True
		End If
		' Replaced before the key is examined, so Edit_User returns ob from here on.
		Me._Edit_User = ob
		If ob Is Nothing Then
			Me._edit_userno = Nothing
		Else
			If Me._edit_userno.HasValue AndAlso Me._edit_userno = ob.__primarykey Then
				nv = False
			Else
				' Direct field write with no zero mapping and no EMPLOYEES check, so ob's key is
				' taken as given.
				Me._edit_userno = Convert.ToInt32(ob.__primarykey)
				nv = True
			End If
		End If
		' A single edit_userno notification covers both the key and the Edit_User object.
		If nv Then Me.PropertyHasChanged("edit_userno")
	End Sub
	''' <summary>
	''' Quantities share the scale-2 clamp of the money fields, so fractional counts are accepted.
	''' Nothing here rounds them to whole numbers.
	''' </summary>
	Private _cash_200_qty As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property cash_200_qty() As Decimal
		Get
			Return _cash_200_qty
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			' Main.MaxValuePrecisionScale(12, 2) is called once for the test and again for the
			' assignment, so the stored bound is whatever that second call returns.
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("cash_200_qty", value)
			' No setter here reads any other column. The cash_ quantities and amounts can
			' therefore be assigned in any order without one resetting another.
			If Me._cash_200_qty <> value Then nv = True
			If nv Then
				Me._cash_200_qty = value
				Me.PropertyHasChanged("cash_200_qty")
			End If
		End Set
	End Property
	''' <summary>
	''' Not derived from cash_200_qty. Each _amt is stored exactly as set, and no setter updates its
	''' partner field.
	''' </summary>
	Private _cash_200_amt As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property cash_200_amt() As Decimal
		Get
			Return _cash_200_amt
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("cash_200_amt", value)
			If Me._cash_200_amt <> value Then nv = True
			If nv Then
				Me._cash_200_amt = value
				Me.PropertyHasChanged("cash_200_amt")
			End If
		End Set
	End Property
	Private _cash_100_qty As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property cash_100_qty() As Decimal
		Get
			Return _cash_100_qty
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("cash_100_qty", value)
			If Me._cash_100_qty <> value Then nv = True
			If nv Then
				Me._cash_100_qty = value
				Me.PropertyHasChanged("cash_100_qty")
			End If
		End Set
	End Property
	''' <summary>
	''' Like every column field, this one is written raw by _FromDictionary, capped above by
	''' _FromSQLReader, and boxed as Decimal by _ToDictionary.
	''' </summary>
	Private _cash_100_amt As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property cash_100_amt() As Decimal
		Get
			Return _cash_100_amt
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("cash_100_amt", value)
			If Me._cash_100_amt <> value Then nv = True
			If nv Then
				Me._cash_100_amt = value
				Me.PropertyHasChanged("cash_100_amt")
			End If
		End Set
	End Property
	Private _cash_50_qty As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property cash_50_qty() As Decimal
		Get
			Return _cash_50_qty
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("cash_50_qty", value)
			If Me._cash_50_qty <> value Then nv = True
			If nv Then
				' Stored first and announced second, under the name cash_50_qty only; cash_50_amt
				' and cash_total_counted are not notified.
				Me._cash_50_qty = value
				Me.PropertyHasChanged("cash_50_qty")
			End If
		End Set
	End Property
	Private _cash_50_amt As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property cash_50_amt() As Decimal
		Get
			Return _cash_50_amt
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("cash_50_amt", value)
			If Me._cash_50_amt <> value Then nv = True
			If nv Then
				Me._cash_50_amt = value
				Me.PropertyHasChanged("cash_50_amt")
			End If
		End Set
	End Property
	Private _cash_20_qty As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property cash_20_qty() As Decimal
		Get
			Return _cash_20_qty
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("cash_20_qty", value)
			If Me._cash_20_qty <> value Then nv = True
			If nv Then
				Me._cash_20_qty = value
				Me.PropertyHasChanged("cash_20_qty")
			End If
		End Set
	End Property
	Private _cash_20_amt As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property cash_20_amt() As Decimal
		Get
			Return _cash_20_amt
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("cash_20_amt", value)
			If Me._cash_20_amt <> value Then nv = True
			If nv Then
				Me._cash_20_amt = value
				Me.PropertyHasChanged("cash_20_amt")
			End If
		End Set
	End Property
	Private _cash_10_qty As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property cash_10_qty() As Decimal
		Get
			Return _cash_10_qty
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("cash_10_qty", value)
			If Me._cash_10_qty <> value Then nv = True
			If nv Then
				Me._cash_10_qty = value
				Me.PropertyHasChanged("cash_10_qty")
			End If
		End Set
	End Property
	Private _cash_10_amt As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property cash_10_amt() As Decimal
		Get
			Return _cash_10_amt
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("cash_10_amt", value)
			If Me._cash_10_amt <> value Then nv = True
			If nv Then
				Me._cash_10_amt = value
				Me.PropertyHasChanged("cash_10_amt")
			End If
		End Set
	End Property
	Private _cash_5_qty As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property cash_5_qty() As Decimal
		Get
			Return _cash_5_qty
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("cash_5_qty", value)
			If Me._cash_5_qty <> value Then nv = True
			If nv Then
				Me._cash_5_qty = value
				Me.PropertyHasChanged("cash_5_qty")
			End If
		End Set
	End Property
	Private _cash_5_amt As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property cash_5_amt() As Decimal
		Get
			Return _cash_5_amt
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("cash_5_amt", value)
			If Me._cash_5_amt <> value Then nv = True
			If nv Then
				Me._cash_5_amt = value
				Me.PropertyHasChanged("cash_5_amt")
			End If
		End Set
	End Property
	Private _cash_2_qty As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property cash_2_qty() As Decimal
		Get
			Return _cash_2_qty
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("cash_2_qty", value)
			If Me._cash_2_qty <> value Then nv = True
			If nv Then
				Me._cash_2_qty = value
				Me.PropertyHasChanged("cash_2_qty")
			End If
		End Set
	End Property
	Private _cash_2_amt As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property cash_2_amt() As Decimal
		Get
			Return _cash_2_amt
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("cash_2_amt", value)
			If Me._cash_2_amt <> value Then nv = True
			If nv Then
				Me._cash_2_amt = value
				Me.PropertyHasChanged("cash_2_amt")
			End If
		End Set
	End Property
	Private _cash_1_qty As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property cash_1_qty() As Decimal
		Get
			Return _cash_1_qty
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("cash_1_qty", value)
			If Me._cash_1_qty <> value Then nv = True
			If nv Then
				Me._cash_1_qty = value
				Me.PropertyHasChanged("cash_1_qty")
			End If
		End Set
	End Property
	Private _cash_1_amt As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property cash_1_amt() As Decimal
		Get
			Return _cash_1_amt
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("cash_1_amt", value)
			If Me._cash_1_amt <> value Then nv = True
			If nv Then
				Me._cash_1_amt = value
				Me.PropertyHasChanged("cash_1_amt")
			End If
		End Set
	End Property
	''' <summary>
	''' The c-prefixed fields follow the same clamp and change rules as the other denomination
	''' fields.
	''' </summary>
	Private _cash_c50_qty As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property cash_c50_qty() As Decimal
		Get
			Return _cash_c50_qty
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("cash_c50_qty", value)
			If Me._cash_c50_qty <> value Then nv = True
			If nv Then
				Me._cash_c50_qty = value
				Me.PropertyHasChanged("cash_c50_qty")
			End If
		End Set
	End Property
	Private _cash_c50_amt As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property cash_c50_amt() As Decimal
		Get
			Return _cash_c50_amt
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("cash_c50_amt", value)
			If Me._cash_c50_amt <> value Then nv = True
			If nv Then
				Me._cash_c50_amt = value
				Me.PropertyHasChanged("cash_c50_amt")
			End If
		End Set
	End Property
	Private _cash_c20_qty As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property cash_c20_qty() As Decimal
		Get
			Return _cash_c20_qty
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("cash_c20_qty", value)
			If Me._cash_c20_qty <> value Then nv = True
			If nv Then
				Me._cash_c20_qty = value
				Me.PropertyHasChanged("cash_c20_qty")
			End If
		End Set
	End Property
	Private _cash_c20_amt As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property cash_c20_amt() As Decimal
		Get
			Return _cash_c20_amt
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("cash_c20_amt", value)
			If Me._cash_c20_amt <> value Then nv = True
			If nv Then
				Me._cash_c20_amt = value
				Me.PropertyHasChanged("cash_c20_amt")
			End If
		End Set
	End Property
	Private _cash_c10_qty As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property cash_c10_qty() As Decimal
		Get
			Return _cash_c10_qty
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("cash_c10_qty", value)
			If Me._cash_c10_qty <> value Then nv = True
			If nv Then
				Me._cash_c10_qty = value
				Me.PropertyHasChanged("cash_c10_qty")
			End If
		End Set
	End Property
	Private _cash_c10_amt As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property cash_c10_amt() As Decimal
		Get
			Return _cash_c10_amt
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("cash_c10_amt", value)
			If Me._cash_c10_amt <> value Then nv = True
			If nv Then
				Me._cash_c10_amt = value
				Me.PropertyHasChanged("cash_c10_amt")
			End If
		End Set
	End Property
	''' <summary>
	''' Not summed from the cash_ _amt fields here, so it must be set explicitly.
	''' </summary>
	Private _cash_total_counted As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property cash_total_counted() As Decimal
		Get
			Return _cash_total_counted
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			' Example: cash_total_counted is already at the maximum and a larger total is
			' assigned. It clamps back to that same maximum, the comparison finds no difference,
			' and no notification fires.
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("cash_total_counted", value)
			If Me._cash_total_counted <> value Then nv = True
			If nv Then
				Me._cash_total_counted = value
				Me.PropertyHasChanged("cash_total_counted")
			End If
		End Set
	End Property
	''' <summary>
	''' float_start and float_end are independent columns. Nothing here relates them to each other
	''' or to float_total_counted.
	''' </summary>
	Private _float_start As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property float_start() As Decimal
		Get
			Return _float_start
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("float_start", value)
			If Me._float_start <> value Then nv = True
			If nv Then
				Me._float_start = value
				Me.PropertyHasChanged("float_start")
			End If
		End Set
	End Property
	Private _float_end As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property float_end() As Decimal
		Get
			Return _float_end
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("float_end", value)
			If Me._float_end <> value Then nv = True
			If nv Then
				Me._float_end = value
				Me.PropertyHasChanged("float_end")
			End If
		End Set
	End Property
	''' <summary>
	''' The float_ denomination fields mirror the cash_ ones with the same clamp and change rules,
	''' but are kept separate. Nothing copies values between the two sets.
	''' </summary>
	Private _float_200_qty As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property float_200_qty() As Decimal
		Get
			Return _float_200_qty
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			' The float_ family shares the bounds with the cash_ family and nothing else.
			' Assigning here leaves the matching cash_ quantity as it was.
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("float_200_qty", value)
			If Me._float_200_qty <> value Then nv = True
			If nv Then
				Me._float_200_qty = value
				Me.PropertyHasChanged("float_200_qty")
			End If
		End Set
	End Property
	Private _float_200_amt As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property float_200_amt() As Decimal
		Get
			Return _float_200_amt
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("float_200_amt", value)
			If Me._float_200_amt <> value Then nv = True
			If nv Then
				Me._float_200_amt = value
				Me.PropertyHasChanged("float_200_amt")
			End If
		End Set
	End Property
	Private _float_100_qty As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property float_100_qty() As Decimal
		Get
			Return _float_100_qty
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("float_100_qty", value)
			If Me._float_100_qty <> value Then nv = True
			If nv Then
				Me._float_100_qty = value
				Me.PropertyHasChanged("float_100_qty")
			End If
		End Set
	End Property
	Private _float_100_amt As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property float_100_amt() As Decimal
		Get
			Return _float_100_amt
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("float_100_amt", value)
			If Me._float_100_amt <> value Then nv = True
			If nv Then
				Me._float_100_amt = value
				Me.PropertyHasChanged("float_100_amt")
			End If
		End Set
	End Property
	Private _float_50_qty As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property float_50_qty() As Decimal
		Get
			Return _float_50_qty
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("float_50_qty", value)
			If Me._float_50_qty <> value Then nv = True
			If nv Then
				' Only this property's own name is announced. Listeners watching
				' float_total_counted get nothing when a float_ denomination moves.
				Me._float_50_qty = value
				Me.PropertyHasChanged("float_50_qty")
			End If
		End Set
	End Property
	Private _float_50_amt As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property float_50_amt() As Decimal
		Get
			Return _float_50_amt
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("float_50_amt", value)
			If Me._float_50_amt <> value Then nv = True
			If nv Then
				Me._float_50_amt = value
				Me.PropertyHasChanged("float_50_amt")
			End If
		End Set
	End Property
	Private _float_20_qty As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property float_20_qty() As Decimal
		Get
			Return _float_20_qty
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("float_20_qty", value)
			If Me._float_20_qty <> value Then nv = True
			If nv Then
				Me._float_20_qty = value
				Me.PropertyHasChanged("float_20_qty")
			End If
		End Set
	End Property
	Private _float_20_amt As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property float_20_amt() As Decimal
		Get
			Return _float_20_amt
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("float_20_amt", value)
			If Me._float_20_amt <> value Then nv = True
			If nv Then
				Me._float_20_amt = value
				Me.PropertyHasChanged("float_20_amt")
			End If
		End Set
	End Property
	Private _float_10_qty As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property float_10_qty() As Decimal
		Get
			Return _float_10_qty
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("float_10_qty", value)
			If Me._float_10_qty <> value Then nv = True
			If nv Then
				Me._float_10_qty = value
				Me.PropertyHasChanged("float_10_qty")
			End If
		End Set
	End Property
	Private _float_10_amt As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property float_10_amt() As Decimal
		Get
			Return _float_10_amt
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("float_10_amt", value)
			If Me._float_10_amt <> value Then nv = True
			If nv Then
				Me._float_10_amt = value
				Me.PropertyHasChanged("float_10_amt")
			End If
		End Set
	End Property
	Private _float_5_qty As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property float_5_qty() As Decimal
		Get
			Return _float_5_qty
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("float_5_qty", value)
			If Me._float_5_qty <> value Then nv = True
			If nv Then
				Me._float_5_qty = value
				Me.PropertyHasChanged("float_5_qty")
			End If
		End Set
	End Property
	Private _float_5_amt As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property float_5_amt() As Decimal
		Get
			Return _float_5_amt
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("float_5_amt", value)
			If Me._float_5_amt <> value Then nv = True
			If nv Then
				Me._float_5_amt = value
				Me.PropertyHasChanged("float_5_amt")
			End If
		End Set
	End Property
	Private _float_2_qty As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property float_2_qty() As Decimal
		Get
			Return _float_2_qty
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("float_2_qty", value)
			If Me._float_2_qty <> value Then nv = True
			If nv Then
				Me._float_2_qty = value
				Me.PropertyHasChanged("float_2_qty")
			End If
		End Set
	End Property
	Private _float_2_amt As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property float_2_amt() As Decimal
		Get
			Return _float_2_amt
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("float_2_amt", value)
			If Me._float_2_amt <> value Then nv = True
			If nv Then
				Me._float_2_amt = value
				Me.PropertyHasChanged("float_2_amt")
			End If
		End Set
	End Property
	Private _float_1_qty As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property float_1_qty() As Decimal
		Get
			Return _float_1_qty
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("float_1_qty", value)
			If Me._float_1_qty <> value Then nv = True
			If nv Then
				Me._float_1_qty = value
				Me.PropertyHasChanged("float_1_qty")
			End If
		End Set
	End Property
	Private _float_1_amt As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property float_1_amt() As Decimal
		Get
			Return _float_1_amt
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("float_1_amt", value)
			If Me._float_1_amt <> value Then nv = True
			If nv Then
				Me._float_1_amt = value
				Me.PropertyHasChanged("float_1_amt")
			End If
		End Set
	End Property
	Private _float_c50_qty As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property float_c50_qty() As Decimal
		Get
			Return _float_c50_qty
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("float_c50_qty", value)
			If Me._float_c50_qty <> value Then nv = True
			If nv Then
				Me._float_c50_qty = value
				Me.PropertyHasChanged("float_c50_qty")
			End If
		End Set
	End Property
	Private _float_c50_amt As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property float_c50_amt() As Decimal
		Get
			Return _float_c50_amt
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("float_c50_amt", value)
			If Me._float_c50_amt <> value Then nv = True
			If nv Then
				Me._float_c50_amt = value
				Me.PropertyHasChanged("float_c50_amt")
			End If
		End Set
	End Property
	Private _float_c20_qty As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property float_c20_qty() As Decimal
		Get
			Return _float_c20_qty
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("float_c20_qty", value)
			If Me._float_c20_qty <> value Then nv = True
			If nv Then
				Me._float_c20_qty = value
				Me.PropertyHasChanged("float_c20_qty")
			End If
		End Set
	End Property
	Private _float_c20_amt As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property float_c20_amt() As Decimal
		Get
			Return _float_c20_amt
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("float_c20_amt", value)
			If Me._float_c20_amt <> value Then nv = True
			If nv Then
				Me._float_c20_amt = value
				Me.PropertyHasChanged("float_c20_amt")
			End If
		End Set
	End Property
	Private _float_c10_qty As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property float_c10_qty() As Decimal
		Get
			Return _float_c10_qty
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("float_c10_qty", value)
			If Me._float_c10_qty <> value Then nv = True
			If nv Then
				Me._float_c10_qty = value
				Me.PropertyHasChanged("float_c10_qty")
			End If
		End Set
	End Property
	Private _float_c10_amt As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property float_c10_amt() As Decimal
		Get
			Return _float_c10_amt
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("float_c10_amt", value)
			If Me._float_c10_amt <> value Then nv = True
			If nv Then
				Me._float_c10_amt = value
				Me.PropertyHasChanged("float_c10_amt")
			End If
		End Set
	End Property
	''' <summary>
	''' Not summed from the float_ _amt fields here, so it must be set explicitly.
	''' </summary>
	Private _float_total_counted As Decimal
	<Runtime.Serialization.DataMemberAttribute()> _
	Public Overridable Property float_total_counted() As Decimal
		Get
			Return _float_total_counted
		End Get
		Set(ByVal value As Decimal)
			Dim nv As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
			value = Me.PropertyModify("float_total_counted", value)
			' Compared after clamping and PropertyModify, so the result stored here is independent
			' of the float_ amount fields and of float_start and float_end.
			If Me._float_total_counted <> value Then nv = True
			If nv Then
				Me._float_total_counted = value
				Me.PropertyHasChanged("float_total_counted")
			End If
		End Set
	End Property

	''' <summary>
	''' Type map handed to SanitizeDictionary. It lists the navigation names Cashup_, Till, Branch
	''' and Edit_User as Integer? next to their key columns, although _FromDictionary reads only the
	''' key columns.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
		' 63 is only the initial capacity, and the dictionary grows past it for the 67 entries.
		' Each name must appear once, since Dictionary.Add throws on a duplicate key.
		Dim fields As New Dictionary(Of String, Type)(63)
		' cashuptillno is the one plain Integer entry, matching its non-nullable backing field;
		' the other key columns are Integer?.
		fields.Add("cashuptillno", GetType(Integer))
		fields.Add("cashup_no", GetType(Integer?))
		fields.Add("Cashup_", GetType(Integer?))
		fields.Add("tillno", GetType(Integer?))
		fields.Add("Till", GetType(Integer?))
		fields.Add("branchno", GetType(Integer?))
		fields.Add("Branch", GetType(Integer?))
		' 57 entries in this map are Decimal. Apart from them there are cashuptillno, the three
		' link keys above with their navigation names, edit_datetime, edit_userno and Edit_User.
		fields.Add("amount_cash", GetType(Decimal))
		fields.Add("amount_cheque", GetType(Decimal))
		fields.Add("amount_creditcard", GetType(Decimal))
		fields.Add("amount_debitcard", GetType(Decimal))
		fields.Add("amount_directbank", GetType(Decimal))
		fields.Add("amount_voucher", GetType(Decimal))
		fields.Add("amount_other", GetType(Decimal))
		fields.Add("amount_payout", GetType(Decimal))
		fields.Add("total", GetType(Decimal))
		' The only DateTime? entry in the map, matching the nullable backing field of
		' edit_datetime.
		fields.Add("edit_datetime", GetType(DateTime?))
		fields.Add("edit_userno", GetType(Integer?))
		fields.Add("Edit_User", GetType(Integer?))
		' Denomination entries come in qty, amt pairs, in the same order as the properties,
		' _ToDictionary and the two loaders.
		fields.Add("cash_200_qty", GetType(Decimal))
		fields.Add("cash_200_amt", GetType(Decimal))
		fields.Add("cash_100_qty", GetType(Decimal))
		fields.Add("cash_100_amt", GetType(Decimal))
		fields.Add("cash_50_qty", GetType(Decimal))
		fields.Add("cash_50_amt", GetType(Decimal))
		fields.Add("cash_20_qty", GetType(Decimal))
		fields.Add("cash_20_amt", GetType(Decimal))
		fields.Add("cash_10_qty", GetType(Decimal))
		fields.Add("cash_10_amt", GetType(Decimal))
		fields.Add("cash_5_qty", GetType(Decimal))
		fields.Add("cash_5_amt", GetType(Decimal))
		fields.Add("cash_2_qty", GetType(Decimal))
		fields.Add("cash_2_amt", GetType(Decimal))
		fields.Add("cash_1_qty", GetType(Decimal))
		fields.Add("cash_1_amt", GetType(Decimal))
		fields.Add("cash_c50_qty", GetType(Decimal))
		fields.Add("cash_c50_amt", GetType(Decimal))
		fields.Add("cash_c20_qty", GetType(Decimal))
		fields.Add("cash_c20_amt", GetType(Decimal))
		fields.Add("cash_c10_qty", GetType(Decimal))
		fields.Add("cash_c10_amt", GetType(Decimal))
		fields.Add("cash_total_counted", GetType(Decimal))
		' float_start and float_end sit between the cash_ block and the float_ denominations, as
		' in every other column list here.
		fields.Add("float_start", GetType(Decimal))
		fields.Add("float_end", GetType(Decimal))
		fields.Add("float_200_qty", GetType(Decimal))
		fields.Add("float_200_amt", GetType(Decimal))
		fields.Add("float_100_qty", GetType(Decimal))
		fields.Add("float_100_amt", GetType(Decimal))
		fields.Add("float_50_qty", GetType(Decimal))
		fields.Add("float_50_amt", GetType(Decimal))
		fields.Add("float_20_qty", GetType(Decimal))
		fields.Add("float_20_amt", GetType(Decimal))
		fields.Add("float_10_qty", GetType(Decimal))
		fields.Add("float_10_amt", GetType(Decimal))
		fields.Add("float_5_qty", GetType(Decimal))
		fields.Add("float_5_amt", GetType(Decimal))
		fields.Add("float_2_qty", GetType(Decimal))
		fields.Add("float_2_amt", GetType(Decimal))
		fields.Add("float_1_qty", GetType(Decimal))
		fields.Add("float_1_amt", GetType(Decimal))
		fields.Add("float_c50_qty", GetType(Decimal))
		fields.Add("float_c50_amt", GetType(Decimal))
		fields.Add("float_c20_qty", GetType(Decimal))
		fields.Add("float_c20_amt", GetType(Decimal))
		fields.Add("float_c10_qty", GetType(Decimal))
		fields.Add("float_c10_amt", GetType(Decimal))
		' Last entry. The returned map is new on each call, because _Fields builds it afresh every
		' time.
		fields.Add("float_total_counted", GetType(Decimal))
		Return fields
	End Function
	''' <summary>
	''' Public entry point that applies this table's _Fields map. _FromDictionary calls it when
	''' sanitize is set.
	''' </summary>
	Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		' Builds a fresh 67-entry map through _Fields on every call, then hands it and dict to
		' SanitizeDictionary. Whatever comes back is what _FromDictionary goes on to read.
		Return SanitizeDictionary(Inv_Cashup_Till._Fields, dict)
	End Function
	''' <summary>
	''' Writes backing fields directly, so there is no clamp, zero-to-null step, PropertyModify
	''' call, existence check or change notification. Keys missing from dict leave their fields
	''' untouched. DBNull.Value gives null for Integer? and DateTime? fields and 0 for Decimal ones,
	''' because Nothing assigned to a value type is its default.
	''' </summary>
	Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
		' When sanitize is set, the dictionary first goes through the _Fields type map. Without
		' it, a value that CType cannot convert throws part way, leaving the fields read before it
		' already set.
		If sanitize Then dict = _SanitizeDictionary(dict)
		' val is reused for every lookup. TryGetValue overwrites it each time, and for a missing
		' key it is reset while the branch that would read it is skipped.
		Dim val As Object = Nothing
		If dict.TryGetValue("cashuptillno", val) Then
			' DBNull gives 0 for the own key, because it is a plain Integer.
			If val Is DBNull.Value Then _cashuptillno = Nothing Else _cashuptillno = CType(val, Integer)
		End If
		' A key of 0 here is stored as 0, not null. Cached Cashup_, Till, Branch and Edit_User
		' objects are not cleared. The load methods compare the cached key and reload on a
		' mismatch, but the getters return whatever is cached.
		If dict.TryGetValue("cashup_no", val) Then
			If val Is DBNull.Value Then _cashup_no = Nothing Else _cashup_no = CType(val, Integer?)
		End If
		If dict.TryGetValue("tillno", val) Then
			If val Is DBNull.Value Then _tillno = Nothing Else _tillno = CType(val, Integer?)
		End If
		If dict.TryGetValue("branchno", val) Then
			If val Is DBNull.Value Then _branchno = Nothing Else _branchno = CType(val, Integer?)
		End If
		If dict.TryGetValue("amount_cash", val) Then
			' Example: amount_cash given as DBNull leaves 0. Afterwards that cannot be told apart
			' from a stored 0, and _ToDictionary writes it back out as 0.
			If val Is DBNull.Value Then _amount_cash = Nothing Else _amount_cash = CType(val, Decimal)
		End If
		If dict.TryGetValue("amount_cheque", val) Then
			If val Is DBNull.Value Then _amount_cheque = Nothing Else _amount_cheque = CType(val, Decimal)
		End If
		If dict.TryGetValue("amount_creditcard", val) Then
			If val Is DBNull.Value Then _amount_creditcard = Nothing Else _amount_creditcard = CType(val, Decimal)
		End If
		If dict.TryGetValue("amount_debitcard", val) Then
			If val Is DBNull.Value Then _amount_debitcard = Nothing Else _amount_debitcard = CType(val, Decimal)
		End If
		If dict.TryGetValue("amount_directbank", val) Then
			If val Is DBNull.Value Then _amount_directbank = Nothing Else _amount_directbank = CType(val, Decimal)
		End If
		If dict.TryGetValue("amount_voucher", val) Then
			If val Is DBNull.Value Then _amount_voucher = Nothing Else _amount_voucher = CType(val, Decimal)
		End If
		If dict.TryGetValue("amount_other", val) Then
			If val Is DBNull.Value Then _amount_other = Nothing Else _amount_other = CType(val, Decimal)
		End If
		If dict.TryGetValue("amount_payout", val) Then
			If val Is DBNull.Value Then _amount_payout = Nothing Else _amount_payout = CType(val, Decimal)
		End If
		If dict.TryGetValue("total", val) Then
			If val Is DBNull.Value Then _total = Nothing Else _total = CType(val, Decimal)
		End If
		If dict.TryGetValue("edit_datetime", val) Then
			' A DateTime value is stored as given, and DBNull gives null. Unlike the Decimal
			' columns, a missing timestamp therefore comes back through _ToDictionary as Nothing.
			If val Is DBNull.Value Then _edit_datetime = Nothing Else _edit_datetime = CType(val, DateTime?)
		End If
		If dict.TryGetValue("edit_userno", val) Then
			' Written after edit_datetime, and neither value is derived from the other here.
			If val Is DBNull.Value Then _edit_userno = Nothing Else _edit_userno = CType(val, Integer?)
		End If
		If dict.TryGetValue("cash_200_qty", val) Then
			' qty and amt of each denomination are read independently. A dictionary holding
			' cash_200_amt without cash_200_qty updates only the amount.
			If val Is DBNull.Value Then _cash_200_qty = Nothing Else _cash_200_qty = CType(val, Decimal)
		End If
		If dict.TryGetValue("cash_200_amt", val) Then
			If val Is DBNull.Value Then _cash_200_amt = Nothing Else _cash_200_amt = CType(val, Decimal)
		End If
		If dict.TryGetValue("cash_100_qty", val) Then
			If val Is DBNull.Value Then _cash_100_qty = Nothing Else _cash_100_qty = CType(val, Decimal)
		End If
		If dict.TryGetValue("cash_100_amt", val) Then
			If val Is DBNull.Value Then _cash_100_amt = Nothing Else _cash_100_amt = CType(val, Decimal)
		End If
		If dict.TryGetValue("cash_50_qty", val) Then
			If val Is DBNull.Value Then _cash_50_qty = Nothing Else _cash_50_qty = CType(val, Decimal)
		End If
		If dict.TryGetValue("cash_50_amt", val) Then
			If val Is DBNull.Value Then _cash_50_amt = Nothing Else _cash_50_amt = CType(val, Decimal)
		End If
		If dict.TryGetValue("cash_20_qty", val) Then
			If val Is DBNull.Value Then _cash_20_qty = Nothing Else _cash_20_qty = CType(val, Decimal)
		End If
		If dict.TryGetValue("cash_20_amt", val) Then
			If val Is DBNull.Value Then _cash_20_amt = Nothing Else _cash_20_amt = CType(val, Decimal)
		End If
		If dict.TryGetValue("cash_10_qty", val) Then
			If val Is DBNull.Value Then _cash_10_qty = Nothing Else _cash_10_qty = CType(val, Decimal)
		End If
		If dict.TryGetValue("cash_10_amt", val) Then
			If val Is DBNull.Value Then _cash_10_amt = Nothing Else _cash_10_amt = CType(val, Decimal)
		End If
		If dict.TryGetValue("cash_5_qty", val) Then
			If val Is DBNull.Value Then _cash_5_qty = Nothing Else _cash_5_qty = CType(val, Decimal)
		End If
		If dict.TryGetValue("cash_5_amt", val) Then
			If val Is DBNull.Value Then _cash_5_amt = Nothing Else _cash_5_amt = CType(val, Decimal)
		End If
		If dict.TryGetValue("cash_2_qty", val) Then
			If val Is DBNull.Value Then _cash_2_qty = Nothing Else _cash_2_qty = CType(val, Decimal)
		End If
		If dict.TryGetValue("cash_2_amt", val) Then
			If val Is DBNull.Value Then _cash_2_amt = Nothing Else _cash_2_amt = CType(val, Decimal)
		End If
		If dict.TryGetValue("cash_1_qty", val) Then
			If val Is DBNull.Value Then _cash_1_qty = Nothing Else _cash_1_qty = CType(val, Decimal)
		End If
		If dict.TryGetValue("cash_1_amt", val) Then
			If val Is DBNull.Value Then _cash_1_amt = Nothing Else _cash_1_amt = CType(val, Decimal)
		End If
		If dict.TryGetValue("cash_c50_qty", val) Then
			If val Is DBNull.Value Then _cash_c50_qty = Nothing Else _cash_c50_qty = CType(val, Decimal)
		End If
		If dict.TryGetValue("cash_c50_amt", val) Then
			If val Is DBNull.Value Then _cash_c50_amt = Nothing Else _cash_c50_amt = CType(val, Decimal)
		End If
		If dict.TryGetValue("cash_c20_qty", val) Then
			If val Is DBNull.Value Then _cash_c20_qty = Nothing Else _cash_c20_qty = CType(val, Decimal)
		End If
		If dict.TryGetValue("cash_c20_amt", val) Then
			If val Is DBNull.Value Then _cash_c20_amt = Nothing Else _cash_c20_amt = CType(val, Decimal)
		End If
		If dict.TryGetValue("cash_c10_qty", val) Then
			If val Is DBNull.Value Then _cash_c10_qty = Nothing Else _cash_c10_qty = CType(val, Decimal)
		End If
		If dict.TryGetValue("cash_c10_amt", val) Then
			If val Is DBNull.Value Then _cash_c10_amt = Nothing Else _cash_c10_amt = CType(val, Decimal)
		End If
		If dict.TryGetValue("cash_total_counted", val) Then
			' Read after all the cash_ denomination fields, with no comparison against their
			' amounts.
			If val Is DBNull.Value Then _cash_total_counted = Nothing Else _cash_total_counted = CType(val, Decimal)
		End If
		If dict.TryGetValue("float_start", val) Then
			' float_start is read like any Decimal column: no clamp, and DBNull gives 0.
			If val Is DBNull.Value Then _float_start = Nothing Else _float_start = CType(val, Decimal)
		End If
		If dict.TryGetValue("float_end", val) Then
			If val Is DBNull.Value Then _float_end = Nothing Else _float_end = CType(val, Decimal)
		End If
		If dict.TryGetValue("float_200_qty", val) Then
			If val Is DBNull.Value Then _float_200_qty = Nothing Else _float_200_qty = CType(val, Decimal)
		End If
		If dict.TryGetValue("float_200_amt", val) Then
			If val Is DBNull.Value Then _float_200_amt = Nothing Else _float_200_amt = CType(val, Decimal)
		End If
		If dict.TryGetValue("float_100_qty", val) Then
			If val Is DBNull.Value Then _float_100_qty = Nothing Else _float_100_qty = CType(val, Decimal)
		End If
		If dict.TryGetValue("float_100_amt", val) Then
			If val Is DBNull.Value Then _float_100_amt = Nothing Else _float_100_amt = CType(val, Decimal)
		End If
		If dict.TryGetValue("float_50_qty", val) Then
			If val Is DBNull.Value Then _float_50_qty = Nothing Else _float_50_qty = CType(val, Decimal)
		End If
		If dict.TryGetValue("float_50_amt", val) Then
			If val Is DBNull.Value Then _float_50_amt = Nothing Else _float_50_amt = CType(val, Decimal)
		End If
		If dict.TryGetValue("float_20_qty", val) Then
			If val Is DBNull.Value Then _float_20_qty = Nothing Else _float_20_qty = CType(val, Decimal)
		End If
		If dict.TryGetValue("float_20_amt", val) Then
			If val Is DBNull.Value Then _float_20_amt = Nothing Else _float_20_amt = CType(val, Decimal)
		End If
		If dict.TryGetValue("float_10_qty", val) Then
			If val Is DBNull.Value Then _float_10_qty = Nothing Else _float_10_qty = CType(val, Decimal)
		End If
		If dict.TryGetValue("float_10_amt", val) Then
			If val Is DBNull.Value Then _float_10_amt = Nothing Else _float_10_amt = CType(val, Decimal)
		End If
		If dict.TryGetValue("float_5_qty", val) Then
			If val Is DBNull.Value Then _float_5_qty = Nothing Else _float_5_qty = CType(val, Decimal)
		End If
		If dict.TryGetValue("float_5_amt", val) Then
			If val Is DBNull.Value Then _float_5_amt = Nothing Else _float_5_amt = CType(val, Decimal)
		End If
		If dict.TryGetValue("float_2_qty", val) Then
			If val Is DBNull.Value Then _float_2_qty = Nothing Else _float_2_qty = CType(val, Decimal)
		End If
		If dict.TryGetValue("float_2_amt", val) Then
			If val Is DBNull.Value Then _float_2_amt = Nothing Else _float_2_amt = CType(val, Decimal)
		End If
		If dict.TryGetValue("float_1_qty", val) Then
			If val Is DBNull.Value Then _float_1_qty = Nothing Else _float_1_qty = CType(val, Decimal)
		End If
		If dict.TryGetValue("float_1_amt", val) Then
			If val Is DBNull.Value Then _float_1_amt = Nothing Else _float_1_amt = CType(val, Decimal)
		End If
		If dict.TryGetValue("float_c50_qty", val) Then
			If val Is DBNull.Value Then _float_c50_qty = Nothing Else _float_c50_qty = CType(val, Decimal)
		End If
		If dict.TryGetValue("float_c50_amt", val) Then
			If val Is DBNull.Value Then _float_c50_amt = Nothing Else _float_c50_amt = CType(val, Decimal)
		End If
		If dict.TryGetValue("float_c20_qty", val) Then
			If val Is DBNull.Value Then _float_c20_qty = Nothing Else _float_c20_qty = CType(val, Decimal)
		End If
		If dict.TryGetValue("float_c20_amt", val) Then
			If val Is DBNull.Value Then _float_c20_amt = Nothing Else _float_c20_amt = CType(val, Decimal)
		End If
		If dict.TryGetValue("float_c10_qty", val) Then
			If val Is DBNull.Value Then _float_c10_qty = Nothing Else _float_c10_qty = CType(val, Decimal)
		End If
		If dict.TryGetValue("float_c10_amt", val) Then
			If val Is DBNull.Value Then _float_c10_amt = Nothing Else _float_c10_amt = CType(val, Decimal)
		End If
		If dict.TryGetValue("float_total_counted", val) Then
			' Last column read. When the sub returns normally, every column present in dict has
			' been applied, and nothing has been announced through PropertyHasChanged.
			If val Is DBNull.Value Then _float_total_counted = Nothing Else _float_total_counted = CType(val, Decimal)
		End If
	End Sub
	''' <summary>
	''' Holds exactly the 63 column values, without the navigation names that _Fields also lists. It
	''' reads backing fields, not getters, so nothing is loaded. A null nullable field boxes to
	''' Nothing, not DBNull.Value. _FromDictionary turns Nothing back into null for Integer? and
	''' DateTime? and into 0 for Decimal.
	''' </summary>
	Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
		' The capacity 63 equals the number of Add calls below, so the dictionary is sized exactly
		' and never grows.
		Dim dict As New Dictionary(Of String, Object)(63)
		' The own key goes in as a boxed Integer, 0 when it was never set.
		dict.Add("cashuptillno", Me._cashuptillno)
		' Example: cashup_no 5 goes in as a boxed 5. The Cashup_ cache is not written, so a round
		' trip keeps the link only by its key.
		dict.Add("cashup_no", Me._cashup_no)
		dict.Add("tillno", Me._tillno)
		dict.Add("branchno", Me._branchno)
		dict.Add("amount_cash", Me._amount_cash)
		dict.Add("amount_cheque", Me._amount_cheque)
		dict.Add("amount_creditcard", Me._amount_creditcard)
		dict.Add("amount_debitcard", Me._amount_debitcard)
		dict.Add("amount_directbank", Me._amount_directbank)
		dict.Add("amount_voucher", Me._amount_voucher)
		dict.Add("amount_other", Me._amount_other)
		dict.Add("amount_payout", Me._amount_payout)
		dict.Add("total", Me._total)
		' A set edit_datetime boxes as a DateTime, so its Kind travels with it.
		dict.Add("edit_datetime", Me._edit_datetime)
		dict.Add("edit_userno", Me._edit_userno)
		dict.Add("cash_200_qty", Me._cash_200_qty)
		dict.Add("cash_200_amt", Me._cash_200_amt)
		dict.Add("cash_100_qty", Me._cash_100_qty)
		dict.Add("cash_100_amt", Me._cash_100_amt)
		dict.Add("cash_50_qty", Me._cash_50_qty)
		dict.Add("cash_50_amt", Me._cash_50_amt)
		dict.Add("cash_20_qty", Me._cash_20_qty)
		dict.Add("cash_20_amt", Me._cash_20_amt)
		dict.Add("cash_10_qty", Me._cash_10_qty)
		dict.Add("cash_10_amt", Me._cash_10_amt)
		dict.Add("cash_5_qty", Me._cash_5_qty)
		dict.Add("cash_5_amt", Me._cash_5_amt)
		dict.Add("cash_2_qty", Me._cash_2_qty)
		dict.Add("cash_2_amt", Me._cash_2_amt)
		dict.Add("cash_1_qty", Me._cash_1_qty)
		dict.Add("cash_1_amt", Me._cash_1_amt)
		dict.Add("cash_c50_qty", Me._cash_c50_qty)
		dict.Add("cash_c50_amt", Me._cash_c50_amt)
		dict.Add("cash_c20_qty", Me._cash_c20_qty)
		dict.Add("cash_c20_amt", Me._cash_c20_amt)
		dict.Add("cash_c10_qty", Me._cash_c10_qty)
		dict.Add("cash_c10_amt", Me._cash_c10_amt)
		dict.Add("cash_total_counted", Me._cash_total_counted)
		dict.Add("float_start", Me._float_start)
		dict.Add("float_end", Me._float_end)
		dict.Add("float_200_qty", Me._float_200_qty)
		dict.Add("float_200_amt", Me._float_200_amt)
		dict.Add("float_100_qty", Me._float_100_qty)
		dict.Add("float_100_amt", Me._float_100_amt)
		dict.Add("float_50_qty", Me._float_50_qty)
		dict.Add("float_50_amt", Me._float_50_amt)
		dict.Add("float_20_qty", Me._float_20_qty)
		dict.Add("float_20_amt", Me._float_20_amt)
		dict.Add("float_10_qty", Me._float_10_qty)
		dict.Add("float_10_amt", Me._float_10_amt)
		dict.Add("float_5_qty", Me._float_5_qty)
		dict.Add("float_5_amt", Me._float_5_amt)
		dict.Add("float_2_qty", Me._float_2_qty)
		dict.Add("float_2_amt", Me._float_2_amt)
		dict.Add("float_1_qty", Me._float_1_qty)
		dict.Add("float_1_amt", Me._float_1_amt)
		dict.Add("float_c50_qty", Me._float_c50_qty)
		dict.Add("float_c50_amt", Me._float_c50_amt)
		dict.Add("float_c20_qty", Me._float_c20_qty)
		dict.Add("float_c20_amt", Me._float_c20_amt)
		dict.Add("float_c10_qty", Me._float_c10_qty)
		dict.Add("float_c10_amt", Me._float_c10_amt)
		' Last of the 63 entries. Add throws on a repeated name, so each column may appear in this
		' list once.
		dict.Add("float_total_counted", Me._float_total_counted)
		Return dict
	End Function
	''' <summary>
	''' colidx maps column names to reader ordinals. A column missing from the result set leaves its
	''' field as it was. Fields are written directly, with no change notification and no foreign-key
	''' check.
	''' </summary>
	Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
		' i is reused for every column and overwritten by each TryGetValue. When a column name is
		' absent, the branch that would read the reader is skipped.
		Dim i As Integer = 0
		If colidx.TryGetValue("cashuptillno", i) Then
			' GetInt32 needs an integer column at this ordinal, and DBNull yields 0 for the key.
			If reader.IsDBNull(i) Then _cashuptillno = Nothing Else _cashuptillno = reader.GetInt32(i)
		End If
		If colidx.TryGetValue("cashup_no", i) Then
			' Link keys are read with GetInt32 and widened to Integer?. DBNull gives null, so a
			' NULL link reads as no link.
			If reader.IsDBNull(i) Then _cashup_no = Nothing Else _cashup_no = CType(reader.GetInt32(i), Integer?)
		End If
		If colidx.TryGetValue("tillno", i) Then
			' No zero mapping on read: a 0 in the tillno column arrives as 0, not null, and
			' loadTill then asks the context for till 0.
			If reader.IsDBNull(i) Then _tillno = Nothing Else _tillno = CType(reader.GetInt32(i), Integer?)
		End If
		If colidx.TryGetValue("branchno", i) Then
			' Caches are not touched on read. A Branch cached before this call stays cached under
			' the new branchno until loadBranch compares the keys.
			If reader.IsDBNull(i) Then _branchno = Nothing Else _branchno = CType(reader.GetInt32(i), Integer?)
		End If
		If colidx.TryGetValue("amount_cash", i) Then
			' Only the upper bound is applied on read: values above
			' Main.MaxValuePrecisionScale(12, 2) are capped, and values below the minimum are kept
			' as read. DBNull becomes 0.
			If reader.IsDBNull(i) Then _amount_cash = Nothing Else _amount_cash = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("amount_cheque", i) Then
			' Math.Min resolves to its Decimal overload here, so an in-range value is stored
			' exactly as read, scale included.
			If reader.IsDBNull(i) Then _amount_cheque = Nothing Else _amount_cheque = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("amount_creditcard", i) Then
			If reader.IsDBNull(i) Then _amount_creditcard = Nothing Else _amount_creditcard = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("amount_debitcard", i) Then
			If reader.IsDBNull(i) Then _amount_debitcard = Nothing Else _amount_debitcard = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("amount_directbank", i) Then
			If reader.IsDBNull(i) Then _amount_directbank = Nothing Else _amount_directbank = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("amount_voucher", i) Then
			If reader.IsDBNull(i) Then _amount_voucher = Nothing Else _amount_voucher = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("amount_other", i) Then
			If reader.IsDBNull(i) Then _amount_other = Nothing Else _amount_other = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("amount_payout", i) Then
			If reader.IsDBNull(i) Then _amount_payout = Nothing Else _amount_payout = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("total", i) Then
			' total is taken as stored, not recomputed from the amount columns read before it.
			If reader.IsDBNull(i) Then _total = Nothing Else _total = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("edit_datetime", i) Then
			' DBNull gives a null edit_datetime, unlike the Decimal columns, which fall to 0.
			If reader.IsDBNull(i) Then _edit_datetime = Nothing Else _edit_datetime = CType(reader.GetDateTime(i), DateTime?)
		End If
		If colidx.TryGetValue("edit_userno", i) Then
			' Same GetInt32 read as the other keys, and the Edit_User cache is left as it was.
			If reader.IsDBNull(i) Then _edit_userno = Nothing Else _edit_userno = CType(reader.GetInt32(i), Integer?)
		End If
		If colidx.TryGetValue("cash_200_qty", i) Then
			' Quantity columns are read with GetDecimal and capped the same way as the amounts.
			If reader.IsDBNull(i) Then _cash_200_qty = Nothing Else _cash_200_qty = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("cash_200_amt", i) Then
			' Each denomination's amount is a separate GetDecimal read, independent of the
			' quantity read before it.
			If reader.IsDBNull(i) Then _cash_200_amt = Nothing Else _cash_200_amt = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("cash_100_qty", i) Then
			If reader.IsDBNull(i) Then _cash_100_qty = Nothing Else _cash_100_qty = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("cash_100_amt", i) Then
			If reader.IsDBNull(i) Then _cash_100_amt = Nothing Else _cash_100_amt = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("cash_50_qty", i) Then
			If reader.IsDBNull(i) Then _cash_50_qty = Nothing Else _cash_50_qty = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("cash_50_amt", i) Then
			If reader.IsDBNull(i) Then _cash_50_amt = Nothing Else _cash_50_amt = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("cash_20_qty", i) Then
			If reader.IsDBNull(i) Then _cash_20_qty = Nothing Else _cash_20_qty = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("cash_20_amt", i) Then
			If reader.IsDBNull(i) Then _cash_20_amt = Nothing Else _cash_20_amt = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("cash_10_qty", i) Then
			If reader.IsDBNull(i) Then _cash_10_qty = Nothing Else _cash_10_qty = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("cash_10_amt", i) Then
			If reader.IsDBNull(i) Then _cash_10_amt = Nothing Else _cash_10_amt = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("cash_5_qty", i) Then
			If reader.IsDBNull(i) Then _cash_5_qty = Nothing Else _cash_5_qty = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("cash_5_amt", i) Then
			If reader.IsDBNull(i) Then _cash_5_amt = Nothing Else _cash_5_amt = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("cash_2_qty", i) Then
			If reader.IsDBNull(i) Then _cash_2_qty = Nothing Else _cash_2_qty = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("cash_2_amt", i) Then
			If reader.IsDBNull(i) Then _cash_2_amt = Nothing Else _cash_2_amt = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("cash_1_qty", i) Then
			If reader.IsDBNull(i) Then _cash_1_qty = Nothing Else _cash_1_qty = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("cash_1_amt", i) Then
			If reader.IsDBNull(i) Then _cash_1_amt = Nothing Else _cash_1_amt = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("cash_c50_qty", i) Then
			If reader.IsDBNull(i) Then _cash_c50_qty = Nothing Else _cash_c50_qty = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("cash_c50_amt", i) Then
			If reader.IsDBNull(i) Then _cash_c50_amt = Nothing Else _cash_c50_amt = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("cash_c20_qty", i) Then
			If reader.IsDBNull(i) Then _cash_c20_qty = Nothing Else _cash_c20_qty = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("cash_c20_amt", i) Then
			If reader.IsDBNull(i) Then _cash_c20_amt = Nothing Else _cash_c20_amt = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("cash_c10_qty", i) Then
			If reader.IsDBNull(i) Then _cash_c10_qty = Nothing Else _cash_c10_qty = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("cash_c10_amt", i) Then
			If reader.IsDBNull(i) Then _cash_c10_amt = Nothing Else _cash_c10_amt = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("cash_total_counted", i) Then
			' cash_total_counted is read as stored, with the same upper cap, and not summed from
			' the cash_ amounts above.
			If reader.IsDBNull(i) Then _cash_total_counted = Nothing Else _cash_total_counted = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("float_start", i) Then
			' float_start and float_end are capped the same way. Their read order does not matter,
			' because no field here is derived from another.
			If reader.IsDBNull(i) Then _float_start = Nothing Else _float_start = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("float_end", i) Then
			If reader.IsDBNull(i) Then _float_end = Nothing Else _float_end = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("float_200_qty", i) Then
			If reader.IsDBNull(i) Then _float_200_qty = Nothing Else _float_200_qty = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("float_200_amt", i) Then
			If reader.IsDBNull(i) Then _float_200_amt = Nothing Else _float_200_amt = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("float_100_qty", i) Then
			If reader.IsDBNull(i) Then _float_100_qty = Nothing Else _float_100_qty = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("float_100_amt", i) Then
			If reader.IsDBNull(i) Then _float_100_amt = Nothing Else _float_100_amt = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("float_50_qty", i) Then
			If reader.IsDBNull(i) Then _float_50_qty = Nothing Else _float_50_qty = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("float_50_amt", i) Then
			If reader.IsDBNull(i) Then _float_50_amt = Nothing Else _float_50_amt = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("float_20_qty", i) Then
			If reader.IsDBNull(i) Then _float_20_qty = Nothing Else _float_20_qty = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("float_20_amt", i) Then
			If reader.IsDBNull(i) Then _float_20_amt = Nothing Else _float_20_amt = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("float_10_qty", i) Then
			If reader.IsDBNull(i) Then _float_10_qty = Nothing Else _float_10_qty = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("float_10_amt", i) Then
			If reader.IsDBNull(i) Then _float_10_amt = Nothing Else _float_10_amt = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("float_5_qty", i) Then
			If reader.IsDBNull(i) Then _float_5_qty = Nothing Else _float_5_qty = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("float_5_amt", i) Then
			If reader.IsDBNull(i) Then _float_5_amt = Nothing Else _float_5_amt = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("float_2_qty", i) Then
			If reader.IsDBNull(i) Then _float_2_qty = Nothing Else _float_2_qty = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("float_2_amt", i) Then
			If reader.IsDBNull(i) Then _float_2_amt = Nothing Else _float_2_amt = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("float_1_qty", i) Then
			If reader.IsDBNull(i) Then _float_1_qty = Nothing Else _float_1_qty = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("float_1_amt", i) Then
			If reader.IsDBNull(i) Then _float_1_amt = Nothing Else _float_1_amt = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("float_c50_qty", i) Then
			If reader.IsDBNull(i) Then _float_c50_qty = Nothing Else _float_c50_qty = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("float_c50_amt", i) Then
			If reader.IsDBNull(i) Then _float_c50_amt = Nothing Else _float_c50_amt = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("float_c20_qty", i) Then
			If reader.IsDBNull(i) Then _float_c20_qty = Nothing Else _float_c20_qty = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("float_c20_amt", i) Then
			If reader.IsDBNull(i) Then _float_c20_amt = Nothing Else _float_c20_amt = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("float_c10_qty", i) Then
			If reader.IsDBNull(i) Then _float_c10_qty = Nothing Else _float_c10_qty = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("float_c10_amt", i) Then
			If reader.IsDBNull(i) Then _float_c10_amt = Nothing Else _float_c10_amt = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
		If colidx.TryGetValue("float_total_counted", i) Then
			' Last column. Nothing here marks the record as loaded or unchanged, and no
			' notification has been raised for any field read.
			If reader.IsDBNull(i) Then _float_total_counted = Nothing Else _float_total_counted = CType(Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2)), Decimal)
		End If
	End Sub
End Class
End Namespace
