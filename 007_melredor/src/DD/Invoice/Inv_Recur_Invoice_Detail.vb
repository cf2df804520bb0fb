' Holds one row of the INV_RECUR_INVOICE_DETAIL table: an Integer key, plain column values, and
' four nullable foreign keys, each paired with a related object that is loaded only when needed.
' Each property setter first clamps numbers or truncates strings, then passes the value through
' PropertyModify, and raises PropertyHasChanged only when the stored value actually differs.
' Foreign-key setters can ask the _ddx context whether the referenced row exists, and they drop
' the cached related object so the next access fetches the one for the new key. _FromSQLReader and
' _FromDictionary fill the backing fields directly and bypass the setters. _ToDictionary produces
' the same column-keyed map that _FromDictionary reads.
Imports melredor.Common
Imports melredor.Stock
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Newtonsoft.Json


Namespace DD.Invoice
<Serializable(), DataContract()> _
Partial Public Class Inv_Recur_Invoice_Detail
 Inherits DDbase

#Region "Common"
  ''' <summary>
  ''' Table name the base class works with for this row type; it is marked to stay out of the data
  ''' contract, so it is not serialized.
  ''' </summary>
  <IgnoreDataMember()> _
  Public Overrides ReadOnly Property __table As String
    Get
      Return "INV_RECUR_INVOICE_DETAIL"
    End Get
  End Property
  
  ''' <summary>
  ''' Exposes recurinvoicedetailno as the generic key. The setter goes through the typed property,
  ''' so a value that cannot convert to Integer throws, and a real change raises PropertyHasChanged.
  ''' </summary>
  <IgnoreDataMember()> _
   Public Overrides Property __primarykey As Object
    Get 
      Return recurinvoicedetailno
    End Get
    Set 
      recurinvoicedetailno = CType(Value,Integer)
    End Set
  End Property

  ''' <summary>
  ''' Column name of the key; it must match the name used by _ToDictionary, _FromDictionary and the
  ''' colidx lookup in _FromSQLReader.
  ''' </summary>
  <IgnoreDataMember()> _
  Public Overrides ReadOnly Property __pkcolname As String
    Get
      Return "recurinvoicedetailno"
    End Get
  End Property

  ''' <summary>
  ''' Text form of the key, for example 42 gives "42"; because the field is a plain Integer, a row
  ''' whose key was never set shows "0".
  ''' </summary>
  Public ReadOnly Property recurinvoicedetailno_NiceID As String
    Get
      Return recurinvoicedetailno.ToString()
    End Get
  End Property

#End Region

#Region "recurinvoicedetailno"
  Dim _recurinvoicedetailno As Integer
  <DataMember()> _
  Public Overridable Property recurinvoicedetailno() As Integer
    Get
      Return _recurinvoicedetailno
    End Get
    Set(Value As Integer)
      ' The flag starts False and is set only when the value returned by PropertyModify differs
      ' from the stored key.
      Dim _isChangedFlag As Boolean = False
      ' PropertyModify may replace the incoming value, so the comparison and the assignment below
      ' use its result rather than the caller's argument.
      Value = CType(PropertyModify("recurinvoicedetailno", Value), Integer)
      If _recurinvoicedetailno <> Value Then _isChangedFlag = True
      If _isChangedFlag Then
        _recurinvoicedetailno = Value
        PropertyHasChanged("recurinvoicedetailno")              
        
      End If
    End Set
  End Property


  
#End Region

