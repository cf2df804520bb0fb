' Holds one row of the STOCK_TAKE_DETAIL table as a change-tracked entity keyed by takedetailno.
' The row carries counted and on-hand quantities, prices and descriptive text, plus four nullable
' foreign keys. Setters clamp decimal input, cut strings to 255 characters and let PropertyModify
' replace the value. They call PropertyHasChanged when the stored value differs or a string was
' shortened. Each foreign key pairs with a lazily loaded related object fetched through the
' MelreDorContext in _ddx; that object is dropped whenever the key changes, and a set method keeps
' key and object in step. Rows enter through _FromSQLReader or _FromDictionary, which write
' backing fields directly and bypass the setters' checks and notifications; _ToDictionary reads
' the same fields back out.
Option Strict Off
Option Explicit On

Imports System
Imports System.Linq
Imports Newtonsoft.Json

Imports System.Runtime.Serialization
Imports melredor.Stock

Namespace DD.Stock

''' <summary>
''' Entity for one stock take detail row. Persistence behaviour such as change tracking, the _ddx
''' context, __AutoLoad and __checkForeignExists comes from DDbase; this class supplies the table
''' name, the key, typed properties and the dictionary and reader mappings.
''' </summary>
<Serializable(), DataContract()> Public Class Stock_Take_Detail
	
	Inherits DDbase
	
	''' <summary>
	''' Table name the base class uses for this entity; it is excluded from serialization so it
	''' never appears in the data contract payload.
	''' </summary>
	<IgnoreDataMember()> _
	Public Overrides ReadOnly Property __table As String
		Get
			Return "STOCK_TAKE_DETAIL"
		End Get
	End Property
	
	''' <summary>
	''' Generic key accessor used wherever the base class or a context works with untyped keys. The
	''' setter goes through the takedetailno property, so it gets the same PropertyModify call and
	''' change notification as a direct assignment.
	''' </summary>
	<IgnoreDataMember()> _
	Public Overrides Property __primarykey As Object
		Get
			Return takedetailno
		End Get
		Set
			takedetailno = value
		End Set
	End Property
	
	''' <summary>
	''' Column name paired with __primarykey; it must match the name used in the dictionaries and
	''' reader column map below, or key lookups by name would miss.
	''' </summary>
	<IgnoreDataMember()> _
	Public Overrides ReadOnly Property __pkcolname As String
		Get
			Return "takedetailno"
		End Get
	End Property
	
	''' <summary>
	''' Text form of the key, for example 42 gives "42"; an unsaved row with the default key gives
	''' "0".
	''' </summary>
	Public ReadOnly Property takedetailno_NiceID As String
		Get
			Return takedetailno.ToString()
		End Get
	End Property
	
	''' <summary>
	''' Primary key column. Unlike the foreign keys it is a plain Integer, so zero is kept as zero
	''' rather than turned into Nothing, and there is no existence check.
	''' </summary>
	<DataMember()> _
	Public Overridable Property takedetailno As Integer
		Get
			Return _takedetailno
		End Get
		Set(value As Integer)
			Dim modify As Boolean = false
			' Whatever PropertyModify returns replaces the caller's value, so the comparison and
			' the stored value both use the adjusted value, not the original argument.
			value = PropertyModify("takedetailno", value)
			If _takedetailno <> value Then 
				modify = True
			End If
			If modify Then
				_takedetailno = value
				PropertyHasChanged("takedetailno")
			End If
		End Set
	End Property
	Private _takedetailno As Integer
	
	''' <summary>
	''' Counted quantity, bounded by the (12,4) precision/scale limits. Decimal comparison ignores
	''' trailing zeros, so setting 1.50 over a stored 1.5 raises no change.
	''' </summary>
	<DataMember()> _
	Public Overridable Property counted As Decimal
		Get
			Return _counted
		End Get
		Set(value As Decimal)
			Dim modify As Boolean = false
			' Both bounds are skipped while the context reports _loading, so values arriving
			' during a load keep their magnitude. Otherwise an out-of-range value is replaced by
			' the nearer bound before PropertyModify sees it.
			If value > Main.MaxValuePrecisionScale(12,4) AndAlso Not(_ddx IsNot Nothing AndAlso _ddx._loading) Then value = Main.MaxValuePrecisionScale(12,4)
			If value < Main.MinValuePrecisionScale(12,4) AndAlso Not(_ddx IsNot Nothing AndAlso _ddx._loading) Then value = Main.MinValuePrecisionScale(12,4)
			value = PropertyModify("counted", value)
			If _counted <> value Then 
				modify = True
			End If
			If modify Then
				_counted = value
				PropertyHasChanged("counted")
			End If
		End Set
	End Property
	Private _counted As Decimal
	
	''' <summary>
	''' On-hand quantity with the same (12,4) clamping and change rules as counted.
	''' </summary>
	<DataMember()> _
	Public Overridable Property onhand As Decimal
		Get
			Return _onhand
		End Get
		Set(value As Decimal)
			Dim modify As Boolean = false
			If value > Main.MaxValuePrecisionScale(12,4) AndAlso Not(_ddx IsNot Nothing AndAlso _ddx._loading) Then value = Main.MaxValuePrecisionScale(12,4)
			If value < Main.MinValuePrecisionScale(12,4) AndAlso Not(_ddx IsNot Nothing AndAlso _ddx._loading) Then value = Main.MinValuePrecisionScale(12,4)
			value = PropertyModify("onhand", value)
			If _onhand <> value Then 
				modify = True
			End If
			If modify Then
				_onhand = value
				PropertyHasChanged("onhand")
			End If
		End Set
	End Property
	Private _onhand As Decimal
	
	''' <summary>
	''' Nullable key to a Stmaster row. Setting it drops any cached Stock object so the navigation
	''' property cannot return a row for the old key.
	''' </summary>
	<DataMember()> _
	Public Overridable Property stockno As Integer?
		Get
			Return _stockno
		End Get
		Set(value As Integer?)
			' Zero is treated as "no stock", so assigning 0 stores Nothing and reads back as
			' Nothing, never 0.
			If value Is Nothing OrElse value = 0 Then value = Nothing
			Dim modify As Boolean = false
			value = PropertyModify("stockno", value)
			' Change is detected in two branches because the new value may be Nothing: Nothing
			' over a set key is a change, and a set value is compared with Equals, so 5 over 5
			' raises nothing while 5 over Nothing does.
			If value Is Nothing Then 
				If _stockno IsNot Nothing Then modify = True
			Else
				If Not value.Equals(_stockno) Then modify = True
			End If
			If modify Then 
				' The existence query runs only with a context, a non-null key, no load in
				' progress and __checkForeignExists on. It happens before any field is touched, so
				' a DatabaseNotFoundException leaves the old key and cached object intact.
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not(_ddx._loading) And __checkForeignExists) Then
					If Not _ddx.Exists(Of Global.melredor.Stock.Stmaster)(value) Then Throw New DatabaseNotFoundException($"STMASTER #{value} Does Not Exist In Database [Stock_Take_Detail]")
				End If
				_Stock = Nothing ' clear child
			
				_stockno = value
				PropertyHasChanged("stockno")
			End If
		End Set
	End Property
	Private _stockno As Integer?
	Private _Stock As Global.melredor.Stock.Stmaster = Nothing
	''' <summary>
	''' Lazy navigation to the Stmaster row. It returns Nothing when there is no key. When the
	''' object is not cached it either loads it or, with __AutoLoad off, throws. The object is kept
	''' out of JSON and data contract output so serializing a detail does not pull in the related
	''' row.
	''' </summary>
	<IgnoreDataMember(),ComponentModel.Browsable(true),JsonIgnore()> _
	Public Overridable ReadOnly Property [Stock] As Global.melredor.Stock.Stmaster
		Get
			If _stockno Is Nothing Then Return Nothing
			If _Stock Is Nothing Then
				' With __AutoLoad on but no context, loadStock returns quietly without loading, so
				' this getter can still return Nothing for a non-null key.
				If __AutoLoad Then
					loadStock()
				Else
					Throw New Exception("Attempted to access Stock before calling loadStock [STMASTER]")
				End If
			End If
			Return _Stock
		End Get
	End Property
	''' <summary>
	''' Key as text, or Nothing when there is no stock key, for example 12 gives "12".
	''' </summary>
	Public ReadOnly Property stockno_NiceID As String
		Get 
			If Not stockno.HasValue Then Return Nothing
			Return stockno.ToString()
		End Get
	End Property
	''' <summary>
	''' Reports only whether an object is cached. It does not check that the cached object's key
	''' still matches stockno, because setStock and the key setter keep the two in step.
	''' </summary>
	Public Function isloadedStock() As Boolean
		If _Stock Is Nothing Then Return False
		Return True
	End Function
	''' <summary>
	''' Drops the cached object without touching stockno, so the next Stock access loads again or
	''' throws, depending on __AutoLoad.
	''' </summary>
	Public Sub unloadStock()
		_Stock = Nothing
	End Sub
	''' <summary>
	''' Fills _Stock from the context. reload forces a fresh fetch even when an object is cached.
	''' cached chooses ctx.LoadCached instead of ctx.Load.
	''' </summary>
	Public Sub loadStock(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim ctx As MelreDorContext = _ddx
		' A missing context is an error only when __AutoLoad is off. With it on the call just
		' returns, which lets the lazy getter degrade to Nothing.
		If ctx Is Nothing Then
			If Not __AutoLoad Then 
				Throw New Exception("_ddx DataContext not set - loadStock")
			End If
			Exit Sub
		End If
		' No key means no related row, so any stale object is dropped rather than loaded.
		If _stockno Is Nothing Then
			_Stock = Nothing
			Exit Sub
		End If
		' Without reload, the cached object is kept only if its __primarykey equals stockno. For
		' example, a cached row with key 7 after stockno became 9 falls through and row 9 is
		' loaded. This catches objects left behind by _FromDictionary or _FromSQLReader, which
		' change the key without clearing the cache.
		If _Stock IsNot Nothing AndAlso Not(reload) Then If _Stock IsNot Nothing AndAlso Not(CType(_Stock,Stmaster).__primarykey <> _stockno) Then Exit Sub 
		If cached Then
			_Stock = ctx.LoadCached(Of Global.melredor.Stock.Stmaster)(_stockno)
		Else
			_Stock = ctx.Load(Of Global.melredor.Stock.Stmaster)(_stockno)
		End If
	End Sub
	''' <summary>
	''' Sets the related Stmaster object and its key together. It bypasses PropertyModify and the
	''' existence check in the stockno setter and raises a "stockno" change only when the key
	''' actually changes.
	''' </summary>
	Public Sub setStock(ob As Global.melredor.Stock.Stmaster)
		Dim modify As Boolean
		' Stock is read here only when an object is already cached, so this cannot trigger a load;
		' the reference test is what decides the outcome when ob is Nothing.
		If isloadedStock Then
			If Stock IsNot ob Then modify = true
		Else
			modify = True
		End If
		' The object is stored before the key is derived, so even when no change is raised, a
		' different instance with the same key replaces the cached one.
		_Stock = ob
		If ob Is Nothing Then
			_stockno = Nothing
		Else
			' For a non-null object the key decides alone and overrides the earlier reference
			' test. For example, a cached row 3 replaced by another instance of row 3 raises no
			' change, while row 4 sets stockno to 4 and raises one.
			If _stockno IsNot Nothing AndAlso _stockno = CType(ob,Stmaster).__primarykey Then
				modify = False
			Else
				_stockno = Convert.ToInt32(CType(ob,Stmaster).__primarykey)
				modify = True
			End If
		End If
		If modify Then
			PropertyHasChanged("stockno")
		End If
	End Sub
	
	''' <summary>
	''' Nullable key to the Stock_Take row this detail belongs to; same zero-to-Nothing rule, change
	''' test and existence check as stockno.
	''' </summary>
	<DataMember()> _
	Public Overridable Property takeno As Integer?
		Get
			Return _takeno
		End Get
		Set(value As Integer?)
			' Zero is stored as Nothing, so a detail with takeno 0 is indistinguishable from one
			' with no take.
			If value Is Nothing OrElse value = 0 Then value = Nothing
			Dim modify As Boolean = false
			value = PropertyModify("takeno", value)
			If value Is Nothing Then 
				If _takeno IsNot Nothing Then modify = True
			Else
				If Not value.Equals(_takeno) Then modify = True
			End If
			If modify Then 
				' Throws DatabaseNotFoundException before assignment when the Stock_Take key is
				' unknown, leaving _takeno and _Take unchanged.
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not(_ddx._loading) And __checkForeignExists) Then
					If Not _ddx.Exists(Of Global.melredor.Stock.Stock_Take)(value) Then Throw New DatabaseNotFoundException($"STOCK_TAKE #{value} Does Not Exist In Database [Stock_Take_Detail]")
				End If
				' Dropping the cached Stock_Take makes the next Take access load the row for the
				' new key.
				_Take = Nothing ' clear child
			
				_takeno = value
				PropertyHasChanged("takeno")
			End If
		End Set
	End Property
	Private _takeno As Integer?
	Private _Take As Global.melredor.Stock.Stock_Take = Nothing
	''' <summary>
	''' Lazy navigation to the owning Stock_Take, following the same load-or-throw rules as Stock.
	''' </summary>
	<IgnoreDataMember(),ComponentModel.Browsable(true),JsonIgnore()> _
	Public Overridable ReadOnly Property [Take] As Global.melredor.Stock.Stock_Take
		Get
			If _takeno Is Nothing Then Return Nothing
			If _Take Is Nothing Then
				If __AutoLoad Then
					loadTake()
				Else
					Throw New Exception("Attempted to access Take before calling loadTake [STOCK_TAKE]")
				End If
			End If
			Return _Take
		End Get
	End Property
	Public ReadOnly Property takeno_NiceID As String
		Get 
			If Not takeno.HasValue Then Return Nothing
			Return takeno.ToString()
		End Get
	End Property
	Public Function isloadedTake() As Boolean
		If _Take Is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadTake()
		_Take = Nothing
	End Sub
	''' <summary>
	''' Same flow as loadStock: context check, Nothing key clears, cache reuse only on matching key,
	''' then Load or LoadCached.
	''' </summary>
	Public Sub loadTake(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim ctx As MelreDorContext = _ddx
		If ctx Is Nothing Then
			If Not __AutoLoad Then 
				Throw New Exception("_ddx DataContext not set - loadTake")
			End If
			Exit Sub
		End If
		If _takeno Is Nothing Then
			_Take = Nothing
			Exit Sub
		End If
		' A cached Stock_Take whose __primarykey no longer equals takeno is refetched even without
		' reload.
		If _Take IsNot Nothing AndAlso Not(reload) Then If _Take IsNot Nothing AndAlso Not(CType(_Take,Stock_Take).__primarykey <> _takeno) Then Exit Sub 
		If cached Then
			_Take = ctx.LoadCached(Of Global.melredor.Stock.Stock_Take)(_takeno)
		Else
			_Take = ctx.Load(Of Global.melredor.Stock.Stock_Take)(_takeno)
		End If
	End Sub
	''' <summary>
	''' Sets the owning take object and takeno together; a "takeno" change is raised only when the
	''' key differs or the cleared state changes.
	''' </summary>
	Public Sub setTake(ob As Global.melredor.Stock.Stock_Take)
		Dim modify As Boolean
		If isloadedTake Then
			If Take IsNot ob Then modify = true
		Else
			modify = True
		End If
		_Take = ob
		If ob Is Nothing Then
			_takeno = Nothing
		Else
			' Same key equality wins over the earlier reference test, so swapping in another
			' instance of the same take raises nothing.
			If _takeno IsNot Nothing AndAlso _takeno = CType(ob,Stock_Take).__primarykey Then
				modify = False
			Else
				_takeno = Convert.ToInt32(CType(ob,Stock_Take).__primarykey)
				modify = True
			End If
		End If
		If modify Then
			PropertyHasChanged("takeno")
		End If
	End Sub
	
	''' <summary>
	''' Nullable key to a Stock_Unit_Price row, with the same zero handling, change detection and
	''' existence check as the other foreign keys.
	''' </summary>
	<DataMember()> _
	Public Overridable Property unitno As Integer?
		Get
			Return _unitno
		End Get
		Set(value As Integer?)
			If value Is Nothing OrElse value = 0 Then value = Nothing
			Dim modify As Boolean = false
			value = PropertyModify("unitno", value)
			If value Is Nothing Then 
				If _unitno IsNot Nothing Then modify = True
			Else
				If Not value.Equals(_unitno) Then modify = True
			End If
			If modify Then 
				' Existence is checked against Stock_Unit_Price, and only when the context is
				' present, not loading, and __checkForeignExists is on.
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not(_ddx._loading) And __checkForeignExists) Then
					If Not _ddx.Exists(Of Global.melredor.Stock.Stock_Unit_Price)(value) Then Throw New DatabaseNotFoundException($"STOCK_UNIT_PRICE #{value} Does Not Exist In Database [Stock_Take_Detail]")
				End If
				_Unit = Nothing ' clear child
			
				_unitno = value
				PropertyHasChanged("unitno")
			End If
		End Set
	End Property
	Private _unitno As Integer?
	Private _Unit As Global.melredor.Stock.Stock_Unit_Price = Nothing
	''' <summary>
	''' Lazy navigation to the Stock_Unit_Price row named by unitno, loading or throwing like Stock.
	''' </summary>
	<IgnoreDataMember(),ComponentModel.Browsable(true),JsonIgnore()> _
	Public Overridable ReadOnly Property Unit As Global.melredor.Stock.Stock_Unit_Price
		Get
			If _unitno Is Nothing Then Return Nothing
			If _Unit Is Nothing Then
				If __AutoLoad Then
					loadUnit()
				Else
					Throw New Exception("Attempted to access Unit before calling loadUnit [STOCK_UNIT_PRICE]")
				End If
			End If
			Return _Unit
		End Get
	End Property
	Public ReadOnly Property unitno_NiceID As String
		Get 
			If Not unitno.HasValue Then Return Nothing
			Return unitno.ToString()
		End Get
	End Property
	Public Function isloadedUnit() As Boolean
		If _Unit Is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadUnit()
		_Unit = Nothing
	End Sub
	''' <summary>
	''' Loads the unit price row for unitno, reusing the cached one only when its key still matches.
	''' </summary>
	Public Sub loadUnit(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim ctx As MelreDorContext = _ddx
		If ctx Is Nothing Then
			If Not __AutoLoad Then 
				Throw New Exception("_ddx DataContext not set - loadUnit")
			End If
			Exit Sub
		End If
		If _unitno Is Nothing Then
			_Unit = Nothing
			Exit Sub
		End If
		' As in loadStock, a key mismatch between the cached object and unitno forces a fetch even
		' when reload is False.
		If _Unit IsNot Nothing AndAlso Not(reload) Then If _Unit IsNot Nothing AndAlso Not(CType(_Unit,Stock_Unit_Price).__primarykey <> _unitno) Then Exit Sub 
		If cached Then
			_Unit = ctx.LoadCached(Of Global.melredor.Stock.Stock_Unit_Price)(_unitno)
		Else
			_Unit = ctx.Load(Of Global.melredor.Stock.Stock_Unit_Price)(_unitno)
		End If
	End Sub
	''' <summary>
	''' Sets the unit price object and unitno together, raising "unitno" only when the resulting key
	''' changes or the object is cleared.
	''' </summary>
	Public Sub setUnit(ob As Global.melredor.Stock.Stock_Unit_Price)
		Dim modify As Boolean
		If isloadedUnit Then
			If Unit IsNot ob Then modify = true
		Else
			modify = True
		End If
		_Unit = ob
		If ob Is Nothing Then
			_unitno = Nothing
		Else
			If _unitno IsNot Nothing AndAlso _unitno = CType(ob,Stock_Unit_Price).__primarykey Then
				modify = False
			Else
				_unitno = Convert.ToInt32(CType(ob,Stock_Unit_Price).__primarykey)
				modify = True
			End If
		End If
		If modify Then
			PropertyHasChanged("unitno")
		End If
	End Sub
	
	''' <summary>
	''' Nullable key to a Stock_Lot row; zero is stored as Nothing and a non-null key is checked for
	''' existence outside loading.
	''' </summary>
	<DataMember()> _
	Public Overridable Property lotno As Integer?
		Get
			Return _lotno
		End Get
		Set(value As Integer?)
			If value Is Nothing OrElse value = 0 Then value = Nothing
			Dim modify As Boolean = false
			value = PropertyModify("lotno", value)
			If value Is Nothing Then 
				If _lotno IsNot Nothing Then modify = True
			Else
				If Not value.Equals(_lotno) Then modify = True
			End If
			If modify Then 
				' Failing lot lookups throw before _lotno is written, so the entity keeps its
				' previous lot.
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not(_ddx._loading) And __checkForeignExists) Then
					If Not _ddx.Exists(Of Global.melredor.Stock.Stock_Lot)(value) Then Throw New DatabaseNotFoundException($"STOCK_LOT #{value} Does Not Exist In Database [Stock_Take_Detail]")
				End If
				_Lot = Nothing ' clear child
			
				_lotno = value
				PropertyHasChanged("lotno")
			End If
		End Set
	End Property
	Private _lotno As Integer?
	Private _Lot As Global.melredor.Stock.Stock_Lot = Nothing
	''' <summary>
	''' Lazy navigation to the Stock_Lot row, with the same rules as the other navigation
	''' properties.
	''' </summary>
	<IgnoreDataMember(),ComponentModel.Browsable(true),JsonIgnore()> _
	Public Overridable ReadOnly Property Lot As Global.melredor.Stock.Stock_Lot
		Get
			If _lotno Is Nothing Then Return Nothing
			If _Lot Is Nothing Then
				If __AutoLoad Then
					loadLot()
				Else
					Throw New Exception("Attempted to access Lot before calling loadLot [STOCK_LOT]")
				End If
			End If
			Return _Lot
		End Get
	End Property
	Public ReadOnly Property lotno_NiceID As String
		Get 
			If Not lotno.HasValue Then Return Nothing
			Return lotno.ToString()
		End Get
	End Property
	Public Function isloadedLot() As Boolean
		If _Lot Is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadLot()
		_Lot = Nothing
	End Sub
	''' <summary>
	''' Loads the lot for lotno through the context; with no key the cache is cleared and nothing is
	''' fetched.
	''' </summary>
	Public Sub loadLot(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim ctx As MelreDorContext = _ddx
		If ctx Is Nothing Then
			If Not __AutoLoad Then 
				Throw New Exception("_ddx DataContext not set - loadLot")
			End If
			Exit Sub
		End If
		If _lotno Is Nothing Then
			_Lot = Nothing
			Exit Sub
		End If
		' A cached lot whose key differs from lotno is reloaded, for example one left over after
		' _FromSQLReader changed lotno.
		If _Lot IsNot Nothing AndAlso Not(reload) Then If _Lot IsNot Nothing AndAlso Not(CType(_Lot,Stock_Lot).__primarykey <> _lotno) Then Exit Sub 
		If cached Then
			_Lot = ctx.LoadCached(Of Global.melredor.Stock.Stock_Lot)(_lotno)
		Else
			_Lot = ctx.Load(Of Global.melredor.Stock.Stock_Lot)(_lotno)
		End If
	End Sub
	''' <summary>
	''' Sets the lot object and lotno together; when ob is Nothing, lotno becomes Nothing too.
	''' </summary>
	Public Sub setLot(ob As Global.melredor.Stock.Stock_Lot)
		Dim modify As Boolean
		If isloadedLot Then
			If Lot IsNot ob Then modify = true
		Else
			modify = True
		End If
		_Lot = ob
		If ob Is Nothing Then
			_lotno = Nothing
		Else
			If _lotno IsNot Nothing AndAlso _lotno = CType(ob,Stock_Lot).__primarykey Then
				modify = False
			Else
				_lotno = Convert.ToInt32(CType(ob,Stock_Lot).__primarykey)
				modify = True
			End If
		End If
		If modify Then
			PropertyHasChanged("lotno")
		End If
	End Sub
	
	''' <summary>
	''' Stock code text, cut to 255 characters. This text is stored on the detail row itself and is
	''' not looked up through Stock.
	''' </summary>
	<DataMember()> _
	Public Overridable Property stockcode As String
		Get
			Return _stockcode
		End Get
		Set(value As String)
			Dim modify As Boolean = false
			' Truncation keeps the first 255 characters and forces a change notification. A
			' 300-character value is therefore stored and reported even if its first 255
			' characters equal the current value.
			If Not(value Is Nothing) AndAlso value.Length > 255 Then
				value = value.Substring(0,255)
				modify = True
			End If
			value = PropertyModify("stockcode", value)
			If value Is Nothing Then 
				If _stockcode IsNot Nothing Then modify = True
			Else
				' String Equals is case-sensitive and ordinal, so changing "abc" to "ABC" counts
				' as a change.
				If Not value.Equals(_stockcode) Then modify = True
			End If
			If modify Then
				_stockcode = value
				PropertyHasChanged("stockcode")
			End If
		End Set
	End Property
	Private _stockcode As String
	
	''' <summary>
	''' Description text with the same 255-character cut and change rules as stockcode.
	''' </summary>
	<DataMember()> _
	Public Overridable Property description As String
		Get
			Return _description
		End Get
		Set(value As String)
			Dim modify As Boolean = false
			If Not(value Is Nothing) AndAlso value.Length > 255 Then
				value = value.Substring(0,255)
				modify = True
			End If
			value = PropertyModify("description", value)
			If value Is Nothing Then 
				If _description IsNot Nothing Then modify = True
			Else
				If Not value.Equals(_description) Then modify = True
			End If
			If modify Then
				_description = value
				PropertyHasChanged("description")
			End If
		End Set
	End Property
	Private _description As String
	
	''' <summary>
	''' Barcode text with the same 255-character cut and change rules as stockcode.
	''' </summary>
	<DataMember()> _
	Public Overridable Property barcode As String
		Get
			Return _barcode
		End Get
		Set(value As String)
			Dim modify As Boolean = false
			If Not(value Is Nothing) AndAlso value.Length > 255 Then
				value = value.Substring(0,255)
				modify = True
			End If
			value = PropertyModify("barcode", value)
			If value Is Nothing Then 
				If _barcode IsNot Nothing Then modify = True
			Else
				If Not value.Equals(_barcode) Then modify = True
			End If
			If modify Then
				_barcode = value
				PropertyHasChanged("barcode")
			End If
		End Set
	End Property
	Private _barcode As String
	
	''' <summary>
	''' Decimal bounded by the (12,2) limits instead of (12,4); the same bounds apply to pr10inc,
	''' pr10incext, pr10markuponcost, pr10exc and pr10excext.
	''' </summary>
	<DataMember()> _
	Public Overridable Property costextend As Decimal
		Get
			Return _costextend
		End Get
		Set(value As Decimal)
			Dim modify As Boolean = false
			' As with the quantities, clamping is skipped while the context is loading.
			If value > Main.MaxValuePrecisionScale(12,2) AndAlso Not(_ddx IsNot Nothing AndAlso _ddx._loading) Then value = Main.MaxValuePrecisionScale(12,2)
			If value < Main.MinValuePrecisionScale(12,2) AndAlso Not(_ddx IsNot Nothing AndAlso _ddx._loading) Then value = Main.MinValuePrecisionScale(12,2)
			value = PropertyModify("costextend", value)
			If _costextend <> value Then 
				modify = True
			End If
			If modify Then
				_costextend = value
				PropertyHasChanged("costextend")
			End If
		End Set
	End Property
	Private _costextend As Decimal
	
	<DataMember()> _
	Public Overridable Property pr10inc As Decimal
		Get
			Return _pr10inc
		End Get
		Set(value As Decimal)
			Dim modify As Boolean = false
			If value > Main.MaxValuePrecisionScale(12,2) AndAlso Not(_ddx IsNot Nothing AndAlso _ddx._loading) Then value = Main.MaxValuePrecisionScale(12,2)
			If value < Main.MinValuePrecisionScale(12,2) AndAlso Not(_ddx IsNot Nothing AndAlso _ddx._loading) Then value = Main.MinValuePrecisionScale(12,2)
			value = PropertyModify("pr10inc", value)
			If _pr10inc <> value Then 
				modify = True
			End If
			If modify Then
				_pr10inc = value
				PropertyHasChanged("pr10inc")
			End If
		End Set
	End Property
	Private _pr10inc As Decimal
	
	<DataMember()> _
	Public Overridable Property pr10incext As Decimal
		Get
			Return _pr10incext
		End Get
		Set(value As Decimal)
			Dim modify As Boolean = false
			If value > Main.MaxValuePrecisionScale(12,2) AndAlso Not(_ddx IsNot Nothing AndAlso _ddx._loading) Then value = Main.MaxValuePrecisionScale(12,2)
			If value < Main.MinValuePrecisionScale(12,2) AndAlso Not(_ddx IsNot Nothing AndAlso _ddx._loading) Then value = Main.MinValuePrecisionScale(12,2)
			value = PropertyModify("pr10incext", value)
			If _pr10incext <> value Then 
				modify = True
			End If
			If modify Then
				_pr10incext = value
				PropertyHasChanged("pr10incext")
			End If
		End Set
	End Property
	Private _pr10incext As Decimal
	
	<DataMember()> _
	Public Overridable Property pr10markuponcost As Decimal
		Get
			Return _pr10markuponcost
		End Get
		Set(value As Decimal)
			Dim modify As Boolean = false
			If value > Main.MaxValuePrecisionScale(12,2) AndAlso Not(_ddx IsNot Nothing AndAlso _ddx._loading) Then value = Main.MaxValuePrecisionScale(12,2)
			If value < Main.MinValuePrecisionScale(12,2) AndAlso Not(_ddx IsNot Nothing AndAlso _ddx._loading) Then value = Main.MinValuePrecisionScale(12,2)
			value = PropertyModify("pr10markuponcost", value)
			If _pr10markuponcost <> value Then 
				modify = True
			End If
			If modify Then
				_pr10markuponcost = value
				PropertyHasChanged("pr10markuponcost")
			End If
		End Set
	End Property
	Private _pr10markuponcost As Decimal
	
	''' <summary>
	''' The only field clamped to the wider (18,4) limits, both here and in _FromSQLReader.
	''' </summary>
	<DataMember()> _
	Public Overridable Property costprice As Decimal
		Get
			Return _costprice
		End Get
		Set(value As Decimal)
			Dim modify As Boolean = false
			If value > Main.MaxValuePrecisionScale(18,4) AndAlso Not(_ddx IsNot Nothing AndAlso _ddx._loading) Then value = Main.MaxValuePrecisionScale(18,4)
			If value < Main.MinValuePrecisionScale(18,4) AndAlso Not(_ddx IsNot Nothing AndAlso _ddx._loading) Then value = Main.MinValuePrecisionScale(18,4)
			value = PropertyModify("costprice", value)
			If _costprice <> value Then 
				modify = True
			End If
			If modify Then
				_costprice = value
				PropertyHasChanged("costprice")
			End If
		End Set
	End Property
	Private _costprice As Decimal
	
	''' <summary>
	''' Bin text with the same 255-character cut and change rules as stockcode.
	''' </summary>
	<DataMember()> _
	Public Overridable Property bin As String
		Get
			Return _bin
		End Get
		Set(value As String)
			Dim modify As Boolean = false
			If Not(value Is Nothing) AndAlso value.Length > 255 Then
				value = value.Substring(0,255)
				modify = True
			End If
			value = PropertyModify("bin", value)
			If value Is Nothing Then 
				If _bin IsNot Nothing Then modify = True
			Else
				If Not value.Equals(_bin) Then modify = True
			End If
			If modify Then
				_bin = value
				PropertyHasChanged("bin")
			End If
		End Set
	End Property
	Private _bin As String
	
	<DataMember()> _
	Public Overridable Property stgroupdescr As String
		Get
			Return _stgroupdescr
		End Get
		Set(value As String)
			Dim modify As Boolean = false
			If Not(value Is Nothing) AndAlso value.Length > 255 Then
				value = value.Substring(0,255)
				modify = True
			End If
			value = PropertyModify("stgroupdescr", value)
			If value Is Nothing Then 
				If _stgroupdescr IsNot Nothing Then modify = True
			Else
				If Not value.Equals(_stgroupdescr) Then modify = True
			End If
			If modify Then
				_stgroupdescr = value
				PropertyHasChanged("stgroupdescr")
			End If
		End Set
	End Property
	Private _stgroupdescr As String
	
	''' <summary>
	''' Boolean flag; only PropertyModify and the equality test apply, since there is no range to
	''' clamp.
	''' </summary>
	<DataMember()> _
	Public Overridable Property isactive As Boolean
		Get
			Return _isactive
		End Get
		Set(value As Boolean)
			Dim modify As Boolean = false
			value = PropertyModify("isactive", value)
			If _isactive <> value Then 
				modify = True
			End If
			If modify Then
				_isactive = value
				PropertyHasChanged("isactive")
			End If
		End Set
	End Property
	Private _isactive As Boolean
	
	''' <summary>
	''' Decimal with (12,2) clamping, handled exactly like costextend.
	''' </summary>
	<DataMember()> _
	Public Overridable Property pr10exc As Decimal
		Get
			Return _pr10exc
		End Get
		Set(value As Decimal)
			Dim modify As Boolean = false
			If value > Main.MaxValuePrecisionScale(12,2) AndAlso Not(_ddx IsNot Nothing AndAlso _ddx._loading) Then value = Main.MaxValuePrecisionScale(12,2)
			If value < Main.MinValuePrecisionScale(12,2) AndAlso Not(_ddx IsNot Nothing AndAlso _ddx._loading) Then value = Main.MinValuePrecisionScale(12,2)
			value = PropertyModify("pr10exc", value)
			If _pr10exc <> value Then 
				modify = True
			End If
			If modify Then
				_pr10exc = value
				PropertyHasChanged("pr10exc")
			End If
		End Set
	End Property
	Private _pr10exc As Decimal
	
	<DataMember()> _
	Public Overridable Property pr10excext As Decimal
		Get
			Return _pr10excext
		End Get
		Set(value As Decimal)
			Dim modify As Boolean = false
			If value > Main.MaxValuePrecisionScale(12,2) AndAlso Not(_ddx IsNot Nothing AndAlso _ddx._loading) Then value = Main.MaxValuePrecisionScale(12,2)
			If value < Main.MinValuePrecisionScale(12,2) AndAlso Not(_ddx IsNot Nothing AndAlso _ddx._loading) Then value = Main.MinValuePrecisionScale(12,2)
			value = PropertyModify("pr10excext", value)
			If _pr10excext <> value Then 
				modify = True
			End If
			If modify Then
				_pr10excext = value
				PropertyHasChanged("pr10excext")
			End If
		End Set
	End Property
	Private _pr10excext As Decimal
	
	<DataMember()> _
	Public Overridable Property brandname As String
		Get
			Return _brandname
		End Get
		Set(value As String)
			Dim modify As Boolean = false
			If Not(value Is Nothing) AndAlso value.Length > 255 Then
				value = value.Substring(0,255)
				modify = True
			End If
			value = PropertyModify("brandname", value)
			If value Is Nothing Then 
				If _brandname IsNot Nothing Then modify = True
			Else
				If Not value.Equals(_brandname) Then modify = True
			End If
			If modify Then
				_brandname = value
				PropertyHasChanged("brandname")
			End If
		End Set
	End Property
	Private _brandname As String
	
	<DataMember()> _
	Public Overridable Property unit_name As String
		Get
			Return _unit_name
		End Get
		Set(value As String)
			Dim modify As Boolean = false
			If Not(value Is Nothing) AndAlso value.Length > 255 Then
				value = value.Substring(0,255)
				modify = True
			End If
			value = PropertyModify("unit_name", value)
			If value Is Nothing Then 
				If _unit_name IsNot Nothing Then modify = True
			Else
				If Not value.Equals(_unit_name) Then modify = True
			End If
			If modify Then
				_unit_name = value
				PropertyHasChanged("unit_name")
			End If
		End Set
	End Property
	Private _unit_name As String
	
	''' <summary>
	''' Boolean flag handled like isactive.
	''' </summary>
	<DataMember()> _
	Public Overridable Property has_serialnumber As Boolean
		Get
			Return _has_serialnumber
		End Get
		Set(value As Boolean)
			Dim modify As Boolean = false
			value = PropertyModify("has_serialnumber", value)
			If _has_serialnumber <> value Then 
				modify = True
			End If
			If modify Then
				_has_serialnumber = value
				PropertyHasChanged("has_serialnumber")
			End If
		End Set
	End Property
	Private _has_serialnumber As Boolean
	
	<DataMember()> _
	Public Overridable Property lot_reference As String
		Get
			Return _lot_reference
		End Get
		Set(value As String)
			Dim modify As Boolean = false
			If Not(value Is Nothing) AndAlso value.Length > 255 Then
				value = value.Substring(0,255)
				modify = True
			End If
			value = PropertyModify("lot_reference", value)
			If value Is Nothing Then 
				If _lot_reference IsNot Nothing Then modify = True
			Else
				If Not value.Equals(_lot_reference) Then modify = True
			End If
			If modify Then
				_lot_reference = value
				PropertyHasChanged("lot_reference")
			End If
		End Set
	End Property
	Private _lot_reference As String
	
	''' <summary>
	''' Quantity with (12,4) clamping, handled exactly like counted; confirmed_demand below follows
	''' the same rules.
	''' </summary>
	<DataMember()> _
	Public Overridable Property reserved As Decimal
		Get
			Return _reserved
		End Get
		Set(value As Decimal)
			Dim modify As Boolean = false
			If value > Main.MaxValuePrecisionScale(12,4) AndAlso Not(_ddx IsNot Nothing AndAlso _ddx._loading) Then value = Main.MaxValuePrecisionScale(12,4)
			If value < Main.MinValuePrecisionScale(12,4) AndAlso Not(_ddx IsNot Nothing AndAlso _ddx._loading) Then value = Main.MinValuePrecisionScale(12,4)
			value = PropertyModify("reserved", value)
			If _reserved <> value Then 
				modify = True
			End If
			If modify Then
				_reserved = value
				PropertyHasChanged("reserved")
			End If
		End Set
	End Property
	Private _reserved As Decimal
	
	<DataMember()> _
	Public Overridable Property confirmed_demand As Decimal
		Get
			Return _confirmed_demand
		End Get
		Set(value As Decimal)
			Dim modify As Boolean = false
			If value > Main.MaxValuePrecisionScale(12,4) AndAlso Not(_ddx IsNot Nothing AndAlso _ddx._loading) Then value = Main.MaxValuePrecisionScale(12,4)
			If value < Main.MinValuePrecisionScale(12,4) AndAlso Not(_ddx IsNot Nothing AndAlso _ddx._loading) Then value = Main.MinValuePrecisionScale(12,4)
			value = PropertyModify("confirmed_demand", value)
			If _confirmed_demand <> value Then 
				modify = True
			End If
			If modify Then
				_confirmed_demand = value
				PropertyHasChanged("confirmed_demand")
			End If
		End Set
	End Property
	Private _confirmed_demand As Decimal
	
	''' <summary>
	''' Name-to-type map passed to DDbase.SanitizeDictionary. Besides the 26 stored fields it maps
	''' the four navigation names Stock, Take, Unit and Lot to Integer?, the type of their keys.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
		Dim dict As New Dictionary(Of String, Type)(26)
		dict("takedetailno") = GetType(Integer)
		dict("counted") = GetType(Decimal)
		dict("onhand") = GetType(Decimal)
		dict("stockno") = GetType(Integer?)
		' Navigation names are listed with the key's type, not the entity type, so an incoming
		' dictionary entry under one of these names is typed as a key.
		dict("Stock") = GetType(Integer?)
		dict("takeno") = GetType(Integer?)
		dict("Take") = GetType(Integer?)
		dict("unitno") = GetType(Integer?)
		dict("Unit") = GetType(Integer?)
		dict("lotno") = GetType(Integer?)
		dict("Lot") = GetType(Integer?)
		dict("stockcode") = GetType(String)
		dict("description") = GetType(String)
		dict("barcode") = GetType(String)
		dict("costextend") = GetType(Decimal)
		dict("pr10inc") = GetType(Decimal)
		dict("pr10incext") = GetType(Decimal)
		dict("pr10markuponcost") = GetType(Decimal)
		dict("costprice") = GetType(Decimal)
		dict("bin") = GetType(String)
		dict("stgroupdescr") = GetType(String)
		dict("isactive") = GetType(Boolean)
		dict("pr10exc") = GetType(Decimal)
		dict("pr10excext") = GetType(Decimal)
		dict("brandname") = GetType(String)
		dict("unit_name") = GetType(String)
		dict("has_serialnumber") = GetType(Boolean)
		dict("lot_reference") = GetType(String)
		dict("reserved") = GetType(Decimal)
		dict("confirmed_demand") = GetType(Decimal)
		Return dict
	End Function
	
	''' <summary>
	''' Shared entry point that pairs this class's field map with DDbase.SanitizeDictionary;
	''' _FromDictionary calls it only when its sanitize flag is True.
	''' </summary>
	Public Shared Shadows Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		Return DDbase.SanitizeDictionary(_Fields(), dict)
	End Function
	
	''' <summary>
	''' Copies known keys straight into the backing fields, skipping the setters, so there is no
	''' clamping, truncation, zero-to-Nothing rule, existence check or change notification. Keys
	''' absent from the dictionary leave their fields untouched.
	''' </summary>
	Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
		' Sanitizing runs first and replaces dict, so every later lookup reads the sanitized
		' dictionary.
		If sanitize Then dict = _SanitizeDictionary(dict)
		Dim ___val As Object = Nothing
		If dict.TryGetValue("takedetailno", ___val) Then
			' DBNull becomes Nothing. For value-type fields Nothing is the type's default, so a
			' DBNull takedetailno stores 0 and a DBNull isactive stores False.
			If ___val Is DBNull.Value Then
				_takedetailno = Nothing
			Else
				' Option Strict Off lets the Object value convert implicitly at run time, so a
				' value that cannot convert to the field's type throws here.
				_takedetailno = ___val
			End If
		
		End If
		If dict.TryGetValue("counted", ___val) Then
			If ___val Is DBNull.Value Then
				_counted = Nothing
			Else
				_counted = ___val
			End If
		
		End If
		If dict.TryGetValue("onhand", ___val) Then
			If ___val Is DBNull.Value Then
				_onhand = Nothing
			Else
				_onhand = ___val
			End If
		
		End If
		' Only the key changes; a cached Stock object is left in place, and loadStock detects the
		' mismatch later by comparing keys.
		If dict.TryGetValue("stockno", ___val) Then
			If ___val Is DBNull.Value Then
				_stockno = Nothing
			Else
				_stockno = ___val
			End If
		
		End If
		If dict.TryGetValue("takeno", ___val) Then
			If ___val Is DBNull.Value Then
				_takeno = Nothing
			Else
				_takeno = ___val
			End If
		
		End If
		If dict.TryGetValue("unitno", ___val) Then
			If ___val Is DBNull.Value Then
				_unitno = Nothing
			Else
				_unitno = ___val
			End If
		
		End If
		If dict.TryGetValue("lotno", ___val) Then
			If ___val Is DBNull.Value Then
				_lotno = Nothing
			Else
				_lotno = ___val
			End If
		
		End If
		If dict.TryGetValue("stockcode", ___val) Then
			If ___val Is DBNull.Value Then
				_stockcode = Nothing
			Else
				_stockcode = ___val
			End If
		
		End If
		If dict.TryGetValue("description", ___val) Then
			If ___val Is DBNull.Value Then
				_description = Nothing
			Else
				_description = ___val
			End If
		
		End If
		If dict.TryGetValue("barcode", ___val) Then
			If ___val Is DBNull.Value Then
				_barcode = Nothing
			Else
				_barcode = ___val
			End If
		
		End If
		If dict.TryGetValue("costextend", ___val) Then
			If ___val Is DBNull.Value Then
				_costextend = Nothing
			Else
				_costextend = ___val
			End If
		
		End If
		If dict.TryGetValue("pr10inc", ___val) Then
			If ___val Is DBNull.Value Then
				_pr10inc = Nothing
			Else
				_pr10inc = ___val
			End If
		
		End If
		If dict.TryGetValue("pr10incext", ___val) Then
			If ___val Is DBNull.Value Then
				_pr10incext = Nothing
			Else
				_pr10incext = ___val
			End If
		
		End If
		If dict.TryGetValue("pr10markuponcost", ___val) Then
			If ___val Is DBNull.Value Then
				_pr10markuponcost = Nothing
			Else
				_pr10markuponcost = ___val
			End If
		
		End If
		If dict.TryGetValue("costprice", ___val) Then
			If ___val Is DBNull.Value Then
				_costprice = Nothing
			Else
				_costprice = ___val
			End If
		
		End If
		If dict.TryGetValue("bin", ___val) Then
			If ___val Is DBNull.Value Then
				_bin = Nothing
			Else
				_bin = ___val
			End If
		
		End If
		If dict.TryGetValue("stgroupdescr", ___val) Then
			If ___val Is DBNull.Value Then
				_stgroupdescr = Nothing
			Else
				_stgroupdescr = ___val
			End If
		
		End If
		If dict.TryGetValue("isactive", ___val) Then
			If ___val Is DBNull.Value Then
				_isactive = Nothing
			Else
				_isactive = ___val
			End If
		
		End If
		If dict.TryGetValue("pr10exc", ___val) Then
			If ___val Is DBNull.Value Then
				_pr10exc = Nothing
			Else
				_pr10exc = ___val
			End If
		
		End If
		If dict.TryGetValue("pr10excext", ___val) Then
			If ___val Is DBNull.Value Then
				_pr10excext = Nothing
			Else
				_pr10excext = ___val
			End If
		
		End If
		If dict.TryGetValue("brandname", ___val) Then
			If ___val Is DBNull.Value Then
				_brandname = Nothing
			Else
				_brandname = ___val
			End If
		
		End If
		If dict.TryGetValue("unit_name", ___val) Then
			If ___val Is DBNull.Value Then
				_unit_name = Nothing
			Else
				_unit_name = ___val
			End If
		
		End If
		If dict.TryGetValue("has_serialnumber", ___val) Then
			If ___val Is DBNull.Value Then
				_has_serialnumber = Nothing
			Else
				_has_serialnumber = ___val
			End If
		
		End If
		If dict.TryGetValue("lot_reference", ___val) Then
			If ___val Is DBNull.Value Then
				_lot_reference = Nothing
			Else
				_lot_reference = ___val
			End If
		
		End If
		If dict.TryGetValue("reserved", ___val) Then
			If ___val Is DBNull.Value Then
				_reserved = Nothing
			Else
				_reserved = ___val
			End If
		
		End If
		If dict.TryGetValue("confirmed_demand", ___val) Then
			If ___val Is DBNull.Value Then
				_confirmed_demand = Nothing
			Else
				_confirmed_demand = ___val
			End If
		
		End If
	End Sub
	
	''' <summary>
	''' Exports the 26 stored fields by their column names. Navigation objects are not included, and
	''' nullable keys with no value are written as Nothing.
	''' </summary>
	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		Dim dict As New Dictionary(Of String, Object)(26)
		dict("takedetailno") = _takedetailno
		dict("counted") = _counted
		dict("onhand") = _onhand
		' The four foreign keys go out as their key values, so a round trip through
		' _FromDictionary restores keys but not the loaded related objects.
		dict("stockno") = _stockno
		dict("takeno") = _takeno
		dict("unitno") = _unitno
		dict("lotno") = _lotno
		dict("stockcode") = _stockcode
		dict("description") = _description
		dict("barcode") = _barcode
		dict("costextend") = _costextend
		dict("pr10inc") = _pr10inc
		dict("pr10incext") = _pr10incext
		dict("pr10markuponcost") = _pr10markuponcost
		dict("costprice") = _costprice
		dict("bin") = _bin
		dict("stgroupdescr") = _stgroupdescr
		dict("isactive") = _isactive
		dict("pr10exc") = _pr10exc
		dict("pr10excext") = _pr10excext
		dict("brandname") = _brandname
		dict("unit_name") = _unit_name
		dict("has_serialnumber") = _has_serialnumber
		dict("lot_reference") = _lot_reference
		dict("reserved") = _reserved
		dict("confirmed_demand") = _confirmed_demand
		Return dict
	End Function
	
	''' <summary>
	''' Fills the fields from an open reader using colidx, which maps column names to ordinals. Only
	''' columns present in colidx are read, so a partial select leaves the other fields as they
	''' were. Like _FromDictionary, it writes fields directly without change notification or
	''' foreign-key checks.
	''' </summary>
	Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
		Dim ___idx As Integer = Nothing
		If colidx.TryGetValue("takedetailno", ___idx) Then
			' SQL NULL becomes Nothing, which for Integer and Decimal fields is 0 and for Boolean
			' fields is False.
			If reader.IsDBNull(___idx) Then
				_takedetailno = Nothing
			Else
				_takedetailno = reader.GetInt32(___idx)
			End If
		
		End If
		If colidx.TryGetValue("counted", ___idx) Then
			If reader.IsDBNull(___idx) Then
				_counted = Nothing
			Else
				' Math.Min applies only the upper (12,4) bound on read; no lower bound is applied
				' on this path.
				_counted = Math.Min(reader.GetDecimal(___idx),Main.MaxValuePrecisionScale(12,4))
			End If
		
		End If
		If colidx.TryGetValue("onhand", ___idx) Then
			If reader.IsDBNull(___idx) Then
				_onhand = Nothing
			Else
				_onhand = Math.Min(reader.GetDecimal(___idx),Main.MaxValuePrecisionScale(12,4))
			End If
		
		End If
		If colidx.TryGetValue("stockno", ___idx) Then
			If reader.IsDBNull(___idx) Then
				_stockno = Nothing
			Else
				' Typed getters read the column directly; a non-null stock key is stored as is,
				' including 0, without the setter's zero-to-Nothing rule.
				_stockno = reader.GetInt32(___idx)
			End If
		
		End If
		If colidx.TryGetValue("takeno", ___idx) Then
			If reader.IsDBNull(___idx) Then
				_takeno = Nothing
			Else
				_takeno = reader.GetInt32(___idx)
			End If
		
		End If
		If colidx.TryGetValue("unitno", ___idx) Then
			If reader.IsDBNull(___idx) Then
				_unitno = Nothing
			Else
				_unitno = reader.GetInt32(___idx)
			End If
		
		End If
		If colidx.TryGetValue("lotno", ___idx) Then
			If reader.IsDBNull(___idx) Then
				_lotno = Nothing
			Else
				_lotno = reader.GetInt32(___idx)
			End If
		
		End If
		If colidx.TryGetValue("stockcode", ___idx) Then
			If reader.IsDBNull(___idx) Then
				_stockcode = Nothing
			Else
				_stockcode = reader.GetString(___idx)
			End If
		
		End If
		If colidx.TryGetValue("description", ___idx) Then
			If reader.IsDBNull(___idx) Then
				_description = Nothing
			Else
				_description = reader.GetString(___idx)
			End If
		
		End If
		If colidx.TryGetValue("barcode", ___idx) Then
			If reader.IsDBNull(___idx) Then
				_barcode = Nothing
			Else
				_barcode = reader.GetString(___idx)
			End If
		
		End If
		If colidx.TryGetValue("costextend", ___idx) Then
			If reader.IsDBNull(___idx) Then
				_costextend = Nothing
			Else
				' Money columns are capped at the (12,2) upper bound, matching the setters'
				' maximum but not their minimum.
				_costextend = Math.Min(reader.GetDecimal(___idx),Main.MaxValuePrecisionScale(12,2))
			End If
		
		End If
		If colidx.TryGetValue("pr10inc", ___idx) Then
			If reader.IsDBNull(___idx) Then
				_pr10inc = Nothing
			Else
				_pr10inc = Math.Min(reader.GetDecimal(___idx),Main.MaxValuePrecisionScale(12,2))
			End If
		
		End If
		If colidx.TryGetValue("pr10incext", ___idx) Then
			If reader.IsDBNull(___idx) Then
				_pr10incext = Nothing
			Else
				_pr10incext = Math.Min(reader.GetDecimal(___idx),Main.MaxValuePrecisionScale(12,2))
			End If
		
		End If
		If colidx.TryGetValue("pr10markuponcost", ___idx) Then
			If reader.IsDBNull(___idx) Then
				_pr10markuponcost = Nothing
			Else
				_pr10markuponcost = Math.Min(reader.GetDecimal(___idx),Main.MaxValuePrecisionScale(12,2))
			End If
		
		End If
		If colidx.TryGetValue("costprice", ___idx) Then
			If reader.IsDBNull(___idx) Then
				_costprice = Nothing
			Else
				' costprice uses the wider (18,4) cap, consistent with its setter.
				_costprice = Math.Min(reader.GetDecimal(___idx),Main.MaxValuePrecisionScale(18,4))
			End If
		
		End If
		If colidx.TryGetValue("bin", ___idx) Then
			If reader.IsDBNull(___idx) Then
				_bin = Nothing
			Else
				_bin = reader.GetString(___idx)
			End If
		
		End If
		If colidx.TryGetValue("stgroupdescr", ___idx) Then
			If reader.IsDBNull(___idx) Then
				_stgroupdescr = Nothing
			Else
				_stgroupdescr = reader.GetString(___idx)
			End If
		
		End If
		If colidx.TryGetValue("isactive", ___idx) Then
			If reader.IsDBNull(___idx) Then
				_isactive = Nothing
			Else
				' Boolean columns are read with GetBoolean; has_serialnumber below is handled the
				' same way.
				_isactive = reader.GetBoolean(___idx)
			End If
		
		End If
		If colidx.TryGetValue("pr10exc", ___idx) Then
			If reader.IsDBNull(___idx) Then
				_pr10exc = Nothing
			Else
				_pr10exc = Math.Min(reader.GetDecimal(___idx),Main.MaxValuePrecisionScale(12,2))
			End If
		
		End If
		If colidx.TryGetValue("pr10excext", ___idx) Then
			If reader.IsDBNull(___idx) Then
				_pr10excext = Nothing
			Else
				_pr10excext = Math.Min(reader.GetDecimal(___idx),Main.MaxValuePrecisionScale(12,2))
			End If
		
		End If
		If colidx.TryGetValue("brandname", ___idx) Then
			If reader.IsDBNull(___idx) Then
				_brandname = Nothing
			Else
				_brandname = reader.GetString(___idx)
			End If
		
		End If
		If colidx.TryGetValue("unit_name", ___idx) Then
			If reader.IsDBNull(___idx) Then
				_unit_name = Nothing
			Else
				_unit_name = reader.GetString(___idx)
			End If
		
		End If
		If colidx.TryGetValue("has_serialnumber", ___idx) Then
			If reader.IsDBNull(___idx) Then
				_has_serialnumber = Nothing
			Else
				_has_serialnumber = reader.GetBoolean(___idx)
			End If
		
		End If
		If colidx.TryGetValue("lot_reference", ___idx) Then
			If reader.IsDBNull(___idx) Then
				_lot_reference = Nothing
			Else
				' String columns are read in full; the 255-character cut in the setters is not
				' applied when loading.
				_lot_reference = reader.GetString(___idx)
			End If
		
		End If
		If colidx.TryGetValue("reserved", ___idx) Then
			If reader.IsDBNull(___idx) Then
				_reserved = Nothing
			Else
				_reserved = Math.Min(reader.GetDecimal(___idx),Main.MaxValuePrecisionScale(12,4))
			End If
		
		End If
		If colidx.TryGetValue("confirmed_demand", ___idx) Then
			If reader.IsDBNull(___idx) Then
				_confirmed_demand = Nothing
			Else
				' confirmed_demand is capped at the (12,4) upper bound like the other quantities.
				_confirmed_demand = Math.Min(reader.GetDecimal(___idx),Main.MaxValuePrecisionScale(12,4))
			End If
		
		End If
	End Sub
	
End Class
End Namespace
