' Maps one row of the STOCK_GLOBAL_LEVEL table onto an object keyed by globallevelno. The row
' holds stock quantities, two dates and three optional links to other records. Rows arrive either
' from a data reader through _FromSQLReader or from a dictionary through _FromDictionary, and both
' write the private fields directly. Later edits go through the property setters, which pass the
' value through PropertyModify, keep decimals in range and raise PropertyHasChanged only when the
' stored value really differs. Each link pairs an integer key with a lazily filled object: the key
' drives everything, the loadX methods fetch the object through the _ddx context, and changing the
' key discards the cached object.
Imports melredor.DD.Stock
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

Namespace DD.Stock
''' <summary>
''' Under the data contract only the members marked DataMember are serialized, which are the scalar
''' column properties; the navigation properties and their cached objects are excluded, so they must
''' be loaded again after deserialization.
''' </summary>
<Serializable()>
<DataContract()>
Public Class Stock_Global_Level
    Inherits DDbase

    Private _globallevelno As Integer
    Private _stockno As Integer?
    ''' <summary>
    ''' Cached Stmaster for _stockno. Nothing here means either that there is no key or that the
    ''' object has not been loaded yet, which is why the Stock getter checks the key before the
    ''' cache.
    ''' </summary>
    Private _Stock As Global.melredor.Stock.Stmaster = Nothing
    ''' <summary>
    ''' The four decimal fields are kept inside the precision 14, scale 6 bounds by their setters,
    ''' and capped at the upper bound when read from a data reader.
    ''' </summary>
    Private _quantity_on_hand As Decimal
    Private _quantity_reserved As Decimal
    Private _quantity_available As Decimal
    Private _last_grvno As Integer?
    Private _Last_Grv As Global.melredor.Stock.St_Goods_Receiving = Nothing
    Private _last_wtono As Integer?
    Private _Last_Wto As Global.melredor.Stock.Stock_Wh_Transfer_Order = Nothing
    Private _purchase_order_first_eta As Date?
    Private _salesorder_shortfall_byalloc As Decimal
    Private _c_modified As Date?

    ''' <summary>
    ''' Table name the DDbase machinery uses for this row; like the other framework properties it is
    ''' left out of serialization.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "STOCK_GLOBAL_LEVEL"
        End Get
    End Property

    ''' <summary>
    ''' Generic key access for DDbase. Setting it goes through the globallevelno setter, so it runs
    ''' PropertyModify and can raise a change notification, and CType throws if the value cannot
    ''' become an Integer.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides Property __primarykey() As Object
        Get
            Return globallevelno
        End Get
        Set(ByVal value As Object)
            globallevelno = CType(value, Integer)
        End Set
    End Property

    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "globallevelno"
        End Get
    End Property

    Public ReadOnly Property globallevelno_NiceID() As String
        Get
            Return globallevelno.ToString
        End Get
    End Property

    <DataMember()>
    Public Overridable Property globallevelno() As Integer
        Get
            Return _globallevelno
        End Get
        Set(ByVal value As Integer)
            ' PropertyModify may replace the incoming value, and the comparison is made against
            ' what it returns, so a key that ends up equal to the current one raises no
            ' notification.
            Dim changed As Boolean = False
            value = CInt(PropertyModify("globallevelno", value))
            If _globallevelno <> value Then changed = True
            If changed Then
                _globallevelno = value
                PropertyHasChanged("globallevelno")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property stockno() As Integer?
        Get
            Return _stockno
        End Get
        Set(ByVal value As Integer?)
            ' A zero key is treated as no link, so 0 and Nothing both clear the reference. For
            ' example, setting 0 while the key is 5 clears it and raises a change, while setting 0
            ' when it is already empty changes nothing. A Nothing value makes the comparison
            ' Nothing, which If treats as false.
            If value = 0 Then value = Nothing
            Dim changed As Boolean = False
            value = CType(PropertyModify("stockno", value), Integer?)
            If Not value.HasValue Then
                If _stockno.HasValue Then changed = True
            ElseIf Not value.Equals(_stockno) Then
                changed = True
            End If
            If changed Then
                ' The existence check runs only for a real key, outside context loading, and when
                ' __checkForeignExists is set. It throws before any field is written, so a failed
                ' set leaves the old key and cached object in place.
                If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Stock.Stmaster)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("STMASTER #{0} Does Not Exist In Database [Stock_Global_Level]", value))
                End If
                ' Dropping the cached object before storing the new key keeps Stock from returning
                ' the record that belonged to the previous key.
                _Stock = Nothing
                _stockno = value
                PropertyHasChanged("stockno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Excluded from JSON and the data contract; only stockno travels, and the object is rebuilt
    ''' from it on demand.
    ''' </summary>
    <JsonIgnore()>
    <IgnoreDataMember()>
    <Browsable(True)>
    Public Overridable ReadOnly Property Stock() As Global.melredor.Stock.Stmaster
        Get
            ' An empty key returns Nothing without touching the context or the cache.
            If Not _stockno.HasValue Then Return Nothing
            If _Stock Is Nothing Then
                ' With __AutoLoad a load is attempted; if no context is set, loadStock returns
                ' quietly and this getter returns Nothing. Without __AutoLoad the caller must call
                ' loadStock first or this throws.
                If __AutoLoad Then
                    loadStock(False, False)
                Else
                    Throw New Exception("Attempted to access Stock before calling loadStock [STMASTER]")
                End If
            End If
            Return _Stock
        End Get
    End Property

    Public ReadOnly Property stockno_NiceID() As String
        Get
            If Not stockno.HasValue Then Return Nothing
            Return stockno.ToString
        End Get
    End Property

    ''' <summary>
    ''' Reports only whether some object is cached, not whether it matches the current key.
    ''' </summary>
    Public Function isloadedStock() As Boolean
        If _Stock Is Nothing Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Clearing the cache makes the next access or loadStock call fetch again.
    ''' </summary>
    Public Sub unloadStock()
        _Stock = Nothing
    End Sub

    ''' <summary>
    ''' Fetches the Stmaster for _stockno through the context. It fetches when nothing is cached,
    ''' when reload is True, or when the cached object's key no longer equals _stockno. cached
    ''' chooses LoadCached over Load. Without a context it returns silently under __AutoLoad and
    ''' throws otherwise.
    ''' </summary>
    Public Sub loadStock(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim dc As MelreDorContext = _ddx
        If dc Is Nothing Then
            If __AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadStock")
        End If
        ' No key clears any cached object, so the key and the object stay consistent.
        If Not _stockno.HasValue Then
            _Stock = Nothing
        ElseIf _Stock Is Nothing OrElse reload OrElse (_Stock IsNot Nothing AndAlso _Stock.__primarykey <> _stockno) Then
            If cached Then
                _Stock = dc.LoadCached(Of Global.melredor.Stock.Stmaster)(_stockno)
            Else
                _Stock = dc.Load(Of Global.melredor.Stock.Stmaster)(_stockno)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the link from an object rather than a key: the object is cached and the key is taken
    ''' from its __primarykey. Unlike the stockno setter it calls neither PropertyModify nor the
    ''' existence check. Passing Nothing clears both the object and the key.
    ''' </summary>
    Public Sub setStock(ByVal ob As Global.melredor.Stock.Stmaster)
        Dim changed As Boolean
        If isloadedStock() Then
            If Me.Stock IsNot ob Then
                changed = True
            Else
                changed = False
            End If
        Else
            changed = True
        End If
        _Stock = ob
        If ob Is Nothing Then
            _stockno = Nothing
        ElseIf _stockno.HasValue AndAlso _stockno = ob.__primarykey Then
            changed = False
        Else
            ' Convert.ToInt32 turns the Object key into the Integer the field holds; the change is
            ' then always reported.
            _stockno = Convert.ToInt32(ob.__primarykey)
            changed = True
        End If
        If changed Then PropertyHasChanged("stockno")
    End Sub

    <DataMember()>
    Public Overridable Property quantity_on_hand() As Decimal
        Get
            Return _quantity_on_hand
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            ' Out-of-range values are clamped to the precision 14, scale 6 bounds given by Main,
            ' except while the context is loading, when the value is kept as given.
            If value > Main.MaxValuePrecisionScale(14, 6) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MaxValuePrecisionScale(14, 6)
                End If
            End If
            If value < Main.MinValuePrecisionScale(14, 6) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MinValuePrecisionScale(14, 6)
                End If
            End If
            ' Clamping happens before PropertyModify, so that hook sees an in-range value, and
            ' whatever it returns is stored without being clamped again.
            value = CDec(PropertyModify("quantity_on_hand", value))
            If _quantity_on_hand <> value Then changed = True
            If changed Then
                _quantity_on_hand = value
                PropertyHasChanged("quantity_on_hand")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property quantity_reserved() As Decimal
        Get
            Return _quantity_reserved
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            ' Same clamp, PropertyModify and compare sequence as quantity_on_hand, including the
            ' exemption during loading.
            If value > Main.MaxValuePrecisionScale(14, 6) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MaxValuePrecisionScale(14, 6)
                End If
            End If
            If value < Main.MinValuePrecisionScale(14, 6) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MinValuePrecisionScale(14, 6)
                End If
            End If
            value = CDec(PropertyModify("quantity_reserved", value))
            If _quantity_reserved <> value Then changed = True
            If changed Then
                _quantity_reserved = value
                PropertyHasChanged("quantity_reserved")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property quantity_available() As Decimal
        Get
            Return _quantity_available
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            ' Same clamp, PropertyModify and compare sequence as quantity_on_hand, including the
            ' exemption during loading.
            If value > Main.MaxValuePrecisionScale(14, 6) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MaxValuePrecisionScale(14, 6)
                End If
            End If
            If value < Main.MinValuePrecisionScale(14, 6) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MinValuePrecisionScale(14, 6)
                End If
            End If
            value = CDec(PropertyModify("quantity_available", value))
            If _quantity_available <> value Then changed = True
            If changed Then
                _quantity_available = value
                PropertyHasChanged("quantity_available")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property last_grvno() As Integer?
        Get
            Return _last_grvno
        End Get
        Set(ByVal value As Integer?)
            ' Same zero-as-empty rule, existence check against ST_GOODS_RECEIVING and cache
            ' dropping as the stockno setter.
            If value = 0 Then value = Nothing
            Dim changed As Boolean = False
            value = CType(PropertyModify("last_grvno", value), Integer?)
            If Not value.HasValue Then
                If _last_grvno.HasValue Then changed = True
            ElseIf Not value.Equals(_last_grvno) Then
                changed = True
            End If
            If changed Then
                If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Stock.St_Goods_Receiving)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("ST_GOODS_RECEIVING #{0} Does Not Exist In Database [Stock_Global_Level]", value))
                End If
                _Last_Grv = Nothing
                _last_grvno = value
                PropertyHasChanged("last_grvno")
            End If
        End Set
    End Property

    <JsonIgnore()>
    <Browsable(True)>
    <IgnoreDataMember()>
    Public Overridable ReadOnly Property Last_Grv() As Global.melredor.Stock.St_Goods_Receiving
        Get
            ' Loads lazily like Stock: Nothing for no key, a load attempt under __AutoLoad,
            ' otherwise an exception until loadLast_Grv is called.
            If Not _last_grvno.HasValue Then Return Nothing
            If _Last_Grv Is Nothing Then
                If __AutoLoad Then
                    loadLast_Grv(False, False)
                Else
                    Throw New Exception("Attempted to access Last_Grv before calling loadLast_Grv [ST_GOODS_RECEIVING]")
                End If
            End If
            Return _Last_Grv
        End Get
    End Property

    Public ReadOnly Property last_grvno_NiceID() As String
        Get
            If Not last_grvno.HasValue Then Return Nothing
            Return last_grvno.ToString
        End Get
    End Property

    Public Function isloadedLast_Grv() As Boolean
        If _Last_Grv Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadLast_Grv()
        _Last_Grv = Nothing
    End Sub

    ''' <summary>
    ''' Same fetch rules as loadStock. The key comparison refetches when last_grvno has moved away
    ''' from the cached object's key.
    ''' </summary>
    Public Sub loadLast_Grv(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim dc As MelreDorContext = _ddx
        If dc Is Nothing Then
            If __AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadLast_Grv")
        End If
        If Not _last_grvno.HasValue Then
            _Last_Grv = Nothing
        ElseIf _Last_Grv Is Nothing OrElse reload OrElse (_Last_Grv IsNot Nothing AndAlso _Last_Grv.__primarykey <> _last_grvno) Then
            If cached Then
                _Last_Grv = dc.LoadCached(Of Global.melredor.Stock.St_Goods_Receiving)(_last_grvno)
            Else
                _Last_Grv = dc.Load(Of Global.melredor.Stock.St_Goods_Receiving)(_last_grvno)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors setStock: it caches the object, takes its key, skips PropertyModify and the
    ''' existence check, and raises last_grvno only when the key changes.
    ''' </summary>
    Public Sub setLast_Grv(ByVal ob As Global.melredor.Stock.St_Goods_Receiving)
        Dim changed As Boolean
        If isloadedLast_Grv() Then
            If Last_Grv IsNot ob Then
                changed = True
            Else
                changed = False
            End If
        Else
            changed = True
        End If
        _Last_Grv = ob
        If ob Is Nothing Then
            _last_grvno = Nothing
        ElseIf _last_grvno.HasValue AndAlso _last_grvno = ob.__primarykey Then
            changed = False
        Else
            _last_grvno = Convert.ToInt32(ob.__primarykey)
            changed = True
        End If
        If changed Then PropertyHasChanged("last_grvno")
    End Sub

    <DataMember()>
    Public Overridable Property last_wtono() As Integer?
        Get
            Return _last_wtono
        End Get
        Set(ByVal value As Integer?)
            ' Same zero-as-empty rule, existence check against STOCK_WH_TRANSFER_ORDER and cache
            ' dropping as the stockno setter.
            If value = 0 Then value = Nothing
            Dim changed As Boolean = False
            value = CType(PropertyModify("last_wtono", value), Integer?)
            If Not value.HasValue Then
                If _last_wtono.HasValue Then changed = True
            ElseIf Not value.Equals(_last_wtono) Then
                changed = True
            End If
            If changed Then
                If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Stock.Stock_Wh_Transfer_Order)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("STOCK_WH_TRANSFER_ORDER #{0} Does Not Exist In Database [Stock_Global_Level]", value))
                End If
                _Last_Wto = Nothing
                _last_wtono = value
                PropertyHasChanged("last_wtono")
            End If
        End Set
    End Property

    <JsonIgnore()>
    <IgnoreDataMember()>
    <Browsable(True)>
    Public Overridable ReadOnly Property Last_Wto() As Global.melredor.Stock.Stock_Wh_Transfer_Order
        Get
            ' Loads lazily like Stock: Nothing for no key, a load attempt under __AutoLoad,
            ' otherwise an exception until loadLast_Wto is called.
            If Not _last_wtono.HasValue Then Return Nothing
            If _Last_Wto Is Nothing Then
                If __AutoLoad Then
                    loadLast_Wto(False, False)
                Else
                    Throw New Exception("Attempted to access Last_Wto before calling loadLast_Wto [STOCK_WH_TRANSFER_ORDER]")
                End If
            End If
            Return _Last_Wto
        End Get
    End Property

    Public ReadOnly Property last_wtono_NiceID() As String
        Get
            If Not last_wtono.HasValue Then Return Nothing
            Return last_wtono.ToString
        End Get
    End Property

    Public Function isloadedLast_Wto() As Boolean
        If _Last_Wto Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadLast_Wto()
        _Last_Wto = Nothing
    End Sub

    ''' <summary>
    ''' Same fetch rules as loadStock, applied to _last_wtono and _Last_Wto.
    ''' </summary>
    Public Sub loadLast_Wto(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim dc As MelreDorContext = _ddx
        If dc Is Nothing Then
            If __AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadLast_Wto")
        End If
        If Not _last_wtono.HasValue Then
            _Last_Wto = Nothing
        ElseIf _Last_Wto Is Nothing OrElse reload OrElse (_Last_Wto IsNot Nothing AndAlso _Last_Wto.__primarykey <> _last_wtono) Then
            If cached Then
                _Last_Wto = dc.LoadCached(Of Global.melredor.Stock.Stock_Wh_Transfer_Order)(_last_wtono)
            Else
                _Last_Wto = dc.Load(Of Global.melredor.Stock.Stock_Wh_Transfer_Order)(_last_wtono)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors setStock for the transfer order link, raising last_wtono only when the key changes.
    ''' </summary>
    Public Sub setLast_Wto(ByVal ob As Global.melredor.Stock.Stock_Wh_Transfer_Order)
        Dim changed As Boolean
        If isloadedLast_Wto() Then
            If Last_Wto IsNot ob Then
                changed = True
            Else
                changed = False
            End If
        Else
            changed = True
        End If
        _Last_Wto = ob
        If ob Is Nothing Then
            _last_wtono = Nothing
        ElseIf _last_wtono.HasValue AndAlso _last_wtono = ob.__primarykey Then
            changed = False
        Else
            _last_wtono = Convert.ToInt32(ob.__primarykey)
            changed = True
        End If
        If changed Then PropertyHasChanged("last_wtono")
    End Sub

    <DataMember()>
    Public Overridable Property purchase_order_first_eta() As Date?
        Get
            Return _purchase_order_first_eta
        End Get
        Set(ByVal value As Date?)
            ' No range limit applies to dates. The event fires on clearing a set date and on any
            ' difference Equals detects, including a change only in the time of day.
            Dim changed As Boolean = False
            value = CType(PropertyModify("purchase_order_first_eta", value), Date?)
            If Not value.HasValue Then
                If _purchase_order_first_eta.HasValue Then changed = True
            ElseIf Not value.Equals(_purchase_order_first_eta) Then
                changed = True
            End If
            If changed Then
                _purchase_order_first_eta = value
                PropertyHasChanged("purchase_order_first_eta")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property salesorder_shortfall_byalloc() As Decimal
        Get
            Return _salesorder_shortfall_byalloc
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            ' Uses the same bounds and loading exemption as the quantity columns.
            If value > Main.MaxValuePrecisionScale(14, 6) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MaxValuePrecisionScale(14, 6)
                End If
            End If
            If value < Main.MinValuePrecisionScale(14, 6) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = Main.MinValuePrecisionScale(14, 6)
                End If
            End If
            value = CDec(PropertyModify("salesorder_shortfall_byalloc", value))
            If _salesorder_shortfall_byalloc <> value Then changed = True
            If changed Then
                _salesorder_shortfall_byalloc = value
                PropertyHasChanged("salesorder_shortfall_byalloc")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property c_modified() As Date?
        Get
            Return _c_modified
        End Get
        Set(ByVal value As Date?)
            ' Set like any other column; nothing in this class fills it automatically when other
            ' properties change.
            Dim changed As Boolean = False
            value = CType(PropertyModify("c_modified", value), Date?)
            If Not value.HasValue Then
                If _c_modified.HasValue Then changed = True
            ElseIf Not value.Equals(_c_modified) Then
                changed = True
            End If
            If changed Then
                _c_modified = value
                PropertyHasChanged("c_modified")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Name-to-type map passed to DDbase.SanitizeDictionary. Besides the ten columns it lists the
    ''' navigation names Stock, Last_Grv and Last_Wto, each typed as Integer?. A new dictionary is
    ''' built on every call.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim fields As New Dictionary(Of String, Type)(10)
        fields("globallevelno") = GetType(Integer)
        fields("stockno") = GetType(Integer?)
        fields("Stock") = GetType(Integer?)
        fields("quantity_on_hand") = GetType(Decimal)
        fields("quantity_reserved") = GetType(Decimal)
        fields("quantity_available") = GetType(Decimal)
        fields("last_grvno") = GetType(Integer?)
        fields("Last_Grv") = GetType(Integer?)
        fields("last_wtono") = GetType(Integer?)
        fields("Last_Wto") = GetType(Integer?)
        fields("purchase_order_first_eta") = GetType(Date?)
        fields("salesorder_shortfall_byalloc") = GetType(Decimal)
        fields("c_modified") = GetType(Date?)
        Return fields
    End Function

    ''' <summary>
    ''' Runs a dictionary through DDbase.SanitizeDictionary with this class's field map;
    ''' _FromDictionary uses it when sanitize is True.
    ''' </summary>
    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Writes the fields directly and bypasses the setters, so there is no PropertyModify,
    ''' clamping, existence check or change event. A key absent from dict leaves its field
    ''' unchanged. Cached linked objects are not touched; the loadX methods compare keys and refetch
    ''' on a mismatch.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim obj As Object = Nothing
        If dict.TryGetValue("globallevelno", obj) Then
            If obj Is DBNull.Value Then
                ' DBNull becomes 0 for the non-nullable key.
                _globallevelno = 0
            Else
                _globallevelno = CInt(obj)
            End If
        End If
        If dict.TryGetValue("stockno", obj) Then
            If obj Is DBNull.Value Then
                _stockno = Nothing
            Else
                _stockno = CType(obj, Integer?)
            End If
        End If
        If dict.TryGetValue("quantity_on_hand", obj) Then
            If obj Is DBNull.Value Then
                ' Nothing assigned to a Decimal stores 0, so a null quantity reads back as 0
                ' rather than as empty.
                _quantity_on_hand = Nothing
            Else
                _quantity_on_hand = CDec(obj)
            End If
        End If
        If dict.TryGetValue("quantity_reserved", obj) Then
            If obj Is DBNull.Value Then
                _quantity_reserved = Nothing
            Else
                _quantity_reserved = CDec(obj)
            End If
        End If
        If dict.TryGetValue("quantity_available", obj) Then
            If obj Is DBNull.Value Then
                _quantity_available = Nothing
            Else
                _quantity_available = CDec(obj)
            End If
        End If
        If dict.TryGetValue("last_grvno", obj) Then
            If obj Is DBNull.Value Then
                _last_grvno = Nothing
            Else
                _last_grvno = CType(obj, Integer?)
            End If
        End If
        If dict.TryGetValue("last_wtono", obj) Then
            If obj Is DBNull.Value Then
                _last_wtono = Nothing
            Else
                _last_wtono = CType(obj, Integer?)
            End If
        End If
        If dict.TryGetValue("purchase_order_first_eta", obj) Then
            If obj Is DBNull.Value Then
                _purchase_order_first_eta = Nothing
            Else
                _purchase_order_first_eta = CType(obj, Date?)
            End If
        End If
        If dict.TryGetValue("salesorder_shortfall_byalloc", obj) Then
            If obj Is DBNull.Value Then
                _salesorder_shortfall_byalloc = Nothing
            Else
                _salesorder_shortfall_byalloc = CDec(obj)
            End If
        End If
        If dict.TryGetValue("c_modified", obj) Then
            If obj Is DBNull.Value Then
                _c_modified = Nothing
            Else
                _c_modified = CType(obj, Date?)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the ten column values by name, with empty nullables as Nothing rather than DBNull
    ''' and no linked objects; _FromDictionary accepts the same keys, so the two round-trip.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(10)
        dict("globallevelno") = _globallevelno
        dict("stockno") = _stockno
        dict("quantity_on_hand") = _quantity_on_hand
        dict("quantity_reserved") = _quantity_reserved
        dict("quantity_available") = _quantity_available
        dict("last_grvno") = _last_grvno
        dict("last_wtono") = _last_wtono
        dict("purchase_order_first_eta") = _purchase_order_first_eta
        dict("salesorder_shortfall_byalloc") = _salesorder_shortfall_byalloc
        dict("c_modified") = _c_modified
        Return dict
    End Function

    ''' <summary>
    ''' Fills fields from the current reader row using colidx, a map from column name to ordinal, so
    ''' only columns present in the result are read and all others keep their values. Like
    ''' _FromDictionary it bypasses the setters and raises no events.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim idx As Integer = 0
        If colidx.TryGetValue("globallevelno", idx) Then
            If reader.IsDBNull(idx) Then
                _globallevelno = 0
            Else
                _globallevelno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("stockno", idx) Then
            If reader.IsDBNull(idx) Then
                _stockno = Nothing
            Else
                _stockno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("quantity_on_hand", idx) Then
            If reader.IsDBNull(idx) Then
                _quantity_on_hand = Nothing
            Else
                ' Math.Min caps the stored value from above. For instance, a value beyond the
                ' precision 14, scale 6 maximum is read as that maximum, while anything at or
                ' below it passes through unchanged.
                _quantity_on_hand = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(14, 6))
            End If
        End If
        If colidx.TryGetValue("quantity_reserved", idx) Then
            If reader.IsDBNull(idx) Then
                _quantity_reserved = Nothing
            Else
                ' Capped from above with Math.Min, as for quantity_on_hand.
                _quantity_reserved = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(14, 6))
            End If
        End If
        If colidx.TryGetValue("quantity_available", idx) Then
            If reader.IsDBNull(idx) Then
                _quantity_available = Nothing
            Else
                ' Capped from above with Math.Min, as for quantity_on_hand.
                _quantity_available = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(14, 6))
            End If
        End If
        If colidx.TryGetValue("last_grvno", idx) Then
            If reader.IsDBNull(idx) Then
                _last_grvno = Nothing
            Else
                _last_grvno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("last_wtono", idx) Then
            If reader.IsDBNull(idx) Then
                _last_wtono = Nothing
            Else
                _last_wtono = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("purchase_order_first_eta", idx) Then
            If reader.IsDBNull(idx) Then
                _purchase_order_first_eta = Nothing
            Else
                ' GetDateTime returns the value as the provider reports it; unlike the setter
                ' path, PropertyModify is not involved.
                _purchase_order_first_eta = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("salesorder_shortfall_byalloc", idx) Then
            If reader.IsDBNull(idx) Then
                _salesorder_shortfall_byalloc = Nothing
            Else
                ' Capped from above with Math.Min, as for the quantity columns.
                _salesorder_shortfall_byalloc = Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(14, 6))
            End If
        End If
        If colidx.TryGetValue("c_modified", idx) Then
            If reader.IsDBNull(idx) Then
                _c_modified = Nothing
            Else
                _c_modified = reader.GetDateTime(idx)
            End If
        End If
    End Sub

End Class

End Namespace
