' Holds one ST_ADJUSTMENT_DETAIL row, keyed by stadjdetailno, as a change-tracked DDbase object.
' Each public setter normalizes its input (zero foreign keys become empty, text is cut to column
' length, decimals are held within precision limits), passes it through PropertyModify and calls
' PropertyHasChanged only on a real change. Each of the four nullable foreign keys is paired with
' a cached related record. That record is filled through the _ddx context, either on demand under
' __AutoLoad or by calling the load method first. _FromSQLReader and _FromDictionary fill the
' private fields directly, and _ToDictionary exports them, skipping setter checks and
' notifications.
Imports System.Runtime.Serialization
Imports System.ComponentModel
Imports Newtonsoft.Json

Namespace DD.Stock
''' <summary>
''' Only members marked DataMember take part in data-contract serialization. The related-record
''' properties are kept out with IgnoreDataMember and, for JSON, with JsonIgnore, so a serialized
''' detail carries key numbers but never the loaded related records.
''' </summary>
<Serializable()> <DataContract()>
Public Class St_Adjustment_Detail
    Inherits DDbase
    '#Start Property Definition
    <IgnoreDataMember()> Public Overrides ReadOnly Property __table As String
        Get
            ' Table name the DDbase persistence code uses to address this entity's rows.
            Return "ST_ADJUSTMENT_DETAIL"
        End Get
    End Property
    ''' <summary>
    ''' Gives base-class code generic access to the key. Both directions route through
    ''' stadjdetailno, so assigning here runs that property's setter, including PropertyModify and
    ''' change notification.
    ''' </summary>
    <IgnoreDataMember()> Public Overrides Property __primarykey As Object
        Set(value As Object)
            stadjdetailno = value
        End Set
        Get
            Return stadjdetailno
        End Get
    End Property
    <IgnoreDataMember()> Public Overrides ReadOnly Property __pkcolname As String
        Get
            ' Column name of the key; it matches the name used for the key in _FromSQLReader,
            ' _FromDictionary and _ToDictionary, so lookups by column agree.
            Return "stadjdetailno"
        End Get
    End Property
    Public ReadOnly Property stadjdetailno_NiceID As String
        Get
            ' The key is a plain Integer, so a row whose key was never set gives "0" here rather
            ' than Nothing.
            Return stadjdetailno.ToString
        End Get
    End Property
    <DataMember()> Public Overridable Property stadjdetailno As Integer
        Get
            Return _stadjdetailno
        End Get
        Set(value As Integer)
            Dim hasChanged As Boolean = False
            ' PropertyModify runs before the comparison, so whatever it returns is what gets
            ' compared and stored.
            value = PropertyModify("stadjdetailno", value)
            ' Notification fires only on a real difference; assigning the current key again does
            ' nothing.
            If _stadjdetailno <> value Then hasChanged = True
            If hasChanged Then
                _stadjdetailno = value
                PropertyHasChanged("stadjdetailno")
            End If
        End Set
    End Property
    Private _stadjdetailno As Integer
    ''' <summary>
    ''' Key of the parent ST_ADJUSTMENT record. Empty means no parent, and zero is treated as empty,
    ''' so setting 0 when the key is 12 stores Nothing and raises stadjno.
    ''' </summary>
    <DataMember()> Public Overridable Property stadjno As Nullable(Of Integer)
        Get
            Return _stadjno
        End Get
        Set(value As Nullable(Of Integer))
            'Set to default if 0
            If value Is Nothing OrElse value = 0 Then value = Nothing

            Dim hasChanged As Boolean = False
            ' The zero-to-Nothing step runs first, so PropertyModify sees Nothing rather than 0.
            value = PropertyModify("stadjno", value)
            ' Empty to empty counts as no change. Otherwise Equals compares the new number with
            ' the stored nullable, so 7 against 7 is no change, while 7 against empty or against 8
            ' is a change.
            If value Is Nothing Then
                If _stadjno IsNot Nothing Then hasChanged = True
            Else
                If Not value.Equals(_stadjno) Then hasChanged = True
            End If
            If hasChanged Then
                ' The existence lookup runs only when a data context is attached, the key is
                ' non-empty, the context is not loading and __checkForeignExists is set. Rows
                ' arriving during a load therefore never trigger it, and clearing the key never
                ' does either.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    ' A missing parent throws before any field is written, so the old key and the
                    ' cached object stay as they were.
                    If Not _ddx.Exists(Of Global.melredor.Stock.St_Adjustment)(value) Then Throw New DatabaseNotFoundException(String.Format("ST_ADJUSTMENT #{0} Does Not Exist In Database [St_Adjustment_Detail]", value))
                End If
                ' Dropping the cached parent makes the next Stadj access or loadStadj call fetch
                ' the record for the new key instead of returning the old one.
                _Stadj = Nothing
                _stadjno = value
                PropertyHasChanged("stadjno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Backing key; _FromDictionary and _FromSQLReader write it directly, bypassing the zero rule
    ''' and existence check of the setter.
    ''' </summary>
    Private _stadjno As Nullable(Of Integer)
    ''' <summary>
    ''' Cache of the parent record for _stadjno; Nothing here means not loaded, not necessarily that
    ''' no parent exists.
    ''' </summary>
    Private _Stadj As Global.melredor.Stock.St_Adjustment = Nothing
    ''' <summary>
    ''' Lazy accessor. With no key it returns Nothing. With a key and an empty cache it either calls
    ''' loadStadj with default arguments (a direct Load, not LoadCached) when __AutoLoad is on, or
    ''' throws, so callers without auto-load must call loadStadj first.
    ''' </summary>
    <JsonIgnore()> <IgnoreDataMember()> <Browsable(True)> Public Overridable ReadOnly Property Stadj() As Global.melredor.Stock.St_Adjustment
        Get
            'Return no object if no key set
            If Not _stadjno.HasValue Then Return Nothing

            If _Stadj Is Nothing Then
                'Attempt load from database
                If __AutoLoad Then
                    ' Under __AutoLoad, loadStadj returns silently when no data context is
                    ' attached, and this property then yields Nothing even though a key is set.
                    loadStadj()
                Else
                    Throw New Exception("Attempted to access Stadj before calling loadStadj [ST_ADJUSTMENT]")
                End If
            End If

            Return _Stadj
        End Get
    End Property
    Public ReadOnly Property stadjno_NiceID As String
        Get
            ' Gives Nothing rather than an empty string when no parent key is set, otherwise the
            ' key as text, e.g. 42 gives "42".
            If Not stadjno.HasValue Then Return Nothing
            Return stadjno.ToString
        End Get
    End Property
    ''' <summary>
    ''' Reports only whether the cache is filled. Unlike Stadj it never triggers a load, so it works
    ''' without a data context and without __AutoLoad.
    ''' </summary>
    Public Function isloadedStadj() As Boolean
        If _Stadj Is Nothing Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Clears the cache but keeps the key, so the next Stadj access reloads under __AutoLoad or
    ''' throws without it.
    ''' </summary>
    Public Sub unloadStadj()
        _Stadj = Nothing
    End Sub
    ''' <summary>
    ''' Fills the parent cache through the data context; reload forces a fresh fetch and cached
    ''' chooses LoadCached over Load.
    ''' </summary>
    Public Sub loadStadj(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx = _ddx
        ' Without a data context, auto-load mode makes this a silent no-op, while explicit use
        ' raises an error.
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadStadj")
            End If
        End If

        ' An empty key always leaves the cache empty, even when reload is requested.
        If Not _stadjno.HasValue Then
            _Stadj = Nothing
            Exit Sub
        End If

        ' Fetches when nothing is cached, when reload is asked for, or when the cached record's
        ' key differs from _stadjno, e.g. after _FromDictionary changed the key without touching
        ' the cache. Otherwise the existing object is kept.
        If _Stadj Is Nothing OrElse reload OrElse (_Stadj IsNot Nothing AndAlso _Stadj.__primarykey <> _stadjno) Then
            'If cached set, attempt to load from cache first
            If cached Then
                ' Load and LoadCached both receive the nullable key, which is known to have a
                ' value at this point.
                _Stadj = ddx.LoadCached(Of Global.melredor.Stock.St_Adjustment)(_stadjno)
            Else
                _Stadj = ddx.Load(Of Global.melredor.Stock.St_Adjustment)(_stadjno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Links a parent object directly. The cache and key are written without the stadjno setter, so
    ''' no PropertyModify, zero rule or existence check applies, and notification is raised under
    ''' the stadjno name.
    ''' </summary>
    Public Sub setStadj(ByVal ob As Global.melredor.Stock.St_Adjustment)
        Dim hasChanged As Boolean
        'Check if we're clearing the property
        If isloadedStadj() Then
            ' When a parent is loaded, the first value of hasChanged comes from reference
            ' identity; the Stadj getter here just returns the filled cache.
            If Not Stadj Is ob Then hasChanged = True Else hasChanged = False
        Else
            'wasn't loaded, so just setting a blank object, lets do it by ID instead
            hasChanged = True
        End If
        ' The object is cached before the key is adjusted.
        _Stadj = ob
        ' Passing Nothing always ends with hasChanged True, since a loaded cache cannot be the
        ' same reference as Nothing, so stadjno is raised even when the key was already empty.
        If ob Is Nothing Then
            _stadjno = Nothing
        Else
            'If id is the same, don't set it again
            If _stadjno IsNot Nothing AndAlso _stadjno = ob.__primarykey Then
                ' For a non-empty object the key comparison replaces the identity result: a
                ' different instance with the same key, e.g. a reloaded copy of record 5, counts
                ' as no change.
                hasChanged = False
            Else
                ' The new key is taken from the object's __primarykey.
                _stadjno = ob.__primarykey
                hasChanged = True
            End If
        End If
        If hasChanged Then
            PropertyHasChanged("stadjno")
        End If
    End Sub
    ''' <summary>
    ''' Free-text column limited to 150 characters.
    ''' </summary>
    <DataMember()> Public Overridable Property description As String
        Get
            Return _description
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If Not value Is Nothing Then
                ' Over-long input is cut to its first 150 characters and marked changed up front,
                ' so a 200-character value notifies even when those 150 characters equal the
                ' stored text.
                If value.Length > 150 Then value = value.Substring(0, 150) : hasChanged = True
            End If
            ' PropertyModify sees the already truncated text, and its result is stored as
            ' returned.
            value = PropertyModify("description", value)
            ' The comparisons below can only set hasChanged, never clear it, so the flag forced by
            ' truncation survives.
            If value Is Nothing Then
                If _description IsNot Nothing Then hasChanged = True
            Else
                If Not value.Equals(_description) Then hasChanged = True
            End If
            If hasChanged Then
                _description = value
                PropertyHasChanged("description")
            End If
        End Set
    End Property
    Private _description As String
    ''' <summary>
    ''' Key of the STMASTER record this line adjusts; it follows the same zero-to-empty,
    ''' existence-check and cache-clearing steps as stadjno, checked against Stmaster.
    ''' </summary>
    <DataMember()> Public Overridable Property stockno As Nullable(Of Integer)
        Get
            Return _stockno
        End Get
        Set(value As Nullable(Of Integer))
            'Set to default if 0
            If value Is Nothing OrElse value = 0 Then value = Nothing

            Dim hasChanged As Boolean = False
            value = PropertyModify("stockno", value)
            If value Is Nothing Then
                If _stockno IsNot Nothing Then hasChanged = True
            Else
                If Not value.Equals(_stockno) Then hasChanged = True
            End If
            If hasChanged Then
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of Global.melredor.Stock.Stmaster)(value) Then Throw New DatabaseNotFoundException(String.Format("STMASTER #{0} Does Not Exist In Database [St_Adjustment_Detail]", value))
                End If
                ' Clearing _Stock here is what keeps Stock from returning the record for the
                ' previous key.
                _Stock = Nothing
                _stockno = value
                PropertyHasChanged("stockno")
            End If
        End Set
    End Property
    Private _stockno As Nullable(Of Integer)
    Private _Stock As Global.melredor.Stock.Stmaster = Nothing
    ''' <summary>
    ''' Behaves like Stadj for the Stmaster record: Nothing without a key, and auto-load or an
    ''' exception when the cache is empty.
    ''' </summary>
    <JsonIgnore()> <IgnoreDataMember()> <Browsable(True)> Public Overridable ReadOnly Property Stock() As Global.melredor.Stock.Stmaster
        Get
            'Return no object if no key set
            If Not _stockno.HasValue Then Return Nothing

            If _Stock Is Nothing Then
                'Attempt load from database
                If __AutoLoad Then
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
    ''' Same flow as loadStadj, fetching Stmaster by _stockno.
    ''' </summary>
    Public Sub loadStock(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadStock")
            End If
        End If

        If Not _stockno.HasValue Then
            _Stock = Nothing
            Exit Sub
        End If

        If _Stock Is Nothing OrElse reload OrElse (_Stock IsNot Nothing AndAlso _Stock.__primarykey <> _stockno) Then
            'If cached set, attempt to load from cache first
            If cached Then
                _Stock = ddx.LoadCached(Of Global.melredor.Stock.Stmaster)(_stockno)
            Else
                _Stock = ddx.Load(Of Global.melredor.Stock.Stmaster)(_stockno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Counterpart of setStadj for the stock record, raising stockno on change.
    ''' </summary>
    Public Sub setStock(ByVal ob As Global.melredor.Stock.Stmaster)
        Dim hasChanged As Boolean
        'Check if we're clearing the property
        If isloadedStock() Then
            If Not Stock Is ob Then hasChanged = True Else hasChanged = False
        Else
            'wasn't loaded, so just setting a blank object, lets do it by ID instead
            hasChanged = True
        End If
        _Stock = ob
        If ob Is Nothing Then
            _stockno = Nothing
        Else
            'If id is the same, don't set it again
            If _stockno IsNot Nothing AndAlso _stockno = ob.__primarykey Then
                hasChanged = False
            Else
                _stockno = ob.__primarykey
                hasChanged = True
            End If
        End If
        If hasChanged Then
            PropertyHasChanged("stockno")
        End If
    End Sub
    ''' <summary>
    ''' Quantity difference held to precision 12, scale 2.
    ''' </summary>
    <DataMember()> Public Overridable Property quantitydiff As Decimal
        Get
            Return _quantitydiff
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            'Check max value based on the precision scale in the datastructure
            If value > MaxValuePrecisionScale(12, 2) Then
                ' A value above the limit is pulled down to it, except while the data context is
                ' loading, when it is stored as given. E.g. an oversized figure set with no
                ' context becomes the limit, while the same figure arriving during a load stays as
                ' is.
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(12, 2)
            End If
            'Check min value
            If value < MinValuePrecisionScale(12, 2) Then
                ' The lower limit applies with the same loading exception.
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(12, 2)
            End If
            ' PropertyModify runs after clamping, and its result is stored without being clamped
            ' again.
            value = PropertyModify("quantitydiff", value)
            ' Decimal equality is by value, so 1.5 and 1.50 count as equal and raise no
            ' notification.
            If _quantitydiff <> value Then hasChanged = True
            If hasChanged Then
                _quantitydiff = value
                PropertyHasChanged("quantitydiff")
            End If
        End Set
    End Property
    Private _quantitydiff As Decimal
    ''' <summary>
    ''' Adjustment value, clamped like quantitydiff to precision 12, scale 2.
    ''' </summary>
    <DataMember()> Public Overridable Property adjustmentcost As Decimal
        Get
            Return _adjustmentcost
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            'Check max value based on the precision scale in the datastructure
            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(12, 2)
            End If
            'Check min value
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(12, 2)
            End If
            value = PropertyModify("adjustmentcost", value)
            If _adjustmentcost <> value Then hasChanged = True
            If hasChanged Then
                _adjustmentcost = value
                PropertyHasChanged("adjustmentcost")
            End If
        End Set
    End Property
    Private _adjustmentcost As Decimal
    ''' <summary>
    ''' Text code limited to 255 characters; truncation and change rules match description.
    ''' </summary>
    <DataMember()> Public Overridable Property stcode As String
        Get
            Return _stcode
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If Not value Is Nothing Then
                If value.Length > 255 Then value = value.Substring(0, 255) : hasChanged = True
            End If
            value = PropertyModify("stcode", value)
            If value Is Nothing Then
                If _stcode IsNot Nothing Then hasChanged = True
            Else
                If Not value.Equals(_stcode) Then hasChanged = True
            End If
            If hasChanged Then
                _stcode = value
                PropertyHasChanged("stcode")
            End If
        End Set
    End Property
    Private _stcode As String
    ''' <summary>
    ''' Reference text, with the same 255-character handling as stcode.
    ''' </summary>
    <DataMember()> Public Overridable Property reference As String
        Get
            Return _reference
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If Not value Is Nothing Then
                If value.Length > 255 Then value = value.Substring(0, 255) : hasChanged = True
            End If
            value = PropertyModify("reference", value)
            If value Is Nothing Then
                If _reference IsNot Nothing Then hasChanged = True
            Else
                If Not value.Equals(_reference) Then hasChanged = True
            End If
            If hasChanged Then
                _reference = value
                PropertyHasChanged("reference")
            End If
        End Set
    End Property
    Private _reference As String
    ''' <summary>
    ''' Uses the wider precision 18, scale 6 range, unlike the 12, 2 monetary fields.
    ''' </summary>
    <DataMember()> Public Overridable Property quantity As Decimal
        Get
            Return _quantity
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            'Check max value based on the precision scale in the datastructure
            If value > MaxValuePrecisionScale(18, 6) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(18, 6)
            End If
            'Check min value
            If value < MinValuePrecisionScale(18, 6) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(18, 6)
            End If
            value = PropertyModify("quantity", value)
            If _quantity <> value Then hasChanged = True
            If hasChanged Then
                _quantity = value
                PropertyHasChanged("quantity")
            End If
        End Set
    End Property
    Private _quantity As Decimal
    ''' <summary>
    ''' Cost price under the 12, 2 limits.
    ''' </summary>
    <DataMember()> Public Overridable Property costprice As Decimal
        Get
            Return _costprice
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            'Check max value based on the precision scale in the datastructure
            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(12, 2)
            End If
            'Check min value
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(12, 2)
            End If
            value = PropertyModify("costprice", value)
            If _costprice <> value Then hasChanged = True
            If hasChanged Then
                _costprice = value
                PropertyHasChanged("costprice")
            End If
        End Set
    End Property
    Private _costprice As Decimal
    ''' <summary>
    ''' Second cost figure, also 12, 2, stored independently of costprice; nothing here keeps the
    ''' two in step.
    ''' </summary>
    <DataMember()> Public Overridable Property current_costprice As Decimal
        Get
            Return _current_costprice
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            'Check max value based on the precision scale in the datastructure
            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(12, 2)
            End If
            'Check min value
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(12, 2)
            End If
            value = PropertyModify("current_costprice", value)
            If _current_costprice <> value Then hasChanged = True
            If hasChanged Then
                _current_costprice = value
                PropertyHasChanged("current_costprice")
            End If
        End Set
    End Property
    Private _current_costprice As Decimal
    ''' <summary>
    ''' On-hand quantity with 18, 6 limits.
    ''' </summary>
    <DataMember()> Public Overridable Property onhand As Decimal
        Get
            Return _onhand
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            'Check max value based on the precision scale in the datastructure
            If value > MaxValuePrecisionScale(18, 6) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(18, 6)
            End If
            'Check min value
            If value < MinValuePrecisionScale(18, 6) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(18, 6)
            End If
            value = PropertyModify("onhand", value)
            If _onhand <> value Then hasChanged = True
            If hasChanged Then
                _onhand = value
                PropertyHasChanged("onhand")
            End If
        End Set
    End Property
    Private _onhand As Decimal
    ''' <summary>
    ''' Another on-hand figure with the same 18, 6 limits; the setter does not relate it to onhand.
    ''' </summary>
    <DataMember()> Public Overridable Property onhand_global As Decimal
        Get
            Return _onhand_global
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            'Check max value based on the precision scale in the datastructure
            If value > MaxValuePrecisionScale(18, 6) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(18, 6)
            End If
            'Check min value
            If value < MinValuePrecisionScale(18, 6) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(18, 6)
            End If
            value = PropertyModify("onhand_global", value)
            If _onhand_global <> value Then hasChanged = True
            If hasChanged Then
                _onhand_global = value
                PropertyHasChanged("onhand_global")
            End If
        End Set
    End Property
    Private _onhand_global As Decimal
    ''' <summary>
    ''' Key of a STOCK_UNIT_PRICE record, handled like stadjno but checked against Stock_Unit_Price.
    ''' </summary>
    <DataMember()> Public Overridable Property unitno As Nullable(Of Integer)
        Get
            Return _unitno
        End Get
        Set(value As Nullable(Of Integer))
            'Set to default if 0
            If value Is Nothing OrElse value = 0 Then value = Nothing

            Dim hasChanged As Boolean = False
            value = PropertyModify("unitno", value)
            If value Is Nothing Then
                If _unitno IsNot Nothing Then hasChanged = True
            Else
                If Not value.Equals(_unitno) Then hasChanged = True
            End If
            If hasChanged Then
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of Global.melredor.Stock.Stock_Unit_Price)(value) Then Throw New DatabaseNotFoundException(String.Format("STOCK_UNIT_PRICE #{0} Does Not Exist In Database [St_Adjustment_Detail]", value))
                End If
                ' Drops the cached unit so Unit reflects the new key.
                _Unit = Nothing
                _unitno = value
                PropertyHasChanged("unitno")
            End If
        End Set
    End Property
    Private _unitno As Nullable(Of Integer)
    Private _Unit As Global.melredor.Stock.Stock_Unit_Price = Nothing
    ''' <summary>
    ''' Lazy accessor for the unit record, with the same rules as Stadj.
    ''' </summary>
    <JsonIgnore()> <IgnoreDataMember()> <Browsable(True)> Public Overridable ReadOnly Property Unit() As Global.melredor.Stock.Stock_Unit_Price
        Get
            'Return no object if no key set
            If Not _unitno.HasValue Then Return Nothing

            If _Unit Is Nothing Then
                'Attempt load from database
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
    ''' Loads Stock_Unit_Price by _unitno, following the loadStadj steps.
    ''' </summary>
    Public Sub loadUnit(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadUnit")
            End If
        End If

        If Not _unitno.HasValue Then
            _Unit = Nothing
            Exit Sub
        End If

        If _Unit Is Nothing OrElse reload OrElse (_Unit IsNot Nothing AndAlso _Unit.__primarykey <> _unitno) Then
            'If cached set, attempt to load from cache first
            If cached Then
                _Unit = ddx.LoadCached(Of Global.melredor.Stock.Stock_Unit_Price)(_unitno)
            Else
                _Unit = ddx.Load(Of Global.melredor.Stock.Stock_Unit_Price)(_unitno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Links a unit object by reference and key like setStadj, notifying under unitno.
    ''' </summary>
    Public Sub setUnit(ByVal ob As Global.melredor.Stock.Stock_Unit_Price)
        Dim hasChanged As Boolean
        'Check if we're clearing the property
        If isloadedUnit() Then
            If Not Unit Is ob Then hasChanged = True Else hasChanged = False
        Else
            'wasn't loaded, so just setting a blank object, lets do it by ID instead
            hasChanged = True
        End If
        _Unit = ob
        If ob Is Nothing Then
            _unitno = Nothing
        Else
            'If id is the same, don't set it again
            If _unitno IsNot Nothing AndAlso _unitno = ob.__primarykey Then
                hasChanged = False
            Else
                _unitno = ob.__primarykey
                hasChanged = True
            End If
        End If
        If hasChanged Then
            PropertyHasChanged("unitno")
        End If
    End Sub
    ''' <summary>
    ''' Lot text limited to 255 characters. It is held separately from the lotno key, and no code
    ''' here keeps the two consistent.
    ''' </summary>
    <DataMember()> Public Overridable Property lot_reference As String
        Get
            Return _lot_reference
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If Not value Is Nothing Then
                If value.Length > 255 Then value = value.Substring(0, 255) : hasChanged = True
            End If
            value = PropertyModify("lot_reference", value)
            If value Is Nothing Then
                If _lot_reference IsNot Nothing Then hasChanged = True
            Else
                If Not value.Equals(_lot_reference) Then hasChanged = True
            End If
            If hasChanged Then
                _lot_reference = value
                PropertyHasChanged("lot_reference")
            End If
        End Set
    End Property
    Private _lot_reference As String
    ''' <summary>
    ''' Key of a STOCK_LOT record, with the same zero, existence and cache handling as the other
    ''' keys.
    ''' </summary>
    <DataMember()> Public Overridable Property lotno As Nullable(Of Integer)
        Get
            Return _lotno
        End Get
        Set(value As Nullable(Of Integer))
            'Set to default if 0
            If value Is Nothing OrElse value = 0 Then value = Nothing

            Dim hasChanged As Boolean = False
            value = PropertyModify("lotno", value)
            If value Is Nothing Then
                If _lotno IsNot Nothing Then hasChanged = True
            Else
                If Not value.Equals(_lotno) Then hasChanged = True
            End If
            If hasChanged Then
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of Global.melredor.Stock.Stock_Lot)(value) Then Throw New DatabaseNotFoundException(String.Format("STOCK_LOT #{0} Does Not Exist In Database [St_Adjustment_Detail]", value))
                End If
                _Lot = Nothing
                _lotno = value
                PropertyHasChanged("lotno")
            End If
        End Set
    End Property
    Private _lotno As Nullable(Of Integer)
    Private _Lot As Global.melredor.Stock.Stock_Lot = Nothing
    ''' <summary>
    ''' Lazy accessor for the lot, with the same rules as Stadj.
    ''' </summary>
    <JsonIgnore()> <IgnoreDataMember()> <Browsable(True)> Public Overridable ReadOnly Property Lot() As Global.melredor.Stock.Stock_Lot
        Get
            'Return no object if no key set
            If Not _lotno.HasValue Then Return Nothing

            If _Lot Is Nothing Then
                'Attempt load from database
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
    ''' Loads Stock_Lot by _lotno through the context.
    ''' </summary>
    Public Sub loadLot(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadLot")
            End If
        End If

        If Not _lotno.HasValue Then
            _Lot = Nothing
            Exit Sub
        End If

        If _Lot Is Nothing OrElse reload OrElse (_Lot IsNot Nothing AndAlso _Lot.__primarykey <> _lotno) Then
            'If cached set, attempt to load from cache first
            If cached Then
                _Lot = ddx.LoadCached(Of Global.melredor.Stock.Stock_Lot)(_lotno)
            Else
                _Lot = ddx.Load(Of Global.melredor.Stock.Stock_Lot)(_lotno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the lot object and key together, notifying lotno as setStadj does.
    ''' </summary>
    Public Sub setLot(ByVal ob As Global.melredor.Stock.Stock_Lot)
        Dim hasChanged As Boolean
        'Check if we're clearing the property
        If isloadedLot() Then
            If Not Lot Is ob Then hasChanged = True Else hasChanged = False
        Else
            'wasn't loaded, so just setting a blank object, lets do it by ID instead
            hasChanged = True
        End If
        _Lot = ob
        If ob Is Nothing Then
            _lotno = Nothing
        Else
            'If id is the same, don't set it again
            If _lotno IsNot Nothing AndAlso _lotno = ob.__primarykey Then
                hasChanged = False
            Else
                _lotno = ob.__primarykey
                hasChanged = True
            End If
        End If
        If hasChanged Then
            PropertyHasChanged("lotno")
        End If
    End Sub
    ''' <summary>
    ''' Builds a fresh name-to-type map on each call, used only by _SanitizeDictionary. It lists
    ''' every stored column plus the navigation names Stadj, Stock, Unit and Lot, each typed like
    ''' its key.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim _dict = New Dictionary(Of String, Type)(16)
        _dict.Add("stadjdetailno", GetType(Integer))
        _dict.Add("stadjno", GetType(Nullable(Of Integer)))
        _dict.Add("Stadj", GetType(Nullable(Of Integer)))
        _dict.Add("description", GetType(String))
        _dict.Add("stockno", GetType(Nullable(Of Integer)))
        _dict.Add("Stock", GetType(Nullable(Of Integer)))
        _dict.Add("quantitydiff", GetType(Decimal))
        _dict.Add("adjustmentcost", GetType(Decimal))
        _dict.Add("stcode", GetType(String))
        _dict.Add("reference", GetType(String))
        _dict.Add("quantity", GetType(Decimal))
        _dict.Add("costprice", GetType(Decimal))
        _dict.Add("current_costprice", GetType(Decimal))
        _dict.Add("onhand", GetType(Decimal))
        _dict.Add("onhand_global", GetType(Decimal))
        _dict.Add("unitno", GetType(Nullable(Of Integer)))
        _dict.Add("Unit", GetType(Nullable(Of Integer)))
        _dict.Add("lot_reference", GetType(String))
        _dict.Add("lotno", GetType(Nullable(Of Integer)))
        _dict.Add("Lot", GetType(Nullable(Of Integer)))
        Return _dict
    End Function
    ''' <summary>
    ''' Checks an incoming dictionary against the _Fields map through DDbase.SanitizeDictionary; it
    ''' is Shared, so no instance is needed.
    ''' </summary>
    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function
    ''' <summary>
    ''' Loads fields straight from a name-to-value map, bypassing every setter. No truncation,
    ''' clamping, zero rule, PropertyModify, existence check or notification occurs, and cached
    ''' related objects are left in place.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        'Sanitize?
        If sanitize Then dict = _SanitizeDictionary(dict)
        ' Without sanitizing, each value must already convert to its field's type, or the
        ' assignment throws.
        Dim obj As Object = Nothing
        ' Keys absent from the map leave their fields untouched, so a partial map updates only the
        ' columns it names.
        If dict.TryGetValue("stadjdetailno", obj) Then
            ' DBNull becomes Nothing, which for this Integer field means 0, while the nullable key
            ' fields become empty instead.
            If obj Is DBNull.Value Then _stadjdetailno = Nothing Else _stadjdetailno = obj
        End If
        If dict.TryGetValue("stadjno", obj) Then
            If obj Is DBNull.Value Then _stadjno = Nothing Else _stadjno = obj
        End If
        If dict.TryGetValue("description", obj) Then
            If obj Is DBNull.Value Then _description = Nothing Else _description = obj
        End If
        If dict.TryGetValue("stockno", obj) Then
            If obj Is DBNull.Value Then _stockno = Nothing Else _stockno = obj
        End If
        If dict.TryGetValue("quantitydiff", obj) Then
            ' For Decimal fields DBNull yields 0, which afterwards cannot be told apart from a
            ' stored zero.
            If obj Is DBNull.Value Then _quantitydiff = Nothing Else _quantitydiff = obj
        End If
        If dict.TryGetValue("adjustmentcost", obj) Then
            If obj Is DBNull.Value Then _adjustmentcost = Nothing Else _adjustmentcost = obj
        End If
        If dict.TryGetValue("stcode", obj) Then
            If obj Is DBNull.Value Then _stcode = Nothing Else _stcode = obj
        End If
        If dict.TryGetValue("reference", obj) Then
            If obj Is DBNull.Value Then _reference = Nothing Else _reference = obj
        End If
        If dict.TryGetValue("quantity", obj) Then
            If obj Is DBNull.Value Then _quantity = Nothing Else _quantity = obj
        End If
        If dict.TryGetValue("costprice", obj) Then
            If obj Is DBNull.Value Then _costprice = Nothing Else _costprice = obj
        End If
        If dict.TryGetValue("current_costprice", obj) Then
            If obj Is DBNull.Value Then _current_costprice = Nothing Else _current_costprice = obj
        End If
        If dict.TryGetValue("onhand", obj) Then
            If obj Is DBNull.Value Then _onhand = Nothing Else _onhand = obj
        End If
        If dict.TryGetValue("onhand_global", obj) Then
            If obj Is DBNull.Value Then _onhand_global = Nothing Else _onhand_global = obj
        End If
        If dict.TryGetValue("unitno", obj) Then
            If obj Is DBNull.Value Then _unitno = Nothing Else _unitno = obj
        End If
        If dict.TryGetValue("lot_reference", obj) Then
            If obj Is DBNull.Value Then _lot_reference = Nothing Else _lot_reference = obj
        End If
        If dict.TryGetValue("lotno", obj) Then
            If obj Is DBNull.Value Then _lotno = Nothing Else _lotno = obj
        End If
    End Sub
    ''' <summary>
    ''' Exports the 16 stored fields under the names _FromDictionary reads, so the two round-trip;
    ''' navigation objects are not included.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim _dict = New Dictionary(Of String, Object)(16)
        _dict.Add("stadjdetailno", _stadjdetailno)
        ' An empty nullable key is boxed as Nothing in the map.
        _dict.Add("stadjno", _stadjno)
        _dict.Add("description", _description)
        _dict.Add("stockno", _stockno)
        _dict.Add("quantitydiff", _quantitydiff)
        _dict.Add("adjustmentcost", _adjustmentcost)
        _dict.Add("stcode", _stcode)
        _dict.Add("reference", _reference)
        _dict.Add("quantity", _quantity)
        _dict.Add("costprice", _costprice)
        _dict.Add("current_costprice", _current_costprice)
        _dict.Add("onhand", _onhand)
        _dict.Add("onhand_global", _onhand_global)
        _dict.Add("unitno", _unitno)
        _dict.Add("lot_reference", _lot_reference)
        _dict.Add("lotno", _lotno)
        Return _dict
    End Function
    ''' <summary>
    ''' Reads one row from a data reader, using colidx to find each column's ordinal by name;
    ''' columns missing from colidx are skipped, and their fields keep their prior values.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        Dim ord As Integer = 0
        If colidx.TryGetValue("stadjdetailno", ord) Then
            ' A DBNull column sets the field to Nothing, meaning 0 for Integer and Decimal fields
            ' and empty for nullable keys and strings.
            If reader.IsDBNull(ord) Then
                _stadjdetailno = Nothing
            Else
                ' GetInt32 requires the column to hold a 32-bit integer; other column types make
                ' the reader throw.
                _stadjdetailno = reader.GetInt32(ord)
            End If
        End If
        If colidx.TryGetValue("stadjno", ord) Then
            If reader.IsDBNull(ord) Then
                _stadjno = Nothing
            Else
                _stadjno = reader.GetInt32(ord)
            End If
        End If
        If colidx.TryGetValue("description", ord) Then
            If reader.IsDBNull(ord) Then
                _description = Nothing
            Else
                _description = reader.GetString(ord)
            End If
        End If
        If colidx.TryGetValue("stockno", ord) Then
            If reader.IsDBNull(ord) Then
                _stockno = Nothing
            Else
                _stockno = reader.GetInt32(ord)
            End If
        End If
        If colidx.TryGetValue("quantitydiff", ord) Then
            If reader.IsDBNull(ord) Then
                _quantitydiff = Nothing
            Else
                ' A value above the 12, 2 maximum is lowered to it; otherwise the value is stored
                ' as read, with no PropertyModify or notification.
                _quantitydiff = reader.GetDecimal(ord)
                'Check max value based on the precision scale in the datastructure
                If _quantitydiff > MaxValuePrecisionScale(12, 2) Then _quantitydiff = MaxValuePrecisionScale(12, 2)
            End If
        End If
        If colidx.TryGetValue("adjustmentcost", ord) Then
            If reader.IsDBNull(ord) Then
                _adjustmentcost = Nothing
            Else
                _adjustmentcost = reader.GetDecimal(ord)
                'Check max value based on the precision scale in the datastructure
                If _adjustmentcost > MaxValuePrecisionScale(12, 2) Then _adjustmentcost = MaxValuePrecisionScale(12, 2)
            End If
        End If
        If colidx.TryGetValue("stcode", ord) Then
            If reader.IsDBNull(ord) Then
                _stcode = Nothing
            Else
                _stcode = reader.GetString(ord)
            End If
        End If
        If colidx.TryGetValue("reference", ord) Then
            If reader.IsDBNull(ord) Then
                _reference = Nothing
            Else
                _reference = reader.GetString(ord)
            End If
        End If
        If colidx.TryGetValue("quantity", ord) Then
            If reader.IsDBNull(ord) Then
                _quantity = Nothing
            Else
                ' Quantity and the on-hand figures use the 18, 6 maximum instead.
                _quantity = reader.GetDecimal(ord)
                'Check max value based on the precision scale in the datastructure
                If _quantity > MaxValuePrecisionScale(18, 6) Then _quantity = MaxValuePrecisionScale(18, 6)
            End If
        End If
        If colidx.TryGetValue("costprice", ord) Then
            If reader.IsDBNull(ord) Then
                _costprice = Nothing
            Else
                _costprice = reader.GetDecimal(ord)
                'Check max value based on the precision scale in the datastructure
                If _costprice > MaxValuePrecisionScale(12, 2) Then _costprice = MaxValuePrecisionScale(12, 2)
            End If
        End If
        If colidx.TryGetValue("current_costprice", ord) Then
            If reader.IsDBNull(ord) Then
                _current_costprice = Nothing
            Else
                _current_costprice = reader.GetDecimal(ord)
                'Check max value based on the precision scale in the datastructure
                If _current_costprice > MaxValuePrecisionScale(12, 2) Then _current_costprice = MaxValuePrecisionScale(12, 2)
            End If
        End If
        If colidx.TryGetValue("onhand", ord) Then
            If reader.IsDBNull(ord) Then
                _onhand = Nothing
            Else
                _onhand = reader.GetDecimal(ord)
                'Check max value based on the precision scale in the datastructure
                If _onhand > MaxValuePrecisionScale(18, 6) Then _onhand = MaxValuePrecisionScale(18, 6)
            End If
        End If
        If colidx.TryGetValue("onhand_global", ord) Then
            If reader.IsDBNull(ord) Then
                _onhand_global = Nothing
            Else
                _onhand_global = reader.GetDecimal(ord)
                'Check max value based on the precision scale in the datastructure
                If _onhand_global > MaxValuePrecisionScale(18, 6) Then _onhand_global = MaxValuePrecisionScale(18, 6)
            End If
        End If
        If colidx.TryGetValue("unitno", ord) Then
            If reader.IsDBNull(ord) Then
                _unitno = Nothing
            Else
                _unitno = reader.GetInt32(ord)
            End If
        End If
        If colidx.TryGetValue("lot_reference", ord) Then
            If reader.IsDBNull(ord) Then
                _lot_reference = Nothing
            Else
                _lot_reference = reader.GetString(ord)
            End If
        End If
        If colidx.TryGetValue("lotno", ord) Then
            If reader.IsDBNull(ord) Then
                _lotno = Nothing
            Else
                ' Like the other keys, the lot key is stored as read, so a stored 0 stays 0 here
                ' rather than becoming empty as it would through the lotno setter.
                _lotno = reader.GetInt32(ord)
            End If
        End If
    End Sub
End Class
End Namespace