#Region "recurinvoiceno"
  Dim _recurinvoiceno As Nullable(Of Integer)
  <DataMember()> _
  Public Overridable Property recurinvoiceno() As Nullable(Of Integer)
    Get
      Return _recurinvoiceno
    End Get
    Set(Value As Nullable(Of Integer))
      ' Zero means "no reference": setting 0 stores Nothing, so 0 and Nothing are the same state.
      ' When Value is Nothing, the comparison yields Nothing, the If treats it as False, and Value
      ' stays Nothing.
      If Value = 0 Then
        Value = Nothing
      End If 
      Dim _isChangedFlag As Boolean = False
      Value = CType(PropertyModify("recurinvoiceno", Value), Nullable(Of Integer))
      ' Setting Nothing over Nothing is no change. Otherwise Equals compares both presence and
      ' value, so moving from 5 to 5 is no change, while 5 to 6 or Nothing to 5 is a change.
      If Not Value.HasValue Then
        If _recurinvoiceno.HasValue Then _isChangedFlag = True
      Else
        If Not Value.Equals(_recurinvoiceno) Then _isChangedFlag = True
      End If
      If _isChangedFlag Then
        ' The existence check runs only when there is a context, a non-empty value, the context is
        ' not loading, and __checkForeignExists is set. Rows filled during loading therefore skip
        ' the lookup.
        If _ddx IsNot Nothing AndAlso Value.HasValue AndAlso (Not _ddx._loading _
          And __checkForeignExists) AndAlso _
          Not _ddx.Exists(Of melredor.Invoice.Inv_Recur_Invoice)(Value) Then
          ' The throw happens before any field is touched, so a rejected key leaves the old key
          ' and the cached Recurinvoice as they were.
          Throw New DatabaseNotFoundException(String.Format("INV_RECUR_INVOICE #{0} Does Not Exist In Database [Inv_Recur_Invoice_Detail]", Value))          
        End If
        ' Drops the related object loaded for the old key, so the next Recurinvoice access loads
        ' the invoice that matches the new key.
        _Recurinvoice = Nothing
        _recurinvoiceno = Value
        PropertyHasChanged("recurinvoiceno")              
        
      End If
    End Set
  End Property


  ''' <summary>
  ''' Navigation property kept out of the data contract and out of JSON, so serialized output
  ''' carries only the recurinvoiceno key and never the related object.
  ''' </summary>
  <IgnoreDataMember(), JsonIgnore(), Browsable(true)> _
  Public Overridable ReadOnly Property Recurinvoice As melredor.Invoice.Inv_Recur_Invoice
    Get
      ' With no key there is nothing to load, so the getter returns Nothing without touching the
      ' context.
      If Not _recurinvoiceno.HasValue Then Return Nothing
      If _Recurinvoice Is Nothing Then
        ' With __AutoLoad set, a missing object is loaded on demand. That load can still leave it
        ' as Nothing, for example when _ddx is not set, and then Nothing is returned. Without
        ' __AutoLoad, callers must call loadRecurinvoice first or this throws.
        If __AutoLoad Then
          loadRecurinvoice()
        Else
          Throw New System.Exception("Attempted to access Recurinvoice before calling loadRecurinvoice [INV_RECUR_INVOICE]")
        End If
      End If
      Return _Recurinvoice
    End Get
  End Property

  ''' <summary>
  ''' Reads through the public property: returns Nothing when there is no key, otherwise the number
  ''' as text, for example 12 gives "12".
  ''' </summary>
  Public ReadOnly Property recurinvoiceno_NiceID As String
    Get
      If Not recurinvoiceno.HasValue Then Return Nothing      
      Return recurinvoiceno.ToString()
    End Get
  End Property


  ''' <summary>
  ''' Cached related invoice. The recurinvoiceno setter and setRecurinvoice replace or clear it;
  ''' loadRecurinvoice fills it.
  ''' </summary>
  Private _Recurinvoice As melredor.Invoice.Inv_Recur_Invoice = Nothing

  ''' <summary>
  ''' Reports only whether an object is cached; it does not check that the object's key equals
  ''' recurinvoiceno.
  ''' </summary>
  Public Function isloadedRecurinvoice() As Boolean
    If _Recurinvoice Is Nothing Then Return False
    Return True
  End Function

  ''' <summary>
  ''' Forgets the cached invoice but keeps the key, so the next Recurinvoice access loads again or
  ''' throws, depending on __AutoLoad.
  ''' </summary>
  Public Sub unloadRecurinvoice()
    _Recurinvoice = Nothing
  End Sub

  ''' <summary>
  ''' Fetches the invoice for the current key through the context: LoadCached when cached is True,
  ''' Load otherwise. The result replaces _Recurinvoice, even when it is Nothing.
  ''' </summary>
  Public Sub loadRecurinvoice(Optional reload As Boolean = False, Optional cached As Boolean = False)
    Dim ds As MelreDorContext = _ddx
    ' With no context, __AutoLoad makes this a silent no-op, so the Recurinvoice getter can return
    ' Nothing; without __AutoLoad it throws.
    If ds Is Nothing Then
      If __AutoLoad Then
        Exit Sub
      Else
        Throw New System.Exception("_ddx DataContext not set - loadRecurinvoice")
      End If
    End If
    ' With no key, any cached object is cleared so it cannot outlive the reference.
    If Not _recurinvoiceno.HasValue Then
      _Recurinvoice = Nothing 
      Exit Sub
    End If
    ' Skips the query only when an object is already held, reload is False, and the held object's
    ' key equals _recurinvoiceno. Passing reload True, or holding an object with a different key,
    ' forces a fresh fetch.
    If _Recurinvoice IsNot Nothing AndAlso Not reload AndAlso _
      (_Recurinvoice Is Nothing OrElse Not (_Recurinvoice.__primarykey <> _recurinvoiceno)) Then
      Exit Sub
    End If
    If cached Then
      _Recurinvoice = ds.LoadCached(Of melredor.Invoice.Inv_Recur_Invoice)(_recurinvoiceno)
    Else
      _Recurinvoice = ds.Load(Of melredor.Invoice.Inv_Recur_Invoice)(_recurinvoiceno)
    End If    
  End Sub

  ''' <summary>
  ''' Sets the related invoice and its key together, raising PropertyHasChanged("recurinvoiceno")
  ''' when the key moves. Unlike the recurinvoiceno setter, it skips PropertyModify, the zero rule
  ''' and the existence check.
  ''' </summary>
  Public Sub setRecurinvoice(ob As melredor.Invoice.Inv_Recur_Invoice)
    Dim changed As Boolean  
    ' When an object is already cached, changed starts True only if ob is a different instance;
    ' with nothing cached it starts True.
    If isloadedRecurinvoice() Then
      If Recurinvoice IsNot ob Then changed = True Else changed = False
    Else
      changed = True
    End If
    _Recurinvoice = ob
    ' Passing Nothing clears the key while changed keeps its starting value. So clearing a
    ' reference that was never loaded still raises the event, even if the key was already empty.
    If ob Is Nothing Then
      _recurinvoiceno = Nothing
    Else 
      ' For a non-null ob, the key comparison overrides the instance check. With key 7 and a new
      ' instance whose key is 7, no event is raised; with ob's key 9, the key becomes 9 and the
      ' event is raised. Convert.ToInt32 throws if ob's key is not numeric.
      If _recurinvoiceno.HasValue AndAlso _recurinvoiceno = ob.__primarykey Then
        changed = False 
      Else
        _recurinvoiceno = Convert.ToInt32(ob.__primarykey)
        changed = True
      End If
    End If
    If changed Then
      PropertyHasChanged("recurinvoiceno")
    End If
  End Sub

  
#End Region

#Region "description"
  Dim _description As String
  <DataMember()> _
  Public Overridable Property description() As String
    Get
      Return _description
    End Get
    Set(Value As String)
      Dim _isChangedFlag As Boolean = False
      ' A string longer than 255 characters is cut to its first 255, and the flag is forced on. A
      ' 300-character input therefore always stores and notifies, even if its first 255 characters
      ' equal the current text.
      If Value IsNot Nothing AndAlso Value.Length > 255 Then
        Value = Value.Substring(0, 255)
        _isChangedFlag = True
      End If
      Value = CType(PropertyModify("description", Value), String)
      ' Nothing over Nothing is no change. String.Equals is ordinal and case-sensitive, so
      ' changing "abc" to "ABC" counts as a change.
      If Value Is Nothing Then
        If _description IsNot Nothing Then _isChangedFlag = True
      Else
        If Not Value.Equals(_description) Then _isChangedFlag = True
      End If
      If _isChangedFlag Then
        _description = Value
        PropertyHasChanged("description")              
        
      End If
    End Set
  End Property


  
#End Region

#Region "discount_perc"
  Dim _discount_perc As Decimal
  <DataMember()> _
  Public Overridable Property discount_perc() As Decimal
    Get
      Return _discount_perc
    End Get
    Set(Value As Decimal)
      Dim _isChangedFlag As Boolean = False
      ' Values beyond the bounds that MaxValuePrecisionScale and MinValuePrecisionScale return for
      ' precision 12, scale 2 are replaced by the bound itself. The clamp applies whenever there
      ' is no context or it is not loading, so values arriving during loading pass through
      ' unchanged.
      If Value > MaxValuePrecisionScale(12, 2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then
        Value = MaxValuePrecisionScale(12, 2)
      End If
      If Value < MinValuePrecisionScale(12, 2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then
        Value = MinValuePrecisionScale(12, 2)
      End If
      Value = CType(PropertyModify("discount_perc", Value), Decimal)
      
      ' The comparison happens after clamping and PropertyModify. Setting a too-large value twice
      ' stores the bound once and raises the event only the first time.
      If _discount_perc <> Value Then _isChangedFlag = True
      If _isChangedFlag Then
        _discount_perc = Value
        PropertyHasChanged("discount_perc")              
        
      End If
    End Set
  End Property


  
#End Region

#Region "linetotal_exc"
  Dim _linetotal_exc As Decimal
  <DataMember()> _
  Public Overridable Property linetotal_exc() As Decimal
    Get
      Return _linetotal_exc
    End Get
    Set(Value As Decimal)
      Dim _isChangedFlag As Boolean = False
      ' Same precision 12, scale 2 clamp as discount_perc; the missing-context case still clamps.
      If Value > MaxValuePrecisionScale(12, 2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then
        Value = MaxValuePrecisionScale(12, 2)
      End If
      If Value < MinValuePrecisionScale(12, 2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then
        Value = MinValuePrecisionScale(12, 2)
      End If
      Value = CType(PropertyModify("linetotal_exc", Value), Decimal)
      
      If _linetotal_exc <> Value Then _isChangedFlag = True
      If _isChangedFlag Then
        _linetotal_exc = Value
        PropertyHasChanged("linetotal_exc")              
        
      End If
    End Set
  End Property


  
#End Region

#Region "linetotal_inc"
  Dim _linetotal_inc As Decimal
  <DataMember()> _
  Public Overridable Property linetotal_inc() As Decimal
    Get
      Return _linetotal_inc
    End Get
    Set(Value As Decimal)
      Dim _isChangedFlag As Boolean = False
      ' Same precision 12, scale 2 clamp; the rule mirrors linetotal_exc, so if one column's
      ' precision changes, check the other.
      If Value > MaxValuePrecisionScale(12, 2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then
        Value = MaxValuePrecisionScale(12, 2)
      End If
      If Value < MinValuePrecisionScale(12, 2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then
        Value = MinValuePrecisionScale(12, 2)
      End If
      Value = CType(PropertyModify("linetotal_inc", Value), Decimal)
      
      If _linetotal_inc <> Value Then _isChangedFlag = True
      If _isChangedFlag Then
        _linetotal_inc = Value
        PropertyHasChanged("linetotal_inc")              
        
      End If
    End Set
  End Property


  
#End Region

#Region "lookupcode"
  Dim _lookupcode As String
  <DataMember()> _
  Public Overridable Property lookupcode() As String
    Get
      Return _lookupcode
    End Get
    Set(Value As String)
      Dim _isChangedFlag As Boolean = False
      ' Truncates to 50 characters and forces the flag on, following the same rule as description
      ' with a shorter limit.
      If Value IsNot Nothing AndAlso Value.Length > 50 Then
        Value = Value.Substring(0, 50)
        _isChangedFlag = True
      End If
      Value = CType(PropertyModify("lookupcode", Value), String)
      If Value Is Nothing Then
        If _lookupcode IsNot Nothing Then _isChangedFlag = True
      Else
        If Not Value.Equals(_lookupcode) Then _isChangedFlag = True
      End If
      If _isChangedFlag Then
        _lookupcode = Value
        PropertyHasChanged("lookupcode")              
        
      End If
    End Set
  End Property


  
#End Region

#Region "note"
  Dim _note As String
  <DataMember()> _
  Public Overridable Property note() As String
    Get
      Return _note
    End Get
    Set(Value As String)
      Dim _isChangedFlag As Boolean = False
      ' Limit here is 60 characters; a longer note keeps only its first 60.
      If Value IsNot Nothing AndAlso Value.Length > 60 Then
        Value = Value.Substring(0, 60)
        _isChangedFlag = True
      End If
      Value = CType(PropertyModify("note", Value), String)
      If Value Is Nothing Then
        If _note IsNot Nothing Then _isChangedFlag = True
      Else
        If Not Value.Equals(_note) Then _isChangedFlag = True
      End If
      If _isChangedFlag Then
        _note = Value
        PropertyHasChanged("note")              
        
      End If
    End Set
  End Property


  
#End Region

#Region "orderer"
  Dim _orderer As Integer
  <DataMember()> _
  Public Overridable Property orderer() As Integer
    Get
      Return _orderer
    End Get
    Set(Value As Integer)
      Dim _isChangedFlag As Boolean = False
      ' No range check; any Integer is accepted and stored after PropertyModify.
      Value = CType(PropertyModify("orderer", Value), Integer)
      
      If _orderer <> Value Then _isChangedFlag = True
      If _isChangedFlag Then
        _orderer = Value
        PropertyHasChanged("orderer")              
        
      End If
    End Set
  End Property


  
#End Region

#Region "quantity"
  Dim _quantity As Decimal
  <DataMember()> _
  Public Overridable Property quantity() As Decimal
    Get
      Return _quantity
    End Get
    Set(Value As Decimal)
      Dim _isChangedFlag As Boolean = False
      ' Quantity uses precision 18, scale 6, wider than the money columns, so fractional
      ' quantities keep up to six decimals before any clamp applies.
      If Value > MaxValuePrecisionScale(18, 6) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then
        Value = MaxValuePrecisionScale(18, 6)
      End If
      If Value < MinValuePrecisionScale(18, 6) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then
        Value = MinValuePrecisionScale(18, 6)
      End If
      Value = CType(PropertyModify("quantity", Value), Decimal)
      
      If _quantity <> Value Then _isChangedFlag = True
      If _isChangedFlag Then
        _quantity = Value
        PropertyHasChanged("quantity")              
        
      End If
    End Set
  End Property


  
#End Region

#Region "stock_unitno"
  Dim _stock_unitno As Nullable(Of Integer)
  <DataMember()> _
  Public Overridable Property stock_unitno() As Nullable(Of Integer)
    Get
      Return _stock_unitno
    End Get
    Set(Value As Nullable(Of Integer))
      ' Zero rule as in recurinvoiceno: 0 is stored as Nothing, meaning no stock unit.
      If Value = 0 Then
        Value = Nothing
      End If 
      Dim _isChangedFlag As Boolean = False
      Value = CType(PropertyModify("stock_unitno", Value), Nullable(Of Integer))
      If Not Value.HasValue Then
        If _stock_unitno.HasValue Then _isChangedFlag = True
      Else
        If Not Value.Equals(_stock_unitno) Then _isChangedFlag = True
      End If
      If _isChangedFlag Then
        ' Existence is checked against Stock_Unit_Price under the same context, loading and
        ' __checkForeignExists conditions as recurinvoiceno.
        If _ddx IsNot Nothing AndAlso Value.HasValue AndAlso (Not _ddx._loading _
          And __checkForeignExists) AndAlso _
          Not _ddx.Exists(Of Stock_Unit_Price)(Value) Then
          Throw New DatabaseNotFoundException(String.Format("STOCK_UNIT_PRICE #{0} Does Not Exist In Database [Inv_Recur_Invoice_Detail]", Value))          
        End If
        ' Clears the cached Stock_Unit so it cannot refer to the previous key.
        _Stock_Unit = Nothing
        _stock_unitno = Value
        PropertyHasChanged("stock_unitno")              
        
      End If
    End Set
  End Property


  ''' <summary>
  ''' Kept out of the data contract and JSON; only stock_unitno travels with the row.
  ''' </summary>
  <Browsable(true), IgnoreDataMember(), JsonIgnore()> _
  Public Overridable ReadOnly Property Stock_Unit As Stock_Unit_Price
    Get
      ' No key gives Nothing; otherwise the getter auto-loads or throws, depending on __AutoLoad,
      ' as Recurinvoice does.
      If Not _stock_unitno.HasValue Then Return Nothing
      If _Stock_Unit Is Nothing Then
        If __AutoLoad Then
          loadStock_Unit()
        Else
          Throw New System.Exception("Attempted to access Stock_Unit before calling loadStock_Unit [STOCK_UNIT_PRICE]")
        End If
      End If
      Return _Stock_Unit
    End Get
  End Property

  Public ReadOnly Property stock_unitno_NiceID As String
    Get
      If Not stock_unitno.HasValue Then Return Nothing      
      Return stock_unitno.ToString()
    End Get
  End Property


  ''' <summary>
  ''' Cached Stock_Unit_Price for stock_unitno; cleared by the setter, filled by loadStock_Unit or
  ''' setStock_Unit.
  ''' </summary>
  Private _Stock_Unit As Stock_Unit_Price = Nothing

  Public Function isloadedStock_Unit() As Boolean
    If _Stock_Unit Is Nothing Then Return False
    Return True
  End Function

  Public Sub unloadStock_Unit()
    _Stock_Unit = Nothing
  End Sub

  ''' <summary>
  ''' Loads through LoadCached or Load, following the same rules as loadRecurinvoice, keyed by
  ''' _stock_unitno.
  ''' </summary>
  Public Sub loadStock_Unit(Optional reload As Boolean = False, Optional cached As Boolean = False)
    Dim ds As MelreDorContext = _ddx
    If ds Is Nothing Then
      If __AutoLoad Then
        Exit Sub
      Else
        Throw New System.Exception("_ddx DataContext not set - loadStock_Unit")
      End If
    End If
    If Not _stock_unitno.HasValue Then
      _Stock_Unit = Nothing 
      Exit Sub
    End If
    ' Reuses the held object unless reload is True or its key differs from _stock_unitno.
    If _Stock_Unit IsNot Nothing AndAlso Not reload AndAlso _
      (_Stock_Unit Is Nothing OrElse Not (_Stock_Unit.__primarykey <> _stock_unitno)) Then
      Exit Sub
    End If
    If cached Then
      _Stock_Unit = ds.LoadCached(Of Stock_Unit_Price)(_stock_unitno)
    Else
      _Stock_Unit = ds.Load(Of Stock_Unit_Price)(_stock_unitno)
    End If    
  End Sub

  ''' <summary>
  ''' Replaces both the object and stock_unitno, raising PropertyHasChanged("stock_unitno") under
  ''' the same rules as setRecurinvoice; this also skips PropertyModify and the existence check.
  ''' </summary>
  Public Sub setStock_Unit(ob As Stock_Unit_Price)
    Dim changed As Boolean  
    If isloadedStock_Unit() Then
      If Stock_Unit IsNot ob Then changed = True Else changed = False
    Else
      changed = True
    End If
    _Stock_Unit = ob
    If ob Is Nothing Then
      _stock_unitno = Nothing
    Else 
      ' Same key-equality shortcut: an object whose key matches the current stock_unitno raises no
      ' event.
      If _stock_unitno.HasValue AndAlso _stock_unitno = ob.__primarykey Then
        changed = False 
      Else
        _stock_unitno = Convert.ToInt32(ob.__primarykey)
        changed = True
      End If
    End If
    If changed Then
      PropertyHasChanged("stock_unitno")
    End If
  End Sub

  
