' Maps one row of the QU_SALES_ORDER table, keyed by salesorderno, to an object whose properties
' normalise, check and report every change. Each setter first adjusts the incoming value: long
' strings are cut, 0 in a nullable foreign key becomes Nothing, and money is clamped to a
' precision 12, scale 2 range. It then lets PropertyModify replace the value and calls
' PropertyHasChanged only when the stored value really differs. Each foreign key pairs with a
' private cached related object: the key's setter clears it, its getter loads it on demand when
' __AutoLoad is on, and load, unload, isloaded and set methods keep object and key in step.
' _FromDictionary, _ToDictionary and _FromSQLReader move raw column values in and out by writing
' the backing fields directly, so they skip all of that setter logic.
Imports System.Runtime.Serialization
Imports melredor.Common

Namespace DD.Quote
''' <summary>
''' Takes part in both DataContract and binary serialization; only members marked DataMember go into
''' DataContract output, so related records tagged IgnoreDataMember and JsonIgnore travel only as
''' their key numbers.
''' </summary>
<DataContract(),Serializable()> _
Public Class Qu_Sales_Order
	Inherits DDBase

	''' <summary>
	''' __table, __primarykey and __pkcolname override DDBase members so that shared code can find
	''' the table, the key value and the key column; IgnoreDataMember keeps them out of serialized
	''' output, where salesorderno already carries the key.
	''' </summary>
	<IgnoreDataMember> _
	Public Overrides ReadOnly Property __table As String
		Get
			Return "QU_SALES_ORDER"
		End Get
	End Property

	<IgnoreDataMember> _
	Public Overrides Property __primarykey As Object
		Get
			' Returns the key boxed as Object, so callers comparing it against an Integer rely on
			' late-bound or converting comparison.
			Return salesorderno
		End Get
		Set(value As Object)
			' Assigns through the salesorderno property, so setting the key runs PropertyModify
			' and change notification. CInt throws for a value that cannot convert, such as the
			' string "abc", and rounds a Double such as 7.5 to 8.
			salesorderno = CInt(value)
		End Set
	End Property

	<IgnoreDataMember> _
	Public Overrides ReadOnly Property __pkcolname As String
		Get
			' Column name of the key, the same name _FromSQLReader looks up in colidx and the
			' dictionary methods use as a key.
			Return "salesorderno"
		End Get
	End Property

