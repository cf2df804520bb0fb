' Maps one STOCK_COMBINATION_ATTRIBUTE row to an entity that links a stock combination to a stock
' attribute and one of its values. Each of the three foreign keys is kept as a nullable id and
' also as a lazily loaded related object. Setting an id drops the cached object and can check that
' the target row exists. The load, set, unload and isloaded methods keep the object and the id in
' step. Rows come in through a data reader or a dictionary and go out through _ToDictionary, and
' both inbound routes write the fields directly rather than through the setters.
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

Namespace DD.Stock
<Serializable()> <DataContract> Public Class Stock_Combination_Attribute
  Inherits DDbase

  Public Sub New()
    MyBase.New()
  End Sub

  ''' <summary>
  ''' The table name, key accessor and key column name tell DDbase which table and column this
  ''' entity maps to; they are kept out of data-contract serialization.
  ''' </summary>
  <IgnoreDataMember()>
  Public Overrides ReadOnly Property __table as String
    Get
      Return "STOCK_COMBINATION_ATTRIBUTE"
    End Get
  End Property

  <IgnoreDataMember()>
  Public Overrides Property __primarykey As Object
    Get
      Return stcomboattribno
    End Get
    Set(value As Object)
      stcomboattribno = value
    End Set
  End Property

  <IgnoreDataMember()>
  Public Overrides ReadOnly Property __pkcolname as String
    Get
      Return "stcomboattribno"
    End Get
  End Property

  ' COLUMNS START

  Dim _stcomboattribno As Integer
  ''' <summary>
  ''' Gives the key as text, so a key of 0 becomes "0" rather than Nothing.
  ''' </summary>
  Public ReadOnly Property stcomboattribno_NiceID() As String
    Get
       Return stcomboattribno.ToString
    End Get
  End Property
  <DataMember()> _
  Public Overridable Property stcomboattribno() As Integer
    Get
      Return _stcomboattribno
    End Get
    Set(ByVal value As Integer)
      ' The value is passed through PropertyModify before it is compared, and notification fires
      ' only when the result differs from the stored key.
      Dim changed As Boolean = False
      value = PropertyModify("stcomboattribno", value)
      If _stcomboattribno <> value Then changed = True
      If changed Then
          _stcomboattribno = value
          PropertyHasChanged("stcomboattribno")
      End If

    End Set
  End Property


  Dim _stockcombinationno As Integer?
  Dim _Stockcombination As melredor.Stock.Stock_Combination = Nothing
  ''' <summary>
  ''' Returns Nothing when no combination is linked, and the decimal text of the id otherwise.
  ''' </summary>
  Public ReadOnly Property stockcombinationno_NiceID() As String
    Get
      If Not stockcombinationno.HasValue Then return Nothing
       Dim NID as Nullable(Of Integer) = stockcombinationno
       Return NID.ToString
    End Get
  End Property
  <DataMember()> _
  Public Overridable Property stockcombinationno() As Integer?
    Get
      Return _stockcombinationno
    End Get
    Set(ByVal value As Integer? )

        ' Both 0 and Nothing mean "no link", so setting 0 over a stored 5 becomes Nothing, counts
        ' as a change, skips the existence check and clears the id.
        If Not value.HasValue OrElse value = 0 Then value = Nothing

      Dim changed As Boolean = False
      value = PropertyModify("stockcombinationno", value)
      ' A null value counts as a change only if an id was stored; a non-null value is compared
      ' with Equals against the stored nullable.
      If Not value.HasValue Then
        If _stockcombinationno.HasValue Then changed = True
      ElseIf Not value.Equals(_stockcombinationno) Then
        changed = True
      End If
      If changed Then
          ' The lookup runs only when a context is attached, a value is present, the context is
          ' not loading and __checkForeignExists is on, so bulk loads skip one database query per
          ' row.
          If Not (_ddx is Nothing) AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not (_ddx.Exists(Of melredor.Stock.Stock_Combination)(value)) Then
            Throw New DatabaseNotFoundException(String.Format("STOCK_COMBINATION #{0} Does Not Exist In Database [Stock_Combination_Attribute]", value))
          End If
          ' The cached object is dropped so that the next access loads the row for the new id
          ' rather than returning the old object.
          _Stockcombination = nothing
          _stockcombinationno = value
          PropertyHasChanged("stockcombinationno")
      End If

    End Set
  End Property

  <IgnoreDataMember()> <JsonIgnore()> <System.ComponentModel.Browsable(True)> _
  public overridable ReadOnly Property Stockcombination() As melredor.Stock.Stock_Combination
    Get
      ' With no id this returns Nothing without loading anything; otherwise a missing object is
      ' auto-loaded or the call throws.
      If Not _stockcombinationno.HasValue Then Return Nothing
      If _Stockcombination is Nothing Then
        ' With __AutoLoad on but no context attached, loadStockcombination returns quietly, so
        ' this getter can still return Nothing.
        If __AutoLoad Then 
          loadStockcombination
        else
          Throw New Exception("Attempted to access Stockcombination before calling loadStockcombination [STOCK_COMBINATION]")
        End If
      End If
      Return _Stockcombination
    End Get
  End Property

  public Function isloadedStockcombination() As Boolean
    If _Stockcombination Is Nothing Then Return False
    Return True
  End Function

  Public Sub unloadStockcombination()
    _Stockcombination = Nothing
  End Sub

  ''' <summary>
  ''' reload forces a fresh fetch; cached uses the context's LoadCached route instead of Load.
  ''' </summary>
  Public Sub loadStockcombination(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = false)
    Dim ddx as MelreDorContext = _ddx
    If ddx Is Nothing Then
      ' With auto-loading enabled, a missing context is not treated as an error, so the lazy
      ' getter degrades to returning Nothing.
      If __AutoLoad Then return
      Throw New Exception("_ddx DataContext not set - loadStockcombination")
    End If

    ' With no id, any stale object is cleared, so isloadedStockcombination then reports False.
    If Not _stockcombinationno.HasValue Then
      _Stockcombination = Nothing
      return
    End If

    ' The object is also fetched again when its key no longer matches the current id, for example
    ' after the id was changed directly.
    If _Stockcombination is Nothing OrElse reload OrElse _Stockcombination.__primarykey <> _stockcombinationno Then
      If cached 		then 
        _Stockcombination = ddx.LoadCached(Of melredor.Stock.Stock_Combination)(_stockcombinationno)
      Else
        _Stockcombination = ddx.Load(Of melredor.Stock.Stock_Combination)(_stockcombinationno)
      End If
    End If

  End Sub

  ''' <summary>
  ''' Attaches an object and derives the id from its key; passing Nothing clears both the object and
  ''' the id.
  ''' </summary>
  Public Sub setStockcombination(ob As melredor.Stock.Stock_Combination)

    Dim changed As Boolean
    ' The first guess at "changed" compares references. It is then overridden below by comparing
    ' keys.
    If isloadedStockcombination() Then
      If Not Stockcombination Is ob Then
        changed = True
      Else
        changed = False
      End If
    Else
      changed = True
    End If

      _Stockcombination = ob
      If ob Is Nothing Then
        _stockcombinationno = Nothing
      Else If (_stockcombinationno.HasValue AndAlso _stockcombinationno =  ob.__primarykey) Then
        changed = false
      Else
         ' Convert.ToInt32 is used because __primarykey is typed as Object.
         _stockcombinationno = Convert.ToInt32(ob.__primarykey)
        changed = True
      End If
    ' Passing Nothing while nothing is loaded still raises a notification for stockcombinationno,
    ' even if the id was already Nothing.
    If changed Then 
      PropertyHasChanged("stockcombinationno")
    End If
  End Sub


  Dim _stock_attribute_no As Integer?
  Dim _Stock_Attribute_ As melredor.Stock.Stock_Attribute = Nothing
  Public ReadOnly Property stock_attribute_no_NiceID() As String
    Get
      If Not stock_attribute_no.HasValue then return Nothing
       Dim NID as Nullable(Of Integer) = stock_attribute_no
       Return NID.ToString
    End Get
  End Property
  <DataMember()> _
  Public Overridable Property stock_attribute_no() As Integer?
    Get
      Return _stock_attribute_no
    End Get
    Set(ByVal value As Integer? )

        ' The attribute id follows the same rule as the combination id: 0 is stored as Nothing.
        If Not value.HasValue OrElse value = 0 Then value = Nothing

      Dim changed As Boolean = False
      value = PropertyModify("stock_attribute_no", value)
      If Not value.HasValue Then
        If _stock_attribute_no.HasValue Then changed = True
      ElseIf Not value.Equals(_stock_attribute_no) Then
        changed = True
      End If
      If changed Then
          ' The existence check runs against Stock_Attribute, and a missing row throws
          ' DatabaseNotFoundException before any state changes.
          If Not (_ddx is Nothing) AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not (_ddx.Exists(Of melredor.Stock.Stock_Attribute)(value)) Then
            Throw New DatabaseNotFoundException(String.Format("STOCK_ATTRIBUTE #{0} Does Not Exist In Database [Stock_Combination_Attribute]", value))
          End If
          _Stock_Attribute_ = nothing
          _stock_attribute_no = value
          PropertyHasChanged("stock_attribute_no")
      End If

    End Set
  End Property

  <IgnoreDataMember()> <JsonIgnore()> <System.ComponentModel.Browsable(True)> _
  public overridable ReadOnly Property Stock_Attribute_() As melredor.Stock.Stock_Attribute
    Get
      ' The getter returns Nothing without an id, or loads or throws when the object is missing,
      ' depending on __AutoLoad.
      If Not _stock_attribute_no.HasValue Then Return Nothing
      If _Stock_Attribute_ is Nothing Then
        If __AutoLoad Then 
          loadStock_Attribute_
        else
          Throw New Exception("Attempted to access Stock_Attribute_ before calling loadStock_Attribute_ [STOCK_ATTRIBUTE]")
        End If
      End If
      Return _Stock_Attribute_
    End Get
  End Property

  public Function isloadedStock_Attribute_() As Boolean
    If _Stock_Attribute_ Is Nothing Then Return False
    Return True
  End Function

  Public Sub unloadStock_Attribute_()
    _Stock_Attribute_ = Nothing
  End Sub

  Public Sub loadStock_Attribute_(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = false)
    Dim ddx as MelreDorContext = _ddx
    If ddx Is Nothing Then
      If __AutoLoad Then return
      Throw New Exception("_ddx DataContext not set - loadStock_Attribute_")
    End If

    If Not _stock_attribute_no.HasValue Then
      _Stock_Attribute_ = Nothing
      return
    End If

    ' The attribute is fetched again when it is missing, when a reload is forced, or when its key
    ' differs from the stored id.
    If _Stock_Attribute_ is Nothing OrElse reload OrElse _Stock_Attribute_.__primarykey <> _stock_attribute_no Then
      If cached 		then 
        _Stock_Attribute_ = ddx.LoadCached(Of melredor.Stock.Stock_Attribute)(_stock_attribute_no)
      Else
        _Stock_Attribute_ = ddx.Load(Of melredor.Stock.Stock_Attribute)(_stock_attribute_no)
      End If
    End If

  End Sub

  Public Sub setStock_Attribute_(ob As melredor.Stock.Stock_Attribute)

    Dim changed As Boolean
    If isloadedStock_Attribute_() Then
      If Not Stock_Attribute_ Is ob Then
        changed = True
      Else
        changed = False
      End If
    Else
      changed = True
    End If

      _Stock_Attribute_ = ob
      If ob Is Nothing Then
        _stock_attribute_no = Nothing
      Else If (_stock_attribute_no.HasValue AndAlso _stock_attribute_no =  ob.__primarykey) Then
        changed = false
      Else
         _stock_attribute_no = Convert.ToInt32(ob.__primarykey)
        changed = True
      End If
    If changed Then 
      PropertyHasChanged("stock_attribute_no")
    End If
  End Sub


  Dim _stock_attribute_value_no As Integer?
  Dim _Stock_Attribute_Value_ As melredor.Stock.Stock_Attribute_Value = Nothing
  Public ReadOnly Property stock_attribute_value_no_NiceID() As String
    Get
      If Not stock_attribute_value_no.HasValue then return Nothing
       Dim NID as Nullable(Of Integer) = stock_attribute_value_no
       Return NID.ToString
    End Get
  End Property
  <DataMember()> _
  Public Overridable Property stock_attribute_value_no() As Integer?
    Get
      Return _stock_attribute_value_no
    End Get
    Set(ByVal value As Integer? )

        ' The value id also treats 0 as no link before PropertyModify runs.
        If Not value.HasValue OrElse value = 0 Then value = Nothing

      Dim changed As Boolean = False
      value = PropertyModify("stock_attribute_value_no", value)
      If Not value.HasValue Then
        If _stock_attribute_value_no.HasValue Then changed = True
      ElseIf Not value.Equals(_stock_attribute_value_no) Then
        changed = True
      End If
      If changed Then
          ' Failing this check leaves the stored id, the cached object and the notification state
          ' unchanged.
          If Not (_ddx is Nothing) AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not (_ddx.Exists(Of melredor.Stock.Stock_Attribute_Value)(value)) Then
            Throw New DatabaseNotFoundException(String.Format("STOCK_ATTRIBUTE_VALUE #{0} Does Not Exist In Database [Stock_Combination_Attribute]", value))
          End If
          _Stock_Attribute_Value_ = nothing
          _stock_attribute_value_no = value
          PropertyHasChanged("stock_attribute_value_no")
      End If

    End Set
  End Property

  <IgnoreDataMember()> <JsonIgnore()> <System.ComponentModel.Browsable(True)> _
  public overridable ReadOnly Property Stock_Attribute_Value_() As melredor.Stock.Stock_Attribute_Value
    Get
      ' The access rules for the value object are the same as for the other two links.
      If Not _stock_attribute_value_no.HasValue Then Return Nothing
      If _Stock_Attribute_Value_ is Nothing Then
        If __AutoLoad Then 
          loadStock_Attribute_Value_
        else
          Throw New Exception("Attempted to access Stock_Attribute_Value_ before calling loadStock_Attribute_Value_ [STOCK_ATTRIBUTE_VALUE]")
        End If
      End If
      Return _Stock_Attribute_Value_
    End Get
  End Property

  public Function isloadedStock_Attribute_Value_() As Boolean
    If _Stock_Attribute_Value_ Is Nothing Then Return False
    Return True
  End Function

  Public Sub unloadStock_Attribute_Value_()
    _Stock_Attribute_Value_ = Nothing
  End Sub

  Public Sub loadStock_Attribute_Value_(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = false)
    Dim ddx as MelreDorContext = _ddx
    If ddx Is Nothing Then
      If __AutoLoad Then return
      Throw New Exception("_ddx DataContext not set - loadStock_Attribute_Value_")
    End If

    If Not _stock_attribute_value_no.HasValue Then
      _Stock_Attribute_Value_ = Nothing
      return
    End If

    ' LoadCached and Load both receive the nullable id, which is known to have a value at this
    ' point.
    If _Stock_Attribute_Value_ is Nothing OrElse reload OrElse _Stock_Attribute_Value_.__primarykey <> _stock_attribute_value_no Then
      If cached 		then 
        _Stock_Attribute_Value_ = ddx.LoadCached(Of melredor.Stock.Stock_Attribute_Value)(_stock_attribute_value_no)
      Else
        _Stock_Attribute_Value_ = ddx.Load(Of melredor.Stock.Stock_Attribute_Value)(_stock_attribute_value_no)
      End If
    End If

  End Sub

  Public Sub setStock_Attribute_Value_(ob As melredor.Stock.Stock_Attribute_Value)

    Dim changed As Boolean
    If isloadedStock_Attribute_Value_() Then
      If Not Stock_Attribute_Value_ Is ob Then
        changed = True
      Else
        changed = False
      End If
    Else
      changed = True
    End If

      _Stock_Attribute_Value_ = ob
      If ob Is Nothing Then
        _stock_attribute_value_no = Nothing
      Else If (_stock_attribute_value_no.HasValue AndAlso _stock_attribute_value_no =  ob.__primarykey) Then
        changed = false
      Else
         _stock_attribute_value_no = Convert.ToInt32(ob.__primarykey)
        changed = True
      End If
    If changed Then 
      PropertyHasChanged("stock_attribute_value_no")
    End If
  End Sub


  ''' <summary>
  ''' Maps accepted dictionary keys to types. The navigation property names are listed alongside the
  ''' id columns, each typed as Integer?, so both spellings are known to SanitizeDictionary.
  ''' </summary>
  Private Shared Function _Fields() As Dictionary(Of String, Type)
    Dim dic As New Dictionary(Of String, Type)(4)
    dic("stcomboattribno") = GetType(Integer)
    dic("stockcombinationno") = GetType(Integer?)
    dic("Stockcombination") = GetType(Integer?)
    dic("stock_attribute_no") = GetType(Integer?)
    dic("Stock_Attribute_") = GetType(Integer?)
    dic("stock_attribute_value_no") = GetType(Integer?)
    dic("Stock_Attribute_Value_") = GetType(Integer?)
    Return dic
  End Function

  ''' <summary>
  ''' Passes the incoming dictionary to DDbase.SanitizeDictionary together with this entity's field
  ''' map.
  ''' </summary>
  Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
    Return DDbase.SanitizeDictionary(_Fields, dict)
  End Function

  ''' <summary>
  ''' Writes the backing fields directly, so no PropertyModify, existence check, notification or
  ''' cache reset happens. Keys that are absent leave their fields unchanged.
  ''' </summary>
  Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String,Object), Optional sanitize As Boolean = False)
    If sanitize Then dict = _SanitizeDictionary(dict)
    Dim x  As Object = Nothing
    If dict.TryGetValue("stcomboattribno", x) then
      ' A DBNull key becomes 0, while DBNull foreign keys below become Nothing.
      If x Is DBNull.Value Then
       _stcomboattribno = 0     
      Else
       ' The Object value is assigned through Visual Basic's implicit conversion to Integer.
       _stcomboattribno = x
      End If

    End If
    If dict.TryGetValue("stockcombinationno", x) then
      If x Is DBNull.Value Then
       _stockcombinationno = Nothing
      Else
       _stockcombinationno = x
      End If

    End If
    If dict.TryGetValue("stock_attribute_no", x) then
      If x Is DBNull.Value Then
       _stock_attribute_no = Nothing
      Else
       _stock_attribute_no = x
      End If

    End If
    If dict.TryGetValue("stock_attribute_value_no", x) then
      If x Is DBNull.Value Then
       _stock_attribute_value_no = Nothing
      Else
       _stock_attribute_value_no = x
      End If

    End If

  End Sub

  ''' <summary>
  ''' Exports only the four column values. A foreign key with no value is boxed as Nothing, so the
  ''' loaded related objects are never included.
  ''' </summary>
  Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
    Dim dims = new Dictionary (Of String,Object) (4) From {
      {"stcomboattribno",_stcomboattribno},
      {"stockcombinationno",_stockcombinationno},
      {"stock_attribute_no",_stock_attribute_no},
      {"stock_attribute_value_no",_stock_attribute_value_no}
  }
    Return dims
  End Function

  ''' <summary>
  ''' colidx maps column names to reader ordinals, and any column not in it is skipped, so partial
  ''' selects leave the other fields as they were.
  ''' </summary>
  Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
    Dim o As Integer = 0
    If colidx.TryGetValue("stcomboattribno", o) then
      If reader.IsDBNull(o) then
        _stcomboattribno = 0
     Else
      ' GetInt32 expects the column to hold a 32-bit integer; NULL is checked first through
      ' IsDBNull.
      _stcomboattribno = reader.GetInt32(o)
     End If
    End If
    If colidx.TryGetValue("stockcombinationno", o) then
      If reader.IsDBNull(o) then
        _stockcombinationno = Nothing
     Else
      ' As with the dictionary path, reading the reader sets only the id, so a previously loaded
      ' Stockcombination object is kept. It is fetched again on the next load call if the keys
      ' differ.
      _stockcombinationno = reader.GetInt32(o)
     End If
    End If
    If colidx.TryGetValue("stock_attribute_no", o) then
      If reader.IsDBNull(o) then
        _stock_attribute_no = Nothing
     Else
      _stock_attribute_no = reader.GetInt32(o)
     End If
    End If
    If colidx.TryGetValue("stock_attribute_value_no", o) then
      If reader.IsDBNull(o) then
        _stock_attribute_value_no = Nothing
     Else
      _stock_attribute_value_no = reader.GetInt32(o)
     End If
    End If

    End Sub


End Class
End Namespace
