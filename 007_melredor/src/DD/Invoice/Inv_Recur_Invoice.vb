' Holds one row of the INV_RECUR_INVOICE table as a change-tracked object built on DDbase. Each
' column has a private backing field and a public property. The property's setter normalises the
' input, passes it through PropertyModify, and calls PropertyHasChanged only when the stored value
' really differs. Each integer foreign key is paired with a lazily loaded related object that is
' fetched through the shared context _ddx. The key, the cached object and their load, unload, set
' and isloaded helpers must stay in step. Bulk population through _FromDictionary and
' _FromSQLReader writes the backing fields directly, and _ToDictionary reads them back out under
' the same column names.
Imports Newtonsoft.Json

Namespace DD.Invoice
''' <summary>
''' Both serializer attribute sets are applied. Only members marked DataMember take part in
''' data-contract serialization. The related-object properties also carry JsonIgnore, so neither
''' serializer walks into linked records and serialized output holds the integer keys only.
''' </summary>
<Serializable()> _
<Runtime.Serialization.DataContract()> _
Public Class Inv_Recur_Invoice
	Inherits DDbase
	''' <summary>
	''' Table name reported to DDbase through its override. IgnoreDataMember keeps this fixed
	''' metadata out of serialized output.
	''' </summary>
	<Runtime.Serialization.IgnoreDataMember()> _
	Public Overrides ReadOnly Property __table As String
		Get
			Return "INV_RECUR_INVOICE"
		End Get
	End Property
	
	''' <summary>
	''' Exposes recurinvoiceno as an untyped key so DDbase code can read and write it without
	''' knowing its type. The setter assigns through the typed property rather than the field, so
	''' PropertyModify and change notification still run for key writes.
	''' </summary>
	<Runtime.Serialization.IgnoreDataMember()> _
	Public Overrides Property __primarykey As object
		Get
			Return recurinvoiceno
		End Get
		Set(ByVal value As object)
			' CType to Integer throws for a value that cannot be converted. In Visual Basic,
			' Nothing converts to 0 here, so clearing the key through this setter stores 0.
			recurinvoiceno = CType(value,Integer)
		End Set
	End Property
	
	<Runtime.Serialization.IgnoreDataMember()> _
	Public Overrides ReadOnly Property __pkcolname As String
		Get
			' This column name must match the "recurinvoiceno" key used by _FromDictionary,
			' _ToDictionary and _FromSQLReader, because all three look the value up by this exact
			' spelling.
			Return "recurinvoiceno"
		End Get
	End Property
	
	''' <summary>
	''' Unlike the nullable keys' NiceID properties, this one never returns Nothing, because the key
	''' is a plain Integer. A key of 0 gives "0" and a key of 1234 gives "1234".
	''' </summary>
	Public ReadOnly Property recurinvoiceno_NiceID As String
		Get
			Return recurinvoiceno.ToString
		End Get
	End Property
	
	''' <summary>
	''' Primary key column. It has no zero-to-null rule because the type is a non-nullable Integer,
	''' so 0 is an ordinary stored value here.
	''' </summary>
	<Runtime.Serialization.DataMember()> _
	Public Overridable Property recurinvoiceno As Integer
		Get
			Return _recurinvoiceno
		End Get
		Set(ByVal value As Integer)
			' Every setter in this class follows this shape. PropertyModify receives the proposed
			' value, and its return value is what gets compared and stored. PropertyHasChanged
			' fires only when the result differs from the field, so assigning 7 twice raises a
			' single notification.
			Dim changed as Boolean = False
			value = PropertyModify("recurinvoiceno", value)
			If _recurinvoiceno <> value Then changed = True
			If changed Then
				_recurinvoiceno = value
				PropertyHasChanged("recurinvoiceno")
			End If
		End Set
	End Property
	''' <summary>
	''' Backing field. _FromDictionary and _FromSQLReader write it directly, which skips
	''' PropertyModify and change notification.
	''' </summary>
	Private _recurinvoiceno As Integer
	
	''' <summary>
	''' Branch key, kept in sync with the cached Branch object and the load, unload, set and
	''' isloaded helpers below.
	''' </summary>
	<Runtime.Serialization.DataMember()> _
	Public Overridable Property branchno As Nullable(Of Integer)
		Get
			Return _branchno
		End Get
		Set(ByVal value As Nullable(Of Integer))
			' Zero means "no branch". Comparing a Nullable with 0 gives True only when it holds 0,
			' and a null input compares to Nothing, which the If treats as false. Setting 0
			' therefore stores Nothing, and a notification fires if a key was held before.
			If value = 0 Then value = Nothing
			Dim changed as Boolean = False
			value = PropertyModify("branchno", value)
			' Nullable change test. Null replacing a held key counts as a change, null replacing
			' null does not, and 7 replacing 7 does not, because Equals compares the contained
			' integers.
			If Not value.HasValue then
				If _branchno.HasValue Then changed = True
			ElseIf Not value.Equals(_branchno) Then
				changed = True
			End If
			If changed Then
				' The existence lookup runs only when a context is attached, the new value is
				' non-null, the context is not loading, and __checkForeignExists is on. It throws
				' before any field is touched, so a rejected key leaves the old key and cached
				' object in place. Clearing the key never triggers the lookup.
				If _ddx IsNot Nothing AndAlso value.HasValue AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Common.C_Branches)(value) Then Throw New DatabaseNotFoundException(String.Format("C_BRANCHES #{0} Does Not Exist In Database [Inv_Recur_Invoice]", value))
				' Dropping the cached object before storing the new key means the next Branch
				' access loads the record for the new key instead of returning the one for the old
				' key.
				_Branch = Nothing
				_branchno = value
				PropertyHasChanged("branchno")
			End If
		End Set
	End Property
	Private _branchno As Nullable(Of Integer)
	
	''' <summary>
	''' Related branch object, loaded on demand from branchno. It stays browsable but is hidden from
	''' both serializers, so it never travels with the row.
	''' </summary>
	<ComponentModel.Browsable(True)> _
	<Runtime.Serialization.IgnoreDataMember()> _
	<JsonIgnore()> _
	Public Overridable ReadOnly Property Branch As Global.melredor.Common.C_Branches
		Get
			' With no key, this returns Nothing without touching the context or the cache.
			If Not _branchno.HasValue Then Return Nothing
			
			If _Branch Is Nothing Then
				' Lazy-load path. With __AutoLoad on but no context attached, loadBranch returns
				' without loading, so this property yields Nothing rather than throwing.
				If __AutoLoad Then
					loadBranch()
				Else
					' With __AutoLoad off, callers must call loadBranch or setBranch before
					' reading this property. Otherwise every read throws, even when a branch key
					' is set.
					Throw New Exception("Attempted to access Branch before calling loadBranch [C_BRANCHES]")
				End If
			End If
			Return _Branch
		End Get
	End Property
	Private _Branch As Global.melredor.Common.C_Branches = Nothing

	Public ReadOnly Property branchno_NiceID As String
		Get
			' Returns Nothing for a null key and the decimal text of the key otherwise. A key of
			' 12 gives "12".
			If Not branchno.HasValue then Return Nothing
			Dim t As Nullable(Of Integer) = branchno
			Return t.ToString
		End Get
	End Property

	''' <summary>
	''' Reports only whether an object is cached. It does not check that the cached object's key
	''' still matches _branchno.
	''' </summary>
	Public Function isloadedBranch() As Boolean
		If _Branch Is Nothing Then Return False
		return True
	End Function

	''' <summary>
	''' The key is kept, so the next Branch read either reloads it (with __AutoLoad on) or throws.
	''' </summary>
	Public Sub unloadBranch()
		_Branch = Nothing
	End Sub
	
	''' <summary>
	''' reload forces a fresh fetch even when a matching object is already cached. cached chooses
	''' the context's LoadCached over Load for the fetch.
	''' </summary>
	Public Sub loadBranch(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim ddx as MelreDorContext = _ddx
		' A missing context is silent under __AutoLoad, so getter-driven loads degrade to Nothing.
		' An explicit call without __AutoLoad throws instead.
		If ddx is Nothing Then 
			If __AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadBranch")
		End If
		
		' A null key also clears any stale cached object, so the cache never holds a branch when
		' no key is set.
		If Not _branchno.HasValue Then
			_Branch = Nothing
			Return
		End If
		
		' The fetch is skipped only when the cached object's key equals _branchno and no reload
		' was asked for. For example, with branch 3 cached and _branchno now 5, the method falls
		' through and fetches 5.
		If _Branch IsNot Nothing Then
			If Not reload Then If (_Branch Is Nothing OrElse CType(_Branch,Global.melredor.DD.Common.C_Branches).__primarykey = _branchno) Then Return
		End If
		If cached Then
			_Branch = ddx.LoadCached(Of Global.melredor.Common.C_Branches)(_branchno)
		Else
			_Branch = ddx.Load(Of Global.melredor.Common.C_Branches)(_branchno)
		End If
	End Sub
	
	''' <summary>
	''' Assigns the related object and its key together. It bypasses PropertyModify and the
	''' existence lookup, but still notifies under the "branchno" name that the property setter
	''' uses.
	''' </summary>
	Public Sub setBranch(ob As Global.melredor.Common.C_Branches)
		Dim changed as Boolean
		' Initial change guess. When an object is cached, the guess compares object identity
		' through the Branch getter. When nothing is cached, a change is assumed.
		If isloadedBranch() Then
			If Branch IsNot ob Then changed = True Else changed = False
		Else
			changed = True
		End If
		_Branch = ob
		' Passing Nothing clears the key, and the flag from the identity step decides whether a
		' notification is raised.
		If ob Is Nothing Then
			_branchno = Nothing
		Else
			' When the key already matches, no notification is raised even if a different instance
			' replaces the cached one. For example, with _branchno 5 and a new instance whose key
			' is 5, _Branch is swapped silently.
			If _branchno.HasValue AndAlso _branchno = CType(ob,Global.melredor.DD.Common.C_Branches).__primarykey Then
				changed = False
			Else
				' Convert.ToInt32 turns the related object's untyped key into the stored integer,
				' and throws if the key cannot be converted.
				_branchno = Convert.ToInt32(CType(ob,Global.melredor.DD.Common.C_Branches).__primarykey)
				changed = True
			End If
		End If
		If changed Then
			PropertyHasChanged("branchno")
		End If
	End Sub
	
	''' <summary>
	''' Customer key, pointing at a Dbmaster record. It follows the same rules as branchno: 0
	''' becomes Nothing, the result passes through PropertyModify, and an existence lookup runs
	''' under the same conditions.
	''' </summary>
	<Runtime.Serialization.DataMember()> _
	Public Overridable Property custno As Nullable(Of Integer)
		Get
			Return _custno
		End Get
		Set(ByVal value As Nullable(Of Integer))
			If value = 0 Then value = Nothing
			Dim changed as Boolean = False
			value = PropertyModify("custno", value)
			If Not value.HasValue then
				If _custno.HasValue Then changed = True
			ElseIf Not value.Equals(_custno) Then
				changed = True
			End If
			If changed Then
				' The lookup checks the Dbmaster table, and a failure throws before the key or the
				' cached Cust changes.
				If _ddx IsNot Nothing AndAlso value.HasValue AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Customer.Dbmaster)(value) Then Throw New DatabaseNotFoundException(String.Format("DBMASTER #{0} Does Not Exist In Database [Inv_Recur_Invoice]", value))
				' The cached customer is cleared so a later Cust read matches the new key.
				_Cust = Nothing
				_custno = value
				PropertyHasChanged("custno")
			End If
		End Set
	End Property
	Private _custno As Nullable(Of Integer)
	
	<ComponentModel.Browsable(True)> _
	<Runtime.Serialization.IgnoreDataMember()> _
	<JsonIgnore()> _
	Public Overridable ReadOnly Property Cust As Global.melredor.Customer.Dbmaster
		Get
			If Not _custno.HasValue Then Return Nothing
			
			If _Cust Is Nothing Then
				If __AutoLoad Then
					loadCust()
				Else
					' Reached only with __AutoLoad off and nothing cached, so loadCust must run
					' first.
					Throw New Exception("Attempted to access Cust before calling loadCust [DBMASTER]")
				End If
			End If
			Return _Cust
		End Get
	End Property
	Private _Cust As Global.melredor.Customer.Dbmaster = Nothing

	Public ReadOnly Property custno_NiceID As String
		Get
			' Text form of the customer key, or Nothing when no customer is set.
			If Not custno.HasValue then Return Nothing
			Dim t As Nullable(Of Integer) = custno
			Return t.ToString
		End Get
	End Property

	''' <summary>
	''' True only when some customer object is cached, whatever its key.
	''' </summary>
	Public Function isloadedCust() As Boolean
		If _Cust Is Nothing Then Return False
		return True
	End Function

	Public Sub unloadCust()
		_Cust = Nothing
	End Sub
	
	''' <summary>
	''' Same flow as loadBranch: a missing context returns or throws depending on __AutoLoad, a null
	''' key clears the cache, a cached object whose key matches is kept unless reload is set, and
	''' cached picks LoadCached.
	''' </summary>
	Public Sub loadCust(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim ddx as MelreDorContext = _ddx
		If ddx is Nothing Then 
			If __AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadCust")
		End If
		
		If Not _custno.HasValue Then
			_Cust = Nothing
			Return
		End If
		
		If _Cust IsNot Nothing Then
			' A cached customer with a different key, for example one left over after _custno was
			' set directly by a bulk loader, is replaced by a fresh fetch.
			If Not reload Then If (_Cust Is Nothing OrElse CType(_Cust,Global.melredor.DD.Customer.Dbmaster).__primarykey = _custno) Then Return
		End If
		If cached Then
			_Cust = ddx.LoadCached(Of Global.melredor.Customer.Dbmaster)(_custno)
		Else
			_Cust = ddx.Load(Of Global.melredor.Customer.Dbmaster)(_custno)	
		End If
	End Sub
	
	''' <summary>
	''' Sets the customer object and key together without PropertyModify or the existence lookup. A
	''' notification is raised under "custno" only when the key actually changes, or when clearing a
	''' previously cached object.
	''' </summary>
	Public Sub setCust(ob As Global.melredor.Customer.Dbmaster)
		Dim changed as Boolean
		If isloadedCust() Then
			If Cust IsNot ob Then changed = True Else changed = False
		Else
			changed = True
		End If
		_Cust = ob
		If ob Is Nothing Then
			_custno = Nothing
		Else
			' A matching key suppresses the notification even when the instance differs.
			If _custno.HasValue AndAlso _custno = CType(ob,Global.melredor.DD.Customer.Dbmaster).__primarykey Then
				changed = False
			Else
				_custno = Convert.ToInt32(CType(ob,Global.melredor.DD.Customer.Dbmaster).__primarykey)
				changed = True
			End If
		End If
		If changed Then
			PropertyHasChanged("custno")
		End If
	End Sub
	
	''' <summary>
	''' Monetary value. The setter bounds it to the limits returned by Main.MaxValuePrecisionScale
	''' and Main.MinValuePrecisionScale for (12, 2).
	''' </summary>
	<Runtime.Serialization.DataMember()> _
	Public Overridable Property discount_amount As Decimal
		Get
			Return _discount_amount
		End Get
		Set(ByVal value As Decimal)
			Dim changed as Boolean = False
			' The upper bound is skipped while the context is loading, so values read in bulk keep
			' their size. Clamping happens before PropertyModify, so any modify hook sees the
			' clamped value. If the field already holds the bound, an over-large input causes no
			' notification.
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx is Nothing orelse Not _ddx._loading then value = Main.MaxValuePrecisionScale(12, 2)
			' The lower bound follows the same loading exemption as the upper one.
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx is Nothing orelse Not _ddx._loading then value = Main.MinValuePrecisionScale(12, 2)
			value = PropertyModify("discount_amount", value)
			If _discount_amount <> value Then changed = True
			If changed Then
				_discount_amount = value
				PropertyHasChanged("discount_amount")
			End If
		End Set
	End Property
	Private _discount_amount As Decimal
	
	''' <summary>
	''' Discount percentage, stored with the same (12, 2) bounds and loading exemption as
	''' discount_amount. No range narrower than those bounds is enforced here.
	''' </summary>
	<Runtime.Serialization.DataMember()> _
	Public Overridable Property discount_percent As Decimal
		Get
			Return _discount_percent
		End Get
		Set(ByVal value As Decimal)
			Dim changed as Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx is Nothing orelse Not _ddx._loading then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx is Nothing orelse Not _ddx._loading then value = Main.MinValuePrecisionScale(12, 2)
			value = PropertyModify("discount_percent", value)
			If _discount_percent <> value Then changed = True
			If changed Then
				_discount_percent = value
				PropertyHasChanged("discount_percent")
			End If
		End Set
	End Property
	Private _discount_percent As Decimal
	
	''' <summary>
	''' Invoice amount, clamped to the same (12, 2) bounds unless the context is loading, then
	''' passed through PropertyModify.
	''' </summary>
	<Runtime.Serialization.DataMember()> _
	Public Overridable Property invoiceamt As Decimal
		Get
			Return _invoiceamt
		End Get
		Set(ByVal value As Decimal)
			Dim changed as Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx is Nothing orelse Not _ddx._loading then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx is Nothing orelse Not _ddx._loading then value = Main.MinValuePrecisionScale(12, 2)
			value = PropertyModify("invoiceamt", value)
			If _invoiceamt <> value Then changed = True
			If changed Then
				_invoiceamt = value
				PropertyHasChanged("invoiceamt")
			End If
		End Set
	End Property
	Private _invoiceamt As Decimal
	
	''' <summary>
	''' Free-text memo, capped at 255 characters.
	''' </summary>
	<Runtime.Serialization.DataMember()> _
	Public Overridable Property memo As String
		Get
			Return _memo
		End Get
		Set(ByVal value As String)
			Dim changed as Boolean = False
			' Truncation forces a notification. A 300-character input stores its first 255
			' characters and raises PropertyHasChanged even when those characters equal the
			' current memo.
			If value IsNot Nothing AndAlso value.Length > 255 Then value = value.Substring(0, 255) : changed = True
			value = PropertyModify("memo", value)
			If value Is Nothing Then
				If _memo IsNot Nothing Then changed = True
			ElseIf Not value.Equals(_memo) Then
				changed = True
			End If
			If changed Then
				_memo = value
				PropertyHasChanged("memo")
			End If
		End Set
	End Property
	Private _memo As String
	
	''' <summary>
	''' Note text, capped at 100 characters. As with memo, cutting a longer input always raises a
	''' notification.
	''' </summary>
	<Runtime.Serialization.DataMember()> _
	Public Overridable Property note As String
		Get
			Return _note
		End Get
		Set(ByVal value As String)
			Dim changed as Boolean = False
			If value IsNot Nothing AndAlso value.Length > 100 Then value = value.Substring(0, 100) : changed = True
			value = PropertyModify("note", value)
			If value Is Nothing Then
				If _note IsNot Nothing Then changed = True
			ElseIf Not value.Equals(_note) Then
				changed = True
			End If
			If changed Then
				_note = value
				PropertyHasChanged("note")
			End If
		End Set
	End Property
	Private _note As String
	
	''' <summary>
	''' Order number text, capped at 50 characters. A 51-character input keeps its first 50
	''' characters and forces a notification.
	''' </summary>
	<Runtime.Serialization.DataMember()> _
	Public Overridable Property orderno As String
		Get
			Return _orderno
		End Get
		Set(ByVal value As String)
			Dim changed as Boolean = False
			If value IsNot Nothing AndAlso value.Length > 50 Then value = value.Substring(0, 50) : changed = True
			value = PropertyModify("orderno", value)
			If value Is Nothing Then
				If _orderno IsNot Nothing Then changed = True
			ElseIf Not value.Equals(_orderno) Then
				changed = True
			End If
			If changed Then
				_orderno = value
				PropertyHasChanged("orderno")
			End If
		End Set
	End Property
	Private _orderno As String
	
	''' <summary>
	''' Sales-rep key into the Employees table. 0 maps to Nothing, and an existence lookup runs
	''' under the same conditions as branchno.
	''' </summary>
	<Runtime.Serialization.DataMember()> _
	Public Overridable Property repno As Nullable(Of Integer)
		Get
			Return _repno
		End Get
		Set(ByVal value As Nullable(Of Integer))
			If value = 0 Then value = Nothing
			Dim changed as Boolean = False
			value = PropertyModify("repno", value)
			If Not value.HasValue then
				If _repno.HasValue Then changed = True
			ElseIf Not value.Equals(_repno) Then
				changed = True
			End If
			If changed Then
				If _ddx IsNot Nothing AndAlso value.HasValue AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Employee.Employees)(value) Then Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Inv_Recur_Invoice]", value))
				' Clearing the cached Rep keeps it in step with the new repno.
				_Rep = Nothing
				_repno = value
				PropertyHasChanged("repno")
			End If
		End Set
	End Property
	Private _repno As Nullable(Of Integer)
	
	<ComponentModel.Browsable(True)> _
	<Runtime.Serialization.IgnoreDataMember()> _
	<JsonIgnore()> _
	Public Overridable ReadOnly Property Rep As Global.melredor.Employee.Employees
		Get
			If Not _repno.HasValue Then Return Nothing
			
			If _Rep Is Nothing Then
				If __AutoLoad Then
					loadRep()
				Else
					Throw New Exception("Attempted to access Rep before calling loadRep [EMPLOYEES]")
				End If
			End If
			Return _Rep
		End Get
	End Property
	Private _Rep As Global.melredor.Employee.Employees = Nothing

	Public ReadOnly Property repno_NiceID As String
		Get
			If Not repno.HasValue then Return Nothing
			Dim t As Nullable(Of Integer) = repno
			Return t.ToString
		End Get
	End Property

	Public Function isloadedRep() As Boolean
		If _Rep Is Nothing Then Return False
		return True
	End Function

	Public Sub unloadRep()
		_Rep = Nothing
	End Sub
	
	''' <summary>
	''' Loads the rep through the context. It keeps a cached record whose key matches _repno,
	''' refetches on a mismatch or when reload is set, and uses LoadCached when cached is true.
	''' </summary>
	Public Sub loadRep(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim ddx as MelreDorContext = _ddx
		If ddx is Nothing Then 
			If __AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadRep")
		End If
		
		If Not _repno.HasValue Then
			_Rep = Nothing
			Return
		End If
		
		If _Rep IsNot Nothing Then
			If Not reload Then If (_Rep Is Nothing OrElse CType(_Rep,Global.melredor.DD.Employee.Employees).__primarykey = _repno) Then Return
		End If
		If cached Then
			_Rep = ddx.LoadCached(Of Global.melredor.Employee.Employees)(_repno)
		Else
			_Rep = ddx.Load(Of Global.melredor.Employee.Employees)(_repno)	
		End If
	End Sub
	
	''' <summary>
	''' Sets the rep object and repno together. A key equal to the current one suppresses the
	''' notification, and Nothing clears the key.
	''' </summary>
	Public Sub setRep(ob As Global.melredor.Employee.Employees)
		Dim changed as Boolean
		If isloadedRep() Then
			If Rep IsNot ob Then changed = True Else changed = False
		Else
			changed = True
		End If
		_Rep = ob
		If ob Is Nothing Then
			_repno = Nothing
		Else
			If _repno.HasValue AndAlso _repno = CType(ob,Global.melredor.DD.Employee.Employees).__primarykey Then
				changed = False
			Else
				_repno = Convert.ToInt32(CType(ob,Global.melredor.DD.Employee.Employees).__primarykey)
				changed = True
			End If
		End If
		If changed Then
			PropertyHasChanged("repno")
		End If
	End Sub
	
	''' <summary>
	''' Tax total, clamped to the (12, 2) bounds outside loading. No relation to totalex or totalinc
	''' is enforced by this setter.
	''' </summary>
	<Runtime.Serialization.DataMember()> _
	Public Overridable Property taxtotal As Decimal
		Get
			Return _taxtotal
		End Get
		Set(ByVal value As Decimal)
			Dim changed as Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx is Nothing orelse Not _ddx._loading then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx is Nothing orelse Not _ddx._loading then value = Main.MinValuePrecisionScale(12, 2)
			value = PropertyModify("taxtotal", value)
			If _taxtotal <> value Then changed = True
			If changed Then
				_taxtotal = value
				PropertyHasChanged("taxtotal")
			End If
		End Set
	End Property
	Private _taxtotal As Decimal
	
	''' <summary>
	''' Total excluding tax, bounded like the other monetary fields.
	''' </summary>
	<Runtime.Serialization.DataMember()> _
	Public Overridable Property totalex As Decimal
		Get
			Return _totalex
		End Get
		Set(ByVal value As Decimal)
			Dim changed as Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx is Nothing orelse Not _ddx._loading then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx is Nothing orelse Not _ddx._loading then value = Main.MinValuePrecisionScale(12, 2)
			value = PropertyModify("totalex", value)
			If _totalex <> value Then changed = True
			If changed Then
				_totalex = value
				PropertyHasChanged("totalex")
			End If
		End Set
	End Property
	Private _totalex As Decimal
	
	''' <summary>
	''' Total including tax, bounded like the other monetary fields. It is set independently of
	''' taxtotal and totalex.
	''' </summary>
	<Runtime.Serialization.DataMember()> _
	Public Overridable Property totalinc As Decimal
		Get
			Return _totalinc
		End Get
		Set(ByVal value As Decimal)
			Dim changed as Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx is Nothing orelse Not _ddx._loading then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx is Nothing orelse Not _ddx._loading then value = Main.MinValuePrecisionScale(12, 2)
			value = PropertyModify("totalinc", value)
			If _totalinc <> value Then changed = True
			If changed Then
				_totalinc = value
				PropertyHasChanged("totalinc")
			End If
		End Set
	End Property
	Private _totalinc As Decimal
	
	''' <summary>
	''' Key of the Employees record kept as the editing user. Its column and dictionary name is
	''' "useredit", not "usereditno", as the bulk load and save methods show.
	''' </summary>
	<Runtime.Serialization.DataMember()> _
	Public Overridable Property usereditno As Nullable(Of Integer)
		Get
			Return _usereditno
		End Get
		Set(ByVal value As Nullable(Of Integer))
			If value = 0 Then value = Nothing
			Dim changed as Boolean = False
			value = PropertyModify("usereditno", value)
			If Not value.HasValue then
				If _usereditno.HasValue Then changed = True
			ElseIf Not value.Equals(_usereditno) Then
				changed = True
			End If
			If changed Then
				' The existence lookup uses the Employees table, the same table as repno, but the
				' two keys and their caches are independent.
				If _ddx IsNot Nothing AndAlso value.HasValue AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Employee.Employees)(value) Then Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Inv_Recur_Invoice]", value))
				_Useredit = Nothing
				_usereditno = value
				PropertyHasChanged("usereditno")
			End If
		End Set
	End Property
	Private _usereditno As Nullable(Of Integer)
	
	<ComponentModel.Browsable(True)> _
	<Runtime.Serialization.IgnoreDataMember()> _
	<JsonIgnore()> _
	Public Overridable ReadOnly Property Useredit As Global.melredor.Employee.Employees
		Get
			If Not _usereditno.HasValue Then Return Nothing
			
			If _Useredit Is Nothing Then
				If __AutoLoad Then
					loadUseredit()
				Else
					Throw New Exception("Attempted to access Useredit before calling loadUseredit [EMPLOYEES]")
				End If
			End If
			Return _Useredit
		End Get
	End Property
	Private _Useredit As Global.melredor.Employee.Employees = Nothing

	Public ReadOnly Property usereditno_NiceID As String
		Get
			If Not usereditno.HasValue then Return Nothing
			Dim t As Nullable(Of Integer) = usereditno
			Return t.ToString
		End Get
	End Property

	Public Function isloadedUseredit() As Boolean
		If _Useredit Is Nothing Then Return False
		return True
	End Function

	Public Sub unloadUseredit()
		_Useredit = Nothing
	End Sub
	
	''' <summary>
	''' Loads the editing user through the context, using the same skip, refetch and cached rules as
	''' loadRep.
	''' </summary>
	Public Sub loadUseredit(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim ddx as MelreDorContext = _ddx
		If ddx is Nothing Then 
			If __AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadUseredit")
		End If
		
		If Not _usereditno.HasValue Then
			_Useredit = Nothing
			Return
		End If
		
		If _Useredit IsNot Nothing Then
			If Not reload Then If (_Useredit Is Nothing OrElse CType(_Useredit,Global.melredor.DD.Employee.Employees).__primarykey = _usereditno) Then Return
		End If
		If cached Then
			_Useredit = ddx.LoadCached(Of Global.melredor.Employee.Employees)(_usereditno)
		Else
			_Useredit = ddx.Load(Of Global.melredor.Employee.Employees)(_usereditno)	
		End If
	End Sub
	
	''' <summary>
	''' Sets the editing-user object and key together, and notifies under "usereditno" only on a
	''' real key change.
	''' </summary>
	Public Sub setUseredit(ob As Global.melredor.Employee.Employees)
		Dim changed as Boolean
		If isloadedUseredit() Then
			If Useredit IsNot ob Then changed = True Else changed = False
		Else
			changed = True
		End If
		_Useredit = ob
		If ob Is Nothing Then
			_usereditno = Nothing
		Else
			If _usereditno.HasValue AndAlso _usereditno = CType(ob,Global.melredor.DD.Employee.Employees).__primarykey Then
				changed = False
			Else
				_usereditno = Convert.ToInt32(CType(ob,Global.melredor.DD.Employee.Employees).__primarykey)
				changed = True
			End If
		End If
		If changed Then
			PropertyHasChanged("usereditno")
		End If
	End Sub
	
	''' <summary>
	''' Nullable date with no normalisation. DateTime equality compares ticks, so a value that
	''' differs only in time of day still counts as a change.
	''' </summary>
	<Runtime.Serialization.DataMember()> _
	Public Overridable Property editdate As Nullable(Of DateTime)
		Get
			Return _editdate
		End Get
		Set(ByVal value As Nullable(Of DateTime))
			Dim changed as Boolean = False
			value = PropertyModify("editdate", value)
			If Not value.HasValue then
				If _editdate.HasValue Then changed = True
			ElseIf Not value.Equals(_editdate) Then
				changed = True
			End If
			If changed Then
				_editdate = value
				PropertyHasChanged("editdate")
			End If
		End Set
	End Property
	Private _editdate As Nullable(Of DateTime)
	
	''' <summary>
	''' Start date of the schedule. It is not checked against end_date here, so any order of the two
	''' dates is accepted.
	''' </summary>
	<Runtime.Serialization.DataMember()> _
	Public Overridable Property begin_date As Nullable(Of DateTime)
		Get
			Return _begin_date
		End Get
		Set(ByVal value As Nullable(Of DateTime))
			Dim changed as Boolean = False
			value = PropertyModify("begin_date", value)
			If Not value.HasValue then
				If _begin_date.HasValue Then changed = True
			ElseIf Not value.Equals(_begin_date) Then
				changed = True
			End If
			If changed Then
				_begin_date = value
				PropertyHasChanged("begin_date")
			End If
		End Set
	End Property
	Private _begin_date As Nullable(Of DateTime)
	
	''' <summary>
	''' End date, compared by exact ticks like the other dates. Nothing clears it and raises a
	''' notification if a date was held.
	''' </summary>
	<Runtime.Serialization.DataMember()> _
	Public Overridable Property end_date As Nullable(Of DateTime)
		Get
			Return _end_date
		End Get
		Set(ByVal value As Nullable(Of DateTime))
			Dim changed as Boolean = False
			value = PropertyModify("end_date", value)
			If Not value.HasValue then
				If _end_date.HasValue Then changed = True
			ElseIf Not value.Equals(_end_date) Then
				changed = True
			End If
			If changed Then
				_end_date = value
				PropertyHasChanged("end_date")
			End If
		End Set
	End Property
	Private _end_date As Nullable(Of DateTime)
	
	''' <summary>
	''' Nullable date-time with exact-tick change detection. No relation to next_date is enforced.
	''' </summary>
	<Runtime.Serialization.DataMember()> _
	Public Overridable Property last_processed As Nullable(Of DateTime)
		Get
			Return _last_processed
		End Get
		Set(ByVal value As Nullable(Of DateTime))
			Dim changed as Boolean = False
			value = PropertyModify("last_processed", value)
			If Not value.HasValue then
				If _last_processed.HasValue Then changed = True
			ElseIf Not value.Equals(_last_processed) Then
				changed = True
			End If
			If changed Then
				_last_processed = value
				PropertyHasChanged("last_processed")
			End If
		End Set
	End Property
	Private _last_processed As Nullable(Of DateTime)
	
	''' <summary>
	''' Next-date value. The setter does not derive it from interval or intervaltype; it stores
	''' whatever PropertyModify returns.
	''' </summary>
	<Runtime.Serialization.DataMember()> _
	Public Overridable Property next_date As Nullable(Of DateTime)
		Get
			Return _next_date
		End Get
		Set(ByVal value As Nullable(Of DateTime))
			Dim changed as Boolean = False
			value = PropertyModify("next_date", value)
			If Not value.HasValue then
				If _next_date.HasValue Then changed = True
			ElseIf Not value.Equals(_next_date) Then
				changed = True
			End If
			If changed Then
				_next_date = value
				PropertyHasChanged("next_date")
			End If
		End Set
	End Property
	Private _next_date As Nullable(Of DateTime)
	
	''' <summary>
	''' Plain Integer with no zero-to-null rule, so 0 is stored as 0. Negative values are accepted
	''' as well.
	''' </summary>
	<Runtime.Serialization.DataMember()> _
	Public Overridable Property interval As Integer
		Get
			Return _interval
		End Get
		Set(ByVal value As Integer)
			Dim changed as Boolean = False
			value = PropertyModify("interval", value)
			If _interval <> value Then changed = True
			If changed Then
				_interval = value
				PropertyHasChanged("interval")
			End If
		End Set
	End Property
	Private _interval As Integer
	
	''' <summary>
	''' Boolean flag. Only the stored value is tracked, and a notification fires only on a switch
	''' between True and False.
	''' </summary>
	<Runtime.Serialization.DataMember()> _
	Public Overridable Property is_auto_escalation As Boolean
		Get
			Return _is_auto_escalation
		End Get
		Set(ByVal value As Boolean)
			Dim changed as Boolean = False
			value = PropertyModify("is_auto_escalation", value)
			If _is_auto_escalation <> value Then changed = True
			If changed Then
				_is_auto_escalation = value
				PropertyHasChanged("is_auto_escalation")
			End If
		End Set
	End Property
	Private _is_auto_escalation As Boolean
	
	''' <summary>
	''' Escalation date, stored as given apart from PropertyModify.
	''' </summary>
	<Runtime.Serialization.DataMember()> _
	Public Overridable Property escalation_date As Nullable(Of DateTime)
		Get
			Return _escalation_date
		End Get
		Set(ByVal value As Nullable(Of DateTime))
			Dim changed as Boolean = False
			value = PropertyModify("escalation_date", value)
			If Not value.HasValue then
				If _escalation_date.HasValue Then changed = True
			ElseIf Not value.Equals(_escalation_date) Then
				changed = True
			End If
			If changed Then
				_escalation_date = value
				PropertyHasChanged("escalation_date")
			End If
		End Set
	End Property
	Private _escalation_date As Nullable(Of DateTime)
	
	''' <summary>
	''' Escalation interval as a plain integer. No range is checked.
	''' </summary>
	<Runtime.Serialization.DataMember()> _
	Public Overridable Property escalation_interval As Integer
		Get
			Return _escalation_interval
		End Get
		Set(ByVal value As Integer)
			Dim changed as Boolean = False
			value = PropertyModify("escalation_interval", value)
			If _escalation_interval <> value Then changed = True
			If changed Then
				_escalation_interval = value
				PropertyHasChanged("escalation_interval")
			End If
		End Set
	End Property
	Private _escalation_interval As Integer
	
	''' <summary>
	''' Escalation percentage, limited only by the (12, 2) bounds like the monetary fields. The
	''' bounds are skipped while the context is loading.
	''' </summary>
	<Runtime.Serialization.DataMember()> _
	Public Overridable Property escalation_percentage As Decimal
		Get
			Return _escalation_percentage
		End Get
		Set(ByVal value As Decimal)
			Dim changed as Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx is Nothing orelse Not _ddx._loading then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx is Nothing orelse Not _ddx._loading then value = Main.MinValuePrecisionScale(12, 2)
			value = PropertyModify("escalation_percentage", value)
			If _escalation_percentage <> value Then changed = True
			If changed Then
				_escalation_percentage = value
				PropertyHasChanged("escalation_percentage")
			End If
		End Set
	End Property
	Private _escalation_percentage As Decimal
	
	''' <summary>
	''' Renewal date with the same nullable change test as the other dates.
	''' </summary>
	<Runtime.Serialization.DataMember()> _
	Public Overridable Property renewal_date As Nullable(Of DateTime)
		Get
			Return _renewal_date
		End Get
		Set(ByVal value As Nullable(Of DateTime))
			Dim changed as Boolean = False
			value = PropertyModify("renewal_date", value)
			If Not value.HasValue then
				If _renewal_date.HasValue Then changed = True
			ElseIf Not value.Equals(_renewal_date) Then
				changed = True
			End If
			If changed Then
				_renewal_date = value
				PropertyHasChanged("renewal_date")
			End If
		End Set
	End Property
	Private _renewal_date As Nullable(Of DateTime)
	
	''' <summary>
	''' Contract-paid flag. Setting it to its current value raises no notification.
	''' </summary>
	<Runtime.Serialization.DataMember()> _
	Public Overridable Property is_contract_paid As Boolean
		Get
			Return _is_contract_paid
		End Get
		Set(ByVal value As Boolean)
			Dim changed as Boolean = False
			value = PropertyModify("is_contract_paid", value)
			If _is_contract_paid <> value Then changed = True
			If changed Then
				_is_contract_paid = value
				PropertyHasChanged("is_contract_paid")
			End If
		End Set
	End Property
	Private _is_contract_paid As Boolean
	
	''' <summary>
	''' Project key into C_Projects. 0 maps to Nothing, and a non-null value is checked for
	''' existence under the usual conditions before the cached Project is dropped.
	''' </summary>
	<Runtime.Serialization.DataMember()> _
	Public Overridable Property projectno As Nullable(Of Integer)
		Get
			Return _projectno
		End Get
		Set(ByVal value As Nullable(Of Integer))
			If value = 0 Then value = Nothing
			Dim changed as Boolean = False
			value = PropertyModify("projectno", value)
			If Not value.HasValue then
				If _projectno.HasValue Then changed = True
			ElseIf Not value.Equals(_projectno) Then
				changed = True
			End If
			If changed Then
				If _ddx IsNot Nothing AndAlso value.HasValue AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Common.C_Projects)(value) Then Throw New DatabaseNotFoundException(String.Format("C_PROJECTS #{0} Does Not Exist In Database [Inv_Recur_Invoice]", value))
				_Project = Nothing
				_projectno = value
				PropertyHasChanged("projectno")
			End If
		End Set
	End Property
	Private _projectno As Nullable(Of Integer)
	
	<ComponentModel.Browsable(True)> _
	<Runtime.Serialization.IgnoreDataMember()> _
	<JsonIgnore()> _
	Public Overridable ReadOnly Property Project As Global.melredor.Common.C_Projects
		Get
			If Not _projectno.HasValue Then Return Nothing
			
			If _Project Is Nothing Then
				If __AutoLoad Then
					loadProject()
				Else
					Throw New Exception("Attempted to access Project before calling loadProject [C_PROJECTS]")
				End If
			End If
			Return _Project
		End Get
	End Property
	Private _Project As Global.melredor.Common.C_Projects = Nothing

	Public ReadOnly Property projectno_NiceID As String
		Get
			If Not projectno.HasValue then Return Nothing
			Dim t As Nullable(Of Integer) = projectno
			Return t.ToString
		End Get
	End Property

	Public Function isloadedProject() As Boolean
		If _Project Is Nothing Then Return False
		return True
	End Function

	Public Sub unloadProject()
		_Project = Nothing
	End Sub
	
	''' <summary>
	''' Loads the project through the context. A cached record with a matching key is kept unless
	''' reload is true.
	''' </summary>
	Public Sub loadProject(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim ddx as MelreDorContext = _ddx
		If ddx is Nothing Then 
			If __AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadProject")
		End If
		
		If Not _projectno.HasValue Then
			_Project = Nothing
			Return
		End If
		
		If _Project IsNot Nothing Then
			If Not reload Then If (_Project Is Nothing OrElse CType(_Project,Global.melredor.DD.Common.C_Projects).__primarykey = _projectno) Then Return
		End If
		If cached Then
			_Project = ddx.LoadCached(Of Global.melredor.Common.C_Projects)(_projectno)
		Else
			_Project = ddx.Load(Of Global.melredor.Common.C_Projects)(_projectno)	
		End If
	End Sub
	
	''' <summary>
	''' Sets the project object and key together, bypassing PropertyModify and the existence lookup.
	''' </summary>
	Public Sub setProject(ob As Global.melredor.Common.C_Projects)
		Dim changed as Boolean
		If isloadedProject() Then
			If Project IsNot ob Then changed = True Else changed = False
		Else
			changed = True
		End If
		_Project = ob
		If ob Is Nothing Then
			_projectno = Nothing
		Else
			If _projectno.HasValue AndAlso _projectno = CType(ob,Global.melredor.DD.Common.C_Projects).__primarykey Then
				changed = False
			Else
				_projectno = Convert.ToInt32(CType(ob,Global.melredor.DD.Common.C_Projects).__primarykey)
				changed = True
			End If
		End If
		If changed Then
			PropertyHasChanged("projectno")
		End If
	End Sub
	
	''' <summary>
	''' Tax-system key into C_Tax_System, with zero-to-null and the conditional existence lookup.
	''' </summary>
	<Runtime.Serialization.DataMember()> _
	Public Overridable Property taxsystemno As Nullable(Of Integer)
		Get
			Return _taxsystemno
		End Get
		Set(ByVal value As Nullable(Of Integer))
			If value = 0 Then value = Nothing
			Dim changed as Boolean = False
			value = PropertyModify("taxsystemno", value)
			If Not value.HasValue then
				If _taxsystemno.HasValue Then changed = True
			ElseIf Not value.Equals(_taxsystemno) Then
				changed = True
			End If
			If changed Then
				If _ddx IsNot Nothing AndAlso value.HasValue AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Common.C_Tax_System)(value) Then Throw New DatabaseNotFoundException(String.Format("C_TAX_SYSTEM #{0} Does Not Exist In Database [Inv_Recur_Invoice]", value))
				_Taxsystem = Nothing
				_taxsystemno = value
				PropertyHasChanged("taxsystemno")
			End If
		End Set
	End Property
	Private _taxsystemno As Nullable(Of Integer)
	
	<ComponentModel.Browsable(True)> _
	<Runtime.Serialization.IgnoreDataMember()> _
	<JsonIgnore()> _
	Public Overridable ReadOnly Property Taxsystem As Global.melredor.Common.C_Tax_System
		Get
			If Not _taxsystemno.HasValue Then Return Nothing
			
			If _Taxsystem Is Nothing Then
				If __AutoLoad Then
					loadTaxsystem()
				Else
					Throw New Exception("Attempted to access Taxsystem before calling loadTaxsystem [C_TAX_SYSTEM]")
				End If
			End If
			Return _Taxsystem
		End Get
	End Property
	Private _Taxsystem As Global.melredor.Common.C_Tax_System = Nothing

	Public ReadOnly Property taxsystemno_NiceID As String
		Get
			If Not taxsystemno.HasValue then Return Nothing
			Dim t As Nullable(Of Integer) = taxsystemno
			Return t.ToString
		End Get
	End Property

	Public Function isloadedTaxsystem() As Boolean
		If _Taxsystem Is Nothing Then Return False
		return True
	End Function

	Public Sub unloadTaxsystem()
		_Taxsystem = Nothing
	End Sub
	
	''' <summary>
	''' Loads the tax system through the context, choosing LoadCached when cached is true.
	''' </summary>
	Public Sub loadTaxsystem(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim ddx as MelreDorContext = _ddx
		If ddx is Nothing Then 
			If __AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadTaxsystem")
		End If
		
		If Not _taxsystemno.HasValue Then
			_Taxsystem = Nothing
			Return
		End If
		
		If _Taxsystem IsNot Nothing Then
			If Not reload Then If (_Taxsystem Is Nothing OrElse CType(_Taxsystem,Global.melredor.DD.Common.C_Tax_System).__primarykey = _taxsystemno) Then Return
		End If
		If cached Then
			_Taxsystem = ddx.LoadCached(Of Global.melredor.Common.C_Tax_System)(_taxsystemno)
		Else
			_Taxsystem = ddx.Load(Of Global.melredor.Common.C_Tax_System)(_taxsystemno)	
		End If
	End Sub
	
	''' <summary>
	''' Sets the tax-system object and key together. Matching keys raise no notification.
	''' </summary>
	Public Sub setTaxsystem(ob As Global.melredor.Common.C_Tax_System)
		Dim changed as Boolean
		If isloadedTaxsystem() Then
			If Taxsystem IsNot ob Then changed = True Else changed = False
		Else
			changed = True
		End If
		_Taxsystem = ob
		If ob Is Nothing Then
			_taxsystemno = Nothing
		Else
			If _taxsystemno.HasValue AndAlso _taxsystemno = CType(ob,Global.melredor.DD.Common.C_Tax_System).__primarykey Then
				changed = False
			Else
				_taxsystemno = Convert.ToInt32(CType(ob,Global.melredor.DD.Common.C_Tax_System).__primarykey)
				changed = True
			End If
		End If
		If changed Then
			PropertyHasChanged("taxsystemno")
		End If
	End Sub
	
	''' <summary>
	''' Interval type text, capped at 10 characters. An 11-character input keeps its first 10
	''' characters and always raises a notification. No set of allowed values is checked.
	''' </summary>
	<Runtime.Serialization.DataMember()> _
	Public Overridable Property intervaltype As String
		Get
			Return _intervaltype
		End Get
		Set(ByVal value As String)
			Dim changed as Boolean = False
			If value IsNot Nothing AndAlso value.Length > 10 Then value = value.Substring(0, 10) : changed = True
			value = PropertyModify("intervaltype", value)
			If value Is Nothing Then
				If _intervaltype IsNot Nothing Then changed = True
			ElseIf Not value.Equals(_intervaltype) Then
				changed = True
			End If
			If changed Then
				_intervaltype = value
				PropertyHasChanged("intervaltype")
			End If
		End Set
	End Property
	Private _intervaltype As String
	
	''' <summary>
	''' Date stored with exact-tick change detection. It is independent of last_invoiceno.
	''' </summary>
	<Runtime.Serialization.DataMember()> _
	Public Overridable Property last_invoice_date As Nullable(Of DateTime)
		Get
			Return _last_invoice_date
		End Get
		Set(ByVal value As Nullable(Of DateTime))
			Dim changed as Boolean = False
			value = PropertyModify("last_invoice_date", value)
			If Not value.HasValue then
				If _last_invoice_date.HasValue Then changed = True
			ElseIf Not value.Equals(_last_invoice_date) Then
				changed = True
			End If
			If changed Then
				_last_invoice_date = value
				PropertyHasChanged("last_invoice_date")
			End If
		End Set
	End Property
	Private _last_invoice_date As Nullable(Of DateTime)
	
	''' <summary>
	''' Key of an Inv_Invoice record. 0 maps to Nothing, and a non-null value is looked up in
	''' INV_INVOICE when the existence check is active.
	''' </summary>
	<Runtime.Serialization.DataMember()> _
	Public Overridable Property last_invoiceno As Nullable(Of Integer)
		Get
			Return _last_invoiceno
		End Get
		Set(ByVal value As Nullable(Of Integer))
			If value = 0 Then value = Nothing
			Dim changed as Boolean = False
			value = PropertyModify("last_invoiceno", value)
			If Not value.HasValue then
				If _last_invoiceno.HasValue Then changed = True
			ElseIf Not value.Equals(_last_invoiceno) Then
				changed = True
			End If
			If changed Then
				If _ddx IsNot Nothing AndAlso value.HasValue AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Invoice.Inv_Invoice)(value) Then Throw New DatabaseNotFoundException(String.Format("INV_INVOICE #{0} Does Not Exist In Database [Inv_Recur_Invoice]", value))
				_Last_Invoice = Nothing
				_last_invoiceno = value
				PropertyHasChanged("last_invoiceno")
			End If
		End Set
	End Property
	Private _last_invoiceno As Nullable(Of Integer)
	
	<ComponentModel.Browsable(True)> _
	<Runtime.Serialization.IgnoreDataMember()> _
	<JsonIgnore()> _
	Public Overridable ReadOnly Property Last_Invoice As Global.melredor.Invoice.Inv_Invoice
		Get
			If Not _last_invoiceno.HasValue Then Return Nothing
			
			If _Last_Invoice Is Nothing Then
				If __AutoLoad Then
					loadLast_Invoice()
				Else
					Throw New Exception("Attempted to access Last_Invoice before calling loadLast_Invoice [INV_INVOICE]")
				End If
			End If
			Return _Last_Invoice
		End Get
	End Property
	Private _Last_Invoice As Global.melredor.Invoice.Inv_Invoice = Nothing

	Public ReadOnly Property last_invoiceno_NiceID As String
		Get
			If Not last_invoiceno.HasValue then Return Nothing
			Dim t As Nullable(Of Integer) = last_invoiceno
			Return t.ToString
		End Get
	End Property

	Public Function isloadedLast_Invoice() As Boolean
		If _Last_Invoice Is Nothing Then Return False
		return True
	End Function

	Public Sub unloadLast_Invoice()
		_Last_Invoice = Nothing
	End Sub
	
	Public Sub loadLast_Invoice(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim ddx as MelreDorContext = _ddx
		If ddx is Nothing Then 
			If __AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadLast_Invoice")
		End If
		
		If Not _last_invoiceno.HasValue Then
			_Last_Invoice = Nothing
			Return
		End If
		
		If _Last_Invoice IsNot Nothing Then
			' The cached invoice's key is read directly without a cast, and the fetch is skipped
			' when it equals _last_invoiceno.
			If Not reload Then If (_Last_Invoice Is Nothing OrElse _Last_Invoice.__primarykey = _last_invoiceno) Then Return
		End If
		If cached Then
			_Last_Invoice = ddx.LoadCached(Of Global.melredor.Invoice.Inv_Invoice)(_last_invoiceno)
		Else
			_Last_Invoice = ddx.Load(Of Global.melredor.Invoice.Inv_Invoice)(_last_invoiceno)	
		End If
	End Sub
	
	''' <summary>
	''' Sets the invoice object and key together. A key equal to the current one suppresses the
	''' notification.
	''' </summary>
	Public Sub setLast_Invoice(ob As Global.melredor.Invoice.Inv_Invoice)
		Dim changed as Boolean
		If isloadedLast_Invoice() Then
			If Last_Invoice IsNot ob Then changed = True Else changed = False
		Else
			changed = True
		End If
		_Last_Invoice = ob
		If ob Is Nothing Then
			_last_invoiceno = Nothing
		Else
			If _last_invoiceno.HasValue AndAlso _last_invoiceno = ob.__primarykey Then
				changed = False
			Else
				' The invoice's untyped key is converted with Convert.ToInt32, which throws for
				' values that cannot be converted.
				_last_invoiceno = Convert.ToInt32(ob.__primarykey)
				changed = True
			End If
		End If
		If changed Then
			PropertyHasChanged("last_invoiceno")
		End If
	End Sub
	
	''' <summary>
	''' Second Dbmaster key. It is separate from custno, so the two can name the same customer or
	''' different ones, each with its own cache.
	''' </summary>
	<Runtime.Serialization.DataMember()> _
	Public Overridable Property commission_customerno As Nullable(Of Integer)
		Get
			Return _commission_customerno
		End Get
		Set(ByVal value As Nullable(Of Integer))
			If value = 0 Then value = Nothing
			Dim changed as Boolean = False
			value = PropertyModify("commission_customerno", value)
			If Not value.HasValue then
				If _commission_customerno.HasValue Then changed = True
			ElseIf Not value.Equals(_commission_customerno) Then
				changed = True
			End If
			If changed Then
				If _ddx IsNot Nothing AndAlso value.HasValue AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Customer.Dbmaster)(value) Then Throw New DatabaseNotFoundException(String.Format("DBMASTER #{0} Does Not Exist In Database [Inv_Recur_Invoice]", value))
				_Commission_Customer = Nothing
				_commission_customerno = value
				PropertyHasChanged("commission_customerno")
			End If
		End Set
	End Property
	Private _commission_customerno As Nullable(Of Integer)
	
	<ComponentModel.Browsable(True)> _
	<Runtime.Serialization.IgnoreDataMember()> _
	<JsonIgnore()> _
	Public Overridable ReadOnly Property Commission_Customer As Global.melredor.Customer.Dbmaster
		Get
			If Not _commission_customerno.HasValue Then Return Nothing
			
			If _Commission_Customer Is Nothing Then
				If __AutoLoad Then
					loadCommission_Customer()
				Else
					Throw New Exception("Attempted to access Commission_Customer before calling loadCommission_Customer [DBMASTER]")
				End If
			End If
			Return _Commission_Customer
		End Get
	End Property
	Private _Commission_Customer As Global.melredor.Customer.Dbmaster = Nothing

	Public ReadOnly Property commission_customerno_NiceID As String
		Get
			If Not commission_customerno.HasValue then Return Nothing
			Dim t As Nullable(Of Integer) = commission_customerno
			Return t.ToString
		End Get
	End Property

	Public Function isloadedCommission_Customer() As Boolean
		If _Commission_Customer Is Nothing Then Return False
		return True
	End Function

	Public Sub unloadCommission_Customer()
		_Commission_Customer = Nothing
	End Sub
	
	''' <summary>
	''' Loads the commission customer. It never reuses the Cust cache even when both keys are equal.
	''' </summary>
	Public Sub loadCommission_Customer(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim ddx as MelreDorContext = _ddx
		If ddx is Nothing Then 
			If __AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadCommission_Customer")
		End If
		
		If Not _commission_customerno.HasValue Then
			_Commission_Customer = Nothing
			Return
		End If
		
		If _Commission_Customer IsNot Nothing Then
			If Not reload Then If (_Commission_Customer Is Nothing OrElse CType(_Commission_Customer,Global.melredor.DD.Customer.Dbmaster).__primarykey = _commission_customerno) Then Return
		End If
		If cached Then
			_Commission_Customer = ddx.LoadCached(Of Global.melredor.Customer.Dbmaster)(_commission_customerno)
		Else
			_Commission_Customer = ddx.Load(Of Global.melredor.Customer.Dbmaster)(_commission_customerno)	
		End If
	End Sub
	
	''' <summary>
	''' Sets the commission customer object and key together, and notifies under
	''' "commission_customerno".
	''' </summary>
	Public Sub setCommission_Customer(ob As Global.melredor.Customer.Dbmaster)
		Dim changed as Boolean
		If isloadedCommission_Customer() Then
			If Commission_Customer IsNot ob Then changed = True Else changed = False
		Else
			changed = True
		End If
		_Commission_Customer = ob
		If ob Is Nothing Then
			_commission_customerno = Nothing
		Else
			If _commission_customerno.HasValue AndAlso _commission_customerno = CType(ob,Global.melredor.DD.Customer.Dbmaster).__primarykey Then
				changed = False
			Else
				_commission_customerno = Convert.ToInt32(CType(ob,Global.melredor.DD.Customer.Dbmaster).__primarykey)
				changed = True
			End If
		End If
		If changed Then
			PropertyHasChanged("commission_customerno")
		End If
	End Sub
	
	''' <summary>
	''' Commission amount, bounded to (12, 2) outside loading.
	''' </summary>
	<Runtime.Serialization.DataMember()> _
	Public Overridable Property commission_amount As Decimal
		Get
			Return _commission_amount
		End Get
		Set(ByVal value As Decimal)
			Dim changed as Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then If _ddx is Nothing orelse Not _ddx._loading then value = Main.MaxValuePrecisionScale(12, 2)
			If value < Main.MinValuePrecisionScale(12, 2) Then If _ddx is Nothing orelse Not _ddx._loading then value = Main.MinValuePrecisionScale(12, 2)
			value = PropertyModify("commission_amount", value)
			If _commission_amount <> value Then changed = True
			If changed Then
				_commission_amount = value
				PropertyHasChanged("commission_amount")
			End If
		End Set
	End Property
	Private _commission_amount As Decimal
	
	''' <summary>
	''' Key into Glaccount, with zero-to-null and the conditional existence lookup.
	''' </summary>
	<Runtime.Serialization.DataMember()> _
	Public Overridable Property commission_glaccountno As Nullable(Of Integer)
		Get
			Return _commission_glaccountno
		End Get
		Set(ByVal value As Nullable(Of Integer))
			If value = 0 Then value = Nothing
			Dim changed as Boolean = False
			value = PropertyModify("commission_glaccountno", value)
			If Not value.HasValue then
				If _commission_glaccountno.HasValue Then changed = True
			ElseIf Not value.Equals(_commission_glaccountno) Then
				changed = True
			End If
			If changed Then
				If _ddx IsNot Nothing AndAlso value.HasValue AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.GL.Glaccount)(value) Then Throw New DatabaseNotFoundException(String.Format("GLACCOUNT #{0} Does Not Exist In Database [Inv_Recur_Invoice]", value))
				_Commission_Glaccount = Nothing
				_commission_glaccountno = value
				PropertyHasChanged("commission_glaccountno")
			End If
		End Set
	End Property
	Private _commission_glaccountno As Nullable(Of Integer)
	
	<ComponentModel.Browsable(True)> _
	<Runtime.Serialization.IgnoreDataMember()> _
	<JsonIgnore()> _
	Public Overridable ReadOnly Property Commission_Glaccount As Global.melredor.GL.Glaccount
		Get
			If Not _commission_glaccountno.HasValue Then Return Nothing
			
			If _Commission_Glaccount Is Nothing Then
				If __AutoLoad Then
					loadCommission_Glaccount()
				Else
					Throw New Exception("Attempted to access Commission_Glaccount before calling loadCommission_Glaccount [GLACCOUNT]")
				End If
			End If
			Return _Commission_Glaccount
		End Get
	End Property
	Private _Commission_Glaccount As Global.melredor.GL.Glaccount = Nothing

	Public ReadOnly Property commission_glaccountno_NiceID As String
		Get
			If Not commission_glaccountno.HasValue then Return Nothing
			Dim t As Nullable(Of Integer) = commission_glaccountno
			Return t.ToString
		End Get
	End Property

	Public Function isloadedCommission_Glaccount() As Boolean
		If _Commission_Glaccount Is Nothing Then Return False
		return True
	End Function

	Public Sub unloadCommission_Glaccount()
		_Commission_Glaccount = Nothing
	End Sub
	
	''' <summary>
	''' Loads the GL account through the context, using the same cache-reuse and reload rules as the
	''' other loaders.
	''' </summary>
	Public Sub loadCommission_Glaccount(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim ddx as MelreDorContext = _ddx
		If ddx is Nothing Then 
			If __AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadCommission_Glaccount")
		End If
		
		If Not _commission_glaccountno.HasValue Then
			_Commission_Glaccount = Nothing
			Return
		End If
		
		If _Commission_Glaccount IsNot Nothing Then
			If Not reload Then If (_Commission_Glaccount Is Nothing OrElse CType(_Commission_Glaccount,Global.melredor.DD.GL.Glaccount).__primarykey = _commission_glaccountno) Then Return
		End If
		If cached Then
			_Commission_Glaccount = ddx.LoadCached(Of Global.melredor.GL.Glaccount)(_commission_glaccountno)
		Else
			_Commission_Glaccount = ddx.Load(Of Global.melredor.GL.Glaccount)(_commission_glaccountno)	
		End If
	End Sub
	
	''' <summary>
	''' Sets the GL account object and key together. Matching keys raise no notification.
	''' </summary>
	Public Sub setCommission_Glaccount(ob As Global.melredor.GL.Glaccount)
		Dim changed as Boolean
		If isloadedCommission_Glaccount() Then
			If Commission_Glaccount IsNot ob Then changed = True Else changed = False
		Else
			changed = True
		End If
		_Commission_Glaccount = ob
		If ob Is Nothing Then
			_commission_glaccountno = Nothing
		Else
			If _commission_glaccountno.HasValue AndAlso _commission_glaccountno = CType(ob,Global.melredor.DD.GL.Glaccount).__primarykey Then
				changed = False
			Else
				_commission_glaccountno = Convert.ToInt32(CType(ob,Global.melredor.DD.GL.Glaccount).__primarykey)
				changed = True
			End If
		End If
		If changed Then
			PropertyHasChanged("commission_glaccountno")
		End If
	End Sub
	
	''' <summary>
	''' Name-to-type map handed to SanitizeDictionary. Each related-object name is listed with its
	''' key's nullable integer type beside the key column itself. Keys are case-sensitive, so
	''' "useredit" and "Useredit" are separate entries.
	''' </summary>
	Private Overloads Shared Function _Fields() As Generic.Dictionary(Of String, Type)
		Dim dict As New Generic.Dictionary(Of String, Type)(34)
		dict("recurinvoiceno") = GetType(Integer)
		dict("branchno") = GetType(Nullable(Of Integer))
		dict("Branch") = GetType(Nullable(Of Integer))
		dict("custno") = GetType(Nullable(Of Integer))
		dict("Cust") = GetType(Nullable(Of Integer))
		dict("discount_amount") = GetType(Decimal)
		dict("discount_percent") = GetType(Decimal)
		dict("invoiceamt") = GetType(Decimal)
		dict("memo") = GetType(String)
		dict("note") = GetType(String)
		dict("orderno") = GetType(String)
		dict("repno") = GetType(Nullable(Of Integer))
		dict("Rep") = GetType(Nullable(Of Integer))
		dict("taxtotal") = GetType(Decimal)
		dict("totalex") = GetType(Decimal)
		dict("totalinc") = GetType(Decimal)
		dict("useredit") = GetType(Nullable(Of Integer))
		dict("Useredit") = GetType(Nullable(Of Integer))
		dict("editdate") = GetType(Nullable(Of DateTime))
		dict("begin_date") = GetType(Nullable(Of DateTime))
		dict("end_date") = GetType(Nullable(Of DateTime))
		dict("last_processed") = GetType(Nullable(Of DateTime))
		dict("next_date") = GetType(Nullable(Of DateTime))
		dict("interval") = GetType(Integer)
		dict("is_auto_escalation") = GetType(Boolean)
		dict("escalation_date") = GetType(Nullable(Of DateTime))
		dict("escalation_interval") = GetType(Integer)
		dict("escalation_percentage") = GetType(Decimal)
		dict("renewal_date") = GetType(Nullable(Of DateTime))
		dict("is_contract_paid") = GetType(Boolean)
		dict("projectno") = GetType(Nullable(Of Integer))
		dict("Project") = GetType(Nullable(Of Integer))
		dict("taxsystemno") = GetType(Nullable(Of Integer))
		dict("Taxsystem") = GetType(Nullable(Of Integer))
		dict("intervaltype") = GetType(String)
		dict("last_invoice_date") = GetType(Nullable(Of DateTime))
		dict("last_invoiceno") = GetType(Nullable(Of Integer))
		dict("Last_Invoice") = GetType(Nullable(Of Integer))
		dict("commission_customerno") = GetType(Nullable(Of Integer))
		dict("Commission_Customer") = GetType(Nullable(Of Integer))
		dict("commission_amount") = GetType(Decimal)
		dict("commission_glaccountno") = GetType(Nullable(Of Integer))
		dict("Commission_Glaccount") = GetType(Nullable(Of Integer))
		Return dict
	End Function
	
	''' <summary>
	''' Runs an incoming dictionary through the shared SanitizeDictionary helper, using this class's
	''' field map.
	''' </summary>
	Public Shared Function _SanitizeDictionary(dict As Generic.Dictionary(Of String, Object)) As Generic.Dictionary(Of String, Object)
		Return SanitizeDictionary(_Fields(), dict)
	End Function
	
	''' <summary>
	''' Writes backing fields directly from a name-to-value map. This skips the setters' clamping,
	''' truncation, zero-to-null, PropertyModify, existence lookups and notifications, and leaves
	''' cached related objects untouched.
	''' </summary>
	Public Overrides Sub _FromDictionary(dict As Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = false)
		' With sanitize set, the dictionary is first replaced by the sanitized copy built from
		' _Fields.
		If sanitize Then dict = _SanitizeDictionary(dict)
		Dim o As Object = Nothing
		' A missing key leaves the field unchanged, so a partial dictionary updates only the
		' columns it names.
		If dict.TryGetValue("recurinvoiceno", o) Then
			' DBNull becomes the type's default: 0 for integers, 0.0D for decimals, False for
			' flags and Nothing for nullables and strings.
			If o Is DBNull.Value then
				_recurinvoiceno = 0
			Else
				' CType throws if the boxed value cannot be converted to Integer.
				_recurinvoiceno = CType(o,Integer)
			End If
		End If
		
		If dict.TryGetValue("branchno", o) Then
			If o Is DBNull.Value then
				_branchno = Nothing
			Else
				' Unlike the branchno setter, a stored 0 is kept as 0 here rather than turned into
				' Nothing.
				_branchno = CType(o,Nullable(Of Integer))
			End If
		End If
		
		If dict.TryGetValue("custno", o) Then
			If o Is DBNull.Value then
				_custno = Nothing
			Else
				_custno = CType(o,Nullable(Of Integer))
			End If
		End If
		
		If dict.TryGetValue("discount_amount", o) Then
			If o Is DBNull.Value then
				' DBNull maps to zero for decimal columns. No bounds are applied to non-null
				' values on this path.
				_discount_amount = 0.0D
			Else
				_discount_amount = CType(o,Decimal)
			End If
		End If
		
		If dict.TryGetValue("discount_percent", o) Then
			If o Is DBNull.Value then
				_discount_percent = 0.0D
			Else
				_discount_percent = CType(o,Decimal)
			End If
		End If
		
		If dict.TryGetValue("invoiceamt", o) Then
			If o Is DBNull.Value then
				_invoiceamt = 0.0D
			Else
				_invoiceamt = CType(o,Decimal)
			End If
		End If
		
		If dict.TryGetValue("memo", o) Then
			If o Is DBNull.Value then
				_memo = Nothing
			Else
				' Strings are stored as given, with no length cap.
				_memo = CType(o,String)
			End If
		End If
		
		If dict.TryGetValue("note", o) Then
			If o Is DBNull.Value then
				_note = Nothing
			Else
				_note = CType(o,String)
			End If
		End If
		
		If dict.TryGetValue("orderno", o) Then
			If o Is DBNull.Value then
				_orderno = Nothing
			Else
				_orderno = CType(o,String)
			End If
		End If
		
		If dict.TryGetValue("repno", o) Then
			If o Is DBNull.Value then
				_repno = Nothing
			Else
				_repno = CType(o,Nullable(Of Integer))
			End If
		End If
		
		If dict.TryGetValue("taxtotal", o) Then
			If o Is DBNull.Value then
				_taxtotal = 0.0D
			Else
				_taxtotal = CType(o,Decimal)
			End If
		End If
		
		If dict.TryGetValue("totalex", o) Then
			If o Is DBNull.Value then
				_totalex = 0.0D
			Else
				_totalex = CType(o,Decimal)
			End If
		End If
		
		If dict.TryGetValue("totalinc", o) Then
			If o Is DBNull.Value then
				_totalinc = 0.0D
			Else
				_totalinc = CType(o,Decimal)
			End If
		End If
		
		' The editing user is read under the "useredit" key, matching the name written by
		' _ToDictionary, and stored in _usereditno.
		If dict.TryGetValue("useredit", o) Then
			If o Is DBNull.Value then
				_usereditno = Nothing
			Else
				_usereditno = CType(o,Nullable(Of Integer))
			End If
		End If
		
		If dict.TryGetValue("editdate", o) Then
			If o Is DBNull.Value then
				_editdate = Nothing
			Else
				_editdate = CType(o,Nullable(Of DateTime))
			End If
		End If
		
		If dict.TryGetValue("begin_date", o) Then
			If o Is DBNull.Value then
				_begin_date = Nothing
			Else
				_begin_date = CType(o,Nullable(Of DateTime))
			End If
		End If
		
		If dict.TryGetValue("end_date", o) Then
			If o Is DBNull.Value then
				_end_date = Nothing
			Else
				_end_date = CType(o,Nullable(Of DateTime))
			End If
		End If
		
		If dict.TryGetValue("last_processed", o) Then
			If o Is DBNull.Value then
				_last_processed = Nothing
			Else
				_last_processed = CType(o,Nullable(Of DateTime))
			End If
		End If
		
		If dict.TryGetValue("next_date", o) Then
			If o Is DBNull.Value then
				_next_date = Nothing
			Else
				_next_date = CType(o,Nullable(Of DateTime))
			End If
		End If
		
		If dict.TryGetValue("interval", o) Then
			If o Is DBNull.Value then
				_interval = 0
			Else
				_interval = CType(o,Integer)
			End If
		End If
		
		If dict.TryGetValue("is_auto_escalation", o) Then
			If o Is DBNull.Value then
				_is_auto_escalation = False
			Else
				_is_auto_escalation = CType(o,Boolean)
			End If
		End If
		
		If dict.TryGetValue("escalation_date", o) Then
			If o Is DBNull.Value then
				_escalation_date = Nothing
			Else
				_escalation_date = CType(o,Nullable(Of DateTime))
			End If
		End If
		
		If dict.TryGetValue("escalation_interval", o) Then
			If o Is DBNull.Value then
				_escalation_interval = 0
			Else
				_escalation_interval = CType(o,Integer)
			End If
		End If
		
		If dict.TryGetValue("escalation_percentage", o) Then
			If o Is DBNull.Value then
				_escalation_percentage = 0.0D
			Else
				_escalation_percentage = CType(o,Decimal)
			End If
		End If
		
		If dict.TryGetValue("renewal_date", o) Then
			If o Is DBNull.Value then
				_renewal_date = Nothing
			Else
				_renewal_date = CType(o,Nullable(Of DateTime))
			End If
		End If
		
		If dict.TryGetValue("is_contract_paid", o) Then
			If o Is DBNull.Value then
				_is_contract_paid = False
			Else
				_is_contract_paid = CType(o,Boolean)
			End If
		End If
		
		If dict.TryGetValue("projectno", o) Then
			If o Is DBNull.Value then
				_projectno = Nothing
			Else
				_projectno = CType(o,Nullable(Of Integer))
			End If
		End If
		
		If dict.TryGetValue("taxsystemno", o) Then
			If o Is DBNull.Value then
				_taxsystemno = Nothing
			Else
				_taxsystemno = CType(o,Nullable(Of Integer))
			End If
		End If
		
		If dict.TryGetValue("intervaltype", o) Then
			If o Is DBNull.Value then
				_intervaltype = Nothing
			Else
				_intervaltype = CType(o,String)
			End If
		End If
		
		If dict.TryGetValue("last_invoice_date", o) Then
			If o Is DBNull.Value then
				_last_invoice_date = Nothing
			Else
				_last_invoice_date = CType(o,Nullable(Of DateTime))
			End If
		End If
		
		If dict.TryGetValue("last_invoiceno", o) Then
			If o Is DBNull.Value then
				_last_invoiceno = Nothing
			Else
				_last_invoiceno = CType(o,Nullable(Of Integer))
			End If
		End If
		
		If dict.TryGetValue("commission_customerno", o) Then
			If o Is DBNull.Value then
				_commission_customerno = Nothing
			Else
				_commission_customerno = CType(o,Nullable(Of Integer))
			End If
		End If
		
		If dict.TryGetValue("commission_amount", o) Then
			If o Is DBNull.Value then
				_commission_amount = 0.0D
			Else
				_commission_amount = CType(o,Decimal)
			End If
		End If
		
		If dict.TryGetValue("commission_glaccountno", o) Then
			If o Is DBNull.Value then
				_commission_glaccountno = Nothing
			Else
				_commission_glaccountno = CType(o,Nullable(Of Integer))
			End If
		End If
		
	End Sub
	
	''' <summary>
	''' Builds a dictionary from every persisted backing field. Related objects are not included. A
	''' null Nullable boxes to Nothing rather than DBNull. Feeding this output back into
	''' _FromDictionary restores the same fields, since the key names match.
	''' </summary>
	Public Overrides Function _ToDictionary() As Generic.Dictionary(Of String, Object)
		Dim dict As New Generic.Dictionary(Of String, Object)(34)
		dict("recurinvoiceno") = _recurinvoiceno
		dict("branchno") = _branchno
		dict("custno") = _custno
		dict("discount_amount") = _discount_amount
		dict("discount_percent") = _discount_percent
		dict("invoiceamt") = _invoiceamt
		dict("memo") = _memo
		dict("note") = _note
		dict("orderno") = _orderno
		dict("repno") = _repno
		dict("taxtotal") = _taxtotal
		dict("totalex") = _totalex
		dict("totalinc") = _totalinc
		' The "useredit" key name mirrors _FromDictionary and _FromSQLReader.
		dict("useredit") = _usereditno
		dict("editdate") = _editdate
		dict("begin_date") = _begin_date
		dict("end_date") = _end_date
		dict("last_processed") = _last_processed
		dict("next_date") = _next_date
		dict("interval") = _interval
		dict("is_auto_escalation") = _is_auto_escalation
		dict("escalation_date") = _escalation_date
		dict("escalation_interval") = _escalation_interval
		dict("escalation_percentage") = _escalation_percentage
		dict("renewal_date") = _renewal_date
		dict("is_contract_paid") = _is_contract_paid
		dict("projectno") = _projectno
		dict("taxsystemno") = _taxsystemno
		dict("intervaltype") = _intervaltype
		dict("last_invoice_date") = _last_invoice_date
		dict("last_invoiceno") = _last_invoiceno
		dict("commission_customerno") = _commission_customerno
		dict("commission_amount") = _commission_amount
		dict("commission_glaccountno") = _commission_glaccountno
		Return dict
	End Function
	
	''' <summary>
	''' Fills fields from the current reader row. colidx maps column names to ordinals, and a column
	''' absent from colidx leaves its field unchanged. Setters, PropertyModify and notifications are
	''' skipped.
	''' </summary>
	Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Generic.Dictionary(Of String, Integer))
		Dim i As Integer = 0
		
		If colidx.TryGetValue("recurinvoiceno", i) Then
			If reader.IsDBNull(i) Then
				_recurinvoiceno = 0
			Else
				' The typed reader getters expect matching column types. A column of another type
				' makes the getter throw rather than convert.
				_recurinvoiceno = reader.GetInt32(i)
			End If
		End If
		
		If colidx.TryGetValue("branchno", i) Then
			If reader.IsDBNull(i) Then
				_branchno = Nothing
			Else
				_branchno = reader.GetInt32(i)
			End If
		End If
		
		If colidx.TryGetValue("custno", i) Then
			If reader.IsDBNull(i) Then
				_custno = Nothing
			Else
				_custno = reader.GetInt32(i)
			End If
		End If
		
		If colidx.TryGetValue("discount_amount", i) Then
			If reader.IsDBNull(i) Then
				_discount_amount = 0.0D
			Else
				' Only the upper (12, 2) bound is applied on this path, with Math.Min. Values
				' below the setter's lower bound are stored as read.
				_discount_amount = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2))
			End If
		End If
		
		If colidx.TryGetValue("discount_percent", i) Then
			If reader.IsDBNull(i) Then
				_discount_percent = 0.0D
			Else
				_discount_percent = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2))
			End If
		End If
		
		If colidx.TryGetValue("invoiceamt", i) Then
			If reader.IsDBNull(i) Then
				_invoiceamt = 0.0D
			Else
				_invoiceamt = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2))
			End If
		End If
		
		If colidx.TryGetValue("memo", i) Then
			If reader.IsDBNull(i) Then
				_memo = Nothing
			Else
				' Strings from the reader are not cut to the setter's 255-character cap.
				_memo = reader.GetString(i)
			End If
		End If
		
		If colidx.TryGetValue("note", i) Then
			If reader.IsDBNull(i) Then
				_note = Nothing
			Else
				_note = reader.GetString(i)
			End If
		End If
		
		If colidx.TryGetValue("orderno", i) Then
			If reader.IsDBNull(i) Then
				_orderno = Nothing
			Else
				_orderno = reader.GetString(i)
			End If
		End If
		
		If colidx.TryGetValue("repno", i) Then
			If reader.IsDBNull(i) Then
				_repno = Nothing
			Else
				_repno = reader.GetInt32(i)
			End If
		End If
		
		If colidx.TryGetValue("taxtotal", i) Then
			If reader.IsDBNull(i) Then
				_taxtotal = 0.0D
			Else
				_taxtotal = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2))
			End If
		End If
		
		If colidx.TryGetValue("totalex", i) Then
			If reader.IsDBNull(i) Then
				_totalex = 0.0D
			Else
				_totalex = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2))
			End If
		End If
		
		If colidx.TryGetValue("totalinc", i) Then
			If reader.IsDBNull(i) Then
				_totalinc = 0.0D
			Else
				_totalinc = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2))
			End If
		End If
		
		' The editing user column is read under the name "useredit".
		If colidx.TryGetValue("useredit", i) Then
			If reader.IsDBNull(i) Then
				_usereditno = Nothing
			Else
				_usereditno = reader.GetInt32(i)
			End If
		End If
		
		If colidx.TryGetValue("editdate", i) Then
			If reader.IsDBNull(i) Then
				_editdate = Nothing
			Else
				_editdate = reader.GetDateTime(i)
			End If
		End If
		
		If colidx.TryGetValue("begin_date", i) Then
			If reader.IsDBNull(i) Then
				_begin_date = Nothing
			Else
				_begin_date = reader.GetDateTime(i)
			End If
		End If
		
		If colidx.TryGetValue("end_date", i) Then
			If reader.IsDBNull(i) Then
				_end_date = Nothing
			Else
				_end_date = reader.GetDateTime(i)
			End If
		End If
		
		If colidx.TryGetValue("last_processed", i) Then
			If reader.IsDBNull(i) Then
				_last_processed = Nothing
			Else
				_last_processed = reader.GetDateTime(i)
			End If
		End If
		
		If colidx.TryGetValue("next_date", i) Then
			If reader.IsDBNull(i) Then
				_next_date = Nothing
			Else
				_next_date = reader.GetDateTime(i)
			End If
		End If
		
		If colidx.TryGetValue("interval", i) Then
			If reader.IsDBNull(i) Then
				_interval = 0
			Else
				_interval = reader.GetInt32(i)
			End If
		End If
		
		If colidx.TryGetValue("is_auto_escalation", i) Then
			If reader.IsDBNull(i) Then
				_is_auto_escalation = False
			Else
				' GetBoolean reads the flag directly, and DBNull falls back to False.
				_is_auto_escalation = reader.GetBoolean(i)
			End If
		End If
		
		If colidx.TryGetValue("escalation_date", i) Then
			If reader.IsDBNull(i) Then
				_escalation_date = Nothing
			Else
				_escalation_date = reader.GetDateTime(i)
			End If
		End If
		
		If colidx.TryGetValue("escalation_interval", i) Then
			If reader.IsDBNull(i) Then
				_escalation_interval = 0
			Else
				_escalation_interval = reader.GetInt32(i)
			End If
		End If
		
		If colidx.TryGetValue("escalation_percentage", i) Then
			If reader.IsDBNull(i) Then
				_escalation_percentage = 0.0D
			Else
				' Upper-bounded like the other decimal columns on this path.
				_escalation_percentage = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2))
			End If
		End If
		
		If colidx.TryGetValue("renewal_date", i) Then
			If reader.IsDBNull(i) Then
				_renewal_date = Nothing
			Else
				_renewal_date = reader.GetDateTime(i)
			End If
		End If
		
		If colidx.TryGetValue("is_contract_paid", i) Then
			If reader.IsDBNull(i) Then
				_is_contract_paid = False
			Else
				_is_contract_paid = reader.GetBoolean(i)
			End If
		End If
		
		If colidx.TryGetValue("projectno", i) Then
			If reader.IsDBNull(i) Then
				_projectno = Nothing
			Else
				_projectno = reader.GetInt32(i)
			End If
		End If
		
		If colidx.TryGetValue("taxsystemno", i) Then
			If reader.IsDBNull(i) Then
				_taxsystemno = Nothing
			Else
				_taxsystemno = reader.GetInt32(i)
			End If
		End If
		
		If colidx.TryGetValue("intervaltype", i) Then
			If reader.IsDBNull(i) Then
				_intervaltype = Nothing
			Else
				_intervaltype = reader.GetString(i)
			End If
		End If
		
		If colidx.TryGetValue("last_invoice_date", i) Then
			If reader.IsDBNull(i) Then
				_last_invoice_date = Nothing
			Else
				_last_invoice_date = reader.GetDateTime(i)
			End If
		End If
		
		If colidx.TryGetValue("last_invoiceno", i) Then
			If reader.IsDBNull(i) Then
				_last_invoiceno = Nothing
			Else
				_last_invoiceno = reader.GetInt32(i)
			End If
		End If
		
		If colidx.TryGetValue("commission_customerno", i) Then
			If reader.IsDBNull(i) Then
				_commission_customerno = Nothing
			Else
				_commission_customerno = reader.GetInt32(i)
			End If
		End If
		
		If colidx.TryGetValue("commission_amount", i) Then
			If reader.IsDBNull(i) Then
				_commission_amount = 0.0D
			Else
				_commission_amount = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2))
			End If
		End If
		
		If colidx.TryGetValue("commission_glaccountno", i) Then
			If reader.IsDBNull(i) Then
				_commission_glaccountno = Nothing
			Else
				' The last column handled. A key of 0 read here stays 0 and is not mapped to
				' Nothing, unlike in the property setter.
				_commission_glaccountno = reader.GetInt32(i)
			End If
		End If
		
	End Sub
	
End Class
End Namespace