#Region "Singular Properties"
	''' <summary>
	''' Backing field of the key; it holds 0 until a value is set or loaded, because Integer has no
	''' null.
	''' </summary>
	Private _salesorderno as Integer 
    ''' <summary>
    ''' Sales order number.
    ''' </summary>
    <DataMember()>
    Public Overridable Property salesorderno() As Integer
	Get
		return _salesorderno
	End Get 
	Set(value As Integer)
		Dim haschanged As Boolean = false
		' PropertyModify sees the value before the comparison and may replace it; whatever it
		' returns is what is compared and stored.
		Value = PropertyModify("salesorderno",Value)
		' There is no zero-to-Nothing mapping here, unlike the nullable foreign keys below, so 0
		' is stored like any other number.
		If _salesorderno <> Value then haschanged = true
		' Notification fires only on a real change, so assigning 42 over a stored 42 is silent.
		If haschanged then
			_salesorderno = Value
			PropertyHasChanged("salesorderno")
		End If
	End Set
   End Property

   ''' <summary>
   ''' Text form of the key; an unset order gives "0" rather than Nothing, because the key is not
   ''' nullable, unlike the other NiceID properties.
   ''' </summary>
   Public ReadOnly Property salesorderno_NiceID() As String
	Get
	 Return salesorderno.ToString
	End Get
   End Property
	''' <summary>
	''' Payment type text; its setter keeps at most 10 characters.
	''' </summary>
	Private _paytype as String 
   <DataMember()>
   Public Overridable Property paytype() As String
	Get
		return _paytype
	End Get 
	Set(value As String)
		Dim haschanged As Boolean = false
		' Truncation runs before PropertyModify, so a 12-character value such as "ABCDEFGHIJKL"
		' reaches it as "ABCDEFGHIJ".
		if not value is nothing andalso value.length > 10 then
			value = value.substring(0,10)
			' The change flag is set here and never cleared later, so an over-long value always
			' raises notification, even when its cut form equals the stored text.
			haschanged = true
		end if
		Value = PropertyModify("paytype",Value)
		' Null is checked by reference on both sides, and Equals is only called on a non-null
		' value, so Nothing over Nothing stays silent and Nothing over "CASH" is a change.
		If value is nothing then
			if not _paytype is nothing then haschanged = true
		Elseif not value.Equals(_paytype) then 
			' String.Equals is ordinal and case-sensitive, so "card" over "Card" counts as a
			' change, and an empty string differs from Nothing.
			haschanged = true
		End If
		If haschanged then
			_paytype = Value
			PropertyHasChanged("paytype")
		End If
	End Set
   End Property

	''' <summary>
	''' Nullable customer key; Nothing means no customer, and the setter never stores 0.
	''' </summary>
	Private _customerno as System.Nullable(Of Integer )
    ''' <summary>
    ''' Customer number this sales orders against.
    ''' </summary>
    <DataMember()>
    Public Overridable Property customerno() As System.Nullable(Of Integer )
	Get
		return _customerno
	End Get 
	Set(value As System.Nullable(Of Integer) )
		Dim haschanged As Boolean = false
		' A value of 0 means no customer: it is stored as Nothing and reports a change if a
		' customer was set. A null value compares as unknown, which If treats as false, so Nothing
		' passes through unchanged.
		If Value = 0 then Value = nothing
		Value = PropertyModify("customerno",Value)
		' HasValue covers both null cases before Equals compares the numbers, so 5 over 5 is
		' silent, Nothing over 5 is a change, and 5 over Nothing is a change.
		If Value.HasValue = false then
			if _customerno.HasValue then haschanged = true
		Elseif not Value.Equals(_customerno) then 
			haschanged = true
		End If
		If haschanged then
			' The existence check runs only with a context, a non-null key, no load in progress
			' and __checkForeignExists on. Clearing the key to Nothing therefore never queries the
			' database, and neither does a value set while the context is loading.
			if not _ddx is nothing andalso Value.HasValue andalso (_ddx._loading = false And __checkForeignExists) Then
				if Not _ddx.Exists(Of Global.melredor.Customer.Dbmaster)(Value) Then
					' This is thrown before any field is touched, so a rejected key leaves the old
					' key, the cached Customer and the change state exactly as they were.
					Throw New DatabaseNotFoundException(String.Format("DBMASTER #{0} Does Not Exist In Database [Qu_Sales_Order]", Value))
				End If
			End If
			' Drops the cached customer before the new key is stored, so the next Customer read
			' loads the record for the new number instead of returning the previous one.
			_Customer = nothing
			_customerno = Value
			PropertyHasChanged("customerno")
		End If
	End Set
   End Property

   ''' <summary>
   ''' Returns Nothing when no customer is set, otherwise the number as text: 17 gives "17".
   ''' </summary>
   Public ReadOnly Property customerno_NiceID() As String
	Get
	 If customerno.HasValue = False Then Return Nothing
	 Return customerno.ToString
	End Get
   End Property
	''' <summary>
	''' Cached related record for customerno. loadCustomer and setCustomer fill it; the customerno
	''' setter and unloadCustomer clear it.
	''' </summary>
	Private _Customer As Global.melredor.Customer.Dbmaster = Nothing

	''' <summary>
    ''' Loads the related Customer object from database.
    ''' </summary>
	<System.ComponentModel.Browsable(true)> _
	<IgnoreDataMember> _
    <Newtonsoft.Json.JsonIgnore()> _
    Public Overridable ReadOnly Property Customer As Global.melredor.Customer.Dbmaster
		Get
			' With no key the getter returns Nothing without looking at the cache or the context.
			If _customerno.HasValue = False Then Return Nothing
			If _Customer is nothing Then
				' With __AutoLoad on, the first read triggers loadCustomer; with it off, the
				' caller must call loadCustomer first or this throws. With __AutoLoad on and no
				' context, loadCustomer returns quietly, so this returns Nothing although a key is
				' set.
				if __AutoLoad then
					Call loadCustomer()
				Else
					Throw New Exception("Attempted to access Customer before calling loadCustomer [DBMASTER]")
				End If
			End If
			Return _Customer
		End Get
	End Property

	''' <summary>
	''' Checks only the cache and never queries the context; setCustomer uses it to decide whether a
	''' reference comparison is meaningful.
	''' </summary>
	Public Function isloadedCustomer() As Boolean
		if _Customer is nothing then return false
		return true
	End Function

	Public Sub unloadCustomer()
		' Drops the cache but keeps customerno, so the next Customer read reloads the record or
		' throws, depending on __AutoLoad.
		_Customer = nothing
	End Sub

	''' <summary>
	''' reload True fetches again even when the cached record already matches the key; cached True
	''' asks the context's LoadCached instead of Load.
	''' </summary>
	Public Sub loadCustomer(Optional reload As Boolean = False, Optional cached As Boolean = false)
		Dim ctx = _ddx
		If ctx is nothing then
			' Without a context, auto-load mode gives up silently so that the Customer getter can
			' return Nothing; an explicit call outside that mode gets an exception naming the
			' method.
			if __AutoLoad then Return
		 	Throw New Exception("_ddx DataContext not set - loadCustomer")
		End If
		' A null key clears the cache and stops, so loading with no customer set never queries the
		' context.
		If _customerno.HasValue = false Then
			_Customer = nothing
			return
		End If
		' Skips the fetch when the cached record's key equals customerno and no reload was asked
		' for: a cached key 17 against customerno 17 returns at once. __primarykey is an Object,
		' so this comparison is late bound.
		If not _Customer is nothing andalso not reload andalso _Customer.__primarykey=_customerno then Return
		If cached then
			_Customer = ctx.LoadCached(Of Global.melredor.Customer.Dbmaster)(_customerno)
		Else
			_Customer = ctx.Load(Of Global.melredor.Customer.Dbmaster)(_customerno)
		End If
	End Sub

	''' <summary>
	''' Links a customer by object: the object becomes the cache and its key is copied into the
	''' customerno field directly. Because the customerno setter is bypassed, no PropertyModify,
	''' zero mapping or existence check runs.
	''' </summary>
	Public Sub setCustomer(ob as Global.melredor.Customer.Dbmaster)
		Dim haschanged As Boolean
		' First estimate of the change flag: when a customer is cached, only a different object
		' reference counts as a change; when nothing is cached, any call counts as a change.
		if isloadedCustomer()  then
			If Not Customer is ob Then 
				haschanged = True
			Else
				haschanged = False
			End If
		else
			haschanged = True
		End if
		_Customer = ob
		' Passing Nothing unlinks the customer: the key becomes Nothing, and the reference test
		' above alone decides whether notification fires.
		if ob Is nothing then
			_customerno = nothing
		Else
			' When the new object carries the key already stored, the key test overrides the
			' reference test, so another instance of customer 17 over key 17 raises no
			' notification.
			if _customerno.HasValue andalso _customerno = CType(ob,melredor.DD.Customer.Dbmaster).__primarykey then
				haschanged = False
			else
				' Convert.ToInt32 turns the Object key into the Integer field and throws for a key
				' that does not convert.
				_customerno = Convert.toInt32(CType(ob,melredor.DD.Customer.Dbmaster).__primarykey)
				haschanged = True
			End If
		End If
		' Notification uses the key's name, customerno, so listeners see the same event whether
		' the link changed by number or by object.
		If haschanged then PropertyHasChanged("customerno")
	End Sub
	''' <summary>
	''' Customer's own order reference; the setter keeps at most 50 characters.
	''' </summary>
	Private _customer_orderno as String 
    ''' <summary>
    ''' Customer's order number for this sales order
    ''' </summary>
    <DataMember()>
    Public Overridable Property customer_orderno() As String
	Get
		return _customer_orderno
	End Get 
	Set(value As String)
		Dim haschanged As Boolean = false
		' A 60-character reference keeps its first 50 and is always flagged as a change, before
		' PropertyModify sees it.
		if not value is nothing andalso value.length > 50 then
			value = value.substring(0,50)
			haschanged = true
		end if
		Value = PropertyModify("customer_orderno",Value)
		If value is nothing then
			if not _customer_orderno is nothing then haschanged = true
		Elseif not value.Equals(_customer_orderno) then 
			haschanged = true
		End If
		If haschanged then
			_customer_orderno = Value
			PropertyHasChanged("customer_orderno")
		End If
	End Set
   End Property

	''' <summary>
	''' Nullable order date with no mapping or truncation: any date, including DateTime.MinValue, is
	''' stored as given.
	''' </summary>
	Private _orderdate as System.Nullable(Of Date )
    ''' <summary>
    ''' Date of sales order
    ''' </summary>
    <DataMember()>
    Public Overridable Property orderdate() As System.Nullable(Of Date )
	Get
		return _orderdate
	End Get 
	Set(value As System.Nullable(Of Date) )
		Dim haschanged As Boolean = false
		Value = PropertyModify("orderdate",Value)
		If Value.HasValue = false then
			if _orderdate.HasValue then haschanged = true
		Elseif not Value.Equals(_orderdate) then 
			' Nullable Equals compares the full DateTime value, time included, so the same day at
			' a different hour counts as a change.
			haschanged = true
		End If
		If haschanged then
			_orderdate = Value
			PropertyHasChanged("orderdate")
		End If
	End Set
   End Property

	''' <summary>
	''' Nullable employee key of the last editor. The dictionary and reader methods read and write
	''' it under the column name edit_user, not edit_userno.
	''' </summary>
	Private _edit_userno as System.Nullable(Of Integer )
    ''' <summary>
    ''' User number of last edit
    ''' </summary>
    <DataMember()>
    Public Overridable Property edit_userno() As System.Nullable(Of Integer )
	Get
		return _edit_userno
	End Get 
	Set(value As System.Nullable(Of Integer) )
		Dim haschanged As Boolean = false
		' As with the other keys, 0 becomes Nothing, so setting the editor number to 0 clears the
		' link.
		If Value = 0 then Value = nothing
		Value = PropertyModify("edit_userno",Value)
		If Value.HasValue = false then
			if _edit_userno.HasValue then haschanged = true
		Elseif not Value.Equals(_edit_userno) then 
			haschanged = true
		End If
		If haschanged then
			' Checked against the employees table through _ddx.Exists, under the same conditions
			' as customerno: a context, a key, no load in progress and __checkForeignExists on.
			if not _ddx is nothing andalso Value.HasValue andalso (_ddx._loading = false And __checkForeignExists) Then
				if Not _ddx.Exists(Of Global.melredor.Employee.Employees)(Value) Then
					Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Qu_Sales_Order]", Value))
				End If
			End If
			' Clears the cached editor before the new key is stored, so Edit_User reloads for the
			' new number.
			_Edit_User = nothing
			_edit_userno = Value
			PropertyHasChanged("edit_userno")
		End If
	End Set
   End Property

   ''' <summary>
   ''' Returns Nothing when no editor is set, otherwise the key as text.
   ''' </summary>
   Public ReadOnly Property edit_userno_NiceID() As String
	Get
	 If edit_userno.HasValue = False Then Return Nothing
	 Return edit_userno.ToString
	End Get
   End Property
	''' <summary>
	''' Cached editor record, kept in step with edit_userno by its setter, loadEdit_User and
	''' setEdit_User.
	''' </summary>
	Private _Edit_User As Global.melredor.Employee.Employees = Nothing

	''' <summary>
    ''' Loads the related Edit_User object from database.
    ''' </summary>
	<IgnoreDataMember> _
    <Newtonsoft.Json.JsonIgnore()> _
	<System.ComponentModel.Browsable(true)> _
    Public Overridable ReadOnly Property Edit_User As Global.melredor.Employee.Employees
		Get
			' Follows the same lazy rule as Customer: no key gives Nothing; an empty cache is
			' loaded under __AutoLoad and throws otherwise.
			If _edit_userno.HasValue = False Then Return Nothing
			If _Edit_User is nothing Then
				if __AutoLoad then
					Call loadEdit_User()
				Else
					Throw New Exception("Attempted to access Edit_User before calling loadEdit_User [EMPLOYEES]")
				End If
			End If
			Return _Edit_User
		End Get
	End Property

	''' <summary>
	''' Reports only whether an editor object is cached; it does not check that it matches
	''' edit_userno.
	''' </summary>
	Public Function isloadedEdit_User() As Boolean
		if _Edit_User is nothing then return false
		return true
	End Function

	Public Sub unloadEdit_User()
		_Edit_User = nothing
	End Sub

	''' <summary>
	''' reload forces a fresh fetch and cached picks LoadCached over Load; a missing context throws
	''' unless __AutoLoad is on, where it returns silently.
	''' </summary>
	Public Sub loadEdit_User(Optional reload As Boolean = False, Optional cached As Boolean = false)
		Dim ctx = _ddx
		If ctx is nothing then
			if __AutoLoad then Return
		 	Throw New Exception("_ddx DataContext not set - loadEdit_User")
		End If
		If _edit_userno.HasValue = false Then
			_Edit_User = nothing
			return
		End If
		' An editor already cached under the current key is kept, so repeated calls do not reach
		' the context.
		If not _Edit_User is nothing andalso not reload andalso _Edit_User.__primarykey=_edit_userno then Return
		If cached then
			_Edit_User = ctx.LoadCached(Of Global.melredor.Employee.Employees)(_edit_userno)
		Else
			_Edit_User = ctx.Load(Of Global.melredor.Employee.Employees)(_edit_userno)
		End If
	End Sub

	''' <summary>
	''' Sets edit_userno straight from the object's key and skips the property setter's zero mapping
	''' and existence check; notification is raised under edit_userno.
	''' </summary>
	Public Sub setEdit_User(ob as Global.melredor.Employee.Employees)
		Dim haschanged As Boolean
		if isloadedEdit_User()  then
			If Not Edit_User is ob Then 
				haschanged = True
			Else
				haschanged = False
			End If
		else
			haschanged = True
		End if
		_Edit_User = ob
		if ob Is nothing then
			_edit_userno = nothing
		Else
			' Matching keys cancel the change flag even when ob is a different instance from the
			' cached one.
			if _edit_userno.HasValue andalso _edit_userno = CType(ob,melredor.DD.Employee.Employees).__primarykey then
				haschanged = False
			else
				_edit_userno = Convert.toInt32(CType(ob,melredor.DD.Employee.Employees).__primarykey)
				haschanged = True
			End If
		End If
		If haschanged then PropertyHasChanged("edit_userno")
	End Sub
	''' <summary>
	''' Date of the last edit, stored as given; a change is tested by HasValue and then by Equals,
	''' like orderdate.
	''' </summary>
	Private _edit_date as System.Nullable(Of Date )
    ''' <summary>
    ''' Date of last edit's
    ''' </summary>
    <DataMember()>
    Public Overridable Property edit_date() As System.Nullable(Of Date )
	Get
		return _edit_date
	End Get 
	Set(value As System.Nullable(Of Date) )
		Dim haschanged As Boolean = false
		Value = PropertyModify("edit_date",Value)
		If Value.HasValue = false then
			if _edit_date.HasValue then haschanged = true
		Elseif not Value.Equals(_edit_date) then 
			haschanged = true
		End If
		If haschanged then
			_edit_date = Value
			PropertyHasChanged("edit_date")
		End If
	End Set
   End Property

	''' <summary>
	''' Nullable employee key of the rep; the setter stores 0 as Nothing.
	''' </summary>
	Private _repno as System.Nullable(Of Integer )
    ''' <summary>
    ''' Rep number asosciated with sales order
    ''' </summary>
    <DataMember()>
    Public Overridable Property repno() As System.Nullable(Of Integer )
	Get
		return _repno
	End Get 
	Set(value As System.Nullable(Of Integer) )
		Dim haschanged As Boolean = false
		If Value = 0 then Value = nothing
		Value = PropertyModify("repno",Value)
		If Value.HasValue = false then
			if _repno.HasValue then haschanged = true
		Elseif not Value.Equals(_repno) then 
			haschanged = true
		End If
		If haschanged then
			' Validated against the employees table like edit_userno; the exception text names
			' EMPLOYEES and this class, for example "EMPLOYEES #12 Does Not Exist In Database
			' [Qu_Sales_Order]" for key 12.
			if not _ddx is nothing andalso Value.HasValue andalso (_ddx._loading = false And __checkForeignExists) Then
				if Not _ddx.Exists(Of Global.melredor.Employee.Employees)(Value) Then
					Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Qu_Sales_Order]", Value))
				End If
			End If
			' Invalidates the cached Rep so that it cannot keep pointing at the previous employee
			' after the key moves.
			_Rep = nothing
			_repno = Value
			PropertyHasChanged("repno")
		End If
	End Set
   End Property

   ''' <summary>
   ''' Returns Nothing when no rep is set, otherwise the key as text.
   ''' </summary>
   Public ReadOnly Property repno_NiceID() As String
	Get
	 If repno.HasValue = False Then Return Nothing
	 Return repno.ToString
	End Get
   End Property
	''' <summary>
	''' Cached rep record for repno, separate from the caches of the other employee keys even when
	''' they hold the same number.
	''' </summary>
	Private _Rep As Global.melredor.Employee.Employees = Nothing

	''' <summary>
    ''' Loads the related Rep object from database.
    ''' </summary>
	<IgnoreDataMember> _
	<System.ComponentModel.Browsable(true)> _
    <Newtonsoft.Json.JsonIgnore()> _
    Public Overridable ReadOnly Property Rep As Global.melredor.Employee.Employees
		Get
			' With no rep key, returns Nothing at once; otherwise it loads on first read under
			' __AutoLoad or throws, asking the caller to call loadRep.
			If _repno.HasValue = False Then Return Nothing
			If _Rep is nothing Then
				if __AutoLoad then
					Call loadRep()
				Else
					Throw New Exception("Attempted to access Rep before calling loadRep [EMPLOYEES]")
				End If
			End If
			Return _Rep
		End Get
	End Property

	''' <summary>
	''' Reports only whether a rep object is cached; it never queries the context.
	''' </summary>
	Public Function isloadedRep() As Boolean
		if _Rep is nothing then return false
		return true
	End Function

	''' <summary>
	''' Clears the cache only; repno keeps its value.
	''' </summary>
	Public Sub unloadRep()
		_Rep = nothing
	End Sub

	''' <summary>
	''' Loads the rep for repno; a null key clears the cache without a query, and a matching cached
	''' rep is kept unless reload is True.
	''' </summary>
	Public Sub loadRep(Optional reload As Boolean = False, Optional cached As Boolean = false)
		Dim ctx = _ddx
		If ctx is nothing then
			if __AutoLoad then Return
		 	Throw New Exception("_ddx DataContext not set - loadRep")
		End If
		If _repno.HasValue = false Then
			_Rep = nothing
			return
		End If
		' Late-bound comparison of the cached rep's Object key with the nullable repno decides
		' whether a fetch is needed.
		If not _Rep is nothing andalso not reload andalso _Rep.__primarykey=_repno then Return
		If cached then
			_Rep = ctx.LoadCached(Of Global.melredor.Employee.Employees)(_repno)
		Else
			_Rep = ctx.Load(Of Global.melredor.Employee.Employees)(_repno)
		End If
	End Sub

	''' <summary>
	''' Links a rep by object and copies its key into repno without the repno setter's zero mapping
	''' or existence check.
	''' </summary>
	Public Sub setRep(ob as Global.melredor.Employee.Employees)
		Dim haschanged As Boolean
		if isloadedRep()  then
			If Not Rep is ob Then 
				haschanged = True
			Else
				haschanged = False
			End If
		else
			haschanged = True
		End if
		_Rep = ob
		if ob Is nothing then
			_repno = nothing
		Else
			' If repno already equals the object's key, no notification is raised, even for a new
			' instance.
			if _repno.HasValue andalso _repno = CType(ob,melredor.DD.Employee.Employees).__primarykey then
				haschanged = False
			else
				_repno = Convert.toInt32(CType(ob,melredor.DD.Employee.Employees).__primarykey)
				haschanged = True
			End If
		End If
		If haschanged then PropertyHasChanged("repno")
	End Sub
	''' <summary>
	''' Nullable key of a second rep; it follows the same rules as repno, with its own cache _Rep2.
	''' </summary>
	Private _rep2no as System.Nullable(Of Integer )
    ''' <summary>
    ''' Rep number 2 associated with sales order
    ''' </summary>
    <DataMember()>
    Public Overridable Property rep2no() As System.Nullable(Of Integer )
	Get
		return _rep2no
	End Get 
	Set(value As System.Nullable(Of Integer) )
		Dim haschanged As Boolean = false
		' 0 becomes Nothing, so a second rep of 0 means none.
		If Value = 0 then Value = nothing
		Value = PropertyModify("rep2no",Value)
		If Value.HasValue = false then
			if _rep2no.HasValue then haschanged = true
		Elseif not Value.Equals(_rep2no) then 
			haschanged = true
		End If
		If haschanged then
			' The second rep is checked against the employees table, as the first rep is.
			if not _ddx is nothing andalso Value.HasValue andalso (_ddx._loading = false And __checkForeignExists) Then
				if Not _ddx.Exists(Of Global.melredor.Employee.Employees)(Value) Then
					Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Qu_Sales_Order]", Value))
				End If
			End If
			' Clears only the Rep2 cache; the cache for repno is untouched even when both keys
			' hold the same employee.
			_Rep2 = nothing
			_rep2no = Value
			PropertyHasChanged("rep2no")
		End If
	End Set
   End Property

   ''' <summary>
   ''' Returns Nothing when no second rep is set.
   ''' </summary>
   Public ReadOnly Property rep2no_NiceID() As String
	Get
	 If rep2no.HasValue = False Then Return Nothing
	 Return rep2no.ToString
	End Get
   End Property
	Private _Rep2 As Global.melredor.Employee.Employees = Nothing

	''' <summary>
    ''' Loads the related Rep2 object from database.
    ''' </summary>
	<System.ComponentModel.Browsable(true)> _
	<IgnoreDataMember> _
    <Newtonsoft.Json.JsonIgnore()> _
    Public Overridable ReadOnly Property Rep2 As Global.melredor.Employee.Employees
		Get
			' Same lazy-load rule as Rep, keyed by rep2no.
			If _rep2no.HasValue = False Then Return Nothing
			If _Rep2 is nothing Then
				if __AutoLoad then
					Call loadRep2()
				Else
					Throw New Exception("Attempted to access Rep2 before calling loadRep2 [EMPLOYEES]")
				End If
			End If
			Return _Rep2
		End Get
	End Property

	Public Function isloadedRep2() As Boolean
		if _Rep2 is nothing then return false
		return true
	End Function

	Public Sub unloadRep2()
		_Rep2 = nothing
	End Sub

	''' <summary>
	''' Loads the second rep; cached True uses LoadCached, and a missing context throws unless
	''' __AutoLoad is on.
	''' </summary>
	Public Sub loadRep2(Optional reload As Boolean = False, Optional cached As Boolean = false)
		Dim ctx = _ddx
		If ctx is nothing then
			if __AutoLoad then Return
		 	Throw New Exception("_ddx DataContext not set - loadRep2")
		End If
		If _rep2no.HasValue = false Then
			_Rep2 = nothing
			return
		End If
		' Returns without a query when the cached Rep2 already has the key in rep2no.
		If not _Rep2 is nothing andalso not reload andalso _Rep2.__primarykey=_rep2no then Return
		If cached then
			_Rep2 = ctx.LoadCached(Of Global.melredor.Employee.Employees)(_rep2no)
		Else
			_Rep2 = ctx.Load(Of Global.melredor.Employee.Employees)(_rep2no)
		End If
	End Sub

	''' <summary>
	''' Object-based link for the second rep; the key is copied into rep2no and notification is
	''' raised under rep2no.
	''' </summary>
	Public Sub setRep2(ob as Global.melredor.Employee.Employees)
		Dim haschanged As Boolean
		if isloadedRep2()  then
			If Not Rep2 is ob Then 
				haschanged = True
			Else
				haschanged = False
			End If
		else
			haschanged = True
		End if
		_Rep2 = ob
		if ob Is nothing then
			_rep2no = nothing
		Else
			' An equal key overrides the reference test and suppresses notification.
			if _rep2no.HasValue andalso _rep2no = CType(ob,melredor.DD.Employee.Employees).__primarykey then
				haschanged = False
			else
				_rep2no = Convert.toInt32(CType(ob,melredor.DD.Employee.Employees).__primarykey)
				haschanged = True
			End If
		End If
		If haschanged then PropertyHasChanged("rep2no")
	End Sub
	''' <summary>
	''' Nullable employee key with no summary; it behaves like repno: 0 maps to Nothing, the key is
	''' checked against employees, and the _Employee cache is cleared on change.
	''' </summary>
	Private _employeeno as System.Nullable(Of Integer )
    <DataMember()>
    Public Overridable Property employeeno() As System.Nullable(Of Integer )
	Get
		return _employeeno
	End Get 
	Set(value As System.Nullable(Of Integer) )
		Dim haschanged As Boolean = false
		If Value = 0 then Value = nothing
		Value = PropertyModify("employeeno",Value)
		If Value.HasValue = false then
			if _employeeno.HasValue then haschanged = true
		Elseif not Value.Equals(_employeeno) then 
			haschanged = true
		End If
		If haschanged then
			' Existence is checked only with a context that is not loading and with
			' __checkForeignExists on.
			if not _ddx is nothing andalso Value.HasValue andalso (_ddx._loading = false And __checkForeignExists) Then
				if Not _ddx.Exists(Of Global.melredor.Employee.Employees)(Value) Then
					Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Qu_Sales_Order]", Value))
				End If
			End If
			' Drops the cached employee before the key changes.
			_Employee = nothing
			_employeeno = Value
			PropertyHasChanged("employeeno")
		End If
	End Set
   End Property

   ''' <summary>
   ''' Returns Nothing when no employee is set.
   ''' </summary>
   Public ReadOnly Property employeeno_NiceID() As String
	Get
	 If employeeno.HasValue = False Then Return Nothing
	 Return employeeno.ToString
	End Get
   End Property
	Private _Employee As Global.melredor.Employee.Employees = Nothing

	''' <summary>
    ''' Loads the related Employee object from database.
    ''' </summary>
	<System.ComponentModel.Browsable(true)> _
	<IgnoreDataMember> _
    <Newtonsoft.Json.JsonIgnore()> _
    Public Overridable ReadOnly Property Employee As Global.melredor.Employee.Employees
		Get
			' No key gives Nothing; an empty cache is loaded under __AutoLoad or the getter
			' throws.
			If _employeeno.HasValue = False Then Return Nothing
			If _Employee is nothing Then
				if __AutoLoad then
					Call loadEmployee()
				Else
					Throw New Exception("Attempted to access Employee before calling loadEmployee [EMPLOYEES]")
				End If
			End If
			Return _Employee
		End Get
	End Property

	Public Function isloadedEmployee() As Boolean
		if _Employee is nothing then return false
		return true
	End Function

	Public Sub unloadEmployee()
		_Employee = nothing
	End Sub

	''' <summary>
	''' Loads the employee for employeeno, by Load or LoadCached depending on cached.
	''' </summary>
	Public Sub loadEmployee(Optional reload As Boolean = False, Optional cached As Boolean = false)
		Dim ctx = _ddx
		If ctx is nothing then
			if __AutoLoad then Return
		 	Throw New Exception("_ddx DataContext not set - loadEmployee")
		End If
		If _employeeno.HasValue = false Then
			_Employee = nothing
			return
		End If
		' A cached employee under the current key is reused unless reload is True.
		If not _Employee is nothing andalso not reload andalso _Employee.__primarykey=_employeeno then Return
		If cached then
			_Employee = ctx.LoadCached(Of Global.melredor.Employee.Employees)(_employeeno)
		Else
			_Employee = ctx.Load(Of Global.melredor.Employee.Employees)(_employeeno)
		End If
	End Sub

	''' <summary>
	''' Copies the object's key into employeeno directly and raises notification under employeeno
	''' when it changed.
	''' </summary>
	Public Sub setEmployee(ob as Global.melredor.Employee.Employees)
		Dim haschanged As Boolean
		if isloadedEmployee()  then
			If Not Employee is ob Then 
				haschanged = True
			Else
				haschanged = False
			End If
		else
			haschanged = True
		End if
		_Employee = ob
		if ob Is nothing then
			_employeeno = nothing
		Else
			' The same key as before means no change, whatever instance is passed.
			if _employeeno.HasValue andalso _employeeno = CType(ob,melredor.DD.Employee.Employees).__primarykey then
				haschanged = False
			else
				_employeeno = Convert.toInt32(CType(ob,melredor.DD.Employee.Employees).__primarykey)
				haschanged = True
			End If
		End If
		If haschanged then PropertyHasChanged("employeeno")
	End Sub
	''' <summary>
	''' Plain flag; because a Boolean cannot be null, the only change is a flip between True and
	''' False.
	''' </summary>
	Private _can_be_fulfilled as Boolean 
    ''' <summary>
    ''' Determine whether the sales order can be marked as fulfilled
    ''' </summary>
    <DataMember()>
    Public Overridable Property can_be_fulfilled() As Boolean
	Get
		return _can_be_fulfilled
	End Get 
	Set(value As Boolean)
		Dim haschanged As Boolean = false
		Value = PropertyModify("can_be_fulfilled",Value)
		' Setting the current value again raises no notification.
		If _can_be_fulfilled <> Value then haschanged = true
		If haschanged then
			_can_be_fulfilled = Value
			PropertyHasChanged("can_be_fulfilled")
		End If
	End Set
   End Property

	''' <summary>
	''' Plain flag handled like can_be_fulfilled: PropertyModify first, then notification only on a
	''' flip.
	''' </summary>
	Private _is_complete as Boolean 
    ''' <summary>
    ''' Determine whether the sales order is fully completed.
    ''' </summary>
    <DataMember()>
    Public Overridable Property is_complete() As Boolean
	Get
		return _is_complete
	End Get 
	Set(value As Boolean)
		Dim haschanged As Boolean = false
		Value = PropertyModify("is_complete",Value)
		If _is_complete <> Value then haschanged = true
		If haschanged then
			_is_complete = Value
			PropertyHasChanged("is_complete")
		End If
	End Set
   End Property

	''' <summary>
	''' Nullable key into the status table; the setter stores 0 as Nothing.
	''' </summary>
	Private _salesorderstatusno as System.Nullable(Of Integer )
    ''' <summary>
    ''' Current set  status as set by user.
    ''' </summary>
    <DataMember()>
    Public Overridable Property salesorderstatusno() As System.Nullable(Of Integer )
	Get
		return _salesorderstatusno
	End Get 
	Set(value As System.Nullable(Of Integer) )
		Dim haschanged As Boolean = false
		' Nothing passes through because comparing a null value with 0 is not true.
		If Value = 0 then Value = nothing
		Value = PropertyModify("salesorderstatusno",Value)
		If Value.HasValue = false then
			if _salesorderstatusno.HasValue then haschanged = true
		Elseif not Value.Equals(_salesorderstatusno) then 
			haschanged = true
		End If
		If haschanged then
			if not _ddx is nothing andalso Value.HasValue andalso (_ddx._loading = false And __checkForeignExists) Then
				' Checked against Qu_Sales_Order_Status in the Quote namespace; the message names
				' QU_SALES_ORDER_STATUS.
				if Not _ddx.Exists(Of Global.melredor.Quote.Qu_Sales_Order_Status)(Value) Then
					Throw New DatabaseNotFoundException(String.Format("QU_SALES_ORDER_STATUS #{0} Does Not Exist In Database [Qu_Sales_Order]", Value))
				End If
			End If
			' Clears the cached status so that Salesorderstatus reloads for the new number.
			_Salesorderstatus = nothing
			_salesorderstatusno = Value
			PropertyHasChanged("salesorderstatusno")
		End If
	End Set
   End Property

   ''' <summary>
   ''' Returns Nothing when no status is set.
   ''' </summary>
   Public ReadOnly Property salesorderstatusno_NiceID() As String
	Get
	 If salesorderstatusno.HasValue = False Then Return Nothing
	 Return salesorderstatusno.ToString
	End Get
   End Property
	Private _Salesorderstatus As Global.melredor.Quote.Qu_Sales_Order_Status = Nothing

	''' <summary>
    ''' Loads the related Salesorderstatus object from database.
    ''' </summary>
	<System.ComponentModel.Browsable(true)> _
    <Newtonsoft.Json.JsonIgnore()> _
    <IgnoreDataMember> _
    Public Overridable ReadOnly Property Salesorderstatus As Global.melredor.Quote.Qu_Sales_Order_Status
		Get
			' Follows the same lazy rule as the other related records, throwing when __AutoLoad is
			' off and nothing is cached.
			If _salesorderstatusno.HasValue = False Then Return Nothing
			If _Salesorderstatus is nothing Then
				if __AutoLoad then
					Call loadSalesorderstatus()
				Else
					Throw New Exception("Attempted to access Salesorderstatus before calling loadSalesorderstatus [QU_SALES_ORDER_STATUS]")
				End If
			End If
			Return _Salesorderstatus
		End Get
	End Property

	''' <summary>
	''' Reports only whether a status object is cached.
	''' </summary>
	Public Function isloadedSalesorderstatus() As Boolean
		if _Salesorderstatus is nothing then return false
		return true
	End Function

	Public Sub unloadSalesorderstatus()
		_Salesorderstatus = nothing
	End Sub

	''' <summary>
	''' Loads the status record; a null key clears the cache and returns.
	''' </summary>
	Public Sub loadSalesorderstatus(Optional reload As Boolean = False, Optional cached As Boolean = false)
		Dim ctx = _ddx
		If ctx is nothing then
			if __AutoLoad then Return
		 	Throw New Exception("_ddx DataContext not set - loadSalesorderstatus")
		End If
		If _salesorderstatusno.HasValue = false Then
			_Salesorderstatus = nothing
			return
		End If
		' Skips the query when the cached status already has this key.
		If not _Salesorderstatus is nothing andalso not reload andalso _Salesorderstatus.__primarykey=_salesorderstatusno then Return
		If cached then
			_Salesorderstatus = ctx.LoadCached(Of Global.melredor.Quote.Qu_Sales_Order_Status)(_salesorderstatusno)
		Else
			_Salesorderstatus = ctx.Load(Of Global.melredor.Quote.Qu_Sales_Order_Status)(_salesorderstatusno)
		End If
	End Sub

	''' <summary>
	''' Links a status by object and stores its key in salesorderstatusno without the setter's
	''' existence check.
	''' </summary>
	Public Sub setSalesorderstatus(ob as Global.melredor.Quote.Qu_Sales_Order_Status)
		Dim haschanged As Boolean
		if isloadedSalesorderstatus()  then
			If Not Salesorderstatus is ob Then 
				haschanged = True
			Else
				haschanged = False
			End If
		else
			haschanged = True
		End if
		_Salesorderstatus = ob
		if ob Is nothing then
			_salesorderstatusno = nothing
		Else
			' Equal keys suppress notification even for a new instance.
			if _salesorderstatusno.HasValue andalso _salesorderstatusno = CType(ob,melredor.DD.Quote.Qu_Sales_Order_Status).__primarykey then
				haschanged = False
			else
				_salesorderstatusno = Convert.toInt32(CType(ob,melredor.DD.Quote.Qu_Sales_Order_Status).__primarykey)
				haschanged = True
			End If
		End If
		If haschanged then PropertyHasChanged("salesorderstatusno")
	End Sub
	''' <summary>
	''' Nullable key into the second status table, Qu_Sales_Order_Status2; 0 becomes Nothing.
	''' </summary>
	Private _status2no as System.Nullable(Of Integer )
    ''' <summary>
    ''' Cuurent status says if it has been exported.
    ''' </summary>
    <DataMember()>
    Public Overridable Property status2no() As System.Nullable(Of Integer )
	Get
		return _status2no
	End Get 
	Set(value As System.Nullable(Of Integer) )
		Dim haschanged As Boolean = false
		If Value = 0 then Value = nothing
		Value = PropertyModify("status2no",Value)
		If Value.HasValue = false then
			if _status2no.HasValue then haschanged = true
		Elseif not Value.Equals(_status2no) then 
			haschanged = true
		End If
		If haschanged then
			if not _ddx is nothing andalso Value.HasValue andalso (_ddx._loading = false And __checkForeignExists) Then
				' Checked under the same conditions as the other keys; the message names
				' QU_SALES_ORDER_STATUS2.
				if Not _ddx.Exists(Of Global.melredor.Quote.Qu_Sales_Order_Status2)(Value) Then
					Throw New DatabaseNotFoundException(String.Format("QU_SALES_ORDER_STATUS2 #{0} Does Not Exist In Database [Qu_Sales_Order]", Value))
				End If
			End If
			' Drops the cached Status2 before the key changes.
			_Status2 = nothing
			_status2no = Value
			PropertyHasChanged("status2no")
		End If
	End Set
   End Property

   ''' <summary>
   ''' Returns Nothing when no second status is set.
   ''' </summary>
   Public ReadOnly Property status2no_NiceID() As String
	Get
	 If status2no.HasValue = False Then Return Nothing
	 Return status2no.ToString
	End Get
   End Property
	Private _Status2 As Global.melredor.Quote.Qu_Sales_Order_Status2 = Nothing

	''' <summary>
    ''' Loads the related Status2 object from database.
    ''' </summary>
	<System.ComponentModel.Browsable(true)> _
	<IgnoreDataMember> _
    <Newtonsoft.Json.JsonIgnore()> _
    Public Overridable ReadOnly Property Status2 As Global.melredor.Quote.Qu_Sales_Order_Status2
		Get
			' No key gives Nothing; otherwise it loads under __AutoLoad or throws.
			If _status2no.HasValue = False Then Return Nothing
			If _Status2 is nothing Then
				if __AutoLoad then
					Call loadStatus2()
				Else
					Throw New Exception("Attempted to access Status2 before calling loadStatus2 [QU_SALES_ORDER_STATUS2]")
				End If
			End If
			Return _Status2
		End Get
	End Property

	Public Function isloadedStatus2() As Boolean
		if _Status2 is nothing then return false
		return true
	End Function

	Public Sub unloadStatus2()
		_Status2 = nothing
	End Sub

	''' <summary>
	''' Loads the second status with Load or LoadCached; a missing context throws unless __AutoLoad
	''' is on.
	''' </summary>
	Public Sub loadStatus2(Optional reload As Boolean = False, Optional cached As Boolean = false)
		Dim ctx = _ddx
		If ctx is nothing then
			if __AutoLoad then Return
		 	Throw New Exception("_ddx DataContext not set - loadStatus2")
		End If
		If _status2no.HasValue = false Then
			_Status2 = nothing
			return
		End If
		' Keeps the cached Status2 when its key matches and reload is False.
		If not _Status2 is nothing andalso not reload andalso _Status2.__primarykey=_status2no then Return
		If cached then
			_Status2 = ctx.LoadCached(Of Global.melredor.Quote.Qu_Sales_Order_Status2)(_status2no)
		Else
			_Status2 = ctx.Load(Of Global.melredor.Quote.Qu_Sales_Order_Status2)(_status2no)
		End If
	End Sub

	''' <summary>
	''' Object-based link for the second status; notification is raised under status2no.
	''' </summary>
	Public Sub setStatus2(ob as Global.melredor.Quote.Qu_Sales_Order_Status2)
		Dim haschanged As Boolean
		if isloadedStatus2()  then
			If Not Status2 is ob Then 
				haschanged = True
			Else
				haschanged = False
			End If
		else
			haschanged = True
		End if
		_Status2 = ob
		if ob Is nothing then
			_status2no = nothing
		Else
			' The same key as stored means no notification.
			if _status2no.HasValue andalso _status2no = CType(ob,melredor.DD.Quote.Qu_Sales_Order_Status2).__primarykey then
				haschanged = False
			else
				_status2no = Convert.toInt32(CType(ob,melredor.DD.Quote.Qu_Sales_Order_Status2).__primarykey)
				haschanged = True
			End If
		End If
		If haschanged then PropertyHasChanged("status2no")
	End Sub
	''' <summary>
	''' Free note text; no length limit is applied here, unlike paytype or the contact fields.
	''' </summary>
	Private _note as String 
    ''' <summary>
    ''' Note Reguarding sales order.
    ''' </summary>
    <DataMember()>
    Public Overridable Property note() As String
	Get
		return _note
	End Get 
	Set(value As String)
		Dim haschanged As Boolean = false
		' PropertyModify is the only step before comparison, so the text is stored as returned.
		Value = PropertyModify("note",Value)
		If value is nothing then
			' Nothing over a stored note is a change; Nothing over Nothing is silent.
			if not _note is nothing then haschanged = true
		Elseif not value.Equals(_note) then 
			haschanged = true
		End If
		If haschanged then
			_note = Value
			PropertyHasChanged("note")
		End If
	End Set
   End Property

	''' <summary>
	''' Amount excluding VAT, kept within the bounds that MinValuePrecisionScale and
	''' MaxValuePrecisionScale give for precision 12, scale 2.
	''' </summary>
	Private _total_exc as Decimal 
    ''' <summary>
    ''' Total Excluding Vat
    ''' </summary>
    <DataMember()>
    Public Overridable Property total_exc() As Decimal
	Get
		return _total_exc
	End Get 
	Set(value As Decimal)
		Dim haschanged As Boolean = false
		' Clamping applies only when there is no context or it is not loading; while the context
		' loads, an out-of-range value is stored as given.
		If value > MaxValuePrecisionScale(12,2) Then 
			if _ddx is nothing OrElse Not _ddx._loading then
				value = MaxValuePrecisionScale(12,2)
			End If
		End If
		' The lower bound follows the same rule, so a negative amount below the 12,2 minimum is
		' raised to it outside a load.
		If value < MinValuePrecisionScale(12,2) Then 
			if _ddx is nothing OrElse Not _ddx._loading then
				value = MinValuePrecisionScale(12,2)
			End If
		End If
		' PropertyModify runs after clamping, so it sees the clamped value, and its result is not
		' clamped again.
		Value = PropertyModify("total_exc",Value)
		' Decimal equality ignores trailing zeros, so 10.5 over 10.50 is not a change.
		If _total_exc <> Value then haschanged = true
		If haschanged then
			_total_exc = Value
			PropertyHasChanged("total_exc")
		End If
	End Set
   End Property

	''' <summary>
	''' Amount including VAT, with the same 12,2 clamping and loading exception as total_exc.
	''' </summary>
	Private _total_inc as Decimal 
    ''' <summary>
    ''' Total Including VAT
    ''' </summary>
    <DataMember()>
    Public Overridable Property total_inc() As Decimal
	Get
		return _total_inc
	End Get 
	Set(value As Decimal)
		Dim haschanged As Boolean = false
		' Over the maximum and not loading: the value becomes the 12,2 maximum before any
		' comparison.
		If value > MaxValuePrecisionScale(12,2) Then 
			if _ddx is nothing OrElse Not _ddx._loading then
				value = MaxValuePrecisionScale(12,2)
			End If
		End If
		If value < MinValuePrecisionScale(12,2) Then 
			if _ddx is nothing OrElse Not _ddx._loading then
				value = MinValuePrecisionScale(12,2)
			End If
		End If
		Value = PropertyModify("total_inc",Value)
		' Notification only when the clamped, modified amount differs from the stored one.
		If _total_inc <> Value then haschanged = true
		If haschanged then
			_total_inc = Value
			PropertyHasChanged("total_inc")
		End If
	End Set
   End Property

	''' <summary>
	''' VAT amount, clamped to the same 12,2 range; the setter does not check it against the two
	''' totals.
	''' </summary>
	Private _vat_amount as Decimal 
    ''' <summary>
    ''' Vat amount
    ''' </summary>
    <DataMember()>
    Public Overridable Property vat_amount() As Decimal
	Get
		return _vat_amount
	End Get 
	Set(value As Decimal)
		Dim haschanged As Boolean = false
		' Clamping is skipped during a context load, so loaded values outside the range keep their
		' size.
		If value > MaxValuePrecisionScale(12,2) Then 
			if _ddx is nothing OrElse Not _ddx._loading then
				value = MaxValuePrecisionScale(12,2)
			End If
		End If
		If value < MinValuePrecisionScale(12,2) Then 
			if _ddx is nothing OrElse Not _ddx._loading then
				value = MinValuePrecisionScale(12,2)
			End If
		End If
		Value = PropertyModify("vat_amount",Value)
		If _vat_amount <> Value then haschanged = true
		If haschanged then
			_vat_amount = Value
			PropertyHasChanged("vat_amount")
		End If
	End Set
   End Property

	''' <summary>
	''' Nullable branch key; 0 becomes Nothing and the branch is checked against C_BRANCHES.
	''' </summary>
	Private _branchno as System.Nullable(Of Integer )
    ''' <summary>
    ''' Branch number where the customer is assigned to
    ''' </summary>
    <DataMember()>
    Public Overridable Property branchno() As System.Nullable(Of Integer )
	Get
		return _branchno
	End Get 
	Set(value As System.Nullable(Of Integer) )
		Dim haschanged As Boolean = false
		If Value = 0 then Value = nothing
		Value = PropertyModify("branchno",Value)
		If Value.HasValue = false then
			if _branchno.HasValue then haschanged = true
		Elseif not Value.Equals(_branchno) then 
			haschanged = true
		End If
		If haschanged then
			' The existence check runs only with a context that is not loading, with
			' __checkForeignExists on and a key set.
			if not _ddx is nothing andalso Value.HasValue andalso (_ddx._loading = false And __checkForeignExists) Then
				if Not _ddx.Exists(Of Global.melredor.Common.C_Branches)(Value) Then
					Throw New DatabaseNotFoundException(String.Format("C_BRANCHES #{0} Does Not Exist In Database [Qu_Sales_Order]", Value))
				End If
			End If
			' Clears the cached Branch so it reloads for the new key.
			_Branch = nothing
			_branchno = Value
			PropertyHasChanged("branchno")
		End If
	End Set
   End Property

   ''' <summary>
   ''' Returns Nothing when no branch is set.
   ''' </summary>
   Public ReadOnly Property branchno_NiceID() As String
	Get
	 If branchno.HasValue = False Then Return Nothing
	 Return branchno.ToString
	End Get
   End Property
	Private _Branch As Global.melredor.Common.C_Branches = Nothing

	''' <summary>
    ''' Loads the related Branch object from database.
    ''' </summary>
	<System.ComponentModel.Browsable(true)> _
    <Newtonsoft.Json.JsonIgnore()> _
    <IgnoreDataMember> _
    Public Overridable ReadOnly Property Branch As Global.melredor.Common.C_Branches
		Get
			' No key gives Nothing; an empty cache is loaded under __AutoLoad or the getter
			' throws.
			If _branchno.HasValue = False Then Return Nothing
			If _Branch is nothing Then
				if __AutoLoad then
					Call loadBranch()
				Else
					Throw New Exception("Attempted to access Branch before calling loadBranch [C_BRANCHES]")
				End If
			End If
			Return _Branch
		End Get
	End Property

	Public Function isloadedBranch() As Boolean
		if _Branch is nothing then return false
		return true
	End Function

	Public Sub unloadBranch()
		_Branch = nothing
	End Sub

	''' <summary>
	''' Loads the branch record for branchno with Load or LoadCached.
	''' </summary>
	Public Sub loadBranch(Optional reload As Boolean = False, Optional cached As Boolean = false)
		Dim ctx = _ddx
		If ctx is nothing then
			if __AutoLoad then Return
		 	Throw New Exception("_ddx DataContext not set - loadBranch")
		End If
		If _branchno.HasValue = false Then
			_Branch = nothing
			return
		End If
		' A cached branch with the same key is reused unless reload is True.
		If not _Branch is nothing andalso not reload andalso _Branch.__primarykey=_branchno then Return
		If cached then
			_Branch = ctx.LoadCached(Of Global.melredor.Common.C_Branches)(_branchno)
		Else
			_Branch = ctx.Load(Of Global.melredor.Common.C_Branches)(_branchno)
		End If
	End Sub

	''' <summary>
	''' Links a branch by object and writes its key into branchno directly.
	''' </summary>
	Public Sub setBranch(ob as Global.melredor.Common.C_Branches)
		Dim haschanged As Boolean
		if isloadedBranch()  then
			If Not Branch is ob Then 
				haschanged = True
			Else
				haschanged = False
			End If
		else
			haschanged = True
		End if
		_Branch = ob
		if ob Is nothing then
			_branchno = nothing
		Else
			' Equal keys suppress notification.
			if _branchno.HasValue andalso _branchno = CType(ob,melredor.DD.Common.C_Branches).__primarykey then
				haschanged = False
			else
				_branchno = Convert.toInt32(CType(ob,melredor.DD.Common.C_Branches).__primarykey)
				haschanged = True
			End If
		End If
		If haschanged then PropertyHasChanged("branchno")
	End Sub
	''' <summary>
	''' Contact number as text; the setter keeps at most 200 characters.
	''' </summary>
	Private _contact_number as String 
    ''' <summary>
    ''' Contact number at time of sales order
    ''' </summary>
    <DataMember()>
    Public Overridable Property contact_number() As String
	Get
		return _contact_number
	End Get 
	Set(value As String)
		Dim haschanged As Boolean = false
		' A 250-character value keeps its first 200 and always counts as a change.
		if not value is nothing andalso value.length > 200 then
			value = value.substring(0,200)
			haschanged = true
		end if
		Value = PropertyModify("contact_number",Value)
		If value is nothing then
			if not _contact_number is nothing then haschanged = true
		Elseif not value.Equals(_contact_number) then 
			haschanged = true
		End If
		If haschanged then
			_contact_number = Value
			PropertyHasChanged("contact_number")
		End If
	End Set
   End Property

	''' <summary>
	''' Contact email text; like contact_number, it is cut to 200 characters before PropertyModify.
	''' </summary>
	Private _contact_email as String 
    ''' <summary>
    ''' Contact email at time of sales order
    ''' </summary>
    <DataMember()>
    Public Overridable Property contact_email() As String
	Get
		return _contact_email
	End Get 
	Set(value As String)
		Dim haschanged As Boolean = false
		' Truncation marks a change even when the cut text matches the stored email.
		if not value is nothing andalso value.length > 200 then
			value = value.substring(0,200)
			haschanged = true
		end if
		Value = PropertyModify("contact_email",Value)
		If value is nothing then
			if not _contact_email is nothing then haschanged = true
		Elseif not value.Equals(_contact_email) then 
			haschanged = true
		End If
		If haschanged then
			_contact_email = Value
			PropertyHasChanged("contact_email")
		End If
	End Set
   End Property

	''' <summary>
	''' Contact name text, cut to 200 characters.
	''' </summary>
	Private _contact_name as String 
    ''' <summary>
    ''' Contact name at time of sales order
    ''' </summary>
    <DataMember()>
    Public Overridable Property contact_name() As String
	Get
		return _contact_name
	End Get 
	Set(value As String)
		Dim haschanged As Boolean = false
		' A 201-character name loses its last character.
		if not value is nothing andalso value.length > 200 then
			value = value.substring(0,200)
			haschanged = true
		end if
		Value = PropertyModify("contact_name",Value)
		If value is nothing then
			if not _contact_name is nothing then haschanged = true
		Elseif not value.Equals(_contact_name) then 
			haschanged = true
		End If
		If haschanged then
			_contact_name = Value
			PropertyHasChanged("contact_name")
		End If
	End Set
   End Property

	''' <summary>
	''' Customer address text; no length limit is applied in the setter.
	''' </summary>
	Private _customer_address as String 
    ''' <summary>
    ''' Customer address at time of sales order
    ''' </summary>
    <DataMember()>
    Public Overridable Property customer_address() As String
	Get
		return _customer_address
	End Get 
	Set(value As String)
		Dim haschanged As Boolean = false
		' Only PropertyModify can alter the text before the ordinal comparison.
		Value = PropertyModify("customer_address",Value)
		If value is nothing then
			if not _customer_address is nothing then haschanged = true
		Elseif not value.Equals(_customer_address) then 
			haschanged = true
		End If
		If haschanged then
			_customer_address = Value
			PropertyHasChanged("customer_address")
		End If
	End Set
   End Property

	''' <summary>
	''' Plain flag; notification only when it flips.
	''' </summary>
	Private _is_confirmed as Boolean 
    ''' <summary>
    ''' Sales order confirmation by customer
    ''' </summary>
    <DataMember()>
    Public Overridable Property is_confirmed() As Boolean
	Get
		return _is_confirmed
	End Get 
	Set(value As Boolean)
		Dim haschanged As Boolean = false
		Value = PropertyModify("is_confirmed",Value)
		If _is_confirmed <> Value then haschanged = true
		If haschanged then
			_is_confirmed = Value
			PropertyHasChanged("is_confirmed")
		End If
	End Set
   End Property

	''' <summary>
	''' Plain flag handled the same way; a repeated True or False is silent.
	''' </summary>
	Private _is_cancelled as Boolean 
    ''' <summary>
    ''' Determine whether the Sales order is cancelled
    ''' </summary>
    <DataMember()>
    Public Overridable Property is_cancelled() As Boolean
	Get
		return _is_cancelled
	End Get 
	Set(value As Boolean)
		Dim haschanged As Boolean = false
		Value = PropertyModify("is_cancelled",Value)
		If _is_cancelled <> Value then haschanged = true
		If haschanged then
			_is_cancelled = Value
			PropertyHasChanged("is_cancelled")
		End If
	End Set
   End Property

	''' <summary>
	''' Nullable follow-up date, compared with time included.
	''' </summary>
	Private _followupdate as System.Nullable(Of Date )
    ''' <summary>
    ''' Follow Up Date
    ''' </summary>
    <DataMember()>
    Public Overridable Property followupdate() As System.Nullable(Of Date )
	Get
		return _followupdate
	End Get 
	Set(value As System.Nullable(Of Date) )
		Dim haschanged As Boolean = false
		Value = PropertyModify("followupdate",Value)
		If Value.HasValue = false then
			if _followupdate.HasValue then haschanged = true
		Elseif not Value.Equals(_followupdate) then 
			haschanged = true
		End If
		If haschanged then
			_followupdate = Value
			PropertyHasChanged("followupdate")
		End If
	End Set
   End Property

	''' <summary>
	''' Nullable key of the quote this order came from; 0 becomes Nothing.
	''' </summary>
	Private _quoteno as System.Nullable(Of Integer )
    ''' <summary>
    ''' Quote number which the sales order is from
    ''' </summary>
    <DataMember()>
    Public Overridable Property quoteno() As System.Nullable(Of Integer )
	Get
		return _quoteno
	End Get 
	Set(value As System.Nullable(Of Integer) )
		Dim haschanged As Boolean = false
		If Value = 0 then Value = nothing
		Value = PropertyModify("quoteno",Value)
		If Value.HasValue = false then
			if _quoteno.HasValue then haschanged = true
		Elseif not Value.Equals(_quoteno) then 
			haschanged = true
		End If
		If haschanged then
			' Checked against the Quote table under the usual context, loading and
			' __checkForeignExists conditions.
			if not _ddx is nothing andalso Value.HasValue andalso (_ddx._loading = false And __checkForeignExists) Then
				if Not _ddx.Exists(Of Global.melredor.Quote.Quote)(Value) Then
					Throw New DatabaseNotFoundException(String.Format("QUOTE #{0} Does Not Exist In Database [Qu_Sales_Order]", Value))
				End If
			End If
			' Drops the cached Quote so it reloads for the new key.
			_Quote = nothing
			_quoteno = Value
			PropertyHasChanged("quoteno")
		End If
	End Set
   End Property

   ''' <summary>
   ''' Returns Nothing when no quote is linked.
   ''' </summary>
   Public ReadOnly Property quoteno_NiceID() As String
	Get
	 If quoteno.HasValue = False Then Return Nothing
	 Return quoteno.ToString
	End Get
   End Property
	Private _Quote As Global.melredor.Quote.Quote = Nothing

	''' <summary>
    ''' Loads the related Quote object from database.
    ''' </summary>
	<System.ComponentModel.Browsable(true)> _
    <Newtonsoft.Json.JsonIgnore()> _
    <IgnoreDataMember> _
    Public Overridable ReadOnly Property Quote As Global.melredor.Quote.Quote
		Get
			' No key gives Nothing; an empty cache loads under __AutoLoad or the getter throws.
			If _quoteno.HasValue = False Then Return Nothing
			If _Quote is nothing Then
				if __AutoLoad then
					Call loadQuote()
				Else
					Throw New Exception("Attempted to access Quote before calling loadQuote [QUOTE]")
				End If
			End If
			Return _Quote
		End Get
	End Property

	Public Function isloadedQuote() As Boolean
		if _Quote is nothing then return false
		return true
	End Function

	Public Sub unloadQuote()
		_Quote = nothing
	End Sub

	''' <summary>
	''' Loads the quote record with Load or LoadCached; a null key clears the cache without a query.
	''' </summary>
	Public Sub loadQuote(Optional reload As Boolean = False, Optional cached As Boolean = false)
		Dim ctx = _ddx
		If ctx is nothing then
			if __AutoLoad then Return
		 	Throw New Exception("_ddx DataContext not set - loadQuote")
		End If
		If _quoteno.HasValue = false Then
			_Quote = nothing
			return
		End If
		' Skips the query when the cached quote already has this key.
		If not _Quote is nothing andalso not reload andalso _Quote.__primarykey=_quoteno then Return
		If cached then
			_Quote = ctx.LoadCached(Of Global.melredor.Quote.Quote)(_quoteno)
		Else
			_Quote = ctx.Load(Of Global.melredor.Quote.Quote)(_quoteno)
		End If
	End Sub

	''' <summary>
	''' Links a quote by object and stores its key in quoteno without the existence check.
	''' </summary>
	Public Sub setQuote(ob as Global.melredor.Quote.Quote)
		Dim haschanged As Boolean
		if isloadedQuote()  then
			If Not Quote is ob Then 
				haschanged = True
			Else
				haschanged = False
			End If
		else
			haschanged = True
		End if
		_Quote = ob
		if ob Is nothing then
			_quoteno = nothing
		Else
			' Equal keys mean no notification.
			if _quoteno.HasValue andalso _quoteno = CType(ob,melredor.DD.Quote.Quote).__primarykey then
				haschanged = False
			else
				_quoteno = Convert.toInt32(CType(ob,melredor.DD.Quote.Quote).__primarykey)
				haschanged = True
			End If
		End If
		If haschanged then PropertyHasChanged("quoteno")
	End Sub
	''' <summary>
	''' Nullable arrival date, stored as given and compared with time included.
	''' </summary>
	Private _estimated_time_arrival as System.Nullable(Of Date )
    ''' <summary>
    ''' ETA for sending out items
    ''' </summary>
    <DataMember()>
    Public Overridable Property estimated_time_arrival() As System.Nullable(Of Date )
	Get
		return _estimated_time_arrival
	End Get 
	Set(value As System.Nullable(Of Date) )
		Dim haschanged As Boolean = false
		Value = PropertyModify("estimated_time_arrival",Value)
		If Value.HasValue = false then
			if _estimated_time_arrival.HasValue then haschanged = true
		Elseif not Value.Equals(_estimated_time_arrival) then 
			haschanged = true
		End If
		If haschanged then
			_estimated_time_arrival = Value
			PropertyHasChanged("estimated_time_arrival")
		End If
	End Set
   End Property

	''' <summary>
	''' Plain flag; notification only when it flips.
	''' </summary>
	Private _is_print_proforma as Boolean 
    ''' <summary>
    ''' Indicates whether the sales order should print proforma invoice on dispatch note
    ''' </summary>
    <DataMember()>
    Public Overridable Property is_print_proforma() As Boolean
	Get
		return _is_print_proforma
	End Get 
	Set(value As Boolean)
		Dim haschanged As Boolean = false
		Value = PropertyModify("is_print_proforma",Value)
		If _is_print_proforma <> Value then haschanged = true
		If haschanged then
			_is_print_proforma = Value
			PropertyHasChanged("is_print_proforma")
		End If
	End Set
   End Property

	''' <summary>
	''' Plain flag handled like the others, with no check against any stock data.
	''' </summary>
	Private _has_stock_allocated as Boolean 
    ''' <summary>
    ''' Indicates whether the sales order has allocated stock
    ''' </summary>
    <DataMember()>
    Public Overridable Property has_stock_allocated() As Boolean
	Get
		return _has_stock_allocated
	End Get 
	Set(value As Boolean)
		Dim haschanged As Boolean = false
		Value = PropertyModify("has_stock_allocated",Value)
		If _has_stock_allocated <> Value then haschanged = true
		If haschanged then
			_has_stock_allocated = Value
			PropertyHasChanged("has_stock_allocated")
		End If
	End Set
   End Property

	''' <summary>
	''' Nullable tax system key; 0 becomes Nothing, and the key is checked against C_TAX_SYSTEM.
	''' </summary>
	Private _taxsystemno as System.Nullable(Of Integer )
    ''' <summary>
    ''' Tax system number defines VAT and sales tax settings
    ''' </summary>
    <DataMember()>
    Public Overridable Property taxsystemno() As System.Nullable(Of Integer )
	Get
		return _taxsystemno
	End Get 
	Set(value As System.Nullable(Of Integer) )
		Dim haschanged As Boolean = false
		If Value = 0 then Value = nothing
		Value = PropertyModify("taxsystemno",Value)
		If Value.HasValue = false then
			if _taxsystemno.HasValue then haschanged = true
		Elseif not Value.Equals(_taxsystemno) then 
			haschanged = true
		End If
		If haschanged then
			' The existence check is skipped while the context is loading or when
			' __checkForeignExists is off.
			if not _ddx is nothing andalso Value.HasValue andalso (_ddx._loading = false And __checkForeignExists) Then
				if Not _ddx.Exists(Of Global.melredor.Common.C_Tax_System)(Value) Then
					Throw New DatabaseNotFoundException(String.Format("C_TAX_SYSTEM #{0} Does Not Exist In Database [Qu_Sales_Order]", Value))
				End If
			End If
			' Clears the cached Taxsystem before the key changes.
			_Taxsystem = nothing
			_taxsystemno = Value
			PropertyHasChanged("taxsystemno")
		End If
	End Set
   End Property

   ''' <summary>
   ''' Returns Nothing when no tax system is set.
   ''' </summary>
   Public ReadOnly Property taxsystemno_NiceID() As String
	Get
	 If taxsystemno.HasValue = False Then Return Nothing
	 Return taxsystemno.ToString
	End Get
   End Property
	Private _Taxsystem As Global.melredor.Common.C_Tax_System = Nothing

	''' <summary>
    ''' Loads the related Taxsystem object from database.
    ''' </summary>
	<System.ComponentModel.Browsable(true)> _
    <Newtonsoft.Json.JsonIgnore()> _
    <IgnoreDataMember> _
    Public Overridable ReadOnly Property Taxsystem As Global.melredor.Common.C_Tax_System
		Get
			' No key gives Nothing; an empty cache loads under __AutoLoad or the getter throws.
			If _taxsystemno.HasValue = False Then Return Nothing
			If _Taxsystem is nothing Then
				if __AutoLoad then
					Call loadTaxsystem()
				Else
					Throw New Exception("Attempted to access Taxsystem before calling loadTaxsystem [C_TAX_SYSTEM]")
				End If
			End If
			Return _Taxsystem
		End Get
	End Property

	Public Function isloadedTaxsystem() As Boolean
		if _Taxsystem is nothing then return false
		return true
	End Function

	Public Sub unloadTaxsystem()
		_Taxsystem = nothing
	End Sub

	''' <summary>
	''' Loads the tax system with Load or LoadCached; a missing context throws unless __AutoLoad is
	''' on.
	''' </summary>
	Public Sub loadTaxsystem(Optional reload As Boolean = False, Optional cached As Boolean = false)
		Dim ctx = _ddx
		If ctx is nothing then
			if __AutoLoad then Return
		 	Throw New Exception("_ddx DataContext not set - loadTaxsystem")
		End If
		If _taxsystemno.HasValue = false Then
			_Taxsystem = nothing
			return
		End If
		' Keeps a cached tax system under the same key unless reload is True.
		If not _Taxsystem is nothing andalso not reload andalso _Taxsystem.__primarykey=_taxsystemno then Return
		If cached then
			_Taxsystem = ctx.LoadCached(Of Global.melredor.Common.C_Tax_System)(_taxsystemno)
		Else
			_Taxsystem = ctx.Load(Of Global.melredor.Common.C_Tax_System)(_taxsystemno)
		End If
	End Sub

	''' <summary>
	''' Object-based link; the key is written to taxsystemno and notification is raised under that
	''' name.
	''' </summary>
	Public Sub setTaxsystem(ob as Global.melredor.Common.C_Tax_System)
		Dim haschanged As Boolean
		if isloadedTaxsystem()  then
			If Not Taxsystem is ob Then 
				haschanged = True
			Else
				haschanged = False
			End If
		else
			haschanged = True
		End if
		_Taxsystem = ob
		if ob Is nothing then
			_taxsystemno = nothing
		Else
			' An unchanged key suppresses notification.
			if _taxsystemno.HasValue andalso _taxsystemno = CType(ob,melredor.DD.Common.C_Tax_System).__primarykey then
				haschanged = False
			else
				_taxsystemno = Convert.toInt32(CType(ob,melredor.DD.Common.C_Tax_System).__primarykey)
				haschanged = True
			End If
		End If
		If haschanged then PropertyHasChanged("taxsystemno")
	End Sub
	''' <summary>
	''' Webshop order id text, cut to 255 characters.
	''' </summary>
	Private _webshop_order_id as String 
    ''' <summary>
    ''' Webshop order ID that given from the system
    ''' </summary>
    <DataMember()>
    Public Overridable Property webshop_order_id() As String
	Get
		return _webshop_order_id
	End Get 
	Set(value As String)
		Dim haschanged As Boolean = false
		' A 300-character id keeps its first 255 and always counts as a change.
		if not value is nothing andalso value.length > 255 then
			value = value.substring(0,255)
			haschanged = true
		end if
		Value = PropertyModify("webshop_order_id",Value)
		If value is nothing then
			if not _webshop_order_id is nothing then haschanged = true
		Elseif not value.Equals(_webshop_order_id) then 
			haschanged = true
		End If
		If haschanged then
			_webshop_order_id = Value
			PropertyHasChanged("webshop_order_id")
		End If
	End Set
   End Property

	''' <summary>
	''' Nullable date, stored as given.
	''' </summary>
	Private _webshop_updated as System.Nullable(Of Date )
    ''' <summary>
    ''' Date when webshop orders are uploaded
    ''' </summary>
    <DataMember()>
    Public Overridable Property webshop_updated() As System.Nullable(Of Date )
	Get
		return _webshop_updated
	End Get 
	Set(value As System.Nullable(Of Date) )
		Dim haschanged As Boolean = false
		Value = PropertyModify("webshop_updated",Value)
		If Value.HasValue = false then
			if _webshop_updated.HasValue then haschanged = true
		Elseif not Value.Equals(_webshop_updated) then 
			haschanged = true
		End If
		If haschanged then
			_webshop_updated = Value
			PropertyHasChanged("webshop_updated")
		End If
	End Set
   End Property

	''' <summary>
	''' Delivery address text with no length limit, distinct from the customer_delivery_addressno
	''' key further down.
	''' </summary>
	Private _customer_delivery_address as String 
    ''' <summary>
    ''' Customer delivery address for the sales order.
    ''' </summary>
    <DataMember()>
    Public Overridable Property customer_delivery_address() As String
	Get
		return _customer_delivery_address
	End Get 
	Set(value As String)
		Dim haschanged As Boolean = false
		Value = PropertyModify("customer_delivery_address",Value)
		If value is nothing then
			if not _customer_delivery_address is nothing then haschanged = true
		Elseif not value.Equals(_customer_delivery_address) then 
			haschanged = true
		End If
		If haschanged then
			_customer_delivery_address = Value
			PropertyHasChanged("customer_delivery_address")
		End If
	End Set
   End Property

	''' <summary>
	''' Tracking number text, cut to 255 characters.
	''' </summary>
	Private _customer_delivery_trackingno as String 
    ''' <summary>
    ''' Customer delivery tracking for the sales order.
    ''' </summary>
    <DataMember()>
    Public Overridable Property customer_delivery_trackingno() As String
	Get
		return _customer_delivery_trackingno
	End Get 
	Set(value As String)
		Dim haschanged As Boolean = false
		' Truncation happens before PropertyModify and sets the change flag.
		if not value is nothing andalso value.length > 255 then
			value = value.substring(0,255)
			haschanged = true
		end if
		Value = PropertyModify("customer_delivery_trackingno",Value)
		If value is nothing then
			if not _customer_delivery_trackingno is nothing then haschanged = true
		Elseif not value.Equals(_customer_delivery_trackingno) then 
			haschanged = true
		End If
		If haschanged then
			_customer_delivery_trackingno = Value
			PropertyHasChanged("customer_delivery_trackingno")
		End If
	End Set
   End Property

	''' <summary>
	''' Plain flag; notification only when it flips.
	''' </summary>
	Private _use_freehand_detail as Boolean 
    ''' <summary>
    ''' Determine whether to use freehand detail on dispatch notes
    ''' </summary>
    <DataMember()>
    Public Overridable Property use_freehand_detail() As Boolean
	Get
		return _use_freehand_detail
	End Get 
	Set(value As Boolean)
		Dim haschanged As Boolean = false
		Value = PropertyModify("use_freehand_detail",Value)
		If _use_freehand_detail <> Value then haschanged = true
		If haschanged then
			_use_freehand_detail = Value
			PropertyHasChanged("use_freehand_detail")
		End If
	End Set
   End Property

	''' <summary>
	''' Free text with no length limit in the setter.
	''' </summary>
	Private _freehand_detail_description as String 
    ''' <summary>
    ''' Freehand detail description for dispatch notes
    ''' </summary>
    <DataMember()>
    Public Overridable Property freehand_detail_description() As String
	Get
		return _freehand_detail_description
	End Get 
	Set(value As String)
		Dim haschanged As Boolean = false
		Value = PropertyModify("freehand_detail_description",Value)
		If value is nothing then
			if not _freehand_detail_description is nothing then haschanged = true
		Elseif not value.Equals(_freehand_detail_description) then 
			haschanged = true
		End If
		If haschanged then
			_freehand_detail_description = Value
			PropertyHasChanged("freehand_detail_description")
		End If
	End Set
   End Property

	''' <summary>
	''' Nullable warehouse key; 0 becomes Nothing, and the key is checked against Stock_Warehouse.
	''' </summary>
	Private _sending_warehouseno as System.Nullable(Of Integer )
    ''' <summary>
    ''' Warehouse number where the stock is sent from
    ''' </summary>
    <DataMember()>
    Public Overridable Property sending_warehouseno() As System.Nullable(Of Integer )
	Get
		return _sending_warehouseno
	End Get 
	Set(value As System.Nullable(Of Integer) )
		Dim haschanged As Boolean = false
		If Value = 0 then Value = nothing
		Value = PropertyModify("sending_warehouseno",Value)
		If Value.HasValue = false then
			if _sending_warehouseno.HasValue then haschanged = true
		Elseif not Value.Equals(_sending_warehouseno) then 
			haschanged = true
		End If
		If haschanged then
			' Checked only with a context that is not loading, with __checkForeignExists on and a
			' key set.
			if not _ddx is nothing andalso Value.HasValue andalso (_ddx._loading = false And __checkForeignExists) Then
				if Not _ddx.Exists(Of Global.melredor.Stock.Stock_Warehouse)(Value) Then
					Throw New DatabaseNotFoundException(String.Format("STOCK_WAREHOUSE #{0} Does Not Exist In Database [Qu_Sales_Order]", Value))
				End If
			End If
			' Clears only the sending warehouse cache; the packing warehouse cache is separate
			' even for the same number.
			_Sending_Warehouse = nothing
			_sending_warehouseno = Value
			PropertyHasChanged("sending_warehouseno")
		End If
	End Set
   End Property

   ''' <summary>
   ''' Returns Nothing when no sending warehouse is set.
   ''' </summary>
   Public ReadOnly Property sending_warehouseno_NiceID() As String
	Get
	 If sending_warehouseno.HasValue = False Then Return Nothing
	 Return sending_warehouseno.ToString
	End Get
   End Property
	Private _Sending_Warehouse As Global.melredor.Stock.Stock_Warehouse = Nothing

	''' <summary>
    ''' Loads the related Sending_Warehouse object from database.
    ''' </summary>
	<IgnoreDataMember> _
    <Newtonsoft.Json.JsonIgnore()> _
	<System.ComponentModel.Browsable(true)> _
    Public Overridable ReadOnly Property Sending_Warehouse As Global.melredor.Stock.Stock_Warehouse
		Get
			' No key gives Nothing; an empty cache loads under __AutoLoad or the getter throws.
			If _sending_warehouseno.HasValue = False Then Return Nothing
			If _Sending_Warehouse is nothing Then
				if __AutoLoad then
					Call loadSending_Warehouse()
				Else
					Throw New Exception("Attempted to access Sending_Warehouse before calling loadSending_Warehouse [STOCK_WAREHOUSE]")
				End If
			End If
			Return _Sending_Warehouse
		End Get
	End Property

	Public Function isloadedSending_Warehouse() As Boolean
		if _Sending_Warehouse is nothing then return false
		return true
	End Function

	Public Sub unloadSending_Warehouse()
		_Sending_Warehouse = nothing
	End Sub

	''' <summary>
	''' Loads the sending warehouse for sending_warehouseno with Load or LoadCached.
	''' </summary>
	Public Sub loadSending_Warehouse(Optional reload As Boolean = False, Optional cached As Boolean = false)
		Dim ctx = _ddx
		If ctx is nothing then
			if __AutoLoad then Return
		 	Throw New Exception("_ddx DataContext not set - loadSending_Warehouse")
		End If
		If _sending_warehouseno.HasValue = false Then
			_Sending_Warehouse = nothing
			return
		End If
		' Skips the query when the cached warehouse already has this key.
		If not _Sending_Warehouse is nothing andalso not reload andalso _Sending_Warehouse.__primarykey=_sending_warehouseno then Return
		If cached then
			_Sending_Warehouse = ctx.LoadCached(Of Global.melredor.Stock.Stock_Warehouse)(_sending_warehouseno)
		Else
			_Sending_Warehouse = ctx.Load(Of Global.melredor.Stock.Stock_Warehouse)(_sending_warehouseno)
		End If
	End Sub

	''' <summary>
	''' Links the sending warehouse by object and writes its key directly.
	''' </summary>
	Public Sub setSending_Warehouse(ob as Global.melredor.Stock.Stock_Warehouse)
		Dim haschanged As Boolean
		if isloadedSending_Warehouse()  then
			If Not Sending_Warehouse is ob Then 
				haschanged = True
			Else
				haschanged = False
			End If
		else
			haschanged = True
		End if
		_Sending_Warehouse = ob
		if ob Is nothing then
			_sending_warehouseno = nothing
		Else
			' Equal keys suppress notification.
			if _sending_warehouseno.HasValue andalso _sending_warehouseno = CType(ob,melredor.DD.Stock.Stock_Warehouse).__primarykey then
				haschanged = False
			else
				_sending_warehouseno = Convert.toInt32(CType(ob,melredor.DD.Stock.Stock_Warehouse).__primarykey)
				haschanged = True
			End If
		End If
		If haschanged then PropertyHasChanged("sending_warehouseno")
	End Sub
	''' <summary>
	''' Second warehouse key, checked against the same Stock_Warehouse table; 0 becomes Nothing.
	''' </summary>
	Private _packing_warehouseno as System.Nullable(Of Integer )
    ''' <summary>
    ''' Warehouse number where the stock is packed
    ''' </summary>
    <DataMember()>
    Public Overridable Property packing_warehouseno() As System.Nullable(Of Integer )
	Get
		return _packing_warehouseno
	End Get 
	Set(value As System.Nullable(Of Integer) )
		Dim haschanged As Boolean = false
		If Value = 0 then Value = nothing
		Value = PropertyModify("packing_warehouseno",Value)
		If Value.HasValue = false then
			if _packing_warehouseno.HasValue then haschanged = true
		Elseif not Value.Equals(_packing_warehouseno) then 
			haschanged = true
		End If
		If haschanged then
			' The existence check follows the same conditions as for sending_warehouseno.
			if not _ddx is nothing andalso Value.HasValue andalso (_ddx._loading = false And __checkForeignExists) Then
				if Not _ddx.Exists(Of Global.melredor.Stock.Stock_Warehouse)(Value) Then
					Throw New DatabaseNotFoundException(String.Format("STOCK_WAREHOUSE #{0} Does Not Exist In Database [Qu_Sales_Order]", Value))
				End If
			End If
			' Clears only the packing warehouse cache.
			_Packing_Warehouse = nothing
			_packing_warehouseno = Value
			PropertyHasChanged("packing_warehouseno")
		End If
	End Set
   End Property

   ''' <summary>
   ''' Returns Nothing when no packing warehouse is set.
   ''' </summary>
   Public ReadOnly Property packing_warehouseno_NiceID() As String
	Get
	 If packing_warehouseno.HasValue = False Then Return Nothing
	 Return packing_warehouseno.ToString
	End Get
   End Property
	Private _Packing_Warehouse As Global.melredor.Stock.Stock_Warehouse = Nothing

	''' <summary>
    ''' Loads the related Packing_Warehouse object from database.
    ''' </summary>
	<IgnoreDataMember> _
    <Newtonsoft.Json.JsonIgnore()> _
	<System.ComponentModel.Browsable(true)> _
    Public Overridable ReadOnly Property Packing_Warehouse As Global.melredor.Stock.Stock_Warehouse
		Get
			' No key gives Nothing; otherwise it loads under __AutoLoad or throws.
			If _packing_warehouseno.HasValue = False Then Return Nothing
			If _Packing_Warehouse is nothing Then
				if __AutoLoad then
					Call loadPacking_Warehouse()
				Else
					Throw New Exception("Attempted to access Packing_Warehouse before calling loadPacking_Warehouse [STOCK_WAREHOUSE]")
				End If
			End If
			Return _Packing_Warehouse
		End Get
	End Property

	Public Function isloadedPacking_Warehouse() As Boolean
		if _Packing_Warehouse is nothing then return false
		return true
	End Function

	Public Sub unloadPacking_Warehouse()
		_Packing_Warehouse = nothing
	End Sub

	''' <summary>
	''' Loads the packing warehouse, reusing a cached record under the same key unless reload is
	''' True.
	''' </summary>
	Public Sub loadPacking_Warehouse(Optional reload As Boolean = False, Optional cached As Boolean = false)
		Dim ctx = _ddx
		If ctx is nothing then
			if __AutoLoad then Return
		 	Throw New Exception("_ddx DataContext not set - loadPacking_Warehouse")
		End If
		If _packing_warehouseno.HasValue = false Then
			_Packing_Warehouse = nothing
			return
		End If
		If not _Packing_Warehouse is nothing andalso not reload andalso _Packing_Warehouse.__primarykey=_packing_warehouseno then Return
		If cached then
			_Packing_Warehouse = ctx.LoadCached(Of Global.melredor.Stock.Stock_Warehouse)(_packing_warehouseno)
		Else
			_Packing_Warehouse = ctx.Load(Of Global.melredor.Stock.Stock_Warehouse)(_packing_warehouseno)
		End If
	End Sub

	''' <summary>
	''' Object-based link for the packing warehouse; notification is raised under
	''' packing_warehouseno.
	''' </summary>
	Public Sub setPacking_Warehouse(ob as Global.melredor.Stock.Stock_Warehouse)
		Dim haschanged As Boolean
		if isloadedPacking_Warehouse()  then
			If Not Packing_Warehouse is ob Then 
				haschanged = True
			Else
				haschanged = False
			End If
		else
			haschanged = True
		End if
		_Packing_Warehouse = ob
		if ob Is nothing then
			_packing_warehouseno = nothing
		Else
			' An unchanged key suppresses notification.
			if _packing_warehouseno.HasValue andalso _packing_warehouseno = CType(ob,melredor.DD.Stock.Stock_Warehouse).__primarykey then
				haschanged = False
			else
				_packing_warehouseno = Convert.toInt32(CType(ob,melredor.DD.Stock.Stock_Warehouse).__primarykey)
				haschanged = True
			End If
		End If
		If haschanged then PropertyHasChanged("packing_warehouseno")
	End Sub
	''' <summary>
	''' Nullable project key with no summary; 0 becomes Nothing, and the key is checked against
	''' C_Projects.
	''' </summary>
	Private _projectno as System.Nullable(Of Integer )
    <DataMember()>
    Public Overridable Property projectno() As System.Nullable(Of Integer )
	Get
		return _projectno
	End Get 
	Set(value As System.Nullable(Of Integer) )
		Dim haschanged As Boolean = false
		If Value = 0 then Value = nothing
		Value = PropertyModify("projectno",Value)
		If Value.HasValue = false then
			if _projectno.HasValue then haschanged = true
		Elseif not Value.Equals(_projectno) then 
			haschanged = true
		End If
		If haschanged then
			' The existence check is skipped without a context, during a load, or with
			' __checkForeignExists off.
			if not _ddx is nothing andalso Value.HasValue andalso (_ddx._loading = false And __checkForeignExists) Then
				if Not _ddx.Exists(Of Global.melredor.Common.C_Projects)(Value) Then
					Throw New DatabaseNotFoundException(String.Format("C_PROJECTS #{0} Does Not Exist In Database [Qu_Sales_Order]", Value))
				End If
			End If
			' Drops the cached Project so it reloads for the new key.
			_Project = nothing
			_projectno = Value
			PropertyHasChanged("projectno")
		End If
	End Set
   End Property

   ''' <summary>
   ''' Returns Nothing when no project is set.
   ''' </summary>
   Public ReadOnly Property projectno_NiceID() As String
	Get
	 If projectno.HasValue = False Then Return Nothing
	 Return projectno.ToString
	End Get
   End Property
	Private _Project As Global.melredor.Common.C_Projects = Nothing

	''' <summary>
    ''' Loads the related Project object from database.
    ''' </summary>
	<IgnoreDataMember> _
	<System.ComponentModel.Browsable(true)> _
    <Newtonsoft.Json.JsonIgnore()> _
    Public Overridable ReadOnly Property Project As Global.melredor.Common.C_Projects
		Get
			' No key gives Nothing; an empty cache loads under __AutoLoad or the getter throws.
			If _projectno.HasValue = False Then Return Nothing
			If _Project is nothing Then
				if __AutoLoad then
					Call loadProject()
				Else
					Throw New Exception("Attempted to access Project before calling loadProject [C_PROJECTS]")
				End If
			End If
			Return _Project
		End Get
	End Property

	Public Function isloadedProject() As Boolean
		if _Project is nothing then return false
		return true
	End Function

	Public Sub unloadProject()
		_Project = nothing
	End Sub

	''' <summary>
	''' Loads the project with Load or LoadCached; a null key clears the cache without a query.
	''' </summary>
	Public Sub loadProject(Optional reload As Boolean = False, Optional cached As Boolean = false)
		Dim ctx = _ddx
		If ctx is nothing then
			if __AutoLoad then Return
		 	Throw New Exception("_ddx DataContext not set - loadProject")
		End If
		If _projectno.HasValue = false Then
			_Project = nothing
			return
		End If
		' Keeps a cached project under the same key unless reload is True.
		If not _Project is nothing andalso not reload andalso _Project.__primarykey=_projectno then Return
		If cached then
			_Project = ctx.LoadCached(Of Global.melredor.Common.C_Projects)(_projectno)
		Else
			_Project = ctx.Load(Of Global.melredor.Common.C_Projects)(_projectno)
		End If
	End Sub

	''' <summary>
	''' Links a project by object and copies its key into projectno directly.
	''' </summary>
	Public Sub setProject(ob as Global.melredor.Common.C_Projects)
		Dim haschanged As Boolean
		if isloadedProject()  then
			If Not Project is ob Then 
				haschanged = True
			Else
				haschanged = False
			End If
		else
			haschanged = True
		End if
		_Project = ob
		if ob Is nothing then
			_projectno = nothing
		Else
			' Equal keys suppress notification.
			if _projectno.HasValue andalso _projectno = CType(ob,melredor.DD.Common.C_Projects).__primarykey then
				haschanged = False
			else
				_projectno = Convert.toInt32(CType(ob,melredor.DD.Common.C_Projects).__primarykey)
				haschanged = True
			End If
		End If
		If haschanged then PropertyHasChanged("projectno")
	End Sub
	''' <summary>
	''' Plain flag; the setter does not compare it with deposit_amount_paid.
	''' </summary>
	Private _is_deposit_paid as Boolean 
    ''' <summary>
    ''' Determine whether the deposit has been paid in full (cleared)
    ''' </summary>
    <DataMember()>
    Public Overridable Property is_deposit_paid() As Boolean
	Get
		return _is_deposit_paid
	End Get 
	Set(value As Boolean)
		Dim haschanged As Boolean = false
		Value = PropertyModify("is_deposit_paid",Value)
		If _is_deposit_paid <> Value then haschanged = true
		If haschanged then
			_is_deposit_paid = Value
			PropertyHasChanged("is_deposit_paid")
		End If
	End Set
   End Property

	''' <summary>
	''' Amount of deposit paid, clamped to the 12,2 range outside context loads.
	''' </summary>
	Private _deposit_amount_paid as decimal 
    ''' <summary>
    ''' Count the amount of deposit paid for the sales order
    ''' </summary>
    <DataMember()>
    Public Overridable Property deposit_amount_paid() As decimal
	Get
		return _deposit_amount_paid
	End Get 
	Set(value As decimal)
		Dim haschanged As Boolean = false
		' Above the maximum and not loading: the value is lowered to the 12,2 maximum.
		If value > MaxValuePrecisionScale(12,2) Then 
			if _ddx is nothing OrElse Not _ddx._loading then
				value = MaxValuePrecisionScale(12,2)
			End If
		End If
		If value < MinValuePrecisionScale(12,2) Then 
			if _ddx is nothing OrElse Not _ddx._loading then
				value = MinValuePrecisionScale(12,2)
			End If
		End If
		Value = PropertyModify("deposit_amount_paid",Value)
		' Decimal comparison, so 100 over 100.00 is silent.
		If _deposit_amount_paid <> Value then haschanged = true
		If haschanged then
			_deposit_amount_paid = Value
			PropertyHasChanged("deposit_amount_paid")
		End If
	End Set
   End Property

	''' <summary>
	''' Nullable currency key; 0 becomes Nothing, and the key is checked against C_Currency.
	''' </summary>
	Private _currencyno as System.Nullable(Of Integer )
    ''' <summary>
    ''' Currency number used on the sales order
    ''' </summary>
    <DataMember()>
    Public Overridable Property currencyno() As System.Nullable(Of Integer )
	Get
		return _currencyno
	End Get 
	Set(value As System.Nullable(Of Integer) )
		Dim haschanged As Boolean = false
		If Value = 0 then Value = nothing
		Value = PropertyModify("currencyno",Value)
		If Value.HasValue = false then
			if _currencyno.HasValue then haschanged = true
		Elseif not Value.Equals(_currencyno) then 
			haschanged = true
		End If
		If haschanged then
			' Checked under the usual context, loading and __checkForeignExists conditions.
			if not _ddx is nothing andalso Value.HasValue andalso (_ddx._loading = false And __checkForeignExists) Then
				if Not _ddx.Exists(Of Global.melredor.Common.C_Currency)(Value) Then
					Throw New DatabaseNotFoundException(String.Format("C_CURRENCY #{0} Does Not Exist In Database [Qu_Sales_Order]", Value))
				End If
			End If
			' Clears the cached Currency before the key changes.
			_Currency = nothing
			_currencyno = Value
			PropertyHasChanged("currencyno")
		End If
	End Set
   End Property

   ''' <summary>
   ''' Returns Nothing when no currency is set.
   ''' </summary>
   Public ReadOnly Property currencyno_NiceID() As String
	Get
	 If currencyno.HasValue = False Then Return Nothing
	 Return currencyno.ToString
	End Get
   End Property
	Private _Currency As Global.melredor.Common.C_Currency = Nothing

	''' <summary>
    ''' Loads the related Currency object from database.
    ''' </summary>
	<IgnoreDataMember> _
	<System.ComponentModel.Browsable(true)> _
    <Newtonsoft.Json.JsonIgnore()> _
    Public Overridable ReadOnly Property Currency As Global.melredor.Common.C_Currency
		Get
			' No key gives Nothing; an empty cache loads under __AutoLoad or the getter throws.
			If _currencyno.HasValue = False Then Return Nothing
			If _Currency is nothing Then
				if __AutoLoad then
					Call loadCurrency()
				Else
					Throw New Exception("Attempted to access Currency before calling loadCurrency [C_CURRENCY]")
				End If
			End If
			Return _Currency
		End Get
	End Property

	Public Function isloadedCurrency() As Boolean
		if _Currency is nothing then return false
		return true
	End Function

	Public Sub unloadCurrency()
		_Currency = nothing
	End Sub

	''' <summary>
	''' Loads the currency record with Load or LoadCached.
	''' </summary>
	Public Sub loadCurrency(Optional reload As Boolean = False, Optional cached As Boolean = false)
		Dim ctx = _ddx
		If ctx is nothing then
			if __AutoLoad then Return
		 	Throw New Exception("_ddx DataContext not set - loadCurrency")
		End If
		If _currencyno.HasValue = false Then
			_Currency = nothing
			return
		End If
		' Skips the query when the cached currency already has this key.
		If not _Currency is nothing andalso not reload andalso _Currency.__primarykey=_currencyno then Return
		If cached then
			_Currency = ctx.LoadCached(Of Global.melredor.Common.C_Currency)(_currencyno)
		Else
			_Currency = ctx.Load(Of Global.melredor.Common.C_Currency)(_currencyno)
		End If
	End Sub

	''' <summary>
	''' Object-based link; the key is written to currencyno without the setter's checks.
	''' </summary>
	Public Sub setCurrency(ob as Global.melredor.Common.C_Currency)
		Dim haschanged As Boolean
		if isloadedCurrency()  then
			If Not Currency is ob Then 
				haschanged = True
			Else
				haschanged = False
			End If
		else
			haschanged = True
		End if
		_Currency = ob
		if ob Is nothing then
			_currencyno = nothing
		Else
			' Equal keys suppress notification.
			if _currencyno.HasValue andalso _currencyno = CType(ob,melredor.DD.Common.C_Currency).__primarykey then
				haschanged = False
			else
				_currencyno = Convert.toInt32(CType(ob,melredor.DD.Common.C_Currency).__primarykey)
				haschanged = True
			End If
		End If
		If haschanged then PropertyHasChanged("currencyno")
	End Sub
	''' <summary>
	''' Exchange rate, clamped to the same 12,2 range as the money fields; the setter enforces only
	''' the range and does no rounding to two places.
	''' </summary>
	Private _currency_roe_default as Decimal 
    ''' <summary>
    ''' Default rate of extenchage from local currency to default currency.
    ''' </summary>
    <DataMember()>
    Public Overridable Property currency_roe_default() As Decimal
	Get
		return _currency_roe_default
	End Get 
	Set(value As Decimal)
		Dim haschanged As Boolean = false
		' Clamping is skipped during a context load, so loaded rates outside the range keep their
		' size.
		If value > MaxValuePrecisionScale(12,2) Then 
			if _ddx is nothing OrElse Not _ddx._loading then
				value = MaxValuePrecisionScale(12,2)
			End If
		End If
		If value < MinValuePrecisionScale(12,2) Then 
			if _ddx is nothing OrElse Not _ddx._loading then
				value = MinValuePrecisionScale(12,2)
			End If
		End If
		Value = PropertyModify("currency_roe_default",Value)
		If _currency_roe_default <> Value then haschanged = true
		If haschanged then
			_currency_roe_default = Value
			PropertyHasChanged("currency_roe_default")
		End If
	End Set
   End Property

	''' <summary>
	''' Free internal note text with no length limit.
	''' </summary>
	Private _internal_note as String 
    ''' <summary>
    ''' Internal note on sales orders
    ''' </summary>
    <DataMember()>
    Public Overridable Property internal_note() As String
	Get
		return _internal_note
	End Get 
	Set(value As String)
		Dim haschanged As Boolean = false
		Value = PropertyModify("internal_note",Value)
		If value is nothing then
			if not _internal_note is nothing then haschanged = true
		Elseif not value.Equals(_internal_note) then 
			haschanged = true
		End If
		If haschanged then
			_internal_note = Value
			PropertyHasChanged("internal_note")
		End If
	End Set
   End Property

	''' <summary>
	''' Raw bytes of the signature image.
	''' </summary>
	Private _signature_image as [Byte]()
    ''' <summary>
    ''' Customer Signature Image
    ''' </summary>
	<DataMember()>
	Public Overridable Property signature_image As [Byte]()
		Get
			Return _signature_image
		End Get
		Set(value As [Byte]())
			Dim haschanged As Boolean = False
			' PropertyModify's result is cast back to a byte array with DirectCast, which throws
			' if it returns any other type.
			Value = DirectCast(PropertyModify("signature_image", Value), [Byte]())
			' There is no comparison here, so every assignment stores the value and raises
			' notification, even when the same array is assigned again.
			haschanged = true
			If haschanged Then
				_signature_image = Value
				PropertyHasChanged("signature_image")
			End If
		End Set
   End Property

	''' <summary>
	''' Signature data as text, with no length limit in the setter.
	''' </summary>
	Private _signature_data as String 
    ''' <summary>
    ''' Data of the customer's signature on delivery
    ''' </summary>
    <DataMember()>
    Public Overridable Property signature_data() As String
	Get
		return _signature_data
	End Get 
	Set(value As String)
		Dim haschanged As Boolean = false
		Value = PropertyModify("signature_data",Value)
		If value is nothing then
			if not _signature_data is nothing then haschanged = true
		Elseif not value.Equals(_signature_data) then 
			haschanged = true
		End If
		If haschanged then
			_signature_data = Value
			PropertyHasChanged("signature_data")
		End If
	End Set
   End Property

	''' <summary>
	''' Nullable creation timestamp, stored as given.
	''' </summary>
	Private _created_datetime as System.Nullable(Of Date )
    ''' <summary>
    ''' Date user created
    ''' </summary>
    <DataMember()>
    Public Overridable Property created_datetime() As System.Nullable(Of Date )
	Get
		return _created_datetime
	End Get 
	Set(value As System.Nullable(Of Date) )
		Dim haschanged As Boolean = false
		Value = PropertyModify("created_datetime",Value)
		If Value.HasValue = false then
			if _created_datetime.HasValue then haschanged = true
		Elseif not Value.Equals(_created_datetime) then 
			haschanged = true
		End If
		If haschanged then
			_created_datetime = Value
			PropertyHasChanged("created_datetime")
		End If
	End Set
   End Property

	''' <summary>
	''' Plain flag; notification only when it flips.
	''' </summary>
	Private _is_partial_invoiced as Boolean 
    ''' <summary>
    ''' Indictes whether the invoice is partial invoiced
    ''' </summary>
    <DataMember()>
    Public Overridable Property is_partial_invoiced() As Boolean
	Get
		return _is_partial_invoiced
	End Get 
	Set(value As Boolean)
		Dim haschanged As Boolean = false
		Value = PropertyModify("is_partial_invoiced",Value)
		If _is_partial_invoiced <> Value then haschanged = true
		If haschanged then
			_is_partial_invoiced = Value
			PropertyHasChanged("is_partial_invoiced")
		End If
	End Set
   End Property

	''' <summary>
	''' Plain flag; the setter itself applies no discount rule.
	''' </summary>
	Private _allow_abovemaxdiscount as Boolean 
    ''' <summary>
    ''' Allow user to bypass above maximum user's on setting sales order
    ''' </summary>
    <DataMember()>
    Public Overridable Property allow_abovemaxdiscount() As Boolean
	Get
		return _allow_abovemaxdiscount
	End Get 
	Set(value As Boolean)
		Dim haschanged As Boolean = false
		Value = PropertyModify("allow_abovemaxdiscount",Value)
		If _allow_abovemaxdiscount <> Value then haschanged = true
		If haschanged then
			_allow_abovemaxdiscount = Value
			PropertyHasChanged("allow_abovemaxdiscount")
		End If
	End Set
   End Property

	''' <summary>
	''' Plain flag handled like the other permission flags.
	''' </summary>
	Private _allow_belowcost as Boolean 
    ''' <summary>
    ''' Select whether to allow user to bypass below cost for sales order
    ''' </summary>
    <DataMember()>
    Public Overridable Property allow_belowcost() As Boolean
	Get
		return _allow_belowcost
	End Get 
	Set(value As Boolean)
		Dim haschanged As Boolean = false
		Value = PropertyModify("allow_belowcost",Value)
		If _allow_belowcost <> Value then haschanged = true
		If haschanged then
			_allow_belowcost = Value
			PropertyHasChanged("allow_belowcost")
		End If
	End Set
   End Property

	''' <summary>
	''' Plain flag; only a flip raises notification.
	''' </summary>
	Private _allow_belowminstgroupmarkup as Boolean 
    ''' <summary>
    ''' Allow user to bypass below minimum stock markup for sales order
    ''' </summary>
    <DataMember()>
    Public Overridable Property allow_belowminstgroupmarkup() As Boolean
	Get
		return _allow_belowminstgroupmarkup
	End Get 
	Set(value As Boolean)
		Dim haschanged As Boolean = false
		Value = PropertyModify("allow_belowminstgroupmarkup",Value)
		If _allow_belowminstgroupmarkup <> Value then haschanged = true
		If haschanged then
			_allow_belowminstgroupmarkup = Value
			PropertyHasChanged("allow_belowminstgroupmarkup")
		End If
	End Set
   End Property

	''' <summary>
	''' Plain flag, stored after PropertyModify.
	''' </summary>
	Private _creditlimit_bypass_approved as Boolean 
    ''' <summary>
    ''' Allow to bypass customer type credit limit for sales order
    ''' </summary>
    <DataMember()>
    Public Overridable Property creditlimit_bypass_approved() As Boolean
	Get
		return _creditlimit_bypass_approved
	End Get 
	Set(value As Boolean)
		Dim haschanged As Boolean = false
		Value = PropertyModify("creditlimit_bypass_approved",Value)
		If _creditlimit_bypass_approved <> Value then haschanged = true
		If haschanged then
			_creditlimit_bypass_approved = Value
			PropertyHasChanged("creditlimit_bypass_approved")
		End If
	End Set
   End Property

	''' <summary>
	''' Plain flag; a repeated value is silent.
	''' </summary>
	Private _allow_negativestock as Boolean 
    ''' <summary>
    ''' Allow user to bypass no stock and make up the number during invoice
    ''' </summary>
    <DataMember()>
    Public Overridable Property allow_negativestock() As Boolean
	Get
		return _allow_negativestock
	End Get 
	Set(value As Boolean)
		Dim haschanged As Boolean = false
		Value = PropertyModify("allow_negativestock",Value)
		If _allow_negativestock <> Value then haschanged = true
		If haschanged then
			_allow_negativestock = Value
			PropertyHasChanged("allow_negativestock")
		End If
	End Set
   End Property

	''' <summary>
	''' Nullable billing address key with no summary; 0 becomes Nothing, and the key is checked
	''' against Dbmasteraddress.
	''' </summary>
	Private _customer_billing_addressno as System.Nullable(Of Integer )
    <DataMember()>
    Public Overridable Property customer_billing_addressno() As System.Nullable(Of Integer )
	Get
		return _customer_billing_addressno
	End Get 
	Set(value As System.Nullable(Of Integer) )
		Dim haschanged As Boolean = false
		If Value = 0 then Value = nothing
		Value = PropertyModify("customer_billing_addressno",Value)
		If Value.HasValue = false then
			if _customer_billing_addressno.HasValue then haschanged = true
		Elseif not Value.Equals(_customer_billing_addressno) then 
			haschanged = true
		End If
		If haschanged then
			' The existence check runs only with a context that is not loading and with
			' __checkForeignExists on.
			if not _ddx is nothing andalso Value.HasValue andalso (_ddx._loading = false And __checkForeignExists) Then
				if Not _ddx.Exists(Of Global.melredor.Customer.Dbmasteraddress)(Value) Then
					Throw New DatabaseNotFoundException(String.Format("DBMASTERADDRESS #{0} Does Not Exist In Database [Qu_Sales_Order]", Value))
				End If
			End If
			' Clears the cached billing address so it reloads for the new key.
			_Customer_Billing_Address = nothing
			_customer_billing_addressno = Value
			PropertyHasChanged("customer_billing_addressno")
		End If
	End Set
   End Property

   ''' <summary>
   ''' Returns Nothing when no billing address is set.
   ''' </summary>
   Public ReadOnly Property customer_billing_addressno_NiceID() As String
	Get
	 If customer_billing_addressno.HasValue = False Then Return Nothing
	 Return customer_billing_addressno.ToString
	End Get
   End Property
	Private _Customer_Billing_Address As Global.melredor.Customer.Dbmasteraddress = Nothing

	''' <summary>
    ''' Loads the related Customer_Billing_Address object from database.
    ''' </summary>
	<IgnoreDataMember> _
	<System.ComponentModel.Browsable(true)> _
    <Newtonsoft.Json.JsonIgnore()> _
    Public Overridable ReadOnly Property Customer_Billing_Address As Global.melredor.Customer.Dbmasteraddress
		Get
			' No key gives Nothing; an empty cache loads under __AutoLoad or the getter throws.
			If _customer_billing_addressno.HasValue = False Then Return Nothing
			If _Customer_Billing_Address is nothing Then
				if __AutoLoad then
					Call loadCustomer_Billing_Address()
				Else
					Throw New Exception("Attempted to access Customer_Billing_Address before calling loadCustomer_Billing_Address [DBMASTERADDRESS]")
				End If
			End If
			Return _Customer_Billing_Address
		End Get
	End Property

	Public Function isloadedCustomer_Billing_Address() As Boolean
		if _Customer_Billing_Address is nothing then return false
		return true
	End Function

	Public Sub unloadCustomer_Billing_Address()
		_Customer_Billing_Address = nothing
	End Sub

	''' <summary>
	''' Loads the billing address with Load or LoadCached; a null key clears the cache.
	''' </summary>
	Public Sub loadCustomer_Billing_Address(Optional reload As Boolean = False, Optional cached As Boolean = false)
		Dim ctx = _ddx
		If ctx is nothing then
			if __AutoLoad then Return
		 	Throw New Exception("_ddx DataContext not set - loadCustomer_Billing_Address")
		End If
		If _customer_billing_addressno.HasValue = false Then
			_Customer_Billing_Address = nothing
			return
		End If
		' Reuses a cached address under the same key unless reload is True.
		If not _Customer_Billing_Address is nothing andalso not reload andalso _Customer_Billing_Address.__primarykey=_customer_billing_addressno then Return
		If cached then
			_Customer_Billing_Address = ctx.LoadCached(Of Global.melredor.Customer.Dbmasteraddress)(_customer_billing_addressno)
		Else
			_Customer_Billing_Address = ctx.Load(Of Global.melredor.Customer.Dbmasteraddress)(_customer_billing_addressno)
		End If
	End Sub

	''' <summary>
	''' Links a billing address by object and copies its key directly.
	''' </summary>
	Public Sub setCustomer_Billing_Address(ob as Global.melredor.Customer.Dbmasteraddress)
		Dim haschanged As Boolean
		if isloadedCustomer_Billing_Address()  then
			If Not Customer_Billing_Address is ob Then 
				haschanged = True
			Else
				haschanged = False
			End If
		else
			haschanged = True
		End if
		_Customer_Billing_Address = ob
		if ob Is nothing then
			_customer_billing_addressno = nothing
		Else
			' Equal keys suppress notification.
			if _customer_billing_addressno.HasValue andalso _customer_billing_addressno = CType(ob,melredor.DD.Customer.Dbmasteraddress).__primarykey then
				haschanged = False
			else
				_customer_billing_addressno = Convert.toInt32(CType(ob,melredor.DD.Customer.Dbmasteraddress).__primarykey)
				haschanged = True
			End If
		End If
		If haschanged then PropertyHasChanged("customer_billing_addressno")
	End Sub
	''' <summary>
	''' Nullable delivery address key, checked against the same Dbmasteraddress table as the billing
	''' address; 0 becomes Nothing.
	''' </summary>
	Private _customer_delivery_addressno as System.Nullable(Of Integer )
    ''' <summary>
    ''' Customer delivery address number used for the sales order. 
    ''' </summary>
    <DataMember()>
    Public Overridable Property customer_delivery_addressno() As System.Nullable(Of Integer )
	Get
		return _customer_delivery_addressno
	End Get 
	Set(value As System.Nullable(Of Integer) )
		Dim haschanged As Boolean = false
		If Value = 0 then Value = nothing
		Value = PropertyModify("customer_delivery_addressno",Value)
		If Value.HasValue = false then
			if _customer_delivery_addressno.HasValue then haschanged = true
		Elseif not Value.Equals(_customer_delivery_addressno) then 
			haschanged = true
		End If
		If haschanged then
			' The existence check follows the same conditions as the other keys.
			if not _ddx is nothing andalso Value.HasValue andalso (_ddx._loading = false And __checkForeignExists) Then
				if Not _ddx.Exists(Of Global.melredor.Customer.Dbmasteraddress)(Value) Then
					Throw New DatabaseNotFoundException(String.Format("DBMASTERADDRESS #{0} Does Not Exist In Database [Qu_Sales_Order]", Value))
				End If
			End If
			' Clears only the delivery address cache, not the billing one.
			_Customer_Delivery_Address_Object = nothing
			_customer_delivery_addressno = Value
			PropertyHasChanged("customer_delivery_addressno")
		End If
	End Set
   End Property

   ''' <summary>
   ''' Returns Nothing when no delivery address is set.
   ''' </summary>
   Public ReadOnly Property customer_delivery_addressno_NiceID() As String
	Get
	 If customer_delivery_addressno.HasValue = False Then Return Nothing
	 Return customer_delivery_addressno.ToString
	End Get
   End Property
	''' <summary>
	''' Cached delivery address record; its property carries an _Object suffix, separate from the
	''' customer_delivery_address text property.
	''' </summary>
	Private _Customer_Delivery_Address_Object As Global.melredor.Customer.Dbmasteraddress = Nothing

	''' <summary>
    ''' Loads the related Customer_Delivery_Address_Object object from database.
    ''' </summary>
	<IgnoreDataMember> _
	<System.ComponentModel.Browsable(true)> _
    <Newtonsoft.Json.JsonIgnore()> _
    Public Overridable ReadOnly Property Customer_Delivery_Address_Object As Global.melredor.Customer.Dbmasteraddress
		Get
			' No key gives Nothing; an empty cache loads under __AutoLoad or the getter throws.
			If _customer_delivery_addressno.HasValue = False Then Return Nothing
			If _Customer_Delivery_Address_Object is nothing Then
				if __AutoLoad then
					Call loadCustomer_Delivery_Address_Object()
				Else
					Throw New Exception("Attempted to access Customer_Delivery_Address_Object before calling loadCustomer_Delivery_Address_Object [DBMASTERADDRESS]")
				End If
			End If
			Return _Customer_Delivery_Address_Object
		End Get
	End Property

	Public Function isloadedCustomer_Delivery_Address_Object() As Boolean
		if _Customer_Delivery_Address_Object is nothing then return false
		return true
	End Function

	Public Sub unloadCustomer_Delivery_Address_Object()
		_Customer_Delivery_Address_Object = nothing
	End Sub

	''' <summary>
	''' Loads the delivery address with Load or LoadCached.
	''' </summary>
	Public Sub loadCustomer_Delivery_Address_Object(Optional reload As Boolean = False, Optional cached As Boolean = false)
		Dim ctx = _ddx
		If ctx is nothing then
			if __AutoLoad then Return
		 	Throw New Exception("_ddx DataContext not set - loadCustomer_Delivery_Address_Object")
		End If
		If _customer_delivery_addressno.HasValue = false Then
			_Customer_Delivery_Address_Object = nothing
			return
		End If
		' Skips the query when the cached address already has this key.
		If not _Customer_Delivery_Address_Object is nothing andalso not reload andalso _Customer_Delivery_Address_Object.__primarykey=_customer_delivery_addressno then Return
		If cached then
			_Customer_Delivery_Address_Object = ctx.LoadCached(Of Global.melredor.Customer.Dbmasteraddress)(_customer_delivery_addressno)
		Else
			_Customer_Delivery_Address_Object = ctx.Load(Of Global.melredor.Customer.Dbmasteraddress)(_customer_delivery_addressno)
		End If
	End Sub

	''' <summary>
	''' Object-based link; the key is written to customer_delivery_addressno, and notification is
	''' raised under that name.
	''' </summary>
	Public Sub setCustomer_Delivery_Address_Object(ob as Global.melredor.Customer.Dbmasteraddress)
		Dim haschanged As Boolean
		if isloadedCustomer_Delivery_Address_Object()  then
			If Not Customer_Delivery_Address_Object is ob Then 
				haschanged = True
			Else
				haschanged = False
			End If
		else
			haschanged = True
		End if
		_Customer_Delivery_Address_Object = ob
		if ob Is nothing then
			_customer_delivery_addressno = nothing
		Else
			' An unchanged key suppresses notification.
			if _customer_delivery_addressno.HasValue andalso _customer_delivery_addressno = CType(ob,melredor.DD.Customer.Dbmasteraddress).__primarykey then
				haschanged = False
			else
				_customer_delivery_addressno = Convert.toInt32(CType(ob,melredor.DD.Customer.Dbmasteraddress).__primarykey)
				haschanged = True
			End If
		End If
		If haschanged then PropertyHasChanged("customer_delivery_addressno")
	End Sub