#End Region

#Region "stockno"
  Dim _stockno As Nullable(Of Integer)
  <DataMember()> _
  Public Overridable Property stockno() As Nullable(Of Integer)
    Get
      Return _stockno
    End Get
    Set(Value As Nullable(Of Integer))
      ' 0 becomes Nothing, so no stock item is referenced.
      If Value = 0 Then
        Value = Nothing
      End If 
      Dim _isChangedFlag As Boolean = False
      Value = CType(PropertyModify("stockno", Value), Nullable(Of Integer))
      If Not Value.HasValue Then
        If _stockno.HasValue Then _isChangedFlag = True
      Else
        If Not Value.Equals(_stockno) Then _isChangedFlag = True
      End If
      If _isChangedFlag Then
        ' Checks that an Stmaster row exists before accepting a new non-empty key; the throw
        ' leaves the old state intact.
        If _ddx IsNot Nothing AndAlso Value.HasValue AndAlso (Not _ddx._loading _
          And __checkForeignExists) AndAlso _
          Not _ddx.Exists(Of Stmaster)(Value) Then
          Throw New DatabaseNotFoundException(String.Format("STMASTER #{0} Does Not Exist In Database [Inv_Recur_Invoice_Detail]", Value))          
        End If
        ' Clears the cached Stock so the next access loads the item for the new key.
        _Stock = Nothing
        _stockno = Value
        PropertyHasChanged("stockno")              
        
      End If
    End Set
  End Property


  ''' <summary>
  ''' Navigation to the Stmaster row; excluded from serialization, so only stockno travels with the
  ''' row.
  ''' </summary>
  <Browsable(true), IgnoreDataMember(), JsonIgnore()> _
  Public Overridable ReadOnly Property Stock As Stmaster
    Get
      ' Returns Nothing without a key; otherwise it loads on demand under __AutoLoad or throws.
      If Not _stockno.HasValue Then Return Nothing
      If _Stock Is Nothing Then
        If __AutoLoad Then
          loadStock()
        Else
          Throw New System.Exception("Attempted to access Stock before calling loadStock [STMASTER]")
        End If
      End If
      Return _Stock
    End Get
  End Property

  Public ReadOnly Property stockno_NiceID As String
    Get
      If Not stockno.HasValue Then Return Nothing      
      Return stockno.ToString()
    End Get
  End Property


  Private _Stock As Stmaster = Nothing

  Public Function isloadedStock() As Boolean
    If _Stock Is Nothing Then Return False
    Return True
  End Function

  Public Sub unloadStock()
    _Stock = Nothing
  End Sub

  ''' <summary>
  ''' Same load contract as the other related objects, keyed by _stockno.
  ''' </summary>
  Public Sub loadStock(Optional reload As Boolean = False, Optional cached As Boolean = False)
    Dim ds As MelreDorContext = _ddx
    If ds Is Nothing Then
      If __AutoLoad Then
        Exit Sub
      Else
        Throw New System.Exception("_ddx DataContext not set - loadStock")
      End If
    End If
    If Not _stockno.HasValue Then
      _Stock = Nothing 
      Exit Sub
    End If
    ' Skips the fetch when the held Stmaster already matches _stockno and reload is False.
    If _Stock IsNot Nothing AndAlso Not reload AndAlso _
      (_Stock Is Nothing OrElse Not (_Stock.__primarykey <> _stockno)) Then
      Exit Sub
    End If
    If cached Then
      _Stock = ds.LoadCached(Of Stmaster)(_stockno)
    Else
      _Stock = ds.Load(Of Stmaster)(_stockno)
    End If    
  End Sub

  ''' <summary>
  ''' Sets Stock and stockno together; the event is raised only when the key moves, or when clearing
  ''' or first setting the reference.
  ''' </summary>
  Public Sub setStock(ob As Stmaster)
    Dim changed As Boolean  
    If isloadedStock() Then
      If Stock IsNot ob Then changed = True Else changed = False
    Else
      changed = True
    End If
    _Stock = ob
    If ob Is Nothing Then
      _stockno = Nothing
    Else 
      ' A new instance with the same key as the current stockno raises no event, though the
      ' instance is still stored.
      If _stockno.HasValue AndAlso _stockno = ob.__primarykey Then
        changed = False 
      Else
        _stockno = Convert.ToInt32(ob.__primarykey)
        changed = True
      End If
    End If
    If changed Then
      PropertyHasChanged("stockno")
    End If
  End Sub

  
#End Region

#Region "unitprice_exc"
  Dim _unitprice_exc As Decimal
  <DataMember()> _
  Public Overridable Property unitprice_exc() As Decimal
    Get
      Return _unitprice_exc
    End Get
    Set(Value As Decimal)
      Dim _isChangedFlag As Boolean = False
      ' Precision 12, scale 2 clamp, as for the line totals.
      If Value > MaxValuePrecisionScale(12, 2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then
        Value = MaxValuePrecisionScale(12, 2)
      End If
      If Value < MinValuePrecisionScale(12, 2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then
        Value = MinValuePrecisionScale(12, 2)
      End If
      Value = CType(PropertyModify("unitprice_exc", Value), Decimal)
      
      If _unitprice_exc <> Value Then _isChangedFlag = True
      If _isChangedFlag Then
        _unitprice_exc = Value
        PropertyHasChanged("unitprice_exc")              
        
      End If
    End Set
  End Property


  
#End Region

#Region "unitprice_inc"
  Dim _unitprice_inc As Decimal
  <DataMember()> _
  Public Overridable Property unitprice_inc() As Decimal
    Get
      Return _unitprice_inc
    End Get
    Set(Value As Decimal)
      Dim _isChangedFlag As Boolean = False
      ' Same clamp as unitprice_exc, applied independently, so the exclusive and inclusive prices
      ' can hold any pair of values.
      If Value > MaxValuePrecisionScale(12, 2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then
        Value = MaxValuePrecisionScale(12, 2)
      End If
      If Value < MinValuePrecisionScale(12, 2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then
        Value = MinValuePrecisionScale(12, 2)
      End If
      Value = CType(PropertyModify("unitprice_inc", Value), Decimal)
      
      If _unitprice_inc <> Value Then _isChangedFlag = True
      If _isChangedFlag Then
        _unitprice_inc = Value
        PropertyHasChanged("unitprice_inc")              
        
      End If
    End Set
  End Property


  
#End Region

#Region "vatamount"
  Dim _vatamount As Decimal
  <DataMember()> _
  Public Overridable Property vatamount() As Decimal
    Get
      Return _vatamount
    End Get
    Set(Value As Decimal)
      Dim _isChangedFlag As Boolean = False
      ' The VAT amount uses precision 11, scale 2, one digit narrower than the other money
      ' columns, so its bound is lower.
      If Value > MaxValuePrecisionScale(11, 2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then
        Value = MaxValuePrecisionScale(11, 2)
      End If
      If Value < MinValuePrecisionScale(11, 2) AndAlso (_ddx Is Nothing OrElse Not _ddx._loading) Then
        Value = MinValuePrecisionScale(11, 2)
      End If
      Value = CType(PropertyModify("vatamount", Value), Decimal)
      
      If _vatamount <> Value Then _isChangedFlag = True
      If _isChangedFlag Then
        _vatamount = Value
        PropertyHasChanged("vatamount")              
        
      End If
    End Set
  End Property


  
#End Region

#Region "vattypeno"
  Dim _vattypeno As Nullable(Of Integer)
  <DataMember()> _
  Public Overridable Property vattypeno() As Nullable(Of Integer)
    Get
      Return _vattypeno
    End Get
    Set(Value As Nullable(Of Integer))
      ' 0 becomes Nothing, so no VAT type is referenced.
      If Value = 0 Then
        Value = Nothing
      End If 
      Dim _isChangedFlag As Boolean = False
      Value = CType(PropertyModify("vattypeno", Value), Nullable(Of Integer))
      If Not Value.HasValue Then
        If _vattypeno.HasValue Then _isChangedFlag = True
      Else
        If Not Value.Equals(_vattypeno) Then _isChangedFlag = True
      End If
      If _isChangedFlag Then
        ' Checks that a C_Vattable row exists before accepting a new non-empty key.
        If _ddx IsNot Nothing AndAlso Value.HasValue AndAlso (Not _ddx._loading _
          And __checkForeignExists) AndAlso _
          Not _ddx.Exists(Of C_Vattable)(Value) Then
          Throw New DatabaseNotFoundException(String.Format("C_VATTABLE #{0} Does Not Exist In Database [Inv_Recur_Invoice_Detail]", Value))          
        End If
        ' Clears the cached Vattype so it is reloaded for the new key.
        _Vattype = Nothing
        _vattypeno = Value
        PropertyHasChanged("vattypeno")              
        
      End If
    End Set
  End Property


  ''' <summary>
  ''' Navigation to the C_Vattable row; excluded from the data contract and JSON.
  ''' </summary>
  <IgnoreDataMember(), JsonIgnore(), Browsable(true)> _
  Public Overridable ReadOnly Property Vattype As C_Vattable
    Get
      ' No key gives Nothing; otherwise the getter auto-loads or throws, as the other navigation
      ' getters do.
      If Not _vattypeno.HasValue Then Return Nothing
      If _Vattype Is Nothing Then
        If __AutoLoad Then
          loadVattype()
        Else
          Throw New System.Exception("Attempted to access Vattype before calling loadVattype [C_VATTABLE]")
        End If
      End If
      Return _Vattype
    End Get
  End Property

  Public ReadOnly Property vattypeno_NiceID As String
    Get
      If Not vattypeno.HasValue Then Return Nothing      
      Return vattypeno.ToString()
    End Get
  End Property


  Private _Vattype As C_Vattable = Nothing

  Public Function isloadedVattype() As Boolean
    If _Vattype Is Nothing Then Return False
    Return True
  End Function

  Public Sub unloadVattype()
    _Vattype = Nothing
  End Sub

  ''' <summary>
  ''' Loads C_Vattable for _vattypeno through LoadCached or Load, depending on cached.
  ''' </summary>
  Public Sub loadVattype(Optional reload As Boolean = False, Optional cached As Boolean = False)
    Dim ds As MelreDorContext = _ddx
    If ds Is Nothing Then
      If __AutoLoad Then
        Exit Sub
      Else
        Throw New System.Exception("_ddx DataContext not set - loadVattype")
      End If
    End If
    If Not _vattypeno.HasValue Then
      _Vattype = Nothing 
      Exit Sub
    End If
    ' Reuses the cached Vattype unless reload is True or its key no longer matches.
    If _Vattype IsNot Nothing AndAlso Not reload AndAlso _
      (_Vattype Is Nothing OrElse Not (_Vattype.__primarykey <> _vattypeno)) Then
      Exit Sub
    End If
    If cached Then
      _Vattype = ds.LoadCached(Of C_Vattable)(_vattypeno)
    Else
      _Vattype = ds.Load(Of C_Vattable)(_vattypeno)
    End If    
  End Sub

  ''' <summary>
  ''' Sets Vattype and vattypeno together, skipping PropertyModify and the existence check, and
  ''' raising PropertyHasChanged("vattypeno") when the key moves.
  ''' </summary>
  Public Sub setVattype(ob As C_Vattable)
    Dim changed As Boolean  
    If isloadedVattype() Then
      If Vattype IsNot ob Then changed = True Else changed = False
    Else
      changed = True
    End If
    _Vattype = ob
    If ob Is Nothing Then
      _vattypeno = Nothing
    Else 
      ' An object whose key equals the current vattypeno stores the instance but raises no event.
      If _vattypeno.HasValue AndAlso _vattypeno = ob.__primarykey Then
        changed = False 
      Else
        _vattypeno = Convert.ToInt32(ob.__primarykey)
        changed = True
      End If
    End If
    If changed Then
      PropertyHasChanged("vattypeno")
    End If
  End Sub

  
#End Region

#Region "is_grouper"
  Dim _is_grouper As Boolean
  <DataMember()> _
  Public Overridable Property is_grouper() As Boolean
    Get
      Return _is_grouper
    End Get
    Set(Value As Boolean)
      Dim _isChangedFlag As Boolean = False
      ' Booleans go only through PropertyModify and the change test, with no normalization.
      Value = CType(PropertyModify("is_grouper", Value), Boolean)
      
      If _is_grouper <> Value Then _isChangedFlag = True
      If _isChangedFlag Then
        _is_grouper = Value
        PropertyHasChanged("is_grouper")              
        
      End If
    End Set
  End Property


  
#End Region

#Region "group_heading"
  Dim _group_heading As String
  <DataMember()> _
  Public Overridable Property group_heading() As String
    Get
      Return _group_heading
    End Get
    Set(Value As String)
      Dim _isChangedFlag As Boolean = False
      ' Truncates to 255 characters and forces the flag on, as description does.
      If Value IsNot Nothing AndAlso Value.Length > 255 Then
        Value = Value.Substring(0, 255)
        _isChangedFlag = True
      End If
      Value = CType(PropertyModify("group_heading", Value), String)
      If Value Is Nothing Then
        If _group_heading IsNot Nothing Then _isChangedFlag = True
      Else
        If Not Value.Equals(_group_heading) Then _isChangedFlag = True
      End If
      If _isChangedFlag Then
        _group_heading = Value
        PropertyHasChanged("group_heading")              
        
      End If
    End Set
  End Property


  
#End Region

#Region "description_long"
  Dim _description_long As String
  <DataMember()> _
  Public Overridable Property description_long() As String
    Get
      Return _description_long
    End Get
    Set(Value As String)
      Dim _isChangedFlag As Boolean = False
      ' No length limit is applied here, unlike description, so any string length is stored after
      ' PropertyModify.
      Value = CType(PropertyModify("description_long", Value), String)
      If Value Is Nothing Then
        If _description_long IsNot Nothing Then _isChangedFlag = True
      Else
        If Not Value.Equals(_description_long) Then _isChangedFlag = True
      End If
      If _isChangedFlag Then
        _description_long = Value
        PropertyHasChanged("description_long")              
        
      End If
    End Set
  End Property


  
#End Region


#Region "Static Serialization Code"

  ''' <summary>
  ''' Builds a new map from names to types on each call, for SanitizeDictionary to use. The
  ''' navigation names (Recurinvoice, Stock_Unit, Stock, Vattype) are listed with the Integer? type
  ''' of their keys. The stock unit and VAT type keys appear under the column names stock_unit and
  ''' vattype, the names _FromDictionary reads.
  ''' </summary>
  Private Shared Function _Fields() As Dictionary(Of String, Type)
    Dim d As New Dictionary(Of String, Type)(19)        
    d("recurinvoicedetailno") = GetType(Integer)
    d("recurinvoiceno") = GetType(Nullable(Of Integer))
      d("Recurinvoice") = GetType(Nullable(Of Integer))
    d("description") = GetType(String)
    d("discount_perc") = GetType(Decimal)
    d("linetotal_exc") = GetType(Decimal)
    d("linetotal_inc") = GetType(Decimal)
    d("lookupcode") = GetType(String)
    d("note") = GetType(String)
    d("orderer") = GetType(Integer)
    d("quantity") = GetType(Decimal)
    d("stock_unit") = GetType(Nullable(Of Integer))
      d("Stock_Unit") = GetType(Nullable(Of Integer))
    d("stockno") = GetType(Nullable(Of Integer))
      d("Stock") = GetType(Nullable(Of Integer))
    d("unitprice_exc") = GetType(Decimal)
    d("unitprice_inc") = GetType(Decimal)
    d("vatamount") = GetType(Decimal)
    d("vattype") = GetType(Nullable(Of Integer))
      d("Vattype") = GetType(Nullable(Of Integer))
    d("is_grouper") = GetType(Boolean)
    d("group_heading") = GetType(String)
    d("description_long") = GetType(String)
    Return d
  End Function

  ''' <summary>
  ''' Delegates to the base SanitizeDictionary with this row's field map; what it keeps or converts
  ''' is defined there.
  ''' </summary>
  Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)      
    Return SanitizeDictionary(_Fields(), dict)
  End Function

  ''' <summary>
  ''' Writes backing fields directly, so none of the setter rules run: no truncation, no clamping,
  ''' no zero-to-Nothing, no existence check, and no PropertyHasChanged. Cached related objects are
  ''' left as they are. Keys absent from dict leave their fields untouched, so a partial dictionary
  ''' updates only the columns it contains.
  ''' </summary>
  Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
    If sanitize Then
      dict = _SanitizeDictionary(dict)
    End If
    Dim _o As Object = Nothing
    If dict.TryGetValue("recurinvoicedetailno", _o) Then
          ' DBNull maps to Nothing. For value-type fields this stores the type's default, so an
          ' Integer gets 0, a Decimal 0D and a Boolean False, not an empty marker.
          If _o Is DBNull.Value Then
        _recurinvoicedetailno = Nothing
      Else
        _recurinvoicedetailno = CType(_o, Integer)
      End If
    End If
    If dict.TryGetValue("recurinvoiceno", _o) Then
      If _o Is DBNull.Value Then
        _recurinvoiceno = Nothing
      Else
        ' A present value is converted with CType; a value that cannot convert to Integer? throws.
        _recurinvoiceno = CType(_o, System.Nullable(Of Integer))
      End If
    End If
    If dict.TryGetValue("description", _o) Then
          If _o Is DBNull.Value Then
        _description = Nothing
      Else
        _description = CType(_o, String)
      End If
    End If
    If dict.TryGetValue("discount_perc", _o) Then
          If _o Is DBNull.Value Then
        _discount_perc = Nothing
      Else
        _discount_perc = CType(_o, Decimal)
      End If
    End If
    If dict.TryGetValue("linetotal_exc", _o) Then
          If _o Is DBNull.Value Then
        _linetotal_exc = Nothing
      Else
        _linetotal_exc = CType(_o, Decimal)
      End If
    End If
    If dict.TryGetValue("linetotal_inc", _o) Then
          If _o Is DBNull.Value Then
        _linetotal_inc = Nothing
      Else
        _linetotal_inc = CType(_o, Decimal)
      End If
    End If
    If dict.TryGetValue("lookupcode", _o) Then
          If _o Is DBNull.Value Then
        _lookupcode = Nothing
      Else
        _lookupcode = CType(_o, String)
      End If
    End If
    If dict.TryGetValue("note", _o) Then
          If _o Is DBNull.Value Then
        _note = Nothing
      Else
        _note = CType(_o, String)
      End If
    End If
    If dict.TryGetValue("orderer", _o) Then
          If _o Is DBNull.Value Then
        _orderer = Nothing
      Else
        _orderer = CType(_o, Integer)
      End If
    End If
    If dict.TryGetValue("quantity", _o) Then
          If _o Is DBNull.Value Then
        _quantity = Nothing
      Else
        _quantity = CType(_o, Decimal)
      End If
    End If
    ' The stock unit key is read from the column name "stock_unit", not from the property name
    ' stock_unitno.
    If dict.TryGetValue("stock_unit", _o) Then
      If _o Is DBNull.Value Then
        _stock_unitno = Nothing
      Else
        _stock_unitno = CType(_o, System.Nullable(Of Integer))
      End If
    End If
    If dict.TryGetValue("stockno", _o) Then
      If _o Is DBNull.Value Then
        _stockno = Nothing
      Else
        _stockno = CType(_o, System.Nullable(Of Integer))
      End If
    End If
    If dict.TryGetValue("unitprice_exc", _o) Then
          If _o Is DBNull.Value Then
        _unitprice_exc = Nothing
      Else
        _unitprice_exc = CType(_o, Decimal)
      End If
    End If
    If dict.TryGetValue("unitprice_inc", _o) Then
          If _o Is DBNull.Value Then
        _unitprice_inc = Nothing
      Else
        _unitprice_inc = CType(_o, Decimal)
      End If
    End If
    If dict.TryGetValue("vatamount", _o) Then
          If _o Is DBNull.Value Then
        _vatamount = Nothing
      Else
        _vatamount = CType(_o, Decimal)
      End If
    End If
    ' The VAT type key is read from "vattype", the column name, matching _ToDictionary and
    ' _FromSQLReader.
    If dict.TryGetValue("vattype", _o) Then
      If _o Is DBNull.Value Then
        _vattypeno = Nothing
      Else
        _vattypeno = CType(_o, System.Nullable(Of Integer))
      End If
    End If
    If dict.TryGetValue("is_grouper", _o) Then
          If _o Is DBNull.Value Then
        _is_grouper = Nothing
      Else
        _is_grouper = CType(_o, Boolean)
      End If
    End If
    If dict.TryGetValue("group_heading", _o) Then
          If _o Is DBNull.Value Then
        _group_heading = Nothing
      Else
        _group_heading = CType(_o, String)
      End If
    End If
    If dict.TryGetValue("description_long", _o) Then
          If _o Is DBNull.Value Then
        _description_long = Nothing
      Else
        _description_long = CType(_o, String)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Produces one entry for each of the 19 backing fields, under the keys _FromDictionary reads, so
  ''' feeding the result back restores every field. Empty nullable and string fields are stored as
  ''' Nothing, not DBNull. Related objects are not included.
  ''' </summary>
  Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
    Dim dict As New Dictionary(Of String, Object)(19)             
    dict("recurinvoicedetailno") = _recurinvoicedetailno
    dict("recurinvoiceno") = _recurinvoiceno
    dict("description") = _description
    dict("discount_perc") = _discount_perc
    dict("linetotal_exc") = _linetotal_exc
    dict("linetotal_inc") = _linetotal_inc
    dict("lookupcode") = _lookupcode
    dict("note") = _note
    dict("orderer") = _orderer
    dict("quantity") = _quantity
    dict("stock_unit") = _stock_unitno
    dict("stockno") = _stockno
    dict("unitprice_exc") = _unitprice_exc
    dict("unitprice_inc") = _unitprice_inc
    dict("vatamount") = _vatamount
    dict("vattype") = _vattypeno
    dict("is_grouper") = _is_grouper
    dict("group_heading") = _group_heading
    dict("description_long") = _description_long
    Return dict
  End Function

