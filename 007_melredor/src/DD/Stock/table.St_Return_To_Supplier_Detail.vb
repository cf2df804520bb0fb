' Represents one row of ST_RETURN_TO_SUPPLIER_DETAIL as a change-tracked object with 21 column
' fields, eight of them integer foreign keys. Every public setter follows the same path: clamp or
' truncate the incoming value, pass it through PropertyModify, compare it with the stored field,
' and only on a real difference store it and call PropertyHasChanged. Each foreign key has a
' companion cached object that the _ddx context fetches through a load method, either on demand
' when __AutoLoad is on or by an explicit call beforehand, and that cache is dropped whenever the
' key changes. _FromDictionary, _ToDictionary and _FromSQLReader move data in and out by reading
' or writing the backing fields directly, so they skip clamping, foreign-key checks and change
' notification.
Imports Newtonsoft.Json
Imports melredor.Common
Imports melredor.GL
Imports melredor.Sales
Imports melredor.Purchase
Imports melredor.Stock

Namespace DD.Stock
''' <summary>
''' Serializable plus DataContract: the data-contract serializer writes only members marked
''' DataMember, which are the column properties here, so table metadata and the related navigation
''' objects are never serialized.
''' </summary>
<Global.System.Serializable(), System.Runtime.Serialization.DataContract> _
Public Class St_Return_To_Supplier_Detail 
  Inherits DDbase

	''' <summary>
	''' The empty constructor leaves numeric fields at 0, strings and nullable keys at Nothing and
	''' no related object cached; no context is assigned here, so setters skip the foreign-key
	''' existence checks until _ddx is set.
	''' </summary>
	Public Sub New()
	End Sub


  ''' <summary>
  ''' Table name the DDbase layer uses for this entity; it is excluded from serialization like the
  ''' other double-underscore members.
  ''' </summary>
  <System.Runtime.Serialization.IgnoreDataMember()>
  Public Overrides ReadOnly Property __table() As String
    Get
      Return "ST_RETURN_TO_SUPPLIER_DETAIL"
    End Get
  End Property

  ''' <summary>
  ''' Untyped access to the key for generic code; the setter goes through the rtsdetailno property,
  ''' so the Object value is converted to Integer and PropertyModify and change notification still
  ''' apply.
  ''' </summary>
  <System.Runtime.Serialization.IgnoreDataMember()>
  Public Overrides Property __primarykey() As Object
    Get
      Return rtsdetailno
    End Get
    Set(value As Object)
      Me.rtsdetailno = value
    End Set
  End Property

  ''' <summary>
  ''' Key column name; it must stay spelled the same as the _Fields entry and the dictionary and
  ''' reader keys below, which all use rtsdetailno.
  ''' </summary>
  <System.Runtime.Serialization.IgnoreDataMember()>
  Public Overrides ReadOnly Property __pkcolname() As String
    Get
      Return "rtsdetailno"
    End Get
  End Property

  ''' <summary>
  ''' Key as display text: a row with key 12 returns "12", and a new row whose key is still the
  ''' default 0 returns "0" rather than Nothing, unlike the nullable NiceID properties.
  ''' </summary>
  Public ReadOnly Property rtsdetailno_NiceID() As String
    Get
      Return Me.rtsdetailno.ToString
    End Get
  End Property

  ''' <summary>
  ''' Primary key backing field; the loaders at the end of the class write it directly, while the
  ''' property adds the change tracking.
  ''' </summary>
  Private _rtsdetailno As Integer
  <System.Runtime.Serialization.DataMember()>
  Public Overridable Property rtsdetailno() As Integer
    Get
      Return _rtsdetailno
    End Get
    Set(ByVal value As Integer)
      Dim changed As Boolean = False
      ' PropertyModify may replace the incoming value; its result, not the original argument, is
      ' what gets compared and stored.
      value = Me.PropertyModify("rtsdetailno", value)

      ' Notification fires only on a real difference, so assigning the current value again leaves
      ' the object unmarked.
      If _rtsdetailno <> value Then
        changed = True
      End If
      If changed = True Then
        _rtsdetailno = value
        PropertyHasChanged("rtsdetailno")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Cost price, bounded to the range of a precision 12, scale 2 column by the clamps in its
  ''' setter.
  ''' </summary>
  Private _costprice As Decimal
  <System.Runtime.Serialization.DataMember()>
  Public Overridable Property costprice() As Decimal
    Get
      Return _costprice
    End Get
    Set(ByVal value As Decimal)
      Dim changed As Boolean = False
      ' Values above the bound the helper returns for precision 12, scale 2 are pulled down to it,
      ' but only when there is no context or the context is not loading; while _ddx._loading is
      ' set the value passes through unchanged. Only the magnitude is bounded: nothing in this
      ' setter rounds to two decimal places.
      If value > Main.MaxValuePrecisionScale(12, 2) Then
        If _ddx Is Nothing OrElse Not _ddx._loading Then
          value = Main.MaxValuePrecisionScale(12, 2)
        End If
      End If
      ' The lower bound follows the same rule, so an oversized negative is raised to the minimum
      ' rather than rejected with an error.
      If value < Main.MinValuePrecisionScale(12, 2) Then
        If _ddx Is Nothing OrElse Not _ddx._loading Then
          value = Main.MinValuePrecisionScale(12, 2)
        End If
      End If
      value = Me.PropertyModify("costprice", value)

      If _costprice <> value Then
        changed = True
      End If
      If changed = True Then
        _costprice = value
        PropertyHasChanged("costprice")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Description text, limited to 150 characters by truncation in its setter.
  ''' </summary>
  Private _description As String
  <System.Runtime.Serialization.DataMember()>
  Public Overridable Property description() As String
    Get
      Return _description
    End Get
    Set(ByVal value As String)
      Dim changed As Boolean = False
      ' Worked example: a 200-character string keeps its first 150 characters, and changed is
      ' forced True, so the truncated text is stored and notified even when it equals the current
      ' value.
      If Not value Is Nothing AndAlso value.Length > 150 Then
        value = value.Substring(0, 150)
        changed = True
      End If
      value = Me.PropertyModify("description", value)

      ' Null-safe change test: Nothing replacing a string counts as a change, and a string
      ' replacing Nothing counts because Equals(Nothing) is False; the comparison is ordinal and
      ' case-sensitive, so changing "abc" to "ABC" notifies.
      If value Is Nothing Then
        If Not _description Is Nothing Then changed = True
      Else
        If Not value.Equals(_description) Then
          changed = True
        End If
      End If
      If changed = True Then
        _description = value
        PropertyHasChanged("description")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Discount as a money amount, clamped to precision 12, scale 2; nothing in this class derives it
  ''' from discount_perc or the reverse.
  ''' </summary>
  Private _discount_amount As Decimal
  <System.Runtime.Serialization.DataMember()>
  Public Overridable Property discount_amount() As Decimal
    Get
      Return _discount_amount
    End Get
    Set(ByVal value As Decimal)
      Dim changed As Boolean = False
      If value > Main.MaxValuePrecisionScale(12, 2) Then
        If _ddx Is Nothing OrElse Not _ddx._loading Then
          value = Main.MaxValuePrecisionScale(12, 2)
        End If
      End If
      If value < Main.MinValuePrecisionScale(12, 2) Then
        If _ddx Is Nothing OrElse Not _ddx._loading Then
          value = Main.MinValuePrecisionScale(12, 2)
        End If
      End If
      value = Me.PropertyModify("discount_amount", value)

      If _discount_amount <> value Then
        changed = True
      End If
      If changed = True Then
        _discount_amount = value
        PropertyHasChanged("discount_amount")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Discount percentage keeps four decimal places, so its clamps use precision 12, scale 4 instead
  ''' of scale 2.
  ''' </summary>
  Private _discount_perc As Decimal
  <System.Runtime.Serialization.DataMember()>
  Public Overridable Property discount_perc() As Decimal
    Get
      Return _discount_perc
    End Get
    Set(ByVal value As Decimal)
      Dim changed As Boolean = False
      ' The bound here comes from scale 4, so it differs from the scale-2 bound used by the amount
      ' fields.
      If value > Main.MaxValuePrecisionScale(12, 4) Then
        If _ddx Is Nothing OrElse Not _ddx._loading Then
          value = Main.MaxValuePrecisionScale(12, 4)
        End If
      End If
      If value < Main.MinValuePrecisionScale(12, 4) Then
        If _ddx Is Nothing OrElse Not _ddx._loading Then
          value = Main.MinValuePrecisionScale(12, 4)
        End If
      End If
      value = Me.PropertyModify("discount_perc", value)

      If _discount_perc <> value Then
        changed = True
      End If
      If changed = True Then
        _discount_perc = value
        PropertyHasChanged("discount_perc")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Line total excluding VAT, stored as supplied after clamping; no code in this class computes it
  ''' from quantity, unit price or discount.
  ''' </summary>
  Private _line_total_exc As Decimal
  <System.Runtime.Serialization.DataMember()>
  Public Overridable Property line_total_exc() As Decimal
    Get
      Return _line_total_exc
    End Get
    Set(ByVal value As Decimal)
      Dim changed As Boolean = False
      If value > Main.MaxValuePrecisionScale(12, 2) Then
        If _ddx Is Nothing OrElse Not _ddx._loading Then
          value = Main.MaxValuePrecisionScale(12, 2)
        End If
      End If
      If value < Main.MinValuePrecisionScale(12, 2) Then
        If _ddx Is Nothing OrElse Not _ddx._loading Then
          value = Main.MinValuePrecisionScale(12, 2)
        End If
      End If
      value = Me.PropertyModify("line_total_exc", value)

      If _line_total_exc <> value Then
        changed = True
      End If
      If changed = True Then
        _line_total_exc = value
        PropertyHasChanged("line_total_exc")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Line total including VAT, likewise stored as given rather than computed from line_total_exc
  ''' and vat_amount.
  ''' </summary>
  Private _line_total_inc As Decimal
  <System.Runtime.Serialization.DataMember()>
  Public Overridable Property line_total_inc() As Decimal
    Get
      Return _line_total_inc
    End Get
    Set(ByVal value As Decimal)
      Dim changed As Boolean = False
      If value > Main.MaxValuePrecisionScale(12, 2) Then
        If _ddx Is Nothing OrElse Not _ddx._loading Then
          value = Main.MaxValuePrecisionScale(12, 2)
        End If
      End If
      If value < Main.MinValuePrecisionScale(12, 2) Then
        If _ddx Is Nothing OrElse Not _ddx._loading Then
          value = Main.MinValuePrecisionScale(12, 2)
        End If
      End If
      value = Me.PropertyModify("line_total_inc", value)

      If _line_total_inc <> value Then
        changed = True
      End If
      If changed = True Then
        _line_total_inc = value
        PropertyHasChanged("line_total_inc")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Quantity allows up to six decimal places, so its clamp bounds come from precision 18, scale 6.
  ''' </summary>
  Private _quantity As Decimal
  <System.Runtime.Serialization.DataMember()>
  Public Overridable Property quantity() As Decimal
    Get
      Return _quantity
    End Get
    Set(ByVal value As Decimal)
      Dim changed As Boolean = False
      If value > Main.MaxValuePrecisionScale(18, 6) Then
        If _ddx Is Nothing OrElse Not _ddx._loading Then
          value = Main.MaxValuePrecisionScale(18, 6)
        End If
      End If
      If value < Main.MinValuePrecisionScale(18, 6) Then
        If _ddx Is Nothing OrElse Not _ddx._loading Then
          value = Main.MinValuePrecisionScale(18, 6)
        End If
      End If
      value = Me.PropertyModify("quantity", value)

      If _quantity <> value Then
        changed = True
      End If
      If changed = True Then
        _quantity = value
        PropertyHasChanged("quantity")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Foreign key to the St_Return_To_Supplier header that owns this line; Nothing means no header
  ''' is linked.
  ''' </summary>
  Private _rtsno As Integer?
  <System.Runtime.Serialization.DataMember()>
  Public Overridable Property rtsno() As Integer?
    Get
      Return _rtsno
    End Get
    Set(ByVal value As Integer?)
      ' Zero means no reference: assigning 0 stores Nothing. A Nothing argument stays Nothing,
      ' because comparing Nothing with 0 yields Nothing, which If treats as False.
      If value = 0 Then value = Nothing
      Dim changed As Boolean = False
      value = Me.PropertyModify("rtsno", value)

      ' Change test on nullable keys: Nothing to 5 and 5 to Nothing both count as changes, while 5
      ' to 5 does not.
      If Not value.HasValue Then
        If _rtsno.HasValue Then changed = True
      Else
        If Not value.Equals(_rtsno) Then changed = True
      End If
      If changed = True Then
        ' The existence check runs only when a context is set, the new key is not Nothing, no load
        ' is in progress and __checkForeignExists is on; Nothing is never checked, so clearing the
        ' key does not query the database.
        If Not _ddx Is Nothing _
        AndAlso value.HasValue _
        AndAlso (Not _ddx._loading And __checkForeignExists) _
        AndAlso Not _ddx.Exists(Of melredor.Stock.St_Return_To_Supplier)(value) Then
          ' Thrown before any field is touched, so a failed assignment keeps the old key and the
          ' old cached header.
          Throw New DatabaseNotFoundException(String.Format("ST_RETURN_TO_SUPPLIER #{0} Does Not Exist In Database [St_Return_To_Supplier_Detail]", value))
        End If
        ' The cached header is dropped before the key changes, so the next Rts access loads the
        ' record for the new key instead of returning the old one.
        _Rts = Nothing
        _rtsno = value
        PropertyHasChanged("rtsno")
      End If
    End Set
  End Property
  ''' <summary>
  ''' Cached header object, filled by loadRts or setRts and emptied by the rtsno setter and
  ''' unloadRts.
  ''' </summary>
  Private _Rts As melredor.Stock.St_Return_To_Supplier = Nothing
  ''' <summary>
  ''' Kept out of JSON and data-contract serialization, so a serialized line carries only the rtsno
  ''' key.
  ''' </summary>
  <JsonIgnore()> _
  <System.Runtime.Serialization.IgnoreDataMember()> _
  <System.ComponentModel.Browsable(True)> _
  Public Overridable ReadOnly Property Rts() As melredor.Stock.St_Return_To_Supplier
    Get
      ' With no key the getter returns Nothing without touching the cache or the context.
      If Not _rtsno.HasValue Then
        Return Nothing
      Else
        ' An empty cache either triggers loadRts when __AutoLoad is on or throws, so with autoload
        ' off callers must call loadRts before reading Rts; if loadRts returns early because no
        ' context is set, the getter still returns Nothing.
        If _Rts Is Nothing Then
          If __AutoLoad Then
            Me.loadRts()
          Else
            Throw New System.Exception("Attempted to access Rts before calling loadRts [ST_RETURN_TO_SUPPLIER]")
          End If
        End If
        Return _Rts
      End If
    End Get
  End Property
  ''' <summary>
  ''' Header key as text, or Nothing when unset; key 42 gives "42".
  ''' </summary>
  Public ReadOnly Property rtsno_NiceID() As String
    Get
      If Not rtsno.HasValue Then Return Nothing
      Dim niceid As Integer? = rtsno
      Return niceid.ToString
    End Get
  End Property
  ''' <summary>
  ''' Reports True whenever a header object is cached; it does not check that the cached object's
  ''' key still matches rtsno.
  ''' </summary>
  Public Function isloadedRts() As Boolean
    If _Rts Is Nothing Then Return False
    Return True
  End Function
  ''' <summary>
  ''' Clears only the cached object; rtsno is kept, so the next Rts access reloads the header or
  ''' throws, depending on __AutoLoad.
  ''' </summary>
  Public Sub unloadRts()
    _Rts = Nothing
  End Sub
  ''' <summary>
  ''' Loads the header for the current rtsno into the cache; reload forces a fetch even when an
  ''' object is already cached, and cached makes the context use LoadCached instead of Load.
  ''' </summary>
  Public Sub loadRts(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
    Dim dd As MelreDorContext = _ddx
    ' Without a context, autoload mode returns quietly and leaves the cache as it was, while
    ' non-autoload mode treats the missing context as a usage error and throws.
    If dd Is Nothing Then
      If __AutoLoad Then
        Return
      Else
        Throw New System.Exception("_ddx DataContext not set - loadRts")
      End If
    End If
    ' A cleared key also clears the cache, so no stale header remains.
    If Not _rtsno.HasValue Then
      _Rts = Nothing
    Else
      ' A fetch happens only when nothing is cached, a reload is requested, or the cached header's
      ' key differs from rtsno; for example, a cached header 7 with rtsno now 9 is replaced by
      ' header 9.
      If _Rts Is Nothing OrElse reload OrElse _Rts.__primarykey <> _rtsno Then
        If cached Then
          _Rts = dd.LoadCached(Of melredor.Stock.St_Return_To_Supplier)(_rtsno)
        Else
          _Rts = dd.Load(Of melredor.Stock.St_Return_To_Supplier)(_rtsno)
        End If
      End If
    End If
  End Sub
  ''' <summary>
  ''' Links a header object directly, setting the cached object and rtsno together, without the
  ''' existence check that the rtsno setter performs.
  ''' </summary>
  Public Sub setRts(ByVal ob As melredor.Stock.St_Return_To_Supplier)
    Dim changed As Boolean
    ' If a header is cached, changed starts as whether ob is a different instance; if nothing is
    ' cached it starts True. When ob has a key, the key comparison below decides the final value.
    If isloadedRts() Then
      changed = (Not Rts Is ob)
    Else
      changed = True
    End If
    _Rts = ob
    ' Passing Nothing clears the key and keeps the starting value of changed, so clearing a link
    ' with nothing cached still notifies, even when rtsno was already Nothing.
    If ob Is Nothing Then
      _rtsno = Nothing
    Else
      ' Worked example: with rtsno 5, an object whose key is 5 sets changed to False, and no
      ' notification fires even though the cached object was swapped; an object with key 7 sets
      ' rtsno to 7 and notifies.
      If _rtsno.HasValue Then
        If _rtsno = ob.__primarykey Then
          changed = False
        Else
          ' The object's __primarykey is typed Object and is converted to Integer here.
          _rtsno = Convert.ToInt32(ob.__primarykey)
          changed = True
        End If
      Else
        _rtsno = Convert.ToInt32(ob.__primarykey)
        changed = True
      End If
    End If
    ' Notification names the key column rtsno, not the Rts navigation property, because only the
    ' key is stored in this row.
    If changed Then PropertyHasChanged("rtsno")
  End Sub

  ''' <summary>
  ''' Foreign key to the St_Goods_Receiving_Detail line this return refers to; like rtsno, 0 becomes
  ''' Nothing, existence is checked against St_Goods_Receiving_Detail, and the cached Grvdetail is
  ''' dropped on every change.
  ''' </summary>
  Private _grvdetailno As Integer?
  <System.Runtime.Serialization.DataMember()>
  Public Overridable Property grvdetailno() As Integer?
    Get
      Return _grvdetailno
    End Get
    Set(ByVal value As Integer?)
      If value = 0 Then value = Nothing
      Dim changed As Boolean = False
      value = Me.PropertyModify("grvdetailno", value)

      If Not value.HasValue Then
        If _grvdetailno.HasValue Then changed = True
      Else
        If Not value.Equals(_grvdetailno) Then changed = True
      End If
      If changed = True Then
        If Not _ddx Is Nothing _
        AndAlso value.HasValue _
        AndAlso (Not _ddx._loading And __checkForeignExists) _
        AndAlso Not _ddx.Exists(Of melredor.Stock.St_Goods_Receiving_Detail)(value) Then
          Throw New DatabaseNotFoundException(String.Format("ST_GOODS_RECEIVING_DETAIL #{0} Does Not Exist In Database [St_Return_To_Supplier_Detail]", value))
        End If
        _Grvdetail = Nothing
        _grvdetailno = value
        PropertyHasChanged("grvdetailno")
      End If
    End Set
  End Property
  ''' <summary>
  ''' Cached goods-receiving line for grvdetailno, excluded from serialization.
  ''' </summary>
  Private _Grvdetail As melredor.Stock.St_Goods_Receiving_Detail = Nothing
  <JsonIgnore()> _
  <System.Runtime.Serialization.IgnoreDataMember()> _
  <System.ComponentModel.Browsable(True)> _
  Public Overridable ReadOnly Property Grvdetail() As melredor.Stock.St_Goods_Receiving_Detail
    Get
      If Not _grvdetailno.HasValue Then
        Return Nothing
      Else
        ' With __AutoLoad off, reading Grvdetail before loadGrvdetail throws, even though
        ' grvdetailno is set.
        If _Grvdetail Is Nothing Then
          If __AutoLoad Then
            Me.loadGrvdetail()
          Else
            Throw New System.Exception("Attempted to access Grvdetail before calling loadGrvdetail [ST_GOODS_RECEIVING_DETAIL]")
          End If
        End If
        Return _Grvdetail
      End If
    End Get
  End Property
  Public ReadOnly Property grvdetailno_NiceID() As String
    Get
      If Not grvdetailno.HasValue Then Return Nothing
      Dim niceid As Integer? = grvdetailno
      Return niceid.ToString
    End Get
  End Property
  Public Function isloadedGrvdetail() As Boolean
    If _Grvdetail Is Nothing Then Return False
    Return True
  End Function
  Public Sub unloadGrvdetail()
    _Grvdetail = Nothing
  End Sub
  ''' <summary>
  ''' Follows the same fetch rules as loadRts, applied to grvdetailno and the
  ''' St_Goods_Receiving_Detail type.
  ''' </summary>
  Public Sub loadGrvdetail(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
    Dim dd As MelreDorContext = _ddx
    If dd Is Nothing Then
      If __AutoLoad Then
        Return
      Else
        Throw New System.Exception("_ddx DataContext not set - loadGrvdetail")
      End If
    End If
    If Not _grvdetailno.HasValue Then
      _Grvdetail = Nothing
    Else
      If _Grvdetail Is Nothing OrElse reload OrElse _Grvdetail.__primarykey <> _grvdetailno Then
        If cached Then
          _Grvdetail = dd.LoadCached(Of melredor.Stock.St_Goods_Receiving_Detail)(_grvdetailno)
        Else
          _Grvdetail = dd.Load(Of melredor.Stock.St_Goods_Receiving_Detail)(_grvdetailno)
        End If
      End If
    End If
  End Sub
  ''' <summary>
  ''' Sets Grvdetail and grvdetailno together; when the object's key equals the current key, no
  ''' notification fires, as in setRts.
  ''' </summary>
  Public Sub setGrvdetail(ByVal ob As melredor.Stock.St_Goods_Receiving_Detail)
    Dim changed As Boolean
    If isloadedGrvdetail() Then
      changed = (Not Grvdetail Is ob)
    Else
      changed = True
    End If
    _Grvdetail = ob
    If ob Is Nothing Then
      _grvdetailno = Nothing
    Else
      If _grvdetailno.HasValue Then
        If _grvdetailno = ob.__primarykey Then
          changed = False
        Else
          _grvdetailno = Convert.ToInt32(ob.__primarykey)
          changed = True
        End If
      Else
        _grvdetailno = Convert.ToInt32(ob.__primarykey)
        changed = True
      End If
    End If
    If changed Then PropertyHasChanged("grvdetailno")
  End Sub

  ''' <summary>
  ''' Foreign key to the Stmaster stock item on this line; 0 is stored as Nothing, and a key missing
  ''' from Stmaster raises DatabaseNotFoundException when checking is active.
  ''' </summary>
  Private _stockno As Integer?
  <System.Runtime.Serialization.DataMember()>
  Public Overridable Property stockno() As Integer?
    Get
      Return _stockno
    End Get
    Set(ByVal value As Integer?)
      If value = 0 Then value = Nothing
      Dim changed As Boolean = False
      value = Me.PropertyModify("stockno", value)

      If Not value.HasValue Then
        If _stockno.HasValue Then changed = True
      Else
        If Not value.Equals(_stockno) Then changed = True
      End If
      If changed = True Then
        If Not _ddx Is Nothing _
        AndAlso value.HasValue _
        AndAlso (Not _ddx._loading And __checkForeignExists) _
        AndAlso Not _ddx.Exists(Of melredor.Stock.Stmaster)(value) Then
          Throw New DatabaseNotFoundException(String.Format("STMASTER #{0} Does Not Exist In Database [St_Return_To_Supplier_Detail]", value))
        End If
        _Stock = Nothing
        _stockno = value
        PropertyHasChanged("stockno")
      End If
    End Set
  End Property
  ''' <summary>
  ''' Cached Stmaster record; the stockno setter and unloadStock empty it.
  ''' </summary>
  Private _Stock As melredor.Stock.Stmaster = Nothing
  <JsonIgnore()> _
  <System.Runtime.Serialization.IgnoreDataMember()> _
  <System.ComponentModel.Browsable(True)> _
  Public Overridable ReadOnly Property Stock() As melredor.Stock.Stmaster
    Get
      If Not _stockno.HasValue Then
        Return Nothing
      Else
        ' Same autoload-or-throw rule as the other navigation getters, using loadStock.
        If _Stock Is Nothing Then
          If __AutoLoad Then
            Me.loadStock()
          Else
            Throw New System.Exception("Attempted to access Stock before calling loadStock [STMASTER]")
          End If
        End If
        Return _Stock
      End If
    End Get
  End Property
  Public ReadOnly Property stockno_NiceID() As String
    Get
      If Not stockno.HasValue Then Return Nothing
      Dim niceid As Integer? = stockno
      Return niceid.ToString
    End Get
  End Property
  Public Function isloadedStock() As Boolean
    If _Stock Is Nothing Then Return False
    Return True
  End Function
  Public Sub unloadStock()
    _Stock = Nothing
  End Sub
  ''' <summary>
  ''' Fetches the Stmaster row for stockno, replacing a cached one only when it is missing, out of
  ''' date by key, or reload is set.
  ''' </summary>
  Public Sub loadStock(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
    Dim dd As MelreDorContext = _ddx
    If dd Is Nothing Then
      If __AutoLoad Then
        Return
      Else
        Throw New System.Exception("_ddx DataContext not set - loadStock")
      End If
    End If
    If Not _stockno.HasValue Then
      _Stock = Nothing
    Else
      If _Stock Is Nothing OrElse reload OrElse _Stock.__primarykey <> _stockno Then
        If cached Then
          _Stock = dd.LoadCached(Of melredor.Stock.Stmaster)(_stockno)
        Else
          _Stock = dd.Load(Of melredor.Stock.Stmaster)(_stockno)
        End If
      End If
    End If
  End Sub
  ''' <summary>
  ''' Assigns the stock item and its key together; a Nothing argument clears stockno.
  ''' </summary>
  Public Sub setStock(ByVal ob As melredor.Stock.Stmaster)
    Dim changed As Boolean
    If isloadedStock() Then
      changed = (Not Me.Stock Is ob)
    Else
      changed = True
    End If
    _Stock = ob
    If ob Is Nothing Then
      _stockno = Nothing
    Else
      If _stockno.HasValue Then
        If _stockno = ob.__primarykey Then
          changed = False
        Else
          _stockno = Convert.ToInt32(ob.__primarykey)
          changed = True
        End If
      Else
        _stockno = Convert.ToInt32(ob.__primarykey)
        changed = True
      End If
    End If
    If changed Then PropertyHasChanged("stockno")
  End Sub

  ''' <summary>
  ''' Unit price excluding VAT, clamped to precision 12, scale 2; not derived from unit_price_inc
  ''' here.
  ''' </summary>
  Private _unit_price_exc As Decimal
  <System.Runtime.Serialization.DataMember()>
  Public Overridable Property unit_price_exc() As Decimal
    Get
      Return _unit_price_exc
    End Get
    Set(ByVal value As Decimal)
      Dim changed As Boolean = False
      If value > Main.MaxValuePrecisionScale(12, 2) Then
        If _ddx Is Nothing OrElse Not _ddx._loading Then
          value = Main.MaxValuePrecisionScale(12, 2)
        End If
      End If
      If value < Main.MinValuePrecisionScale(12, 2) Then
        If _ddx Is Nothing OrElse Not _ddx._loading Then
          value = Main.MinValuePrecisionScale(12, 2)
        End If
      End If
      value = Me.PropertyModify("unit_price_exc", value)

      If _unit_price_exc <> value Then
        changed = True
      End If
      If changed = True Then
        _unit_price_exc = value
        PropertyHasChanged("unit_price_exc")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Unit price including VAT, stored independently of unit_price_exc and vat_amount.
  ''' </summary>
  Private _unit_price_inc As Decimal
  <System.Runtime.Serialization.DataMember()>
  Public Overridable Property unit_price_inc() As Decimal
    Get
      Return _unit_price_inc
    End Get
    Set(ByVal value As Decimal)
      Dim changed As Boolean = False
      If value > Main.MaxValuePrecisionScale(12, 2) Then
        If _ddx Is Nothing OrElse Not _ddx._loading Then
          value = Main.MaxValuePrecisionScale(12, 2)
        End If
      End If
      If value < Main.MinValuePrecisionScale(12, 2) Then
        If _ddx Is Nothing OrElse Not _ddx._loading Then
          value = Main.MinValuePrecisionScale(12, 2)
        End If
      End If
      value = Me.PropertyModify("unit_price_inc", value)

      If _unit_price_inc <> value Then
        changed = True
      End If
      If changed = True Then
        _unit_price_inc = value
        PropertyHasChanged("unit_price_inc")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Foreign key whose existence is checked against Stock_Unit_Price; the related object is exposed
  ''' as Unit.
  ''' </summary>
  Private _unitno As Integer?
  <System.Runtime.Serialization.DataMember()>
  Public Overridable Property unitno() As Integer?
    Get
      Return _unitno
    End Get
    Set(ByVal value As Integer?)
      If value = 0 Then value = Nothing
      Dim changed As Boolean = False
      value = Me.PropertyModify("unitno", value)

      If Not value.HasValue Then
        If _unitno.HasValue Then changed = True
      Else
        If Not value.Equals(_unitno) Then changed = True
      End If
      If changed = True Then
        If Not _ddx Is Nothing _
        AndAlso value.HasValue _
        AndAlso (Not _ddx._loading And __checkForeignExists) _
        AndAlso Not _ddx.Exists(Of melredor.Stock.Stock_Unit_Price)(value) Then
          Throw New DatabaseNotFoundException(String.Format("STOCK_UNIT_PRICE #{0} Does Not Exist In Database [St_Return_To_Supplier_Detail]", value))
        End If
        _Unit = Nothing
        _unitno = value
        PropertyHasChanged("unitno")
      End If
    End Set
  End Property
  ''' <summary>
  ''' Cached Stock_Unit_Price row for unitno, excluded from serialization.
  ''' </summary>
  Private _Unit As melredor.Stock.Stock_Unit_Price = Nothing
  <System.ComponentModel.Browsable(True)> _
  <JsonIgnore()> _
  <System.Runtime.Serialization.IgnoreDataMember()> _
  Public Overridable ReadOnly Property Unit() As melredor.Stock.Stock_Unit_Price
    Get
      If Not _unitno.HasValue Then
        Return Nothing
      Else
        If _Unit Is Nothing Then
          If __AutoLoad Then
            Me.loadUnit()
          Else
            Throw New System.Exception("Attempted to access Unit before calling loadUnit [STOCK_UNIT_PRICE]")
          End If
        End If
        Return _Unit
      End If
    End Get
  End Property
  Public ReadOnly Property unitno_NiceID() As String
    Get
      If Not unitno.HasValue Then Return Nothing
      Dim niceid As Integer? = unitno
      Return niceid.ToString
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
  ''' Loads the Stock_Unit_Price row for unitno under the same rules as loadRts.
  ''' </summary>
  Public Sub loadUnit(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
    Dim dd As MelreDorContext = _ddx
    If dd Is Nothing Then
      If __AutoLoad Then
        Return
      Else
        Throw New System.Exception("_ddx DataContext not set - loadUnit")
      End If
    End If
    If Not _unitno.HasValue Then
      _Unit = Nothing
    Else
      If _Unit Is Nothing OrElse reload OrElse _Unit.__primarykey <> _unitno Then
        If cached Then
          _Unit = dd.LoadCached(Of melredor.Stock.Stock_Unit_Price)(_unitno)
        Else
          _Unit = dd.Load(Of melredor.Stock.Stock_Unit_Price)(_unitno)
        End If
      End If
    End If
  End Sub
  ''' <summary>
  ''' Links a Stock_Unit_Price object and copies its key into unitno, notifying only when the key
  ''' actually differs.
  ''' </summary>
  Public Sub setUnit(ByVal ob As melredor.Stock.Stock_Unit_Price)
    Dim changed As Boolean
    If isloadedUnit() Then
      changed = (Not Unit Is ob)
    Else
      changed = True
    End If
    _Unit = ob
    If ob Is Nothing Then
      _unitno = Nothing
    Else
      If _unitno.HasValue Then
        If _unitno = ob.__primarykey Then
          changed = False
        Else
          _unitno = Convert.ToInt32(ob.__primarykey)
          changed = True
        End If
      Else
        _unitno = Convert.ToInt32(ob.__primarykey)
        changed = True
      End If
    End If
    If changed Then PropertyHasChanged("unitno")
  End Sub

  ''' <summary>
  ''' VAT amount for the line, clamped to precision 12, scale 2 and stored as supplied.
  ''' </summary>
  Private _vat_amount As Decimal
  <System.Runtime.Serialization.DataMember()>
  Public Overridable Property vat_amount() As Decimal
    Get
      Return _vat_amount
    End Get
    Set(ByVal value As Decimal)
      Dim changed As Boolean = False
      If value > Main.MaxValuePrecisionScale(12, 2) Then
        If _ddx Is Nothing OrElse Not _ddx._loading Then
          value = Main.MaxValuePrecisionScale(12, 2)
        End If
      End If
      If value < Main.MinValuePrecisionScale(12, 2) Then
        If _ddx Is Nothing OrElse Not _ddx._loading Then
          value = Main.MinValuePrecisionScale(12, 2)
        End If
      End If
      value = Me.PropertyModify("vat_amount", value)

      If _vat_amount <> value Then
        changed = True
      End If
      If changed = True Then
        _vat_amount = value
        PropertyHasChanged("vat_amount")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Foreign key into C_Vattable from the Common namespace; the same zero-to-Nothing rule and
  ''' existence check apply.
  ''' </summary>
  Private _vatno As Integer?
  <System.Runtime.Serialization.DataMember()>
  Public Overridable Property vatno() As Integer?
    Get
      Return _vatno
    End Get
    Set(ByVal value As Integer?)
      If value = 0 Then value = Nothing
      Dim changed As Boolean = False
      value = Me.PropertyModify("vatno", value)

      If Not value.HasValue Then
        If _vatno.HasValue Then changed = True
      Else
        If Not value.Equals(_vatno) Then changed = True
      End If
      If changed = True Then
        If Not _ddx Is Nothing _
        AndAlso value.HasValue _
        AndAlso (Not _ddx._loading And __checkForeignExists) _
        AndAlso Not _ddx.Exists(Of melredor.Common.C_Vattable)(value) Then
          Throw New DatabaseNotFoundException(String.Format("C_VATTABLE #{0} Does Not Exist In Database [St_Return_To_Supplier_Detail]", value))
        End If
        _Vat = Nothing
        _vatno = value
        PropertyHasChanged("vatno")
      End If
    End Set
  End Property
  ''' <summary>
  ''' Cached C_Vattable row; setting vatno or calling unloadVat empties it.
  ''' </summary>
  Private _Vat As melredor.Common.C_Vattable = Nothing
  <JsonIgnore()> _
  <System.Runtime.Serialization.IgnoreDataMember()> _
  <System.ComponentModel.Browsable(True)> _
  Public Overridable ReadOnly Property Vat() As melredor.Common.C_Vattable
    Get
      If Not _vatno.HasValue Then
        Return Nothing
      Else
        If _Vat Is Nothing Then
          If __AutoLoad Then
            Me.loadVat()
          Else
            Throw New System.Exception("Attempted to access Vat before calling loadVat [C_VATTABLE]")
          End If
        End If
        Return _Vat
      End If
    End Get
  End Property
  Public ReadOnly Property vatno_NiceID() As String
    Get
      If Not vatno.HasValue Then Return Nothing
      Dim niceid As Integer? = vatno
      Return niceid.ToString
    End Get
  End Property
  Public Function isloadedVat() As Boolean
    If _Vat Is Nothing Then Return False
    Return True
  End Function
  Public Sub unloadVat()
    _Vat = Nothing
  End Sub
  ''' <summary>
  ''' Loads the C_Vattable row for vatno; with cached True it goes through the context's LoadCached.
  ''' </summary>
  Public Sub loadVat(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
    Dim dd As MelreDorContext = _ddx
    If dd Is Nothing Then
      If __AutoLoad Then
        Return
      Else
        Throw New System.Exception("_ddx DataContext not set - loadVat")
      End If
    End If
    If Not _vatno.HasValue Then
      _Vat = Nothing
    Else
      If _Vat Is Nothing OrElse reload OrElse _Vat.__primarykey <> _vatno Then
        If cached Then
          _Vat = dd.LoadCached(Of melredor.Common.C_Vattable)(_vatno)
        Else
          _Vat = dd.Load(Of melredor.Common.C_Vattable)(_vatno)
        End If
      End If
    End If
  End Sub
  ''' <summary>
  ''' Sets the VAT entry and vatno together, without checking that the row exists in the database.
  ''' </summary>
  Public Sub setVat(ByVal ob As melredor.Common.C_Vattable)
    Dim changed As Boolean
    If isloadedVat() Then
      changed = (Not Vat Is ob)
    Else
      changed = True
    End If
    _Vat = ob
    If ob Is Nothing Then
      _vatno = Nothing
    Else
      If _vatno.HasValue Then
        If _vatno = ob.__primarykey Then
          changed = False
        Else
          _vatno = Convert.ToInt32(ob.__primarykey)
          changed = True
        End If
      Else
        _vatno = Convert.ToInt32(ob.__primarykey)
        changed = True
      End If
    End If
    If changed Then PropertyHasChanged("vatno")
  End Sub

  ''' <summary>
  ''' Foreign key to the Stock_Warehouse the goods are sent from; 0 means none and is stored as
  ''' Nothing.
  ''' </summary>
  Private _sending_warehouseno As Integer?
  <System.Runtime.Serialization.DataMember()>
  Public Overridable Property sending_warehouseno() As Integer?
    Get
      Return _sending_warehouseno
    End Get
    Set(ByVal value As Integer?)
      If value = 0 Then value = Nothing
      Dim changed As Boolean = False
      value = Me.PropertyModify("sending_warehouseno", value)

      If Not value.HasValue Then
        If _sending_warehouseno.HasValue Then changed = True
      Else
        If Not value.Equals(_sending_warehouseno) Then changed = True
      End If
      If changed = True Then
        If Not _ddx Is Nothing _
        AndAlso value.HasValue _
        AndAlso (Not _ddx._loading And __checkForeignExists) _
        AndAlso Not _ddx.Exists(Of melredor.Stock.Stock_Warehouse)(value) Then
          Throw New DatabaseNotFoundException(String.Format("STOCK_WAREHOUSE #{0} Does Not Exist In Database [St_Return_To_Supplier_Detail]", value))
        End If
        _Sending_Warehouse = Nothing
        _sending_warehouseno = value
        PropertyHasChanged("sending_warehouseno")
      End If
    End Set
  End Property
  ''' <summary>
  ''' Cached Stock_Warehouse object for sending_warehouseno.
  ''' </summary>
  Private _Sending_Warehouse As melredor.Stock.Stock_Warehouse = Nothing
  <System.Runtime.Serialization.IgnoreDataMember()> _
  <System.ComponentModel.Browsable(True)> _
  <JsonIgnore()> _
  Public Overridable ReadOnly Property Sending_Warehouse() As melredor.Stock.Stock_Warehouse
    Get
      If Not _sending_warehouseno.HasValue Then
        Return Nothing
      Else
        If _Sending_Warehouse Is Nothing Then
          If __AutoLoad Then
            Me.loadSending_Warehouse()
          Else
            Throw New System.Exception("Attempted to access Sending_Warehouse before calling loadSending_Warehouse [STOCK_WAREHOUSE]")
          End If
        End If
        Return _Sending_Warehouse
      End If
    End Get
  End Property
  Public ReadOnly Property sending_warehouseno_NiceID() As String
    Get
      If Not sending_warehouseno.HasValue Then Return Nothing
      Dim niceid As Integer? = sending_warehouseno
      Return niceid.ToString
    End Get
  End Property
  Public Function isloadedSending_Warehouse() As Boolean
    If _Sending_Warehouse Is Nothing Then Return False
    Return True
  End Function
  Public Sub unloadSending_Warehouse()
    _Sending_Warehouse = Nothing
  End Sub
  ''' <summary>
  ''' Loads the sending warehouse for sending_warehouseno; a cleared key also clears the cache.
  ''' </summary>
  Public Sub loadSending_Warehouse(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
    Dim dd As MelreDorContext = _ddx
    If dd Is Nothing Then
      If __AutoLoad Then
        Return
      Else
        Throw New System.Exception("_ddx DataContext not set - loadSending_Warehouse")
      End If
    End If
    If Not _sending_warehouseno.HasValue Then
      _Sending_Warehouse = Nothing
    Else
      If _Sending_Warehouse Is Nothing OrElse reload OrElse _Sending_Warehouse.__primarykey <> _sending_warehouseno Then
        If cached Then
          _Sending_Warehouse = dd.LoadCached(Of melredor.Stock.Stock_Warehouse)(_sending_warehouseno)
        Else
          _Sending_Warehouse = dd.Load(Of melredor.Stock.Stock_Warehouse)(_sending_warehouseno)
        End If
      End If
    End If
  End Sub
  ''' <summary>
  ''' Links a warehouse object and copies its key into sending_warehouseno; notification uses the
  ''' key column name.
  ''' </summary>
  Public Sub setSending_Warehouse(ByVal ob As melredor.Stock.Stock_Warehouse)
    Dim changed As Boolean
    If isloadedSending_Warehouse() Then
      changed = (Not Sending_Warehouse Is ob)
    Else
      changed = True
    End If
    _Sending_Warehouse = ob
    If ob Is Nothing Then
      _sending_warehouseno = Nothing
    Else
      If _sending_warehouseno.HasValue Then
        If _sending_warehouseno = ob.__primarykey Then
          changed = False
        Else
          _sending_warehouseno = Convert.ToInt32(ob.__primarykey)
          changed = True
        End If
      Else
        _sending_warehouseno = Convert.ToInt32(ob.__primarykey)
        changed = True
      End If
    End If
    If changed Then PropertyHasChanged("sending_warehouseno")
  End Sub

  ''' <summary>
  ''' Free-text lot reference, limited to 255 characters; it is separate from the lotno key, and
  ''' nothing here keeps the two in step.
  ''' </summary>
  Private _lot_reference As String
  <System.Runtime.Serialization.DataMember()>
  Public Overridable Property lot_reference() As String
    Get
      Return _lot_reference
    End Get
    Set(ByVal value As String)
      Dim changed As Boolean = False
      ' Worked example: a 300-character value is cut to its first 255 characters and always counts
      ' as a change.
      If Not value Is Nothing AndAlso value.Length > 255 Then
        value = value.Substring(0, 255)
        changed = True
      End If
      value = Me.PropertyModify("lot_reference", value)

      If value Is Nothing Then
        If Not _lot_reference Is Nothing Then changed = True
      Else
        If Not value.Equals(_lot_reference) Then
          changed = True
        End If
      End If
      If changed = True Then
        _lot_reference = value
        PropertyHasChanged("lot_reference")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Foreign key to Stock_Lot; existence is checked only when a context is set, no load is running
  ''' and __checkForeignExists is on.
  ''' </summary>
  Private _lotno As Integer?
  <System.Runtime.Serialization.DataMember()>
  Public Overridable Property lotno() As Integer?
    Get
      Return _lotno
    End Get
    Set(ByVal value As Integer?)
      If value = 0 Then value = Nothing
      Dim changed As Boolean = False
      value = Me.PropertyModify("lotno", value)

      If Not value.HasValue Then
        If _lotno.HasValue Then changed = True
      Else
        If Not value.Equals(_lotno) Then changed = True
      End If
      If changed = True Then
        If Not _ddx Is Nothing _
        AndAlso value.HasValue _
        AndAlso (Not _ddx._loading And __checkForeignExists) _
        AndAlso Not _ddx.Exists(Of melredor.Stock.Stock_Lot)(value) Then
          Throw New DatabaseNotFoundException(String.Format("STOCK_LOT #{0} Does Not Exist In Database [St_Return_To_Supplier_Detail]", value))
        End If
        _Lot = Nothing
        _lotno = value
        PropertyHasChanged("lotno")
      End If
    End Set
  End Property
  ''' <summary>
  ''' Cached Stock_Lot row, excluded from both serializers.
  ''' </summary>
  Private _Lot As melredor.Stock.Stock_Lot = Nothing
  <System.Runtime.Serialization.IgnoreDataMember()> _
  <System.ComponentModel.Browsable(True)> _
  <JsonIgnore()> _
  Public Overridable ReadOnly Property Lot() As melredor.Stock.Stock_Lot
    Get
      If Not _lotno.HasValue Then
        Return Nothing
      Else
        If _Lot Is Nothing Then
          If __AutoLoad Then
            Me.loadLot()
          Else
            Throw New System.Exception("Attempted to access Lot before calling loadLot [STOCK_LOT]")
          End If
        End If
        Return _Lot
      End If
    End Get
  End Property
  Public ReadOnly Property lotno_NiceID() As String
    Get
      If Not lotno.HasValue Then Return Nothing
      Dim niceid As Integer? = lotno
      Return niceid.ToString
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
  ''' Fetches the Stock_Lot row for lotno under the same reload and cached options as the other
  ''' loaders.
  ''' </summary>
  Public Sub loadLot(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
    Dim dd As MelreDorContext = _ddx
    If dd Is Nothing Then
      If __AutoLoad Then
        Return
      Else
        Throw New System.Exception("_ddx DataContext not set - loadLot")
      End If
    End If
    If Not _lotno.HasValue Then
      _Lot = Nothing
    Else
      If _Lot Is Nothing OrElse reload OrElse _Lot.__primarykey <> _lotno Then
        If cached Then
          _Lot = dd.LoadCached(Of melredor.Stock.Stock_Lot)(_lotno)
        Else
          _Lot = dd.Load(Of melredor.Stock.Stock_Lot)(_lotno)
        End If
      End If
    End If
  End Sub
  ''' <summary>
  ''' Sets Lot and lotno together; passing an object whose key matches the current lotno swaps the
  ''' cached object without notifying.
  ''' </summary>
  Public Sub setLot(ByVal ob As melredor.Stock.Stock_Lot)
    Dim changed As Boolean
    If isloadedLot() Then
      changed = (Not Lot Is ob)
    Else
      changed = True
    End If
    _Lot = ob
    If ob Is Nothing Then
      _lotno = Nothing
    Else
      If _lotno.HasValue Then
        If _lotno = ob.__primarykey Then
          changed = False
        Else
          _lotno = Convert.ToInt32(ob.__primarykey)
          changed = True
        End If
      Else
        _lotno = Convert.ToInt32(ob.__primarykey)
        changed = True
      End If
    End If
    If changed Then PropertyHasChanged("lotno")
  End Sub

  ''' <summary>
  ''' Quantity already moved, bounded by precision 12, scale 2, a narrower range than the 18, 6 used
  ''' by quantity.
  ''' </summary>
  Private _quantity_moved As Decimal
  <System.Runtime.Serialization.DataMember()>
  Public Overridable Property quantity_moved() As Decimal
    Get
      Return _quantity_moved
    End Get
    Set(ByVal value As Decimal)
      Dim changed As Boolean = False
      If value > Main.MaxValuePrecisionScale(12, 2) Then
        If _ddx Is Nothing OrElse Not _ddx._loading Then
          value = Main.MaxValuePrecisionScale(12, 2)
        End If
      End If
      If value < Main.MinValuePrecisionScale(12, 2) Then
        If _ddx Is Nothing OrElse Not _ddx._loading Then
          value = Main.MinValuePrecisionScale(12, 2)
        End If
      End If
      value = Me.PropertyModify("quantity_moved", value)

      If _quantity_moved <> value Then
        changed = True
      End If
      If changed = True Then
        _quantity_moved = value
        PropertyHasChanged("quantity_moved")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Foreign key to a Glaccount in the GL namespace; 0 is stored as Nothing and missing accounts
  ''' are rejected when checking is active.
  ''' </summary>
  Private _accountno_stock As Integer?
  <System.Runtime.Serialization.DataMember()>
  Public Overridable Property accountno_stock() As Integer?
    Get
      Return _accountno_stock
    End Get
    Set(ByVal value As Integer?)
      If value = 0 Then value = Nothing
      Dim changed As Boolean = False
      value = Me.PropertyModify("accountno_stock", value)

      If Not value.HasValue Then
        If _accountno_stock.HasValue Then changed = True
      Else
        If Not value.Equals(_accountno_stock) Then changed = True
      End If
      If changed = True Then
        If Not _ddx Is Nothing _
        AndAlso value.HasValue _
        AndAlso (Not _ddx._loading And __checkForeignExists) _
        AndAlso Not _ddx.Exists(Of melredor.GL.Glaccount)(value) Then
          Throw New DatabaseNotFoundException(String.Format("GLACCOUNT #{0} Does Not Exist In Database [St_Return_To_Supplier_Detail]", value))
        End If
        _Account_Stock = Nothing
        _accountno_stock = value
        PropertyHasChanged("accountno_stock")
      End If
    End Set
  End Property
  ''' <summary>
  ''' Cached Glaccount for accountno_stock, cleared whenever the key changes through its setter.
  ''' </summary>
  Private _Account_Stock As melredor.GL.Glaccount = Nothing
  <System.Runtime.Serialization.IgnoreDataMember()> _
  <JsonIgnore()> _
  <System.ComponentModel.Browsable(True)> _
  Public Overridable ReadOnly Property Account_Stock() As melredor.GL.Glaccount
    Get
      If Not _accountno_stock.HasValue Then
        Return Nothing
      Else
        If _Account_Stock Is Nothing Then
          If __AutoLoad Then
            Me.loadAccount_Stock()
          Else
            Throw New System.Exception("Attempted to access Account_Stock before calling loadAccount_Stock [GLACCOUNT]")
          End If
        End If
        Return _Account_Stock
      End If
    End Get
  End Property
  Public ReadOnly Property accountno_stock_NiceID() As String
    Get
      If Not accountno_stock.HasValue Then Return Nothing
      Dim niceid As Integer? = accountno_stock
      Return niceid.ToString
    End Get
  End Property
  Public Function isloadedAccount_Stock() As Boolean
    If _Account_Stock Is Nothing Then Return False
    Return True
  End Function
  Public Sub unloadAccount_Stock()
    _Account_Stock = Nothing
  End Sub
  ''' <summary>
  ''' Loads the Glaccount for accountno_stock; without a context it returns quietly in autoload mode
  ''' and throws otherwise.
  ''' </summary>
  Public Sub loadAccount_Stock(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
    Dim dd As MelreDorContext = _ddx
    If dd Is Nothing Then
      If __AutoLoad Then
        Return
      Else
        Throw New System.Exception("_ddx DataContext not set - loadAccount_Stock")
      End If
    End If
    If Not _accountno_stock.HasValue Then
      _Account_Stock = Nothing
    Else
      If _Account_Stock Is Nothing OrElse reload OrElse _Account_Stock.__primarykey <> _accountno_stock Then
        If cached Then
          _Account_Stock = dd.LoadCached(Of melredor.GL.Glaccount)(_accountno_stock)
        Else
          _Account_Stock = dd.Load(Of melredor.GL.Glaccount)(_accountno_stock)
        End If
      End If
    End If
  End Sub
  ''' <summary>
  ''' Links a Glaccount object and writes its key into accountno_stock, notifying under that column
  ''' name.
  ''' </summary>
  Public Sub setAccount_Stock(ByVal ob As melredor.GL.Glaccount)
    Dim changed As Boolean
    If isloadedAccount_Stock() Then
      changed = (Not Account_Stock Is ob)
    Else
      changed = True
    End If
    _Account_Stock = ob
    If ob Is Nothing Then
      _accountno_stock = Nothing
    Else
      If _accountno_stock.HasValue Then
        If _accountno_stock = ob.__primarykey Then
          changed = False
        Else
          _accountno_stock = Convert.ToInt32(ob.__primarykey)
          changed = True
        End If
      Else
        _accountno_stock = Convert.ToInt32(ob.__primarykey)
        changed = True
      End If
    End If
    If changed Then PropertyHasChanged("accountno_stock")
  End Sub


  ''' <summary>
  ''' Builds the name-to-type map used to sanitize incoming dictionaries: the 21 column names with
  ''' their types, plus the eight navigation names. It is rebuilt on every call, and 21 is only the
  ''' initial capacity, so the dictionary grows to hold all 29 entries.
  ''' </summary>
  Private Shared Function _Fields() As Dictionary(Of String, Type)
    Dim dict As New Dictionary(Of String, Type)(21)
      dict.Add("rtsdetailno", GetType(Integer))
      dict.Add("costprice", GetType(Decimal))
      dict.Add("description", GetType(String))
      dict.Add("discount_amount", GetType(Decimal))
      dict.Add("discount_perc", GetType(Decimal))
      dict.Add("line_total_exc", GetType(Decimal))
      dict.Add("line_total_inc", GetType(Decimal))
      dict.Add("quantity", GetType(Decimal))
      dict.Add("rtsno", GetType(Integer?))
      ' Navigation names are mapped to the same Integer? type as their key columns, not to the
      ' related entity types.
      dict.Add("Rts", GetType(Integer?))
      dict.Add("grvdetailno", GetType(Integer?))
      dict.Add("Grvdetail", GetType(Integer?))
      dict.Add("stockno", GetType(Integer?))
      dict.Add("Stock", GetType(Integer?))
      dict.Add("unit_price_exc", GetType(Decimal))
      dict.Add("unit_price_inc", GetType(Decimal))
      dict.Add("unitno", GetType(Integer?))
      dict.Add("Unit", GetType(Integer?))
      dict.Add("vat_amount", GetType(Decimal))
      dict.Add("vatno", GetType(Integer?))
      dict.Add("Vat", GetType(Integer?))
      dict.Add("sending_warehouseno", GetType(Integer?))
      dict.Add("Sending_Warehouse", GetType(Integer?))
      dict.Add("lot_reference", GetType(String))
      dict.Add("lotno", GetType(Integer?))
      dict.Add("Lot", GetType(Integer?))
      dict.Add("quantity_moved", GetType(Decimal))
      dict.Add("accountno_stock", GetType(Integer?))
      dict.Add("Account_Stock", GetType(Integer?))
    Return dict
  End Function
  ''' <summary>
  ''' Delegates to DDbase.SanitizeDictionary with this table's field map; _FromDictionary reads the
  ''' result instead of the raw input when sanitize is True.
  ''' </summary>
  Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, object)) As Dictionary(Of String, object)
    Return DDbase.SanitizeDictionary(_Fields(), dict)
  End Function
  ''' <summary>
  ''' Fills backing fields straight from a name/value dictionary and bypasses the setters: there is
  ''' no clamping, truncation, PropertyModify, foreign-key check or PropertyHasChanged, and cached
  ''' related objects are not cleared when a key changes.
  ''' </summary>
  Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, object), Optional ByVal sanitize As Boolean = False)
    If sanitize Then dict = _SanitizeDictionary(dict)
    Dim tempob As Object = Nothing
    ' A missing name leaves the field as it was, and DBNull.Value sets it to Nothing, which
    ' becomes 0 for the Integer and Decimal fields and stays Nothing for strings and nullable
    ' keys.
    If dict.TryGetValue("rtsdetailno", tempob) Then
      If tempob Is DBNull.Value Then
        _rtsdetailno = Nothing
      Else
        ' CType converts the boxed value; if the conversion throws, fields assigned earlier in
        ' this method keep their new values and later ones are not read.
        _rtsdetailno = CType(tempob, Integer)
      End If
    End If
    If dict.TryGetValue("costprice", tempob) Then
      If tempob Is DBNull.Value Then
        _costprice = Nothing
      Else
        _costprice = CType(tempob, Decimal)
      End If
    End If
    If dict.TryGetValue("description", tempob) Then
      If tempob Is DBNull.Value Then
        _description = Nothing
      Else
        ' The description is taken whole; the 150-character limit in the setter is not applied
        ' here.
        _description = CType(tempob, String)
      End If
    End If
    If dict.TryGetValue("discount_amount", tempob) Then
      If tempob Is DBNull.Value Then
        _discount_amount = Nothing
      Else
        _discount_amount = CType(tempob, Decimal)
      End If
    End If
    If dict.TryGetValue("discount_perc", tempob) Then
      If tempob Is DBNull.Value Then
        _discount_perc = Nothing
      Else
        _discount_perc = CType(tempob, Decimal)
      End If
    End If
    If dict.TryGetValue("line_total_exc", tempob) Then
      If tempob Is DBNull.Value Then
        _line_total_exc = Nothing
      Else
        _line_total_exc = CType(tempob, Decimal)
      End If
    End If
    If dict.TryGetValue("line_total_inc", tempob) Then
      If tempob Is DBNull.Value Then
        _line_total_inc = Nothing
      Else
        _line_total_inc = CType(tempob, Decimal)
      End If
    End If
    If dict.TryGetValue("quantity", tempob) Then
      If tempob Is DBNull.Value Then
        _quantity = Nothing
      Else
        _quantity = CType(tempob, Decimal)
      End If
    End If
    If dict.TryGetValue("rtsno", tempob) Then
      If tempob Is DBNull.Value Then
        _rtsno = Nothing
      Else
        ' Unlike the rtsno setter, a 0 read here is stored as 0 rather than turned into Nothing.
        _rtsno = CType(tempob, Integer?)
      End If
    End If
    If dict.TryGetValue("grvdetailno", tempob) Then
      If tempob Is DBNull.Value Then
        _grvdetailno = Nothing
      Else
        _grvdetailno = CType(tempob, Integer?)
      End If
    End If
    If dict.TryGetValue("stockno", tempob) Then
      If tempob Is DBNull.Value Then
        _stockno = Nothing
      Else
        _stockno = CType(tempob, Integer?)
      End If
    End If
    If dict.TryGetValue("unit_price_exc", tempob) Then
      If tempob Is DBNull.Value Then
        _unit_price_exc = Nothing
      Else
        _unit_price_exc = CType(tempob, Decimal)
      End If
    End If
    If dict.TryGetValue("unit_price_inc", tempob) Then
      If tempob Is DBNull.Value Then
        _unit_price_inc = Nothing
      Else
        _unit_price_inc = CType(tempob, Decimal)
      End If
    End If
    If dict.TryGetValue("unitno", tempob) Then
      If tempob Is DBNull.Value Then
        _unitno = Nothing
      Else
        _unitno = CType(tempob, Integer?)
      End If
    End If
    If dict.TryGetValue("vat_amount", tempob) Then
      If tempob Is DBNull.Value Then
        _vat_amount = Nothing
      Else
        _vat_amount = CType(tempob, Decimal)
      End If
    End If
    If dict.TryGetValue("vatno", tempob) Then
      If tempob Is DBNull.Value Then
        _vatno = Nothing
      Else
        _vatno = CType(tempob, Integer?)
      End If
    End If
    If dict.TryGetValue("sending_warehouseno", tempob) Then
      If tempob Is DBNull.Value Then
        _sending_warehouseno = Nothing
      Else
        _sending_warehouseno = CType(tempob, Integer?)
      End If
    End If
    If dict.TryGetValue("lot_reference", tempob) Then
      If tempob Is DBNull.Value Then
        _lot_reference = Nothing
      Else
        _lot_reference = CType(tempob, String)
      End If
    End If
    If dict.TryGetValue("lotno", tempob) Then
      If tempob Is DBNull.Value Then
        _lotno = Nothing
      Else
        _lotno = CType(tempob, Integer?)
      End If
    End If
    If dict.TryGetValue("quantity_moved", tempob) Then
      If tempob Is DBNull.Value Then
        _quantity_moved = Nothing
      Else
        _quantity_moved = CType(tempob, Decimal)
      End If
    End If
    If dict.TryGetValue("accountno_stock", tempob) Then
      If tempob Is DBNull.Value Then
        _accountno_stock = Nothing
      Else
        _accountno_stock = CType(tempob, Integer?)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Exports the 21 column fields under the same names that _FromDictionary reads, so the two
  ''' round-trip. Navigation objects are left out, and empty nullable keys are stored as Nothing,
  ''' not DBNull.Value.
  ''' </summary>
  Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
    Dim dict As New Dictionary(Of String, Object)(21)
      dict.Add("rtsdetailno", _rtsdetailno)
      dict.Add("costprice", _costprice)
      dict.Add("description", _description)
      dict.Add("discount_amount", _discount_amount)
      dict.Add("discount_perc", _discount_perc)
      dict.Add("line_total_exc", _line_total_exc)
      dict.Add("line_total_inc", _line_total_inc)
      dict.Add("quantity", _quantity)
      dict.Add("rtsno", _rtsno)
      dict.Add("grvdetailno", _grvdetailno)
      dict.Add("stockno", _stockno)
      dict.Add("unit_price_exc", _unit_price_exc)
      dict.Add("unit_price_inc", _unit_price_inc)
      dict.Add("unitno", _unitno)
      dict.Add("vat_amount", _vat_amount)
      dict.Add("vatno", _vatno)
      dict.Add("sending_warehouseno", _sending_warehouseno)
      dict.Add("lot_reference", _lot_reference)
      dict.Add("lotno", _lotno)
      dict.Add("quantity_moved", _quantity_moved)
      dict.Add("accountno_stock", _accountno_stock)
    Return dict
  End Function


  ''' <summary>
  ''' Reads one row from an open data reader; colidx maps column names to ordinals, and columns
  ''' absent from it are skipped, leaving those fields unchanged. Like _FromDictionary, it writes
  ''' fields directly and raises no notifications.
  ''' </summary>
  Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
    Dim i As Integer = 0
    If colidx.TryGetValue("rtsdetailno", i) Then
      If reader.IsDBNull(i) Then
        _rtsdetailno = Nothing
      Else
        ' Key and foreign-key columns are read with GetInt32, and this code does no conversion of
        ' its own.
        _rtsdetailno = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("costprice", i) Then
      If reader.IsDBNull(i) Then
        _costprice = Nothing
      Else
        ' Decimals are capped only from above with Math.Min; a value below the minimum is stored
        ' as read, whereas the setters clamp both ends.
        _costprice = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2))
      End If
    End If
    If colidx.TryGetValue("description", i) Then
      If reader.IsDBNull(i) Then
        _description = Nothing
      Else
        ' Strings are stored whole; the setter's 150-character limit does not apply on read.
        _description = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("discount_amount", i) Then
      If reader.IsDBNull(i) Then
        _discount_amount = Nothing
      Else
        _discount_amount = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2))
      End If
    End If
    If colidx.TryGetValue("discount_perc", i) Then
      If reader.IsDBNull(i) Then
        _discount_perc = Nothing
      Else
        _discount_perc = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 4))
      End If
    End If
    If colidx.TryGetValue("line_total_exc", i) Then
      If reader.IsDBNull(i) Then
        _line_total_exc = Nothing
      Else
        _line_total_exc = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2))
      End If
    End If
    If colidx.TryGetValue("line_total_inc", i) Then
      If reader.IsDBNull(i) Then
        _line_total_inc = Nothing
      Else
        _line_total_inc = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2))
      End If
    End If
    If colidx.TryGetValue("quantity", i) Then
      If reader.IsDBNull(i) Then
        _quantity = Nothing
      Else
        ' Quantity uses the 18, 6 bound, matching its setter.
        _quantity = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(18, 6))
      End If
    End If
    If colidx.TryGetValue("rtsno", i) Then
      If reader.IsDBNull(i) Then
        _rtsno = Nothing
      Else
        ' A key of 0 from the database stays 0 here; only the setter maps 0 to Nothing.
        _rtsno = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("grvdetailno", i) Then
      If reader.IsDBNull(i) Then
        _grvdetailno = Nothing
      Else
        _grvdetailno = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("stockno", i) Then
      If reader.IsDBNull(i) Then
        _stockno = Nothing
      Else
        _stockno = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("unit_price_exc", i) Then
      If reader.IsDBNull(i) Then
        _unit_price_exc = Nothing
      Else
        _unit_price_exc = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2))
      End If
    End If
    If colidx.TryGetValue("unit_price_inc", i) Then
      If reader.IsDBNull(i) Then
        _unit_price_inc = Nothing
      Else
        _unit_price_inc = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2))
      End If
    End If
    If colidx.TryGetValue("unitno", i) Then
      If reader.IsDBNull(i) Then
        _unitno = Nothing
      Else
        _unitno = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("vat_amount", i) Then
      If reader.IsDBNull(i) Then
        _vat_amount = Nothing
      Else
        _vat_amount = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2))
      End If
    End If
    If colidx.TryGetValue("vatno", i) Then
      If reader.IsDBNull(i) Then
        _vatno = Nothing
      Else
        _vatno = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("sending_warehouseno", i) Then
      If reader.IsDBNull(i) Then
        _sending_warehouseno = Nothing
      Else
        _sending_warehouseno = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("lot_reference", i) Then
      If reader.IsDBNull(i) Then
        _lot_reference = Nothing
      Else
        ' lot_reference is not truncated to 255 characters on read.
        _lot_reference = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("lotno", i) Then
      If reader.IsDBNull(i) Then
        _lotno = Nothing
      Else
        _lotno = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("quantity_moved", i) Then
      If reader.IsDBNull(i) Then
        _quantity_moved = Nothing
      Else
        ' quantity_moved is capped with the 12, 2 maximum, as in its setter.
        _quantity_moved = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2))
      End If
    End If
    If colidx.TryGetValue("accountno_stock", i) Then
      If reader.IsDBNull(i) Then
        _accountno_stock = Nothing
      Else
        ' The last column read; the cached Account_Stock object is left as it was, even if the key
        ' just changed.
        _accountno_stock = reader.GetInt32(i)
      End If
    End If
  End Sub

End Class
End Namespace