#End Region

    ''' <summary>
    ''' Builds the map from field name to type that _SanitizeDictionary hands to SanitizeDictionary.
    ''' It lists each column name and, next to each foreign key, the related record's name typed as
    ''' a nullable integer. A fresh dictionary is built on every call.
    ''' </summary>
    private shared function _Fields() As Dictionary(Of String,Type)
		' 56 is only the initial capacity; the dictionary grows past it as entries are added.
		dim dict as new Dictionary(Of String,Type)(56)
		dict("salesorderno") = GetType(Integer)
		dict("paytype") = GetType(String)
		dict("customerno") = GetType(System.Nullable(Of Integer))
		' Related-record names such as Customer are listed with the key's type, though
		' _FromDictionary reads only the key columns.
		dict("Customer") = GetType(System.Nullable(Of Integer))
		dict("customer_orderno") = GetType(String)
		dict("orderdate") = GetType(System.Nullable(Of Date))
		' The editor entry uses edit_user, the same key that _FromDictionary and _ToDictionary
		' use, while the property is edit_userno.
		dict("edit_user") = GetType(System.Nullable(Of Integer))
		dict("Edit_User") = GetType(System.Nullable(Of Integer))
		dict("edit_date") = GetType(System.Nullable(Of Date))
		dict("repno") = GetType(System.Nullable(Of Integer))
		dict("Rep") = GetType(System.Nullable(Of Integer))
		dict("rep2no") = GetType(System.Nullable(Of Integer))
		dict("Rep2") = GetType(System.Nullable(Of Integer))
		dict("employeeno") = GetType(System.Nullable(Of Integer))
		dict("Employee") = GetType(System.Nullable(Of Integer))
		dict("can_be_fulfilled") = GetType(Boolean)
		dict("is_complete") = GetType(Boolean)
		dict("salesorderstatusno") = GetType(System.Nullable(Of Integer))
		dict("Salesorderstatus") = GetType(System.Nullable(Of Integer))
		dict("status2no") = GetType(System.Nullable(Of Integer))
		dict("Status2") = GetType(System.Nullable(Of Integer))
		dict("note") = GetType(String)
		dict("total_exc") = GetType(Decimal)
		dict("total_inc") = GetType(Decimal)
		dict("vat_amount") = GetType(Decimal)
		dict("branchno") = GetType(System.Nullable(Of Integer))
		dict("Branch") = GetType(System.Nullable(Of Integer))
		dict("contact_number") = GetType(String)
		dict("contact_email") = GetType(String)
		dict("contact_name") = GetType(String)
		dict("customer_address") = GetType(String)
		dict("is_confirmed") = GetType(Boolean)
		dict("is_cancelled") = GetType(Boolean)
		dict("followupdate") = GetType(System.Nullable(Of Date))
		dict("quoteno") = GetType(System.Nullable(Of Integer))
		dict("Quote") = GetType(System.Nullable(Of Integer))
		dict("estimated_time_arrival") = GetType(System.Nullable(Of Date))
		dict("is_print_proforma") = GetType(Boolean)
		dict("has_stock_allocated") = GetType(Boolean)
		dict("taxsystemno") = GetType(System.Nullable(Of Integer))
		dict("Taxsystem") = GetType(System.Nullable(Of Integer))
		dict("webshop_order_id") = GetType(String)
		dict("webshop_updated") = GetType(System.Nullable(Of Date))
		dict("customer_delivery_address") = GetType(String)
		dict("customer_delivery_trackingno") = GetType(String)
		dict("use_freehand_detail") = GetType(Boolean)
		dict("freehand_detail_description") = GetType(String)
		dict("sending_warehouseno") = GetType(System.Nullable(Of Integer))
		dict("Sending_Warehouse") = GetType(System.Nullable(Of Integer))
		dict("packing_warehouseno") = GetType(System.Nullable(Of Integer))
		dict("Packing_Warehouse") = GetType(System.Nullable(Of Integer))
		dict("projectno") = GetType(System.Nullable(Of Integer))
		dict("Project") = GetType(System.Nullable(Of Integer))
		dict("is_deposit_paid") = GetType(Boolean)
		dict("deposit_amount_paid") = GetType(Decimal)
		dict("currencyno") = GetType(System.Nullable(Of Integer))
		dict("Currency") = GetType(System.Nullable(Of Integer))
		dict("currency_roe_default") = GetType(Decimal)
		dict("internal_note") = GetType(String)
		' Byte array type, matching the cast in _FromDictionary.
		dict("signature_image") = GetType([Byte]())
		dict("signature_data") = GetType(String)
		dict("created_datetime") = GetType(System.Nullable(Of Date))
		dict("is_partial_invoiced") = GetType(Boolean)
		dict("allow_abovemaxdiscount") = GetType(Boolean)
		dict("allow_belowcost") = GetType(Boolean)
		dict("allow_belowminstgroupmarkup") = GetType(Boolean)
		dict("creditlimit_bypass_approved") = GetType(Boolean)
		dict("allow_negativestock") = GetType(Boolean)
		dict("customer_billing_addressno") = GetType(System.Nullable(Of Integer))
		dict("Customer_Billing_Address") = GetType(System.Nullable(Of Integer))
		dict("customer_delivery_addressno") = GetType(System.Nullable(Of Integer))
		dict("Customer_Delivery_Address_Object") = GetType(System.Nullable(Of Integer))
		return dict
	End Function
  
	''' <summary>
	''' Shared helper that filters a dictionary against this class's field map; _FromDictionary
	''' calls it when sanitize is True.
	''' </summary>
	Public shared Overloads Function _SanitizeDictionary(dict as Dictionary(Of string,Object)) As Dictionary(Of string,Object)
        return SanitizeDictionary(_Fields(),dict)
  	End Function

	''' <summary>
	''' Quickly Import a Dictionary of Values into Properties.
	''' Note* The Dictionary should only contain the base fields of this object NOT referenced objects
	''' </summary>
	''' <param name='dict'>The Dictionary(Of string,Object) to import.</param>
	''' <param name='sanitize'>If true, will remove any invalid Keys from Dictionary before importing</param>
    Public Overrides Sub _FromDictionary(dict as Dictionary(Of string,Object),Optional sanitize as Boolean = False)
		' Without sanitize, the dictionary is used as given; keys that are not looked up below are
		' ignored in any case.
		if sanitize then dict = _SanitizeDictionary(dict)
		' Shared out value for every TryGetValue below.
		dim obj as object = nothing
		' Each field changes only when its key is present: an absent key keeps the current value,
		' DBNull resets it, and any other value is cast into the backing field. This bypasses
		' setters, PropertyModify, truncation, clamping, existence checks and change notification.
		if dict.TryGetValue("salesorderno",obj) then
			if obj Is DBNull.value then
				' DBNull gives 0, because the key is a plain Integer.
				_salesorderno = 0
			Else
				' CType throws InvalidCastException for a value that does not convert, such as the
				' string "abc".
				_salesorderno = CType(obj,Integer)
			End If
		End If
		if dict.TryGetValue("paytype",obj) then
			if obj Is DBNull.value then
				_paytype = Nothing
			Else
				_paytype = CType(obj,String)
			End If
		End If
		if dict.TryGetValue("customerno",obj) then
			if obj Is DBNull.Value then
				_customerno = Nothing
			Else
				' A boxed Integer converts to the nullable field, and a Nothing entry, such as one
				' produced by _ToDictionary, gives no value.
				_customerno = CType(obj,System.Nullable(Of Integer))
			End If
		End If
		if dict.TryGetValue("customer_orderno",obj) then
			if obj Is DBNull.value then
				_customer_orderno = Nothing
			Else
				_customer_orderno = CType(obj,String)
			End If
		End If
		if dict.TryGetValue("orderdate",obj) then
			if obj Is DBNull.Value then
				_orderdate = Nothing
			Else
				_orderdate = CType(obj,System.Nullable(Of Date))
			End If
		End If
		' Reads the edit_user entry into _edit_userno.
		if dict.TryGetValue("edit_user",obj) then
			if obj Is DBNull.Value then
				_edit_userno = Nothing
			Else
				_edit_userno = CType(obj,System.Nullable(Of Integer))
			End If
		End If
		if dict.TryGetValue("edit_date",obj) then
			if obj Is DBNull.Value then
				_edit_date = Nothing
			Else
				_edit_date = CType(obj,System.Nullable(Of Date))
			End If
		End If
		if dict.TryGetValue("repno",obj) then
			if obj Is DBNull.Value then
				_repno = Nothing
			Else
				_repno = CType(obj,System.Nullable(Of Integer))
			End If
		End If
		if dict.TryGetValue("rep2no",obj) then
			if obj Is DBNull.Value then
				_rep2no = Nothing
			Else
				_rep2no = CType(obj,System.Nullable(Of Integer))
			End If
		End If
		if dict.TryGetValue("employeeno",obj) then
			if obj Is DBNull.Value then
				_employeeno = Nothing
			Else
				_employeeno = CType(obj,System.Nullable(Of Integer))
			End If
		End If
		if dict.TryGetValue("can_be_fulfilled",obj) then
			if obj Is DBNull.value then
				' Nothing assigned to a Boolean is False, so DBNull clears the flag.
				_can_be_fulfilled = Nothing
			Else
				_can_be_fulfilled = CType(obj,Boolean)
			End If
		End If
		if dict.TryGetValue("is_complete",obj) then
			if obj Is DBNull.value then
				_is_complete = Nothing
			Else
				_is_complete = CType(obj,Boolean)
			End If
		End If
		if dict.TryGetValue("salesorderstatusno",obj) then
			if obj Is DBNull.Value then
				_salesorderstatusno = Nothing
			Else
				_salesorderstatusno = CType(obj,System.Nullable(Of Integer))
			End If
		End If
		if dict.TryGetValue("status2no",obj) then
			if obj Is DBNull.Value then
				_status2no = Nothing
			Else
				_status2no = CType(obj,System.Nullable(Of Integer))
			End If
		End If
		if dict.TryGetValue("note",obj) then
			if obj Is DBNull.value then
				_note = Nothing
			Else
				_note = CType(obj,String)
			End If
		End If
		if dict.TryGetValue("total_exc",obj) then
			if obj Is DBNull.value then
				' Nothing for a Decimal is 0; no clamping runs on this path, unlike in the setter
				' and _FromSQLReader.
				_total_exc = Nothing
			Else
				_total_exc = CType(obj,Decimal)
			End If
		End If
		if dict.TryGetValue("total_inc",obj) then
			if obj Is DBNull.value then
				_total_inc = Nothing
			Else
				_total_inc = CType(obj,Decimal)
			End If
		End If
		if dict.TryGetValue("vat_amount",obj) then
			if obj Is DBNull.value then
				_vat_amount = Nothing
			Else
				_vat_amount = CType(obj,Decimal)
			End If
		End If
		if dict.TryGetValue("branchno",obj) then
			if obj Is DBNull.Value then
				_branchno = Nothing
			Else
				_branchno = CType(obj,System.Nullable(Of Integer))
			End If
		End If
		if dict.TryGetValue("contact_number",obj) then
			if obj Is DBNull.value then
				_contact_number = Nothing
			Else
				_contact_number = CType(obj,String)
			End If
		End If
		if dict.TryGetValue("contact_email",obj) then
			if obj Is DBNull.value then
				_contact_email = Nothing
			Else
				_contact_email = CType(obj,String)
			End If
		End If
		if dict.TryGetValue("contact_name",obj) then
			if obj Is DBNull.value then
				_contact_name = Nothing
			Else
				_contact_name = CType(obj,String)
			End If
		End If
		if dict.TryGetValue("customer_address",obj) then
			if obj Is DBNull.value then
				_customer_address = Nothing
			Else
				_customer_address = CType(obj,String)
			End If
		End If
		if dict.TryGetValue("is_confirmed",obj) then
			if obj Is DBNull.value then
				_is_confirmed = Nothing
			Else
				_is_confirmed = CType(obj,Boolean)
			End If
		End If
		if dict.TryGetValue("is_cancelled",obj) then
			if obj Is DBNull.value then
				_is_cancelled = Nothing
			Else
				_is_cancelled = CType(obj,Boolean)
			End If
		End If
		if dict.TryGetValue("followupdate",obj) then
			if obj Is DBNull.Value then
				_followupdate = Nothing
			Else
				_followupdate = CType(obj,System.Nullable(Of Date))
			End If
		End If
		if dict.TryGetValue("quoteno",obj) then
			if obj Is DBNull.Value then
				_quoteno = Nothing
			Else
				_quoteno = CType(obj,System.Nullable(Of Integer))
			End If
		End If
		if dict.TryGetValue("estimated_time_arrival",obj) then
			if obj Is DBNull.Value then
				_estimated_time_arrival = Nothing
			Else
				_estimated_time_arrival = CType(obj,System.Nullable(Of Date))
			End If
		End If
		if dict.TryGetValue("is_print_proforma",obj) then
			if obj Is DBNull.value then
				_is_print_proforma = Nothing
			Else
				_is_print_proforma = CType(obj,Boolean)
			End If
		End If
		if dict.TryGetValue("has_stock_allocated",obj) then
			if obj Is DBNull.value then
				_has_stock_allocated = Nothing
			Else
				_has_stock_allocated = CType(obj,Boolean)
			End If
		End If
		if dict.TryGetValue("taxsystemno",obj) then
			if obj Is DBNull.Value then
				_taxsystemno = Nothing
			Else
				_taxsystemno = CType(obj,System.Nullable(Of Integer))
			End If
		End If
		if dict.TryGetValue("webshop_order_id",obj) then
			if obj Is DBNull.value then
				_webshop_order_id = Nothing
			Else
				_webshop_order_id = CType(obj,String)
			End If
		End If
		if dict.TryGetValue("webshop_updated",obj) then
			if obj Is DBNull.Value then
				_webshop_updated = Nothing
			Else
				_webshop_updated = CType(obj,System.Nullable(Of Date))
			End If
		End If
		if dict.TryGetValue("customer_delivery_address",obj) then
			if obj Is DBNull.value then
				_customer_delivery_address = Nothing
			Else
				_customer_delivery_address = CType(obj,String)
			End If
		End If
		if dict.TryGetValue("customer_delivery_trackingno",obj) then
			if obj Is DBNull.value then
				_customer_delivery_trackingno = Nothing
			Else
				_customer_delivery_trackingno = CType(obj,String)
			End If
		End If
		if dict.TryGetValue("use_freehand_detail",obj) then
			if obj Is DBNull.value then
				_use_freehand_detail = Nothing
			Else
				_use_freehand_detail = CType(obj,Boolean)
			End If
		End If
		if dict.TryGetValue("freehand_detail_description",obj) then
			if obj Is DBNull.value then
				_freehand_detail_description = Nothing
			Else
				_freehand_detail_description = CType(obj,String)
			End If
		End If
		if dict.TryGetValue("sending_warehouseno",obj) then
			if obj Is DBNull.Value then
				_sending_warehouseno = Nothing
			Else
				_sending_warehouseno = CType(obj,System.Nullable(Of Integer))
			End If
		End If
		if dict.TryGetValue("packing_warehouseno",obj) then
			if obj Is DBNull.Value then
				_packing_warehouseno = Nothing
			Else
				_packing_warehouseno = CType(obj,System.Nullable(Of Integer))
			End If
		End If
		if dict.TryGetValue("projectno",obj) then
			if obj Is DBNull.Value then
				_projectno = Nothing
			Else
				_projectno = CType(obj,System.Nullable(Of Integer))
			End If
		End If
		if dict.TryGetValue("is_deposit_paid",obj) then
			if obj Is DBNull.value then
				_is_deposit_paid = Nothing
			Else
				_is_deposit_paid = CType(obj,Boolean)
			End If
		End If
		if dict.TryGetValue("deposit_amount_paid",obj) then
			if obj Is DBNull.value then
				_deposit_amount_paid = Nothing
			Else
				_deposit_amount_paid = CType(obj,Decimal)
			End If
		End If
		if dict.TryGetValue("currencyno",obj) then
			if obj Is DBNull.Value then
				_currencyno = Nothing
			Else
				_currencyno = CType(obj,System.Nullable(Of Integer))
			End If
		End If
		if dict.TryGetValue("currency_roe_default",obj) then
			if obj Is DBNull.value then
				_currency_roe_default = Nothing
			Else
				_currency_roe_default = CType(obj,Decimal)
			End If
		End If
		if dict.TryGetValue("internal_note",obj) then
			if obj Is DBNull.value then
				_internal_note = Nothing
			Else
				_internal_note = CType(obj,String)
			End If
		End If
		if dict.TryGetValue("signature_image",obj) then
			if obj Is DBNull.value then
				' DBNull clears the image; any other value is cast to a byte array, which throws
				' for a value of another type.
				_signature_image = nothing
			Else
				_signature_image = CType(obj,[Byte]())
			End If
		End If
		if dict.TryGetValue("signature_data",obj) then
			if obj Is DBNull.value then
				_signature_data = Nothing
			Else
				_signature_data = CType(obj,String)
			End If
		End If
		if dict.TryGetValue("created_datetime",obj) then
			if obj Is DBNull.Value then
				_created_datetime = Nothing
			Else
				_created_datetime = CType(obj,System.Nullable(Of Date))
			End If
		End If
		if dict.TryGetValue("is_partial_invoiced",obj) then
			if obj Is DBNull.value then
				_is_partial_invoiced = Nothing
			Else
				_is_partial_invoiced = CType(obj,Boolean)
			End If
		End If
		if dict.TryGetValue("allow_abovemaxdiscount",obj) then
			if obj Is DBNull.value then
				_allow_abovemaxdiscount = Nothing
			Else
				_allow_abovemaxdiscount = CType(obj,Boolean)
			End If
		End If
		if dict.TryGetValue("allow_belowcost",obj) then
			if obj Is DBNull.value then
				_allow_belowcost = Nothing
			Else
				_allow_belowcost = CType(obj,Boolean)
			End If
		End If
		if dict.TryGetValue("allow_belowminstgroupmarkup",obj) then
			if obj Is DBNull.value then
				_allow_belowminstgroupmarkup = Nothing
			Else
				_allow_belowminstgroupmarkup = CType(obj,Boolean)
			End If
		End If
		if dict.TryGetValue("creditlimit_bypass_approved",obj) then
			if obj Is DBNull.value then
				_creditlimit_bypass_approved = Nothing
			Else
				_creditlimit_bypass_approved = CType(obj,Boolean)
			End If
		End If
		if dict.TryGetValue("allow_negativestock",obj) then
			if obj Is DBNull.value then
				_allow_negativestock = Nothing
			Else
				_allow_negativestock = CType(obj,Boolean)
			End If
		End If
		if dict.TryGetValue("customer_billing_addressno",obj) then
			if obj Is DBNull.Value then
				_customer_billing_addressno = Nothing
			Else
				_customer_billing_addressno = CType(obj,System.Nullable(Of Integer))
			End If
		End If
		' The last column read; the related-record names in _Fields have no handling here.
		if dict.TryGetValue("customer_delivery_addressno",obj) then
			if obj Is DBNull.Value then
				_customer_delivery_addressno = Nothing
			Else
				_customer_delivery_addressno = CType(obj,System.Nullable(Of Integer))
			End If
		End If
	End Sub

    ''' <summary>
    ''' Quickly Export a Dictionary of Property Values.
    ''' Note* This does not include referenced objects
    ''' </summary>
    ''' <returns>The Property Dictionary(Of string,Object).</returns>
    Public Overrides Function _ToDictionary() As Dictionary(Of string,Object)
		' Writes every column under the same keys that _FromDictionary reads, so passing the
		' result back restores the fields.
		dim d as new Dictionary(Of string,Object)(56)
		d("salesorderno") = _salesorderno
		d("paytype") = _paytype
		' A nullable with no value boxes to Nothing, not DBNull, so an unset customer appears as a
		' null entry.
		d("customerno") = _customerno
		d("customer_orderno") = _customer_orderno
		d("orderdate") = _orderdate
		' Written under edit_user, the same key that _Fields and _FromDictionary use.
		d("edit_user") = _edit_userno
		d("edit_date") = _edit_date
		d("repno") = _repno
		d("rep2no") = _rep2no
		d("employeeno") = _employeeno
		d("can_be_fulfilled") = _can_be_fulfilled
		d("is_complete") = _is_complete
		d("salesorderstatusno") = _salesorderstatusno
		d("status2no") = _status2no
		d("note") = _note
		d("total_exc") = _total_exc
		d("total_inc") = _total_inc
		d("vat_amount") = _vat_amount
		d("branchno") = _branchno
		d("contact_number") = _contact_number
		d("contact_email") = _contact_email
		d("contact_name") = _contact_name
		d("customer_address") = _customer_address
		d("is_confirmed") = _is_confirmed
		d("is_cancelled") = _is_cancelled
		d("followupdate") = _followupdate
		d("quoteno") = _quoteno
		d("estimated_time_arrival") = _estimated_time_arrival
		d("is_print_proforma") = _is_print_proforma
		d("has_stock_allocated") = _has_stock_allocated
		d("taxsystemno") = _taxsystemno
		d("webshop_order_id") = _webshop_order_id
		d("webshop_updated") = _webshop_updated
		d("customer_delivery_address") = _customer_delivery_address
		d("customer_delivery_trackingno") = _customer_delivery_trackingno
		d("use_freehand_detail") = _use_freehand_detail
		d("freehand_detail_description") = _freehand_detail_description
		d("sending_warehouseno") = _sending_warehouseno
		d("packing_warehouseno") = _packing_warehouseno
		d("projectno") = _projectno
		d("is_deposit_paid") = _is_deposit_paid
		d("deposit_amount_paid") = _deposit_amount_paid
		d("currencyno") = _currencyno
		d("currency_roe_default") = _currency_roe_default
		d("internal_note") = _internal_note
		' Stores the array reference that the field holds.
		d("signature_image") = _signature_image
		d("signature_data") = _signature_data
		d("created_datetime") = _created_datetime
		d("is_partial_invoiced") = _is_partial_invoiced
		d("allow_abovemaxdiscount") = _allow_abovemaxdiscount
		d("allow_belowcost") = _allow_belowcost
		d("allow_belowminstgroupmarkup") = _allow_belowminstgroupmarkup
		d("creditlimit_bypass_approved") = _creditlimit_bypass_approved
		d("allow_negativestock") = _allow_negativestock
		d("customer_billing_addressno") = _customer_billing_addressno
		d("customer_delivery_addressno") = _customer_delivery_addressno
		return d
	End Function

	''' <summary>
    ''' Quickly Import a Reader into Properties.
    ''' </summary>
    ''' <param name="reader">The IDataReader to import.</param>
    Public Overrides Sub _FromSQLReader(reader as System.Data.IDataReader,colidx as Dictionary(Of String,Integer))
		' Column positions come from colidx, keyed by column name, so the reader's column order
		' does not matter and columns missing from the map leave their fields untouched.
		dim idx as Integer = 0
		if colidx.TryGetValue("salesorderno",idx) then
			if reader.isdbnull(idx) then
				' IsDBNull is checked before each typed getter, because the getter cannot return a
				' null; a null key becomes 0.
				_salesorderno = Nothing
			Else
				' GetInt32 expects an integer column and throws if the column holds another type.
				_salesorderno = reader.GetInt32(idx)
			End If
		End If
		if colidx.TryGetValue("paytype",idx) then
			if reader.isdbnull(idx) then
				_paytype = Nothing
			Else
				_paytype = reader.GetString(idx)
			End If
		End If
		if colidx.TryGetValue("customerno",idx) then
			if reader.isdbnull(idx) then
				_customerno = Nothing
			Else
				_customerno = reader.GetInt32(idx)
			End If
		End If
		if colidx.TryGetValue("customer_orderno",idx) then
			if reader.isdbnull(idx) then
				_customer_orderno = Nothing
			Else
				_customer_orderno = reader.GetString(idx)
			End If
		End If
		if colidx.TryGetValue("orderdate",idx) then
			if reader.isdbnull(idx) then
				_orderdate = Nothing
			Else
				_orderdate = reader.GetDateTime(idx)
			End If
		End If
		' Reads the edit_user column into _edit_userno.
		if colidx.TryGetValue("edit_user",idx) then
			if reader.isdbnull(idx) then
				_edit_userno = Nothing
			Else
				_edit_userno = reader.GetInt32(idx)
			End If
		End If
		if colidx.TryGetValue("edit_date",idx) then
			if reader.isdbnull(idx) then
				_edit_date = Nothing
			Else
				_edit_date = reader.GetDateTime(idx)
			End If
		End If
		if colidx.TryGetValue("repno",idx) then
			if reader.isdbnull(idx) then
				_repno = Nothing
			Else
				_repno = reader.GetInt32(idx)
			End If
		End If
		if colidx.TryGetValue("rep2no",idx) then
			if reader.isdbnull(idx) then
				_rep2no = Nothing
			Else
				_rep2no = reader.GetInt32(idx)
			End If
		End If
		if colidx.TryGetValue("employeeno",idx) then
			if reader.isdbnull(idx) then
				_employeeno = Nothing
			Else
				_employeeno = reader.GetInt32(idx)
			End If
		End If
		if colidx.TryGetValue("can_be_fulfilled",idx) then
			if reader.isdbnull(idx) then
				' A null flag becomes False.
				_can_be_fulfilled = Nothing
			Else
				_can_be_fulfilled = reader.GetBoolean(idx)
			End If
		End If
		if colidx.TryGetValue("is_complete",idx) then
			if reader.isdbnull(idx) then
				_is_complete = Nothing
			Else
				_is_complete = reader.GetBoolean(idx)
			End If
		End If
		if colidx.TryGetValue("salesorderstatusno",idx) then
			if reader.isdbnull(idx) then
				_salesorderstatusno = Nothing
			Else
				_salesorderstatusno = reader.GetInt32(idx)
			End If
		End If
		if colidx.TryGetValue("status2no",idx) then
			if reader.isdbnull(idx) then
				_status2no = Nothing
			Else
				_status2no = reader.GetInt32(idx)
			End If
		End If
		if colidx.TryGetValue("note",idx) then
			if reader.isdbnull(idx) then
				_note = Nothing
			Else
				_note = reader.GetString(idx)
			End If
		End If
		if colidx.TryGetValue("total_exc",idx) then
			if reader.isdbnull(idx) then
				_total_exc = Nothing
			Else
				_total_exc = reader.GetDecimal(idx)
				' Only the upper 12,2 bound is applied on read; values below the minimum are
				' stored as read.
				If _total_exc > MaxValuePrecisionScale(12,2) Then _total_exc = MaxValuePrecisionScale(12,2)
			End If
		End If
		if colidx.TryGetValue("total_inc",idx) then
			if reader.isdbnull(idx) then
				_total_inc = Nothing
			Else
				_total_inc = reader.GetDecimal(idx)
				' The same upper cap applies to the total including VAT, with no lower clamp.
				If _total_inc > MaxValuePrecisionScale(12,2) Then _total_inc = MaxValuePrecisionScale(12,2)
			End If
		End If
		if colidx.TryGetValue("vat_amount",idx) then
			if reader.isdbnull(idx) then
				_vat_amount = Nothing
			Else
				_vat_amount = reader.GetDecimal(idx)
				If _vat_amount > MaxValuePrecisionScale(12,2) Then _vat_amount = MaxValuePrecisionScale(12,2)
			End If
		End If
		if colidx.TryGetValue("branchno",idx) then
			if reader.isdbnull(idx) then
				_branchno = Nothing
			Else
				_branchno = reader.GetInt32(idx)
			End If
		End If
		if colidx.TryGetValue("contact_number",idx) then
			if reader.isdbnull(idx) then
				_contact_number = Nothing
			Else
				_contact_number = reader.GetString(idx)
			End If
		End If
		if colidx.TryGetValue("contact_email",idx) then
			if reader.isdbnull(idx) then
				_contact_email = Nothing
			Else
				_contact_email = reader.GetString(idx)
			End If
		End If
		if colidx.TryGetValue("contact_name",idx) then
			if reader.isdbnull(idx) then
				_contact_name = Nothing
			Else
				_contact_name = reader.GetString(idx)
			End If
		End If
		if colidx.TryGetValue("customer_address",idx) then
			if reader.isdbnull(idx) then
				_customer_address = Nothing
			Else
				_customer_address = reader.GetString(idx)
			End If
		End If
		if colidx.TryGetValue("is_confirmed",idx) then
			if reader.isdbnull(idx) then
				_is_confirmed = Nothing
			Else
				_is_confirmed = reader.GetBoolean(idx)
			End If
		End If
		if colidx.TryGetValue("is_cancelled",idx) then
			if reader.isdbnull(idx) then
				_is_cancelled = Nothing
			Else
				_is_cancelled = reader.GetBoolean(idx)
			End If
		End If
		if colidx.TryGetValue("followupdate",idx) then
			if reader.isdbnull(idx) then
				_followupdate = Nothing
			Else
				_followupdate = reader.GetDateTime(idx)
			End If
		End If
		if colidx.TryGetValue("quoteno",idx) then
			if reader.isdbnull(idx) then
				_quoteno = Nothing
			Else
				_quoteno = reader.GetInt32(idx)
			End If
		End If
		if colidx.TryGetValue("estimated_time_arrival",idx) then
			if reader.isdbnull(idx) then
				_estimated_time_arrival = Nothing
			Else
				_estimated_time_arrival = reader.GetDateTime(idx)
			End If
		End If
		if colidx.TryGetValue("is_print_proforma",idx) then
			if reader.isdbnull(idx) then
				_is_print_proforma = Nothing
			Else
				_is_print_proforma = reader.GetBoolean(idx)
			End If
		End If
		if colidx.TryGetValue("has_stock_allocated",idx) then
			if reader.isdbnull(idx) then
				_has_stock_allocated = Nothing
			Else
				_has_stock_allocated = reader.GetBoolean(idx)
			End If
		End If
		if colidx.TryGetValue("taxsystemno",idx) then
			if reader.isdbnull(idx) then
				_taxsystemno = Nothing
			Else
				_taxsystemno = reader.GetInt32(idx)
			End If
		End If
		if colidx.TryGetValue("webshop_order_id",idx) then
			if reader.isdbnull(idx) then
				_webshop_order_id = Nothing
			Else
				_webshop_order_id = reader.GetString(idx)
			End If
		End If
		if colidx.TryGetValue("webshop_updated",idx) then
			if reader.isdbnull(idx) then
				_webshop_updated = Nothing
			Else
				_webshop_updated = reader.GetDateTime(idx)
			End If
		End If
		if colidx.TryGetValue("customer_delivery_address",idx) then
			if reader.isdbnull(idx) then
				_customer_delivery_address = Nothing
			Else
				_customer_delivery_address = reader.GetString(idx)
			End If
		End If
		if colidx.TryGetValue("customer_delivery_trackingno",idx) then
			if reader.isdbnull(idx) then
				_customer_delivery_trackingno = Nothing
			Else
				_customer_delivery_trackingno = reader.GetString(idx)
			End If
		End If
		if colidx.TryGetValue("use_freehand_detail",idx) then
			if reader.isdbnull(idx) then
				_use_freehand_detail = Nothing
			Else
				_use_freehand_detail = reader.GetBoolean(idx)
			End If
		End If
		if colidx.TryGetValue("freehand_detail_description",idx) then
			if reader.isdbnull(idx) then
				_freehand_detail_description = Nothing
			Else
				_freehand_detail_description = reader.GetString(idx)
			End If
		End If
		if colidx.TryGetValue("sending_warehouseno",idx) then
			if reader.isdbnull(idx) then
				_sending_warehouseno = Nothing
			Else
				_sending_warehouseno = reader.GetInt32(idx)
			End If
		End If
		if colidx.TryGetValue("packing_warehouseno",idx) then
			if reader.isdbnull(idx) then
				_packing_warehouseno = Nothing
			Else
				_packing_warehouseno = reader.GetInt32(idx)
			End If
		End If
		if colidx.TryGetValue("projectno",idx) then
			if reader.isdbnull(idx) then
				_projectno = Nothing
			Else
				_projectno = reader.GetInt32(idx)
			End If
		End If
		if colidx.TryGetValue("is_deposit_paid",idx) then
			if reader.isdbnull(idx) then
				_is_deposit_paid = Nothing
			Else
				_is_deposit_paid = reader.GetBoolean(idx)
			End If
		End If
		if colidx.TryGetValue("deposit_amount_paid",idx) then
			if reader.isdbnull(idx) then
				_deposit_amount_paid = Nothing
			Else
				_deposit_amount_paid = reader.GetDecimal(idx)
				' The deposit amount gets the same upper cap only.
				If _deposit_amount_paid > MaxValuePrecisionScale(12,2) Then _deposit_amount_paid = MaxValuePrecisionScale(12,2)
			End If
		End If
		if colidx.TryGetValue("currencyno",idx) then
			if reader.isdbnull(idx) then
				_currencyno = Nothing
			Else
				_currencyno = reader.GetInt32(idx)
			End If
		End If
		if colidx.TryGetValue("currency_roe_default",idx) then
			if reader.isdbnull(idx) then
				_currency_roe_default = Nothing
			Else
				_currency_roe_default = reader.GetDecimal(idx)
				' The exchange rate is capped above on read and otherwise kept as read, decimals
				' included.
				If _currency_roe_default > MaxValuePrecisionScale(12,2) Then _currency_roe_default = MaxValuePrecisionScale(12,2)
			End If
		End If
		if colidx.TryGetValue("internal_note",idx) then
			if reader.isdbnull(idx) then
				_internal_note = Nothing
			Else
				_internal_note = reader.GetString(idx)
			End If
		End If
		if colidx.TryGetValue("signature_image",idx) then
			if reader.isdbnull(idx) then
				_signature_image = Nothing
			Else
				' The binary column is read with GetValue and cast to a byte array.
				_signature_image = ctype(reader.GetValue(idx),[Byte]())
			End If
		End If
		if colidx.TryGetValue("signature_data",idx) then
			if reader.isdbnull(idx) then
				_signature_data = Nothing
			Else
				_signature_data = reader.GetString(idx)
			End If
		End If
		if colidx.TryGetValue("created_datetime",idx) then
			if reader.isdbnull(idx) then
				_created_datetime = Nothing
			Else
				_created_datetime = reader.GetDateTime(idx)
			End If
		End If
		if colidx.TryGetValue("is_partial_invoiced",idx) then
			if reader.isdbnull(idx) then
				_is_partial_invoiced = Nothing
			Else
				_is_partial_invoiced = reader.GetBoolean(idx)
			End If
		End If
		if colidx.TryGetValue("allow_abovemaxdiscount",idx) then
			if reader.isdbnull(idx) then
				_allow_abovemaxdiscount = Nothing
			Else
				_allow_abovemaxdiscount = reader.GetBoolean(idx)
			End If
		End If
		if colidx.TryGetValue("allow_belowcost",idx) then
			if reader.isdbnull(idx) then
				_allow_belowcost = Nothing
			Else
				_allow_belowcost = reader.GetBoolean(idx)
			End If
		End If
		if colidx.TryGetValue("allow_belowminstgroupmarkup",idx) then
			if reader.isdbnull(idx) then
				_allow_belowminstgroupmarkup = Nothing
			Else
				_allow_belowminstgroupmarkup = reader.GetBoolean(idx)
			End If
		End If
		if colidx.TryGetValue("creditlimit_bypass_approved",idx) then
			if reader.isdbnull(idx) then
				_creditlimit_bypass_approved = Nothing
			Else
				_creditlimit_bypass_approved = reader.GetBoolean(idx)
			End If
		End If
		if colidx.TryGetValue("allow_negativestock",idx) then
			if reader.isdbnull(idx) then
				_allow_negativestock = Nothing
			Else
				_allow_negativestock = reader.GetBoolean(idx)
			End If
		End If
		if colidx.TryGetValue("customer_billing_addressno",idx) then
			if reader.isdbnull(idx) then
				_customer_billing_addressno = Nothing
			Else
				_customer_billing_addressno = reader.GetInt32(idx)
			End If
		End If
		if colidx.TryGetValue("customer_delivery_addressno",idx) then
			if reader.isdbnull(idx) then
				_customer_delivery_addressno = Nothing
			Else
				' The last mapped column; no related records are loaded on this path, so their
				' caches stay as they were.
				_customer_delivery_addressno = reader.GetInt32(idx)
			End If
		End If
	End Sub

End Class

End Namespace