#End Region

#Region "Sub New from SQLReader"

  ''' <summary>
  ''' Fills backing fields from the reader's current row, using colidx to map column names to
  ''' ordinals. Columns missing from colidx are skipped, so a narrow SELECT fills only what it
  ''' returns. Like _FromDictionary, this bypasses the setters and raises no change events.
  ''' </summary>
  Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
    Dim i As Integer = 0
    If colidx.TryGetValue("recurinvoicedetailno", i) Then
      ' A NULL key column stores 0, the Integer default.
      If reader.IsDBNull(i) Then
            _recurinvoicedetailno = Nothing
      Else
        _recurinvoicedetailno = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("recurinvoiceno", i) Then            
      If reader.IsDBNull(i) Then
        _recurinvoiceno = Nothing
      Else
        ' GetInt32 reads the column as an Integer, which then fills the nullable field; NULL
        ' leaves the field as Nothing.
        _recurinvoiceno = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("description", i) Then
      If reader.IsDBNull(i) Then
            _description = Nothing
      Else
        ' GetString is read without truncation, so a stored value longer than the setter's
        ' 255-character limit is kept in full.
        _description = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("discount_perc", i) Then
      If reader.IsDBNull(i) Then
            _discount_perc = Nothing
      Else
        ' Math.Min applies the same upper bound the setter uses; a value at or below that bound is
        ' stored exactly as read.
        _discount_perc = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(12, 2))
      End If
    End If
    If colidx.TryGetValue("linetotal_exc", i) Then
      If reader.IsDBNull(i) Then
            _linetotal_exc = Nothing
      Else
        _linetotal_exc = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(12, 2))
      End If
    End If
    If colidx.TryGetValue("linetotal_inc", i) Then
      If reader.IsDBNull(i) Then
            _linetotal_inc = Nothing
      Else
        _linetotal_inc = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(12, 2))
      End If
    End If
    If colidx.TryGetValue("lookupcode", i) Then
      If reader.IsDBNull(i) Then
            _lookupcode = Nothing
      Else
        _lookupcode = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("note", i) Then
      If reader.IsDBNull(i) Then
            _note = Nothing
      Else
        _note = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("orderer", i) Then
      If reader.IsDBNull(i) Then
            _orderer = Nothing
      Else
        _orderer = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("quantity", i) Then
      If reader.IsDBNull(i) Then
            _quantity = Nothing
      Else
        ' Quantity is capped at the precision 18, scale 6 bound, matching its setter.
        _quantity = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(18, 6))
      End If
    End If
    ' Reads the stock unit key from the "stock_unit" column into _stock_unitno; the cached
    ' Stock_Unit is not touched.
    If colidx.TryGetValue("stock_unit", i) Then            
      If reader.IsDBNull(i) Then
        _stock_unitno = Nothing
      Else
        _stock_unitno = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("stockno", i) Then            
      If reader.IsDBNull(i) Then
        _stockno = Nothing
      Else
        _stockno = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("unitprice_exc", i) Then
      If reader.IsDBNull(i) Then
            _unitprice_exc = Nothing
      Else
        _unitprice_exc = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(12, 2))
      End If
    End If
    If colidx.TryGetValue("unitprice_inc", i) Then
      If reader.IsDBNull(i) Then
            _unitprice_inc = Nothing
      Else
        _unitprice_inc = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(12, 2))
      End If
    End If
    If colidx.TryGetValue("vatamount", i) Then
      If reader.IsDBNull(i) Then
            _vatamount = Nothing
      Else
        ' The VAT amount uses the narrower precision 11, scale 2 bound, as its setter does.
        _vatamount = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(11, 2))
      End If
    End If
    If colidx.TryGetValue("vattype", i) Then            
      If reader.IsDBNull(i) Then
        _vattypeno = Nothing
      Else
        _vattypeno = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("is_grouper", i) Then
      If reader.IsDBNull(i) Then
            _is_grouper = Nothing
      Else
        ' GetBoolean expects a column the provider can return as a Boolean; NULL stores False.
        _is_grouper = reader.GetBoolean(i)
      End If
    End If
    If colidx.TryGetValue("group_heading", i) Then
      If reader.IsDBNull(i) Then
            _group_heading = Nothing
      Else
        _group_heading = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("description_long", i) Then
      If reader.IsDBNull(i) Then
            _description_long = Nothing
      Else
        ' description_long is read in full, consistent with its setter, which sets no length
        ' limit.
        _description_long = reader.GetString(i)
      End If
    End If
  End Sub

#End Region

End Class
End Namespace
