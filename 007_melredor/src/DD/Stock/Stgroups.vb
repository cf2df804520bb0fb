' Stgroups maps a row of the STGROUPS table, keyed by the integer groupno, to an object that
' tracks its own edits. Each column has a private field and a property setter. The setter trims or
' clamps the value, passes it through PropertyModify, and calls PropertyHasChanged only when the
' stored value really differs. Five nullable keys point to related rows: four to Glaccount and
' one, parentno, to another Stgroups. Each key has a cached navigation object that is filled by a
' loadX call, or by the getter itself when __AutoLoad is on, and that is dropped whenever the key
' changes. _FromSQLReader and _FromDictionary write straight into the private fields and skip
' every setter rule, while _ToDictionary reads the fields back out by column name.
Option Explicit On

Imports Newtonsoft.Json
Imports System.ComponentModel

Namespace DD.Stock
''' <summary>
''' The data contract includes only members marked DataMember, which are the column properties. The
''' navigation properties are marked IgnoreDataMember and JsonIgnore, so serialising an instance
''' never touches their getters, which could otherwise throw or start a load.
''' </summary>
<Global.System.Serializable(), System.Runtime.Serialization.DataContract> _
Public Class Stgroups
	Inherits DDbase

	''' <summary>
	''' This is the table name the entity reports through the overridden __table member. It goes
	''' together with __pkcolname and __primarykey below.
	''' </summary>
	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public Overrides ReadOnly Property __table As String
		Get
			Return "STGROUPS"
		End Get
	End Property
	''' <summary>
	''' The key is exposed as Object for generic callers. The setter goes through the groupno
	''' property rather than the field, so PropertyModify and change notification still apply.
	''' Because CType is used on an Object, a boxed Integer or a numeric string converts, and
	''' Nothing becomes 0.
	''' </summary>
	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public Overrides Property __primarykey As Object
		Get
			Return Me.groupno
		End Get
		Set (ByVal value As Object)
			Me.groupno = CType(value,Integer)
		End Set
	End Property
 
	''' <summary>
	''' This column name has to stay in step with the property __primarykey reads and writes.
	''' </summary>
	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public Overrides ReadOnly Property __pkcolname As String
		Get
			Return "groupno"
		End Get
	End Property

	''' <summary>
	''' Returns the key as text; a group that has not been assigned a key yet shows "0".
	''' </summary>
	Public ReadOnly Property groupno_NiceID As String
		Get
			Return groupno.ToString()
		End Get
	End Property

	Private _groupno As Integer
	<System.Runtime.Serialization.DataMember()> 
	Public Overridable Property groupno() As Integer
		Get
			Return _groupno
		End Get
		Set(ByVal value As Integer)
			' changed starts as False, so a value equal to the current one is neither stored nor
			' announced.
			Dim changed As Boolean = False
			' PropertyModify gets the incoming value first and can replace it. The comparison
			' below uses its result, not the caller's original value.
			value = CType(PropertyModify("groupno",value),Integer)
			If _groupno <> value Then changed = True
			If changed = True Then
				_groupno = value
				PropertyHasChanged("groupno")
			End If 
		End Set
	End Property

	''' <summary>
	''' Nothing means the group has no account in this slot. Through the setter a 0 is never stored,
	''' because it is turned into Nothing first.
	''' </summary>
	Private _accountno_cos As Nullable(Of Integer)
	<System.Runtime.Serialization.DataMember()> 
	Public Overridable Property accountno_cos() As Nullable(Of Integer)
		Get
			Return _accountno_cos
		End Get
		Set(ByVal value As Nullable(Of Integer))
			' Zero is treated as "no account". For example, assigning 0 stores Nothing, after
			' which Account_Cos returns Nothing without trying any load.
			If value Is Nothing OrElse value = 0 Then
				value = CType(Nothing,Nullable(Of Integer))
			End If 
			Dim changed As Boolean = False
			' PropertyModify runs after the zero check, so whatever it returns is not normalised
			' again.
			value = CType(PropertyModify("accountno_cos",value),Nullable(Of Integer))
			If value Is Nothing Then
				If _accountno_cos IsNot Nothing Then changed = True
			Else
				' Equals on a Nullable compares the wrapped values. Assigning 5 when 5 is already
				' stored leaves changed False, while 5 to 6 or Nothing to 5 sets it.
				If Not value.Equals(_accountno_cos) Then changed = True
			End If
			If changed = True Then
				' The existence lookup runs only when a context is attached, the new key is not
				' Nothing, the context is not in its loading phase and __checkForeignExists is on.
				' When it fails, the exception is thrown before any field changes, so the old key
				' and cached object survive.
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading _
				   And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.GL.Glaccount)(value) _
					 Then Throw New DatabaseNotFoundException(String.Format( _
							"GLACCOUNT #{0} Does Not Exist In Database [Stgroups]", _
							value))
				 
				' The cached account belongs to the old key, so it is cleared before the new key
				' is stored. The next Account_Cos access then fetches the matching row.
				_Account_Cos = nothing
				_accountno_cos = value
				PropertyHasChanged("accountno_cos")
			End If 
		End Set
	End Property

	<System.Runtime.Serialization.IgnoreDataMember()> _
	<JsonIgnoreAttribute>
	<System.ComponentModel.Browsable(True)> _
	Public Overridable ReadOnly Property Account_Cos() As melredor.GL.Glaccount
		Get
			' With no key there is nothing to load, so Nothing is returned even when __AutoLoad is
			' off.
			If _accountno_cos Is Nothing Then Return Nothing
			If _Account_Cos Is Nothing Then
				' With __AutoLoad on, the getter loads on demand. If no context is attached,
				' loadAccount_Cos exits quietly and this getter returns Nothing even though
				' accountno_cos holds a value.
				If __AutoLoad Then
					loadAccount_Cos()
				Else
					' Without auto-load, callers must call loadAccount_Cos (or setAccount_Cos)
					' before reading this property, or this exception is raised.
					Throw New System.Exception("Attempted to access Account_Cos before calling loadAccount_Cos [GLACCOUNT]")
				End If
			End If
			Return _Account_Cos
		End Get
	End Property
	''' <summary>
	''' This cache is filled only by loadAccount_Cos or setAccount_Cos. The key setter,
	''' unloadAccount_Cos and loadAccount_Cos with no key clear it.
	''' </summary>
	Private _Account_Cos As melredor.GL.Glaccount = Nothing
	''' <summary>
	''' A missing key gives Nothing rather than an empty string, so callers can tell "no account"
	''' from a blank value.
	''' </summary>
	Public ReadOnly Property accountno_cos_NiceID As String
		Get
			If accountno_cos Is Nothing Then Return Nothing
			Return accountno_cos.ToString()
		End Get
	End Property
	''' <summary>
	''' Reports only whether the object is cached, not whether it matches accountno_cos.
	''' setAccount_Cos can cache an object whose key equals the stored one.
	''' </summary>
	Public Function isloadedAccount_Cos() As Boolean
		If _Account_Cos Is Nothing Then Return False
		Return True
	End Function
	''' <summary>
	''' Only the cached object is dropped; accountno_cos is kept. The next Account_Cos read reloads
	''' it under __AutoLoad or throws otherwise.
	''' </summary>
	Public Sub unloadAccount_Cos()
		_Account_Cos = Nothing
	End Sub

	''' <summary>
	''' reload forces a fresh fetch even when an object is already cached, and cached picks the
	''' context's LoadCached over Load. With no key the cache is simply emptied.
	''' </summary>
	Public Sub loadAccount_Cos(Optional ByVal reload As Boolean = False, Optional ByVal cached as boolean=False)
		Dim __ddx as MelreDorContext = _ddx
		' A missing context is an error only when auto-load is off. Under auto-load the call
		' returns silently, which leaves the cache empty.
		If __ddx Is Nothing Then
			If __AutoLoad Then Exit Sub
			Throw New System.Exception("_ddx DataContext not set - loadAccount_Cos")
		End If
		If Not _accountno_cos Is Nothing Then
			' A fetch happens when nothing is cached, when reload is asked for, or when the cached
			' object's key differs from the stored one. The key comparison is late-bound between
			' an Object and a Nullable(Of Integer).
			If _Account_Cos Is Nothing OrElse reload OrElse _Account_Cos Is Nothing OrElse _Account_Cos.__primarykey <> _accountno_cos Then
				' LoadCached and Load take the same nullable key. Only this flag decides which one
				' the context uses.
				if cached then
					_Account_Cos = __ddx.LoadCached(Of melredor.GL.Glaccount)(_accountno_cos)
				Else
					_Account_Cos = __ddx.Load(Of melredor.GL.Glaccount)(_accountno_cos)
				End If
			End If
		Else
			' Keeps the invariant that no account object is cached while accountno_cos is Nothing.
			_Account_Cos = Nothing
		End If
	End Sub
	
	''' <summary>
	''' Assigns by object instead of by number. The key is taken from ob.__primarykey and written
	''' straight into the field, so this path skips PropertyModify and the existence check that the
	''' accountno_cos setter performs.
	''' </summary>
	Public Sub setAccount_Cos(ByVal ob As melredor.GL.Glaccount)
		Dim changed As Boolean	
		' This first value of changed only matters when ob is Nothing, because the non-Nothing
		' branch below always overwrites it. Account_Cos is read only once something is cached, so
		' this read never starts a load.
		If isloadedAccount_Cos Then
			If Not (Account_Cos Is ob) Then
				changed = True
			Else
				changed = False
			End If
		Else
			' Nothing was cached, so it counts as a change. Passing Nothing while the key is
			' already Nothing therefore still calls PropertyHasChanged.
			changed = True
		End If
		' The object is cached before the key is compared, so Account_Cos returns ob afterwards in
		' every branch.
		_Account_Cos = ob
		If ob Is Nothing Then
			_accountno_cos = Nothing
		Else 
			' When the key already matches, no notification is raised. Replacing one cached object
			' with a different instance of account 12 while accountno_cos is 12 reports no change.
			If Not _accountno_cos Is Nothing AndAlso _accountno_cos = ob.__primarykey Then
				changed = False
			Else
				' Convert.ToInt32 turns the boxed key from __primarykey into the integer stored
				' here.
				_accountno_cos = Convert.ToInt32(ob.__primarykey)
				changed = True
			End If
		End If
		' Notification uses the column name accountno_cos, not Account_Cos, so listeners see this
		' assignment as a key edit.
		If changed = True Then PropertyHasChanged("accountno_cos")
	End Sub 

	''' <summary>
	''' The sales-account key follows the same rules as accountno_cos. 0 becomes Nothing, and a real
	''' change clears _Account_Sales before the new key is stored.
	''' </summary>
	Private _accountno_sales As Nullable(Of Integer)
	<System.Runtime.Serialization.DataMember()> 
	Public Overridable Property accountno_sales() As Nullable(Of Integer)
		Get
			Return _accountno_sales
		End Get
		Set(ByVal value As Nullable(Of Integer))
			' Without this step, a 0 coming from a blank input would be treated as a real account
			' and sent to the existence check.
			If value Is Nothing OrElse value = 0 Then
				value = CType(Nothing,Nullable(Of Integer))
			End If 
			Dim changed As Boolean = False
			value = CType(PropertyModify("accountno_sales",value),Nullable(Of Integer))
			If value Is Nothing Then
				If _accountno_sales IsNot Nothing Then changed = True
			Else
				' For example, changing accountno_sales from 7 to 9 sets changed. Then the
				' Glaccount 9 lookup can throw, and the cached account 7 is dropped.
				If Not value.Equals(_accountno_sales) Then changed = True
			End If
			If changed = True Then
				' Existence is checked against Glaccount, the same table as the other three
				' account keys, and the message names Stgroups as the source.
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading _
				   And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.GL.Glaccount)(value) _
					 Then Throw New DatabaseNotFoundException(String.Format( _
							"GLACCOUNT #{0} Does Not Exist In Database [Stgroups]", _
							value))
				 
				' The cache is cleared before the key is written, so a stale account object cannot
				' sit beside a new number.
				_Account_Sales = nothing
				_accountno_sales = value
				PropertyHasChanged("accountno_sales")
			End If 
		End Set
	End Property

	<System.Runtime.Serialization.IgnoreDataMember()> _
	<System.ComponentModel.Browsable(True)> _
	<JsonIgnoreAttribute>
	Public Overridable ReadOnly Property Account_Sales() As melredor.GL.Glaccount
		Get
			' Reading Account_Sales with no sales key returns Nothing without needing a context or
			' a load.
			If _accountno_sales Is Nothing Then Return Nothing
			If _Account_Sales Is Nothing Then
				' Under auto-load, the first read fetches through loadAccount_Sales with default
				' arguments: a plain Load, no forced reload.
				If __AutoLoad Then
					loadAccount_Sales()
				Else
					Throw New System.Exception("Attempted to access Account_Sales before calling loadAccount_Sales [GLACCOUNT]")
				End If
			End If
			Return _Account_Sales
		End Get
	End Property
	''' <summary>
	''' This holds the Glaccount for accountno_sales once loaded. It has its own lifecycle, separate
	''' from the other three account caches.
	''' </summary>
	Private _Account_Sales As melredor.GL.Glaccount = Nothing
	''' <summary>
	''' Formats the nullable key. The Nothing check comes first, so ToString is never called on an
	''' empty Nullable.
	''' </summary>
	Public ReadOnly Property accountno_sales_NiceID As String
		Get
			If accountno_sales Is Nothing Then Return Nothing
			Return accountno_sales.ToString()
		End Get
	End Property
	''' <summary>
	''' True only while an object is cached. It says nothing about whether that object is still
	''' current in the database.
	''' </summary>
	Public Function isloadedAccount_Sales() As Boolean
		If _Account_Sales Is Nothing Then Return False
		Return True
	End Function
	''' <summary>
	''' Forces the next Account_Sales read to go back to the context.
	''' </summary>
	Public Sub unloadAccount_Sales()
		_Account_Sales = Nothing
	End Sub

	''' <summary>
	''' For example, with accountno_sales 9 and a cached account whose key is 7, the key comparison
	''' fails and account 9 is fetched even without reload.
	''' </summary>
	Public Sub loadAccount_Sales(Optional ByVal reload As Boolean = False, Optional ByVal cached as boolean=False)
		Dim __ddx as MelreDorContext = _ddx
		' When no context is attached and auto-load is on, the call returns silently and the cache
		' stays as it was.
		If __ddx Is Nothing Then
			If __AutoLoad Then Exit Sub
			Throw New System.Exception("_ddx DataContext not set - loadAccount_Sales")
		End If
		If Not _accountno_sales Is Nothing Then
			' reload = True skips the staleness test and always fetches, using the cached flag to
			' choose the source.
			If _Account_Sales Is Nothing OrElse reload OrElse _Account_Sales Is Nothing OrElse _Account_Sales.__primarykey <> _accountno_sales Then
				if cached then
					_Account_Sales = __ddx.LoadCached(Of melredor.GL.Glaccount)(_accountno_sales)
				Else
					_Account_Sales = __ddx.Load(Of melredor.GL.Glaccount)(_accountno_sales)
				End If
			End If
		Else
			' With no sales key, any previously cached account is discarded.
			_Account_Sales = Nothing
		End If
	End Sub
	
	''' <summary>
	''' Passing Nothing clears both the cached object and accountno_sales, and it reports a change
	''' whenever nothing was cached, even if the key was already Nothing.
	''' </summary>
	Public Sub setAccount_Sales(ByVal ob As melredor.GL.Glaccount)
		Dim changed As Boolean	
		If isloadedAccount_Sales Then
			If Not (Account_Sales Is ob) Then
				changed = True
			Else
				changed = False
			End If
		Else
			changed = True
		End If
		_Account_Sales = ob
		If ob Is Nothing Then
			_accountno_sales = Nothing
		Else 
			' When the object's key equals the stored key, changed is forced to False no matter
			' what the identity test above found.
			If Not _accountno_sales Is Nothing AndAlso _accountno_sales = ob.__primarykey Then
				changed = False
			Else
				' The new key is written without the zero check, so an object whose key is 0
				' stores 0 here rather than Nothing.
				_accountno_sales = Convert.ToInt32(ob.__primarykey)
				changed = True
			End If
		End If
		If changed = True Then PropertyHasChanged("accountno_sales")
	End Sub 

	''' <summary>
	''' The stock-account key, with the same zero-to-Nothing rule, change test and existence check
	''' against Glaccount.
	''' </summary>
	Private _accountno_stock As Nullable(Of Integer)
	<System.Runtime.Serialization.DataMember()> 
	Public Overridable Property accountno_stock() As Nullable(Of Integer)
		Get
			Return _accountno_stock
		End Get
		Set(ByVal value As Nullable(Of Integer))
			' A value of Nothing or 0 both end up as Nothing before PropertyModify sees it.
			If value Is Nothing OrElse value = 0 Then
				value = CType(Nothing,Nullable(Of Integer))
			End If 
			Dim changed As Boolean = False
			value = CType(PropertyModify("accountno_stock",value),Nullable(Of Integer))
			If value Is Nothing Then
				If _accountno_stock IsNot Nothing Then changed = True
			Else
				' Changing the key from Nothing to a number always counts as a change, because
				' Equals on a value against an empty Nullable is False.
				If Not value.Equals(_accountno_stock) Then changed = True
			End If
			If changed = True Then
				' The check is skipped while the context is loading, so keys read during a load
				' are stored even if the account row is gone.
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading _
				   And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.GL.Glaccount)(value) _
					 Then Throw New DatabaseNotFoundException(String.Format( _
							"GLACCOUNT #{0} Does Not Exist In Database [Stgroups]", _
							value))
				 
				' Cleared before the new key is written. A later Account_Stock read must then load
				' again or throw.
				_Account_Stock = nothing
				_accountno_stock = value
				PropertyHasChanged("accountno_stock")
			End If 
		End Set
	End Property

	<System.Runtime.Serialization.IgnoreDataMember()> _
	<System.ComponentModel.Browsable(True)> _
	<JsonIgnoreAttribute>
	Public Overridable ReadOnly Property Account_Stock() As melredor.GL.Glaccount
		Get
			' Nothing is returned for a group without a stock account, before the auto-load choice
			' is made.
			If _accountno_stock Is Nothing Then Return Nothing
			If _Account_Stock Is Nothing Then
				If __AutoLoad Then
					loadAccount_Stock()
				Else
					' Reached when auto-load is off and nothing has been cached by
					' loadAccount_Stock or setAccount_Stock.
					Throw New System.Exception("Attempted to access Account_Stock before calling loadAccount_Stock [GLACCOUNT]")
				End If
			End If
			Return _Account_Stock
		End Get
	End Property
	''' <summary>
	''' This is the cached Glaccount for accountno_stock. It is cleared by the key setter and by
	''' unloadAccount_Stock.
	''' </summary>
	Private _Account_Stock As melredor.GL.Glaccount = Nothing
	Public ReadOnly Property accountno_stock_NiceID As String
		Get
			If accountno_stock Is Nothing Then Return Nothing
			Return accountno_stock.ToString()
		End Get
	End Property
	''' <summary>
	''' Checks only the cache, so it is False right after a key change even when the new account
	''' exists.
	''' </summary>
	Public Function isloadedAccount_Stock() As Boolean
		If _Account_Stock Is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadAccount_Stock()
		_Account_Stock = Nothing
	End Sub

	''' <summary>
	''' Here, cached = True goes through LoadCached; the default goes through Load. reload = True
	''' fetches even when the cached key already matches.
	''' </summary>
	Public Sub loadAccount_Stock(Optional ByVal reload As Boolean = False, Optional ByVal cached as boolean=False)
		Dim __ddx as MelreDorContext = _ddx
		If __ddx Is Nothing Then
			If __AutoLoad Then Exit Sub
			Throw New System.Exception("_ddx DataContext not set - loadAccount_Stock")
		End If
		If Not _accountno_stock Is Nothing Then
			' No fetch happens when the cached object's key already equals accountno_stock and
			' reload is False.
			If _Account_Stock Is Nothing OrElse reload OrElse _Account_Stock Is Nothing OrElse _Account_Stock.__primarykey <> _accountno_stock Then
				if cached then
					_Account_Stock = __ddx.LoadCached(Of melredor.GL.Glaccount)(_accountno_stock)
				Else
					_Account_Stock = __ddx.Load(Of melredor.GL.Glaccount)(_accountno_stock)
				End If
			End If
		Else
			' A missing key empties the cache, so Account_Stock and isloadedAccount_Stock agree
			' afterwards.
			_Account_Stock = Nothing
		End If
	End Sub
	
	''' <summary>
	''' Sets the stock account by object. The key is copied from ob.__primarykey, so the object must
	''' already carry its key.
	''' </summary>
	Public Sub setAccount_Stock(ByVal ob As melredor.GL.Glaccount)
		Dim changed As Boolean	
		If isloadedAccount_Stock Then
			If Not (Account_Stock Is ob) Then
				changed = True
			Else
				changed = False
			End If
		Else
			changed = True
		End If
		_Account_Stock = ob
		If ob Is Nothing Then
			_accountno_stock = Nothing
		Else 
			' For example, with accountno_stock 4 and an object whose key is 4, the cache is
			' replaced but no change is announced.
			If Not _accountno_stock Is Nothing AndAlso _accountno_stock = ob.__primarykey Then
				changed = False
			Else
				_accountno_stock = Convert.ToInt32(ob.__primarykey)
				changed = True
			End If
		End If
		' PropertyHasChanged gets the key's column name, matching the name the accountno_stock
		' setter uses.
		If changed = True Then PropertyHasChanged("accountno_stock")
	End Sub 

	''' <summary>
	''' The stock-adjustment account key behaves the same way: Nothing for "none", 0 treated as
	''' Nothing, existence checked against Glaccount.
	''' </summary>
	Private _accountno_stockadj As Nullable(Of Integer)
	<System.Runtime.Serialization.DataMember()> 
	Public Overridable Property accountno_stockadj() As Nullable(Of Integer)
		Get
			Return _accountno_stockadj
		End Get
		Set(ByVal value As Nullable(Of Integer))
			' This runs before PropertyModify, so that step never sees a 0 from here.
			If value Is Nothing OrElse value = 0 Then
				value = CType(Nothing,Nullable(Of Integer))
			End If 
			Dim changed As Boolean = False
			value = CType(PropertyModify("accountno_stockadj",value),Nullable(Of Integer))
			If value Is Nothing Then
				If _accountno_stockadj IsNot Nothing Then changed = True
			Else
				' The change test compares the unwrapped values. Reassigning the same key is a
				' no-op and keeps the cached account.
				If Not value.Equals(_accountno_stockadj) Then changed = True
			End If
			If changed = True Then
				' The condition uses a non-short-circuit And between the loading flag and
				' __checkForeignExists. Both are Booleans, so the result is the same as AndAlso.
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading _
				   And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.GL.Glaccount)(value) _
					 Then Throw New DatabaseNotFoundException(String.Format( _
							"GLACCOUNT #{0} Does Not Exist In Database [Stgroups]", _
							value))
				 
				' The cached adjustment account is dropped so that it never outlives the key it
				' was loaded for.
				_Account_Stockadj = nothing
				_accountno_stockadj = value
				PropertyHasChanged("accountno_stockadj")
			End If 
		End Set
	End Property

	<System.Runtime.Serialization.IgnoreDataMember()> _
	<System.ComponentModel.Browsable(True)> _
	<JsonIgnoreAttribute>
	Public Overridable ReadOnly Property Account_Stockadj() As melredor.GL.Glaccount
		Get
			' A group without this account yields Nothing right away.
			If _accountno_stockadj Is Nothing Then Return Nothing
			If _Account_Stockadj Is Nothing Then
				' When auto-load is on but no context is attached, the load returns quietly and
				' this getter returns Nothing.
				If __AutoLoad Then
					loadAccount_Stockadj()
				Else
					Throw New System.Exception("Attempted to access Account_Stockadj before calling loadAccount_Stockadj [GLACCOUNT]")
				End If
			End If
			Return _Account_Stockadj
		End Get
	End Property
	''' <summary>
	''' This is the cache behind Account_Stockadj, used only by the members in this block.
	''' </summary>
	Private _Account_Stockadj As melredor.GL.Glaccount = Nothing
	Public ReadOnly Property accountno_stockadj_NiceID As String
		Get
			If accountno_stockadj Is Nothing Then Return Nothing
			Return accountno_stockadj.ToString()
		End Get
	End Property
	''' <summary>
	''' False after construction, after unloadAccount_Stockadj, after a key change, or after
	''' loadAccount_Stockadj finds no key.
	''' </summary>
	Public Function isloadedAccount_Stockadj() As Boolean
		If _Account_Stockadj Is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadAccount_Stockadj()
		_Account_Stockadj = Nothing
	End Sub

	''' <summary>
	''' Loads the adjustment account for accountno_stockadj. With no context, it throws unless
	''' auto-load is on.
	''' </summary>
	Public Sub loadAccount_Stockadj(Optional ByVal reload As Boolean = False, Optional ByVal cached as boolean=False)
		Dim __ddx as MelreDorContext = _ddx
		If __ddx Is Nothing Then
			If __AutoLoad Then Exit Sub
			Throw New System.Exception("_ddx DataContext not set - loadAccount_Stockadj")
		End If
		If Not _accountno_stockadj Is Nothing Then
			' The key comparison compares an Object from __primarykey with a Nullable(Of Integer)
			' at run time.
			If _Account_Stockadj Is Nothing OrElse reload OrElse _Account_Stockadj Is Nothing OrElse _Account_Stockadj.__primarykey <> _accountno_stockadj Then
				if cached then
					_Account_Stockadj = __ddx.LoadCached(Of melredor.GL.Glaccount)(_accountno_stockadj)
				Else
					_Account_Stockadj = __ddx.Load(Of melredor.GL.Glaccount)(_accountno_stockadj)
				End If
			End If
		Else
			_Account_Stockadj = Nothing
		End If
	End Sub
	
	''' <summary>
	''' Unlike the key setter, this path performs no existence check and no PropertyModify call.
	''' </summary>
	Public Sub setAccount_Stockadj(ByVal ob As melredor.GL.Glaccount)
		Dim changed As Boolean	
		If isloadedAccount_Stockadj Then
			If Not (Account_Stockadj Is ob) Then
				changed = True
			Else
				changed = False
			End If
		Else
			changed = True
		End If
		_Account_Stockadj = ob
		If ob Is Nothing Then
			_accountno_stockadj = Nothing
		Else 
			' An equal key cancels the change flag even when a different instance replaced the
			' cached one.
			If Not _accountno_stockadj Is Nothing AndAlso _accountno_stockadj = ob.__primarykey Then
				changed = False
			Else
				_accountno_stockadj = Convert.ToInt32(ob.__primarykey)
				changed = True
			End If
		End If
		' Only a key change or a clear with nothing cached raises the event for
		' accountno_stockadj.
		If changed = True Then PropertyHasChanged("accountno_stockadj")
	End Sub 

	Private _automaxdiscount As Boolean
	<System.Runtime.Serialization.DataMember()> 
	Public Overridable Property automaxdiscount() As Boolean
		Get
			Return _automaxdiscount
		End Get
		Set(ByVal value As Boolean)
			Dim changed As Boolean = False
			value = CType(PropertyModify("automaxdiscount",value),Boolean)
			' Booleans are compared directly. Setting the current value again leaves everything
			' untouched.
			If _automaxdiscount <> value Then changed = True
			If changed = True Then
				_automaxdiscount = value
				PropertyHasChanged("automaxdiscount")
			End If 
		End Set
	End Property

	Private _description As String
	<System.Runtime.Serialization.DataMember()> 
	Public Overridable Property description() As String
		Get
			Return _description
		End Get
		Set(ByVal value As String)
			Dim changed As Boolean = False
			' Strings longer than 100 characters are cut to their first 100. The cut also forces
			' changed to True before the comparison runs.
			If value IsNot Nothing Then
				If value.Length > 100 Then
					value = value.Substring(0,100)
					' For example, a 120-character value whose first 100 characters equal the
					' stored text still stores it again and raises PropertyHasChanged.
					changed = True
				End If
			End If
			' PropertyModify sees the trimmed text, and its result is not trimmed again.
			value = CType(PropertyModify("description",value),String)
			If value Is Nothing Then
				If _description IsNot Nothing Then changed = True
			Else
				' String.Equals compares by ordinal, so text differing only in letter case counts
				' as a change.
				If Not value.Equals(_description) Then changed = True
			End If
			If changed = True Then
				_description = value
				PropertyHasChanged("description")
			End If 
		End Set
	End Property

	Private _maksimum_markup As Decimal
	<System.Runtime.Serialization.DataMember()> 
	Public Overridable Property maksimum_markup() As Decimal
		Get
			Return _maksimum_markup
		End Get
		Set(ByVal value As Decimal)
			Dim changed As Boolean = False
			' Out-of-range values are replaced by the bounds Main returns for (10,4), but only
			' outside a context load. A value read during a load is kept as it is.
			If value > Main.MaxValuePrecisionScale(10,4) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(10,4)
			End If   
			' The lower bound is applied the same way as the upper one, after it. A value cannot
			' be over the upper bound and under the lower bound at once.
			If value < Main.MinValuePrecisionScale(10,4) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(10,4)
			End If   
			' Clamping happens before PropertyModify, so a bound substituted here is what that
			' step receives.
			value = CType(PropertyModify("maksimum_markup",value),Decimal)
			If _maksimum_markup <> value Then changed = True
			If changed = True Then
				_maksimum_markup = value
				PropertyHasChanged("maksimum_markup")
			End If 
		End Set
	End Property

	Private _maximum_line_discount As Decimal
	<System.Runtime.Serialization.DataMember()> 
	Public Overridable Property maximum_line_discount() As Decimal
		Get
			Return _maximum_line_discount
		End Get
		Set(ByVal value As Decimal)
			Dim changed As Boolean = False
			' This uses the same (10,4) bounds and loading exception as maksimum_markup.
			If value > Main.MaxValuePrecisionScale(10,4) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(10,4)
			End If   
			If value < Main.MinValuePrecisionScale(10,4) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(10,4)
			End If   
			value = CType(PropertyModify("maximum_line_discount",value),Decimal)
			' Decimal comparison ignores trailing zeros, so 1.50 replacing 1.5 is not a change.
			If _maximum_line_discount <> value Then changed = True
			If changed = True Then
				_maximum_line_discount = value
				PropertyHasChanged("maximum_line_discount")
			End If 
		End Set
	End Property

	Private _minimum_markup As Decimal
	<System.Runtime.Serialization.DataMember()> 
	Public Overridable Property minimum_markup() As Decimal
		Get
			Return _minimum_markup
		End Get
		Set(ByVal value As Decimal)
			Dim changed As Boolean = False
			' The (10,4) bounds apply here too. With no context attached, they are always applied.
			If value > Main.MaxValuePrecisionScale(10,4) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(10,4)
			End If   
			If value < Main.MinValuePrecisionScale(10,4) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(10,4)
			End If   
			value = CType(PropertyModify("minimum_markup",value),Decimal)
			' The stored value changes only when the clamped and modified value differs from the
			' current one.
			If _minimum_markup <> value Then changed = True
			If changed = True Then
				_minimum_markup = value
				PropertyHasChanged("minimum_markup")
			End If 
		End Set
	End Property

	Private _nota As String
	<System.Runtime.Serialization.DataMember()> 
	Public Overridable Property nota() As String
		Get
			Return _nota
		End Get
		Set(ByVal value As String)
			Dim changed As Boolean = False
			If value IsNot Nothing Then
				' nota keeps at most 255 characters. Longer text is cut and always reported as
				' changed.
				If value.Length > 255 Then
					value = value.Substring(0,255)
					changed = True
				End If
			End If
			value = CType(PropertyModify("nota",value),String)
			If value Is Nothing Then
				' Setting Nothing over a stored string is a change; setting Nothing over Nothing
				' is not.
				If _nota IsNot Nothing Then changed = True
			Else
				If Not value.Equals(_nota) Then changed = True
			End If
			If changed = True Then
				_nota = value
				PropertyHasChanged("nota")
			End If 
		End Set
	End Property

	''' <summary>
	''' Key of the parent group in the same table. Nothing marks a top-level group, and 0 is stored
	''' as Nothing.
	''' </summary>
	Private _parentno As Nullable(Of Integer)
	<System.Runtime.Serialization.DataMember()> 
	Public Overridable Property parentno() As Nullable(Of Integer)
		Get
			Return _parentno
		End Get
		Set(ByVal value As Nullable(Of Integer))
			' A parentno of 0 is turned into Nothing, so "no parent" is kept only one way.
			If value Is Nothing OrElse value = 0 Then
				value = CType(Nothing,Nullable(Of Integer))
			End If 
			Dim changed As Boolean = False
			value = CType(PropertyModify("parentno",value),Nullable(Of Integer))
			If value Is Nothing Then
				If _parentno IsNot Nothing Then changed = True
			Else
				' For example, parentno 3 to 8 sets changed, triggers the Stgroups 8 lookup when
				' enabled, and clears the cached Parent.
				If Not value.Equals(_parentno) Then changed = True
			End If
			If changed = True Then
				' Existence is checked in the Stgroups table itself, not in Glaccount, and the
				' message names STGROUPS.
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading _
				   And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Stock.Stgroups)(value) _
					 Then Throw New DatabaseNotFoundException(String.Format( _
							"STGROUPS #{0} Does Not Exist In Database [Stgroups]", _
							value))
				 
				' Dropping the cached parent keeps Parent from returning a group that no longer
				' matches parentno.
				_Parent = nothing
				_parentno = value
				PropertyHasChanged("parentno")
			End If 
		End Set
	End Property

	<JsonIgnoreAttribute>
	<System.Runtime.Serialization.IgnoreDataMember()> _
	<System.ComponentModel.Browsable(True)> _
	Public Overridable ReadOnly Property Parent() As melredor.Stock.Stgroups
		Get
			' A top-level group returns Nothing with no context or load needed.
			If _parentno Is Nothing Then Return Nothing
			If _Parent Is Nothing Then
				If __AutoLoad Then
					loadParent()
				Else
					' Walking up parents without auto-load needs a loadParent call on each level,
					' because a loaded Parent does not load its own parent.
					Throw New System.Exception("Attempted to access Parent before calling loadParent [STGROUPS]")
				End If
			End If
			Return _Parent
		End Get
	End Property
	''' <summary>
	''' Holds the parent group instance once loaded or assigned through setParent.
	''' </summary>
	Private _Parent As melredor.Stock.Stgroups = Nothing
	''' <summary>
	''' Nothing for a top-level group; otherwise the parent key as text.
	''' </summary>
	Public ReadOnly Property parentno_NiceID As String
		Get
			If parentno Is Nothing Then Return Nothing
			Return parentno.ToString()
		End Get
	End Property
	''' <summary>
	''' True only while a parent object is cached, not whenever parentno is set.
	''' </summary>
	Public Function isloadedParent() As Boolean
		If _Parent Is Nothing Then Return False
		Return True
	End Function
	''' <summary>
	''' Keeps parentno and drops only the cached parent object.
	''' </summary>
	Public Sub unloadParent()
		_Parent = Nothing
	End Sub

	''' <summary>
	''' Fetches the parent through the context. cached picks LoadCached, and reload forces a fetch
	''' even when the cached key matches.
	''' </summary>
	Public Sub loadParent(Optional ByVal reload As Boolean = False, Optional ByVal cached as boolean=False)
		Dim __ddx as MelreDorContext = _ddx
		' Without a context, the call returns quietly under auto-load and throws otherwise.
		If __ddx Is Nothing Then
			If __AutoLoad Then Exit Sub
			Throw New System.Exception("_ddx DataContext not set - loadParent")
		End If
		If Not _parentno Is Nothing Then
			' A cached parent whose key differs from parentno counts as stale and is fetched
			' again.
			If _Parent Is Nothing OrElse reload OrElse _Parent Is Nothing OrElse _Parent.__primarykey <> _parentno Then
				if cached then
					_Parent = __ddx.LoadCached(Of melredor.Stock.Stgroups)(_parentno)
				Else
					_Parent = __ddx.Load(Of melredor.Stock.Stgroups)(_parentno)
				End If
			End If
		Else
			' No parentno means no parent object stays cached.
			_Parent = Nothing
		End If
	End Sub
	
	''' <summary>
	''' Makes ob the parent and copies its key into parentno directly, without the Stgroups
	''' existence check or PropertyModify.
	''' </summary>
	Public Sub setParent(ByVal ob As melredor.Stock.Stgroups)
		Dim changed As Boolean	
		' With a parent cached, identity decides the first answer; with none cached, the
		' assignment counts as a change. Both are overridden below when ob is not Nothing.
		If isloadedParent Then
			If Not (Parent Is ob) Then
				changed = True
			Else
				changed = False
			End If
		Else
			changed = True
		End If
		' The object is cached before the key logic, so Parent returns ob even when no change is
		' announced.
		_Parent = ob
		If ob Is Nothing Then
			_parentno = Nothing
		Else 
			' For example, with parentno 8 and an object whose key is 8, the key stays 8 and
			' changed becomes False.
			If Not _parentno Is Nothing AndAlso _parentno = ob.__primarykey Then
				changed = False
			Else
				' Convert.ToInt32 converts the boxed key. An object whose key is 0 stores 0, not
				' Nothing.
				_parentno = Convert.ToInt32(ob.__primarykey)
				changed = True
			End If
		End If
		' The event names parentno, the column the cached object mirrors.
		If changed = True Then PropertyHasChanged("parentno")
	End Sub 

	Private _rmonths As Decimal
	<System.Runtime.Serialization.DataMember()> 
	Public Overridable Property rmonths() As Decimal
		Get
			Return _rmonths
		End Get
		Set(ByVal value As Decimal)
			Dim changed As Boolean = False
			' rmonths uses the bounds Main gives for (8,2). Outside a context load, a larger value
			' is replaced by the upper bound.
			If value > Main.MaxValuePrecisionScale(8,2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(8,2)
			End If   
			If value < Main.MinValuePrecisionScale(8,2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(8,2)
			End If   
			value = CType(PropertyModify("rmonths",value),Decimal)
			' The clamped and modified value is compared against the stored one before anything is
			' written.
			If _rmonths <> value Then changed = True
			If changed = True Then
				_rmonths = value
				PropertyHasChanged("rmonths")
			End If 
		End Set
	End Property

	Private _safety As Decimal
	<System.Runtime.Serialization.DataMember()> 
	Public Overridable Property safety() As Decimal
		Get
			Return _safety
		End Get
		Set(ByVal value As Decimal)
			Dim changed As Boolean = False
			' safety uses the bounds Main gives for (5,2), applied only when no context is
			' loading.
			If value > Main.MaxValuePrecisionScale(5,2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(5,2)
			End If   
			If value < Main.MinValuePrecisionScale(5,2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(5,2)
			End If   
			value = CType(PropertyModify("safety",value),Decimal)
			' An assignment clamped to the value already stored produces no change event.
			If _safety <> value Then changed = True
			If changed = True Then
				_safety = value
				PropertyHasChanged("safety")
			End If 
		End Set
	End Property

	Private _supplier_overhead_perc_default As Decimal
	<System.Runtime.Serialization.DataMember()> 
	Public Overridable Property supplier_overhead_perc_default() As Decimal
		Get
			Return _supplier_overhead_perc_default
		End Get
		Set(ByVal value As Decimal)
			Dim changed As Boolean = False
			' supplier_overhead_perc_default uses the bounds Main gives for (12,4), under the same
			' loading exception as the other decimals.
			If value > Main.MaxValuePrecisionScale(12,4) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12,4)
			End If   
			If value < Main.MinValuePrecisionScale(12,4) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12,4)
			End If   
			value = CType(PropertyModify("supplier_overhead_perc_default",value),Decimal)
			' The change is recorded only when the final value differs from the stored one.
			If _supplier_overhead_perc_default <> value Then changed = True
			If changed = True Then
				_supplier_overhead_perc_default = value
				PropertyHasChanged("supplier_overhead_perc_default")
			End If 
		End Set
	End Property

	Private _display_text As String
	<System.Runtime.Serialization.DataMember()> 
	Public Overridable Property display_text() As String
		Get
			Return _display_text
		End Get
		Set(ByVal value As String)
			Dim changed As Boolean = False
			' display_text keeps at most 255 characters, and a cut always forces a change event.
			If value IsNot Nothing Then
				If value.Length > 255 Then
					value = value.Substring(0,255)
					changed = True
				End If
			End If
			value = CType(PropertyModify("display_text",value),String)
			If value Is Nothing Then
				If _display_text IsNot Nothing Then changed = True
			Else
				' Comparison is ordinal and case-sensitive.
				If Not value.Equals(_display_text) Then changed = True
			End If
			If changed = True Then
				_display_text = value
				PropertyHasChanged("display_text")
			End If 
		End Set
	End Property

	Private _root_display_text As String
	<System.Runtime.Serialization.DataMember()> 
	Public Overridable Property root_display_text() As String
		Get
			Return _root_display_text
		End Get
		Set(ByVal value As String)
			Dim changed As Boolean = False
			' root_display_text has the same 255-character cut as display_text.
			If value IsNot Nothing Then
				If value.Length > 255 Then
					value = value.Substring(0,255)
					changed = True
				End If
			End If
			value = CType(PropertyModify("root_display_text",value),String)
			If value Is Nothing Then
				If _root_display_text IsNot Nothing Then changed = True
			Else
				' An equal string after the optional cut leaves changed as the cut set it.
				If Not value.Equals(_root_display_text) Then changed = True
			End If
			If changed = True Then
				_root_display_text = value
				PropertyHasChanged("root_display_text")
			End If 
		End Set
	End Property

	Private _web_name As String
	<System.Runtime.Serialization.DataMember()> 
	Public Overridable Property web_name() As String
		Get
			Return _web_name
		End Get
		Set(ByVal value As String)
			Dim changed As Boolean = False
			' web_name keeps at most 255 characters.
			If value IsNot Nothing Then
				If value.Length > 255 Then
					value = value.Substring(0,255)
					changed = True
				End If
			End If
			value = CType(PropertyModify("web_name",value),String)
			If value Is Nothing Then
				If _web_name IsNot Nothing Then changed = True
			Else
				' Nothing and a string are never equal, so either direction between them is a
				' change.
				If Not value.Equals(_web_name) Then changed = True
			End If
			If changed = True Then
				_web_name = value
				PropertyHasChanged("web_name")
			End If 
		End Set
	End Property

	Private _web_description As String
	<System.Runtime.Serialization.DataMember()> 
	Public Overridable Property web_description() As String
		Get
			Return _web_description
		End Get
		Set(ByVal value As String)
			Dim changed As Boolean = False
			' web_description has no length cut. The value goes to PropertyModify at whatever
			' length it arrives.
			value = CType(PropertyModify("web_description",value),String)
			If value Is Nothing Then
				If _web_description IsNot Nothing Then changed = True
			Else
				' Text is compared ordinally with the stored value; an identical string is
				' ignored.
				If Not value.Equals(_web_description) Then changed = True
			End If
			If changed = True Then
				_web_description = value
				PropertyHasChanged("web_description")
			End If 
		End Set
	End Property

	Private _web_meta_title As String
	<System.Runtime.Serialization.DataMember()> 
	Public Overridable Property web_meta_title() As String
		Get
			Return _web_meta_title
		End Get
		Set(ByVal value As String)
			Dim changed As Boolean = False
			' web_meta_title is cut to 255 characters before PropertyModify.
			If value IsNot Nothing Then
				If value.Length > 255 Then
					value = value.Substring(0,255)
					changed = True
				End If
			End If
			value = CType(PropertyModify("web_meta_title",value),String)
			If value Is Nothing Then
				If _web_meta_title IsNot Nothing Then changed = True
			Else
				If Not value.Equals(_web_meta_title) Then changed = True
			End If
			If changed = True Then
				_web_meta_title = value
				PropertyHasChanged("web_meta_title")
			End If 
		End Set
	End Property

	Private _web_meta_description As String
	<System.Runtime.Serialization.DataMember()> 
	Public Overridable Property web_meta_description() As String
		Get
			Return _web_meta_description
		End Get
		Set(ByVal value As String)
			Dim changed As Boolean = False
			' web_meta_description is cut to 255 characters, and the cut forces a change event.
			If value IsNot Nothing Then
				If value.Length > 255 Then
					value = value.Substring(0,255)
					changed = True
				End If
			End If
			value = CType(PropertyModify("web_meta_description",value),String)
			If value Is Nothing Then
				If _web_meta_description IsNot Nothing Then changed = True
			Else
				If Not value.Equals(_web_meta_description) Then changed = True
			End If
			If changed = True Then
				_web_meta_description = value
				PropertyHasChanged("web_meta_description")
			End If 
		End Set
	End Property

	Private _web_meta_keywords As String
	<System.Runtime.Serialization.DataMember()> 
	Public Overridable Property web_meta_keywords() As String
		Get
			Return _web_meta_keywords
		End Get
		Set(ByVal value As String)
			Dim changed As Boolean = False
			' web_meta_keywords follows the same 255-character rule.
			If value IsNot Nothing Then
				If value.Length > 255 Then
					value = value.Substring(0,255)
					changed = True
				End If
			End If
			value = CType(PropertyModify("web_meta_keywords",value),String)
			If value Is Nothing Then
				If _web_meta_keywords IsNot Nothing Then changed = True
			Else
				If Not value.Equals(_web_meta_keywords) Then changed = True
			End If
			If changed = True Then
				_web_meta_keywords = value
				PropertyHasChanged("web_meta_keywords")
			End If 
		End Set
	End Property

	Private _web_url As String
	<System.Runtime.Serialization.DataMember()> 
	Public Overridable Property web_url() As String
		Get
			Return _web_url
		End Get
		Set(ByVal value As String)
			Dim changed As Boolean = False
			' web_url is cut to 255 characters. A longer value loses its tail.
			If value IsNot Nothing Then
				If value.Length > 255 Then
					value = value.Substring(0,255)
					changed = True
				End If
			End If
			value = CType(PropertyModify("web_url",value),String)
			If value Is Nothing Then
				If _web_url IsNot Nothing Then changed = True
			Else
				If Not value.Equals(_web_url) Then changed = True
			End If
			If changed = True Then
				_web_url = value
				PropertyHasChanged("web_url")
			End If 
		End Set
	End Property

	Private _orderer As Integer
	<System.Runtime.Serialization.DataMember()> 
	Public Overridable Property orderer() As Integer
		Get
			Return _orderer
		End Get
		Set(ByVal value As Integer)
			Dim changed As Boolean = False
			' orderer is a plain integer with no range check. Only PropertyModify can alter it.
			value = CType(PropertyModify("orderer",value),Integer)
			If _orderer <> value Then changed = True
			If changed = True Then
				_orderer = value
				PropertyHasChanged("orderer")
			End If 
		End Set
	End Property

	Private _is_jobcard_only As Boolean
	<System.Runtime.Serialization.DataMember()> 
	Public Overridable Property is_jobcard_only() As Boolean
		Get
			Return _is_jobcard_only
		End Get
		Set(ByVal value As Boolean)
			Dim changed As Boolean = False
			' is_jobcard_only is a plain flag. Only a real flip is stored and announced.
			value = CType(PropertyModify("is_jobcard_only",value),Boolean)
			If _is_jobcard_only <> value Then changed = True
			If changed = True Then
				_is_jobcard_only = value
				PropertyHasChanged("is_jobcard_only")
			End If 
		End Set
	End Property


	''' <summary>
	''' Maps each column name, plus the three account navigation names and Parent, to a .NET type.
	''' Each navigation name is typed as Nullable(Of Int32), like its key. The map is built anew on
	''' every call and passed with the input to DDbase.SanitizeDictionary.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String,Type)
		' The capacity given is 25 while 30 entries are added. The Dictionary grows by itself, so
		' every entry is still kept.
		Dim dict As New Dictionary(Of String, Type)(25)
		dict("groupno") = GetType(System.Int32)
		dict("accountno_cos") = GetType(System.Nullable(Of Int32))
		dict("Account_Cos") = GetType(System.Nullable(Of Int32))
		dict("accountno_sales") = GetType(System.Nullable(Of Int32))
		dict("Account_Sales") = GetType(System.Nullable(Of Int32))
		dict("accountno_stock") = GetType(System.Nullable(Of Int32))
		dict("Account_Stock") = GetType(System.Nullable(Of Int32))
		dict("accountno_stockadj") = GetType(System.Nullable(Of Int32))
		dict("Account_Stockadj") = GetType(System.Nullable(Of Int32))
		dict("automaxdiscount") = GetType(System.Boolean)
		dict("description") = GetType(System.String)
		dict("maksimum_markup") = GetType(System.Decimal)
		dict("maximum_line_discount") = GetType(System.Decimal)
		dict("minimum_markup") = GetType(System.Decimal)
		dict("nota") = GetType(System.String)
		dict("parentno") = GetType(System.Nullable(Of Int32))
		dict("Parent") = GetType(System.Nullable(Of Int32))
		dict("rmonths") = GetType(System.Decimal)
		dict("safety") = GetType(System.Decimal)
		dict("supplier_overhead_perc_default") = GetType(System.Decimal)
		dict("display_text") = GetType(System.String)
		dict("root_display_text") = GetType(System.String)
		dict("web_name") = GetType(System.String)
		dict("web_description") = GetType(System.String)
		dict("web_meta_title") = GetType(System.String)
		dict("web_meta_description") = GetType(System.String)
		dict("web_meta_keywords") = GetType(System.String)
		dict("web_url") = GetType(System.String)
		dict("orderer") = GetType(System.Int32)
		dict("is_jobcard_only") = GetType(System.Boolean)
		return dict
	End Function
	''' <summary>
	''' Declared Shadows, so calls through Stgroups use this version, which supplies this class's
	''' field map to the shared sanitising routine.
	''' </summary>
	Public Shared shadows Function _SanitizeDictionary(ByVal dict as Dictionary(Of String,Object)) As Dictionary(Of String,Object)
		Return DDbase.SanitizeDictionary(_Fields(), dict)
	End Function
	''' <summary>
	''' Copies values from a name-keyed dictionary straight into the private fields. There is no
	''' trimming, clamping, PropertyModify, existence check or change event, and cached navigation
	''' objects are not cleared. Keys that are absent leave their fields untouched.
	''' </summary>
	Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
		' Sanitising is optional and, when chosen, replaces dict with the result of
		' DDbase.SanitizeDictionary before any field is read.
		if sanitize Then dict = _SanitizeDictionary(dict)
		Dim x As Object = Nothing
		' The same variable x is reused for every lookup; each TryGetValue overwrites it before
		' use.
		If dict.TryGetValue("groupno", x) Then
			If x Is DBNull.Value Then
				' Assigning Nothing to an Integer field stores 0. A DBNull groupno therefore
				' becomes key 0.
				Me._groupno = Nothing
			Else
				Me._groupno = CType(x,Integer)
			End If
		End If
		If dict.TryGetValue("accountno_cos", x) Then
			If x Is DBNull.Value Then
				Me._accountno_cos = Nothing
			Else
				' CType to Nullable(Of Integer) takes a boxed Integer. Unlike the setter, a 0 here
				' stays 0 instead of becoming Nothing.
				Me._accountno_cos = CType(x,Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("accountno_sales", x) Then
			If x Is DBNull.Value Then
				Me._accountno_sales = Nothing
			Else
				Me._accountno_sales = CType(x,Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("accountno_stock", x) Then
			If x Is DBNull.Value Then
				Me._accountno_stock = Nothing
			Else
				Me._accountno_stock = CType(x,Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("accountno_stockadj", x) Then
			If x Is DBNull.Value Then
				Me._accountno_stockadj = Nothing
			Else
				Me._accountno_stockadj = CType(x,Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("automaxdiscount", x) Then
			If x Is DBNull.Value Then
				' For Boolean fields, a DBNull becomes False.
				Me._automaxdiscount = Nothing
			Else
				Me._automaxdiscount = CType(x,Boolean)
			End If
		End If
		If dict.TryGetValue("description", x) Then
			If x Is DBNull.Value Then
				Me._description = Nothing
			Else
				' Strings are stored at full length; the 100-character cut applies only in the
				' setter.
				Me._description = CType(x,String)
			End If
		End If
		If dict.TryGetValue("maksimum_markup", x) Then
			If x Is DBNull.Value Then
				' A DBNull decimal becomes 0, and values outside the setter's bounds are kept
				' unchanged.
				Me._maksimum_markup = Nothing
			Else
				Me._maksimum_markup = CType(x,Decimal)
			End If
		End If
		If dict.TryGetValue("maximum_line_discount", x) Then
			If x Is DBNull.Value Then
				Me._maximum_line_discount = Nothing
			Else
				Me._maximum_line_discount = CType(x,Decimal)
			End If
		End If
		If dict.TryGetValue("minimum_markup", x) Then
			If x Is DBNull.Value Then
				Me._minimum_markup = Nothing
			Else
				Me._minimum_markup = CType(x,Decimal)
			End If
		End If
		If dict.TryGetValue("nota", x) Then
			If x Is DBNull.Value Then
				Me._nota = Nothing
			Else
				Me._nota = CType(x,String)
			End If
		End If
		If dict.TryGetValue("parentno", x) Then
			If x Is DBNull.Value Then
				Me._parentno = Nothing
			Else
				' parentno may come in as 0 here; the setter would have turned it into Nothing.
				Me._parentno = CType(x,Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("rmonths", x) Then
			If x Is DBNull.Value Then
				Me._rmonths = Nothing
			Else
				Me._rmonths = CType(x,Decimal)
			End If
		End If
		If dict.TryGetValue("safety", x) Then
			If x Is DBNull.Value Then
				Me._safety = Nothing
			Else
				Me._safety = CType(x,Decimal)
			End If
		End If
		If dict.TryGetValue("supplier_overhead_perc_default", x) Then
			If x Is DBNull.Value Then
				Me._supplier_overhead_perc_default = Nothing
			Else
				Me._supplier_overhead_perc_default = CType(x,Decimal)
			End If
		End If
		If dict.TryGetValue("display_text", x) Then
			If x Is DBNull.Value Then
				Me._display_text = Nothing
			Else
				Me._display_text = CType(x,String)
			End If
		End If
		If dict.TryGetValue("root_display_text", x) Then
			If x Is DBNull.Value Then
				Me._root_display_text = Nothing
			Else
				Me._root_display_text = CType(x,String)
			End If
		End If
		If dict.TryGetValue("web_name", x) Then
			If x Is DBNull.Value Then
				Me._web_name = Nothing
			Else
				Me._web_name = CType(x,String)
			End If
		End If
		If dict.TryGetValue("web_description", x) Then
			If x Is DBNull.Value Then
				Me._web_description = Nothing
			Else
				' web_description, like every other string here, is copied without change.
				Me._web_description = CType(x,String)
			End If
		End If
		If dict.TryGetValue("web_meta_title", x) Then
			If x Is DBNull.Value Then
				Me._web_meta_title = Nothing
			Else
				Me._web_meta_title = CType(x,String)
			End If
		End If
		If dict.TryGetValue("web_meta_description", x) Then
			If x Is DBNull.Value Then
				Me._web_meta_description = Nothing
			Else
				Me._web_meta_description = CType(x,String)
			End If
		End If
		If dict.TryGetValue("web_meta_keywords", x) Then
			If x Is DBNull.Value Then
				Me._web_meta_keywords = Nothing
			Else
				Me._web_meta_keywords = CType(x,String)
			End If
		End If
		If dict.TryGetValue("web_url", x) Then
			If x Is DBNull.Value Then
				Me._web_url = Nothing
			Else
				Me._web_url = CType(x,String)
			End If
		End If
		If dict.TryGetValue("orderer", x) Then
			If x Is DBNull.Value Then
				' A DBNull orderer becomes 0.
				Me._orderer = Nothing
			Else
				Me._orderer = CType(x,Integer)
			End If
		End If
		If dict.TryGetValue("is_jobcard_only", x) Then
			If x Is DBNull.Value Then
				' A DBNull flag becomes False.
				Me._is_jobcard_only = Nothing
			Else
				Me._is_jobcard_only = CType(x,Boolean)
			End If
		End If
	End Sub
  
	''' <summary>
	''' Copies the 25 column fields into a dictionary keyed by column name, matching the names
	''' _FromDictionary reads. Navigation objects are not included. A Nullable with no value boxes
	''' to Nothing, not DBNull.Value.
	''' </summary>
	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		Dim dict As New Dictionary(Of String, Object)(25)
		' groupno is always included, even while it is still 0.
		dict("groupno") = Me._groupno
		' An empty account key is stored as Nothing; a set key is stored as a boxed Integer.
		dict("accountno_cos") = Me._accountno_cos
		dict("accountno_sales") = Me._accountno_sales
		dict("accountno_stock") = Me._accountno_stock
		dict("accountno_stockadj") = Me._accountno_stockadj
		dict("automaxdiscount") = Me._automaxdiscount
		dict("description") = Me._description
		dict("maksimum_markup") = Me._maksimum_markup
		dict("maximum_line_discount") = Me._maximum_line_discount
		dict("minimum_markup") = Me._minimum_markup
		dict("nota") = Me._nota
		dict("parentno") = Me._parentno
		dict("rmonths") = Me._rmonths
		dict("safety") = Me._safety
		dict("supplier_overhead_perc_default") = Me._supplier_overhead_perc_default
		dict("display_text") = Me._display_text
		dict("root_display_text") = Me._root_display_text
		dict("web_name") = Me._web_name
		dict("web_description") = Me._web_description
		dict("web_meta_title") = Me._web_meta_title
		dict("web_meta_description") = Me._web_meta_description
		dict("web_meta_keywords") = Me._web_meta_keywords
		dict("web_url") = Me._web_url
		dict("orderer") = Me._orderer
		dict("is_jobcard_only") = Me._is_jobcard_only
		' Every column key is present in the result, so a round trip through _FromDictionary
		' assigns every field.
		Return dict
	End Function

	''' <summary>
	''' Fills the fields from the current row of an open reader. colidx maps column names to
	''' ordinals, and columns missing from it are skipped, so a partial SELECT leaves the other
	''' fields unchanged. Setters are bypassed here too.
	''' </summary>
	Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
		' i is reused for every column; TryGetValue sets it before each reader call.
		Dim i As Integer = 0
		If colidx.TryGetValue("groupno", i) Then
			If reader.IsDBNull(i) Then
				Me._groupno = Nothing
			Else
				' GetInt32 expects the column to be an Int32. Another type makes the reader throw.
				Me._groupno = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("accountno_cos", i) Then
			If reader.IsDBNull(i) Then
				Me._accountno_cos = Nothing
			Else
				' A NULL account column becomes Nothing, and a stored 0 stays 0.
				Me._accountno_cos = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("accountno_sales", i) Then
			If reader.IsDBNull(i) Then
				Me._accountno_sales = Nothing
			Else
				Me._accountno_sales = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("accountno_stock", i) Then
			If reader.IsDBNull(i) Then
				Me._accountno_stock = Nothing
			Else
				Me._accountno_stock = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("accountno_stockadj", i) Then
			If reader.IsDBNull(i) Then
				Me._accountno_stockadj = Nothing
			Else
				Me._accountno_stockadj = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("automaxdiscount", i) Then
			If reader.IsDBNull(i) Then
				Me._automaxdiscount = Nothing
			Else
				' GetBoolean reads the flag directly; a NULL becomes False.
				Me._automaxdiscount = reader.GetBoolean(i)
			End If
		End If
		If colidx.TryGetValue("description", i) Then
			If reader.IsDBNull(i) Then
				Me._description = Nothing
			Else
				' Strings come in at full length, with no 100- or 255-character cut.
				Me._description = reader.GetString(i)
			End If
		End If
		If colidx.TryGetValue("maksimum_markup", i) Then
			If reader.IsDBNull(i) Then
				Me._maksimum_markup = Nothing
			Else
				' Only the upper bound is applied, through Math.Min; there is no lower-bound
				' check. A value below the setter's minimum is kept as read.
				Me._maksimum_markup = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(10,4))
			End If
		End If
		If colidx.TryGetValue("maximum_line_discount", i) Then
			If reader.IsDBNull(i) Then
				Me._maximum_line_discount = Nothing
			Else
				' This is capped at the (10,4) upper bound like maksimum_markup.
				Me._maximum_line_discount = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(10,4))
			End If
		End If
		If colidx.TryGetValue("minimum_markup", i) Then
			If reader.IsDBNull(i) Then
				Me._minimum_markup = Nothing
			Else
				' minimum_markup is capped the same way; values under the lower bound pass
				' through.
				Me._minimum_markup = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(10,4))
			End If
		End If
		If colidx.TryGetValue("nota", i) Then
			If reader.IsDBNull(i) Then
				Me._nota = Nothing
			Else
				Me._nota = reader.GetString(i)
			End If
		End If
		If colidx.TryGetValue("parentno", i) Then
			If reader.IsDBNull(i) Then
				Me._parentno = Nothing
			Else
				' A NULL parentno becomes Nothing, marking a top-level group.
				Me._parentno = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("rmonths", i) Then
			If reader.IsDBNull(i) Then
				Me._rmonths = Nothing
			Else
				' rmonths is capped at the (8,2) upper bound.
				Me._rmonths = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(8,2))
			End If
		End If
		If colidx.TryGetValue("safety", i) Then
			If reader.IsDBNull(i) Then
				Me._safety = Nothing
			Else
				' safety is capped at the (5,2) upper bound.
				Me._safety = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(5,2))
			End If
		End If
		If colidx.TryGetValue("supplier_overhead_perc_default", i) Then
			If reader.IsDBNull(i) Then
				Me._supplier_overhead_perc_default = Nothing
			Else
				' supplier_overhead_perc_default is capped at the (12,4) upper bound.
				Me._supplier_overhead_perc_default = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12,4))
			End If
		End If
		If colidx.TryGetValue("display_text", i) Then
			If reader.IsDBNull(i) Then
				Me._display_text = Nothing
			Else
				Me._display_text = reader.GetString(i)
			End If
		End If
		If colidx.TryGetValue("root_display_text", i) Then
			If reader.IsDBNull(i) Then
				Me._root_display_text = Nothing
			Else
				Me._root_display_text = reader.GetString(i)
			End If
		End If
		If colidx.TryGetValue("web_name", i) Then
			If reader.IsDBNull(i) Then
				Me._web_name = Nothing
			Else
				Me._web_name = reader.GetString(i)
			End If
		End If
		If colidx.TryGetValue("web_description", i) Then
			If reader.IsDBNull(i) Then
				Me._web_description = Nothing
			Else
				' web_description is read without any length limit, as in its setter.
				Me._web_description = reader.GetString(i)
			End If
		End If
		If colidx.TryGetValue("web_meta_title", i) Then
			If reader.IsDBNull(i) Then
				Me._web_meta_title = Nothing
			Else
				Me._web_meta_title = reader.GetString(i)
			End If
		End If
		If colidx.TryGetValue("web_meta_description", i) Then
			If reader.IsDBNull(i) Then
				Me._web_meta_description = Nothing
			Else
				Me._web_meta_description = reader.GetString(i)
			End If
		End If
		If colidx.TryGetValue("web_meta_keywords", i) Then
			If reader.IsDBNull(i) Then
				Me._web_meta_keywords = Nothing
			Else
				Me._web_meta_keywords = reader.GetString(i)
			End If
		End If
		If colidx.TryGetValue("web_url", i) Then
			If reader.IsDBNull(i) Then
				Me._web_url = Nothing
			Else
				Me._web_url = reader.GetString(i)
			End If
		End If
		If colidx.TryGetValue("orderer", i) Then
			If reader.IsDBNull(i) Then
				Me._orderer = Nothing
			Else
				' A NULL orderer becomes 0.
				Me._orderer = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("is_jobcard_only", i) Then
			If reader.IsDBNull(i) Then
				Me._is_jobcard_only = Nothing
			Else
				' A NULL flag becomes False.
				Me._is_jobcard_only = reader.GetBoolean(i)
			End If
		End If
	End Sub

End Class
End Namespace
