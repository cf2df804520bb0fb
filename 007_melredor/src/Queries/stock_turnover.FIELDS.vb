' Holds one row of the stock_turnover query as typed backing fields, each exposed through an
' Overridable, DataMember-marked property whose setter stores a new value and calls
' PropertyHasChanged with the property's own name only when the value differs from what is held.
' Rows come in from a name-keyed dictionary through _FromDictionary or from the current row of an
' IDataReader through _FromSQLReader. Both write the backing fields directly, so a load makes no
' PropertyHasChanged calls, and a key or column they do not find leaves that field as it was.
' _ToDictionary goes the other way, and _Fields pairs the same keys with their declared types.
Imports System.Runtime.Serialization

Namespace Queries
Partial Public Class stock_turnover
  ''' <summary>
  ''' Backing field for detailno. It starts with no value, and the only code here that writes it is
  ''' the setter, _FromDictionary and _FromSQLReader.
  ''' </summary>
  Private _detailno As Nullable(Of Integer)
  ''' <summary>
  ''' Overridable, so a derived class can replace both accessors and skip the change test below.
  ''' DataMember marks the property for data-contract serialization under this name.
  ''' </summary>
  <DataMember> Public Overridable Property detailno() As Nullable(Of Integer)
  Get
    Return _detailno
  End Get
  Set(ByVal value As Nullable(Of Integer))
    ' The flag guards both the store and the notification. Assigning the value already held leaves
    ' the field alone and makes no PropertyHasChanged call.
    Dim hasChanged As Boolean = False
    ' Clearing case: Nothing counts as a change only while a value is held. For example, 7 →
    ' Nothing raises a notification, but Nothing → Nothing does not.
    If Not value.HasValue Then
      If _detailno.HasValue Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_detailno) Then
      hasChanged = True
    End If
    If hasChanged Then
      ' The field is assigned before PropertyHasChanged runs, so code reached from that call that
      ' reads detailno already sees the new value.
      _detailno = value
      PropertyHasChanged("detailno")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Decimal backing field. It is 0 by default and also after a DBNull load, so a stored zero and a
  ''' missing value look the same here.
  ''' </summary>
  Private _costprice As Decimal
  <DataMember> Public Overridable Property costprice() As Decimal
  Get
    Return _costprice
  End Get
  Set(ByVal value As Decimal)
    Dim hasChanged As Boolean = False
    ' Decimal <> compares numeric value, not scale. With 2.5 stored, assigning 2.50 is no change,
    ' so the field keeps 2.5 and no notification is made.
    If (_costprice <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _costprice = value
      PropertyHasChanged("costprice")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Uses the same numeric-only test as costprice. After a NULL load has left 0, assigning 0 makes
  ''' no change and no call.
  ''' </summary>
  Private _current_avgcost As Decimal
  <DataMember> Public Overridable Property current_avgcost() As Decimal
  Get
    Return _current_avgcost
  End Get
  Set(ByVal value As Decimal)
    Dim hasChanged As Boolean = False
    If (_current_avgcost <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _current_avgcost = value
      PropertyHasChanged("current_avgcost")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Accepts any Decimal, negative ones included. For example, −3.75 is stored as given, since the
  ''' setter applies no range check.
  ''' </summary>
  Private _current_avgcostdiff As Decimal
  <DataMember> Public Overridable Property current_avgcostdiff() As Decimal
  Get
    Return _current_avgcostdiff
  End Get
  Set(ByVal value As Decimal)
    Dim hasChanged As Boolean = False
    If (_current_avgcostdiff <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _current_avgcostdiff = value
      PropertyHasChanged("current_avgcostdiff")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Stored as Decimal rather than Integer, so a fractional amount such as 0.5 is held exactly; the
  ''' reader path fills it through GetDecimal.
  ''' </summary>
  Private _current_onhand As Decimal
  <DataMember> Public Overridable Property current_onhand() As Decimal
  Get
    Return _current_onhand
  End Get
  Set(ByVal value As Decimal)
    Dim hasChanged As Boolean = False
    If (_current_onhand <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _current_onhand = value
      PropertyHasChanged("current_onhand")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Held on its own. Nothing here derives it from current_onhand or current_avgcost, so setting
  ''' either of those leaves this value unchanged.
  ''' </summary>
  Private _current_onhand_value As Decimal
  <DataMember> Public Overridable Property current_onhand_value() As Decimal
  Get
    Return _current_onhand_value
  End Get
  Set(ByVal value As Decimal)
    Dim hasChanged As Boolean = False
    If (_current_onhand_value <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _current_onhand_value = value
      PropertyHasChanged("current_onhand_value")
    End If
  End Set
  End Property
  ''' <summary>
  ''' String backing field. It is Nothing by default and after a DBNull load; the setter does no
  ''' trimming or length check.
  ''' </summary>
  Private _line_description As String
  <DataMember> Public Overridable Property line_description() As String
  Get
    Return _line_description
  End Get
  Set(ByVal value As String)
    Dim hasChanged As Boolean = False
    ' Nothing and the empty string are distinct states. Nothing → "" goes to the Equals branch,
    ' "".Equals(Nothing) is False, and so it is reported as a change.
    If value Is Nothing Then
      If _line_description IsNot Nothing Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_line_description) Then
      hasChanged = True
    End If
    If hasChanged Then
      _line_description = value
      PropertyHasChanged("line_description")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Kept apart from line_description. No code here copies one into the other, so each needs its
  ''' own assignment or load key.
  ''' </summary>
  Private _item_description As String
  <DataMember> Public Overridable Property item_description() As String
  Get
    Return _item_description
  End Get
  Set(ByVal value As String)
    Dim hasChanged As Boolean = False
    If value Is Nothing Then
      If _item_description IsNot Nothing Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_item_description) Then
      hasChanged = True
    End If
    If hasChanged Then
      _item_description = value
      PropertyHasChanged("item_description")
    End If
  End Set
  End Property
  ''' <summary>
  ''' The other part of this class reads this value in Pr10DiffPerc, Pr10DiffAmt and
  ''' MarkupLastPurchaseCost, so changing it moves all three computed figures. Only the first two
  ''' take its absolute value.
  ''' </summary>
  Private _linetotal_exc As Decimal
  <DataMember> Public Overridable Property linetotal_exc() As Decimal
  Get
    Return _linetotal_exc
  End Get
  Set(ByVal value As Decimal)
    Dim hasChanged As Boolean = False
    If (_linetotal_exc <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _linetotal_exc = value
      PropertyHasChanged("linetotal_exc")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Source of Rep1Total and Rep2Total. With rep2no set, 101 splits into 50.5 and 50.5; without it,
  ''' Rep1Total is 101 and Rep2Total is 0.
  ''' </summary>
  Private _linetotal_exc_min_totaldisc As Decimal
  <DataMember> Public Overridable Property linetotal_exc_min_totaldisc() As Decimal
  Get
    Return _linetotal_exc_min_totaldisc
  End Get
  Set(ByVal value As Decimal)
    Dim hasChanged As Boolean = False
    If (_linetotal_exc_min_totaldisc <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _linetotal_exc_min_totaldisc = value
      PropertyHasChanged("linetotal_exc_min_totaldisc")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Held as loaded or set. No code here computes it from quantity and a price, so it is never
  ''' recalculated when those fields change.
  ''' </summary>
  Private _turnover As Decimal
  <DataMember> Public Overridable Property turnover() As Decimal
  Get
    Return _turnover
  End Get
  Set(ByVal value As Decimal)
    Dim hasChanged As Boolean = False
    If (_turnover <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _turnover = value
      PropertyHasChanged("turnover")
    End If
  End Set
  End Property
  ''' <summary>
  ''' MarkupLastPurchaseCost multiplies this by last_purchase_cost. A quantity of 0 makes that
  ''' product 0, and the markup then returns 100 instead of dividing.
  ''' </summary>
  Private _quantity As Decimal
  <DataMember> Public Overridable Property quantity() As Decimal
  Get
    Return _quantity
  End Get
  Set(ByVal value As Decimal)
    Dim hasChanged As Boolean = False
    If (_quantity <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _quantity = value
      PropertyHasChanged("quantity")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Unlike a Decimal field, a missing value stays visible here: after a DBNull load HasValue is
  ''' False rather than the field holding 0.
  ''' </summary>
  Private _stock_unit As Nullable(Of Integer)
  <DataMember> Public Overridable Property stock_unit() As Nullable(Of Integer)
  Get
    Return _stock_unit
  End Get
  Set(ByVal value As Nullable(Of Integer))
    Dim hasChanged As Boolean = False
    If Not value.HasValue Then
      If _stock_unit.HasValue Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_stock_unit) Then
      hasChanged = True
    End If
    If hasChanged Then
      _stock_unit = value
      PropertyHasChanged("stock_unit")
    End If
  End Set
  End Property
  ''' <summary>
  ''' 0 and Nothing are different states. Assigning 0 over Nothing goes through the Equals branch,
  ''' which is False, so it is reported as a change.
  ''' </summary>
  Private _stockno As Nullable(Of Integer)
  <DataMember> Public Overridable Property stockno() As Nullable(Of Integer)
  Get
    Return _stockno
  End Get
  Set(ByVal value As Nullable(Of Integer))
    Dim hasChanged As Boolean = False
    If Not value.HasValue Then
      If _stockno.HasValue Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_stockno) Then
      hasChanged = True
    End If
    If hasChanged Then
      _stockno = value
      PropertyHasChanged("stockno")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Held independently of unitprice_inc. Nothing here derives one from the other through vattype
  ''' or vatamount, so the two must each be loaded or set.
  ''' </summary>
  Private _unitprice_exc As Decimal
  <DataMember> Public Overridable Property unitprice_exc() As Decimal
  Get
    Return _unitprice_exc
  End Get
  Set(ByVal value As Decimal)
    Dim hasChanged As Boolean = False
    If (_unitprice_exc <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _unitprice_exc = value
      PropertyHasChanged("unitprice_exc")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Nullable key value. Loads set it to Nothing for DBNull; the setter treats Nothing → Nothing as
  ''' no change.
  ''' </summary>
  Private _docno As Nullable(Of Integer)
  <DataMember> Public Overridable Property docno() As Nullable(Of Integer)
  Get
    Return _docno
  End Get
  Set(ByVal value As Nullable(Of Integer))
    Dim hasChanged As Boolean = False
    If Not value.HasValue Then
      If _docno.HasValue Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_docno) Then
      hasChanged = True
    End If
    If hasChanged Then
      _docno = value
      PropertyHasChanged("docno")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Compared ordinally like the other strings, so "POS" → "pos" is a change that stores the new
  ''' casing and notifies.
  ''' </summary>
  Private _origin As String
  <DataMember> Public Overridable Property origin() As String
  Get
    Return _origin
  End Get
  Set(ByVal value As String)
    Dim hasChanged As Boolean = False
    If value Is Nothing Then
      If _origin IsNot Nothing Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_origin) Then
      hasChanged = True
    End If
    If hasChanged Then
      _origin = value
      PropertyHasChanged("origin")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Held separately from stock_unit and unit_quantity. Setting one does not refresh the others.
  ''' </summary>
  Private _unit_name As String
  <DataMember> Public Overridable Property unit_name() As String
  Get
    Return _unit_name
  End Get
  Set(ByVal value As String)
    Dim hasChanged As Boolean = False
    If value Is Nothing Then
      If _unit_name IsNot Nothing Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_unit_name) Then
      hasChanged = True
    End If
    If hasChanged Then
      _unit_name = value
      PropertyHasChanged("unit_name")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Decimal, so a fractional pack size such as 0.25 is kept exactly; a NULL column loads as 0.
  ''' </summary>
  Private _unit_quantity As Decimal
  <DataMember> Public Overridable Property unit_quantity() As Decimal
  Get
    Return _unit_quantity
  End Get
  Set(ByVal value As Decimal)
    Dim hasChanged As Boolean = False
    If (_unit_quantity <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _unit_quantity = value
      PropertyHasChanged("unit_quantity")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Case and trailing spaces matter in the change test. "A1 " replacing "A1" is stored and
  ''' notified.
  ''' </summary>
  Private _stcode As String
  <DataMember> Public Overridable Property stcode() As String
  Get
    Return _stcode
  End Get
  Set(ByVal value As String)
    Dim hasChanged As Boolean = False
    If value Is Nothing Then
      If _stcode IsNot Nothing Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_stcode) Then
      hasChanged = True
    End If
    If hasChanged Then
      _stcode = value
      PropertyHasChanged("stcode")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Boolean backing field. It is False by default and after a DBNull load, so NULL and False read
  ''' the same afterwards.
  ''' </summary>
  Private _serviceitem As Boolean
  <DataMember> Public Overridable Property serviceitem() As Boolean
  Get
    Return _serviceitem
  End Get
  Set(ByVal value As Boolean)
    Dim hasChanged As Boolean = False
    ' The setter notifies only on a flip, False → True or True → False. Assigning the same flag
    ' again does nothing.
    If (_serviceitem <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _serviceitem = value
      PropertyHasChanged("serviceitem")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Independent of serviceitem. Nothing here keeps the two flags consistent with each other.
  ''' </summary>
  Private _nsiitem As Boolean
  <DataMember> Public Overridable Property nsiitem() As Boolean
  Get
    Return _nsiitem
  End Get
  Set(ByVal value As Boolean)
    Dim hasChanged As Boolean = False
    If (_nsiitem <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _nsiitem = value
      PropertyHasChanged("nsiitem")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Nullable Date compared through DateTime.Equals, which compares ticks and ignores Kind. The
  ''' same instant in ticks marked Local versus Utc is therefore no change, and the old Kind is
  ''' kept.
  ''' </summary>
  Private _datum As Nullable(Of Date)
  <DataMember> Public Overridable Property datum() As Nullable(Of Date)
  Get
    Return _datum
  End Get
  Set(ByVal value As Nullable(Of Date))
    Dim hasChanged As Boolean = False
    If Not value.HasValue Then
      If _datum.HasValue Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_datum) Then
      hasChanged = True
    End If
    If hasChanged Then
      _datum = value
      PropertyHasChanged("datum")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Decimal like quantity, but held in its own field. A NULL source loads as 0.
  ''' </summary>
  Private _mqty As Decimal
  <DataMember> Public Overridable Property mqty() As Decimal
  Get
    Return _mqty
  End Get
  Set(ByVal value As Decimal)
    Dim hasChanged As Boolean = False
    If (_mqty <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _mqty = value
      PropertyHasChanged("mqty")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Null-aware string compare. Replacing Nothing with any text, even "", is a change.
  ''' </summary>
  Private _empcode As String
  <DataMember> Public Overridable Property empcode() As String
  Get
    Return _empcode
  End Get
  Set(ByVal value As String)
    Dim hasChanged As Boolean = False
    If value Is Nothing Then
      If _empcode IsNot Nothing Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_empcode) Then
      hasChanged = True
    End If
    If hasChanged Then
      _empcode = value
      PropertyHasChanged("empcode")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Read back from the reader with GetInt32 and widened into the Nullable field.
  ''' </summary>
  Private _empno As Nullable(Of Integer)
  <DataMember> Public Overridable Property empno() As Nullable(Of Integer)
  Get
    Return _empno
  End Get
  Set(ByVal value As Nullable(Of Integer))
    Dim hasChanged As Boolean = False
    If Not value.HasValue Then
      If _empno.HasValue Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_empno) Then
      hasChanged = True
    End If
    If hasChanged Then
      _empno = value
      PropertyHasChanged("empno")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Set independently of stgroupno and root_stgroup. Changing one leaves the other two as they
  ''' were.
  ''' </summary>
  Private _stgroup As String
  <DataMember> Public Overridable Property stgroup() As String
  Get
    Return _stgroup
  End Get
  Set(ByVal value As String)
    Dim hasChanged As Boolean = False
    If value Is Nothing Then
      If _stgroup IsNot Nothing Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_stgroup) Then
      hasChanged = True
    End If
    If hasChanged Then
      _stgroup = value
      PropertyHasChanged("stgroup")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Held alongside stgroup with no link in this code, so it is not updated when stgroup changes.
  ''' </summary>
  Private _root_stgroup As String
  <DataMember> Public Overridable Property root_stgroup() As String
  Get
    Return _root_stgroup
  End Get
  Set(ByVal value As String)
    Dim hasChanged As Boolean = False
    If value Is Nothing Then
      If _root_stgroup IsNot Nothing Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_root_stgroup) Then
      hasChanged = True
    End If
    If hasChanged Then
      _root_stgroup = value
      PropertyHasChanged("root_stgroup")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Nullable, so a missing value stays HasValue = False rather than 0.
  ''' </summary>
  Private _stgroupno As Nullable(Of Integer)
  <DataMember> Public Overridable Property stgroupno() As Nullable(Of Integer)
  Get
    Return _stgroupno
  End Get
  Set(ByVal value As Nullable(Of Integer))
    Dim hasChanged As Boolean = False
    If Not value.HasValue Then
      If _stgroupno.HasValue Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_stgroupno) Then
      hasChanged = True
    End If
    If hasChanged Then
      _stgroupno = value
      PropertyHasChanged("stgroupno")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Stored without checks. No code here compares it with maksimum_markup, so a minimum above the
  ''' maximum is accepted.
  ''' </summary>
  Private _minimum_markup As Decimal
  <DataMember> Public Overridable Property minimum_markup() As Decimal
  Get
    Return _minimum_markup
  End Get
  Set(ByVal value As Decimal)
    Dim hasChanged As Boolean = False
    If (_minimum_markup <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _minimum_markup = value
      PropertyHasChanged("minimum_markup")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Name used as spelled. It is the key in _Fields, both loaders, _ToDictionary and the
  ''' PropertyHasChanged call, so changing the spelling means changing every one of those and
  ''' whatever supplies the key.
  ''' </summary>
  Private _maksimum_markup As Decimal
  <DataMember> Public Overridable Property maksimum_markup() As Decimal
  Get
    Return _maksimum_markup
  End Get
  Set(ByVal value As Decimal)
    Dim hasChanged As Boolean = False
    If (_maksimum_markup <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _maksimum_markup = value
      PropertyHasChanged("maksimum_markup")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Nullable Integer, so an empty value survives a round trip through _ToDictionary and
  ''' _FromDictionary as Nothing.
  ''' </summary>
  Private _accountno_cos As Nullable(Of Integer)
  <DataMember> Public Overridable Property accountno_cos() As Nullable(Of Integer)
  Get
    Return _accountno_cos
  End Get
  Set(ByVal value As Nullable(Of Integer))
    Dim hasChanged As Boolean = False
    If Not value.HasValue Then
      If _accountno_cos.HasValue Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_accountno_cos) Then
      hasChanged = True
    End If
    If hasChanged Then
      _accountno_cos = value
      PropertyHasChanged("accountno_cos")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Separate from accountno_cos. Nothing here requires the two to differ or to be set together.
  ''' </summary>
  Private _accountno_stock As Nullable(Of Integer)
  <DataMember> Public Overridable Property accountno_stock() As Nullable(Of Integer)
  Get
    Return _accountno_stock
  End Get
  Set(ByVal value As Nullable(Of Integer))
    Dim hasChanged As Boolean = False
    If Not value.HasValue Then
      If _accountno_stock.HasValue Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_accountno_stock) Then
      hasChanged = True
    End If
    If hasChanged Then
      _accountno_stock = value
      PropertyHasChanged("accountno_stock")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Plain Integer, unlike the Nullable(Of Integer) fields such as stockno. It cannot hold Nothing,
  ''' a DBNull load sets 0, and the setter has no HasValue branch.
  ''' </summary>
  Private _stbinno As Integer
  <DataMember> Public Overridable Property stbinno() As Integer
  Get
    Return _stbinno
  End Get
  Set(ByVal value As Integer)
    Dim hasChanged As Boolean = False
    If (_stbinno <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _stbinno = value
      PropertyHasChanged("stbinno")
    End If
  End Set
  End Property
  ''' <summary>
  ''' String counterpart held next to stbinno. Setting one does not update the other.
  ''' </summary>
  Private _stbin As String
  <DataMember> Public Overridable Property stbin() As String
  Get
    Return _stbin
  End Get
  Set(ByVal value As String)
    Dim hasChanged As Boolean = False
    If value Is Nothing Then
      If _stbin IsNot Nothing Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_stbin) Then
      hasChanged = True
    End If
    If hasChanged Then
      _stbin = value
      PropertyHasChanged("stbin")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Divisor in Pr10DiffPerc. When it is 0, that property divides by 1 instead, so linetotal_exc 50
  ''' gives (50 − 1) × 100 = 4900.
  ''' </summary>
  Private _pr10 As Decimal
  <DataMember> Public Overridable Property pr10() As Decimal
  Get
    Return _pr10
  End Get
  Set(ByVal value As Decimal)
    Dim hasChanged As Boolean = False
    If (_pr10 <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _pr10 = value
      PropertyHasChanged("pr10")
    End If
  End Set
  End Property
  ''' <summary>
  ''' A separate Decimal. Pr10DiffPerc and Pr10DiffAmt read pr10, not this field.
  ''' </summary>
  Private _pr10_exc_notext As Decimal
  <DataMember> Public Overridable Property pr10_exc_notext() As Decimal
  Get
    Return _pr10_exc_notext
  End Get
  Set(ByVal value As Decimal)
    Dim hasChanged As Boolean = False
    If (_pr10_exc_notext <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _pr10_exc_notext = value
      PropertyHasChanged("pr10_exc_notext")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Text field compared ordinally. Two names that differ only in case count as different.
  ''' </summary>
  Private _customer As String
  <DataMember> Public Overridable Property customer() As String
  Get
    Return _customer
  End Get
  Set(ByVal value As String)
    Dim hasChanged As Boolean = False
    If value Is Nothing Then
      If _customer IsNot Nothing Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_customer) Then
      hasChanged = True
    End If
    If hasChanged Then
      _customer = value
      PropertyHasChanged("customer")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Stored value only. Nothing here derives profit, mu or margin from it, so changing cost leaves
  ''' those three as they were.
  ''' </summary>
  Private _cost As Decimal
  <DataMember> Public Overridable Property cost() As Decimal
  Get
    Return _cost
  End Get
  Set(ByVal value As Decimal)
    Dim hasChanged As Boolean = False
    If (_cost <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _cost = value
      PropertyHasChanged("cost")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Loaded or set as given, never computed here from turnover and cost.
  ''' </summary>
  Private _profit As Decimal
  <DataMember> Public Overridable Property profit() As Decimal
  Get
    Return _profit
  End Get
  Set(ByVal value As Decimal)
    Dim hasChanged As Boolean = False
    If (_profit <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _profit = value
      PropertyHasChanged("profit")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Decimal held as given. A NULL source loads as 0, which cannot be told apart from a real zero.
  ''' </summary>
  Private _mu As Decimal
  <DataMember> Public Overridable Property mu() As Decimal
  Get
    Return _mu
  End Get
  Set(ByVal value As Decimal)
    Dim hasChanged As Boolean = False
    If (_mu <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _mu = value
      PropertyHasChanged("mu")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Independent of mu. Nothing here recomputes either one when profit or cost changes.
  ''' </summary>
  Private _margin As Decimal
  <DataMember> Public Overridable Property margin() As Decimal
  Get
    Return _margin
  End Get
  Set(ByVal value As Decimal)
    Dim hasChanged As Boolean = False
    If (_margin <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _margin = value
      PropertyHasChanged("margin")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Boolean flag that nothing here ties to jobcardno. The flag can be True while jobcardno has no
  ''' value.
  ''' </summary>
  Private _from_jobcard As Boolean
  <DataMember> Public Overridable Property from_jobcard() As Boolean
  Get
    Return _from_jobcard
  End Get
  Set(ByVal value As Boolean)
    Dim hasChanged As Boolean = False
    If (_from_jobcard <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _from_jobcard = value
      PropertyHasChanged("from_jobcard")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Nullable, so HasValue is False after a NULL load, whatever from_jobcard holds.
  ''' </summary>
  Private _jobcardno As Nullable(Of Integer)
  <DataMember> Public Overridable Property jobcardno() As Nullable(Of Integer)
  Get
    Return _jobcardno
  End Get
  Set(ByVal value As Nullable(Of Integer))
    Dim hasChanged As Boolean = False
    If Not value.HasValue Then
      If _jobcardno.HasValue Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_jobcardno) Then
      hasChanged = True
    End If
    If hasChanged Then
      _jobcardno = value
      PropertyHasChanged("jobcardno")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Plain text. Nothing here parses or splits the group list it may contain.
  ''' </summary>
  Private _db_groups As String
  <DataMember> Public Overridable Property db_groups() As String
  Get
    Return _db_groups
  End Get
  Set(ByVal value As String)
    Dim hasChanged As Boolean = False
    If value Is Nothing Then
      If _db_groups IsNot Nothing Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_db_groups) Then
      hasChanged = True
    End If
    If hasChanged Then
      _db_groups = value
      PropertyHasChanged("db_groups")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Kept separate from db_status2no. Setting the text does not set the number, and the reverse is
  ''' also true.
  ''' </summary>
  Private _db_status2 As String
  <DataMember> Public Overridable Property db_status2() As String
  Get
    Return _db_status2
  End Get
  Set(ByVal value As String)
    Dim hasChanged As Boolean = False
    If value Is Nothing Then
      If _db_status2 IsNot Nothing Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_db_status2) Then
      hasChanged = True
    End If
    If hasChanged Then
      _db_status2 = value
      PropertyHasChanged("db_status2")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Nullable Integer; a reader NULL leaves it with no value.
  ''' </summary>
  Private _db_status2no As Nullable(Of Integer)
  <DataMember> Public Overridable Property db_status2no() As Nullable(Of Integer)
  Get
    Return _db_status2no
  End Get
  Set(ByVal value As Nullable(Of Integer))
    Dim hasChanged As Boolean = False
    If Not value.HasValue Then
      If _db_status2no.HasValue Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_db_status2no) Then
      hasChanged = True
    End If
    If hasChanged Then
      _db_status2no = value
      PropertyHasChanged("db_status2no")
    End If
  End Set
  End Property
  ''' <summary>
  ''' String field; "" and Nothing are distinct values in the setter's test.
  ''' </summary>
  Private _db_area As String
  <DataMember> Public Overridable Property db_area() As String
  Get
    Return _db_area
  End Get
  Set(ByVal value As String)
    Dim hasChanged As Boolean = False
    If value Is Nothing Then
      If _db_area IsNot Nothing Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_db_area) Then
      hasChanged = True
    End If
    If hasChanged Then
      _db_area = value
      PropertyHasChanged("db_area")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Set independently of supplier_code.
  ''' </summary>
  Private _supplier_name As String
  <DataMember> Public Overridable Property supplier_name() As String
  Get
    Return _supplier_name
  End Get
  Set(ByVal value As String)
    Dim hasChanged As Boolean = False
    If value Is Nothing Then
      If _supplier_name IsNot Nothing Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_supplier_name) Then
      hasChanged = True
    End If
    If hasChanged Then
      _supplier_name = value
      PropertyHasChanged("supplier_name")
    End If
  End Set
  End Property
  ''' <summary>
  ''' The ordinal compare treats "S01" and "s01" as a change.
  ''' </summary>
  Private _supplier_code As String
  <DataMember> Public Overridable Property supplier_code() As String
  Get
    Return _supplier_code
  End Get
  Set(ByVal value As String)
    Dim hasChanged As Boolean = False
    If value Is Nothing Then
      If _supplier_code IsNot Nothing Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_supplier_code) Then
      hasChanged = True
    End If
    If hasChanged Then
      _supplier_code = value
      PropertyHasChanged("supplier_code")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Nullable; branch_name is held separately and is not looked up from it.
  ''' </summary>
  Private _branchno As Nullable(Of Integer)
  <DataMember> Public Overridable Property branchno() As Nullable(Of Integer)
  Get
    Return _branchno
  End Get
  Set(ByVal value As Nullable(Of Integer))
    Dim hasChanged As Boolean = False
    If Not value.HasValue Then
      If _branchno.HasValue Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_branchno) Then
      hasChanged = True
    End If
    If hasChanged Then
      _branchno = value
      PropertyHasChanged("branchno")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Plain text held as given.
  ''' </summary>
  Private _dealer_nametrading As String
  <DataMember> Public Overridable Property dealer_nametrading() As String
  Get
    Return _dealer_nametrading
  End Get
  Set(ByVal value As String)
    Dim hasChanged As Boolean = False
    If value Is Nothing Then
      If _dealer_nametrading IsNot Nothing Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_dealer_nametrading) Then
      hasChanged = True
    End If
    If hasChanged Then
      _dealer_nametrading = value
      PropertyHasChanged("dealer_nametrading")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Loaded from the "brand_name" key or column; when that is absent, a load leaves the current
  ''' text.
  ''' </summary>
  Private _brand_name As String
  <DataMember> Public Overridable Property brand_name() As String
  Get
    Return _brand_name
  End Get
  Set(ByVal value As String)
    Dim hasChanged As Boolean = False
    If value Is Nothing Then
      If _brand_name IsNot Nothing Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_brand_name) Then
      hasChanged = True
    End If
    If hasChanged Then
      _brand_name = value
      PropertyHasChanged("brand_name")
    End If
  End Set
  End Property
  ''' <summary>
  ''' False after a NULL load, so a NULL source and an explicit False cannot be told apart.
  ''' </summary>
  Private _is_consignment As Boolean
  <DataMember> Public Overridable Property is_consignment() As Boolean
  Get
    Return _is_consignment
  End Get
  Set(ByVal value As Boolean)
    Dim hasChanged As Boolean = False
    If (_is_consignment <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _is_consignment = value
      PropertyHasChanged("is_consignment")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Boolean with the flip-only notification of the other flags.
  ''' </summary>
  Private _is_variable_price As Boolean
  <DataMember> Public Overridable Property is_variable_price() As Boolean
  Get
    Return _is_variable_price
  End Get
  Set(ByVal value As Boolean)
    Dim hasChanged As Boolean = False
    If (_is_variable_price <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _is_variable_price = value
      PropertyHasChanged("is_variable_price")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Stored, not computed. Nothing here derives it from linetotal_inc minus linetotal_exc, so it is
  ''' not refreshed when those change.
  ''' </summary>
  Private _vatamount As Decimal
  <DataMember> Public Overridable Property vatamount() As Decimal
  Get
    Return _vatamount
  End Get
  Set(ByVal value As Decimal)
    Dim hasChanged As Boolean = False
    If (_vatamount <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _vatamount = value
      PropertyHasChanged("vatamount")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Held apart from linetotal_exc_min_totaldisc. Changing it does not alter the rep split totals.
  ''' </summary>
  Private _discount_amount As Decimal
  <DataMember> Public Overridable Property discount_amount() As Decimal
  Get
    Return _discount_amount
  End Get
  Set(ByVal value As Decimal)
    Dim hasChanged As Boolean = False
    If (_discount_amount <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _discount_amount = value
      PropertyHasChanged("discount_amount")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Loads overwrite this flag like any other column, so a reload from a source carrying "selected"
  ''' replaces a value the user set.
  ''' </summary>
  Private _selected As Boolean
  <DataMember> Public Overridable Property selected() As Boolean
  Get
    Return _selected
  End Get
  Set(ByVal value As Boolean)
    Dim hasChanged As Boolean = False
    If (_selected <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _selected = value
      PropertyHasChanged("selected")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Nullable key; 0 and Nothing are distinct here.
  ''' </summary>
  Private _auditno As Nullable(Of Integer)
  <DataMember> Public Overridable Property auditno() As Nullable(Of Integer)
  Get
    Return _auditno
  End Get
  Set(ByVal value As Nullable(Of Integer))
    Dim hasChanged As Boolean = False
    If Not value.HasValue Then
      If _auditno.HasValue Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_auditno) Then
      hasChanged = True
    End If
    If hasChanged Then
      _auditno = value
      PropertyHasChanged("auditno")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Separate from detail_salesorderno. The two come from different keys and nothing here
  ''' reconciles them.
  ''' </summary>
  Private _salesorderno As Nullable(Of Integer)
  <DataMember> Public Overridable Property salesorderno() As Nullable(Of Integer)
  Get
    Return _salesorderno
  End Get
  Set(ByVal value As Nullable(Of Integer))
    Dim hasChanged As Boolean = False
    If Not value.HasValue Then
      If _salesorderno.HasValue Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_salesorderno) Then
      hasChanged = True
    End If
    If hasChanged Then
      _salesorderno = value
      PropertyHasChanged("salesorderno")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Nullable Integer; a NULL load leaves HasValue False.
  ''' </summary>
  Private _detail_quoteno As Nullable(Of Integer)
  <DataMember> Public Overridable Property detail_quoteno() As Nullable(Of Integer)
  Get
    Return _detail_quoteno
  End Get
  Set(ByVal value As Nullable(Of Integer))
    Dim hasChanged As Boolean = False
    If Not value.HasValue Then
      If _detail_quoteno.HasValue Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_detail_quoteno) Then
      hasChanged = True
    End If
    If hasChanged Then
      _detail_quoteno = value
      PropertyHasChanged("detail_quoteno")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Independent of salesorderno. Either can be set without the other.
  ''' </summary>
  Private _detail_salesorderno As Nullable(Of Integer)
  <DataMember> Public Overridable Property detail_salesorderno() As Nullable(Of Integer)
  Get
    Return _detail_salesorderno
  End Get
  Set(ByVal value As Nullable(Of Integer))
    Dim hasChanged As Boolean = False
    If Not value.HasValue Then
      If _detail_salesorderno.HasValue Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_detail_salesorderno) Then
      hasChanged = True
    End If
    If hasChanged Then
      _detail_salesorderno = value
      PropertyHasChanged("detail_salesorderno")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Separate from jobcardno. Nothing here requires the two to match.
  ''' </summary>
  Private _detail_jobcardno As Nullable(Of Integer)
  <DataMember> Public Overridable Property detail_jobcardno() As Nullable(Of Integer)
  Get
    Return _detail_jobcardno
  End Get
  Set(ByVal value As Nullable(Of Integer))
    Dim hasChanged As Boolean = False
    If Not value.HasValue Then
      If _detail_jobcardno.HasValue Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_detail_jobcardno) Then
      hasChanged = True
    End If
    If hasChanged Then
      _detail_jobcardno = value
      PropertyHasChanged("detail_jobcardno")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Nullable; warehouse_name is held separately and is not derived from it.
  ''' </summary>
  Private _warehouseno As Nullable(Of Integer)
  <DataMember> Public Overridable Property warehouseno() As Nullable(Of Integer)
  Get
    Return _warehouseno
  End Get
  Set(ByVal value As Nullable(Of Integer))
    Dim hasChanged As Boolean = False
    If Not value.HasValue Then
      If _warehouseno.HasValue Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_warehouseno) Then
      hasChanged = True
    End If
    If hasChanged Then
      _warehouseno = value
      PropertyHasChanged("warehouseno")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Text loaded as given.
  ''' </summary>
  Private _warehouse_name As String
  <DataMember> Public Overridable Property warehouse_name() As String
  Get
    Return _warehouse_name
  End Get
  Set(ByVal value As String)
    Dim hasChanged As Boolean = False
    If value Is Nothing Then
      If _warehouse_name IsNot Nothing Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_warehouse_name) Then
      hasChanged = True
    End If
    If hasChanged Then
      _warehouse_name = value
      PropertyHasChanged("warehouse_name")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Held independently of branchno.
  ''' </summary>
  Private _branch_name As String
  <DataMember> Public Overridable Property branch_name() As String
  Get
    Return _branch_name
  End Get
  Set(ByVal value As String)
    Dim hasChanged As Boolean = False
    If value Is Nothing Then
      If _branch_name IsNot Nothing Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_branch_name) Then
      hasChanged = True
    End If
    If hasChanged Then
      _branch_name = value
      PropertyHasChanged("branch_name")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Nullable Date with tick-exact comparison, ignoring Kind, like datum.
  ''' </summary>
  Private _editdate As Nullable(Of Date)
  <DataMember> Public Overridable Property editdate() As Nullable(Of Date)
  Get
    Return _editdate
  End Get
  Set(ByVal value As Nullable(Of Date))
    Dim hasChanged As Boolean = False
    If Not value.HasValue Then
      If _editdate.HasValue Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_editdate) Then
      hasChanged = True
    End If
    If hasChanged Then
      _editdate = value
      PropertyHasChanged("editdate")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Plain text; the setter does no format check.
  ''' </summary>
  Private _lot_reference As String
  <DataMember> Public Overridable Property lot_reference() As String
  Get
    Return _lot_reference
  End Get
  Set(ByVal value As String)
    Dim hasChanged As Boolean = False
    If value Is Nothing Then
      If _lot_reference IsNot Nothing Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_lot_reference) Then
      hasChanged = True
    End If
    If hasChanged Then
      _lot_reference = value
      PropertyHasChanged("lot_reference")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Boolean, False after a NULL load.
  ''' </summary>
  Private _has_commission As Boolean
  <DataMember> Public Overridable Property has_commission() As Boolean
  Get
    Return _has_commission
  End Get
  Set(ByVal value As Boolean)
    Dim hasChanged As Boolean = False
    If (_has_commission <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _has_commission = value
      PropertyHasChanged("has_commission")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Separate from empcode and rep2_empcode. Nothing here copies between them.
  ''' </summary>
  Private _customer_rep_empcode As String
  <DataMember> Public Overridable Property customer_rep_empcode() As String
  Get
    Return _customer_rep_empcode
  End Get
  Set(ByVal value As String)
    Dim hasChanged As Boolean = False
    If value Is Nothing Then
      If _customer_rep_empcode IsNot Nothing Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_customer_rep_empcode) Then
      hasChanged = True
    End If
    If hasChanged Then
      _customer_rep_empcode = value
      PropertyHasChanged("customer_rep_empcode")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Ordinal, case-sensitive change test.
  ''' </summary>
  Private _dbcode As String
  <DataMember> Public Overridable Property dbcode() As String
  Get
    Return _dbcode
  End Get
  Set(ByVal value As String)
    Dim hasChanged As Boolean = False
    If value Is Nothing Then
      If _dbcode IsNot Nothing Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_dbcode) Then
      hasChanged = True
    End If
    If hasChanged Then
      _dbcode = value
      PropertyHasChanged("dbcode")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Text held as given. Nothing here checks it against cash_or_account.
  ''' </summary>
  Private _paytype As String
  <DataMember> Public Overridable Property paytype() As String
  Get
    Return _paytype
  End Get
  Set(ByVal value As String)
    Dim hasChanged As Boolean = False
    If value Is Nothing Then
      If _paytype IsNot Nothing Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_paytype) Then
      hasChanged = True
    End If
    If hasChanged Then
      _paytype = value
      PropertyHasChanged("paytype")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Plain string; "" replacing Nothing is a change.
  ''' </summary>
  Private _cash_or_account As String
  <DataMember> Public Overridable Property cash_or_account() As String
  Get
    Return _cash_or_account
  End Get
  Set(ByVal value As String)
    Dim hasChanged As Boolean = False
    If value Is Nothing Then
      If _cash_or_account IsNot Nothing Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_cash_or_account) Then
      hasChanged = True
    End If
    If hasChanged Then
      _cash_or_account = value
      PropertyHasChanged("cash_or_account")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Nullable Integer held apart from customer and dbcode.
  ''' </summary>
  Private _customerno As Nullable(Of Integer)
  <DataMember> Public Overridable Property customerno() As Nullable(Of Integer)
  Get
    Return _customerno
  End Get
  Set(ByVal value As Nullable(Of Integer))
    Dim hasChanged As Boolean = False
    If Not value.HasValue Then
      If _customerno.HasValue Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_customerno) Then
      hasChanged = True
    End If
    If hasChanged Then
      _customerno = value
      PropertyHasChanged("customerno")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Stored flag. Nothing here flips the sign of quantity or the totals when it is True.
  ''' </summary>
  Private _is_return As Boolean
  <DataMember> Public Overridable Property is_return() As Boolean
  Get
    Return _is_return
  End Get
  Set(ByVal value As Boolean)
    Dim hasChanged As Boolean = False
    If (_is_return <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _is_return = value
      PropertyHasChanged("is_return")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Held apart from editdate. Moving editdate from 09:00 to 14:00 leaves edit_hour at its old
  ''' value.
  ''' </summary>
  Private _edit_hour As Nullable(Of Integer)
  <DataMember> Public Overridable Property edit_hour() As Nullable(Of Integer)
  Get
    Return _edit_hour
  End Get
  Set(ByVal value As Nullable(Of Integer))
    Dim hasChanged As Boolean = False
    If Not value.HasValue Then
      If _edit_hour.HasValue Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_edit_hour) Then
      hasChanged = True
    End If
    If hasChanged Then
      _edit_hour = value
      PropertyHasChanged("edit_hour")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Not derived from unitprice_exc and vattype here, so each is kept as loaded or set.
  ''' </summary>
  Private _unitprice_inc As Decimal
  <DataMember> Public Overridable Property unitprice_inc() As Decimal
  Get
    Return _unitprice_inc
  End Get
  Set(ByVal value As Decimal)
    Dim hasChanged As Boolean = False
    If (_unitprice_inc <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _unitprice_inc = value
      PropertyHasChanged("unitprice_inc")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Independent of linetotal_exc. The computed figures in the other part read only the exclusive
  ''' total.
  ''' </summary>
  Private _linetotal_inc As Decimal
  <DataMember> Public Overridable Property linetotal_inc() As Decimal
  Get
    Return _linetotal_inc
  End Get
  Set(ByVal value As Decimal)
    Dim hasChanged As Boolean = False
    If (_linetotal_inc <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _linetotal_inc = value
      PropertyHasChanged("linetotal_inc")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Nullable Integer; vat_description is held separately and not looked up from it.
  ''' </summary>
  Private _vattype As Nullable(Of Integer)
  <DataMember> Public Overridable Property vattype() As Nullable(Of Integer)
  Get
    Return _vattype
  End Get
  Set(ByVal value As Nullable(Of Integer))
    Dim hasChanged As Boolean = False
    If Not value.HasValue Then
      If _vattype.HasValue Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_vattype) Then
      hasChanged = True
    End If
    If hasChanged Then
      _vattype = value
      PropertyHasChanged("vattype")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Text loaded as given.
  ''' </summary>
  Private _vat_description As String
  <DataMember> Public Overridable Property vat_description() As String
  Get
    Return _vat_description
  End Get
  Set(ByVal value As String)
    Dim hasChanged As Boolean = False
    If value Is Nothing Then
      If _vat_description IsNot Nothing Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_vat_description) Then
      hasChanged = True
    End If
    If hasChanged Then
      _vat_description = value
      PropertyHasChanged("vat_description")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Decimal with no range check, so negative masses are stored as given.
  ''' </summary>
  Private _mass_kg As Decimal
  <DataMember> Public Overridable Property mass_kg() As Decimal
  Get
    Return _mass_kg
  End Get
  Set(ByVal value As Decimal)
    Dim hasChanged As Boolean = False
    If (_mass_kg <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _mass_kg = value
      PropertyHasChanged("mass_kg")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Not computed here as mass_kg × quantity, so it does not follow changes to either.
  ''' </summary>
  Private _mass_kg_ext As Decimal
  <DataMember> Public Overridable Property mass_kg_ext() As Decimal
  Get
    Return _mass_kg_ext
  End Get
  Set(ByVal value As Decimal)
    Dim hasChanged As Boolean = False
    If (_mass_kg_ext <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _mass_kg_ext = value
      PropertyHasChanged("mass_kg_ext")
    End If
  End Set
  End Property
  ''' <summary>
  ''' First of four parallel description strings, each with its own key and its own change
  ''' notification.
  ''' </summary>
  Private _customlist1_description As String
  <DataMember> Public Overridable Property customlist1_description() As String
  Get
    Return _customlist1_description
  End Get
  Set(ByVal value As String)
    Dim hasChanged As Boolean = False
    If value Is Nothing Then
      If _customlist1_description IsNot Nothing Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_customlist1_description) Then
      hasChanged = True
    End If
    If hasChanged Then
      _customlist1_description = value
      PropertyHasChanged("customlist1_description")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Same handling as customlist1_description, under its own key.
  ''' </summary>
  Private _customlist2_description As String
  <DataMember> Public Overridable Property customlist2_description() As String
  Get
    Return _customlist2_description
  End Get
  Set(ByVal value As String)
    Dim hasChanged As Boolean = False
    If value Is Nothing Then
      If _customlist2_description IsNot Nothing Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_customlist2_description) Then
      hasChanged = True
    End If
    If hasChanged Then
      _customlist2_description = value
      PropertyHasChanged("customlist2_description")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Independent of the other customlist fields.
  ''' </summary>
  Private _customlist3_description As String
  <DataMember> Public Overridable Property customlist3_description() As String
  Get
    Return _customlist3_description
  End Get
  Set(ByVal value As String)
    Dim hasChanged As Boolean = False
    If value Is Nothing Then
      If _customlist3_description IsNot Nothing Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_customlist3_description) Then
      hasChanged = True
    End If
    If hasChanged Then
      _customlist3_description = value
      PropertyHasChanged("customlist3_description")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Last of the four; setting it does not touch the other three.
  ''' </summary>
  Private _customlist4_description As String
  <DataMember> Public Overridable Property customlist4_description() As String
  Get
    Return _customlist4_description
  End Get
  Set(ByVal value As String)
    Dim hasChanged As Boolean = False
    If value Is Nothing Then
      If _customlist4_description IsNot Nothing Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_customlist4_description) Then
      hasChanged = True
    End If
    If hasChanged Then
      _customlist4_description = value
      PropertyHasChanged("customlist4_description")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Nullable Integer. Rep1Total and Rep2Total do not read it; they read rep2no.
  ''' </summary>
  Private _repno As Nullable(Of Integer)
  <DataMember> Public Overridable Property repno() As Nullable(Of Integer)
  Get
    Return _repno
  End Get
  Set(ByVal value As Nullable(Of Integer))
    Dim hasChanged As Boolean = False
    If Not value.HasValue Then
      If _repno.HasValue Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_repno) Then
      hasChanged = True
    End If
    If hasChanged Then
      _repno = value
      PropertyHasChanged("repno")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Rep1Total and Rep2Total check only HasValue, so any number, even 0, makes them split the line
  ''' total in half.
  ''' </summary>
  Private _rep2no As Nullable(Of Integer)
  <DataMember> Public Overridable Property rep2no() As Nullable(Of Integer)
  Get
    Return _rep2no
  End Get
  Set(ByVal value As Nullable(Of Integer))
    Dim hasChanged As Boolean = False
    If Not value.HasValue Then
      If _rep2no.HasValue Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_rep2no) Then
      hasChanged = True
    End If
    If hasChanged Then
      _rep2no = value
      PropertyHasChanged("rep2no")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Held separately from rep2no. Setting the code alone does not trigger the split.
  ''' </summary>
  Private _rep2_empcode As String
  <DataMember> Public Overridable Property rep2_empcode() As String
  Get
    Return _rep2_empcode
  End Get
  Set(ByVal value As String)
    Dim hasChanged As Boolean = False
    If value Is Nothing Then
      If _rep2_empcode IsNot Nothing Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_rep2_empcode) Then
      hasChanged = True
    End If
    If hasChanged Then
      _rep2_empcode = value
      PropertyHasChanged("rep2_empcode")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Decimal, fractional allowed; held apart from current_onhand.
  ''' </summary>
  Private _current_wh_quantity_on_hand As Decimal
  <DataMember> Public Overridable Property current_wh_quantity_on_hand() As Decimal
  Get
    Return _current_wh_quantity_on_hand
  End Get
  Set(ByVal value As Decimal)
    Dim hasChanged As Boolean = False
    If (_current_wh_quantity_on_hand <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _current_wh_quantity_on_hand = value
      PropertyHasChanged("current_wh_quantity_on_hand")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Stored as loaded. A NULL source gives 0.
  ''' </summary>
  Private _onorder As Decimal
  <DataMember> Public Overridable Property onorder() As Decimal
  Get
    Return _onorder
  End Get
  Set(ByVal value As Decimal)
    Dim hasChanged As Boolean = False
    If (_onorder <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _onorder = value
      PropertyHasChanged("onorder")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Decimal held as given. Nothing here averages anything into it.
  ''' </summary>
  Private _averagesales As Decimal
  <DataMember> Public Overridable Property averagesales() As Decimal
  Get
    Return _averagesales
  End Get
  Set(ByVal value As Decimal)
    Dim hasChanged As Boolean = False
    If (_averagesales <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _averagesales = value
      PropertyHasChanged("averagesales")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Not derived from special_exc here; both are set or loaded independently.
  ''' </summary>
  Private _special_inc As Decimal
  <DataMember> Public Overridable Property special_inc() As Decimal
  Get
    Return _special_inc
  End Get
  Set(ByVal value As Decimal)
    Dim hasChanged As Boolean = False
    If (_special_inc <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _special_inc = value
      PropertyHasChanged("special_inc")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Independent of special_inc.
  ''' </summary>
  Private _special_exc As Decimal
  <DataMember> Public Overridable Property special_exc() As Decimal
  Get
    Return _special_exc
  End Get
  Set(ByVal value As Decimal)
    Dim hasChanged As Boolean = False
    If (_special_exc <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _special_exc = value
      PropertyHasChanged("special_exc")
    End If
  End Set
  End Property
  ''' <summary>
  ''' MarkupLastPurchaseCost multiplies it by quantity. A 0 here, including one from a NULL load,
  ''' makes that property return 100.
  ''' </summary>
  Private _last_purchase_cost As Decimal
  <DataMember> Public Overridable Property last_purchase_cost() As Decimal
  Get
    Return _last_purchase_cost
  End Get
  Set(ByVal value As Decimal)
    Dim hasChanged As Boolean = False
    If (_last_purchase_cost <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _last_purchase_cost = value
      PropertyHasChanged("last_purchase_cost")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Boolean flag, False after a NULL load.
  ''' </summary>
  Private _bom As Boolean
  <DataMember> Public Overridable Property bom() As Boolean
  Get
    Return _bom
  End Get
  Set(ByVal value As Boolean)
    Dim hasChanged As Boolean = False
    If (_bom <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _bom = value
      PropertyHasChanged("bom")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Independent of bom; nothing here makes the two exclusive.
  ''' </summary>
  Private _recipeitem As Boolean
  <DataMember> Public Overridable Property recipeitem() As Boolean
  Get
    Return _recipeitem
  End Get
  Set(ByVal value As Boolean)
    Dim hasChanged As Boolean = False
    If (_recipeitem <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _recipeitem = value
      PropertyHasChanged("recipeitem")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Plain flag with flip-only notification.
  ''' </summary>
  Private _is_labour As Boolean
  <DataMember> Public Overridable Property is_labour() As Boolean
  Get
    Return _is_labour
  End Get
  Set(ByVal value As Boolean)
    Dim hasChanged As Boolean = False
    If (_is_labour <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _is_labour = value
      PropertyHasChanged("is_labour")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Not checked against customer_creditlimit. The flag can be False while a limit is stored.
  ''' </summary>
  Private _customer_has_creditlimit As Boolean
  <DataMember> Public Overridable Property customer_has_creditlimit() As Boolean
  Get
    Return _customer_has_creditlimit
  End Get
  Set(ByVal value As Boolean)
    Dim hasChanged As Boolean = False
    If (_customer_has_creditlimit <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _customer_has_creditlimit = value
      PropertyHasChanged("customer_has_creditlimit")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Decimal limit held as given. Nothing here compares a total against it.
  ''' </summary>
  Private _customer_creditlimit As Decimal
  <DataMember> Public Overridable Property customer_creditlimit() As Decimal
  Get
    Return _customer_creditlimit
  End Get
  Set(ByVal value As Decimal)
    Dim hasChanged As Boolean = False
    If (_customer_creditlimit <> value) Then
      hasChanged = True
    End If
    If hasChanged Then
      _customer_creditlimit = value
      PropertyHasChanged("customer_creditlimit")
    End If
  End Set
  End Property
  ''' <summary>
  ''' Last field in this part. Its key also ends _Fields, _FromDictionary, _ToDictionary and
  ''' _FromSQLReader.
  ''' </summary>
  Private _customer_orderno As String
  <DataMember> Public Overridable Property customer_orderno() As String
  Get
    Return _customer_orderno
  End Get
  Set(ByVal value As String)
    Dim hasChanged As Boolean = False
    If value Is Nothing Then
      If _customer_orderno IsNot Nothing Then
        hasChanged = True
      End If
    ElseIf Not value.Equals(_customer_orderno) Then
      hasChanged = True
    End If
    If hasChanged Then
      _customer_orderno = value
      PropertyHasChanged("customer_orderno")
    End If
  End Set
  End Property

#Region " FieldNames - Generated "
''' <summary>
''' Builds a new name-to-type map on each call; the caller owns the result. Nullable types appear as
''' Nullable(Of T), so the Nullable(Of Integer) fields can be told apart from the plain Integer
''' stbinno.
''' </summary>
Private Shared Function _Fields() As Dictionary(Of String, Type)
' Capacity 101 matches the 101 entries added below, so filling the map causes no resize.
Dim result As New Dictionary(Of String, Type)(101)
' Dictionary.Add throws on a repeated key. Each field name may appear here only once.
result.Add("detailno", GetType(Nullable(Of Integer)))
result.Add("costprice", GetType(Decimal))
result.Add("current_avgcost", GetType(Decimal))
result.Add("current_avgcostdiff", GetType(Decimal))
result.Add("current_onhand", GetType(Decimal))
result.Add("current_onhand_value", GetType(Decimal))
result.Add("line_description", GetType(String))
result.Add("item_description", GetType(String))
result.Add("linetotal_exc", GetType(Decimal))
result.Add("linetotal_exc_min_totaldisc", GetType(Decimal))
result.Add("turnover", GetType(Decimal))
result.Add("quantity", GetType(Decimal))
result.Add("stock_unit", GetType(Nullable(Of Integer)))
result.Add("stockno", GetType(Nullable(Of Integer)))
result.Add("unitprice_exc", GetType(Decimal))
result.Add("docno", GetType(Nullable(Of Integer)))
result.Add("origin", GetType(String))
result.Add("unit_name", GetType(String))
result.Add("unit_quantity", GetType(Decimal))
result.Add("stcode", GetType(String))
result.Add("serviceitem", GetType(Boolean))
result.Add("nsiitem", GetType(Boolean))
result.Add("datum", GetType(Nullable(Of Date)))
result.Add("mqty", GetType(Decimal))
result.Add("empcode", GetType(String))
result.Add("empno", GetType(Nullable(Of Integer)))
result.Add("stgroup", GetType(String))
result.Add("root_stgroup", GetType(String))
result.Add("stgroupno", GetType(Nullable(Of Integer)))
result.Add("minimum_markup", GetType(Decimal))
result.Add("maksimum_markup", GetType(Decimal))
result.Add("accountno_cos", GetType(Nullable(Of Integer)))
result.Add("accountno_stock", GetType(Nullable(Of Integer)))
' The one plain Integer entry; every other number key is Decimal or Nullable(Of Integer).
result.Add("stbinno", GetType(Integer))
result.Add("stbin", GetType(String))
result.Add("pr10", GetType(Decimal))
result.Add("pr10_exc_notext", GetType(Decimal))
result.Add("customer", GetType(String))
result.Add("cost", GetType(Decimal))
result.Add("profit", GetType(Decimal))
result.Add("mu", GetType(Decimal))
result.Add("margin", GetType(Decimal))
result.Add("from_jobcard", GetType(Boolean))
result.Add("jobcardno", GetType(Nullable(Of Integer)))
result.Add("db_groups", GetType(String))
result.Add("db_status2", GetType(String))
result.Add("db_status2no", GetType(Nullable(Of Integer)))
result.Add("db_area", GetType(String))
result.Add("supplier_name", GetType(String))
result.Add("supplier_code", GetType(String))
result.Add("branchno", GetType(Nullable(Of Integer)))
result.Add("dealer_nametrading", GetType(String))
result.Add("brand_name", GetType(String))
result.Add("is_consignment", GetType(Boolean))
result.Add("is_variable_price", GetType(Boolean))
result.Add("vatamount", GetType(Decimal))
result.Add("discount_amount", GetType(Decimal))
result.Add("selected", GetType(Boolean))
result.Add("auditno", GetType(Nullable(Of Integer)))
result.Add("salesorderno", GetType(Nullable(Of Integer)))
result.Add("detail_quoteno", GetType(Nullable(Of Integer)))
result.Add("detail_salesorderno", GetType(Nullable(Of Integer)))
result.Add("detail_jobcardno", GetType(Nullable(Of Integer)))
result.Add("warehouseno", GetType(Nullable(Of Integer)))
result.Add("warehouse_name", GetType(String))
result.Add("branch_name", GetType(String))
result.Add("editdate", GetType(Nullable(Of Date)))
result.Add("lot_reference", GetType(String))
result.Add("has_commission", GetType(Boolean))
result.Add("customer_rep_empcode", GetType(String))
result.Add("dbcode", GetType(String))
result.Add("paytype", GetType(String))
result.Add("cash_or_account", GetType(String))
result.Add("customerno", GetType(Nullable(Of Integer)))
result.Add("is_return", GetType(Boolean))
result.Add("edit_hour", GetType(Nullable(Of Integer)))
result.Add("unitprice_inc", GetType(Decimal))
result.Add("linetotal_inc", GetType(Decimal))
result.Add("vattype", GetType(Nullable(Of Integer)))
result.Add("vat_description", GetType(String))
result.Add("mass_kg", GetType(Decimal))
result.Add("mass_kg_ext", GetType(Decimal))
result.Add("customlist1_description", GetType(String))
result.Add("customlist2_description", GetType(String))
result.Add("customlist3_description", GetType(String))
result.Add("customlist4_description", GetType(String))
result.Add("repno", GetType(Nullable(Of Integer)))
result.Add("rep2no", GetType(Nullable(Of Integer)))
result.Add("rep2_empcode", GetType(String))
result.Add("current_wh_quantity_on_hand", GetType(Decimal))
result.Add("onorder", GetType(Decimal))
result.Add("averagesales", GetType(Decimal))
result.Add("special_inc", GetType(Decimal))
result.Add("special_exc", GetType(Decimal))
result.Add("last_purchase_cost", GetType(Decimal))
result.Add("bom", GetType(Boolean))
result.Add("recipeitem", GetType(Boolean))
result.Add("is_labour", GetType(Boolean))
result.Add("customer_has_creditlimit", GetType(Boolean))
result.Add("customer_creditlimit", GetType(Decimal))
result.Add("customer_orderno", GetType(String))
' Returned as a fresh, mutable dictionary. Changes a caller makes do not affect later calls.
Return result
End Function

''' <summary>
''' Copies any matching keys from dict into the backing fields, bypassing the setters, so no
''' PropertyHasChanged call is made. Keys absent from dict leave their fields untouched, which lets
''' a partial dictionary update a subset of fields. DBNull becomes the field type's Nothing. A value
''' that CType cannot convert throws, and fields assigned before it remain written.
''' </summary>
Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
' One holder is reused for every lookup. Each TryGetValue overwrites it, so no value carries over
' between keys.
Dim value As Object = Nothing
' A missing key skips the whole block; this is different from a key present with DBNull, which
' clears the field.
If dict.TryGetValue("detailno", value) Then
' DBNull.Value is a single shared instance, so the reference test matches every database NULL.
If value Is DBNull.Value Then
  _detailno = Nothing
Else
  ' A boxed Integer unboxes into the Nullable field. A Nothing value that is not DBNull also ends
  ' up as no value.
  _detailno = CType(value, Nullable(Of Integer))
End If
End If
If dict.TryGetValue("costprice", value) Then
If value Is DBNull.Value Then
  ' Nothing assigned to a Decimal field is 0D. For example, a NULL costprice loads as 0, the same
  ' as a real zero.
  _costprice = Nothing
Else
  ' CType on an Object goes through the language's runtime conversion, so a boxed Integer or
  ' Double is converted as well as a boxed Decimal.
  _costprice = CType(value, Decimal)
End If
End If
If dict.TryGetValue("current_avgcost", value) Then
If value Is DBNull.Value Then
  _current_avgcost = Nothing
Else
  _current_avgcost = CType(value, Decimal)
End If
End If
If dict.TryGetValue("current_avgcostdiff", value) Then
If value Is DBNull.Value Then
  _current_avgcostdiff = Nothing
Else
  _current_avgcostdiff = CType(value, Decimal)
End If
End If
If dict.TryGetValue("current_onhand", value) Then
If value Is DBNull.Value Then
  _current_onhand = Nothing
Else
  _current_onhand = CType(value, Decimal)
End If
End If
If dict.TryGetValue("current_onhand_value", value) Then
If value Is DBNull.Value Then
  _current_onhand_value = Nothing
Else
  _current_onhand_value = CType(value, Decimal)
End If
End If
If dict.TryGetValue("line_description", value) Then
If value Is DBNull.Value Then
  _line_description = Nothing
Else
  ' For strings, both DBNull and Nothing leave the field as Nothing.
  _line_description = CType(value, String)
End If
End If
If dict.TryGetValue("item_description", value) Then
If value Is DBNull.Value Then
  _item_description = Nothing
Else
  _item_description = CType(value, String)
End If
End If
If dict.TryGetValue("linetotal_exc", value) Then
If value Is DBNull.Value Then
  _linetotal_exc = Nothing
Else
  _linetotal_exc = CType(value, Decimal)
End If
End If
If dict.TryGetValue("linetotal_exc_min_totaldisc", value) Then
If value Is DBNull.Value Then
  _linetotal_exc_min_totaldisc = Nothing
Else
  _linetotal_exc_min_totaldisc = CType(value, Decimal)
End If
End If
If dict.TryGetValue("turnover", value) Then
If value Is DBNull.Value Then
  _turnover = Nothing
Else
  _turnover = CType(value, Decimal)
End If
End If
If dict.TryGetValue("quantity", value) Then
If value Is DBNull.Value Then
  _quantity = Nothing
Else
  _quantity = CType(value, Decimal)
End If
End If
If dict.TryGetValue("stock_unit", value) Then
If value Is DBNull.Value Then
  _stock_unit = Nothing
Else
  _stock_unit = CType(value, Nullable(Of Integer))
End If
End If
If dict.TryGetValue("stockno", value) Then
If value Is DBNull.Value Then
  _stockno = Nothing
Else
  _stockno = CType(value, Nullable(Of Integer))
End If
End If
If dict.TryGetValue("unitprice_exc", value) Then
If value Is DBNull.Value Then
  _unitprice_exc = Nothing
Else
  _unitprice_exc = CType(value, Decimal)
End If
End If
If dict.TryGetValue("docno", value) Then
If value Is DBNull.Value Then
  _docno = Nothing
Else
  _docno = CType(value, Nullable(Of Integer))
End If
End If
If dict.TryGetValue("origin", value) Then
If value Is DBNull.Value Then
  _origin = Nothing
Else
  _origin = CType(value, String)
End If
End If
If dict.TryGetValue("unit_name", value) Then
If value Is DBNull.Value Then
  _unit_name = Nothing
Else
  _unit_name = CType(value, String)
End If
End If
If dict.TryGetValue("unit_quantity", value) Then
If value Is DBNull.Value Then
  _unit_quantity = Nothing
Else
  _unit_quantity = CType(value, Decimal)
End If
End If
If dict.TryGetValue("stcode", value) Then
If value Is DBNull.Value Then
  _stcode = Nothing
Else
  _stcode = CType(value, String)
End If
End If
If dict.TryGetValue("serviceitem", value) Then
If value Is DBNull.Value Then
  ' Nothing assigned to a Boolean is False, so a NULL flag loads as False.
  _serviceitem = Nothing
Else
  _serviceitem = CType(value, Boolean)
End If
End If
If dict.TryGetValue("nsiitem", value) Then
If value Is DBNull.Value Then
  _nsiitem = Nothing
Else
  _nsiitem = CType(value, Boolean)
End If
End If
If dict.TryGetValue("datum", value) Then
If value Is DBNull.Value Then
  _datum = Nothing
Else
  ' A boxed Date is wrapped into the Nullable Date; DBNull clears it.
  _datum = CType(value, Nullable(Of Date))
End If
End If
If dict.TryGetValue("mqty", value) Then
If value Is DBNull.Value Then
  _mqty = Nothing
Else
  _mqty = CType(value, Decimal)
End If
End If
If dict.TryGetValue("empcode", value) Then
If value Is DBNull.Value Then
  _empcode = Nothing
Else
  _empcode = CType(value, String)
End If
End If
If dict.TryGetValue("empno", value) Then
If value Is DBNull.Value Then
  _empno = Nothing
Else
  _empno = CType(value, Nullable(Of Integer))
End If
End If
If dict.TryGetValue("stgroup", value) Then
If value Is DBNull.Value Then
  _stgroup = Nothing
Else
  _stgroup = CType(value, String)
End If
End If
If dict.TryGetValue("root_stgroup", value) Then
If value Is DBNull.Value Then
  _root_stgroup = Nothing
Else
  _root_stgroup = CType(value, String)
End If
End If
If dict.TryGetValue("stgroupno", value) Then
If value Is DBNull.Value Then
  _stgroupno = Nothing
Else
  _stgroupno = CType(value, Nullable(Of Integer))
End If
End If
If dict.TryGetValue("minimum_markup", value) Then
If value Is DBNull.Value Then
  _minimum_markup = Nothing
Else
  _minimum_markup = CType(value, Decimal)
End If
End If
If dict.TryGetValue("maksimum_markup", value) Then
If value Is DBNull.Value Then
  _maksimum_markup = Nothing
Else
  _maksimum_markup = CType(value, Decimal)
End If
End If
If dict.TryGetValue("accountno_cos", value) Then
If value Is DBNull.Value Then
  _accountno_cos = Nothing
Else
  _accountno_cos = CType(value, Nullable(Of Integer))
End If
End If
If dict.TryGetValue("accountno_stock", value) Then
If value Is DBNull.Value Then
  _accountno_stock = Nothing
Else
  _accountno_stock = CType(value, Nullable(Of Integer))
End If
End If
If dict.TryGetValue("stbinno", value) Then
If value Is DBNull.Value Then
  _stbinno = Nothing
Else
  ' stbinno cannot hold Nothing, so DBNull stores 0 here.
  _stbinno = CType(value, Integer)
End If
End If
If dict.TryGetValue("stbin", value) Then
If value Is DBNull.Value Then
  _stbin = Nothing
Else
  _stbin = CType(value, String)
End If
End If
If dict.TryGetValue("pr10", value) Then
If value Is DBNull.Value Then
  _pr10 = Nothing
Else
  _pr10 = CType(value, Decimal)
End If
End If
If dict.TryGetValue("pr10_exc_notext", value) Then
If value Is DBNull.Value Then
  _pr10_exc_notext = Nothing
Else
  _pr10_exc_notext = CType(value, Decimal)
End If
End If
If dict.TryGetValue("customer", value) Then
If value Is DBNull.Value Then
  _customer = Nothing
Else
  _customer = CType(value, String)
End If
End If
If dict.TryGetValue("cost", value) Then
If value Is DBNull.Value Then
  _cost = Nothing
Else
  _cost = CType(value, Decimal)
End If
End If
If dict.TryGetValue("profit", value) Then
If value Is DBNull.Value Then
  _profit = Nothing
Else
  _profit = CType(value, Decimal)
End If
End If
If dict.TryGetValue("mu", value) Then
If value Is DBNull.Value Then
  _mu = Nothing
Else
  _mu = CType(value, Decimal)
End If
End If
If dict.TryGetValue("margin", value) Then
If value Is DBNull.Value Then
  _margin = Nothing
Else
  _margin = CType(value, Decimal)
End If
End If
If dict.TryGetValue("from_jobcard", value) Then
If value Is DBNull.Value Then
  _from_jobcard = Nothing
Else
  _from_jobcard = CType(value, Boolean)
End If
End If
If dict.TryGetValue("jobcardno", value) Then
If value Is DBNull.Value Then
  _jobcardno = Nothing
Else
  _jobcardno = CType(value, Nullable(Of Integer))
End If
End If
If dict.TryGetValue("db_groups", value) Then
If value Is DBNull.Value Then
  _db_groups = Nothing
Else
  _db_groups = CType(value, String)
End If
End If
If dict.TryGetValue("db_status2", value) Then
If value Is DBNull.Value Then
  _db_status2 = Nothing
Else
  _db_status2 = CType(value, String)
End If
End If
If dict.TryGetValue("db_status2no", value) Then
If value Is DBNull.Value Then
  _db_status2no = Nothing
Else
  _db_status2no = CType(value, Nullable(Of Integer))
End If
End If
If dict.TryGetValue("db_area", value) Then
If value Is DBNull.Value Then
  _db_area = Nothing
Else
  _db_area = CType(value, String)
End If
End If
If dict.TryGetValue("supplier_name", value) Then
If value Is DBNull.Value Then
  _supplier_name = Nothing
Else
  _supplier_name = CType(value, String)
End If
End If
If dict.TryGetValue("supplier_code", value) Then
If value Is DBNull.Value Then
  _supplier_code = Nothing
Else
  _supplier_code = CType(value, String)
End If
End If
If dict.TryGetValue("branchno", value) Then
If value Is DBNull.Value Then
  _branchno = Nothing
Else
  _branchno = CType(value, Nullable(Of Integer))
End If
End If
If dict.TryGetValue("dealer_nametrading", value) Then
If value Is DBNull.Value Then
  _dealer_nametrading = Nothing
Else
  _dealer_nametrading = CType(value, String)
End If
End If
If dict.TryGetValue("brand_name", value) Then
If value Is DBNull.Value Then
  _brand_name = Nothing
Else
  _brand_name = CType(value, String)
End If
End If
If dict.TryGetValue("is_consignment", value) Then
If value Is DBNull.Value Then
  _is_consignment = Nothing
Else
  _is_consignment = CType(value, Boolean)
End If
End If
If dict.TryGetValue("is_variable_price", value) Then
If value Is DBNull.Value Then
  _is_variable_price = Nothing
Else
  _is_variable_price = CType(value, Boolean)
End If
End If
If dict.TryGetValue("vatamount", value) Then
If value Is DBNull.Value Then
  _vatamount = Nothing
Else
  _vatamount = CType(value, Decimal)
End If
End If
If dict.TryGetValue("discount_amount", value) Then
If value Is DBNull.Value Then
  _discount_amount = Nothing
Else
  _discount_amount = CType(value, Decimal)
End If
End If
If dict.TryGetValue("selected", value) Then
If value Is DBNull.Value Then
  _selected = Nothing
Else
  _selected = CType(value, Boolean)
End If
End If
If dict.TryGetValue("auditno", value) Then
If value Is DBNull.Value Then
  _auditno = Nothing
Else
  _auditno = CType(value, Nullable(Of Integer))
End If
End If
If dict.TryGetValue("salesorderno", value) Then
If value Is DBNull.Value Then
  _salesorderno = Nothing
Else
  _salesorderno = CType(value, Nullable(Of Integer))
End If
End If
If dict.TryGetValue("detail_quoteno", value) Then
If value Is DBNull.Value Then
  _detail_quoteno = Nothing
Else
  _detail_quoteno = CType(value, Nullable(Of Integer))
End If
End If
If dict.TryGetValue("detail_salesorderno", value) Then
If value Is DBNull.Value Then
  _detail_salesorderno = Nothing
Else
  _detail_salesorderno = CType(value, Nullable(Of Integer))
End If
End If
If dict.TryGetValue("detail_jobcardno", value) Then
If value Is DBNull.Value Then
  _detail_jobcardno = Nothing
Else
  _detail_jobcardno = CType(value, Nullable(Of Integer))
End If
End If
If dict.TryGetValue("warehouseno", value) Then
If value Is DBNull.Value Then
  _warehouseno = Nothing
Else
  _warehouseno = CType(value, Nullable(Of Integer))
End If
End If
If dict.TryGetValue("warehouse_name", value) Then
If value Is DBNull.Value Then
  _warehouse_name = Nothing
Else
  _warehouse_name = CType(value, String)
End If
End If
If dict.TryGetValue("branch_name", value) Then
If value Is DBNull.Value Then
  _branch_name = Nothing
Else
  _branch_name = CType(value, String)
End If
End If
If dict.TryGetValue("editdate", value) Then
If value Is DBNull.Value Then
  _editdate = Nothing
Else
  _editdate = CType(value, Nullable(Of Date))
End If
End If
If dict.TryGetValue("lot_reference", value) Then
If value Is DBNull.Value Then
  _lot_reference = Nothing
Else
  _lot_reference = CType(value, String)
End If
End If
If dict.TryGetValue("has_commission", value) Then
If value Is DBNull.Value Then
  _has_commission = Nothing
Else
  _has_commission = CType(value, Boolean)
End If
End If
If dict.TryGetValue("customer_rep_empcode", value) Then
If value Is DBNull.Value Then
  _customer_rep_empcode = Nothing
Else
  _customer_rep_empcode = CType(value, String)
End If
End If
If dict.TryGetValue("dbcode", value) Then
If value Is DBNull.Value Then
  _dbcode = Nothing
Else
  _dbcode = CType(value, String)
End If
End If
If dict.TryGetValue("paytype", value) Then
If value Is DBNull.Value Then
  _paytype = Nothing
Else
  _paytype = CType(value, String)
End If
End If
If dict.TryGetValue("cash_or_account", value) Then
If value Is DBNull.Value Then
  _cash_or_account = Nothing
Else
  _cash_or_account = CType(value, String)
End If
End If
If dict.TryGetValue("customerno", value) Then
If value Is DBNull.Value Then
  _customerno = Nothing
Else
  _customerno = CType(value, Nullable(Of Integer))
End If
End If
If dict.TryGetValue("is_return", value) Then
If value Is DBNull.Value Then
  _is_return = Nothing
Else
  _is_return = CType(value, Boolean)
End If
End If
If dict.TryGetValue("edit_hour", value) Then
If value Is DBNull.Value Then
  _edit_hour = Nothing
Else
  _edit_hour = CType(value, Nullable(Of Integer))
End If
End If
If dict.TryGetValue("unitprice_inc", value) Then
If value Is DBNull.Value Then
  _unitprice_inc = Nothing
Else
  _unitprice_inc = CType(value, Decimal)
End If
End If
If dict.TryGetValue("linetotal_inc", value) Then
If value Is DBNull.Value Then
  _linetotal_inc = Nothing
Else
  _linetotal_inc = CType(value, Decimal)
End If
End If
If dict.TryGetValue("vattype", value) Then
If value Is DBNull.Value Then
  _vattype = Nothing
Else
  _vattype = CType(value, Nullable(Of Integer))
End If
End If
If dict.TryGetValue("vat_description", value) Then
If value Is DBNull.Value Then
  _vat_description = Nothing
Else
  _vat_description = CType(value, String)
End If
End If
If dict.TryGetValue("mass_kg", value) Then
If value Is DBNull.Value Then
  _mass_kg = Nothing
Else
  _mass_kg = CType(value, Decimal)
End If
End If
If dict.TryGetValue("mass_kg_ext", value) Then
If value Is DBNull.Value Then
  _mass_kg_ext = Nothing
Else
  _mass_kg_ext = CType(value, Decimal)
End If
End If
If dict.TryGetValue("customlist1_description", value) Then
If value Is DBNull.Value Then
  _customlist1_description = Nothing
Else
  _customlist1_description = CType(value, String)
End If
End If
If dict.TryGetValue("customlist2_description", value) Then
If value Is DBNull.Value Then
  _customlist2_description = Nothing
Else
  _customlist2_description = CType(value, String)
End If
End If
If dict.TryGetValue("customlist3_description", value) Then
If value Is DBNull.Value Then
  _customlist3_description = Nothing
Else
  _customlist3_description = CType(value, String)
End If
End If
If dict.TryGetValue("customlist4_description", value) Then
If value Is DBNull.Value Then
  _customlist4_description = Nothing
Else
  _customlist4_description = CType(value, String)
End If
End If
If dict.TryGetValue("repno", value) Then
If value Is DBNull.Value Then
  _repno = Nothing
Else
  _repno = CType(value, Nullable(Of Integer))
End If
End If
If dict.TryGetValue("rep2no", value) Then
If value Is DBNull.Value Then
  _rep2no = Nothing
Else
  _rep2no = CType(value, Nullable(Of Integer))
End If
End If
If dict.TryGetValue("rep2_empcode", value) Then
If value Is DBNull.Value Then
  _rep2_empcode = Nothing
Else
  _rep2_empcode = CType(value, String)
End If
End If
If dict.TryGetValue("current_wh_quantity_on_hand", value) Then
If value Is DBNull.Value Then
  _current_wh_quantity_on_hand = Nothing
Else
  _current_wh_quantity_on_hand = CType(value, Decimal)
End If
End If
If dict.TryGetValue("onorder", value) Then
If value Is DBNull.Value Then
  _onorder = Nothing
Else
  _onorder = CType(value, Decimal)
End If
End If
If dict.TryGetValue("averagesales", value) Then
If value Is DBNull.Value Then
  _averagesales = Nothing
Else
  _averagesales = CType(value, Decimal)
End If
End If
If dict.TryGetValue("special_inc", value) Then
If value Is DBNull.Value Then
  _special_inc = Nothing
Else
  _special_inc = CType(value, Decimal)
End If
End If
If dict.TryGetValue("special_exc", value) Then
If value Is DBNull.Value Then
  _special_exc = Nothing
Else
  _special_exc = CType(value, Decimal)
End If
End If
If dict.TryGetValue("last_purchase_cost", value) Then
If value Is DBNull.Value Then
  _last_purchase_cost = Nothing
Else
  _last_purchase_cost = CType(value, Decimal)
End If
End If
If dict.TryGetValue("bom", value) Then
If value Is DBNull.Value Then
  _bom = Nothing
Else
  _bom = CType(value, Boolean)
End If
End If
If dict.TryGetValue("recipeitem", value) Then
If value Is DBNull.Value Then
  _recipeitem = Nothing
Else
  _recipeitem = CType(value, Boolean)
End If
End If
If dict.TryGetValue("is_labour", value) Then
If value Is DBNull.Value Then
  _is_labour = Nothing
Else
  _is_labour = CType(value, Boolean)
End If
End If
If dict.TryGetValue("customer_has_creditlimit", value) Then
If value Is DBNull.Value Then
  _customer_has_creditlimit = Nothing
Else
  _customer_has_creditlimit = CType(value, Boolean)
End If
End If
If dict.TryGetValue("customer_creditlimit", value) Then
If value Is DBNull.Value Then
  _customer_creditlimit = Nothing
Else
  _customer_creditlimit = CType(value, Decimal)
End If
End If
If dict.TryGetValue("customer_orderno", value) Then
If value Is DBNull.Value Then
  _customer_orderno = Nothing
Else
  ' Last key. After this, every field whose key was present has been overwritten without any
  ' notification.
  _customer_orderno = CType(value, String)
End If
End If
End Sub

''' <summary>
''' Returns a new dictionary with one entry per field, holding the raw backing values. Its keys
''' match those read by _FromDictionary, so passing the result back restores the same values.
''' </summary>
Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
' Sized for the 101 entries that follow.
Dim result As New Dictionary(Of String, Object)(101)
' An empty Nullable boxes to Nothing, not DBNull. A consumer that needs database NULLs must map
' it; passing it back to _FromDictionary gives no value again.
result.Add("detailno", _detailno)
result.Add("costprice", _costprice)
result.Add("current_avgcost", _current_avgcost)
result.Add("current_avgcostdiff", _current_avgcostdiff)
result.Add("current_onhand", _current_onhand)
result.Add("current_onhand_value", _current_onhand_value)
' A Nothing string is stored as Nothing, so the key is always present even when there is no text.
result.Add("line_description", _line_description)
result.Add("item_description", _item_description)
result.Add("linetotal_exc", _linetotal_exc)
result.Add("linetotal_exc_min_totaldisc", _linetotal_exc_min_totaldisc)
result.Add("turnover", _turnover)
result.Add("quantity", _quantity)
result.Add("stock_unit", _stock_unit)
result.Add("stockno", _stockno)
result.Add("unitprice_exc", _unitprice_exc)
result.Add("docno", _docno)
result.Add("origin", _origin)
result.Add("unit_name", _unit_name)
result.Add("unit_quantity", _unit_quantity)
result.Add("stcode", _stcode)
result.Add("serviceitem", _serviceitem)
result.Add("nsiitem", _nsiitem)
' A Date with a value is boxed as a plain Date; an empty one becomes Nothing.
result.Add("datum", _datum)
result.Add("mqty", _mqty)
result.Add("empcode", _empcode)
result.Add("empno", _empno)
result.Add("stgroup", _stgroup)
result.Add("root_stgroup", _root_stgroup)
result.Add("stgroupno", _stgroupno)
result.Add("minimum_markup", _minimum_markup)
result.Add("maksimum_markup", _maksimum_markup)
result.Add("accountno_cos", _accountno_cos)
result.Add("accountno_stock", _accountno_stock)
' Stored as a boxed Integer, never Nothing, because the field is not Nullable.
result.Add("stbinno", _stbinno)
result.Add("stbin", _stbin)
result.Add("pr10", _pr10)
result.Add("pr10_exc_notext", _pr10_exc_notext)
result.Add("customer", _customer)
result.Add("cost", _cost)
result.Add("profit", _profit)
result.Add("mu", _mu)
result.Add("margin", _margin)
result.Add("from_jobcard", _from_jobcard)
result.Add("jobcardno", _jobcardno)
result.Add("db_groups", _db_groups)
result.Add("db_status2", _db_status2)
result.Add("db_status2no", _db_status2no)
result.Add("db_area", _db_area)
result.Add("supplier_name", _supplier_name)
result.Add("supplier_code", _supplier_code)
result.Add("branchno", _branchno)
result.Add("dealer_nametrading", _dealer_nametrading)
result.Add("brand_name", _brand_name)
result.Add("is_consignment", _is_consignment)
result.Add("is_variable_price", _is_variable_price)
result.Add("vatamount", _vatamount)
result.Add("discount_amount", _discount_amount)
result.Add("selected", _selected)
result.Add("auditno", _auditno)
result.Add("salesorderno", _salesorderno)
result.Add("detail_quoteno", _detail_quoteno)
result.Add("detail_salesorderno", _detail_salesorderno)
result.Add("detail_jobcardno", _detail_jobcardno)
result.Add("warehouseno", _warehouseno)
result.Add("warehouse_name", _warehouse_name)
result.Add("branch_name", _branch_name)
result.Add("editdate", _editdate)
result.Add("lot_reference", _lot_reference)
result.Add("has_commission", _has_commission)
result.Add("customer_rep_empcode", _customer_rep_empcode)
result.Add("dbcode", _dbcode)
result.Add("paytype", _paytype)
result.Add("cash_or_account", _cash_or_account)
result.Add("customerno", _customerno)
result.Add("is_return", _is_return)
result.Add("edit_hour", _edit_hour)
result.Add("unitprice_inc", _unitprice_inc)
result.Add("linetotal_inc", _linetotal_inc)
result.Add("vattype", _vattype)
result.Add("vat_description", _vat_description)
result.Add("mass_kg", _mass_kg)
result.Add("mass_kg_ext", _mass_kg_ext)
result.Add("customlist1_description", _customlist1_description)
result.Add("customlist2_description", _customlist2_description)
result.Add("customlist3_description", _customlist3_description)
result.Add("customlist4_description", _customlist4_description)
result.Add("repno", _repno)
result.Add("rep2no", _rep2no)
result.Add("rep2_empcode", _rep2_empcode)
result.Add("current_wh_quantity_on_hand", _current_wh_quantity_on_hand)
result.Add("onorder", _onorder)
result.Add("averagesales", _averagesales)
result.Add("special_inc", _special_inc)
result.Add("special_exc", _special_exc)
result.Add("last_purchase_cost", _last_purchase_cost)
result.Add("bom", _bom)
result.Add("recipeitem", _recipeitem)
result.Add("is_labour", _is_labour)
result.Add("customer_has_creditlimit", _customer_has_creditlimit)
result.Add("customer_creditlimit", _customer_creditlimit)
result.Add("customer_orderno", _customer_orderno)
' The caller owns the returned dictionary. Changing it does not alter this object.
Return result
End Function

''' <summary>
''' Fills fields from the reader's current row, so the caller must already have moved the reader
''' onto a row. colidx maps key names to column ordinals; names it lacks are skipped and those
''' fields keep their values. Lookups use whatever comparer colidx was built with. Fields are
''' written directly, so no PropertyHasChanged call is made.
''' </summary>
Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
' One ordinal holder is reused for all lookups; each TryGetValue sets it before it is read.
Dim idx As Integer = 0
' In this single-line form the Else belongs to the inner If. A missing column does nothing, while
' a present column is either cleared on NULL or read.
If colidx.TryGetValue("detailno", idx) Then If reader.IsDBNull(idx) Then _detailno = Nothing Else _detailno = reader.GetInt32(idx)
' IsDBNull is checked first because typed getters such as GetDecimal are not meant for NULL
' columns. A NULL here leaves 0.
If colidx.TryGetValue("costprice", idx) Then If reader.IsDBNull(idx) Then _costprice = Nothing Else _costprice = reader.GetDecimal(idx)
If colidx.TryGetValue("current_avgcost", idx) Then If reader.IsDBNull(idx) Then _current_avgcost = Nothing Else _current_avgcost = reader.GetDecimal(idx)
If colidx.TryGetValue("current_avgcostdiff", idx) Then If reader.IsDBNull(idx) Then _current_avgcostdiff = Nothing Else _current_avgcostdiff = reader.GetDecimal(idx)
If colidx.TryGetValue("current_onhand", idx) Then If reader.IsDBNull(idx) Then _current_onhand = Nothing Else _current_onhand = reader.GetDecimal(idx)
If colidx.TryGetValue("current_onhand_value", idx) Then If reader.IsDBNull(idx) Then _current_onhand_value = Nothing Else _current_onhand_value = reader.GetDecimal(idx)
' GetString on a NULL column is avoided by the IsDBNull test; a NULL yields Nothing.
If colidx.TryGetValue("line_description", idx) Then If reader.IsDBNull(idx) Then _line_description = Nothing Else _line_description = reader.GetString(idx)
If colidx.TryGetValue("item_description", idx) Then If reader.IsDBNull(idx) Then _item_description = Nothing Else _item_description = reader.GetString(idx)
If colidx.TryGetValue("linetotal_exc", idx) Then If reader.IsDBNull(idx) Then _linetotal_exc = Nothing Else _linetotal_exc = reader.GetDecimal(idx)
If colidx.TryGetValue("linetotal_exc_min_totaldisc", idx) Then If reader.IsDBNull(idx) Then _linetotal_exc_min_totaldisc = Nothing Else _linetotal_exc_min_totaldisc = reader.GetDecimal(idx)
If colidx.TryGetValue("turnover", idx) Then If reader.IsDBNull(idx) Then _turnover = Nothing Else _turnover = reader.GetDecimal(idx)
If colidx.TryGetValue("quantity", idx) Then If reader.IsDBNull(idx) Then _quantity = Nothing Else _quantity = reader.GetDecimal(idx)
If colidx.TryGetValue("stock_unit", idx) Then If reader.IsDBNull(idx) Then _stock_unit = Nothing Else _stock_unit = reader.GetInt32(idx)
If colidx.TryGetValue("stockno", idx) Then If reader.IsDBNull(idx) Then _stockno = Nothing Else _stockno = reader.GetInt32(idx)
If colidx.TryGetValue("unitprice_exc", idx) Then If reader.IsDBNull(idx) Then _unitprice_exc = Nothing Else _unitprice_exc = reader.GetDecimal(idx)
If colidx.TryGetValue("docno", idx) Then If reader.IsDBNull(idx) Then _docno = Nothing Else _docno = reader.GetInt32(idx)
If colidx.TryGetValue("origin", idx) Then If reader.IsDBNull(idx) Then _origin = Nothing Else _origin = reader.GetString(idx)
If colidx.TryGetValue("unit_name", idx) Then If reader.IsDBNull(idx) Then _unit_name = Nothing Else _unit_name = reader.GetString(idx)
If colidx.TryGetValue("unit_quantity", idx) Then If reader.IsDBNull(idx) Then _unit_quantity = Nothing Else _unit_quantity = reader.GetDecimal(idx)
If colidx.TryGetValue("stcode", idx) Then If reader.IsDBNull(idx) Then _stcode = Nothing Else _stcode = reader.GetString(idx)
' Reads through GetBoolean; NULL becomes False.
If colidx.TryGetValue("serviceitem", idx) Then If reader.IsDBNull(idx) Then _serviceitem = Nothing Else _serviceitem = reader.GetBoolean(idx)
If colidx.TryGetValue("nsiitem", idx) Then If reader.IsDBNull(idx) Then _nsiitem = Nothing Else _nsiitem = reader.GetBoolean(idx)
' GetDateTime result widens into the Nullable Date; NULL leaves no value.
If colidx.TryGetValue("datum", idx) Then If reader.IsDBNull(idx) Then _datum = Nothing Else _datum = reader.GetDateTime(idx)
If colidx.TryGetValue("mqty", idx) Then If reader.IsDBNull(idx) Then _mqty = Nothing Else _mqty = reader.GetDecimal(idx)
If colidx.TryGetValue("empcode", idx) Then If reader.IsDBNull(idx) Then _empcode = Nothing Else _empcode = reader.GetString(idx)
If colidx.TryGetValue("empno", idx) Then If reader.IsDBNull(idx) Then _empno = Nothing Else _empno = reader.GetInt32(idx)
If colidx.TryGetValue("stgroup", idx) Then If reader.IsDBNull(idx) Then _stgroup = Nothing Else _stgroup = reader.GetString(idx)
If colidx.TryGetValue("root_stgroup", idx) Then If reader.IsDBNull(idx) Then _root_stgroup = Nothing Else _root_stgroup = reader.GetString(idx)
If colidx.TryGetValue("stgroupno", idx) Then If reader.IsDBNull(idx) Then _stgroupno = Nothing Else _stgroupno = reader.GetInt32(idx)
If colidx.TryGetValue("minimum_markup", idx) Then If reader.IsDBNull(idx) Then _minimum_markup = Nothing Else _minimum_markup = reader.GetDecimal(idx)
If colidx.TryGetValue("maksimum_markup", idx) Then If reader.IsDBNull(idx) Then _maksimum_markup = Nothing Else _maksimum_markup = reader.GetDecimal(idx)
If colidx.TryGetValue("accountno_cos", idx) Then If reader.IsDBNull(idx) Then _accountno_cos = Nothing Else _accountno_cos = reader.GetInt32(idx)
If colidx.TryGetValue("accountno_stock", idx) Then If reader.IsDBNull(idx) Then _accountno_stock = Nothing Else _accountno_stock = reader.GetInt32(idx)
' NULL stores 0 because stbinno is a plain Integer.
If colidx.TryGetValue("stbinno", idx) Then If reader.IsDBNull(idx) Then _stbinno = Nothing Else _stbinno = reader.GetInt32(idx)
If colidx.TryGetValue("stbin", idx) Then If reader.IsDBNull(idx) Then _stbin = Nothing Else _stbin = reader.GetString(idx)
If colidx.TryGetValue("pr10", idx) Then If reader.IsDBNull(idx) Then _pr10 = Nothing Else _pr10 = reader.GetDecimal(idx)
If colidx.TryGetValue("pr10_exc_notext", idx) Then If reader.IsDBNull(idx) Then _pr10_exc_notext = Nothing Else _pr10_exc_notext = reader.GetDecimal(idx)
If colidx.TryGetValue("customer", idx) Then If reader.IsDBNull(idx) Then _customer = Nothing Else _customer = reader.GetString(idx)
If colidx.TryGetValue("cost", idx) Then If reader.IsDBNull(idx) Then _cost = Nothing Else _cost = reader.GetDecimal(idx)
If colidx.TryGetValue("profit", idx) Then If reader.IsDBNull(idx) Then _profit = Nothing Else _profit = reader.GetDecimal(idx)
If colidx.TryGetValue("mu", idx) Then If reader.IsDBNull(idx) Then _mu = Nothing Else _mu = reader.GetDecimal(idx)
If colidx.TryGetValue("margin", idx) Then If reader.IsDBNull(idx) Then _margin = Nothing Else _margin = reader.GetDecimal(idx)
If colidx.TryGetValue("from_jobcard", idx) Then If reader.IsDBNull(idx) Then _from_jobcard = Nothing Else _from_jobcard = reader.GetBoolean(idx)
If colidx.TryGetValue("jobcardno", idx) Then If reader.IsDBNull(idx) Then _jobcardno = Nothing Else _jobcardno = reader.GetInt32(idx)
If colidx.TryGetValue("db_groups", idx) Then If reader.IsDBNull(idx) Then _db_groups = Nothing Else _db_groups = reader.GetString(idx)
If colidx.TryGetValue("db_status2", idx) Then If reader.IsDBNull(idx) Then _db_status2 = Nothing Else _db_status2 = reader.GetString(idx)
If colidx.TryGetValue("db_status2no", idx) Then If reader.IsDBNull(idx) Then _db_status2no = Nothing Else _db_status2no = reader.GetInt32(idx)
If colidx.TryGetValue("db_area", idx) Then If reader.IsDBNull(idx) Then _db_area = Nothing Else _db_area = reader.GetString(idx)
If colidx.TryGetValue("supplier_name", idx) Then If reader.IsDBNull(idx) Then _supplier_name = Nothing Else _supplier_name = reader.GetString(idx)
If colidx.TryGetValue("supplier_code", idx) Then If reader.IsDBNull(idx) Then _supplier_code = Nothing Else _supplier_code = reader.GetString(idx)
If colidx.TryGetValue("branchno", idx) Then If reader.IsDBNull(idx) Then _branchno = Nothing Else _branchno = reader.GetInt32(idx)
If colidx.TryGetValue("dealer_nametrading", idx) Then If reader.IsDBNull(idx) Then _dealer_nametrading = Nothing Else _dealer_nametrading = reader.GetString(idx)
If colidx.TryGetValue("brand_name", idx) Then If reader.IsDBNull(idx) Then _brand_name = Nothing Else _brand_name = reader.GetString(idx)
If colidx.TryGetValue("is_consignment", idx) Then If reader.IsDBNull(idx) Then _is_consignment = Nothing Else _is_consignment = reader.GetBoolean(idx)
If colidx.TryGetValue("is_variable_price", idx) Then If reader.IsDBNull(idx) Then _is_variable_price = Nothing Else _is_variable_price = reader.GetBoolean(idx)
If colidx.TryGetValue("vatamount", idx) Then If reader.IsDBNull(idx) Then _vatamount = Nothing Else _vatamount = reader.GetDecimal(idx)
If colidx.TryGetValue("discount_amount", idx) Then If reader.IsDBNull(idx) Then _discount_amount = Nothing Else _discount_amount = reader.GetDecimal(idx)
If colidx.TryGetValue("selected", idx) Then If reader.IsDBNull(idx) Then _selected = Nothing Else _selected = reader.GetBoolean(idx)
If colidx.TryGetValue("auditno", idx) Then If reader.IsDBNull(idx) Then _auditno = Nothing Else _auditno = reader.GetInt32(idx)
If colidx.TryGetValue("salesorderno", idx) Then If reader.IsDBNull(idx) Then _salesorderno = Nothing Else _salesorderno = reader.GetInt32(idx)
If colidx.TryGetValue("detail_quoteno", idx) Then If reader.IsDBNull(idx) Then _detail_quoteno = Nothing Else _detail_quoteno = reader.GetInt32(idx)
If colidx.TryGetValue("detail_salesorderno", idx) Then If reader.IsDBNull(idx) Then _detail_salesorderno = Nothing Else _detail_salesorderno = reader.GetInt32(idx)
If colidx.TryGetValue("detail_jobcardno", idx) Then If reader.IsDBNull(idx) Then _detail_jobcardno = Nothing Else _detail_jobcardno = reader.GetInt32(idx)
If colidx.TryGetValue("warehouseno", idx) Then If reader.IsDBNull(idx) Then _warehouseno = Nothing Else _warehouseno = reader.GetInt32(idx)
If colidx.TryGetValue("warehouse_name", idx) Then If reader.IsDBNull(idx) Then _warehouse_name = Nothing Else _warehouse_name = reader.GetString(idx)
If colidx.TryGetValue("branch_name", idx) Then If reader.IsDBNull(idx) Then _branch_name = Nothing Else _branch_name = reader.GetString(idx)
If colidx.TryGetValue("editdate", idx) Then If reader.IsDBNull(idx) Then _editdate = Nothing Else _editdate = reader.GetDateTime(idx)
If colidx.TryGetValue("lot_reference", idx) Then If reader.IsDBNull(idx) Then _lot_reference = Nothing Else _lot_reference = reader.GetString(idx)
If colidx.TryGetValue("has_commission", idx) Then If reader.IsDBNull(idx) Then _has_commission = Nothing Else _has_commission = reader.GetBoolean(idx)
If colidx.TryGetValue("customer_rep_empcode", idx) Then If reader.IsDBNull(idx) Then _customer_rep_empcode = Nothing Else _customer_rep_empcode = reader.GetString(idx)
If colidx.TryGetValue("dbcode", idx) Then If reader.IsDBNull(idx) Then _dbcode = Nothing Else _dbcode = reader.GetString(idx)
If colidx.TryGetValue("paytype", idx) Then If reader.IsDBNull(idx) Then _paytype = Nothing Else _paytype = reader.GetString(idx)
If colidx.TryGetValue("cash_or_account", idx) Then If reader.IsDBNull(idx) Then _cash_or_account = Nothing Else _cash_or_account = reader.GetString(idx)
If colidx.TryGetValue("customerno", idx) Then If reader.IsDBNull(idx) Then _customerno = Nothing Else _customerno = reader.GetInt32(idx)
If colidx.TryGetValue("is_return", idx) Then If reader.IsDBNull(idx) Then _is_return = Nothing Else _is_return = reader.GetBoolean(idx)
If colidx.TryGetValue("edit_hour", idx) Then If reader.IsDBNull(idx) Then _edit_hour = Nothing Else _edit_hour = reader.GetInt32(idx)
If colidx.TryGetValue("unitprice_inc", idx) Then If reader.IsDBNull(idx) Then _unitprice_inc = Nothing Else _unitprice_inc = reader.GetDecimal(idx)
If colidx.TryGetValue("linetotal_inc", idx) Then If reader.IsDBNull(idx) Then _linetotal_inc = Nothing Else _linetotal_inc = reader.GetDecimal(idx)
If colidx.TryGetValue("vattype", idx) Then If reader.IsDBNull(idx) Then _vattype = Nothing Else _vattype = reader.GetInt32(idx)
If colidx.TryGetValue("vat_description", idx) Then If reader.IsDBNull(idx) Then _vat_description = Nothing Else _vat_description = reader.GetString(idx)
If colidx.TryGetValue("mass_kg", idx) Then If reader.IsDBNull(idx) Then _mass_kg = Nothing Else _mass_kg = reader.GetDecimal(idx)
If colidx.TryGetValue("mass_kg_ext", idx) Then If reader.IsDBNull(idx) Then _mass_kg_ext = Nothing Else _mass_kg_ext = reader.GetDecimal(idx)
If colidx.TryGetValue("customlist1_description", idx) Then If reader.IsDBNull(idx) Then _customlist1_description = Nothing Else _customlist1_description = reader.GetString(idx)
If colidx.TryGetValue("customlist2_description", idx) Then If reader.IsDBNull(idx) Then _customlist2_description = Nothing Else _customlist2_description = reader.GetString(idx)
If colidx.TryGetValue("customlist3_description", idx) Then If reader.IsDBNull(idx) Then _customlist3_description = Nothing Else _customlist3_description = reader.GetString(idx)
If colidx.TryGetValue("customlist4_description", idx) Then If reader.IsDBNull(idx) Then _customlist4_description = Nothing Else _customlist4_description = reader.GetString(idx)
If colidx.TryGetValue("repno", idx) Then If reader.IsDBNull(idx) Then _repno = Nothing Else _repno = reader.GetInt32(idx)
If colidx.TryGetValue("rep2no", idx) Then If reader.IsDBNull(idx) Then _rep2no = Nothing Else _rep2no = reader.GetInt32(idx)
If colidx.TryGetValue("rep2_empcode", idx) Then If reader.IsDBNull(idx) Then _rep2_empcode = Nothing Else _rep2_empcode = reader.GetString(idx)
If colidx.TryGetValue("current_wh_quantity_on_hand", idx) Then If reader.IsDBNull(idx) Then _current_wh_quantity_on_hand = Nothing Else _current_wh_quantity_on_hand = reader.GetDecimal(idx)
If colidx.TryGetValue("onorder", idx) Then If reader.IsDBNull(idx) Then _onorder = Nothing Else _onorder = reader.GetDecimal(idx)
If colidx.TryGetValue("averagesales", idx) Then If reader.IsDBNull(idx) Then _averagesales = Nothing Else _averagesales = reader.GetDecimal(idx)
If colidx.TryGetValue("special_inc", idx) Then If reader.IsDBNull(idx) Then _special_inc = Nothing Else _special_inc = reader.GetDecimal(idx)
If colidx.TryGetValue("special_exc", idx) Then If reader.IsDBNull(idx) Then _special_exc = Nothing Else _special_exc = reader.GetDecimal(idx)
If colidx.TryGetValue("last_purchase_cost", idx) Then If reader.IsDBNull(idx) Then _last_purchase_cost = Nothing Else _last_purchase_cost = reader.GetDecimal(idx)
If colidx.TryGetValue("bom", idx) Then If reader.IsDBNull(idx) Then _bom = Nothing Else _bom = reader.GetBoolean(idx)
If colidx.TryGetValue("recipeitem", idx) Then If reader.IsDBNull(idx) Then _recipeitem = Nothing Else _recipeitem = reader.GetBoolean(idx)
If colidx.TryGetValue("is_labour", idx) Then If reader.IsDBNull(idx) Then _is_labour = Nothing Else _is_labour = reader.GetBoolean(idx)
If colidx.TryGetValue("customer_has_creditlimit", idx) Then If reader.IsDBNull(idx) Then _customer_has_creditlimit = Nothing Else _customer_has_creditlimit = reader.GetBoolean(idx)
If colidx.TryGetValue("customer_creditlimit", idx) Then If reader.IsDBNull(idx) Then _customer_creditlimit = Nothing Else _customer_creditlimit = reader.GetDecimal(idx)
' Last column read. Columns of the row that match no key here are ignored.
If colidx.TryGetValue("customer_orderno", idx) Then If reader.IsDBNull(idx) Then _customer_orderno = Nothing Else _customer_orderno = reader.GetString(idx)
End Sub

#End Region

End Class
End Namespace
