' Maps one row of the ST_GOODS_RECEIVING_DETAIL table onto a serializable object. Its property
' setters clamp decimals to the column precision, cut strings to the column length, turn a foreign
' key of 0 into null, and raise PropertyHasChanged only when the stored value really changes. Each
' foreign key has a backing number plus a cached related object. The related object is filled
' lazily through a load method on the data context in _ddx, dropped when the key changes, and
' replaced together with the key by the matching set method. Rows come in through _FromSQLReader
' or _FromDictionary, which write the backing fields directly and so skip clamping, notifications
' and existence checks. Rows go out through _ToDictionary.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Newtonsoft.Json
Imports melredor.Stock
Namespace DD.Stock

''' <summary>
''' The DataContract attribute makes data-contract serialization opt-in. Column properties carry
''' DataMember, while the key plumbing and the related-object properties carry IgnoreDataMember, and
''' the latter also carry JsonIgnore. Serialized output therefore holds key numbers, not loaded
''' related rows.
''' </summary>
<DataContract()> _
<Serializable()> _
Public Class St_Goods_Receiving_Detail
  Inherits DDbase


  ''' <summary>
  ''' Overrides the base member that supplies the table name; it must match the database table and
  ''' is the same for every instance.
  ''' </summary>
  <IgnoreDataMember>
  Public Overrides ReadOnly Property __table As String
    Get
      Return "ST_GOODS_RECEIVING_DETAIL"
    End Get
  End Property

  ''' <summary>
  ''' Generic key accessor required by DDbase; it reads and writes through grvdetailno, so
  ''' base-class code never needs the concrete property name.
  ''' </summary>
  <IgnoreDataMember>
  Public Overrides Property __primarykey As Object
    Get
      Return Me.grvdetailno
    End Get
    Set(value As Object)
      ' Assigning an Object to the Integer property converts at run time; a value that cannot
      ' become an Integer throws, and a real change raises PropertyHasChanged through the
      ' grvdetailno setter.
      Me.grvdetailno = value
    End Set
  End Property

  <IgnoreDataMember>
  Public Overrides ReadOnly Property __pkcolname As String
    Get
      ' Column name of the primary key; it has to match the "grvdetailno" key used in _Fields,
      ' _FromDictionary, _ToDictionary and _FromSQLReader.
      Return "grvdetailno"
    End Get
  End Property

  Public ReadOnly Property grvdetailno_NiceID As String
    Get
      ' Display text of the key; a key still at its default of 0 yields "0", never Nothing.
      Return Me.grvdetailno.ToString
    End Get
  End Property
  ''' <summary>
  ''' (PK, not NULL) A unique counter within St_Goods_Receiving_Detail.
  ''' </summary>
  <DataMember()>
  Public Overridable Property grvdetailno As Integer
    Get
      Return _grvdetailno
    End Get
    Set(ByVal value As Integer)
      Dim newrecord = False
      ' PropertyModify runs before the comparison, so the value it returns, not the one passed in,
      ' is what gets compared and stored. The key has no range check and 0 stays 0, unlike the
      ' nullable foreign keys further down.
      value = Me.PropertyModify("grvdetailno", value)

      ' Setting the current value again is not a change and raises no notification.
      If _grvdetailno <> value Then newrecord = True

      If newrecord Then
        ' The field is written before PropertyHasChanged so listeners read the new value.
        Me._grvdetailno = value
        Me.PropertyHasChanged("grvdetailno")
      End If
    End Set
  End Property
  ''' <summary>
  ''' Written directly by _FromDictionary and _FromSQLReader, which therefore never raise a
  ''' notification for the key.
  ''' </summary>
  Private _grvdetailno As Integer

  
  ''' <summary>
  ''' (Decimal, Maximum of (12,2)) Cost Price
  ''' </summary>
  <DataMember()>
  Public Overridable Property costprice As Decimal
    Get
      Return _costprice
    End Get
    Set(ByVal value As Decimal)
      Dim newrecord = False
      ' While the attached context reports _loading, an out-of-range value is kept as supplied so
      ' stored data comes through unchanged. Otherwise, including when no context is attached at
      ' all, anything above MaxValuePrecisionScale(12, 2) is pulled down to that maximum.
      If value > MaxValuePrecisionScale(12, 2) Then
        If Not (_ddx Is Nothing) AndAlso (_ddx._loading) Then
          'do nothing
        Else
          value = MaxValuePrecisionScale(12, 2)
        End If
      End If
      ' Same rule at the lower end, so outside loading the value handed to PropertyModify lies
      ' between MinValuePrecisionScale(12, 2) and MaxValuePrecisionScale(12, 2). Setting a value 5
      ' above the maximum stores the maximum, and a notification fires only if the field did not
      ' already hold it.
      If value < MinValuePrecisionScale(12, 2) Then
        If Not (_ddx Is Nothing) AndAlso (_ddx._loading) Then
          'do nothing
        Else
          value = MinValuePrecisionScale(12, 2)
        End If
      End If
      ' PropertyModify receives the clamped value, and whatever it returns is not clamped again.
      value = Me.PropertyModify("costprice", value)
      ' Decimal comparison is numeric, so 1.5 and 1.50 are equal and a change of scale alone
      ' raises nothing.
      If _costprice <> value Then newrecord = True

      If newrecord Then
        Me._costprice = value
        Me.PropertyHasChanged("costprice")
      End If
    End Set
  End Property
  ''' <summary>
  ''' _FromDictionary writes this without any bound, and _FromSQLReader applies only the upper one.
  ''' </summary>
  Private _costprice As Decimal

  
  ''' <summary>
  ''' (Decimal, Maximum of (12,2)) Courier Cost via Supplier
  ''' </summary>
  <DataMember()>
  Public Overridable Property courier_cost As Decimal
    Get
      Return _courier_cost
    End Get
    Set(ByVal value As Decimal)
      Dim newrecord = False
      ' Clamped exactly like costprice: skipped while the context is loading, applied otherwise,
      ' at both ends, for precision 12 and scale 2.
      If value > MaxValuePrecisionScale(12, 2) Then
        If Not (_ddx Is Nothing) AndAlso (_ddx._loading) Then
          'do nothing
        Else
          value = MaxValuePrecisionScale(12, 2)
        End If
      End If
      If value < MinValuePrecisionScale(12, 2) Then
        If Not (_ddx Is Nothing) AndAlso (_ddx._loading) Then
          'do nothing
        Else
          value = MinValuePrecisionScale(12, 2)
        End If
      End If
      ' The change test uses the value returned by PropertyModify, so a hook that maps the input
      ' back to the stored value suppresses the notification.
      value = Me.PropertyModify("courier_cost", value)
      If _courier_cost <> value Then newrecord = True

      If newrecord Then
        Me._courier_cost = value
        Me.PropertyHasChanged("courier_cost")
      End If
    End Set
  End Property
  ''' <summary>
  ''' Backing field shared with the dictionary and reader mappings, which bypass this setter
  ''' entirely.
  ''' </summary>
  Private _courier_cost As Decimal

  
  ''' <summary>
  ''' (Nullable, NtVarChar(150)) Line Specifc Descripton
  ''' </summary>
  <DataMember()>
  Public Overridable Property description As String
    Get
      Return _description
    End Get
    Set(ByVal value As String)
      Dim newrecord = False
      ' Text longer than 150 characters is cut to its first 150, so a 160-character string keeps
      ' characters 0 to 149. newrecord is forced true here, so a notification fires even when the
      ' cut text equals what is already stored.
      If (Not value Is Nothing AndAlso value.Length > 150) Then
        value = value.Substring(0, 150)
        newrecord = True
      End If
      ' PropertyModify runs after the cut, so the length of what it returns is not checked again.
      value = Me.PropertyModify("description", value)
      ' Null over null is no change; null over any text, including an empty string, counts as a
      ' change.
      If value Is Nothing Then
        If _description IsNot Nothing Then newrecord = True
      ElseIf Not value.Equals(_description) Then
        newrecord = True
      End If

      If newrecord Then
        Me._description = value
        Me.PropertyHasChanged("description")
      End If
    End Set
  End Property
  ''' <summary>
  ''' May hold Nothing; _FromSQLReader and _FromDictionary store database text as is, without the
  ''' 150-character cut.
  ''' </summary>
  Private _description As String

  
  ''' <summary>
  ''' (Decimal, Maximum of (12,2)) Discount Amount per Line
  ''' </summary>
  <DataMember()>
  Public Overridable Property discount_amount As Decimal
    Get
      Return _discount_amount
    End Get
    Set(ByVal value As Decimal)
      Dim newrecord = False
      ' Clamped to precision 12, scale 2 unless the context is loading, by the same two-step test
      ' as costprice.
      If value > MaxValuePrecisionScale(12, 2) Then
        If Not (_ddx Is Nothing) AndAlso (_ddx._loading) Then
          'do nothing
        Else
          value = MaxValuePrecisionScale(12, 2)
        End If
      End If
      If value < MinValuePrecisionScale(12, 2) Then
        If Not (_ddx Is Nothing) AndAlso (_ddx._loading) Then
          'do nothing
        Else
          value = MinValuePrecisionScale(12, 2)
        End If
      End If
      ' Compared after PropertyModify; an unchanged amount raises no notification.
      value = Me.PropertyModify("discount_amount", value)
      If _discount_amount <> value Then newrecord = True

      If newrecord Then
        Me._discount_amount = value
        Me.PropertyHasChanged("discount_amount")
      End If
    End Set
  End Property
  Private _discount_amount As Decimal

  
  ''' <summary>
  ''' (Decimal, Maximum of (12,2)) Discount Vat Amount per Line
  ''' </summary>
  <DataMember()>
  Public Overridable Property discount_amount_vat As Decimal
    Get
      Return _discount_amount_vat
    End Get
    Set(ByVal value As Decimal)
      Dim newrecord = False
      ' Same bounds and loading exemption as the other scale-2 amounts.
      If value > MaxValuePrecisionScale(12, 2) Then
        If Not (_ddx Is Nothing) AndAlso (_ddx._loading) Then
          'do nothing
        Else
          value = MaxValuePrecisionScale(12, 2)
        End If
      End If
      If value < MinValuePrecisionScale(12, 2) Then
        If Not (_ddx Is Nothing) AndAlso (_ddx._loading) Then
          'do nothing
        Else
          value = MinValuePrecisionScale(12, 2)
        End If
      End If
      ' Only a value that differs from the stored one after PropertyModify is written and
      ' announced.
      value = Me.PropertyModify("discount_amount_vat", value)
      If _discount_amount_vat <> value Then newrecord = True

      If newrecord Then
        Me._discount_amount_vat = value
        Me.PropertyHasChanged("discount_amount_vat")
      End If
    End Set
  End Property
  Private _discount_amount_vat As Decimal

  
  ''' <summary>
  ''' (Decimal, Maximum of (12,2)) Total Discount RANDS Amount Per Line
  ''' </summary>
  <DataMember()>
  Public Overridable Property discount_amount_line As Decimal
    Get
      Return _discount_amount_line
    End Get
    Set(ByVal value As Decimal)
      Dim newrecord = False
      ' Precision 12, scale 2 bounds again; values out of range are kept only while the context is
      ' loading.
      If value > MaxValuePrecisionScale(12, 2) Then
        If Not (_ddx Is Nothing) AndAlso (_ddx._loading) Then
          'do nothing
        Else
          value = MaxValuePrecisionScale(12, 2)
        End If
      End If
      If value < MinValuePrecisionScale(12, 2) Then
        If Not (_ddx Is Nothing) AndAlso (_ddx._loading) Then
          'do nothing
        Else
          value = MinValuePrecisionScale(12, 2)
        End If
      End If
      ' Change detection works as for the other amounts: numeric comparison after PropertyModify.
      value = Me.PropertyModify("discount_amount_line", value)
      If _discount_amount_line <> value Then newrecord = True

      If newrecord Then
        Me._discount_amount_line = value
        Me.PropertyHasChanged("discount_amount_line")
      End If
    End Set
  End Property
  Private _discount_amount_line As Decimal

  
  ''' <summary>
  ''' (Decimal, Maximum of (12,2)) Discount Amount per Line Including Vat
  ''' </summary>
  <DataMember()>
  Public Overridable Property discount_amount_line_incl As Decimal
    Get
      Return _discount_amount_line_incl
    End Get
    Set(ByVal value As Decimal)
      Dim newrecord = False
      ' Same clamping as the other line amounts; outside loading the stored value never leaves the
      ' scale-2 range before PropertyModify.
      If value > MaxValuePrecisionScale(12, 2) Then
        If Not (_ddx Is Nothing) AndAlso (_ddx._loading) Then
          'do nothing
        Else
          value = MaxValuePrecisionScale(12, 2)
        End If
      End If
      If value < MinValuePrecisionScale(12, 2) Then
        If Not (_ddx Is Nothing) AndAlso (_ddx._loading) Then
          'do nothing
        Else
          value = MinValuePrecisionScale(12, 2)
        End If
      End If
      ' PropertyModify may still alter the clamped value before the comparison below.
      value = Me.PropertyModify("discount_amount_line_incl", value)
      If _discount_amount_line_incl <> value Then newrecord = True

      If newrecord Then
        Me._discount_amount_line_incl = value
        Me.PropertyHasChanged("discount_amount_line_incl")
      End If
    End Set
  End Property
  Private _discount_amount_line_incl As Decimal

  
  ''' <summary>
  ''' (Decimal, Maximum of (12,4)) Total Discount Percent Amount Per Line
  ''' </summary>
  <DataMember()>
  Public Overridable Property discount_perc As Decimal
    Get
      Return _discount_perc
    End Get
    Set(ByVal value As Decimal)
      Dim newrecord = False
      ' This field uses precision 12, scale 4, the only decimal here with four places. Its limits
      ' come from MaxValuePrecisionScale(12, 4) and MinValuePrecisionScale(12, 4) rather than the
      ' scale-2 pair used by the amounts.
      If value > MaxValuePrecisionScale(12, 4) Then
        If Not (_ddx Is Nothing) AndAlso (_ddx._loading) Then
          'do nothing
        Else
          value = MaxValuePrecisionScale(12, 4)
        End If
      End If
      ' The lower bound also uses scale 4, so a negative value beyond it is raised to
      ' MinValuePrecisionScale(12, 4) unless the context is loading.
      If value < MinValuePrecisionScale(12, 4) Then
        If Not (_ddx Is Nothing) AndAlso (_ddx._loading) Then
          'do nothing
        Else
          value = MinValuePrecisionScale(12, 4)
        End If
      End If
      value = Me.PropertyModify("discount_perc", value)
      If _discount_perc <> value Then newrecord = True

      If newrecord Then
        Me._discount_perc = value
        Me.PropertyHasChanged("discount_perc")
      End If
    End Set
  End Property
  ''' <summary>
  ''' _FromSQLReader caps this with the scale-4 maximum too, keeping both entry paths on the same
  ''' upper limit.
  ''' </summary>
  Private _discount_perc As Decimal

  
  ''' <summary>
  ''' (FK, Nullable) Unique Reference To St_Goods_Received
  ''' </summary>
  <DataMember()>
  Public Overridable Property grvno As Integer?
    Get
      Return _grvno
    End Get
    Set(ByVal value As Integer?)
      ' A key of 0 means no reference. Comparing Nothing with 0 yields Nothing, which If treats as
      ' false, so Nothing stays Nothing while 0 becomes Nothing.
      If value = 0 Then value = Nothing
      Dim newrecord = False
      value = Me.PropertyModify("grvno", value)
      ' A null key differs from the stored one only if the stored key has a value; otherwise
      ' Equals compares the two numbers.
      If Not value.HasValue Then
        If _grvno IsNot Nothing Then newrecord = True
      ElseIf Not value.Equals(_grvno) Then
        newrecord = True
      End If

      If newrecord Then
        'check foreign exists
        If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not (_ddx._loading) And __checkForeignExists) Then
          If Not _ddx.Exists(Of melredor.Stock.St_Goods_Receiving)(value) Then
            ' Thrown before any field is touched, so a rejected key leaves the old key, the cached
            ' object and the change state as they were.
            Throw New DatabaseNotFoundException(String.Format("ST_GOODS_RECEIVING #{0} Does Not Exist In Database [St_Goods_Receiving_Detail]", value))
          End If
        End If
        ' The cached row belonged to the old key, so it is dropped first; the next Grv access or
        ' loadGrv fetches the row for the new key.
        Me._Grv = Nothing
        Me._grvno = value
        Me.PropertyHasChanged("grvno")
      End If
    End Set
  End Property
  Private _grvno As Integer?

  ''' <summary>
  ''' Cached related row for _grvno. Nothing here means not loaded yet, which is not the same as no
  ''' reference; the key field decides that.
  ''' </summary>
  Private _Grv As melredor.Stock.St_Goods_Receiving = Nothing
  ''' <summary>
  ''' (FK, Nullable) Unique Reference Grv To St_Goods_Received 
  '''  Object may not have been loaded yet
  ''' </summary>
  <Browsable(True), IgnoreDataMember, JsonIgnore>
  Public Overridable ReadOnly Property Grv() As melredor.Stock.St_Goods_Receiving
    Get
      ' No key means no related row, so Nothing is returned without touching the context.
      If Not _grvno.HasValue Then Return Nothing
      If _Grv Is Nothing Then
        ' With __AutoLoad on, the first access loads through loadGrv. If _ddx is missing, loadGrv
        ' returns quietly, so this getter can still return Nothing for a non-null key.
        If (__AutoLoad) Then
          loadGrv()
        Else
          ' Without auto-load, callers must fill the cache through loadGrv or setGrv before
          ' reading this property.
          Throw New Exception("Attempted to access Grv before calling loadGrv [ST_GOODS_RECEIVING]")
        End If
      End If
      ' Once cached, the object is returned as is, even if a direct field write has since changed
      ' _grvno; only loadGrv compares the cached key with the current one.
      Return _Grv
    End Get
  End Property
  Public ReadOnly Property grvno_NiceID As String
    Get
      ' Null key gives Nothing; otherwise the number as text, so 7 gives "7".
      If Not grvno.HasValue Then Return Nothing
      Return grvno.ToString
    End Get
  End Property
  ''' <summary>
  ''' Reports only whether an object is cached; it does not check that the object's key still
  ''' matches _grvno.
  ''' </summary>
  Public Function isloadedGrv() As Boolean
    If _Grv Is Nothing Then Return False
    Return True
  End Function
  ''' <summary>
  ''' Drops the cached row without touching _grvno, so the next access or loadGrv fetches it again.
  ''' </summary>
  Public Sub unloadGrv()
    _Grv = Nothing
  End Sub
  ''' <summary>
  ''' Loads the St_Goods_Receiving row whose key is _grvno into the cache. reload forces a fetch
  ''' even when a matching row is cached, and cached routes the fetch through the context's
  ''' LoadCached instead of Load.
  ''' </summary>
  Public Sub loadGrv(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
    ' A local of the same name shadows the field, so the rest of the method works with one
    ' reference taken at entry.
    Dim _ddx = Me._ddx
    If _ddx Is Nothing Then
      ' Without a context, auto-load mode gives up silently and leaves any cached object as it
      ' was; otherwise the call throws, because there is nothing to load from.
      If __AutoLoad Then
        Return
      Else
        'If this happens, make sure you set the _ddx when you created the object
        ' objectname._ddx = [mydatacontext object]
        '''then call [Me].Save(ddx)
        Throw New Exception("_ddx DataContext not set - loadGrv")
      End If
    End If
    ' A null key clears the cache instead of loading.
    If Not _grvno.HasValue Then
      _Grv = Nothing
      Exit Sub
    End If
    ' With an object cached and no reload request, the fetch is skipped only while that object's
    ' key still equals _grvno.
    If (_Grv IsNot Nothing) Then
      If (reload) Then
        'pass
      Else
        ' __primarykey is an Object and _grvno an Integer?, so the comparison is resolved at run
        ' time. A mismatch, for example after _FromSQLReader rewrote the key from 4 to 9 while row
        ' 4 stayed cached, falls through to a fresh load.
        If (_Grv Is Nothing) OrElse (_Grv.__primarykey <> _grvno) Then
          'pass - something else must have updated it - could be brittle and dangerous
        Else
          Exit Sub
        End If
      End If
    End If
    ' Whatever LoadCached or Load returns replaces the cache.
    If cached Then
      _Grv = _ddx.LoadCached(Of melredor.Stock.St_Goods_Receiving)(_grvno)
    Else
      _Grv = _ddx.Load(Of melredor.Stock.St_Goods_Receiving)(_grvno)
    End If
  End Sub
  
  ''' <summary>
  ''' (FK, Nullable) Unique Reference From St_Goods_Received 
  ''' </summary>
  Public Sub setGrv(ob As melredor.Stock.St_Goods_Receiving)
    ' Change detection starts here. It is false only when the very same instance is already
    ' cached. Reading Grv cannot start a load at this point, because isloadedGrv has just
    ' confirmed the cache is filled.
    Dim newrecord As Boolean
    If Me.isloadedGrv Then
      If Not (Grv Is ob) Then
        newrecord = True
      else
        newrecord=False
      End If
    else
      newrecord=True
    End If
    ' The object is cached before the key is settled, so a later Grv read returns it without a
    ' database trip.
    _Grv=ob
    ' Clearing always raises a notification, even when the key was already null, because newrecord
    ' is true for any cache that did not already hold this exact Nothing.
    If ob Is Nothing Then
      _grvno=Nothing
    Else
      ' If the key already equals the object's __primarykey, the notification is suppressed even
      ' when a different instance replaced the cache. Example: key 12 and a new object whose key
      ' is 12 give no notification.
      If Me._grvno.HasValue AndAlso (Me._grvno = [ob].__primarykey) Then
        newrecord = False
      Else
        ' The key is copied with Convert.ToInt32, bypassing the grvno setter. PropertyModify, the
        ' zero-to-null rule and the existence check do not run here, so an object whose key is 0
        ' sets _grvno to 0 rather than Nothing.
        _grvno = Convert.ToInt32([ob].__primarykey)
        newrecord=true
      End If
    End If
    ' The notification names the key column, not the Grv property, matching what the grvno setter
    ' raises.
    If newrecord Then Me.PropertyHasChanged("grvno")
  End Sub
  
  
  ''' <summary>
  ''' (Decimal, Maximum of (12,2)) Line Total Excluding Vat 
  ''' </summary>
  <DataMember()>
  Public Overridable Property line_total_exc As Decimal
    Get
      Return _line_total_exc
    End Get
    Set(ByVal value As Decimal)
      Dim newrecord = False
      ' Same clamping pattern: bounds of precision 12, scale 2 enforced unless the context is
      ' loading.
      If value > MaxValuePrecisionScale(12, 2) Then
        If Not (_ddx Is Nothing) AndAlso (_ddx._loading) Then
          'do nothing
        Else
          value = MaxValuePrecisionScale(12, 2)
        End If
      End If
      If value < MinValuePrecisionScale(12, 2) Then
        If Not (_ddx Is Nothing) AndAlso (_ddx._loading) Then
          'do nothing
        Else
          value = MinValuePrecisionScale(12, 2)
        End If
      End If
      ' Stored and announced only when the post-PropertyModify value differs from the current
      ' total.
      value = Me.PropertyModify("line_total_exc", value)
      If _line_total_exc <> value Then newrecord = True

      If newrecord Then
        Me._line_total_exc = value
        Me.PropertyHasChanged("line_total_exc")
      End If
    End Set
  End Property
  Private _line_total_exc As Decimal

  
  ''' <summary>
  ''' (Decimal, Maximum of (12,2)) Line Total Including Vat
  ''' </summary>
  <DataMember()>
  Public Overridable Property line_total_inc As Decimal
    Get
      Return _line_total_inc
    End Get
    Set(ByVal value As Decimal)
      Dim newrecord = False
      ' Clamped like line_total_exc; a value loaded while _loading is true can sit outside the
      ' range until the next ordinary assignment.
      If value > MaxValuePrecisionScale(12, 2) Then
        If Not (_ddx Is Nothing) AndAlso (_ddx._loading) Then
          'do nothing
        Else
          value = MaxValuePrecisionScale(12, 2)
        End If
      End If
      If value < MinValuePrecisionScale(12, 2) Then
        If Not (_ddx Is Nothing) AndAlso (_ddx._loading) Then
          'do nothing
        Else
          value = MinValuePrecisionScale(12, 2)
        End If
      End If
      ' Numeric comparison, so re-setting the same total with different trailing zeros raises
      ' nothing.
      value = Me.PropertyModify("line_total_inc", value)
      If _line_total_inc <> value Then newrecord = True

      If newrecord Then
        Me._line_total_inc = value
        Me.PropertyHasChanged("line_total_inc")
      End If
    End Set
  End Property
  Private _line_total_inc As Decimal

  
  ''' <summary>
  ''' (FK, Nullable) Unique Reference To St_Order_Detail
  ''' </summary>
  <DataMember()>
  Public Overridable Property orderdetailno As Integer?
    Get
      Return _orderdetailno
    End Get
    Set(ByVal value As Integer?)
      ' Same zero-to-null rule as grvno: 0 and Nothing both mean no order line.
      If value = 0 Then value = Nothing
      Dim newrecord = False
      value = Me.PropertyModify("orderdetailno", value)
      If Not value.HasValue Then
        If _orderdetailno IsNot Nothing Then newrecord = True
      ElseIf Not value.Equals(_orderdetailno) Then
        newrecord = True
      End If

      If newrecord Then
        'check foreign exists
        If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not (_ddx._loading) And __checkForeignExists) Then
          If Not _ddx.Exists(Of melredor.Stock.St_Order_Detail)(value) Then
            Throw New DatabaseNotFoundException(String.Format("ST_ORDER_DETAIL #{0} Does Not Exist In Database [St_Goods_Receiving_Detail]", value))
          End If
        End If
        ' Drops the cached order line so the next access fetches the one matching the new key.
        Me._Orderdetail = Nothing
        Me._orderdetailno = value
        Me.PropertyHasChanged("orderdetailno")
      End If
    End Set
  End Property
  Private _orderdetailno As Integer?

  ''' <summary>
  ''' Cache for the order line; filled by loadOrderdetail or setOrderdetail and emptied whenever
  ''' orderdetailno really changes.
  ''' </summary>
  Private _Orderdetail As melredor.Stock.St_Order_Detail = Nothing
  ''' <summary>
  ''' (FK, Nullable) Unique Reference Orderdetail To St_Order_Detail 
  '''  Object may not have been loaded yet
  ''' </summary>
  <Browsable(True), JsonIgnore, IgnoreDataMember>
  Public Overridable ReadOnly Property Orderdetail() As melredor.Stock.St_Order_Detail
    Get
      If Not _orderdetailno.HasValue Then Return Nothing
      ' Lazy load on first access when __AutoLoad is on; otherwise loadOrderdetail or
      ' setOrderdetail must come first, or this throws.
      If _Orderdetail Is Nothing Then
        If (__AutoLoad) Then
          loadOrderdetail()
        Else
          Throw New Exception("Attempted to access Orderdetail before calling loadOrderdetail [ST_ORDER_DETAIL]")
        End If
      End If
      Return _Orderdetail
    End Get
  End Property
  Public ReadOnly Property orderdetailno_NiceID As String
    Get
      If Not orderdetailno.HasValue Then Return Nothing
      Return orderdetailno.ToString
    End Get
  End Property
  ''' <summary>
  ''' True as soon as any object is cached, whether or not its key matches orderdetailno.
  ''' </summary>
  Public Function isloadedOrderdetail() As Boolean
    If _Orderdetail Is Nothing Then Return False
    Return True
  End Function
  Public Sub unloadOrderdetail()
    _Orderdetail = Nothing
  End Sub
  ''' <summary>
  ''' Same steps as loadGrv: no context, null key, matching cached key, then a fetch through Load or
  ''' LoadCached.
  ''' </summary>
  Public Sub loadOrderdetail(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
    Dim _ddx = Me._ddx
    If _ddx Is Nothing Then
      If __AutoLoad Then
        Return
      Else
        'If this happens, make sure you set the _ddx when you created the object
        ' objectname._ddx = [mydatacontext object]
        '''then call [Me].Save(ddx)
        Throw New Exception("_ddx DataContext not set - loadOrderdetail")
      End If
    End If
    If Not _orderdetailno.HasValue Then
      _Orderdetail = Nothing
      Exit Sub
    End If
    If (_Orderdetail IsNot Nothing) Then
      If (reload) Then
        'pass
      Else
        ' A cached order line whose key no longer equals _orderdetailno is refetched; one that
        ' still matches is kept unless reload was passed.
        If (_Orderdetail Is Nothing) OrElse (_Orderdetail.__primarykey <> _orderdetailno) Then
          'pass - something else must have updated it - could be brittle and dangerous
        Else
          Exit Sub
        End If
      End If
    End If
    If cached Then
      _Orderdetail = _ddx.LoadCached(Of melredor.Stock.St_Order_Detail)(_orderdetailno)
    Else
      _Orderdetail = _ddx.Load(Of melredor.Stock.St_Order_Detail)(_orderdetailno)
    End If
  End Sub
  
  ''' <summary>
  ''' (FK, Nullable) Unique Reference From St_Order_Detail 
  ''' </summary>
  Public Sub setOrderdetail(ob As melredor.Stock.St_Order_Detail)
    Dim newrecord As Boolean
    ' Starts as a change unless this exact instance is already cached.
    If Me.isloadedOrderdetail Then
      If Not (Orderdetail Is ob) Then
        newrecord = True
      else
        newrecord=False
      End If
    else
      newrecord=True
    End If
    _Orderdetail=ob
    If ob Is Nothing Then
      _orderdetailno=Nothing
    Else
      ' A matching key suppresses the notification even if the cached instance was swapped.
      If Me._orderdetailno.HasValue AndAlso (Me._orderdetailno = [ob].__primarykey) Then
        newrecord = False
      Else
        ' Writes the key directly, so the St_Order_Detail existence check and PropertyModify do
        ' not run for it.
        _orderdetailno = Convert.ToInt32([ob].__primarykey)
        newrecord=true
      End If
    End If
    If newrecord Then Me.PropertyHasChanged("orderdetailno")
  End Sub
  
  
  ''' <summary>
  ''' (Decimal, Maximum of (18,6)) Quantity Arrived
  ''' </summary>
  <DataMember()>
  Public Overridable Property quantity_arrived As Decimal
    Get
      Return _quantity_arrived
    End Get
    Set(ByVal value As Decimal)
      Dim newrecord = False
      ' Quantities use precision 18, scale 6, so both bounds come from MaxValuePrecisionScale(18,
      ' 6) and MinValuePrecisionScale(18, 6); the loading exemption is the same as for the
      ' amounts.
      If value > MaxValuePrecisionScale(18, 6) Then
        If Not (_ddx Is Nothing) AndAlso (_ddx._loading) Then
          'do nothing
        Else
          value = MaxValuePrecisionScale(18, 6)
        End If
      End If
      If value < MinValuePrecisionScale(18, 6) Then
        If Not (_ddx Is Nothing) AndAlso (_ddx._loading) Then
          'do nothing
        Else
          value = MinValuePrecisionScale(18, 6)
        End If
      End If
      ' Compared numerically after PropertyModify; a fractional change in the sixth place still
      ' counts as a change.
      value = Me.PropertyModify("quantity_arrived", value)
      If _quantity_arrived <> value Then newrecord = True

      If newrecord Then
        Me._quantity_arrived = value
        Me.PropertyHasChanged("quantity_arrived")
      End If
    End Set
  End Property
  Private _quantity_arrived As Decimal

  
  ''' <summary>
  ''' (Decimal, Maximum of (18,6)) Quantity Expected
  ''' </summary>
  <DataMember()>
  Public Overridable Property quantity_expected As Decimal
    Get
      Return _quantity_expected
    End Get
    Set(ByVal value As Decimal)
      Dim newrecord = False
      ' Same 18,6 bounds as quantity_arrived, applied at both ends unless the context is loading.
      If value > MaxValuePrecisionScale(18, 6) Then
        If Not (_ddx Is Nothing) AndAlso (_ddx._loading) Then
          'do nothing
        Else
          value = MaxValuePrecisionScale(18, 6)
        End If
      End If
      If value < MinValuePrecisionScale(18, 6) Then
        If Not (_ddx Is Nothing) AndAlso (_ddx._loading) Then
          'do nothing
        Else
          value = MinValuePrecisionScale(18, 6)
        End If
      End If
      ' Only a real change reaches the field and PropertyHasChanged.
      value = Me.PropertyModify("quantity_expected", value)
      If _quantity_expected <> value Then newrecord = True

      If newrecord Then
        Me._quantity_expected = value
        Me.PropertyHasChanged("quantity_expected")
      End If
    End Set
  End Property
  Private _quantity_expected As Decimal

  
  ''' <summary>
  ''' (FK, Nullable) Unique Reference To Stock Master
  ''' </summary>
  <DataMember()>
  Public Overridable Property stockno As Integer?
    Get
      Return _stockno
    End Get
    Set(ByVal value As Integer?)
      ' A stock key of 0 is stored as Nothing, so it never reaches the existence check.
      If value = 0 Then value = Nothing
      Dim newrecord = False
      value = Me.PropertyModify("stockno", value)
      If Not value.HasValue Then
        If _stockno IsNot Nothing Then newrecord = True
      ElseIf Not value.Equals(_stockno) Then
        newrecord = True
      End If

      If newrecord Then
        'check foreign exists
        If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not (_ddx._loading) And __checkForeignExists) Then
          If Not _ddx.Exists(Of melredor.Stock.Stmaster)(value) Then
            Throw New DatabaseNotFoundException(String.Format("STMASTER #{0} Does Not Exist In Database [St_Goods_Receiving_Detail]", value))
          End If
        End If
        ' The cached stock row is dropped before the key is replaced, so Stock never returns a row
        ' for the old key after this setter.
        Me._Stock = Nothing
        Me._stockno = value
        Me.PropertyHasChanged("stockno")
      End If
    End Set
  End Property
  Private _stockno As Integer?

  Private _Stock As melredor.Stock.Stmaster = Nothing
  ''' <summary>
  ''' (FK, Nullable) Unique Reference Stock To Stock Master 
  '''  Object may not have been loaded yet
  ''' </summary>
  <Browsable(True), IgnoreDataMember, JsonIgnore>
  Public Overridable ReadOnly Property Stock() As melredor.Stock.Stmaster
    Get
      If Not _stockno.HasValue Then Return Nothing
      ' With auto-load off, reading Stock before loadStock or setStock throws; with it on, the row
      ' is fetched once and then reused.
      If _Stock Is Nothing Then
        If (__AutoLoad) Then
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
      If Not stockno.HasValue Then Return Nothing
      Return stockno.ToString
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
  ''' Loads the Stmaster row for _stockno into the cache, skipping the fetch when a row with the
  ''' same key is already cached and reload is false.
  ''' </summary>
  Public Sub loadStock(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
    Dim _ddx = Me._ddx
    If _ddx Is Nothing Then
      If __AutoLoad Then
        Return
      Else
        'If this happens, make sure you set the _ddx when you created the object
        ' objectname._ddx = [mydatacontext object]
        '''then call [Me].Save(ddx)
        Throw New Exception("_ddx DataContext not set - loadStock")
      End If
    End If
    If Not _stockno.HasValue Then
      _Stock = Nothing
      Exit Sub
    End If
    If (_Stock IsNot Nothing) Then
      If (reload) Then
        'pass
      Else
        ' A cached row whose key differs from _stockno, as after _FromDictionary rewrote the key,
        ' is replaced by a fresh fetch.
        If (_Stock Is Nothing) OrElse (_Stock.__primarykey <> _stockno) Then
          'pass - something else must have updated it - could be brittle and dangerous
        Else
          Exit Sub
        End If
      End If
    End If
    If cached Then
      _Stock = _ddx.LoadCached(Of melredor.Stock.Stmaster)(_stockno)
    Else
      _Stock = _ddx.Load(Of melredor.Stock.Stmaster)(_stockno)
    End If
  End Sub
  
  ''' <summary>
  ''' (FK, Nullable) Unique Reference From Stock Master 
  ''' </summary>
  Public Sub setStock(ob As melredor.Stock.Stmaster)
    Dim newrecord As Boolean
    ' newrecord is false only when the same Stmaster instance is already cached.
    If Me.isloadedStock Then
      If Not (Stock Is ob) Then
        newrecord = True
      else
        newrecord=False
      End If
    else
      newrecord=True
    End If
    _Stock=ob
    ' Passing Nothing clears both the cache and _stockno and always notifies.
    If ob Is Nothing Then
      _stockno=Nothing
    Else
      If Me._stockno.HasValue AndAlso (Me._stockno = [ob].__primarykey) Then
        newrecord = False
      Else
        ' Converts the object's key with Convert.ToInt32 and stores it directly, skipping the
        ' stockno setter's rules.
        _stockno = Convert.ToInt32([ob].__primarykey)
        newrecord=true
      End If
    End If
    If newrecord Then Me.PropertyHasChanged("stockno")
  End Sub
  
  
  ''' <summary>
  ''' (Decimal, Not Null, Maximum of (12,2)) Unit Price From Stock Unit Price
  ''' </summary>
  <DataMember()>
  Public Overridable Property unit_price_exc As Decimal
    Get
      Return _unit_price_exc
    End Get
    Set(ByVal value As Decimal)
      Dim newrecord = False
      ' The column is documented as not null, and a Decimal cannot hold Nothing; _FromDictionary
      ' and _FromSQLReader turn a database null into 0.
      If value > MaxValuePrecisionScale(12, 2) Then
        If Not (_ddx Is Nothing) AndAlso (_ddx._loading) Then
          'do nothing
        Else
          value = MaxValuePrecisionScale(12, 2)
        End If
      End If
      If value < MinValuePrecisionScale(12, 2) Then
        If Not (_ddx Is Nothing) AndAlso (_ddx._loading) Then
          'do nothing
        Else
          value = MinValuePrecisionScale(12, 2)
        End If
      End If
      ' PropertyModify gets the clamped price; only a different result is stored and announced.
      value = Me.PropertyModify("unit_price_exc", value)
      If _unit_price_exc <> value Then newrecord = True

      If newrecord Then
        Me._unit_price_exc = value
        Me.PropertyHasChanged("unit_price_exc")
      End If
    End Set
  End Property
  Private _unit_price_exc As Decimal

  
  ''' <summary>
  ''' (Decimal, Not Null, Maximum of (12,2)) Unit Price Inclusive of Vat
  ''' </summary>
  <DataMember()>
  Public Overridable Property unit_price_inc As Decimal
    Get
      Return _unit_price_inc
    End Get
    Set(ByVal value As Decimal)
      Dim newrecord = False
      ' Clamped to precision 12, scale 2 at both ends outside loading, like unit_price_exc.
      If value > MaxValuePrecisionScale(12, 2) Then
        If Not (_ddx Is Nothing) AndAlso (_ddx._loading) Then
          'do nothing
        Else
          value = MaxValuePrecisionScale(12, 2)
        End If
      End If
      If value < MinValuePrecisionScale(12, 2) Then
        If Not (_ddx Is Nothing) AndAlso (_ddx._loading) Then
          'do nothing
        Else
          value = MinValuePrecisionScale(12, 2)
        End If
      End If
      ' Change test after PropertyModify, numeric, so equal values with different scale raise
      ' nothing.
      value = Me.PropertyModify("unit_price_inc", value)
      If _unit_price_inc <> value Then newrecord = True

      If newrecord Then
        Me._unit_price_inc = value
        Me.PropertyHasChanged("unit_price_inc")
      End If
    End Set
  End Property
  Private _unit_price_inc As Decimal

  
  ''' <summary>
  ''' (FK, Nullable) Unique Reference To Stock Unit Price
  ''' </summary>
  <DataMember()>
  Public Overridable Property unitno As Integer?
    Get
      Return _unitno
    End Get
    Set(ByVal value As Integer?)
      ' Unit key of 0 becomes Nothing before PropertyModify and the comparison.
      If value = 0 Then value = Nothing
      Dim newrecord = False
      value = Me.PropertyModify("unitno", value)
      If Not value.HasValue Then
        If _unitno IsNot Nothing Then newrecord = True
      ElseIf Not value.Equals(_unitno) Then
        newrecord = True
      End If

      If newrecord Then
        'check foreign exists
        If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not (_ddx._loading) And __checkForeignExists) Then
          If Not _ddx.Exists(Of melredor.Stock.Stock_Unit_Price)(value) Then
            Throw New DatabaseNotFoundException(String.Format("STOCK_UNIT_PRICE #{0} Does Not Exist In Database [St_Goods_Receiving_Detail]", value))
          End If
        End If
        ' The cached unit is dropped so it cannot outlive the key it was loaded for.
        Me._Unit = Nothing
        Me._unitno = value
        Me.PropertyHasChanged("unitno")
      End If
    End Set
  End Property
  Private _unitno As Integer?

  Private _Unit As melredor.Stock.Stock_Unit_Price = Nothing
  ''' <summary>
  ''' (FK, Nullable) Unique Reference Unit To Stock Unit Price 
  '''  Object may not have been loaded yet
  ''' </summary>
  <JsonIgnore, IgnoreDataMember, Browsable(True)>
  Public Overridable ReadOnly Property Unit() As melredor.Stock.Stock_Unit_Price
    Get
      If Not _unitno.HasValue Then Return Nothing
      ' First access loads through loadUnit when __AutoLoad is on; without it, the cache must
      ' already be filled or this throws.
      If _Unit Is Nothing Then
        If (__AutoLoad) Then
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
      Return unitno.ToString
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
  ''' Same load steps as the other relations, fetching a Stock_Unit_Price by _unitno.
  ''' </summary>
  Public Sub loadUnit(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
    Dim _ddx = Me._ddx
    If _ddx Is Nothing Then
      If __AutoLoad Then
        Return
      Else
        'If this happens, make sure you set the _ddx when you created the object
        ' objectname._ddx = [mydatacontext object]
        '''then call [Me].Save(ddx)
        Throw New Exception("_ddx DataContext not set - loadUnit")
      End If
    End If
    If Not _unitno.HasValue Then
      _Unit = Nothing
      Exit Sub
    End If
    If (_Unit IsNot Nothing) Then
      If (reload) Then
        'pass
      Else
        ' Refetches only when the cached unit's key differs from _unitno; a matching cached unit
        ' is kept unless reload is requested.
        If (_Unit Is Nothing) OrElse (_Unit.__primarykey <> _unitno) Then
          'pass - something else must have updated it - could be brittle and dangerous
        Else
          Exit Sub
        End If
      End If
    End If
    If cached Then
      _Unit = _ddx.LoadCached(Of melredor.Stock.Stock_Unit_Price)(_unitno)
    Else
      _Unit = _ddx.Load(Of melredor.Stock.Stock_Unit_Price)(_unitno)
    End If
  End Sub
  
  ''' <summary>
  ''' (FK, Nullable) Unique Reference From Stock Unit Price 
  ''' </summary>
  Public Sub setUnit(ob As melredor.Stock.Stock_Unit_Price)
    Dim newrecord As Boolean
    ' Change unless this exact Stock_Unit_Price instance is already cached.
    If Me.isloadedUnit Then
      If Not (Unit Is ob) Then
        newrecord = True
      else
        newrecord=False
      End If
    else
      newrecord=True
    End If
    _Unit=ob
    If ob Is Nothing Then
      _unitno=Nothing
    Else
      ' Same key means no notification even for a new instance.
      If Me._unitno.HasValue AndAlso (Me._unitno = [ob].__primarykey) Then
        newrecord = False
      Else
        ' Direct key write, so PropertyModify and the existence check are skipped.
        _unitno = Convert.ToInt32([ob].__primarykey)
        newrecord=true
      End If
    End If
    If newrecord Then Me.PropertyHasChanged("unitno")
  End Sub
  
  
  ''' <summary>
  ''' (Decimal, Maximum of (12,2)) Vat Amount
  ''' </summary>
  <DataMember()>
  Public Overridable Property vat_amount As Decimal
    Get
      Return _vat_amount
    End Get
    Set(ByVal value As Decimal)
      Dim newrecord = False
      ' VAT amount bounded by precision 12, scale 2 unless the context is loading.
      If value > MaxValuePrecisionScale(12, 2) Then
        If Not (_ddx Is Nothing) AndAlso (_ddx._loading) Then
          'do nothing
        Else
          value = MaxValuePrecisionScale(12, 2)
        End If
      End If
      If value < MinValuePrecisionScale(12, 2) Then
        If Not (_ddx Is Nothing) AndAlso (_ddx._loading) Then
          'do nothing
        Else
          value = MinValuePrecisionScale(12, 2)
        End If
      End If
      ' PropertyModify's result decides whether anything changes.
      value = Me.PropertyModify("vat_amount", value)
      If _vat_amount <> value Then newrecord = True

      If newrecord Then
        Me._vat_amount = value
        Me.PropertyHasChanged("vat_amount")
      End If
    End Set
  End Property
  Private _vat_amount As Decimal

  
  ''' <summary>
  ''' (FK, Nullable) Unique Reference To Vat Table
  ''' </summary>
  <DataMember()>
  Public Overridable Property vatno As Integer?
    Get
      Return _vatno
    End Get
    Set(ByVal value As Integer?)
      ' A VAT key of 0 is treated as no VAT reference and stored as Nothing.
      If value = 0 Then value = Nothing
      Dim newrecord = False
      value = Me.PropertyModify("vatno", value)
      If Not value.HasValue Then
        If _vatno IsNot Nothing Then newrecord = True
      ElseIf Not value.Equals(_vatno) Then
        newrecord = True
      End If

      If newrecord Then
        'check foreign exists
        If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not (_ddx._loading) And __checkForeignExists) Then
          If Not _ddx.Exists(Of melredor.Common.C_Vattable)(value) Then
            Throw New DatabaseNotFoundException(String.Format("C_VATTABLE #{0} Does Not Exist In Database [St_Goods_Receiving_Detail]", value))
          End If
        End If
        ' Clears the cached VAT row so Vat reloads for the new key.
        Me._Vat = Nothing
        Me._vatno = value
        Me.PropertyHasChanged("vatno")
      End If
    End Set
  End Property
  Private _vatno As Integer?

  Private _Vat As melredor.Common.C_Vattable = Nothing
  ''' <summary>
  ''' (FK, Nullable) Unique Reference Vat To Vat Table 
  '''  Object may not have been loaded yet
  ''' </summary>
  <Browsable(True), IgnoreDataMember, JsonIgnore>
  Public Overridable ReadOnly Property Vat() As melredor.Common.C_Vattable
    Get
      If Not _vatno.HasValue Then Return Nothing
      ' Lazy load on first access with __AutoLoad; otherwise loadVat or setVat must run first.
      If _Vat Is Nothing Then
        If (__AutoLoad) Then
          loadVat()
        Else
          Throw New Exception("Attempted to access Vat before calling loadVat [C_VATTABLE]")
        End If
      End If
      Return _Vat
    End Get
  End Property
  Public ReadOnly Property vatno_NiceID As String
    Get
      If Not vatno.HasValue Then Return Nothing
      Return vatno.ToString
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
  ''' Loads the C_Vattable row for _vatno, from LoadCached when cached is true and from Load
  ''' otherwise.
  ''' </summary>
  Public Sub loadVat(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
    Dim _ddx = Me._ddx
    If _ddx Is Nothing Then
      If __AutoLoad Then
        Return
      Else
        'If this happens, make sure you set the _ddx when you created the object
        ' objectname._ddx = [mydatacontext object]
        '''then call [Me].Save(ddx)
        Throw New Exception("_ddx DataContext not set - loadVat")
      End If
    End If
    If Not _vatno.HasValue Then
      _Vat = Nothing
      Exit Sub
    End If
    If (_Vat IsNot Nothing) Then
      If (reload) Then
        'pass
      Else
        ' A cached VAT row with a different key from _vatno is refetched; a matching one is kept
        ' unless reload is passed.
        If (_Vat Is Nothing) OrElse (_Vat.__primarykey <> _vatno) Then
          'pass - something else must have updated it - could be brittle and dangerous
        Else
          Exit Sub
        End If
      End If
    End If
    If cached Then
      _Vat = _ddx.LoadCached(Of melredor.Common.C_Vattable)(_vatno)
    Else
      _Vat = _ddx.Load(Of melredor.Common.C_Vattable)(_vatno)
    End If
  End Sub
  
  ''' <summary>
  ''' (FK, Nullable) Unique Reference From Vat Table 
  ''' </summary>
  Public Sub setVat(ob As melredor.Common.C_Vattable)
    Dim newrecord As Boolean
    ' Change unless this very instance is already cached.
    If Me.isloadedVat Then
      If Not (Vat Is ob) Then
        newrecord = True
      else
        newrecord=False
      End If
    else
      newrecord=True
    End If
    _Vat=ob
    If ob Is Nothing Then
      _vatno=Nothing
    Else
      ' If _vatno already equals the object's key, no notification is raised.
      If Me._vatno.HasValue AndAlso (Me._vatno = [ob].__primarykey) Then
        newrecord = False
      Else
        ' Direct write bypasses the vatno setter, so a key of 0 stays 0 here.
        _vatno = Convert.ToInt32([ob].__primarykey)
        newrecord=true
      End If
    End If
    If newrecord Then Me.PropertyHasChanged("vatno")
  End Sub
  
  
  ''' <summary>
  ''' (Decimal, Maximum of (12,2)) Currency Amount Excluding Vat
  ''' </summary>
  <DataMember()>
  Public Overridable Property currency_amount_exc As Decimal
    Get
      Return _currency_amount_exc
    End Get
    Set(ByVal value As Decimal)
      Dim newrecord = False
      ' Bounded by precision 12, scale 2 at both ends unless the context is loading.
      If value > MaxValuePrecisionScale(12, 2) Then
        If Not (_ddx Is Nothing) AndAlso (_ddx._loading) Then
          'do nothing
        Else
          value = MaxValuePrecisionScale(12, 2)
        End If
      End If
      If value < MinValuePrecisionScale(12, 2) Then
        If Not (_ddx Is Nothing) AndAlso (_ddx._loading) Then
          'do nothing
        Else
          value = MinValuePrecisionScale(12, 2)
        End If
      End If
      ' Numeric comparison after PropertyModify decides whether to store and notify.
      value = Me.PropertyModify("currency_amount_exc", value)
      If _currency_amount_exc <> value Then newrecord = True

      If newrecord Then
        Me._currency_amount_exc = value
        Me.PropertyHasChanged("currency_amount_exc")
      End If
    End Set
  End Property
  Private _currency_amount_exc As Decimal

  
  ''' <summary>
  ''' (Decimal, NOT NULL, Maximum of (12,2)) Temporary Field
  ''' </summary>
  <DataMember()>
  Public Overridable Property linetotal_exc_notrounded As Decimal
    Get
      Return _linetotal_exc_notrounded
    End Get
    Set(ByVal value As Decimal)
      Dim newrecord = False
      ' Although named not rounded, this field has the same scale-2 bounds as the other amounts,
      ' so outside loading it is clamped to that range.
      If value > MaxValuePrecisionScale(12, 2) Then
        If Not (_ddx Is Nothing) AndAlso (_ddx._loading) Then
          'do nothing
        Else
          value = MaxValuePrecisionScale(12, 2)
        End If
      End If
      If value < MinValuePrecisionScale(12, 2) Then
        If Not (_ddx Is Nothing) AndAlso (_ddx._loading) Then
          'do nothing
        Else
          value = MinValuePrecisionScale(12, 2)
        End If
      End If
      ' PropertyModify may replace the clamped value; its result is what gets compared.
      value = Me.PropertyModify("linetotal_exc_notrounded", value)
      If _linetotal_exc_notrounded <> value Then newrecord = True

      If newrecord Then
        Me._linetotal_exc_notrounded = value
        Me.PropertyHasChanged("linetotal_exc_notrounded")
      End If
    End Set
  End Property
  Private _linetotal_exc_notrounded As Decimal

  
  ''' <summary>
  ''' (Decimal, Maximum of (12,2)) Vat Amount on Courier Cost 
  ''' </summary>
  <DataMember()>
  Public Overridable Property courier_cost_taxamount As Decimal
    Get
      Return _courier_cost_taxamount
    End Get
    Set(ByVal value As Decimal)
      Dim newrecord = False
      ' Same precision 12, scale 2 clamping, skipped while the context is loading.
      If value > MaxValuePrecisionScale(12, 2) Then
        If Not (_ddx Is Nothing) AndAlso (_ddx._loading) Then
          'do nothing
        Else
          value = MaxValuePrecisionScale(12, 2)
        End If
      End If
      If value < MinValuePrecisionScale(12, 2) Then
        If Not (_ddx Is Nothing) AndAlso (_ddx._loading) Then
          'do nothing
        Else
          value = MinValuePrecisionScale(12, 2)
        End If
      End If
      ' Only a different value after PropertyModify is stored and announced.
      value = Me.PropertyModify("courier_cost_taxamount", value)
      If _courier_cost_taxamount <> value Then newrecord = True

      If newrecord Then
        Me._courier_cost_taxamount = value
        Me.PropertyHasChanged("courier_cost_taxamount")
      End If
    End Set
  End Property
  Private _courier_cost_taxamount As Decimal

  
  ''' <summary>
  ''' (FK, Nullable) Unique Reference To _table
  ''' </summary>
  <DataMember()>
  Public Overridable Property projectno As Integer?
    Get
      Return _projectno
    End Get
    Set(ByVal value As Integer?)
      ' A project key of 0 is stored as Nothing.
      If value = 0 Then value = Nothing
      Dim newrecord = False
      value = Me.PropertyModify("projectno", value)
      If Not value.HasValue Then
        If _projectno IsNot Nothing Then newrecord = True
      ElseIf Not value.Equals(_projectno) Then
        newrecord = True
      End If

      If newrecord Then
        'check foreign exists
        If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not (_ddx._loading) And __checkForeignExists) Then
          If Not _ddx.Exists(Of melredor.Common.C_Projects)(value) Then
            Throw New DatabaseNotFoundException(String.Format("C_PROJECTS #{0} Does Not Exist In Database [St_Goods_Receiving_Detail]", value))
          End If
        End If
        ' Drops the cached project before switching keys.
        Me._Project = Nothing
        Me._projectno = value
        Me.PropertyHasChanged("projectno")
      End If
    End Set
  End Property
  Private _projectno As Integer?

  Private _Project As melredor.Common.C_Projects = Nothing
  ''' <summary>
  ''' (FK, Nullable) Unique Reference To _table 
  '''  Object may not have been loaded yet
  ''' </summary>
  <Browsable(True), JsonIgnore, IgnoreDataMember>
  Public Overridable ReadOnly Property Project() As melredor.Common.C_Projects
    Get
      If Not _projectno.HasValue Then Return Nothing
      ' Loads on first access with __AutoLoad; otherwise loadProject or setProject must run first.
      If _Project Is Nothing Then
        If (__AutoLoad) Then
          loadProject()
        Else
          Throw New Exception("Attempted to access Project before calling loadProject [C_PROJECTS]")
        End If
      End If
      Return _Project
    End Get
  End Property
  Public ReadOnly Property projectno_NiceID As String
    Get
      If Not projectno.HasValue Then Return Nothing
      Return projectno.ToString
    End Get
  End Property
  Public Function isloadedProject() As Boolean
    If _Project Is Nothing Then Return False
    Return True
  End Function
  Public Sub unloadProject()
    _Project = Nothing
  End Sub
  ''' <summary>
  ''' Same sequence as loadGrv, fetching a C_Projects row by _projectno.
  ''' </summary>
  Public Sub loadProject(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
    Dim _ddx = Me._ddx
    If _ddx Is Nothing Then
      If __AutoLoad Then
        Return
      Else
        'If this happens, make sure you set the _ddx when you created the object
        ' objectname._ddx = [mydatacontext object]
        '''then call [Me].Save(ddx)
        Throw New Exception("_ddx DataContext not set - loadProject")
      End If
    End If
    If Not _projectno.HasValue Then
      _Project = Nothing
      Exit Sub
    End If
    If (_Project IsNot Nothing) Then
      If (reload) Then
        'pass
      Else
        ' A cached project whose key no longer matches _projectno is refetched.
        If (_Project Is Nothing) OrElse (_Project.__primarykey <> _projectno) Then
          'pass - something else must have updated it - could be brittle and dangerous
        Else
          Exit Sub
        End If
      End If
    End If
    If cached Then
      _Project = _ddx.LoadCached(Of melredor.Common.C_Projects)(_projectno)
    Else
      _Project = _ddx.Load(Of melredor.Common.C_Projects)(_projectno)
    End If
  End Sub
  
  ''' <summary>
  ''' (FK, Nullable) Unique Reference To _table 
  ''' </summary>
  Public Sub setProject(ob As melredor.Common.C_Projects)
    Dim newrecord As Boolean
    ' Change unless the same C_Projects instance is already cached.
    If Me.isloadedProject Then
      If Not (Project Is ob) Then
        newrecord = True
      else
        newrecord=False
      End If
    else
      newrecord=True
    End If
    _Project=ob
    If ob Is Nothing Then
      _projectno=Nothing
    Else
      ' Matching keys suppress the notification even if the object instance differs.
      If Me._projectno.HasValue AndAlso (Me._projectno = [ob].__primarykey) Then
        newrecord = False
      Else
        ' Writes the key directly with Convert.ToInt32, skipping PropertyModify and the existence
        ' check.
        _projectno = Convert.ToInt32([ob].__primarykey)
        newrecord=true
      End If
    End If
    If newrecord Then Me.PropertyHasChanged("projectno")
  End Sub
  
  
  ''' <summary>
  ''' (Nullable, NtVarChar(255)) Lot Reference / Ref No
  ''' </summary>
  <DataMember()>
  Public Overridable Property lot_reference As String
    Get
      Return _lot_reference
    End Get
    Set(ByVal value As String)
      Dim newrecord = False
      ' Text longer than 255 characters keeps its first 255, and the cut alone forces a
      ' notification, as with description.
      If (Not value Is Nothing AndAlso value.Length > 255) Then
        value = value.Substring(0, 255)
        newrecord = True
      End If
      value = Me.PropertyModify("lot_reference", value)
      ' Null over null is no change; null over text or text over null is a change.
      If value Is Nothing Then
        If _lot_reference IsNot Nothing Then newrecord = True
      ElseIf Not value.Equals(_lot_reference) Then
        ' Ordinal, case-sensitive comparison, so a change of letter case alone is a change.
        newrecord = True
      End If

      If newrecord Then
        Me._lot_reference = value
        Me.PropertyHasChanged("lot_reference")
      End If
    End Set
  End Property
  Private _lot_reference As String

  
  ''' <summary>
  ''' (Nullable, Date(Sort)) Lot Expiry Date
  ''' </summary>
  <DataMember()>
  Public Overridable Property lot_expiry As DateTime?
    Get
      Return _lot_expiry
    End Get
    Set(ByVal value As DateTime?)
      
      Dim newrecord = False
      ' Dates get no range check and no special value for empty; only PropertyModify can change
      ' what is stored.
      value = Me.PropertyModify("lot_expiry", value)
      If Not value.HasValue Then
        If _lot_expiry IsNot Nothing Then newrecord = True
      ElseIf Not value.Equals(_lot_expiry) Then
        newrecord = True
      End If

      If newrecord Then
        Me._lot_expiry = value
        Me.PropertyHasChanged("lot_expiry")
      End If
    
    End Set
  End Property
  Private _lot_expiry As DateTime?

  
  ''' <summary>
  ''' (FK, Nullable) Unique Reference To _table
  ''' </summary>
  <DataMember()>
  Public Overridable Property lotno As Integer?
    Get
      Return _lotno
    End Get
    Set(ByVal value As Integer?)
      ' A lot key of 0 becomes Nothing, so 0 never names a Stock_Lot.
      If value = 0 Then value = Nothing
      Dim newrecord = False
      value = Me.PropertyModify("lotno", value)
      If Not value.HasValue Then
        If _lotno IsNot Nothing Then newrecord = True
      ElseIf Not value.Equals(_lotno) Then
        newrecord = True
      End If

      If newrecord Then
        'check foreign exists
        If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not (_ddx._loading) And __checkForeignExists) Then
          If Not _ddx.Exists(Of melredor.Stock.Stock_Lot)(value) Then
            Throw New DatabaseNotFoundException(String.Format("STOCK_LOT #{0} Does Not Exist In Database [St_Goods_Receiving_Detail]", value))
          End If
        End If
        ' Clears the cached lot so Lot reloads for the new key.
        Me._Lot = Nothing
        Me._lotno = value
        Me.PropertyHasChanged("lotno")
      End If
    End Set
  End Property
  Private _lotno As Integer?

  Private _Lot As melredor.Stock.Stock_Lot = Nothing
  ''' <summary>
  ''' (FK, Nullable) Unique Reference To _table 
  '''  Object may not have been loaded yet
  ''' </summary>
  <Browsable(True), JsonIgnore, IgnoreDataMember>
  Public Overridable ReadOnly Property Lot() As melredor.Stock.Stock_Lot
    Get
      If Not _lotno.HasValue Then Return Nothing
      ' Auto-loads on first access when __AutoLoad is on; otherwise the cache must be filled first
      ' or this throws.
      If _Lot Is Nothing Then
        If (__AutoLoad) Then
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
      Return lotno.ToString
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
  ''' Same load steps as the other relations, for Stock_Lot by _lotno.
  ''' </summary>
  Public Sub loadLot(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
    Dim _ddx = Me._ddx
    If _ddx Is Nothing Then
      If __AutoLoad Then
        Return
      Else
        'If this happens, make sure you set the _ddx when you created the object
        ' objectname._ddx = [mydatacontext object]
        '''then call [Me].Save(ddx)
        Throw New Exception("_ddx DataContext not set - loadLot")
      End If
    End If
    If Not _lotno.HasValue Then
      _Lot = Nothing
      Exit Sub
    End If
    If (_Lot IsNot Nothing) Then
      If (reload) Then
        'pass
      Else
        ' Refetches when the cached lot's key differs from _lotno.
        If (_Lot Is Nothing) OrElse (_Lot.__primarykey <> _lotno) Then
          'pass - something else must have updated it - could be brittle and dangerous
        Else
          Exit Sub
        End If
      End If
    End If
    If cached Then
      _Lot = _ddx.LoadCached(Of melredor.Stock.Stock_Lot)(_lotno)
    Else
      _Lot = _ddx.Load(Of melredor.Stock.Stock_Lot)(_lotno)
    End If
  End Sub
  
  ''' <summary>
  ''' (FK, Nullable) Unique Reference To _table 
  ''' </summary>
  Public Sub setLot(ob As melredor.Stock.Stock_Lot)
    Dim newrecord As Boolean
    ' Change unless this exact Stock_Lot instance is already cached.
    If Me.isloadedLot Then
      If Not (Lot Is ob) Then
        newrecord = True
      else
        newrecord=False
      End If
    else
      newrecord=True
    End If
    _Lot=ob
    If ob Is Nothing Then
      _lotno=Nothing
    Else
      ' Same key as already stored means no notification.
      If Me._lotno.HasValue AndAlso (Me._lotno = [ob].__primarykey) Then
        newrecord = False
      Else
        ' Direct key write; the lotno setter's zero rule and existence check do not run.
        _lotno = Convert.ToInt32([ob].__primarykey)
        newrecord=true
      End If
    End If
    If newrecord Then Me.PropertyHasChanged("lotno")
  End Sub
  
  
  ''' <summary>
  ''' (FK, Nullable) Unique Reference To Stock_Warehouse
  ''' </summary>
  <DataMember()>
  Public Overridable Property receiving_warehouseno As Integer?
    Get
      Return _receiving_warehouseno
    End Get
    Set(ByVal value As Integer?)
      ' A warehouse key of 0 is stored as Nothing.
      If value = 0 Then value = Nothing
      Dim newrecord = False
      value = Me.PropertyModify("receiving_warehouseno", value)
      If Not value.HasValue Then
        If _receiving_warehouseno IsNot Nothing Then newrecord = True
      ElseIf Not value.Equals(_receiving_warehouseno) Then
        newrecord = True
      End If

      If newrecord Then
        'check foreign exists
        If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not (_ddx._loading) And __checkForeignExists) Then
          If Not _ddx.Exists(Of melredor.Stock.Stock_Warehouse)(value) Then
            Throw New DatabaseNotFoundException(String.Format("STOCK_WAREHOUSE #{0} Does Not Exist In Database [St_Goods_Receiving_Detail]", value))
          End If
        End If
        ' Drops the cached warehouse so Receiving_Warehouse reflects the new key.
        Me._Receiving_Warehouse = Nothing
        Me._receiving_warehouseno = value
        Me.PropertyHasChanged("receiving_warehouseno")
      End If
    End Set
  End Property
  Private _receiving_warehouseno As Integer?

  Private _Receiving_Warehouse As melredor.Stock.Stock_Warehouse = Nothing
  ''' <summary>
  ''' (FK, Nullable) Unique Reference Receiving_Warehouse To Stock_Warehouse 
  '''  Object may not have been loaded yet
  ''' </summary>
  <IgnoreDataMember, JsonIgnore, Browsable(True)>
  Public Overridable ReadOnly Property Receiving_Warehouse() As melredor.Stock.Stock_Warehouse
    Get
      If Not _receiving_warehouseno.HasValue Then Return Nothing
      ' Loads on first access with __AutoLoad; otherwise loadReceiving_Warehouse or
      ' setReceiving_Warehouse must come first.
      If _Receiving_Warehouse Is Nothing Then
        If (__AutoLoad) Then
          loadReceiving_Warehouse()
        Else
          Throw New Exception("Attempted to access Receiving_Warehouse before calling loadReceiving_Warehouse [STOCK_WAREHOUSE]")
        End If
      End If
      Return _Receiving_Warehouse
    End Get
  End Property
  Public ReadOnly Property receiving_warehouseno_NiceID As String
    Get
      If Not receiving_warehouseno.HasValue Then Return Nothing
      Return receiving_warehouseno.ToString
    End Get
  End Property
  Public Function isloadedReceiving_Warehouse() As Boolean
    If _Receiving_Warehouse Is Nothing Then Return False
    Return True
  End Function
  Public Sub unloadReceiving_Warehouse()
    _Receiving_Warehouse = Nothing
  End Sub
  ''' <summary>
  ''' Same sequence as loadGrv, fetching a Stock_Warehouse by _receiving_warehouseno.
  ''' </summary>
  Public Sub loadReceiving_Warehouse(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
    Dim _ddx = Me._ddx
    If _ddx Is Nothing Then
      If __AutoLoad Then
        Return
      Else
        'If this happens, make sure you set the _ddx when you created the object
        ' objectname._ddx = [mydatacontext object]
        '''then call [Me].Save(ddx)
        Throw New Exception("_ddx DataContext not set - loadReceiving_Warehouse")
      End If
    End If
    If Not _receiving_warehouseno.HasValue Then
      _Receiving_Warehouse = Nothing
      Exit Sub
    End If
    If (_Receiving_Warehouse IsNot Nothing) Then
      If (reload) Then
        'pass
      Else
        ' A cached warehouse with a different key from _receiving_warehouseno is refetched.
        If (_Receiving_Warehouse Is Nothing) OrElse (_Receiving_Warehouse.__primarykey <> _receiving_warehouseno) Then
          'pass - something else must have updated it - could be brittle and dangerous
        Else
          Exit Sub
        End If
      End If
    End If
    If cached Then
      _Receiving_Warehouse = _ddx.LoadCached(Of melredor.Stock.Stock_Warehouse)(_receiving_warehouseno)
    Else
      _Receiving_Warehouse = _ddx.Load(Of melredor.Stock.Stock_Warehouse)(_receiving_warehouseno)
    End If
  End Sub
  
  ''' <summary>
  ''' (FK, Nullable) Unique Reference Receiving_Warehouse To Stock_Warehouse 
  ''' </summary>
  Public Sub setReceiving_Warehouse(ob As melredor.Stock.Stock_Warehouse)
    Dim newrecord As Boolean
    ' Change unless this exact warehouse instance is already cached.
    If Me.isloadedReceiving_Warehouse Then
      If Not (Receiving_Warehouse Is ob) Then
        newrecord = True
      else
        newrecord=False
      End If
    else
      newrecord=True
    End If
    _Receiving_Warehouse=ob
    If ob Is Nothing Then
      _receiving_warehouseno=Nothing
    Else
      ' An equal key suppresses the notification even for a new instance.
      If Me._receiving_warehouseno.HasValue AndAlso (Me._receiving_warehouseno = [ob].__primarykey) Then
        newrecord = False
      Else
        ' Direct write, so the setter's zero rule, PropertyModify and existence check are skipped.
        _receiving_warehouseno = Convert.ToInt32([ob].__primarykey)
        newrecord=true
      End If
    End If
    If newrecord Then Me.PropertyHasChanged("receiving_warehouseno")
  End Sub
  
  
  ''' <summary>
  ''' (FK, Nullable) Unique Reference To GL Account
  ''' </summary>
  <DataMember()>
  Public Overridable Property accountno_stock As Integer?
    Get
      Return _accountno_stock
    End Get
    Set(ByVal value As Integer?)
      ' A GL account key of 0 is stored as Nothing.
      If value = 0 Then value = Nothing
      Dim newrecord = False
      value = Me.PropertyModify("accountno_stock", value)
      If Not value.HasValue Then
        If _accountno_stock IsNot Nothing Then newrecord = True
      ElseIf Not value.Equals(_accountno_stock) Then
        newrecord = True
      End If

      If newrecord Then
        'check foreign exists
        If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not (_ddx._loading) And __checkForeignExists) Then
          If Not _ddx.Exists(Of melredor.GL.Glaccount)(value) Then
            Throw New DatabaseNotFoundException(String.Format("GLACCOUNT #{0} Does Not Exist In Database [St_Goods_Receiving_Detail]", value))
          End If
        End If
        ' Clears the cached account so Account_Stock loads the one for the new key.
        Me._Account_Stock = Nothing
        Me._accountno_stock = value
        Me.PropertyHasChanged("accountno_stock")
      End If
    End Set
  End Property
  Private _accountno_stock As Integer?

  Private _Account_Stock As melredor.GL.Glaccount = Nothing
  ''' <summary>
  ''' (FK, Nullable) Unique Reference Account_Stock To GL Account 
  '''  Object may not have been loaded yet
  ''' </summary>
  <JsonIgnore, Browsable(True), IgnoreDataMember>
  Public Overridable ReadOnly Property Account_Stock() As melredor.GL.Glaccount
    Get
      If Not _accountno_stock.HasValue Then Return Nothing
      ' Auto-loads on first access when __AutoLoad is on; otherwise loadAccount_Stock or
      ' setAccount_Stock must run first.
      If _Account_Stock Is Nothing Then
        If (__AutoLoad) Then
          loadAccount_Stock()
        Else
          Throw New Exception("Attempted to access Account_Stock before calling loadAccount_Stock [GLACCOUNT]")
        End If
      End If
      Return _Account_Stock
    End Get
  End Property
  Public ReadOnly Property accountno_stock_NiceID As String
    Get
      If Not accountno_stock.HasValue Then Return Nothing
      Return accountno_stock.ToString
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
  ''' Loads the Glaccount row for _accountno_stock, skipping the fetch when a matching account is
  ''' cached and reload is false.
  ''' </summary>
  Public Sub loadAccount_Stock(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
    Dim _ddx = Me._ddx
    If _ddx Is Nothing Then
      If __AutoLoad Then
        Return
      Else
        'If this happens, make sure you set the _ddx when you created the object
        ' objectname._ddx = [mydatacontext object]
        '''then call [Me].Save(ddx)
        Throw New Exception("_ddx DataContext not set - loadAccount_Stock")
      End If
    End If
    If Not _accountno_stock.HasValue Then
      _Account_Stock = Nothing
      Exit Sub
    End If
    If (_Account_Stock IsNot Nothing) Then
      If (reload) Then
        'pass
      Else
        ' A cached account whose key differs from _accountno_stock is refetched.
        If (_Account_Stock Is Nothing) OrElse (_Account_Stock.__primarykey <> _accountno_stock) Then
          'pass - something else must have updated it - could be brittle and dangerous
        Else
          Exit Sub
        End If
      End If
    End If
    If cached Then
      _Account_Stock = _ddx.LoadCached(Of melredor.GL.Glaccount)(_accountno_stock)
    Else
      _Account_Stock = _ddx.Load(Of melredor.GL.Glaccount)(_accountno_stock)
    End If
  End Sub
  
  ''' <summary>
  ''' (FK, Nullable) Unique Reference Account_Stock To GL Account 
  ''' </summary>
  Public Sub setAccount_Stock(ob As melredor.GL.Glaccount)
    Dim newrecord As Boolean
    ' Change unless this very Glaccount instance is already cached.
    If Me.isloadedAccount_Stock Then
      If Not (Account_Stock Is ob) Then
        newrecord = True
      else
        newrecord=False
      End If
    else
      newrecord=True
    End If
    _Account_Stock=ob
    If ob Is Nothing Then
      _accountno_stock=Nothing
    Else
      ' Matching keys mean no notification.
      If Me._accountno_stock.HasValue AndAlso (Me._accountno_stock = [ob].__primarykey) Then
        newrecord = False
      Else
        ' Writes the key directly with Convert.ToInt32, bypassing PropertyModify and the existence
        ' check.
        _accountno_stock = Convert.ToInt32([ob].__primarykey)
        newrecord=true
      End If
    End If
    If newrecord Then Me.PropertyHasChanged("accountno_stock")
  End Sub
  
  
  ''' <summary>
  ''' (Integer, NOT NULL) How many labels printed for this lot receipt
  ''' </summary>
  <DataMember()>
  Public Overridable Property label_count As Integer
    Get
      Return _label_count
    End Get
    Set(ByVal value As Integer)
      Dim newrecord = False
      ' No range check: any Integer, including a negative one, is accepted after PropertyModify.
      value = Me.PropertyModify("label_count", value)
      If _label_count <> value Then newrecord = True

      If newrecord Then
        Me._label_count = value
        Me.PropertyHasChanged("label_count")
      End If
    End Set
  End Property
  Private _label_count As Integer

  Private Shared Function _Fields() As Dictionary(Of String, Type)
    ' Builds a new name-to-type map on every call. It holds the 31 column names plus the nine
    ' related-object property names, the latter also typed Integer?. Adding the same name twice
    ' would throw ArgumentException, so each new column needs exactly one entry here.
    Dim f As New Dictionary(Of String, Type)(31)
    f.Add("grvdetailno", GetType(Integer))
    f.Add("costprice", GetType(Decimal))
    f.Add("courier_cost", GetType(Decimal))
    f.Add("description", GetType(String))
    f.Add("discount_amount", GetType(Decimal))
    f.Add("discount_amount_vat", GetType(Decimal))
    f.Add("discount_amount_line", GetType(Decimal))
    f.Add("discount_amount_line_incl", GetType(Decimal))
    f.Add("discount_perc", GetType(Decimal))
    f.Add("grvno", GetType(Integer?))
    f.Add("Grv", GetType(Integer?))
    f.Add("line_total_exc", GetType(Decimal))
    f.Add("line_total_inc", GetType(Decimal))
    f.Add("orderdetailno", GetType(Integer?))
    f.Add("Orderdetail", GetType(Integer?))
    f.Add("quantity_arrived", GetType(Decimal))
    f.Add("quantity_expected", GetType(Decimal))
    f.Add("stockno", GetType(Integer?))
    f.Add("Stock", GetType(Integer?))
    f.Add("unit_price_exc", GetType(Decimal))
    f.Add("unit_price_inc", GetType(Decimal))
    f.Add("unitno", GetType(Integer?))
    f.Add("Unit", GetType(Integer?))
    f.Add("vat_amount", GetType(Decimal))
    f.Add("vatno", GetType(Integer?))
    f.Add("Vat", GetType(Integer?))
    f.Add("currency_amount_exc", GetType(Decimal))
    f.Add("linetotal_exc_notrounded", GetType(Decimal))
    f.Add("courier_cost_taxamount", GetType(Decimal))
    f.Add("projectno", GetType(Integer?))
    f.Add("Project", GetType(Integer?))
    f.Add("lot_reference", GetType(String))
    f.Add("lot_expiry", GetType(DateTime?))
    f.Add("lotno", GetType(Integer?))
    f.Add("Lot", GetType(Integer?))
    f.Add("receiving_warehouseno", GetType(Integer?))
    f.Add("Receiving_Warehouse", GetType(Integer?))
    f.Add("accountno_stock", GetType(Integer?))
    f.Add("Account_Stock", GetType(Integer?))
    f.Add("label_count", GetType(Integer))
    Return f
  End Function
  
  Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
    ' Hands the field map and the incoming dictionary to DDbase.SanitizeDictionary; which entries
    ' survive and how they are converted is decided there.
    Return DDbase.SanitizeDictionary(_Fields, dict)
  End Function
  
  ''' <summary>
  ''' Use supplied dictionary to set this object
  ''' </summary>
  Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
    ' Sanitizing happens only on request; without it, each value must already convert through
    ' CDec, CInt, CStr or CType. Keys missing from dict leave their fields untouched, so a partial
    ' dictionary acts as a patch. Fields are written directly: no clamping, truncation,
    ' zero-to-null mapping, existence check or PropertyHasChanged, and cached related objects are
    ' not cleared.
    If sanitize Then dict = _SanitizeDictionary(dict)
    Dim v As Object = Nothing
    If dict.TryGetValue("grvdetailno", v) Then
      If v Is DBNull.Value Then
        ' DBNull on an Integer field stores 0, since Nothing converts to the type's default.
        _grvdetailno = Nothing
      Else
        _grvdetailno = CInt(v)
      End If
    End If
    If dict.TryGetValue("costprice", v) Then
      If v Is DBNull.Value Then
        _costprice = Nothing
      Else
        ' CDec converts boxed numbers directly and parses strings with the current culture; a
        ' plain Nothing value, as opposed to DBNull, also becomes 0.
        _costprice = CDec(v)
      End If
    End If
    If dict.TryGetValue("courier_cost", v) Then
      If v Is DBNull.Value Then
        _courier_cost = Nothing
      Else
        _courier_cost = CDec(v)
      End If
    End If
    If dict.TryGetValue("description", v) Then
      If v Is DBNull.Value Then
        _description = Nothing
      Else
        ' CStr keeps Nothing as Nothing, so a null from _ToDictionary round-trips to null text.
        _description = CStr(v)
      End If
    End If
    If dict.TryGetValue("discount_amount", v) Then
      If v Is DBNull.Value Then
        _discount_amount = Nothing
      Else
        _discount_amount = CDec(v)
      End If
    End If
    If dict.TryGetValue("discount_amount_vat", v) Then
      If v Is DBNull.Value Then
        _discount_amount_vat = Nothing
      Else
        _discount_amount_vat = CDec(v)
      End If
    End If
    If dict.TryGetValue("discount_amount_line", v) Then
      If v Is DBNull.Value Then
        _discount_amount_line = Nothing
      Else
        _discount_amount_line = CDec(v)
      End If
    End If
    If dict.TryGetValue("discount_amount_line_incl", v) Then
      If v Is DBNull.Value Then
        _discount_amount_line_incl = Nothing
      Else
        _discount_amount_line_incl = CDec(v)
      End If
    End If
    If dict.TryGetValue("discount_perc", v) Then
      If v Is DBNull.Value Then
        _discount_perc = Nothing
      Else
        _discount_perc = CDec(v)
      End If
    End If
    If dict.TryGetValue("grvno", v) Then
      If v Is DBNull.Value Then
        _grvno = Nothing
      Else
        ' CType to Integer? keeps a boxed 7 as 7 and Nothing as Nothing; unlike the grvno setter,
        ' 0 is stored as 0.
        _grvno = CType(v, Integer?)
      End If
    End If
    If dict.TryGetValue("line_total_exc", v) Then
      If v Is DBNull.Value Then
        _line_total_exc = Nothing
      Else
        _line_total_exc = CDec(v)
      End If
    End If
    If dict.TryGetValue("line_total_inc", v) Then
      If v Is DBNull.Value Then
        _line_total_inc = Nothing
      Else
        _line_total_inc = CDec(v)
      End If
    End If
    If dict.TryGetValue("orderdetailno", v) Then
      If v Is DBNull.Value Then
        _orderdetailno = Nothing
      Else
        _orderdetailno = CType(v, Integer?)
      End If
    End If
    If dict.TryGetValue("quantity_arrived", v) Then
      If v Is DBNull.Value Then
        _quantity_arrived = Nothing
      Else
        _quantity_arrived = CDec(v)
      End If
    End If
    If dict.TryGetValue("quantity_expected", v) Then
      If v Is DBNull.Value Then
        _quantity_expected = Nothing
      Else
        _quantity_expected = CDec(v)
      End If
    End If
    If dict.TryGetValue("stockno", v) Then
      If v Is DBNull.Value Then
        _stockno = Nothing
      Else
        _stockno = CType(v, Integer?)
      End If
    End If
    If dict.TryGetValue("unit_price_exc", v) Then
      If v Is DBNull.Value Then
        _unit_price_exc = Nothing
      Else
        _unit_price_exc = CDec(v)
      End If
    End If
    If dict.TryGetValue("unit_price_inc", v) Then
      If v Is DBNull.Value Then
        _unit_price_inc = Nothing
      Else
        _unit_price_inc = CDec(v)
      End If
    End If
    If dict.TryGetValue("unitno", v) Then
      If v Is DBNull.Value Then
        _unitno = Nothing
      Else
        _unitno = CType(v, Integer?)
      End If
    End If
    If dict.TryGetValue("vat_amount", v) Then
      If v Is DBNull.Value Then
        _vat_amount = Nothing
      Else
        _vat_amount = CDec(v)
      End If
    End If
    If dict.TryGetValue("vatno", v) Then
      If v Is DBNull.Value Then
        _vatno = Nothing
      Else
        _vatno = CType(v, Integer?)
      End If
    End If
    If dict.TryGetValue("currency_amount_exc", v) Then
      If v Is DBNull.Value Then
        _currency_amount_exc = Nothing
      Else
        _currency_amount_exc = CDec(v)
      End If
    End If
    If dict.TryGetValue("linetotal_exc_notrounded", v) Then
      If v Is DBNull.Value Then
        _linetotal_exc_notrounded = Nothing
      Else
        _linetotal_exc_notrounded = CDec(v)
      End If
    End If
    If dict.TryGetValue("courier_cost_taxamount", v) Then
      If v Is DBNull.Value Then
        _courier_cost_taxamount = Nothing
      Else
        _courier_cost_taxamount = CDec(v)
      End If
    End If
    If dict.TryGetValue("projectno", v) Then
      If v Is DBNull.Value Then
        _projectno = Nothing
      Else
        _projectno = CType(v, Integer?)
      End If
    End If
    If dict.TryGetValue("lot_reference", v) Then
      If v Is DBNull.Value Then
        _lot_reference = Nothing
      Else
        _lot_reference = CStr(v)
      End If
    End If
    If dict.TryGetValue("lot_expiry", v) Then
      If v Is DBNull.Value Then
        _lot_expiry = Nothing
      Else
        ' A boxed DateTime converts directly; Nothing or DBNull both leave the date empty.
        _lot_expiry = CType(v, DateTime?)
      End If
    End If
    If dict.TryGetValue("lotno", v) Then
      If v Is DBNull.Value Then
        _lotno = Nothing
      Else
        _lotno = CType(v, Integer?)
      End If
    End If
    If dict.TryGetValue("receiving_warehouseno", v) Then
      If v Is DBNull.Value Then
        _receiving_warehouseno = Nothing
      Else
        _receiving_warehouseno = CType(v, Integer?)
      End If
    End If
    If dict.TryGetValue("accountno_stock", v) Then
      If v Is DBNull.Value Then
        _accountno_stock = Nothing
      Else
        _accountno_stock = CType(v, Integer?)
      End If
    End If
    If dict.TryGetValue("label_count", v) Then
      If v Is DBNull.Value Then
        _label_count = Nothing
      Else
        ' DBNull gives 0 labels, the Integer default.
        _label_count = CInt(v)
      End If
    End If
  End Sub
  
  ''' <summary>
  ''' Return a serialised dictionary of this object
  ''' </summary>
  Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
    ' Reads the backing fields, so the output holds exactly what is stored: 31 column entries and
    ' no related objects. Nullable keys without a value and null strings are added as Nothing
    ' rather than DBNull. The entries are the same column names _FromDictionary reads, so feeding
    ' this result back restores every column.
    Dim dict As New Dictionary(Of String, Object)(31)
    dict.Add("grvdetailno", _grvdetailno)
    dict.Add("costprice", _costprice)
    dict.Add("courier_cost", _courier_cost)
    dict.Add("description", _description)
    dict.Add("discount_amount", _discount_amount)
    dict.Add("discount_amount_vat", _discount_amount_vat)
    dict.Add("discount_amount_line", _discount_amount_line)
    dict.Add("discount_amount_line_incl", _discount_amount_line_incl)
    dict.Add("discount_perc", _discount_perc)
    dict.Add("grvno", _grvno)
    dict.Add("line_total_exc", _line_total_exc)
    dict.Add("line_total_inc", _line_total_inc)
    dict.Add("orderdetailno", _orderdetailno)
    dict.Add("quantity_arrived", _quantity_arrived)
    dict.Add("quantity_expected", _quantity_expected)
    dict.Add("stockno", _stockno)
    dict.Add("unit_price_exc", _unit_price_exc)
    dict.Add("unit_price_inc", _unit_price_inc)
    dict.Add("unitno", _unitno)
    dict.Add("vat_amount", _vat_amount)
    dict.Add("vatno", _vatno)
    dict.Add("currency_amount_exc", _currency_amount_exc)
    dict.Add("linetotal_exc_notrounded", _linetotal_exc_notrounded)
    dict.Add("courier_cost_taxamount", _courier_cost_taxamount)
    dict.Add("projectno", _projectno)
    dict.Add("lot_reference", _lot_reference)
    dict.Add("lot_expiry", _lot_expiry)
    dict.Add("lotno", _lotno)
    dict.Add("receiving_warehouseno", _receiving_warehouseno)
    dict.Add("accountno_stock", _accountno_stock)
    dict.Add("label_count", _label_count)
    Return dict
  End Function
  
  ''' <summary>
  ''' Set this object using the returned values of a sql reader
  ''' </summary>
  Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
    ' colidx maps a column name to its reader ordinal; a column absent from colidx leaves its
    ' field untouched. Fields are written directly, so no notification fires, no existence check
    ' runs, and cached related objects stay as they were. The typed getters expect each column's
    ' provider type to match the field.
    Dim idx As Integer
    If colidx.TryGetValue("grvdetailno", idx) Then
      If reader.IsDBNull(idx) Then
        _grvdetailno = Nothing
      Else
        ' GetInt32 reads the key; a database null stores 0.
        _grvdetailno = reader.GetInt32(idx)
      End If
    End If
    If colidx.TryGetValue("costprice", idx) Then
      If reader.IsDBNull(idx) Then
        _costprice = Nothing
      Else
        ' Only the upper bound is applied here, and regardless of _loading. A stored value above
        ' MaxValuePrecisionScale(12, 2) is read as that maximum, while a value below
        ' MinValuePrecisionScale(12, 2) is kept as read.
        _costprice = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
      End If
    End If
    If colidx.TryGetValue("courier_cost", idx) Then
      If reader.IsDBNull(idx) Then
        _courier_cost = Nothing
      Else
        _courier_cost = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
      End If
    End If
    If colidx.TryGetValue("description", idx) Then
      If reader.IsDBNull(idx) Then
        _description = Nothing
      Else
        ' Text is taken whole, without the 150-character cut the description setter applies.
        _description = reader.GetString(idx)
      End If
    End If
    If colidx.TryGetValue("discount_amount", idx) Then
      If reader.IsDBNull(idx) Then
        _discount_amount = Nothing
      Else
        _discount_amount = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
      End If
    End If
    If colidx.TryGetValue("discount_amount_vat", idx) Then
      If reader.IsDBNull(idx) Then
        _discount_amount_vat = Nothing
      Else
        _discount_amount_vat = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
      End If
    End If
    If colidx.TryGetValue("discount_amount_line", idx) Then
      If reader.IsDBNull(idx) Then
        _discount_amount_line = Nothing
      Else
        _discount_amount_line = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
      End If
    End If
    If colidx.TryGetValue("discount_amount_line_incl", idx) Then
      If reader.IsDBNull(idx) Then
        _discount_amount_line_incl = Nothing
      Else
        _discount_amount_line_incl = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
      End If
    End If
    If colidx.TryGetValue("discount_perc", idx) Then
      If reader.IsDBNull(idx) Then
        _discount_perc = Nothing
      Else
        ' Capped with the scale-4 maximum, matching the discount_perc setter's upper limit.
        _discount_perc = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 4))
      End If
    End If
    If colidx.TryGetValue("grvno", idx) Then
      If reader.IsDBNull(idx) Then
        _grvno = Nothing
      Else
        ' Read as stored; a 0 in the column stays 0 here instead of becoming Nothing as in the
        ' grvno setter.
        _grvno = reader.GetInt32(idx)
      End If
    End If
    If colidx.TryGetValue("line_total_exc", idx) Then
      If reader.IsDBNull(idx) Then
        _line_total_exc = Nothing
      Else
        _line_total_exc = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
      End If
    End If
    If colidx.TryGetValue("line_total_inc", idx) Then
      If reader.IsDBNull(idx) Then
        _line_total_inc = Nothing
      Else
        _line_total_inc = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
      End If
    End If
    If colidx.TryGetValue("orderdetailno", idx) Then
      If reader.IsDBNull(idx) Then
        _orderdetailno = Nothing
      Else
        _orderdetailno = reader.GetInt32(idx)
      End If
    End If
    If colidx.TryGetValue("quantity_arrived", idx) Then
      If reader.IsDBNull(idx) Then
        _quantity_arrived = Nothing
      Else
        ' Quantities are capped with the 18,6 maximum; there is no lower bound on this path.
        _quantity_arrived = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(18, 6))
      End If
    End If
    If colidx.TryGetValue("quantity_expected", idx) Then
      If reader.IsDBNull(idx) Then
        _quantity_expected = Nothing
      Else
        _quantity_expected = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(18, 6))
      End If
    End If
    If colidx.TryGetValue("stockno", idx) Then
      If reader.IsDBNull(idx) Then
        _stockno = Nothing
      Else
        _stockno = reader.GetInt32(idx)
      End If
    End If
    If colidx.TryGetValue("unit_price_exc", idx) Then
      If reader.IsDBNull(idx) Then
        _unit_price_exc = Nothing
      Else
        ' Capped at the scale-2 maximum; a database null gives 0 even though the column is
        ' documented as not null.
        _unit_price_exc = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
      End If
    End If
    If colidx.TryGetValue("unit_price_inc", idx) Then
      If reader.IsDBNull(idx) Then
        _unit_price_inc = Nothing
      Else
        _unit_price_inc = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
      End If
    End If
    If colidx.TryGetValue("unitno", idx) Then
      If reader.IsDBNull(idx) Then
        _unitno = Nothing
      Else
        _unitno = reader.GetInt32(idx)
      End If
    End If
    If colidx.TryGetValue("vat_amount", idx) Then
      If reader.IsDBNull(idx) Then
        _vat_amount = Nothing
      Else
        _vat_amount = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
      End If
    End If
    If colidx.TryGetValue("vatno", idx) Then
      If reader.IsDBNull(idx) Then
        _vatno = Nothing
      Else
        _vatno = reader.GetInt32(idx)
      End If
    End If
    If colidx.TryGetValue("currency_amount_exc", idx) Then
      If reader.IsDBNull(idx) Then
        _currency_amount_exc = Nothing
      Else
        _currency_amount_exc = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
      End If
    End If
    If colidx.TryGetValue("linetotal_exc_notrounded", idx) Then
      If reader.IsDBNull(idx) Then
        _linetotal_exc_notrounded = Nothing
      Else
        _linetotal_exc_notrounded = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
      End If
    End If
    If colidx.TryGetValue("courier_cost_taxamount", idx) Then
      If reader.IsDBNull(idx) Then
        _courier_cost_taxamount = Nothing
      Else
        _courier_cost_taxamount = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
      End If
    End If
    If colidx.TryGetValue("projectno", idx) Then
      If reader.IsDBNull(idx) Then
        _projectno = Nothing
      Else
        _projectno = reader.GetInt32(idx)
      End If
    End If
    If colidx.TryGetValue("lot_reference", idx) Then
      If reader.IsDBNull(idx) Then
        _lot_reference = Nothing
      Else
        ' Read whole, without the 255-character cut applied by the lot_reference setter.
        _lot_reference = reader.GetString(idx)
      End If
    End If
    If colidx.TryGetValue("lot_expiry", idx) Then
      If reader.IsDBNull(idx) Then
        _lot_expiry = Nothing
      Else
        ' GetDateTime returns the stored date; a database null leaves the field empty.
        _lot_expiry = reader.GetDateTime(idx)
      End If
    End If
    If colidx.TryGetValue("lotno", idx) Then
      If reader.IsDBNull(idx) Then
        _lotno = Nothing
      Else
        _lotno = reader.GetInt32(idx)
      End If
    End If
    If colidx.TryGetValue("receiving_warehouseno", idx) Then
      If reader.IsDBNull(idx) Then
        _receiving_warehouseno = Nothing
      Else
        _receiving_warehouseno = reader.GetInt32(idx)
      End If
    End If
    If colidx.TryGetValue("accountno_stock", idx) Then
      If reader.IsDBNull(idx) Then
        _accountno_stock = Nothing
      Else
        _accountno_stock = reader.GetInt32(idx)
      End If
    End If
    If colidx.TryGetValue("label_count", idx) Then
      If reader.IsDBNull(idx) Then
        _label_count = Nothing
      Else
        ' Read as an Integer, with a database null giving 0 labels.
        _label_count = reader.GetInt32(idx)
      End If
    End If
  End Sub
  
End Class
End Namespace
