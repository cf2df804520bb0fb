' Keeps one DB_SERVICEITEMS row in memory on top of DDbase and a MelreDorContext held in _ddx.
' Rows come in through _FromSQLReader or _FromDictionary, which write the backing fields directly,
' and go out through _ToDictionary. Edits made through the property setters take a longer path: a
' length cut or decimal clamp, PropertyModify, an equality test and, for the six link ids, an
' existence lookup, all before PropertyHasChanged fires. Each link pairs an id property with a
' lazily loaded object, an is-loaded test, and unload, load and set methods that share one cache
' field. A context must be set before lookups or loads can run, and while its _loading flag is
' True the setters skip clamping and lookups.
Imports System.ComponentModel

Namespace DD.Customer
''' <summary>
''' Record for table DB_SERVICEITEMS, keyed by serviceitemno. Each link is held twice: an id field
''' that is serialized and stored, and a cached object that is left out of DataContract and Json
''' output and fetched from _ddx on demand. Setters pass each value through PropertyModify and raise
''' PropertyHasChanged only when the stored value changes.
''' </summary>
<Serializable, Runtime.Serialization.DataContract>
Public Class Db_Serviceitems
	Inherits DDbase

	''' <summary>
	''' Runs only the DDbase constructor, so every field starts at its type default: ids, counters
	''' and decimals 0, flags False, and nullable ids, dates and text Nothing. No linked object is
	''' cached.
	''' </summary>
	Public sub New()
		MyBase.New()
	End Sub

	''' <summary>
	''' IgnoreDataMember keeps the table name out of DataContract output. It is a constant text and
	''' carries no row data.
	''' </summary>
	<Runtime.Serialization.IgnoreDataMember>
	Public Overrides ReadOnly Property __table As String
		Get
			Return "DB_SERVICEITEMS"
		End Get
	End Property

	''' <summary>
	''' Setting goes through the serviceitemno setter, so the Object is converted to Integer on
	''' assignment and throws if it cannot be, and PropertyModify and the change event apply.
	''' </summary>
	<Runtime.Serialization.IgnoreDataMember>
	Public Overrides Property __primarykey As Object
		Get
			' Before an id is assigned this is 0, the Integer default.
			Return serviceitemno
		End Get
		Set(value As Object)
			' Example: assigning a boxed Long 12 to a record whose id is 0 stores 12 and raises
			' the serviceitemno change. Assigning 12 again afterwards is silent.
			serviceitemno = value
		End Set
	End Property

	''' <summary>
	''' Matches the key used for the id in _Fields, _ToDictionary and both loaders, so the column
	''' name and the dictionary key are the same text.
	''' </summary>
	<Runtime.Serialization.IgnoreDataMember>
	Public Overrides ReadOnly Property __pkcolname As String
		Get
			Return "serviceitemno"
		End Get
	End Property

	''' <summary>
	''' Never Nothing; an unassigned id reads "0".
	''' </summary>
	Public ReadOnly Property serviceitemno_NiceID() As String
		Get
			Return serviceitemno.ToString
		End Get
	End Property

	''' <summary>
	''' Backing store for the key. The three loaders write it directly, so an id read from a row
	''' never goes through PropertyModify and raises no change.
	''' </summary>
	Private _serviceitemno As Integer
	<Runtime.Serialization.DataMember()>
	Public Overridable Property serviceitemno() As Integer
		Get
			Return _serviceitemno
		End Get
		Set(value As Integer)
			' doupdate gathers every reason to store and notify. The store and the event below
			' happen together or not at all.
			Dim doupdate As Boolean = False
			' Every setter in this record hands its value to PropertyModify before comparing. The
			' value returned is the one compared and stored, not the one the caller passed.
			value = PropertyModify("serviceitemno", value)
			' The change event is raised only when the value differs, so assigning the current
			' value is silent.
			If _serviceitemno <> value Then
				doupdate = True
			End If
			If doupdate Then
				_serviceitemno = value
				PropertyHasChanged("serviceitemno")
			End If
		End Set
	End Property

	''' <summary>
	''' Stored flag with the same setter shape as serviceitemno. A DBNull column or dictionary entry
	''' loads it as False, the same as its default.
	''' </summary>
	Private _aktief As Boolean
	<Runtime.Serialization.DataMember()>
	Public Overridable Property aktief() As Boolean
		Get
			Return _aktief
		End Get
		Set(value As Boolean)
			Dim doupdate As Boolean = False
			value = PropertyModify("aktief", value)
			If _aktief <> value Then
				doupdate = True
			End If
			If doupdate Then
				_aktief = value
				PropertyHasChanged("aktief")
			End If
		End Set
	End Property

	''' <summary>
	''' Nothing means the record has no branch. The setters never store 0, but _FromDictionary and
	''' _FromSQLReader can, and Branch then treats 0 as a real id to load.
	''' </summary>
	Private _branchno As Integer?
	<Runtime.Serialization.DataMember()>
	Public Overridable Property branchno() As Integer?
		Get
			Return _branchno
		End Get
		Set(value As Integer?)
			' Zero means no link: it is stored as an empty id, so setting 0 clears the link and
			' raises the change. An empty value makes this comparison Nothing, which If treats as
			' False, so it passes through unchanged.
			If value = 0 Then value = New Integer?
			Dim doupdate As Boolean = False
			' PropertyModify receives the value after the zero mapping, so for an input of 0 it
			' sees Nothing. A 0 that PropertyModify returns is not mapped again and is stored as
			' an id.
			value = PropertyModify("branchno", value)
			' Example: stored 5 and new 5 is no change; stored 5 and new Nothing is a change;
			' stored Nothing and new Nothing is no change. Nullable Equals compares the wrapped
			' numbers, not references.
			If value Is Nothing Then
				If _branchno IsNot Nothing Then
					doupdate = True
				End If
			Else
				If Not value.Equals(_branchno) Then
					doupdate = True
				End If
			End If
			If doupdate Then
				' The lookup runs only with a context, a non-empty id, outside a load, and with
				' __checkForeignExists on. It throws before any field is touched, so a missing row
				' leaves the old id and cached object in place.
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) Then
					' On a miss the message names the table and the id. For example, setting 7
					' with no such branch throws "C_BRANCHES #7 Does Not Exist In Database
					' [Db_Serviceitems]".
					If Not _ddx.Exists(Of melredor.Common.C_Branches)(value) Then
						Throw New DatabaseNotFoundException(String.Format("C_BRANCHES #{0} Does Not Exist In Database [Db_Serviceitems]", value))
					End If
				End If

				' The cached object is dropped so that the next Branch read fetches the row for
				' the new id instead of returning the object for the old one.
				_Branch = Nothing
				_branchno = value
				' Raised last, after the cache is cleared and the new id is stored. A handler that
				' reads Branch under auto-load therefore gets the row for the new id.
				PropertyHasChanged("branchno")
			End If
		End Set
	End Property

	''' <summary>
	''' Browsable(True) keeps the linked object visible to property grids and data binding that list
	''' properties through TypeDescriptor, even though the serializers skip it.
	''' </summary>
	<Browsable(True)>
	<Runtime.Serialization.IgnoreDataMember()>
	<Newtonsoft.Json.JsonIgnore()>
	Public Overridable ReadOnly Property Branch As melredor.Common.C_Branches
		Get
			' An empty id returns Nothing without touching the context. A set id with nothing
			' cached loads on demand when __AutoLoad is on and throws otherwise, so callers
			' without auto-load must call loadBranch first.
			If Not _branchno.HasValue Then Return Nothing

			If _Branch Is Nothing Then
				If __AutoLoad Then
					' Auto-load calls loadBranch with both options False, so this path always uses
					' Load, never LoadCached, and never forces a reload.
					loadBranch()
				Else
					' This is a plain Exception, not DatabaseNotFoundException, so code that
					' catches only the lookup failure type does not catch it.
					Throw New Exception("Attempted to access Branch before calling loadBranch [C_BRANCHES]")
				End If
			End If
			' With auto-load on but no context, loadBranch returns early and this returns Nothing
			' even though branchno is set.
			Return _Branch
		End Get
	End Property

	''' <summary>
	''' Nothing when there is no link, so callers can tell an empty link from an id.
	''' </summary>
	Public ReadOnly Property branchno_NiceID As String
		Get
			If Not branchno.HasValue Then Return Nothing
			' An id of 42 gives "42". An id of 0 that came in through a loader gives "0", because
			' only the setter maps 0 to empty.
			Return branchno.ToString
		End Get
	End Property

	''' <summary>
	''' The only cache for the linked branch. loadBranch and setBranch fill it; the branchno setter
	''' and unloadBranch clear it. _FromDictionary and _FromSQLReader leave it untouched.
	''' </summary>
	Private _Branch As melredor.Common.C_Branches = Nothing

	''' <summary>
	''' Reads only the cache field, so it never triggers auto-load or a query. It answers True for
	''' any cached object, whatever that object's key.
	''' </summary>
	Public Function isloadedBranch() As Boolean
		If _Branch Is Nothing Then
			Return False
		Else
			Return True
		End If
	End Function

	''' <summary>
	''' Drops only the cached object; branchno is kept, so the next Branch read loads again under
	''' auto-load or throws without it.
	''' </summary>
	Public Sub unloadBranch()
		_Branch = Nothing
	End Sub

	''' <summary>
	''' Brings _Branch in line with _branchno. Without a context it returns silently under
	''' __AutoLoad and throws otherwise. cached selects LoadCached instead of Load.
	''' </summary>
	Public Sub loadBranch(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
		' The context is read once into a local, so the null test and the later Load or LoadCached
		' call use the same context.
		Dim ddx As MelreDorContext = _ddx

		If ddx Is Nothing Then
			' Under auto-load a missing context is not an error. The cache is left as it was, so
			' Branch returns whatever was already cached, which is Nothing when nothing was.
			If __AutoLoad Then
				Exit Sub
			Else
				Throw New Exception("_ddx DataContext not set - loadBranch")
			End If
		End If

		' An empty id clears the cached object instead of querying.
		If Not _branchno.HasValue Then
			_Branch = Nothing
		Else
			If Not _Branch Is Nothing Then
				' With reload True the key test is skipped entirely. An object already cached for
				' the same id is then fetched again and replaced.
				If Not reload Then
					' The outer check already rules out Nothing, so only the key test counts:
					' without reload, the fetch is skipped when the cached object's key equals
					' _branchno, and an object held for a different id is fetched again.
					If _Branch Is Nothing OrElse Not (_Branch.__primarykey <> _branchno) Then
						Exit Sub
					End If
				End If
			End If
			
			' Whatever Load or LoadCached returns becomes the cache, including Nothing. A Nothing
			' result leaves isloadedBranch False, so the next Branch read with auto-load on calls
			' loadBranch again.
			If cached Then
				_Branch = ddx.LoadCached(Of melredor.Common.C_Branches)(_branchno)
			Else
				_Branch = ddx.Load(Of melredor.Common.C_Branches)(_branchno)
			End If
		End If		
	End Sub

	''' <summary>
	''' Links a Branch object directly. It writes _Branch and _branchno itself, so PropertyModify,
	''' the zero-to-empty mapping and the existence lookup in the branchno setter are all skipped,
	''' and any object can be linked without a database check.
	''' </summary>
	Public Sub setBranch(ob As melredor.Common.C_Branches)
		' Starts False and is decided in two steps: first a reference comparison with the cached
		' object, then a key comparison with the stored id.
		Dim actionfired As Boolean

		If isloadedBranch() Then
			' The object is already cached at this point, so reading Branch does not trigger a
			' load; the comparison is by reference, not by key.
			If Not Branch Is ob Then
				actionfired = True
			Else
				actionfired = False
			End If
		Else
			' With nothing cached, a change is assumed at first. For a non-Nothing argument, the
			' key test below has the final say.
			actionfired = True
		End If

		' The new object is cached before the ids are compared, so Branch returns ob afterwards
		' even when no change event is raised.
		_Branch = ob

		' Passing Nothing always raises the change event, even when branchno was already empty,
		' because both earlier branches set actionfired to True for a Nothing argument.
		If ob Is Nothing Then
			' Clears the id directly rather than through the setter, so PropertyModify does not
			' run and no lookup is made.
			_branchno = Nothing
		Else
			' For a non-Nothing object only the key decides: a different object with the same key
			' raises nothing, and any new key raises the event. The key goes through
			' Convert.ToInt32, which throws for a value it cannot convert.
			If _branchno IsNot Nothing AndAlso _branchno = ob.__primarykey Then
				' Example: branchno 5, nothing cached, ob keyed 5. The flag starts True and
				' becomes False here, so ob is cached and no event fires.
				actionfired = False
			Else
				' Convert.ToInt32 accepts any boxed numeric key. A key held as a Long 9 becomes 9,
				' and because 9 differs from the stored id, the event fires.
				_branchno = Convert.ToInt32(ob.__primarykey)
				actionfired = True
			End If							
		End If

		If actionfired Then
			' Raised under the id's name, branchno, so listeners see a link change as a change of
			' the stored column.
			PropertyHasChanged("branchno")
		End If
	End Sub

	''' <summary>
	''' Same conventions as _branchno: Nothing means no customer, and only the loaders can put a 0
	''' here.
	''' </summary>
	Private _custno As Integer?
	<Runtime.Serialization.DataMember()>
	Public Overridable Property custno() As Integer?
		Get
			Return _custno
		End Get
		Set(value As Integer?)
			' Same rules as branchno: 0 clears the link, and the DBMASTER lookup can throw before
			' anything changes.
			If value = 0 Then value = New Integer?
			Dim doupdate As Boolean = False
			value = PropertyModify("custno", value)
			If value Is Nothing Then
				If _custno IsNot Nothing Then
					doupdate = True
				End If
			Else
				If Not value.Equals(_custno) Then
					doupdate = True
				End If
			End If
			If doupdate Then
				' If any of these conditions is false, any id is accepted without a query: no
				' context, an empty id, a load in progress, or __checkForeignExists off.
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) Then
					If Not _ddx.Exists(Of melredor.Customer.Dbmaster)(value) Then
						Throw New DatabaseNotFoundException(String.Format("DBMASTER #{0} Does Not Exist In Database [Db_Serviceitems]", value))
					End If
				End If

				' Dropped so the next Cust read fetches the customer for the new id.
				_Cust = Nothing
				_custno = value
				PropertyHasChanged("custno")
			End If
		End Set
	End Property

	''' <summary>
	''' Like Branch, hidden from DataContract and Json.NET output, so those formats carry only
	''' custno for this link.
	''' </summary>
	<Browsable(True)>
	<Runtime.Serialization.IgnoreDataMember()>
	<Newtonsoft.Json.JsonIgnore()>
	Public Overridable ReadOnly Property Cust As melredor.Customer.Dbmaster
		Get
			' Same access rules as Branch: empty id gives Nothing; otherwise it auto-loads or
			' throws.
			If Not _custno.HasValue Then Return Nothing

			If _Cust Is Nothing Then
				If __AutoLoad Then
					' loadCust is called with its default arguments, so the auto-load path always
					' uses Load, never LoadCached.
					loadCust()
				Else
					' Thrown only when auto-load is off and nothing is cached. Calling loadCust or
					' setCust first avoids it.
					Throw New Exception("Attempted to access Cust before calling loadCust [DBMASTER]")
				End If
			End If
			Return _Cust
		End Get
	End Property

	''' <summary>
	''' Returns Nothing when there is no customer, not an empty string. An id of 31 gives "31".
	''' </summary>
	Public ReadOnly Property custno_NiceID As String
		Get
			If Not custno.HasValue Then Return Nothing
			Return custno.ToString
		End Get
	End Property

	''' <summary>
	''' Cached customer for _custno. The custno setter and unloadCust clear it; loadCust and setCust
	''' fill it.
	''' </summary>
	Private _Cust As melredor.Customer.Dbmaster = Nothing

	''' <summary>
	''' Tests only the cache field. After setCust(Nothing), or after custno changes through its
	''' setter, it returns False until the next load.
	''' </summary>
	Public Function isloadedCust() As Boolean
		If _Cust Is Nothing Then
			Return False
		Else
			Return True
		End If
	End Function

	''' <summary>
	''' Only the cache is dropped. custno keeps its value and no change event is raised.
	''' </summary>
	Public Sub unloadCust()
		_Cust = Nothing
	End Sub

	''' <summary>
	''' Same steps as loadBranch, for the customer record.
	''' </summary>
	Public Sub loadCust(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
		Dim ddx As MelreDorContext = _ddx

		' A missing context ends the call quietly under auto-load and throws otherwise, before the
		' id is even looked at.
		If ddx Is Nothing Then
			If __AutoLoad Then
				Exit Sub
			Else
				Throw New Exception("_ddx DataContext not set - loadCust")
			End If
		End If

		' With a context present, an empty custno clears the cache even when reload is False, so
		' an old customer is not kept for an empty id.
		If Not _custno.HasValue Then
			_Cust = Nothing
		Else
			If Not _Cust Is Nothing Then
				' Without reload, a cached customer whose key equals custno ends the call with no
				' query.
				If Not reload Then
					If _Cust Is Nothing OrElse Not (_Cust.__primarykey <> _custno) Then
						Exit Sub
					End If
				End If
			End If
			
			' cached True chooses LoadCached. Either way, the result replaces the cache, even when
			' it is Nothing.
			If cached Then
				_Cust = ddx.LoadCached(Of melredor.Customer.Dbmaster)(_custno)
			Else
				_Cust = ddx.Load(Of melredor.Customer.Dbmaster)(_custno)
			End If
		End If		
	End Sub

	''' <summary>
	''' Same rules as setBranch: no setter logic or lookup, Nothing always raises the event, and a
	''' non-Nothing object raises it only when the key changes.
	''' </summary>
	Public Sub setCust(ob As melredor.Customer.Dbmaster)
		' Same two-step decision as setBranch: first a reference comparison with the cached
		' customer, then a key comparison with custno.
		Dim actionfired As Boolean

		If isloadedCust() Then
			' Cust is read only when something is cached, so this read does not reach loadCust or
			' the auto-load exception.
			If Not Cust Is ob Then
				actionfired = True
			Else
				actionfired = False
			End If
		Else
			actionfired = True
		End If

		_Cust = ob

		If ob Is Nothing Then
			_custno = Nothing
		Else
			' Example: custno 12 and ob keyed 12 raise no event, even when a different customer
			' object was cached before.
			If _custno IsNot Nothing AndAlso _custno = ob.__primarykey Then
				actionfired = False
			Else
				' A customer keyed 30 stores custno 30, and the event fires even if nothing was
				' cached. No DBMASTER lookup is made on this path.
				_custno = Convert.ToInt32(ob.__primarykey)
				actionfired = True
			End If							
		End If

		If actionfired Then
			PropertyHasChanged("custno")
		End If
	End Sub

	''' <summary>
	''' Empty by default. The loaders set it from a row or a dictionary without going through the
	''' setter.
	''' </summary>
	Private _datebought As Date?
	<Runtime.Serialization.DataMember()>
	Public Overridable Property datebought() As Date?
		Get
			Return _datebought
		End Get
		Set(value As Date?)
			Dim doupdate As Boolean = False
			' Dates get no clamping or range check here. The value PropertyModify returns is
			' compared and stored as it is.
			value = PropertyModify("datebought", value)
			If value Is Nothing Then
				If _datebought IsNot Nothing Then
					doupdate = True
				End If
			Else
				' DateTime equality compares ticks only, so the same moment with a different Kind
				' is not treated as a change.
				If Not value.Equals(_datebought) Then
					doupdate = True
				End If
			End If
			If doupdate Then
				_datebought = value
				PropertyHasChanged("datebought")
			End If
		End Set
	End Property

	''' <summary>
	''' Set through the setter, this holds at most 150 characters. The loaders can put longer text
	''' here.
	''' </summary>
	Private _description As String
	<Runtime.Serialization.DataMember()>
	Public Overridable Property description() As String
		Get
			Return _description
		End Get
		Set(value As String)
			Dim doupdate As Boolean = False
			' Text over 150 characters is cut to its first 150, so a 200-character value keeps
			' characters 1 to 150. Cutting sets doupdate by itself, so the change event fires even
			' when the cut text equals the stored value. The limit applies before PropertyModify,
			' and whatever PropertyModify returns is stored as given.
			If Not value Is Nothing AndAlso value.Length > 150 Then
				value = value.Substring(0, 150)
				doupdate = True
			End If
			value = PropertyModify("description", value)
			' An empty string is not Nothing. Setting "" over a stored Nothing goes to the Else
			' branch, where "".Equals(Nothing) is False, so the change is raised; the reverse
			' change raises it too.
			If value Is Nothing Then
				If _description IsNot Nothing Then
					doupdate = True
				End If
			Else
				' String.Equals compares ordinally, so a change of case alone counts as a change.
				If Not value.Equals(_description) Then
					doupdate = True
				End If
			End If
			If doupdate Then
				_description = value
				PropertyHasChanged("description")
			End If
		End Set
	End Property

	''' <summary>
	''' Nothing in this record stamps editdate on its own; it changes only when set or loaded.
	''' </summary>
	Private _editdate As Date?
	<Runtime.Serialization.DataMember()>
	Public Overridable Property editdate() As Date?
		Get
			Return _editdate
		End Get
		Set(value As Date?)
			Dim doupdate As Boolean = False
			value = PropertyModify("editdate", value)
			If value Is Nothing Then
				If _editdate IsNot Nothing Then
					doupdate = True
				End If
			Else
				If Not value.Equals(_editdate) Then
					doupdate = True
				End If
			End If
			If doupdate Then
				_editdate = value
				PropertyHasChanged("editdate")
			End If
		End Set
	End Property

	Private _engineno As String
	<Runtime.Serialization.DataMember()>
	Public Overridable Property engineno() As String
		Get
			Return _engineno
		End Get
		Set(value As String)
			Dim doupdate As Boolean = False
			' Same rules as description, with a limit of 50 characters.
			If Not value Is Nothing AndAlso value.Length > 50 Then
				value = value.Substring(0, 50)
				doupdate = True
			End If
			' Example: a 50-character engine number passes uncut. At 51 characters the last one is
			' dropped, and the event fires even if the first 50 match what is stored.
			value = PropertyModify("engineno", value)
			If value Is Nothing Then
				If _engineno IsNot Nothing Then
					doupdate = True
				End If
			Else
				If Not value.Equals(_engineno) Then
					doupdate = True
				End If
			End If
			If doupdate Then
				_engineno = value
				PropertyHasChanged("engineno")
			End If
		End Set
	End Property

	Private _fixedcharge As Decimal
	<Runtime.Serialization.DataMember()>
	Public Overridable Property fixedcharge() As Decimal
		Get
			Return _fixedcharge
		End Get
		Set(value As Decimal)
			Dim doupdate As Boolean = False
			' Out-of-range values are clamped to the bound for precision 12 and scale 2, except
			' while the context is loading, so values assigned during a load keep what they hold.
			' Clamping runs before PropertyModify, and its result is not clamped again.
			If value > MaxValuePrecisionScale(12, 2) Then
				' A missing context counts as not loading, so a record with no context always
				' clamps.
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MaxValuePrecisionScale(12, 2)
				End If
			End If
			If value < MinValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MinValuePrecisionScale(12, 2)
				End If
			End If
			value = PropertyModify("fixedcharge", value)
			' Decimal equality ignores trailing zeros, so 1.50 and 1.5 count as equal and raise no
			' change.
			If _fixedcharge <> value Then
				doupdate = True
			End If
			If doupdate Then
				_fixedcharge = value
				PropertyHasChanged("fixedcharge")
			End If
		End Set
	End Property

	Private _itemcode As String
	<Runtime.Serialization.DataMember()>
	Public Overridable Property itemcode() As String
		Get
			Return _itemcode
		End Get
		Set(value As String)
			Dim doupdate As Boolean = False
			' Same rules as description, with a limit of 25 characters.
			If Not value Is Nothing AndAlso value.Length > 25 Then
				value = value.Substring(0, 25)
				doupdate = True
			End If
			' A 25-character code is kept as it is. A 26-character code is cut to its first 25
			' before PropertyModify sees it.
			value = PropertyModify("itemcode", value)
			If value Is Nothing Then
				If _itemcode IsNot Nothing Then
					doupdate = True
				End If
			Else
				If Not value.Equals(_itemcode) Then
					doupdate = True
				End If
			End If
			If doupdate Then
				_itemcode = value
				PropertyHasChanged("itemcode")
			End If
		End Set
	End Property

	''' <summary>
	''' Nothing means no bin location. A set id drives the Location property below.
	''' </summary>
	Private _locationno As Integer?
	<Runtime.Serialization.DataMember()>
	Public Overridable Property locationno() As Integer?
		Get
			Return _locationno
		End Get
		Set(value As Integer?)
			' Same rules as branchno: 0 clears the link, and the STBINLOCATIONS lookup can throw
			' before anything changes.
			If value = 0 Then value = New Integer?
			Dim doupdate As Boolean = False
			value = PropertyModify("locationno", value)
			If value Is Nothing Then
				If _locationno IsNot Nothing Then
					doupdate = True
				End If
			Else
				If Not value.Equals(_locationno) Then
					doupdate = True
				End If
			End If
			If doupdate Then
				' The STBINLOCATIONS lookup is skipped while _ddx._loading is True, so ids
				' assigned during a load are accepted without a query.
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) Then
					If Not _ddx.Exists(Of melredor.Stock.Stbinlocations)(value) Then
						Throw New DatabaseNotFoundException(String.Format("STBINLOCATIONS #{0} Does Not Exist In Database [Db_Serviceitems]", value))
					End If
				End If

				' Dropped so the next Location read fetches the bin location for the new id.
				_Location = Nothing
				_locationno = value
				PropertyHasChanged("locationno")
			End If
		End Set
	End Property

	<Browsable(True)>
	<Runtime.Serialization.IgnoreDataMember()>
	<Newtonsoft.Json.JsonIgnore()>
	Public Overridable ReadOnly Property Location As melredor.Stock.Stbinlocations
		Get
			If Not _locationno.HasValue Then Return Nothing

			If _Location Is Nothing Then
				If __AutoLoad Then
					' Called with default arguments. With auto-load on but no context it returns
					' without loading, and Location then gives Nothing.
					loadLocation()
				Else
					Throw New Exception("Attempted to access Location before calling loadLocation [STBINLOCATIONS]")
				End If
			End If
			' A cached object is returned without checking its key against locationno. After a
			' loader changes the id, unloadLocation or loadLocation brings the cache back in line.
			Return _Location
		End Get
	End Property

	''' <summary>
	''' Returns Nothing when there is no location. An id of 8 gives "8".
	''' </summary>
	Public ReadOnly Property locationno_NiceID As String
		Get
			If Not locationno.HasValue Then Return Nothing
			Return locationno.ToString
		End Get
	End Property

	''' <summary>
	''' Cached bin location. The locationno setter and unloadLocation clear it; loadLocation and
	''' setLocation fill it.
	''' </summary>
	Private _Location As melredor.Stock.Stbinlocations = Nothing

	''' <summary>
	''' True for any cached bin location, whatever its key. It never queries the context.
	''' </summary>
	Public Function isloadedLocation() As Boolean
		If _Location Is Nothing Then
			Return False
		Else
			Return True
		End If
	End Function

	''' <summary>
	''' The cache is dropped but locationno is kept, so with auto-load off the next Location read
	''' throws until loadLocation runs.
	''' </summary>
	Public Sub unloadLocation()
		_Location = Nothing
	End Sub

	''' <summary>
	''' Same steps as loadBranch, for the bin location.
	''' </summary>
	Public Sub loadLocation(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
		Dim ddx As MelreDorContext = _ddx

		If ddx Is Nothing Then
			If __AutoLoad Then
				Exit Sub
			Else
				Throw New Exception("_ddx DataContext not set - loadLocation")
			End If
		End If

		' An empty locationno clears the cache with no query, whatever reload says.
		If Not _locationno.HasValue Then
			_Location = Nothing
		Else
			If Not _Location Is Nothing Then
				If Not reload Then
					If _Location Is Nothing OrElse Not (_Location.__primarykey <> _locationno) Then
						Exit Sub
					End If
				End If
			End If
			
			' Uses LoadCached when cached is True and Load otherwise. The result replaces the
			' cache even when it is Nothing.
			If cached Then
				_Location = ddx.LoadCached(Of melredor.Stock.Stbinlocations)(_locationno)
			Else
				_Location = ddx.Load(Of melredor.Stock.Stbinlocations)(_locationno)
			End If
		End If		
	End Sub

	''' <summary>
	''' Same rules as setBranch for the bin location link.
	''' </summary>
	Public Sub setLocation(ob As melredor.Stock.Stbinlocations)
		Dim actionfired As Boolean

		If isloadedLocation() Then
			' With something cached, Location just returns the field, so this reference test does
			' not start a load.
			If Not Location Is ob Then
				actionfired = True
			Else
				actionfired = False
			End If
		Else
			actionfired = True
		End If

		_Location = ob

		If ob Is Nothing Then
			_locationno = Nothing
		Else
			If _locationno IsNot Nothing AndAlso _locationno = ob.__primarykey Then
				actionfired = False
			Else
				' Example: locationno Nothing and ob keyed 14 stores 14 and raises locationno. No
				' STBINLOCATIONS lookup is made.
				_locationno = Convert.ToInt32(ob.__primarykey)
				actionfired = True
			End If							
		End If

		If actionfired Then
			PropertyHasChanged("locationno")
		End If
	End Sub

	Private _make As String
	<Runtime.Serialization.DataMember()>
	Public Overridable Property make() As String
		Get
			Return _make
		End Get
		Set(value As String)
			Dim doupdate As Boolean = False
			' Same rules as description, with a limit of 50 characters.
			If Not value Is Nothing AndAlso value.Length > 50 Then
				value = value.Substring(0, 50)
				doupdate = True
			End If
			' Set through the setter, make never holds more than 50 characters; text from the
			' loaders is kept at any length.
			value = PropertyModify("make", value)
			If value Is Nothing Then
				If _make IsNot Nothing Then
					doupdate = True
				End If
			Else
				If Not value.Equals(_make) Then
					doupdate = True
				End If
			End If
			If doupdate Then
				_make = value
				PropertyHasChanged("make")
			End If
		End Set
	End Property

	Private _memo As String
	<Runtime.Serialization.DataMember()>
	Public Overridable Property memo() As String
		Get
			Return _memo
		End Get
		Set(value As String)
			Dim doupdate As Boolean = False
			' memo has no length limit, unlike the other text fields.
			value = PropertyModify("memo", value)
			' With no cut, whatever PropertyModify returns is stored whole, at any length.
			If value Is Nothing Then
				If _memo IsNot Nothing Then
					doupdate = True
				End If
			Else
				If Not value.Equals(_memo) Then
					doupdate = True
				End If
			End If
			If doupdate Then
				_memo = value
				PropertyHasChanged("memo")
			End If
		End Set
	End Property

	Private _model As String
	<Runtime.Serialization.DataMember()>
	Public Overridable Property model() As String
		Get
			Return _model
		End Get
		Set(value As String)
			Dim doupdate As Boolean = False
			' Same rules as description, with a limit of 50 characters.
			If Not value Is Nothing AndAlso value.Length > 50 Then
				value = value.Substring(0, 50)
				doupdate = True
			End If
			' A 60-character model keeps its first 50. Nothing from the cut-off part is kept
			' anywhere.
			value = PropertyModify("model", value)
			If value Is Nothing Then
				If _model IsNot Nothing Then
					doupdate = True
				End If
			Else
				If Not value.Equals(_model) Then
					doupdate = True
				End If
			End If
			If doupdate Then
				_model = value
				PropertyHasChanged("model")
			End If
		End Set
	End Property

	Private _nextservicedate As Date?
	<Runtime.Serialization.DataMember()>
	Public Overridable Property nextservicedate() As Date?
		Get
			Return _nextservicedate
		End Get
		Set(value As Date?)
			Dim doupdate As Boolean = False
			value = PropertyModify("nextservicedate", value)
			If value Is Nothing Then
				If _nextservicedate IsNot Nothing Then
					doupdate = True
				End If
			Else
				If Not value.Equals(_nextservicedate) Then
					doupdate = True
				End If
			End If
			If doupdate Then
				_nextservicedate = value
				PropertyHasChanged("nextservicedate")
			End If
		End Set
	End Property

	Private _nota As String
	<Runtime.Serialization.DataMember()>
	Public Overridable Property nota() As String
		Get
			Return _nota
		End Get
		Set(value As String)
			Dim doupdate As Boolean = False
			' Same rules as description, with a limit of 250 characters.
			If Not value Is Nothing AndAlso value.Length > 250 Then
				value = value.Substring(0, 250)
				doupdate = True
			End If
			' Example: a 300-character note is cut to its first 250 before PropertyModify, and the
			' change event fires.
			value = PropertyModify("nota", value)
			If value Is Nothing Then
				If _nota IsNot Nothing Then
					doupdate = True
				End If
			Else
				If Not value.Equals(_nota) Then
					doupdate = True
				End If
			End If
			If doupdate Then
				_nota = value
				PropertyHasChanged("nota")
			End If
		End Set
	End Property

	Private _regno As String
	<Runtime.Serialization.DataMember()>
	Public Overridable Property regno() As String
		Get
			Return _regno
		End Get
		Set(value As String)
			Dim doupdate As Boolean = False
			' Same rules as description, with a limit of 50 characters.
			If Not value Is Nothing AndAlso value.Length > 50 Then
				value = value.Substring(0, 50)
				doupdate = True
			End If
			' A registration text of exactly 50 characters is kept. Only longer text is cut, and
			' cutting alone is enough to raise the event.
			value = PropertyModify("regno", value)
			If value Is Nothing Then
				If _regno IsNot Nothing Then
					doupdate = True
				End If
			Else
				If Not value.Equals(_regno) Then
					doupdate = True
				End If
			End If
			If doupdate Then
				_regno = value
				PropertyHasChanged("regno")
			End If
		End Set
	End Property

	Private _serieno As String
	<Runtime.Serialization.DataMember()>
	Public Overridable Property serieno() As String
		Get
			Return _serieno
		End Get
		Set(value As String)
			Dim doupdate As Boolean = False
			' Same rules as description, with a limit of 50 characters.
			If Not value Is Nothing AndAlso value.Length > 50 Then
				value = value.Substring(0, 50)
				doupdate = True
			End If
			' serieno follows the same 50-character limit as regno and vinno.
			value = PropertyModify("serieno", value)
			If value Is Nothing Then
				If _serieno IsNot Nothing Then
					doupdate = True
				End If
			Else
				If Not value.Equals(_serieno) Then
					doupdate = True
				End If
			End If
			If doupdate Then
				_serieno = value
				PropertyHasChanged("serieno")
			End If
		End Set
	End Property

	Private _servicemonth As String
	<Runtime.Serialization.DataMember()>
	Public Overridable Property servicemonth() As String
		Get
			Return _servicemonth
		End Get
		Set(value As String)
			Dim doupdate As Boolean = False
			' Same rules as description, with a limit of 20 characters.
			If Not value Is Nothing AndAlso value.Length > 20 Then
				value = value.Substring(0, 20)
				doupdate = True
			End If
			' servicemonth is stored as text, not as a date, so no date parsing or range check
			' applies. A 21-character value keeps its first 20.
			value = PropertyModify("servicemonth", value)
			If value Is Nothing Then
				If _servicemonth IsNot Nothing Then
					doupdate = True
				End If
			Else
				If Not value.Equals(_servicemonth) Then
					doupdate = True
				End If
			End If
			If doupdate Then
				_servicemonth = value
				PropertyHasChanged("servicemonth")
			End If
		End Set
	End Property

	Private _useredit As Integer
	<Runtime.Serialization.DataMember()>
	Public Overridable Property useredit() As Integer
		Get
			Return _useredit
		End Get
		Set(value As Integer)
			Dim doupdate As Boolean = False
			' Plain Integer with no range check or lookup. An empty column or dictionary entry
			' loads it as 0.
			value = PropertyModify("useredit", value)
			If _useredit <> value Then
				doupdate = True
			End If
			If doupdate Then
				_useredit = value
				PropertyHasChanged("useredit")
			End If
		End Set
	End Property

	Private _vinno As String
	<Runtime.Serialization.DataMember()>
	Public Overridable Property vinno() As String
		Get
			Return _vinno
		End Get
		Set(value As String)
			Dim doupdate As Boolean = False
			' Same rules as description, with a limit of 50 characters.
			If Not value Is Nothing AndAlso value.Length > 50 Then
				value = value.Substring(0, 50)
				doupdate = True
			End If
			value = PropertyModify("vinno", value)
			If value Is Nothing Then
				If _vinno IsNot Nothing Then
					doupdate = True
				End If
			Else
				If Not value.Equals(_vinno) Then
					doupdate = True
				End If
			End If
			If doupdate Then
				_vinno = value
				PropertyHasChanged("vinno")
			End If
		End Set
	End Property

	Private _weight As Decimal
	<Runtime.Serialization.DataMember()>
	Public Overridable Property weight() As Decimal
		Get
			Return _weight
		End Get
		Set(value As Decimal)
			Dim doupdate As Boolean = False
			' Same clamping rules as fixedcharge, with the (11, 4) bound.
			If value > MaxValuePrecisionScale(11, 4) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MaxValuePrecisionScale(11, 4)
				End If
			End If
			If value < MinValuePrecisionScale(11, 4) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MinValuePrecisionScale(11, 4)
				End If
			End If
			' The clamped weight goes to PropertyModify. Decimal comparison then decides the
			' event, so 2.5000 over a stored 2.5 raises nothing.
			value = PropertyModify("weight", value)
			If _weight <> value Then
				doupdate = True
			End If
			If doupdate Then
				_weight = value
				PropertyHasChanged("weight")
			End If
		End Set
	End Property

	Private _buydate As Date?
	<Runtime.Serialization.DataMember()>
	Public Overridable Property buydate() As Date?
		Get
			Return _buydate
		End Get
		Set(value As Date?)
			Dim doupdate As Boolean = False
			value = PropertyModify("buydate", value)
			If value Is Nothing Then
				If _buydate IsNot Nothing Then
					doupdate = True
				End If
			Else
				If Not value.Equals(_buydate) Then
					doupdate = True
				End If
			End If
			If doupdate Then
				_buydate = value
				PropertyHasChanged("buydate")
			End If
		End Set
	End Property

	Private _wherebought As String
	<Runtime.Serialization.DataMember()>
	Public Overridable Property wherebought() As String
		Get
			Return _wherebought
		End Get
		Set(value As String)
			Dim doupdate As Boolean = False
			' Same rules as description, with a limit of 255 characters.
			If Not value Is Nothing AndAlso value.Length > 255 Then
				value = value.Substring(0, 255)
				doupdate = True
			End If
			' Example: a 256-character place keeps its first 255, and the event fires even if
			' those match the stored text.
			value = PropertyModify("wherebought", value)
			If value Is Nothing Then
				If _wherebought IsNot Nothing Then
					doupdate = True
				End If
			Else
				If Not value.Equals(_wherebought) Then
					doupdate = True
				End If
			End If
			If doupdate Then
				_wherebought = value
				PropertyHasChanged("wherebought")
			End If
		End Set
	End Property

	Private _buyprice As Decimal
	<Runtime.Serialization.DataMember()>
	Public Overridable Property buyprice() As Decimal
		Get
			Return _buyprice
		End Get
		Set(value As Decimal)
			Dim doupdate As Boolean = False
			' Same clamping rules as fixedcharge, with the (11, 4) bound.
			If value > MaxValuePrecisionScale(11, 4) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MaxValuePrecisionScale(11, 4)
				End If
			End If
			If value < MinValuePrecisionScale(11, 4) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MinValuePrecisionScale(11, 4)
				End If
			End If
			' buyprice shares weight's (11, 4) bound, so both fields clamp at the same limits.
			value = PropertyModify("buyprice", value)
			If _buyprice <> value Then
				doupdate = True
			End If
			If doupdate Then
				_buyprice = value
				PropertyHasChanged("buyprice")
			End If
		End Set
	End Property

	Private _warranty As Decimal
	<Runtime.Serialization.DataMember()>
	Public Overridable Property warranty() As Decimal
		Get
			Return _warranty
		End Get
		Set(value As Decimal)
			Dim doupdate As Boolean = False
			' Same clamping rules as fixedcharge, with the (8, 4) bound, the narrowest numeric
			' range in this record.
			If value > MaxValuePrecisionScale(8, 4) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MaxValuePrecisionScale(8, 4)
				End If
			End If
			If value < MinValuePrecisionScale(8, 4) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MinValuePrecisionScale(8, 4)
				End If
			End If
			' Clamping here happens only outside a load. During a load an out-of-range warranty is
			' passed to PropertyModify unchanged.
			value = PropertyModify("warranty", value)
			If _warranty <> value Then
				doupdate = True
			End If
			If doupdate Then
				_warranty = value
				PropertyHasChanged("warranty")
			End If
		End Set
	End Property

	Private _conditionno As Integer?
	<Runtime.Serialization.DataMember()>
	Public Overridable Property conditionno() As Integer?
		Get
			Return _conditionno
		End Get
		Set(value As Integer?)
			' Same rules as branchno: 0 clears the link, and the DB_SERVICEITEM_CONDITION lookup
			' can throw before anything changes.
			If value = 0 Then value = New Integer?
			Dim doupdate As Boolean = False
			value = PropertyModify("conditionno", value)
			If value Is Nothing Then
				If _conditionno IsNot Nothing Then
					doupdate = True
				End If
			Else
				If Not value.Equals(_conditionno) Then
					doupdate = True
				End If
			End If
			If doupdate Then
				' Example: setting 3 with no such row throws "DB_SERVICEITEM_CONDITION #3 Does Not
				' Exist In Database [Db_Serviceitems]", and conditionno stays at its old value.
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) Then
					If Not _ddx.Exists(Of melredor.Customer.Db_Serviceitem_Condition)(value) Then
						Throw New DatabaseNotFoundException(String.Format("DB_SERVICEITEM_CONDITION #{0} Does Not Exist In Database [Db_Serviceitems]", value))
					End If
				End If

				' Dropped so the next Condition read fetches the row for the new id.
				_Condition = Nothing
				_conditionno = value
				PropertyHasChanged("conditionno")
			End If
		End Set
	End Property

	<Browsable(True)>
	<Runtime.Serialization.IgnoreDataMember()>
	<Newtonsoft.Json.JsonIgnore()>
	Public Overridable ReadOnly Property Condition As melredor.Customer.Db_Serviceitem_Condition
		Get
			If Not _conditionno.HasValue Then Return Nothing

			If _Condition Is Nothing Then
				If __AutoLoad Then
					' Called with default arguments, so this path never uses LoadCached.
					loadCondition()
				Else
					Throw New Exception("Attempted to access Condition before calling loadCondition [DB_SERVICEITEM_CONDITION]")
				End If
			End If
			Return _Condition
		End Get
	End Property

	''' <summary>
	''' Returns Nothing when there is no condition. An id of 3 gives "3".
	''' </summary>
	Public ReadOnly Property conditionno_NiceID As String
		Get
			If Not conditionno.HasValue Then Return Nothing
			Return conditionno.ToString
		End Get
	End Property

	Private _Condition As melredor.Customer.Db_Serviceitem_Condition = Nothing

	Public Function isloadedCondition() As Boolean
		If _Condition Is Nothing Then
			Return False
		Else
			Return True
		End If
	End Function

	''' <summary>
	''' Drops only the cached condition. conditionno keeps its value and no event is raised.
	''' </summary>
	Public Sub unloadCondition()
		_Condition = Nothing
	End Sub

	''' <summary>
	''' Same steps as loadBranch, for the condition record.
	''' </summary>
	Public Sub loadCondition(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
		Dim ddx As MelreDorContext = _ddx

		If ddx Is Nothing Then
			If __AutoLoad Then
				Exit Sub
			Else
				Throw New Exception("_ddx DataContext not set - loadCondition")
			End If
		End If

		If Not _conditionno.HasValue Then
			_Condition = Nothing
		Else
			If Not _Condition Is Nothing Then
				If Not reload Then
					' Without reload, a cached condition whose key matches conditionno ends the
					' call here without a query.
					If _Condition Is Nothing OrElse Not (_Condition.__primarykey <> _conditionno) Then
						Exit Sub
					End If
				End If
			End If
			
			If cached Then
				_Condition = ddx.LoadCached(Of melredor.Customer.Db_Serviceitem_Condition)(_conditionno)
			Else
				_Condition = ddx.Load(Of melredor.Customer.Db_Serviceitem_Condition)(_conditionno)
			End If
		End If		
	End Sub

	''' <summary>
	''' Same rules as setBranch for the condition link.
	''' </summary>
	Public Sub setCondition(ob As melredor.Customer.Db_Serviceitem_Condition)
		Dim actionfired As Boolean

		If isloadedCondition() Then
			If Not Condition Is ob Then
				actionfired = True
			Else
				actionfired = False
			End If
		Else
			actionfired = True
		End If

		_Condition = ob

		If ob Is Nothing Then
			_conditionno = Nothing
		Else
			' Example: conditionno 3 and ob keyed 3 raise no event. ob keyed 4 stores 4 and raises
			' conditionno.
			If _conditionno IsNot Nothing AndAlso _conditionno = ob.__primarykey Then
				actionfired = False
			Else
				_conditionno = Convert.ToInt32(DirectCast(ob, melredor.DD.Customer.Db_Serviceitem_Condition).__primarykey)
				actionfired = True
			End If							
		End If

		If actionfired Then
			PropertyHasChanged("conditionno")
		End If
	End Sub

	Private _last_service_date As Date?
	<Runtime.Serialization.DataMember()>
	Public Overridable Property last_service_date() As Date?
		Get
			Return _last_service_date
		End Get
		Set(value As Date?)
			Dim doupdate As Boolean = False
			' No range check on this date. Only PropertyModify and the equality test stand between
			' the value and the field.
			value = PropertyModify("last_service_date", value)
			If value Is Nothing Then
				If _last_service_date IsNot Nothing Then
					doupdate = True
				End If
			Else
				If Not value.Equals(_last_service_date) Then
					doupdate = True
				End If
			End If
			If doupdate Then
				_last_service_date = value
				PropertyHasChanged("last_service_date")
			End If
		End Set
	End Property

	Private _last_service_reading As Decimal
	<Runtime.Serialization.DataMember()>
	Public Overridable Property last_service_reading() As Decimal
		Get
			Return _last_service_reading
		End Get
		Set(value As Decimal)
			Dim doupdate As Boolean = False
			' Same clamping rules as fixedcharge; every (12, 2) field below follows them too.
			If value > MaxValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MaxValuePrecisionScale(12, 2)
				End If
			End If
			If value < MinValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MinValuePrecisionScale(12, 2)
				End If
			End If
			' The clamped reading is passed to PropertyModify. With no context, a value beyond
			' either bound is stored as that bound.
			value = PropertyModify("last_service_reading", value)
			If _last_service_reading <> value Then
				doupdate = True
			End If
			If doupdate Then
				_last_service_reading = value
				PropertyHasChanged("last_service_reading")
			End If
		End Set
	End Property

	Private _next_service_reading As Decimal
	<Runtime.Serialization.DataMember()>
	Public Overridable Property next_service_reading() As Decimal
		Get
			Return _next_service_reading
		End Get
		Set(value As Decimal)
			Dim doupdate As Boolean = False
			If value > MaxValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MaxValuePrecisionScale(12, 2)
				End If
			End If
			If value < MinValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MinValuePrecisionScale(12, 2)
				End If
			End If
			' next_service_reading is not derived from last_service_reading. Each is stored as
			' set.
			value = PropertyModify("next_service_reading", value)
			If _next_service_reading <> value Then
				doupdate = True
			End If
			If doupdate Then
				_next_service_reading = value
				PropertyHasChanged("next_service_reading")
			End If
		End Set
	End Property

	Private _internaljob_accountno As Integer?
	<Runtime.Serialization.DataMember()>
	Public Overridable Property internaljob_accountno() As Integer?
		Get
			Return _internaljob_accountno
		End Get
		Set(value As Integer?)
			' Same rules as branchno: 0 clears the link, and the GLACCOUNT lookup can throw before
			' anything changes.
			If value = 0 Then value = New Integer?
			Dim doupdate As Boolean = False
			value = PropertyModify("internaljob_accountno", value)
			If value Is Nothing Then
				If _internaljob_accountno IsNot Nothing Then
					doupdate = True
				End If
			Else
				If Not value.Equals(_internaljob_accountno) Then
					doupdate = True
				End If
			End If
			If doupdate Then
				' The GLACCOUNT check needs a context, a non-empty id, no load in progress, and
				' __checkForeignExists on. If any of these is missing, any id is accepted.
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) Then
					If Not _ddx.Exists(Of melredor.GL.Glaccount)(value) Then
						Throw New DatabaseNotFoundException(String.Format("GLACCOUNT #{0} Does Not Exist In Database [Db_Serviceitems]", value))
					End If
				End If

				' Dropped so the next Internaljob_Account read fetches the account for the new id.
				_Internaljob_Account = Nothing
				_internaljob_accountno = value
				PropertyHasChanged("internaljob_accountno")
			End If
		End Set
	End Property

	<Browsable(True)>
	<Runtime.Serialization.IgnoreDataMember()>
	<Newtonsoft.Json.JsonIgnore()>
	Public Overridable ReadOnly Property Internaljob_Account As melredor.GL.Glaccount
		Get
			If Not _internaljob_accountno.HasValue Then Return Nothing

			If _Internaljob_Account Is Nothing Then
				If __AutoLoad Then
					loadInternaljob_Account()
				Else
					' The message names loadInternaljob_Account as the call to make before reading
					' the account with auto-load off.
					Throw New Exception("Attempted to access Internaljob_Account before calling loadInternaljob_Account [GLACCOUNT]")
				End If
			End If
			Return _Internaljob_Account
		End Get
	End Property

	Public ReadOnly Property internaljob_accountno_NiceID As String
		Get
			If Not internaljob_accountno.HasValue Then Return Nothing
			' Returns Nothing when there is no account. An id of 4010 gives "4010".
			Return internaljob_accountno.ToString
		End Get
	End Property

	Private _Internaljob_Account As melredor.GL.Glaccount = Nothing

	Public Function isloadedInternaljob_Account() As Boolean
		If _Internaljob_Account Is Nothing Then
			Return False
		Else
			Return True
		End If
	End Function

	Public Sub unloadInternaljob_Account()
		' Drops only the cached account. internaljob_accountno keeps its value.
		_Internaljob_Account = Nothing
	End Sub

	''' <summary>
	''' Same steps as loadBranch, for the ledger account.
	''' </summary>
	Public Sub loadInternaljob_Account(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
		Dim ddx As MelreDorContext = _ddx

		If ddx Is Nothing Then
			If __AutoLoad Then
				Exit Sub
			Else
				Throw New Exception("_ddx DataContext not set - loadInternaljob_Account")
			End If
		End If

		If Not _internaljob_accountno.HasValue Then
			_Internaljob_Account = Nothing
		Else
			If Not _Internaljob_Account Is Nothing Then
				If Not reload Then
					If _Internaljob_Account Is Nothing OrElse Not (_Internaljob_Account.__primarykey <> _internaljob_accountno) Then
						Exit Sub
					End If
				End If
			End If
			
			' The result of LoadCached or Load replaces the cached account, even when it is
			' Nothing.
			If cached Then
				_Internaljob_Account = ddx.LoadCached(Of melredor.GL.Glaccount)(_internaljob_accountno)
			Else
				_Internaljob_Account = ddx.Load(Of melredor.GL.Glaccount)(_internaljob_accountno)
			End If
		End If		
	End Sub

	''' <summary>
	''' Same rules as setBranch for the ledger account link.
	''' </summary>
	Public Sub setInternaljob_Account(ob As melredor.GL.Glaccount)
		Dim actionfired As Boolean

		If isloadedInternaljob_Account() Then
			If Not Internaljob_Account Is ob Then
				actionfired = True
			Else
				actionfired = False
			End If
		Else
			actionfired = True
		End If

		_Internaljob_Account = ob

		If ob Is Nothing Then
			_internaljob_accountno = Nothing
		Else
			' Example: internaljob_accountno 4010 and ob keyed 4010 raise no event. ob keyed 4020
			' stores 4020 and raises internaljob_accountno.
			If _internaljob_accountno IsNot Nothing AndAlso _internaljob_accountno = ob.__primarykey Then
				actionfired = False
			Else
				_internaljob_accountno = Convert.ToInt32(ob.__primarykey)
				actionfired = True
			End If							
		End If

		If actionfired Then
			PropertyHasChanged("internaljob_accountno")
		End If
	End Sub

	Private _date_end As Date?
	<Runtime.Serialization.DataMember()>
	Public Overridable Property date_end() As Date?
		Get
			Return _date_end
		End Get
		Set(value As Date?)
			Dim doupdate As Boolean = False
			' date_end is stored as given. Nothing in the shown code compares it with other dates
			' such as datebought.
			value = PropertyModify("date_end", value)
			If value Is Nothing Then
				If _date_end IsNot Nothing Then
					doupdate = True
				End If
			Else
				If Not value.Equals(_date_end) Then
					doupdate = True
				End If
			End If
			If doupdate Then
				_date_end = value
				PropertyHasChanged("date_end")
			End If
		End Set
	End Property

	Private _license_expiry_date As Date?
	<Runtime.Serialization.DataMember()>
	Public Overridable Property license_expiry_date() As Date?
		Get
			Return _license_expiry_date
		End Get
		Set(value As Date?)
			Dim doupdate As Boolean = False
			' No expiry logic runs here. The date is only compared with the stored one and kept.
			value = PropertyModify("license_expiry_date", value)
			If value Is Nothing Then
				If _license_expiry_date IsNot Nothing Then
					doupdate = True
				End If
			Else
				If Not value.Equals(_license_expiry_date) Then
					doupdate = True
				End If
			End If
			If doupdate Then
				_license_expiry_date = value
				PropertyHasChanged("license_expiry_date")
			End If
		End Set
	End Property

	Private _custom_bool_1 As Boolean
	<Runtime.Serialization.DataMember()>
	Public Overridable Property custom_bool_1() As Boolean
		Get
			Return _custom_bool_1
		End Get
		Set(value As Boolean)
			Dim doupdate As Boolean = False
			' One of four spare flags, each stored in its own column. None is limited or checked
			' against anything.
			value = PropertyModify("custom_bool_1", value)
			If _custom_bool_1 <> value Then
				doupdate = True
			End If
			If doupdate Then
				_custom_bool_1 = value
				PropertyHasChanged("custom_bool_1")
			End If
		End Set
	End Property

	Private _custom_bool_2 As Boolean
	<Runtime.Serialization.DataMember()>
	Public Overridable Property custom_bool_2() As Boolean
		Get
			Return _custom_bool_2
		End Get
		Set(value As Boolean)
			Dim doupdate As Boolean = False
			value = PropertyModify("custom_bool_2", value)
			If _custom_bool_2 <> value Then
				doupdate = True
			End If
			If doupdate Then
				_custom_bool_2 = value
				PropertyHasChanged("custom_bool_2")
			End If
		End Set
	End Property

	Private _custom_bool_3 As Boolean
	<Runtime.Serialization.DataMember()>
	Public Overridable Property custom_bool_3() As Boolean
		Get
			Return _custom_bool_3
		End Get
		Set(value As Boolean)
			Dim doupdate As Boolean = False
			value = PropertyModify("custom_bool_3", value)
			If _custom_bool_3 <> value Then
				doupdate = True
			End If
			If doupdate Then
				_custom_bool_3 = value
				PropertyHasChanged("custom_bool_3")
			End If
		End Set
	End Property

	Private _custom_bool_4 As Boolean
	<Runtime.Serialization.DataMember()>
	Public Overridable Property custom_bool_4() As Boolean
		Get
			Return _custom_bool_4
		End Get
		Set(value As Boolean)
			Dim doupdate As Boolean = False
			value = PropertyModify("custom_bool_4", value)
			If _custom_bool_4 <> value Then
				doupdate = True
			End If
			If doupdate Then
				_custom_bool_4 = value
				PropertyHasChanged("custom_bool_4")
			End If
		End Set
	End Property

	Private _custom_date_1 As Date?
	<Runtime.Serialization.DataMember()>
	Public Overridable Property custom_date_1() As Date?
		Get
			Return _custom_date_1
		End Get
		Set(value As Date?)
			Dim doupdate As Boolean = False
			' Spare date with the same setter shape as the other dates and no range check.
			value = PropertyModify("custom_date_1", value)
			If value Is Nothing Then
				If _custom_date_1 IsNot Nothing Then
					doupdate = True
				End If
			Else
				If Not value.Equals(_custom_date_1) Then
					doupdate = True
				End If
			End If
			If doupdate Then
				_custom_date_1 = value
				PropertyHasChanged("custom_date_1")
			End If
		End Set
	End Property

	Private _custom_date_2 As Date?
	<Runtime.Serialization.DataMember()>
	Public Overridable Property custom_date_2() As Date?
		Get
			Return _custom_date_2
		End Get
		Set(value As Date?)
			Dim doupdate As Boolean = False
			value = PropertyModify("custom_date_2", value)
			If value Is Nothing Then
				If _custom_date_2 IsNot Nothing Then
					doupdate = True
				End If
			Else
				If Not value.Equals(_custom_date_2) Then
					doupdate = True
				End If
			End If
			If doupdate Then
				_custom_date_2 = value
				PropertyHasChanged("custom_date_2")
			End If
		End Set
	End Property

	Private _custom_date_3 As Date?
	<Runtime.Serialization.DataMember()>
	Public Overridable Property custom_date_3() As Date?
		Get
			Return _custom_date_3
		End Get
		Set(value As Date?)
			Dim doupdate As Boolean = False
			value = PropertyModify("custom_date_3", value)
			If value Is Nothing Then
				If _custom_date_3 IsNot Nothing Then
					doupdate = True
				End If
			Else
				If Not value.Equals(_custom_date_3) Then
					doupdate = True
				End If
			End If
			If doupdate Then
				_custom_date_3 = value
				PropertyHasChanged("custom_date_3")
			End If
		End Set
	End Property

	Private _custom_num_1 As Decimal
	<Runtime.Serialization.DataMember()>
	Public Overridable Property custom_num_1() As Decimal
		Get
			Return _custom_num_1
		End Get
		Set(value As Decimal)
			Dim doupdate As Boolean = False
			If value > MaxValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					' Example: with no context, a value above MaxValuePrecisionScale(12, 2) is
					' stored as that bound. The event fires if the stored value was different.
					value = MaxValuePrecisionScale(12, 2)
				End If
			End If
			If value < MinValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MinValuePrecisionScale(12, 2)
				End If
			End If
			value = PropertyModify("custom_num_1", value)
			If _custom_num_1 <> value Then
				doupdate = True
			End If
			If doupdate Then
				_custom_num_1 = value
				PropertyHasChanged("custom_num_1")
			End If
		End Set
	End Property

	Private _custom_num_2 As Decimal
	<Runtime.Serialization.DataMember()>
	Public Overridable Property custom_num_2() As Decimal
		Get
			Return _custom_num_2
		End Get
		Set(value As Decimal)
			Dim doupdate As Boolean = False
			If value > MaxValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MaxValuePrecisionScale(12, 2)
				End If
			End If
			If value < MinValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MinValuePrecisionScale(12, 2)
				End If
			End If
			value = PropertyModify("custom_num_2", value)
			If _custom_num_2 <> value Then
				doupdate = True
			End If
			If doupdate Then
				_custom_num_2 = value
				PropertyHasChanged("custom_num_2")
			End If
		End Set
	End Property

	Private _custom_num_3 As Decimal
	<Runtime.Serialization.DataMember()>
	Public Overridable Property custom_num_3() As Decimal
		Get
			Return _custom_num_3
		End Get
		Set(value As Decimal)
			Dim doupdate As Boolean = False
			If value > MaxValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MaxValuePrecisionScale(12, 2)
				End If
			End If
			If value < MinValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MinValuePrecisionScale(12, 2)
				End If
			End If
			value = PropertyModify("custom_num_3", value)
			If _custom_num_3 <> value Then
				doupdate = True
			End If
			If doupdate Then
				_custom_num_3 = value
				PropertyHasChanged("custom_num_3")
			End If
		End Set
	End Property

	Private _custom_str_1 As String
	<Runtime.Serialization.DataMember()>
	Public Overridable Property custom_str_1() As String
		Get
			Return _custom_str_1
		End Get
		Set(value As String)
			Dim doupdate As Boolean = False
			' Same rules as description, with a limit of 255 characters; the other two custom
			' texts share it.
			If Not value Is Nothing AndAlso value.Length > 255 Then
				value = value.Substring(0, 255)
				doupdate = True
			End If
			' The text is already cut to 255 characters before PropertyModify sees it.
			value = PropertyModify("custom_str_1", value)
			If value Is Nothing Then
				If _custom_str_1 IsNot Nothing Then
					doupdate = True
				End If
			Else
				If Not value.Equals(_custom_str_1) Then
					doupdate = True
				End If
			End If
			If doupdate Then
				_custom_str_1 = value
				PropertyHasChanged("custom_str_1")
			End If
		End Set
	End Property

	Private _custom_str_2 As String
	<Runtime.Serialization.DataMember()>
	Public Overridable Property custom_str_2() As String
		Get
			Return _custom_str_2
		End Get
		Set(value As String)
			Dim doupdate As Boolean = False
			If Not value Is Nothing AndAlso value.Length > 255 Then
				value = value.Substring(0, 255)
				doupdate = True
			End If
			value = PropertyModify("custom_str_2", value)
			If value Is Nothing Then
				If _custom_str_2 IsNot Nothing Then
					doupdate = True
				End If
			Else
				If Not value.Equals(_custom_str_2) Then
					doupdate = True
				End If
			End If
			If doupdate Then
				_custom_str_2 = value
				PropertyHasChanged("custom_str_2")
			End If
		End Set
	End Property

	Private _custom_str_3 As String
	<Runtime.Serialization.DataMember()>
	Public Overridable Property custom_str_3() As String
		Get
			Return _custom_str_3
		End Get
		Set(value As String)
			Dim doupdate As Boolean = False
			If Not value Is Nothing AndAlso value.Length > 255 Then
				value = value.Substring(0, 255)
				doupdate = True
			End If
			value = PropertyModify("custom_str_3", value)
			If value Is Nothing Then
				If _custom_str_3 IsNot Nothing Then
					doupdate = True
				End If
			Else
				If Not value.Equals(_custom_str_3) Then
					doupdate = True
				End If
			End If
			If doupdate Then
				_custom_str_3 = value
				PropertyHasChanged("custom_str_3")
			End If
		End Set
	End Property

	Private _stockno As Integer?
	<Runtime.Serialization.DataMember()>
	Public Overridable Property stockno() As Integer?
		Get
			Return _stockno
		End Get
		Set(value As Integer?)
			' Same rules as branchno: 0 clears the link, and the STMASTER lookup can throw before
			' anything changes.
			If value = 0 Then value = New Integer?
			Dim doupdate As Boolean = False
			value = PropertyModify("stockno", value)
			If value Is Nothing Then
				If _stockno IsNot Nothing Then
					doupdate = True
				End If
			Else
				If Not value.Equals(_stockno) Then
					doupdate = True
				End If
			End If
			If doupdate Then
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) Then
					' Example: setting 55 with no such stock row throws "STMASTER #55 Does Not
					' Exist In Database [Db_Serviceitems]", and the old stockno and cached Stock
					' stay in place.
					If Not _ddx.Exists(Of melredor.Stock.Stmaster)(value) Then
						Throw New DatabaseNotFoundException(String.Format("STMASTER #{0} Does Not Exist In Database [Db_Serviceitems]", value))
					End If
				End If

				' Dropped so the next Stock read fetches the stock item for the new id.
				_Stock = Nothing
				_stockno = value
				PropertyHasChanged("stockno")
			End If
		End Set
	End Property

	<Browsable(True)>
	<Runtime.Serialization.IgnoreDataMember()>
	<Newtonsoft.Json.JsonIgnore()>
	Public Overridable ReadOnly Property Stock As melredor.Stock.Stmaster
		Get
			If Not _stockno.HasValue Then Return Nothing

			If _Stock Is Nothing Then
				If __AutoLoad Then
					' Called with default arguments, so no reload and no LoadCached on this path.
					loadStock()
				Else
					Throw New Exception("Attempted to access Stock before calling loadStock [STMASTER]")
				End If
			End If
			Return _Stock
		End Get
	End Property

	Public ReadOnly Property stockno_NiceID As String
		Get
			' Returns Nothing when there is no stock item. An id of 55 gives "55".
			If Not stockno.HasValue Then Return Nothing
			Return stockno.ToString
		End Get
	End Property

	Private _Stock As melredor.Stock.Stmaster = Nothing

	Public Function isloadedStock() As Boolean
		If _Stock Is Nothing Then
			Return False
		Else
			Return True
		End If
	End Function

	Public Sub unloadStock()
		' Drops only the cached stock item. stockno keeps its value.
		_Stock = Nothing
	End Sub

	''' <summary>
	''' Same steps as loadBranch, for the stock item.
	''' </summary>
	Public Sub loadStock(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
		Dim ddx As MelreDorContext = _ddx

		If ddx Is Nothing Then
			If __AutoLoad Then
				Exit Sub
			Else
				Throw New Exception("_ddx DataContext not set - loadStock")
			End If
		End If

		If Not _stockno.HasValue Then
			_Stock = Nothing
		Else
			If Not _Stock Is Nothing Then
				If Not reload Then
					' Without reload, a cached stock item whose key matches stockno ends the call
					' with no query.
					If _Stock Is Nothing OrElse Not (_Stock.__primarykey <> _stockno) Then
						Exit Sub
					End If
				End If
			End If
			
			If cached Then
				_Stock = ddx.LoadCached(Of melredor.Stock.Stmaster)(_stockno)
			Else
				_Stock = ddx.Load(Of melredor.Stock.Stmaster)(_stockno)
			End If
		End If		
	End Sub

	''' <summary>
	''' Same rules as setBranch for the stock item link.
	''' </summary>
	Public Sub setStock(ob As melredor.Stock.Stmaster)
		Dim actionfired As Boolean

		If isloadedStock() Then
			If Not Stock Is ob Then
				actionfired = True
			Else
				actionfired = False
			End If
		Else
			actionfired = True
		End If

		_Stock = ob

		If ob Is Nothing Then
			_stockno = Nothing
		Else
			If _stockno IsNot Nothing AndAlso _stockno = ob.__primarykey Then
				actionfired = False
			Else
				' Example: stockno Nothing and ob keyed 55 stores 55 and raises stockno. No
				' STMASTER lookup is made.
				_stockno = Convert.ToInt32(ob.__primarykey)
				actionfired = True
			End If							
		End If

		If actionfired Then
			PropertyHasChanged("stockno")
		End If
	End Sub

	Private _internaljob_increase_stockvalue As Boolean
	<Runtime.Serialization.DataMember()>
	Public Overridable Property internaljob_increase_stockvalue() As Boolean
		Get
			Return _internaljob_increase_stockvalue
		End Get
		Set(value As Boolean)
			Dim doupdate As Boolean = False
			' This flag has no tie to the Stock object. Changing it touches neither stockno nor
			' the cache.
			value = PropertyModify("internaljob_increase_stockvalue", value)
			If _internaljob_increase_stockvalue <> value Then
				doupdate = True
			End If
			If doupdate Then
				_internaljob_increase_stockvalue = value
				PropertyHasChanged("internaljob_increase_stockvalue")
			End If
		End Set
	End Property

	Private _sell_price As Decimal
	<Runtime.Serialization.DataMember()>
	Public Overridable Property sell_price() As Decimal
		Get
			Return _sell_price
		End Get
		Set(value As Decimal)
			Dim doupdate As Boolean = False
			If value > MaxValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MaxValuePrecisionScale(12, 2)
				End If
			End If
			If value < MinValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MinValuePrecisionScale(12, 2)
				End If
			End If
			' sell_price is stored as set. The shown setters compute no totals from it.
			value = PropertyModify("sell_price", value)
			If _sell_price <> value Then
				doupdate = True
			End If
			If doupdate Then
				_sell_price = value
				PropertyHasChanged("sell_price")
			End If
		End Set
	End Property

	Private _workshop_cost As Decimal
	<Runtime.Serialization.DataMember()>
	Public Overridable Property workshop_cost() As Decimal
		Get
			Return _workshop_cost
		End Get
		Set(value As Decimal)
			Dim doupdate As Boolean = False
			If value > MaxValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MaxValuePrecisionScale(12, 2)
				End If
			End If
			If value < MinValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MinValuePrecisionScale(12, 2)
				End If
			End If
			value = PropertyModify("workshop_cost", value)
			If _workshop_cost <> value Then
				doupdate = True
			End If
			If doupdate Then
				_workshop_cost = value
				PropertyHasChanged("workshop_cost")
			End If
		End Set
	End Property

	Private _total_cost As Decimal
	<Runtime.Serialization.DataMember()>
	Public Overridable Property total_cost() As Decimal
		Get
			Return _total_cost
		End Get
		Set(value As Decimal)
			Dim doupdate As Boolean = False
			If value > MaxValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MaxValuePrecisionScale(12, 2)
				End If
			End If
			If value < MinValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MinValuePrecisionScale(12, 2)
				End If
			End If
			' total_cost and total_profit are stored values. No setter here derives them from
			' sell_price or workshop_cost.
			value = PropertyModify("total_cost", value)
			If _total_cost <> value Then
				doupdate = True
			End If
			If doupdate Then
				_total_cost = value
				PropertyHasChanged("total_cost")
			End If
		End Set
	End Property

	Private _total_profit As Decimal
	<Runtime.Serialization.DataMember()>
	Public Overridable Property total_profit() As Decimal
		Get
			Return _total_profit
		End Get
		Set(value As Decimal)
			Dim doupdate As Boolean = False
			If value > MaxValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MaxValuePrecisionScale(12, 2)
				End If
			End If
			If value < MinValuePrecisionScale(12, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then
					value = MinValuePrecisionScale(12, 2)
				End If
			End If
			value = PropertyModify("total_profit", value)
			If _total_profit <> value Then
				doupdate = True
			End If
			If doupdate Then
				_total_profit = value
				PropertyHasChanged("total_profit")
			End If
		End Set
	End Property

	''' <summary>
	''' Column names with their types, used by _SanitizeDictionary. Each link also appears under its
	''' object name, such as "Branch", typed as the id; _FromDictionary never reads those names.
	''' With them the dictionary holds 58 entries, so 52 is only a starting capacity and the
	''' dictionary grows.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
		Dim columns As New Dictionary(Of String, Type)(52)

		' Dictionary.Add throws on a duplicate name, so each name appears here once, in the order
		' the properties are declared.
		columns.Add("serviceitemno", GetType(Integer))
		columns.Add("aktief", GetType(Boolean))
		columns.Add("branchno", GetType(Integer?))
		' The object-name entry has the same Integer? type as its id, branchno.
		columns.Add("Branch", GetType(Integer?))
		columns.Add("custno", GetType(Integer?))
		columns.Add("Cust", GetType(Integer?))
		columns.Add("datebought", GetType(Date?))
		columns.Add("description", GetType(String))
		columns.Add("editdate", GetType(Date?))
		columns.Add("engineno", GetType(String))
		columns.Add("fixedcharge", GetType(Decimal))
		columns.Add("itemcode", GetType(String))
		columns.Add("locationno", GetType(Integer?))
		columns.Add("Location", GetType(Integer?))
		columns.Add("make", GetType(String))
		columns.Add("memo", GetType(String))
		columns.Add("model", GetType(String))
		columns.Add("nextservicedate", GetType(Date?))
		columns.Add("nota", GetType(String))
		columns.Add("regno", GetType(String))
		columns.Add("serieno", GetType(String))
		columns.Add("servicemonth", GetType(String))
		columns.Add("useredit", GetType(Integer))
		columns.Add("vinno", GetType(String))
		columns.Add("weight", GetType(Decimal))
		columns.Add("buydate", GetType(Date?))
		columns.Add("wherebought", GetType(String))
		columns.Add("buyprice", GetType(Decimal))
		columns.Add("warranty", GetType(Decimal))
		columns.Add("conditionno", GetType(Integer?))
		columns.Add("Condition", GetType(Integer?))
		columns.Add("last_service_date", GetType(Date?))
		columns.Add("last_service_reading", GetType(Decimal))
		columns.Add("next_service_reading", GetType(Decimal))
		columns.Add("internaljob_accountno", GetType(Integer?))
		columns.Add("Internaljob_Account", GetType(Integer?))
		columns.Add("date_end", GetType(Date?))
		columns.Add("license_expiry_date", GetType(Date?))
		columns.Add("custom_bool_1", GetType(Boolean))
		columns.Add("custom_bool_2", GetType(Boolean))
		columns.Add("custom_bool_3", GetType(Boolean))
		columns.Add("custom_bool_4", GetType(Boolean))
		columns.Add("custom_date_1", GetType(Date?))
		columns.Add("custom_date_2", GetType(Date?))
		columns.Add("custom_date_3", GetType(Date?))
		columns.Add("custom_num_1", GetType(Decimal))
		columns.Add("custom_num_2", GetType(Decimal))
		columns.Add("custom_num_3", GetType(Decimal))
		columns.Add("custom_str_1", GetType(String))
		columns.Add("custom_str_2", GetType(String))
		columns.Add("custom_str_3", GetType(String))
		columns.Add("stockno", GetType(Integer?))
		columns.Add("Stock", GetType(Integer?))
		columns.Add("internaljob_increase_stockvalue", GetType(Boolean))
		columns.Add("sell_price", GetType(Decimal))
		columns.Add("workshop_cost", GetType(Decimal))
		columns.Add("total_cost", GetType(Decimal))
		columns.Add("total_profit", GetType(Decimal))

		' A new dictionary is built on every call; nothing is kept between calls.
		Return columns
	End Function

	''' <summary>
	''' Shared, so it can prepare a dictionary before any record exists. It passes the _Fields map
	''' and the input to DDBase.SanitizeDictionary and returns that result.
	''' </summary>
	Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		Return DDBase.SanitizeDictionary(_Fields, dict)
	End Function

	''' <summary>
	''' Writes backing fields directly, so there is no PropertyModify, no truncation or clamping, no
	''' existence lookup and no change event. Keys that are absent leave their field as it was.
	''' Linked objects already cached are kept, so Branch and the other link properties can return
	''' the object for an earlier id until the matching unload or load method runs.
	''' </summary>
	Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
		' With sanitize the dictionary first goes through _SanitizeDictionary, which checks it
		' against the names and types from _Fields.
		If sanitize Then dict = _SanitizeDictionary(dict)
		' val is reused for every key. A missing key skips its block and leaves that field as it
		' was.
		Dim val As Object = Nothing

		If dict.TryGetValue("serviceitemno", val) Then
			' DBNull.Value becomes Nothing, which for value-type fields is their default: 0 for
			' numbers and False for flags. A plain Nothing value goes through CType and ends the
			' same way, so both kinds of empty load alike.
			If val Is DBNull.Value Then
				_serviceitemno = Nothing
			Else
				' CType converts compatible boxed values, such as a Long or numeric text; text
				' that is not a number or a value outside Int32 range throws. Fields read before
				' the failing key keep their new values, so a failure leaves the record partly
				' updated.
				_serviceitemno = CType(val, Integer)
			End If
		End If
		If dict.TryGetValue("aktief", val) Then
			If val Is DBNull.Value Then
				_aktief = Nothing
			Else
				' CType to Boolean also takes numbers and text: 1 gives True, 0 gives False, and
				' "False" gives False.
				_aktief = CType(val, Boolean)
			End If
		End If
		If dict.TryGetValue("branchno", val) Then
			If val Is DBNull.Value Then
				_branchno = Nothing
			Else
				' No zero-to-empty mapping here, unlike the setter, so a 0 in the dictionary is
				' kept as an id of 0.
				_branchno = CType(val, Integer?)
			End If
		End If
		If dict.TryGetValue("custno", val) Then
			If val Is DBNull.Value Then
				_custno = Nothing
			Else
				_custno = CType(val, Integer?)
			End If
		End If
		If dict.TryGetValue("datebought", val) Then
			If val Is DBNull.Value Then
				_datebought = Nothing
			Else
				_datebought = CType(val, Date?)
			End If
		End If
		If dict.TryGetValue("description", val) Then
			If val Is DBNull.Value Then
				_description = Nothing
			Else
				' CType to String turns a non-string into text, so 42 becomes "42". Nothing is cut
				' to the column length here.
				_description = CType(val, String)
			End If
		End If
		If dict.TryGetValue("editdate", val) Then
			If val Is DBNull.Value Then
				_editdate = Nothing
			Else
				_editdate = CType(val, Date?)
			End If
		End If
		If dict.TryGetValue("engineno", val) Then
			If val Is DBNull.Value Then
				_engineno = Nothing
			Else
				_engineno = CType(val, String)
			End If
		End If
		If dict.TryGetValue("fixedcharge", val) Then
			If val Is DBNull.Value Then
				_fixedcharge = Nothing
			Else
				' Not clamped here, unlike in the setter and the reader path. A Double 1.5
				' converts to 1.5D.
				_fixedcharge = CType(val, Decimal)
			End If
		End If
		If dict.TryGetValue("itemcode", val) Then
			If val Is DBNull.Value Then
				_itemcode = Nothing
			Else
				_itemcode = CType(val, String)
			End If
		End If
		If dict.TryGetValue("locationno", val) Then
			If val Is DBNull.Value Then
				_locationno = Nothing
			Else
				_locationno = CType(val, Integer?)
			End If
		End If
		If dict.TryGetValue("make", val) Then
			If val Is DBNull.Value Then
				_make = Nothing
			Else
				_make = CType(val, String)
			End If
		End If
		If dict.TryGetValue("memo", val) Then
			If val Is DBNull.Value Then
				_memo = Nothing
			Else
				_memo = CType(val, String)
			End If
		End If
		If dict.TryGetValue("model", val) Then
			If val Is DBNull.Value Then
				_model = Nothing
			Else
				_model = CType(val, String)
			End If
		End If
		If dict.TryGetValue("nextservicedate", val) Then
			If val Is DBNull.Value Then
				_nextservicedate = Nothing
			Else
				_nextservicedate = CType(val, Date?)
			End If
		End If
		If dict.TryGetValue("nota", val) Then
			If val Is DBNull.Value Then
				_nota = Nothing
			Else
				_nota = CType(val, String)
			End If
		End If
		If dict.TryGetValue("regno", val) Then
			If val Is DBNull.Value Then
				_regno = Nothing
			Else
				_regno = CType(val, String)
			End If
		End If
		If dict.TryGetValue("serieno", val) Then
			If val Is DBNull.Value Then
				_serieno = Nothing
			Else
				_serieno = CType(val, String)
			End If
		End If
		If dict.TryGetValue("servicemonth", val) Then
			If val Is DBNull.Value Then
				_servicemonth = Nothing
			Else
				_servicemonth = CType(val, String)
			End If
		End If
		If dict.TryGetValue("useredit", val) Then
			If val Is DBNull.Value Then
				_useredit = Nothing
			Else
				_useredit = CType(val, Integer)
			End If
		End If
		If dict.TryGetValue("vinno", val) Then
			If val Is DBNull.Value Then
				_vinno = Nothing
			Else
				_vinno = CType(val, String)
			End If
		End If
		If dict.TryGetValue("weight", val) Then
			If val Is DBNull.Value Then
				_weight = Nothing
			Else
				_weight = CType(val, Decimal)
			End If
		End If
		If dict.TryGetValue("buydate", val) Then
			If val Is DBNull.Value Then
				_buydate = Nothing
			Else
				_buydate = CType(val, Date?)
			End If
		End If
		If dict.TryGetValue("wherebought", val) Then
			If val Is DBNull.Value Then
				_wherebought = Nothing
			Else
				_wherebought = CType(val, String)
			End If
		End If
		If dict.TryGetValue("buyprice", val) Then
			If val Is DBNull.Value Then
				_buyprice = Nothing
			Else
				_buyprice = CType(val, Decimal)
			End If
		End If
		If dict.TryGetValue("warranty", val) Then
			If val Is DBNull.Value Then
				_warranty = Nothing
			Else
				_warranty = CType(val, Decimal)
			End If
		End If
		If dict.TryGetValue("conditionno", val) Then
			If val Is DBNull.Value Then
				_conditionno = Nothing
			Else
				' As with branchno, a 0 from the dictionary stays an id of 0 rather than an empty
				' link.
				_conditionno = CType(val, Integer?)
			End If
		End If
		If dict.TryGetValue("last_service_date", val) Then
			If val Is DBNull.Value Then
				_last_service_date = Nothing
			Else
				_last_service_date = CType(val, Date?)
			End If
		End If
		If dict.TryGetValue("last_service_reading", val) Then
			If val Is DBNull.Value Then
				_last_service_reading = Nothing
			Else
				_last_service_reading = CType(val, Decimal)
			End If
		End If
		If dict.TryGetValue("next_service_reading", val) Then
			If val Is DBNull.Value Then
				_next_service_reading = Nothing
			Else
				_next_service_reading = CType(val, Decimal)
			End If
		End If
		If dict.TryGetValue("internaljob_accountno", val) Then
			If val Is DBNull.Value Then
				_internaljob_accountno = Nothing
			Else
				_internaljob_accountno = CType(val, Integer?)
			End If
		End If
		If dict.TryGetValue("date_end", val) Then
			If val Is DBNull.Value Then
				_date_end = Nothing
			Else
				_date_end = CType(val, Date?)
			End If
		End If
		If dict.TryGetValue("license_expiry_date", val) Then
			If val Is DBNull.Value Then
				_license_expiry_date = Nothing
			Else
				_license_expiry_date = CType(val, Date?)
			End If
		End If
		If dict.TryGetValue("custom_bool_1", val) Then
			If val Is DBNull.Value Then
				_custom_bool_1 = Nothing
			Else
				_custom_bool_1 = CType(val, Boolean)
			End If
		End If
		If dict.TryGetValue("custom_bool_2", val) Then
			If val Is DBNull.Value Then
				_custom_bool_2 = Nothing
			Else
				_custom_bool_2 = CType(val, Boolean)
			End If
		End If
		If dict.TryGetValue("custom_bool_3", val) Then
			If val Is DBNull.Value Then
				_custom_bool_3 = Nothing
			Else
				_custom_bool_3 = CType(val, Boolean)
			End If
		End If
		If dict.TryGetValue("custom_bool_4", val) Then
			If val Is DBNull.Value Then
				_custom_bool_4 = Nothing
			Else
				_custom_bool_4 = CType(val, Boolean)
			End If
		End If
		If dict.TryGetValue("custom_date_1", val) Then
			If val Is DBNull.Value Then
				_custom_date_1 = Nothing
			Else
				_custom_date_1 = CType(val, Date?)
			End If
		End If
		If dict.TryGetValue("custom_date_2", val) Then
			If val Is DBNull.Value Then
				_custom_date_2 = Nothing
			Else
				_custom_date_2 = CType(val, Date?)
			End If
		End If
		If dict.TryGetValue("custom_date_3", val) Then
			If val Is DBNull.Value Then
				_custom_date_3 = Nothing
			Else
				_custom_date_3 = CType(val, Date?)
			End If
		End If
		If dict.TryGetValue("custom_num_1", val) Then
			If val Is DBNull.Value Then
				_custom_num_1 = Nothing
			Else
				_custom_num_1 = CType(val, Decimal)
			End If
		End If
		If dict.TryGetValue("custom_num_2", val) Then
			If val Is DBNull.Value Then
				_custom_num_2 = Nothing
			Else
				_custom_num_2 = CType(val, Decimal)
			End If
		End If
		If dict.TryGetValue("custom_num_3", val) Then
			If val Is DBNull.Value Then
				_custom_num_3 = Nothing
			Else
				_custom_num_3 = CType(val, Decimal)
			End If
		End If
		If dict.TryGetValue("custom_str_1", val) Then
			If val Is DBNull.Value Then
				_custom_str_1 = Nothing
			Else
				_custom_str_1 = CType(val, String)
			End If
		End If
		If dict.TryGetValue("custom_str_2", val) Then
			If val Is DBNull.Value Then
				_custom_str_2 = Nothing
			Else
				_custom_str_2 = CType(val, String)
			End If
		End If
		If dict.TryGetValue("custom_str_3", val) Then
			If val Is DBNull.Value Then
				_custom_str_3 = Nothing
			Else
				_custom_str_3 = CType(val, String)
			End If
		End If
		If dict.TryGetValue("stockno", val) Then
			If val Is DBNull.Value Then
				_stockno = Nothing
			Else
				' Read as an id only. The cached Stock object is not cleared, so it can still hold
				' the object for an earlier stockno.
				_stockno = CType(val, Integer?)
			End If
		End If
		If dict.TryGetValue("internaljob_increase_stockvalue", val) Then
			If val Is DBNull.Value Then
				_internaljob_increase_stockvalue = Nothing
			Else
				_internaljob_increase_stockvalue = CType(val, Boolean)
			End If
		End If
		If dict.TryGetValue("sell_price", val) Then
			If val Is DBNull.Value Then
				_sell_price = Nothing
			Else
				_sell_price = CType(val, Decimal)
			End If
		End If
		If dict.TryGetValue("workshop_cost", val) Then
			If val Is DBNull.Value Then
				_workshop_cost = Nothing
			Else
				_workshop_cost = CType(val, Decimal)
			End If
		End If
		If dict.TryGetValue("total_cost", val) Then
			If val Is DBNull.Value Then
				_total_cost = Nothing
			Else
				_total_cost = CType(val, Decimal)
			End If
		End If
		If dict.TryGetValue("total_profit", val) Then
			If val Is DBNull.Value Then
				_total_profit = Nothing
			Else
				_total_profit = CType(val, Decimal)
			End If
		End If
	End Sub

	''' <summary>
	''' Holds the 52 stored columns only, keyed by column name; linked objects and the NiceID texts
	''' are left out. Empty nullable fields box to Nothing rather than DBNull.Value, and
	''' _FromDictionary reads Nothing back to the same state.
	''' </summary>
	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		' The capacity matches the 52 entries added below.
		Dim dict As New Dictionary(Of String, Object)(52)

		' Dictionary.Add would throw on a repeated key, so each column appears once. The keys
		' match those _FromDictionary reads, so passing this dictionary back restores every stored
		' column.
		dict.Add("serviceitemno", _serviceitemno)
		dict.Add("aktief", _aktief)
		dict.Add("branchno", _branchno)
		dict.Add("custno", _custno)
		dict.Add("datebought", _datebought)
		dict.Add("description", _description)
		dict.Add("editdate", _editdate)
		dict.Add("engineno", _engineno)
		dict.Add("fixedcharge", _fixedcharge)
		dict.Add("itemcode", _itemcode)
		dict.Add("locationno", _locationno)
		dict.Add("make", _make)
		dict.Add("memo", _memo)
		dict.Add("model", _model)
		dict.Add("nextservicedate", _nextservicedate)
		dict.Add("nota", _nota)
		dict.Add("regno", _regno)
		dict.Add("serieno", _serieno)
		dict.Add("servicemonth", _servicemonth)
		dict.Add("useredit", _useredit)
		dict.Add("vinno", _vinno)
		dict.Add("weight", _weight)
		dict.Add("buydate", _buydate)
		dict.Add("wherebought", _wherebought)
		dict.Add("buyprice", _buyprice)
		dict.Add("warranty", _warranty)
		dict.Add("conditionno", _conditionno)
		dict.Add("last_service_date", _last_service_date)
		dict.Add("last_service_reading", _last_service_reading)
		dict.Add("next_service_reading", _next_service_reading)
		dict.Add("internaljob_accountno", _internaljob_accountno)
		dict.Add("date_end", _date_end)
		dict.Add("license_expiry_date", _license_expiry_date)
		dict.Add("custom_bool_1", _custom_bool_1)
		dict.Add("custom_bool_2", _custom_bool_2)
		dict.Add("custom_bool_3", _custom_bool_3)
		dict.Add("custom_bool_4", _custom_bool_4)
		dict.Add("custom_date_1", _custom_date_1)
		dict.Add("custom_date_2", _custom_date_2)
		dict.Add("custom_date_3", _custom_date_3)
		dict.Add("custom_num_1", _custom_num_1)
		dict.Add("custom_num_2", _custom_num_2)
		dict.Add("custom_num_3", _custom_num_3)
		dict.Add("custom_str_1", _custom_str_1)
		dict.Add("custom_str_2", _custom_str_2)
		dict.Add("custom_str_3", _custom_str_3)
		dict.Add("stockno", _stockno)
		dict.Add("internaljob_increase_stockvalue", _internaljob_increase_stockvalue)
		dict.Add("sell_price", _sell_price)
		dict.Add("workshop_cost", _workshop_cost)
		dict.Add("total_cost", _total_cost)
		dict.Add("total_profit", _total_profit)

		' The caller gets a new dictionary. Changing its entries does not change the record's
		' fields.
		Return dict
	End Function

	''' <summary>
	''' colidx maps column names to reader ordinals; columns it does not list keep their current
	''' values. As in _FromDictionary, fields are written directly, with no change events, no
	''' existence lookups and no cut to length, so longer text from the database is kept whole.
	''' </summary>
	Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
		' Nothing here is 0; every use comes after a successful TryGetValue.
		Dim ordinal As Integer = Nothing

		' Ordinals come from colidx, not from the reader's column names, so the map decides which
		' reader column feeds each field.
		If colidx.TryGetValue("serviceitemno", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_serviceitemno = Nothing
			Else
				' IsDBNull is checked first because typed getters such as GetInt32 throw on a null
				' column. Each getter expects the provider's matching column type.
				_serviceitemno = reader.GetInt32(ordinal)
			End If
		End If
		If colidx.TryGetValue("aktief", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_aktief = Nothing
			Else
				_aktief = reader.GetBoolean(ordinal)
			End If
		End If
		If colidx.TryGetValue("branchno", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_branchno = Nothing
			Else
				' A stored 0 stays 0 here, unlike the branchno setter, which turns 0 into an empty
				' link.
				_branchno = reader.GetInt32(ordinal)
			End If
		End If
		If colidx.TryGetValue("custno", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_custno = Nothing
			Else
				_custno = reader.GetInt32(ordinal)
			End If
		End If
		If colidx.TryGetValue("datebought", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_datebought = Nothing
			Else
				' The DateTime is stored as the reader returns it, with whatever Kind the provider
				' gives.
				_datebought = reader.GetDateTime(ordinal)
			End If
		End If
		If colidx.TryGetValue("description", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_description = Nothing
			Else
				_description = reader.GetString(ordinal)
			End If
		End If
		If colidx.TryGetValue("editdate", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_editdate = Nothing
			Else
				_editdate = reader.GetDateTime(ordinal)
			End If
		End If
		If colidx.TryGetValue("engineno", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_engineno = Nothing
			Else
				_engineno = reader.GetString(ordinal)
			End If
		End If
		If colidx.TryGetValue("fixedcharge", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_fixedcharge = Nothing
			Else
				' Values above the (12, 2) bound are capped at it. Only the upper bound is applied
				' on this path, so a value below MinValuePrecisionScale(12, 2) is kept.
				_fixedcharge = Math.Min(reader.GetDecimal(ordinal), MaxValuePrecisionScale(12, 2))
			End If
		End If
		If colidx.TryGetValue("itemcode", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_itemcode = Nothing
			Else
				_itemcode = reader.GetString(ordinal)
			End If
		End If
		If colidx.TryGetValue("locationno", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_locationno = Nothing
			Else
				_locationno = reader.GetInt32(ordinal)
			End If
		End If
		If colidx.TryGetValue("make", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_make = Nothing
			Else
				_make = reader.GetString(ordinal)
			End If
		End If
		If colidx.TryGetValue("memo", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_memo = Nothing
			Else
				_memo = reader.GetString(ordinal)
			End If
		End If
		If colidx.TryGetValue("model", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_model = Nothing
			Else
				_model = reader.GetString(ordinal)
			End If
		End If
		If colidx.TryGetValue("nextservicedate", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_nextservicedate = Nothing
			Else
				_nextservicedate = reader.GetDateTime(ordinal)
			End If
		End If
		If colidx.TryGetValue("nota", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_nota = Nothing
			Else
				_nota = reader.GetString(ordinal)
			End If
		End If
		If colidx.TryGetValue("regno", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_regno = Nothing
			Else
				_regno = reader.GetString(ordinal)
			End If
		End If
		If colidx.TryGetValue("serieno", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_serieno = Nothing
			Else
				_serieno = reader.GetString(ordinal)
			End If
		End If
		If colidx.TryGetValue("servicemonth", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_servicemonth = Nothing
			Else
				_servicemonth = reader.GetString(ordinal)
			End If
		End If
		If colidx.TryGetValue("useredit", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_useredit = Nothing
			Else
				_useredit = reader.GetInt32(ordinal)
			End If
		End If
		If colidx.TryGetValue("vinno", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_vinno = Nothing
			Else
				_vinno = reader.GetString(ordinal)
			End If
		End If
		If colidx.TryGetValue("weight", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_weight = Nothing
			Else
				' Capped at the (11, 4) bound that the weight setter also uses.
				_weight = Math.Min(reader.GetDecimal(ordinal), MaxValuePrecisionScale(11, 4))
			End If
		End If
		If colidx.TryGetValue("buydate", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_buydate = Nothing
			Else
				_buydate = reader.GetDateTime(ordinal)
			End If
		End If
		If colidx.TryGetValue("wherebought", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_wherebought = Nothing
			Else
				_wherebought = reader.GetString(ordinal)
			End If
		End If
		If colidx.TryGetValue("buyprice", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_buyprice = Nothing
			Else
				' Capped at the (11, 4) bound that the buyprice setter also uses.
				_buyprice = Math.Min(reader.GetDecimal(ordinal), MaxValuePrecisionScale(11, 4))
			End If
		End If
		If colidx.TryGetValue("warranty", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_warranty = Nothing
			Else
				' Capped at the (8, 4) bound, the narrowest of the numeric fields.
				_warranty = Math.Min(reader.GetDecimal(ordinal), MaxValuePrecisionScale(8, 4))
			End If
		End If
		If colidx.TryGetValue("conditionno", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_conditionno = Nothing
			Else
				_conditionno = reader.GetInt32(ordinal)
			End If
		End If
		If colidx.TryGetValue("last_service_date", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_last_service_date = Nothing
			Else
				_last_service_date = reader.GetDateTime(ordinal)
			End If
		End If
		If colidx.TryGetValue("last_service_reading", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_last_service_reading = Nothing
			Else
				' Example: a stored reading above MaxValuePrecisionScale(12, 2) is read in as
				' exactly that bound. Readings at or below it are kept unchanged.
				_last_service_reading = Math.Min(reader.GetDecimal(ordinal), MaxValuePrecisionScale(12, 2))
			End If
		End If
		If colidx.TryGetValue("next_service_reading", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_next_service_reading = Nothing
			Else
				_next_service_reading = Math.Min(reader.GetDecimal(ordinal), MaxValuePrecisionScale(12, 2))
			End If
		End If
		If colidx.TryGetValue("internaljob_accountno", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_internaljob_accountno = Nothing
			Else
				_internaljob_accountno = reader.GetInt32(ordinal)
			End If
		End If
		If colidx.TryGetValue("date_end", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_date_end = Nothing
			Else
				_date_end = reader.GetDateTime(ordinal)
			End If
		End If
		If colidx.TryGetValue("license_expiry_date", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_license_expiry_date = Nothing
			Else
				_license_expiry_date = reader.GetDateTime(ordinal)
			End If
		End If
		If colidx.TryGetValue("custom_bool_1", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_custom_bool_1 = Nothing
			Else
				_custom_bool_1 = reader.GetBoolean(ordinal)
			End If
		End If
		If colidx.TryGetValue("custom_bool_2", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_custom_bool_2 = Nothing
			Else
				_custom_bool_2 = reader.GetBoolean(ordinal)
			End If
		End If
		If colidx.TryGetValue("custom_bool_3", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_custom_bool_3 = Nothing
			Else
				_custom_bool_3 = reader.GetBoolean(ordinal)
			End If
		End If
		If colidx.TryGetValue("custom_bool_4", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_custom_bool_4 = Nothing
			Else
				_custom_bool_4 = reader.GetBoolean(ordinal)
			End If
		End If
		If colidx.TryGetValue("custom_date_1", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_custom_date_1 = Nothing
			Else
				_custom_date_1 = reader.GetDateTime(ordinal)
			End If
		End If
		If colidx.TryGetValue("custom_date_2", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_custom_date_2 = Nothing
			Else
				_custom_date_2 = reader.GetDateTime(ordinal)
			End If
		End If
		If colidx.TryGetValue("custom_date_3", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_custom_date_3 = Nothing
			Else
				_custom_date_3 = reader.GetDateTime(ordinal)
			End If
		End If
		If colidx.TryGetValue("custom_num_1", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_custom_num_1 = Nothing
			Else
				_custom_num_1 = Math.Min(reader.GetDecimal(ordinal), MaxValuePrecisionScale(12, 2))
			End If
		End If
		If colidx.TryGetValue("custom_num_2", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_custom_num_2 = Nothing
			Else
				_custom_num_2 = Math.Min(reader.GetDecimal(ordinal), MaxValuePrecisionScale(12, 2))
			End If
		End If
		If colidx.TryGetValue("custom_num_3", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_custom_num_3 = Nothing
			Else
				_custom_num_3 = Math.Min(reader.GetDecimal(ordinal), MaxValuePrecisionScale(12, 2))
			End If
		End If
		If colidx.TryGetValue("custom_str_1", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_custom_str_1 = Nothing
			Else
				_custom_str_1 = reader.GetString(ordinal)
			End If
		End If
		If colidx.TryGetValue("custom_str_2", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_custom_str_2 = Nothing
			Else
				_custom_str_2 = reader.GetString(ordinal)
			End If
		End If
		If colidx.TryGetValue("custom_str_3", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_custom_str_3 = Nothing
			Else
				_custom_str_3 = reader.GetString(ordinal)
			End If
		End If
		If colidx.TryGetValue("stockno", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_stockno = Nothing
			Else
				' No zero mapping on this path either: a stored 0 gives stockno 0, which Stock
				' then treats as an id to load.
				_stockno = reader.GetInt32(ordinal)
			End If
		End If
		If colidx.TryGetValue("internaljob_increase_stockvalue", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_internaljob_increase_stockvalue = Nothing
			Else
				_internaljob_increase_stockvalue = reader.GetBoolean(ordinal)
			End If
		End If
		If colidx.TryGetValue("sell_price", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_sell_price = Nothing
			Else
				_sell_price = Math.Min(reader.GetDecimal(ordinal), MaxValuePrecisionScale(12, 2))
			End If
		End If
		If colidx.TryGetValue("workshop_cost", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_workshop_cost = Nothing
			Else
				_workshop_cost = Math.Min(reader.GetDecimal(ordinal), MaxValuePrecisionScale(12, 2))
			End If
		End If
		If colidx.TryGetValue("total_cost", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_total_cost = Nothing
			Else
				_total_cost = Math.Min(reader.GetDecimal(ordinal), MaxValuePrecisionScale(12, 2))
			End If
		End If
		If colidx.TryGetValue("total_profit", ordinal) Then
			If reader.IsDBNull(ordinal) Then
				_total_profit = Nothing
			Else
				' Math.Min picks the smaller Decimal, so a value at or under the bound passes
				' through unchanged.
				_total_profit = Math.Min(reader.GetDecimal(ordinal), MaxValuePrecisionScale(12, 2))
			End If
		End If
	End Sub

End Class
End Namespace
