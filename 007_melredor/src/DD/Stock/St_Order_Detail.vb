' Maps one row of the ST_ORDER_DETAIL table onto a DDbase entity with integer key orderdetailno,
' text and decimal columns, and six optional foreign keys to the St_Order, Stmaster,
' Stock_Unit_Price, C_Vattable, C_Projects and Jobdetails types. Every property setter runs the
' same pipeline: bound or truncate the value, pass it through PropertyModify, compare it with the
' stored field, and call PropertyHasChanged only when it differs. Each foreign key has a cached
' related object that is lazily loaded through the context in _ddx, cleared whenever the key
' setter changes the key, and kept in step with the key by the matching set method. Bulk
' population from a dictionary or a data reader writes the backing fields directly, skipping
' setters, foreign checks and notifications, while _ToDictionary exports the same twenty fields
' under the same names.
Imports melredor.Common
Imports melredor.Stock
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

Namespace DD.Stock

    ''' <summary>
    ''' DataContract makes serialization opt-in, so only the scalar properties marked DataMember are
    ''' written. The key metadata and the lazily loaded related objects are excluded, so serializing
    ''' never triggers a load or the "before calling load" exception.
    ''' </summary>
    <Serializable()> _
    <DataContract()> _
    Public Class St_Order_Detail
        Inherits DDbase

        ''' <summary>
        ''' Table name reported to the base class, kept out of serialized output because it is fixed
        ''' metadata rather than row data.
        ''' </summary>
        <IgnoreDataMember()>
        Public Overrides ReadOnly Property __table As String
            Get
                Return "ST_ORDER_DETAIL"
            End Get
        End Property
        ''' <summary>
        ''' Exposes orderdetailno as Object so generic base-class code can read and write the key
        ''' without knowing its type.
        ''' </summary>
        <IgnoreDataMember()>
        Public Overrides Property __primarykey As Object
            Get
                Return orderdetailno
            End Get
            Set(value As Object)
                ' CInt turns Nothing into 0 and converts numeric strings, but throws on values it
                ' cannot convert or that fall outside the Integer range. Assigning through the
                ' property rather than the field means PropertyModify and change notification
                ' still run.
                orderdetailno = CInt(value)
            End Set
        End Property
        ''' <summary>
        ''' Column name of the key, paired with __primarykey for generic queries in the base class.
        ''' </summary>
        <IgnoreDataMember()>
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return "orderdetailno"
            End Get
        End Property

        ''' <summary>
        ''' Plain string form of the key, e.g. 42 gives "42". Unlike the nullable NiceID properties
        ''' below it never returns Nothing; a row whose key was never set gives "0".
        ''' </summary>
        Public ReadOnly Property orderdetailno_NiceID As String
            Get
                Return orderdetailno.ToString()
            End Get
        End Property
        Private _orderdetailno As Integer
        <DataMember()> _
        Public Overridable Property orderdetailno As Integer
            Get
                Return _orderdetailno
            End Get
            Set(value As Integer)
                Dim isChanged As Boolean = False
                ' PropertyModify runs before the comparison, so both the change test and the
                ' stored value use its result rather than the caller's input.
                value = PropertyModify("orderdetailno", value)
                ' Assigning the value already held stores nothing and raises no notification, so
                ' repeated identical assignments do not mark the row as changed.
                If _orderdetailno <> value Then isChanged = True
                If isChanged Then
                    _orderdetailno = value
                    ' The notification comes after the field is written, so any handler that reads
                    ' orderdetailno sees the new value.
                    PropertyHasChanged("orderdetailno")
                End If
            End Set
        End Property

        Private _description As String
        <DataMember()> _
        Public Overridable Property description As String
            Get
                Return _description
            End Get
            Set(value As String)
                Dim isChanged As Boolean = False
                ' Text longer than 150 characters is cut to its first 150 before PropertyModify
                ' sees it; a 200-character string keeps characters 0 to 149.
                If value IsNot Nothing AndAlso value.Length > 150 Then
                    value = value.Substring(0, 150)
                    ' Truncation presets the flag, so a cut value is stored and notified even when
                    ' it equals the text already held.
                    isChanged = True
                End If
                value = PropertyModify("description", value)
                ' The Nothing case is split out because calling Equals on a Nothing value would
                ' throw; assigning Nothing counts as a change only when text is currently stored.
                If value Is Nothing Then
                    If _description IsNot Nothing Then isChanged = True
                ElseIf Not value.Equals(_description) Then
                    isChanged = True
                End If
                If isChanged Then
                    _description = value
                    PropertyHasChanged("description")
                End If
            End Set
        End Property

        Private _discount_amount As Decimal
        <DataMember()> _
        Public Overridable Property discount_amount As Decimal
            Get
                Return _discount_amount
            End Get
            Set(value As Decimal)
                Dim isChanged As Boolean = False
                ' Values above the bound for precision 12, scale 2 are pulled down to it, so the
                ' field cannot exceed what that column shape holds.
                If value > MaxValuePrecisionScale(12, 2) Then
                    ' Clamping is skipped while the attached context reports _loading, so values
                    ' arriving during a load are kept as given; with no context attached clamping
                    ' always applies.
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = MaxValuePrecisionScale(12, 2)
                    End If
                End If
                ' The lower bound is applied the same way and, like the upper one, before
                ' PropertyModify, so PropertyModify sees the clamped value.
                If value < MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = PropertyModify("discount_amount", value)
                ' Decimal comparison is numeric, so 1.0 and 1.00 are equal and assigning one over
                ' the other raises no notification.
                If _discount_amount <> value Then isChanged = True
                If isChanged Then
                    _discount_amount = value
                    PropertyHasChanged("discount_amount")
                End If
            End Set
        End Property

        Private _discount_perc As Decimal
        <DataMember()> _
        Public Overridable Property discount_perc As Decimal
            Get
                Return _discount_perc
            End Get
            Set(value As Decimal)
                Dim isChanged As Boolean = False
                ' Bounded with precision 12 and scale 4, unlike the amount fields which use scale
                ' 2.
                If value > MaxValuePrecisionScale(12, 4) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = MaxValuePrecisionScale(12, 4)
                    End If
                End If
                If value < MinValuePrecisionScale(12, 4) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = MinValuePrecisionScale(12, 4)
                    End If
                End If
                value = PropertyModify("discount_perc", value)
                If _discount_perc <> value Then isChanged = True
                If isChanged Then
                    _discount_perc = value
                    PropertyHasChanged("discount_perc")
                End If
            End Set
        End Property

        Private _line_total_exc As Decimal
        <DataMember()> _
        Public Overridable Property line_total_exc As Decimal
            Get
                Return _line_total_exc
            End Get
            Set(value As Decimal)
                Dim isChanged As Boolean = False
                ' Same bounding, PropertyModify and change pipeline as discount_amount, with
                ' precision 12 and scale 2.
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
                value = PropertyModify("line_total_exc", value)
                If _line_total_exc <> value Then isChanged = True
                If isChanged Then
                    _line_total_exc = value
                    PropertyHasChanged("line_total_exc")
                End If
            End Set
        End Property

        Private _line_total_inc As Decimal
        <DataMember()> _
        Public Overridable Property line_total_inc As Decimal
            Get
                Return _line_total_inc
            End Get
            Set(value As Decimal)
                Dim isChanged As Boolean = False
                ' Bounded exactly like line_total_exc; no relation between the two totals is
                ' enforced here.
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
                value = PropertyModify("line_total_inc", value)
                If _line_total_inc <> value Then isChanged = True
                If isChanged Then
                    _line_total_inc = value
                    PropertyHasChanged("line_total_inc")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Foreign key to St_Order; Nothing means the line is attached to no order.
        ''' </summary>
        Private _orderno As System.Nullable(Of Integer)
        <DataMember()> _
        Public Overridable Property orderno As System.Nullable(Of Integer)
            Get
                Return _orderno
            End Get
            Set(value As System.Nullable(Of Integer))
                ' A key of 0 is treated as "no reference" and stored as Nothing. When value is
                ' already Nothing the comparison yields Nothing, which If treats as False, so the
                ' line is skipped.
                If value = 0 Then value = Nothing
                Dim isChanged As Boolean = False
                ' PropertyModify runs after the zero mapping, so it sees Nothing rather than 0 for
                ' an empty key.
                value = PropertyModify("orderno", value)
                ' Clearing counts as a change only if a key is stored; otherwise Nullable Equals
                ' compares the numbers, so 5 over 5 is no change while 5 over Nothing is.
                If Not value.HasValue Then
                    If _orderno.HasValue Then isChanged = True
                ElseIf Not value.Equals(_orderno) Then
                    isChanged = True
                End If
                If isChanged Then
                    ' With a context attached, not loading and __checkForeignExists set, a
                    ' non-empty key must exist as a St_Order row. The throw happens before any
                    ' field is touched, so a rejected key leaves the old key and cached object in
                    ' place.
                    If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Stock.St_Order)(value) Then Throw New DatabaseNotFoundException(String.Format("ST_ORDER #{0} Does Not Exist In Database [St_Order_Detail]", value))
                    ' The cached St_Order belongs to the old key, so it is dropped here; the next
                    ' Order access loads the record for the new key.
                    _Order = Nothing
                    _orderno = value
                    PropertyHasChanged("orderno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Returns Nothing for an empty key instead of an empty string, so callers can tell "no
        ''' order" from a key.
        ''' </summary>
        Public ReadOnly Property orderno_NiceID As String
            Get
                If Not orderno.HasValue Then Return Nothing
                Return orderno.ToString()
            End Get
        End Property
        ''' <summary>
        ''' Cache for the related St_Order, filled by loadOrder or setOrder and cleared by the
        ''' orderno setter and unloadOrder.
        ''' </summary>
        Private _Order As melredor.Stock.St_Order = Nothing
        ''' <summary>
        ''' The getter can hit the database or throw, so JSON and data-contract serializers are told
        ''' to skip it; Browsable keeps it visible in property grids.
        ''' </summary>
        <Newtonsoft.Json.JsonIgnore()>
        <IgnoreDataMember()>
        <Browsable(True)>
        Public Overridable ReadOnly Property Order As melredor.Stock.St_Order
            Get
                ' Without a key the getter returns Nothing immediately and never consults the
                ' context or the __AutoLoad setting.
                If Not _orderno.HasValue Then Return Nothing
                If _Order Is Nothing Then
                    ' With __AutoLoad on, a missing cache triggers a load. loadOrder exits quietly
                    ' when no context is attached, so the getter can still return Nothing even
                    ' though orderno has a value.
                    If __AutoLoad Then
                        loadOrder(, )
                    Else
                        ' With __AutoLoad off, reading Order before loadOrder or setOrder is an
                        ' error rather than a silent Nothing.
                        Throw New Exception("Attempted to access Order before calling loadOrder [ST_ORDER]")
                    End If
                End If
                Return _Order
            End Get
        End Property
        ''' <summary>
        ''' Tests only the cache and never loads, unlike the Order getter; setOrder relies on this
        ''' to avoid a database hit.
        ''' </summary>
        Public Function isloadedOrder() As Boolean
            If _Order Is Nothing Then Return False
            Return True
        End Function
        ''' <summary>
        ''' Drops the cached object but keeps orderno, so the next Order access reloads it or
        ''' throws, depending on __AutoLoad.
        ''' </summary>
        Public Sub unloadOrder()
            _Order = Nothing
        End Sub
        ''' <summary>
        ''' reload forces a fresh fetch even when an object is cached; cached chooses the context's
        ''' LoadCached over Load.
        ''' </summary>
        Public Sub loadOrder(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim ddx As MelreDorContext = _ddx
            If ddx Is Nothing Then
                ' A missing context is tolerated only in auto-load mode, which is what lets the
                ' Order getter call this without a context attached.
                If __AutoLoad Then Exit Sub
                Throw New Exception("_ddx DataContext not set - loadOrder")
            End If
            ' An empty key always clears the cache, so Order and the key cannot disagree after a
            ' load.
            If Not _orderno.HasValue Then
                _Order = Nothing
            Else
                ' A fetch happens when nothing is cached, when reload is set, or when the cached
                ' object's key differs from _orderno. The last case covers keys changed by
                ' _FromDictionary or _FromSQLReader, which do not clear the cache: cached key 5
                ' with _orderno now 8 fetches order 8.
                If _Order Is Nothing OrElse reload OrElse (_Order IsNot Nothing AndAlso _Order.__primarykey <> _orderno) Then
                    ' Either branch may leave _Order as whatever the context returns for that key;
                    ' this method adds no check of its own on the result.
                    If cached Then
                        _Order = ddx.LoadCached(Of melredor.Stock.St_Order)(_orderno)
                    Else
                        _Order = ddx.Load(Of melredor.Stock.St_Order)(_orderno)
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' Attaches a related object and its key together without PropertyModify or the existence
        ''' check used by the orderno setter; passing Nothing clears both.
        ''' </summary>
        Public Sub setOrder(ByVal ob As melredor.Stock.St_Order)
            Dim isChanged As Boolean
            ' First guess at the change flag: if something is cached, a different instance counts
            ' as a change; if nothing is cached, any call does.
            If isloadedOrder() Then
                ' Because the cache is known to be filled, reading Order here returns it without a
                ' load; the test is reference identity, not key equality.
                If Not Order Is ob Then
                    isChanged = True
                Else
                    isChanged = False
                End If
            Else
                isChanged = True
            End If
            _Order = ob
            ' Clearing keeps the flag from the first step, so setOrder(Nothing) with nothing
            ' cached still raises a notification, even when the key was already empty.
            If ob Is Nothing Then
                _orderno = Nothing
            ElseIf _orderno.HasValue AndAlso _orderno = ob.__primarykey Then
                isChanged = False
            Else
                ' Convert.ToInt32 accepts any convertible key type, and a different key forces a
                ' notification even when the first step had found the same instance.
                _orderno = Convert.ToInt32(ob.__primarykey)
                isChanged = True
            End If
            ' The notification names the key property, not Order, so listeners track relationship
            ' changes through orderno.
            If isChanged Then PropertyHasChanged("orderno")
        End Sub

        ''' <summary>
        ''' Quantity uses precision 18 and scale 6, giving it a wider range than the amount fields.
        ''' </summary>
        Private _quantity As Decimal
        <DataMember()> _
        Public Overridable Property quantity As Decimal
            Get
                Return _quantity
            End Get
            Set(value As Decimal)
                Dim isChanged As Boolean = False
                If value > MaxValuePrecisionScale(18, 6) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = MaxValuePrecisionScale(18, 6)
                    End If
                End If
                If value < MinValuePrecisionScale(18, 6) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = MinValuePrecisionScale(18, 6)
                    End If
                End If
                value = PropertyModify("quantity", value)
                If _quantity <> value Then isChanged = True
                If isChanged Then
                    _quantity = value
                    PropertyHasChanged("quantity")
                End If
            End Set
        End Property

        Private _quantity_arrived As Decimal
        <DataMember()> _
        Public Overridable Property quantity_arrived As Decimal
            Get
                Return _quantity_arrived
            End Get
            Set(value As Decimal)
                Dim isChanged As Boolean = False
                ' Bounded and compared exactly like quantity; nothing here ties arrived quantity
                ' to ordered quantity.
                If value > MaxValuePrecisionScale(18, 6) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = MaxValuePrecisionScale(18, 6)
                    End If
                End If
                If value < MinValuePrecisionScale(18, 6) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = MinValuePrecisionScale(18, 6)
                    End If
                End If
                value = PropertyModify("quantity_arrived", value)
                If _quantity_arrived <> value Then isChanged = True
                If isChanged Then
                    _quantity_arrived = value
                    PropertyHasChanged("quantity_arrived")
                End If
            End Set
        End Property

        Private _quantity_cancelled As Decimal
        <DataMember()> _
        Public Overridable Property quantity_cancelled As Decimal
            Get
                Return _quantity_cancelled
            End Get
            Set(value As Decimal)
                Dim isChanged As Boolean = False
                ' Bounded like quantity; no check against quantity or quantity_arrived is made
                ' here.
                If value > MaxValuePrecisionScale(18, 6) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = MaxValuePrecisionScale(18, 6)
                    End If
                End If
                If value < MinValuePrecisionScale(18, 6) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = MinValuePrecisionScale(18, 6)
                    End If
                End If
                value = PropertyModify("quantity_cancelled", value)
                If _quantity_cancelled <> value Then isChanged = True
                If isChanged Then
                    _quantity_cancelled = value
                    PropertyHasChanged("quantity_cancelled")
                End If
            End Set
        End Property

        Private _quantity_mainunit As Decimal
        <DataMember()> _
        Public Overridable Property quantity_mainunit As Decimal
            Get
                Return _quantity_mainunit
            End Get
            Set(value As Decimal)
                Dim isChanged As Boolean = False
                ' Unlike the other quantity fields, this one is bounded with precision 12 and
                ' scale 2.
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
                value = PropertyModify("quantity_mainunit", value)
                If _quantity_mainunit <> value Then isChanged = True
                If isChanged Then
                    _quantity_mainunit = value
                    PropertyHasChanged("quantity_mainunit")
                End If
            End Set
        End Property

        Private _stockno As System.Nullable(Of Integer)
        <DataMember()> _
        Public Overridable Property stockno As System.Nullable(Of Integer)
            Get
                Return _stockno
            End Get
            Set(value As System.Nullable(Of Integer))
                ' Same zero-to-Nothing rule as orderno: assigning 0 detaches the stock item.
                If value = 0 Then value = Nothing
                Dim isChanged As Boolean = False
                value = PropertyModify("stockno", value)
                If Not value.HasValue Then
                    If _stockno.HasValue Then isChanged = True
                ElseIf Not value.Equals(_stockno) Then
                    isChanged = True
                End If
                If isChanged Then
                    ' The existence check targets Stmaster rows and is skipped during loads,
                    ' without a context, or when __checkForeignExists is off; a failure leaves the
                    ' old key and cache untouched.
                    If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Stock.Stmaster)(value) Then Throw New DatabaseNotFoundException(String.Format("STMASTER #{0} Does Not Exist In Database [St_Order_Detail]", value))
                    ' The cached Stmaster is dropped so Stock reloads for the new key on next
                    ' access.
                    _Stock = Nothing
                    _stockno = value
                    PropertyHasChanged("stockno")
                End If
            End Set
        End Property

        Public ReadOnly Property stockno_NiceID As String
            Get
                If Not stockno.HasValue Then Return Nothing
                Return stockno.ToString()
            End Get
        End Property
        Private _Stock As melredor.Stock.Stmaster = Nothing
        <Newtonsoft.Json.JsonIgnore()>
        <IgnoreDataMember()>
        <Browsable(True)>
        Public Overridable ReadOnly Property Stock As melredor.Stock.Stmaster
            Get
                ' Same access rule as Order: no key gives Nothing, a missing cache loads in
                ' auto-load mode and throws otherwise.
                If Not _stockno.HasValue Then Return Nothing
                If _Stock Is Nothing Then
                    If __AutoLoad Then
                        loadStock(, )
                    Else
                        Throw New Exception("Attempted to access Stock before calling loadStock [STMASTER]")
                    End If
                End If
                Return _Stock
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
        ''' Same fetch rules as loadOrder: a fetch happens when nothing is cached, on reload, or
        ''' when the cached Stmaster's key no longer matches _stockno.
        ''' </summary>
        Public Sub loadStock(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim ddx As MelreDorContext = _ddx
            If ddx Is Nothing Then
                If __AutoLoad Then Exit Sub
                Throw New Exception("_ddx DataContext not set - loadStock")
            End If
            If Not _stockno.HasValue Then
                _Stock = Nothing
            Else
                If _Stock Is Nothing OrElse reload OrElse (_Stock IsNot Nothing AndAlso _Stock.__primarykey <> _stockno) Then
                    If cached Then
                        _Stock = ddx.LoadCached(Of melredor.Stock.Stmaster)(_stockno)
                    Else
                        _Stock = ddx.Load(Of melredor.Stock.Stmaster)(_stockno)
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' Same flag logic as setOrder: the notification is raised for stockno, and passing a
        ''' different object with the same key raises none.
        ''' </summary>
        Public Sub setStock(ByVal ob As melredor.Stock.Stmaster)
            Dim isChanged As Boolean
            If isloadedStock() Then
                If Not Stock Is ob Then
                    isChanged = True
                Else
                    isChanged = False
                End If
            Else
                isChanged = True
            End If
            _Stock = ob
            If ob Is Nothing Then
                _stockno = Nothing
            ElseIf _stockno.HasValue AndAlso _stockno = ob.__primarykey Then
                isChanged = False
            Else
                _stockno = Convert.ToInt32(ob.__primarykey)
                isChanged = True
            End If
            If isChanged Then PropertyHasChanged("stockno")
        End Sub

        Private _unit_price_exc As Decimal
        <DataMember()> _
        Public Overridable Property unit_price_exc As Decimal
            Get
                Return _unit_price_exc
            End Get
            Set(value As Decimal)
                Dim isChanged As Boolean = False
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
                value = PropertyModify("unit_price_exc", value)
                If _unit_price_exc <> value Then isChanged = True
                If isChanged Then
                    _unit_price_exc = value
                    PropertyHasChanged("unit_price_exc")
                End If
            End Set
        End Property

        Private _unit_price_inc As Decimal
        <DataMember()> _
        Public Overridable Property unit_price_inc As Decimal
            Get
                Return _unit_price_inc
            End Get
            Set(value As Decimal)
                Dim isChanged As Boolean = False
                ' Bounded like unit_price_exc; no relation between the exclusive and inclusive
                ' prices is computed or checked here.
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
                value = PropertyModify("unit_price_inc", value)
                If _unit_price_inc <> value Then isChanged = True
                If isChanged Then
                    _unit_price_inc = value
                    PropertyHasChanged("unit_price_inc")
                End If
            End Set
        End Property

        Private _unitno As System.Nullable(Of Integer)
        <DataMember()> _
        Public Overridable Property unitno As System.Nullable(Of Integer)
            Get
                Return _unitno
            End Get
            Set(value As System.Nullable(Of Integer))
                ' Zero again means no reference; the key refers to a Stock_Unit_Price row, not to
                ' a unit type.
                If value = 0 Then value = Nothing
                Dim isChanged As Boolean = False
                value = PropertyModify("unitno", value)
                If Not value.HasValue Then
                    If _unitno.HasValue Then isChanged = True
                ElseIf Not value.Equals(_unitno) Then
                    isChanged = True
                End If
                If isChanged Then
                    ' Existence is checked against Stock_Unit_Price before anything changes, under
                    ' the same context, loading and __checkForeignExists conditions as the other
                    ' keys.
                    If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Stock.Stock_Unit_Price)(value) Then Throw New DatabaseNotFoundException(String.Format("STOCK_UNIT_PRICE #{0} Does Not Exist In Database [St_Order_Detail]", value))
                    _Unit = Nothing
                    _unitno = value
                    PropertyHasChanged("unitno")
                End If
            End Set
        End Property

        Public ReadOnly Property unitno_NiceID As String
            Get
                If Not unitno.HasValue Then Return Nothing
                Return unitno.ToString()
            End Get
        End Property
        Private _Unit As melredor.Stock.Stock_Unit_Price = Nothing
        <Newtonsoft.Json.JsonIgnore()>
        <IgnoreDataMember()>
        <Browsable(True)>
        Public Overridable ReadOnly Property Unit As melredor.Stock.Stock_Unit_Price
            Get
                ' No key gives Nothing; otherwise the cached Stock_Unit_Price is returned, loaded
                ' on demand in auto-load mode, or the access throws.
                If Not _unitno.HasValue Then Return Nothing
                If _Unit Is Nothing Then
                    If __AutoLoad Then
                        loadUnit(, )
                    Else
                        Throw New Exception("Attempted to access Unit before calling loadUnit [STOCK_UNIT_PRICE]")
                    End If
                End If
                Return _Unit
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
        ''' Reloads when nothing is cached, on request, or when the cached Stock_Unit_Price's key
        ''' differs from _unitno.
        ''' </summary>
        Public Sub loadUnit(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim ddx As MelreDorContext = _ddx
            If ddx Is Nothing Then
                If __AutoLoad Then Exit Sub
                Throw New Exception("_ddx DataContext not set - loadUnit")
            End If
            If Not _unitno.HasValue Then
                _Unit = Nothing
            Else
                If _Unit Is Nothing OrElse reload OrElse (_Unit IsNot Nothing AndAlso _Unit.__primarykey <> _unitno) Then
                    If cached Then
                        _Unit = ddx.LoadCached(Of melredor.Stock.Stock_Unit_Price)(_unitno)
                    Else
                        _Unit = ddx.Load(Of melredor.Stock.Stock_Unit_Price)(_unitno)
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' Keeps _Unit and _unitno in step and raises the unitno notification only when the stored
        ''' key actually changes or the first step found a new object.
        ''' </summary>
        Public Sub setUnit(ByVal ob As melredor.Stock.Stock_Unit_Price)
            Dim isChanged As Boolean
            If isloadedUnit() Then
                If Not Unit Is ob Then
                    isChanged = True
                Else
                    isChanged = False
                End If
            Else
                isChanged = True
            End If
            _Unit = ob
            If ob Is Nothing Then
                _unitno = Nothing
            ElseIf _unitno.HasValue AndAlso _unitno = ob.__primarykey Then
                isChanged = False
            Else
                _unitno = Convert.ToInt32(ob.__primarykey)
                isChanged = True
            End If
            If isChanged Then PropertyHasChanged("unitno")
        End Sub

        Private _vat_amount As Decimal
        <DataMember()> _
        Public Overridable Property vat_amount As Decimal
            Get
                Return _vat_amount
            End Get
            Set(value As Decimal)
                Dim isChanged As Boolean = False
                ' Bounded with precision 12 and scale 2 like the other amounts; it is stored as
                ' given and not derived from vatno or the line totals.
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
                value = PropertyModify("vat_amount", value)
                If _vat_amount <> value Then isChanged = True
                If isChanged Then
                    _vat_amount = value
                    PropertyHasChanged("vat_amount")
                End If
            End Set
        End Property

        Private _vatno As System.Nullable(Of Integer)
        <DataMember()> _
        Public Overridable Property vatno As System.Nullable(Of Integer)
            Get
                Return _vatno
            End Get
            Set(value As System.Nullable(Of Integer))
                ' Zero maps to Nothing, so a VAT key of 0 means no VAT record is attached.
                If value = 0 Then value = Nothing
                Dim isChanged As Boolean = False
                value = PropertyModify("vatno", value)
                If Not value.HasValue Then
                    If _vatno.HasValue Then isChanged = True
                ElseIf Not value.Equals(_vatno) Then
                    isChanged = True
                End If
                If isChanged Then
                    ' A non-empty VAT key must exist as a C_Vattable row when checks are active,
                    ' otherwise DatabaseNotFoundException is thrown and nothing changes.
                    If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Common.C_Vattable)(value) Then Throw New DatabaseNotFoundException(String.Format("C_VATTABLE #{0} Does Not Exist In Database [St_Order_Detail]", value))
                    _Vat = Nothing
                    _vatno = value
                    PropertyHasChanged("vatno")
                End If
            End Set
        End Property

        Public ReadOnly Property vatno_NiceID As String
            Get
                If Not vatno.HasValue Then Return Nothing
                Return vatno.ToString()
            End Get
        End Property
        Private _Vat As melredor.Common.C_Vattable = Nothing
        <Newtonsoft.Json.JsonIgnore()>
        <IgnoreDataMember()>
        <Browsable(True)>
        Public Overridable ReadOnly Property Vat As melredor.Common.C_Vattable
            Get
                ' Returns Nothing without a VAT key; otherwise the cached C_Vattable is returned,
                ' loaded on demand, or the access throws when __AutoLoad is off.
                If Not _vatno.HasValue Then Return Nothing
                If _Vat Is Nothing Then
                    If __AutoLoad Then
                        loadVat(, )
                    Else
                        Throw New Exception("Attempted to access Vat before calling loadVat [C_VATTABLE]")
                    End If
                End If
                Return _Vat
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
        ''' Same fetch rules as the other load methods, applied to C_Vattable and _vatno.
        ''' </summary>
        Public Sub loadVat(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim ddx As MelreDorContext = _ddx
            If ddx Is Nothing Then
                If __AutoLoad Then Exit Sub
                Throw New Exception("_ddx DataContext not set - loadVat")
            End If
            If Not _vatno.HasValue Then
                _Vat = Nothing
            Else
                If _Vat Is Nothing OrElse reload OrElse (_Vat IsNot Nothing AndAlso _Vat.__primarykey <> _vatno) Then
                    If cached Then
                        _Vat = ddx.LoadCached(Of melredor.Common.C_Vattable)(_vatno)
                    Else
                        _Vat = ddx.Load(Of melredor.Common.C_Vattable)(_vatno)
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' Same flag logic as setOrder: an object whose key equals the current vatno is cached
        ''' without a notification.
        ''' </summary>
        Public Sub setVat(ByVal ob As melredor.Common.C_Vattable)
            Dim isChanged As Boolean
            If isloadedVat() Then
                If Not Vat Is ob Then
                    isChanged = True
                Else
                    isChanged = False
                End If
            Else
                isChanged = True
            End If
            _Vat = ob
            If ob Is Nothing Then
                _vatno = Nothing
            ElseIf _vatno.HasValue AndAlso _vatno = ob.__primarykey Then
                isChanged = False
            Else
                _vatno = Convert.ToInt32(ob.__primarykey)
                isChanged = True
            End If
            If isChanged Then PropertyHasChanged("vatno")
        End Sub

        Private _projectno As System.Nullable(Of Integer)
        <DataMember()> _
        Public Overridable Property projectno As System.Nullable(Of Integer)
            Get
                Return _projectno
            End Get
            Set(value As System.Nullable(Of Integer))
                ' Zero maps to Nothing, so 0 leaves the line attached to no project.
                If value = 0 Then value = Nothing
                Dim isChanged As Boolean = False
                value = PropertyModify("projectno", value)
                If Not value.HasValue Then
                    If _projectno.HasValue Then isChanged = True
                ElseIf Not value.Equals(_projectno) Then
                    isChanged = True
                End If
                If isChanged Then
                    ' Checks that a non-empty key exists as a C_Projects row before the cached
                    ' project is cleared and the key stored.
                    If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Common.C_Projects)(value) Then Throw New DatabaseNotFoundException(String.Format("C_PROJECTS #{0} Does Not Exist In Database [St_Order_Detail]", value))
                    _Project = Nothing
                    _projectno = value
                    PropertyHasChanged("projectno")
                End If
            End Set
        End Property

        Public ReadOnly Property projectno_NiceID As String
            Get
                If Not projectno.HasValue Then Return Nothing
                Return projectno.ToString()
            End Get
        End Property
        Private _Project As melredor.Common.C_Projects = Nothing
        ''' <summary>
        ''' Same serialization exclusions as the other related objects, with the attributes listed
        ''' in a different order.
        ''' </summary>
        <IgnoreDataMember()>
        <Newtonsoft.Json.JsonIgnore()>
        <Browsable(True)>
        Public Overridable ReadOnly Property Project As melredor.Common.C_Projects
            Get
                If Not _projectno.HasValue Then Return Nothing
                If _Project Is Nothing Then
                    If __AutoLoad Then
                        loadProject(, )
                    Else
                        Throw New Exception("Attempted to access Project before calling loadProject [C_PROJECTS]")
                    End If
                End If
                Return _Project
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
        ''' Same fetch rules as the other load methods, applied to C_Projects and _projectno.
        ''' </summary>
        Public Sub loadProject(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim ddx As MelreDorContext = _ddx
            If ddx Is Nothing Then
                If __AutoLoad Then Exit Sub
                Throw New Exception("_ddx DataContext not set - loadProject")
            End If
            If Not _projectno.HasValue Then
                _Project = Nothing
            Else
                If _Project Is Nothing OrElse reload OrElse (_Project IsNot Nothing AndAlso _Project.__primarykey <> _projectno) Then
                    If cached Then
                        _Project = ddx.LoadCached(Of melredor.Common.C_Projects)(_projectno)
                    Else
                        _Project = ddx.Load(Of melredor.Common.C_Projects)(_projectno)
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' Attaches a C_Projects object and its key together; passing Nothing clears the project
        ''' key.
        ''' </summary>
        Public Sub setProject(ByVal ob As melredor.Common.C_Projects)
            Dim isChanged As Boolean
            If isloadedProject() Then
                If Not Project Is ob Then
                    isChanged = True
                Else
                    isChanged = False
                End If
            Else
                isChanged = True
            End If
            _Project = ob
            If ob Is Nothing Then
                _projectno = Nothing
            ElseIf _projectno.HasValue AndAlso _projectno = ob.__primarykey Then
                isChanged = False
            Else
                _projectno = Convert.ToInt32(ob.__primarykey)
                isChanged = True
            End If
            If isChanged Then PropertyHasChanged("projectno")
        End Sub

        Private _description_long As String
        <DataMember()> _
        Public Overridable Property description_long As String
            Get
                Return _description_long
            End Get
            Set(value As String)
                Dim isChanged As Boolean = False
                ' Unlike description, this text has no length limit in the setter; only
                ' PropertyModify can alter it before the Nothing-aware comparison.
                value = PropertyModify("description_long", value)
                If value Is Nothing Then
                    If _description_long IsNot Nothing Then isChanged = True
                ElseIf Not value.Equals(_description_long) Then
                    isChanged = True
                End If
                If isChanged Then
                    _description_long = value
                    PropertyHasChanged("description_long")
                End If
            End Set
        End Property

        Private _jobdetailno As System.Nullable(Of Integer)
        <DataMember()> _
        Public Overridable Property jobdetailno As System.Nullable(Of Integer)
            Get
                Return _jobdetailno
            End Get
            Set(value As System.Nullable(Of Integer))
                ' Zero again maps to Nothing, so 0 leaves the line linked to no job detail.
                If value = 0 Then value = Nothing
                Dim isChanged As Boolean = False
                value = PropertyModify("jobdetailno", value)
                If Not value.HasValue Then
                    If _jobdetailno.HasValue Then isChanged = True
                ElseIf Not value.Equals(_jobdetailno) Then
                    isChanged = True
                End If
                If isChanged Then
                    ' A non-empty job detail key must exist as a Jobdetails row when checks are
                    ' active; a failed check throws before any state changes.
                    If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Jobcard_.Jobdetails)(value) Then Throw New DatabaseNotFoundException(String.Format("JOBDETAILS #{0} Does Not Exist In Database [St_Order_Detail]", value))
                    _Jobdetail = Nothing
                    _jobdetailno = value
                    PropertyHasChanged("jobdetailno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Cache for the related Jobdetails object, with the same serialization exclusions as the
        ''' other related objects.
        ''' </summary>
        Private _Jobdetail As melredor.Jobcard_.Jobdetails = Nothing
        <Newtonsoft.Json.JsonIgnore()>
        <IgnoreDataMember()>
        <Browsable(True)>
        Public Overridable ReadOnly Property Jobdetail As melredor.Jobcard_.Jobdetails
            Get
                ' Same access rule as the other related objects: Nothing without a key, lazy load
                ' in auto-load mode, otherwise an exception.
                If Not _jobdetailno.HasValue Then Return Nothing
                If _Jobdetail Is Nothing Then
                    If __AutoLoad Then
                        loadJobdetail(, )
                    Else
                        Throw New Exception("Attempted to access Jobdetail before calling loadJobdetail [JOBDETAILS]")
                    End If
                End If
                Return _Jobdetail
            End Get
        End Property
        ''' <summary>
        ''' Nothing for an empty job detail key, otherwise its decimal string.
        ''' </summary>
        Public ReadOnly Property jobdetailno_NiceID As String
            Get
                If Not jobdetailno.HasValue Then Return Nothing
                Return jobdetailno.ToString()
            End Get
        End Property
        Public Function isloadedJobdetail() As Boolean
            If _Jobdetail Is Nothing Then Return False
            Return True
        End Function
        Public Sub unloadJobdetail()
            _Jobdetail = Nothing
        End Sub
        ''' <summary>
        ''' Same fetch rules as the other load methods, applied to Jobdetails and _jobdetailno.
        ''' </summary>
        Public Sub loadJobdetail(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim ddx As MelreDorContext = _ddx
            If ddx Is Nothing Then
                If __AutoLoad Then Exit Sub
                Throw New Exception("_ddx DataContext not set - loadJobdetail")
            End If
            If Not _jobdetailno.HasValue Then
                _Jobdetail = Nothing
            Else
                If _Jobdetail Is Nothing OrElse reload OrElse (_Jobdetail IsNot Nothing AndAlso _Jobdetail.__primarykey <> _jobdetailno) Then
                    If cached Then
                        _Jobdetail = ddx.LoadCached(Of melredor.Jobcard_.Jobdetails)(_jobdetailno)
                    Else
                        _Jobdetail = ddx.Load(Of melredor.Jobcard_.Jobdetails)(_jobdetailno)
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' Keeps _Jobdetail and _jobdetailno in step and raises the jobdetailno notification under
        ''' the same rules as setOrder.
        ''' </summary>
        Public Sub setJobdetail(ByVal ob As melredor.Jobcard_.Jobdetails)
            Dim isChanged As Boolean
            If isloadedJobdetail() Then
                If Not Jobdetail Is ob Then
                    isChanged = True
                Else
                    isChanged = False
                End If
            Else
                isChanged = True
            End If
            _Jobdetail = ob
            If ob Is Nothing Then
                _jobdetailno = Nothing
            ElseIf _jobdetailno.HasValue AndAlso _jobdetailno = ob.__primarykey Then
                isChanged = False
            Else
                _jobdetailno = Convert.ToInt32(ob.__primarykey)
                isChanged = True
            End If
            If isChanged Then PropertyHasChanged("jobdetailno")
        End Sub

        ''' <summary>
        ''' Builds a fresh map from field name to CLR type on every call, used only as the field
        ''' list handed to SanitizeDictionary.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            ' The capacity is only an initial size; the dictionary grows to hold all twenty-six
            ' entries.
            Dim tmpfields As New Dictionary(Of String, Type)(20)
            tmpfields("orderdetailno") = GetType(Integer)
            tmpfields("description") = GetType(String)
            tmpfields("discount_amount") = GetType(Decimal)
            tmpfields("discount_perc") = GetType(Decimal)
            tmpfields("line_total_exc") = GetType(Decimal)
            tmpfields("line_total_inc") = GetType(Decimal)
            tmpfields("orderno") = GetType(System.Nullable(Of Integer))
            ' Besides the twenty column names, each related object's name (Order, Stock, Unit,
            ' Vat, Project, Jobdetail) is listed with the nullable integer type of its key.
            tmpfields("Order") = GetType(System.Nullable(Of Integer))
            tmpfields("quantity") = GetType(Decimal)
            tmpfields("quantity_arrived") = GetType(Decimal)
            tmpfields("quantity_cancelled") = GetType(Decimal)
            tmpfields("quantity_mainunit") = GetType(Decimal)
            tmpfields("stockno") = GetType(System.Nullable(Of Integer))
            tmpfields("Stock") = GetType(System.Nullable(Of Integer))
            tmpfields("unit_price_exc") = GetType(Decimal)
            tmpfields("unit_price_inc") = GetType(Decimal)
            tmpfields("unitno") = GetType(System.Nullable(Of Integer))
            tmpfields("Unit") = GetType(System.Nullable(Of Integer))
            tmpfields("vat_amount") = GetType(Decimal)
            tmpfields("vatno") = GetType(System.Nullable(Of Integer))
            tmpfields("Vat") = GetType(System.Nullable(Of Integer))
            tmpfields("projectno") = GetType(System.Nullable(Of Integer))
            tmpfields("Project") = GetType(System.Nullable(Of Integer))
            tmpfields("description_long") = GetType(String)
            tmpfields("jobdetailno") = GetType(System.Nullable(Of Integer))
            tmpfields("Jobdetail") = GetType(System.Nullable(Of Integer))
            Return tmpfields
        End Function
        ''' <summary>
        ''' Passes this entity's field map and the caller's dictionary to the base
        ''' SanitizeDictionary and returns whatever it produces.
        ''' </summary>
        Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return SanitizeDictionary(_Fields(), dict)
        End Function
        ''' <summary>
        ''' Writes backing fields directly from a dictionary, so no bounds, PropertyModify,
        ''' existence checks, cache clearing or notifications run. Keys that are missing leave their
        ''' fields as they were, so a partial dictionary updates only what it names.
        ''' </summary>
        Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            ' Sanitizing is opt-in and replaces dict with the result, so every lookup below reads
            ' the sanitized copy.
            If sanitize Then
                dict = _SanitizeDictionary(dict)
            End If
            ' Shared holder for each TryGetValue result; every block overwrites it before use.
            Dim tempObj As Object = Nothing
            If dict.TryGetValue("orderdetailno", tempObj) Then
                ' DBNull marks a database null. Assigning Nothing gives 0 for Integer and Decimal
                ' fields, Nothing for strings and an empty value for nullable keys.
                If tempObj Is DBNull.Value Then
                    _orderdetailno = Nothing
                Else
                    ' CInt turns a plain Nothing entry into 0 and throws on values it cannot
                    ' convert, so a bad dictionary can stop the load partway, with earlier fields
                    ' already written.
                    _orderdetailno = CInt(tempObj)
                End If
            End If
            If dict.TryGetValue("description", tempObj) Then
                If tempObj Is DBNull.Value Then
                    _description = Nothing
                Else
                    ' CStr keeps a plain Nothing entry as Nothing, matching what _ToDictionary
                    ' writes for an empty description.
                    _description = CStr(tempObj)
                End If
            End If
            If dict.TryGetValue("discount_amount", tempObj) Then
                If tempObj Is DBNull.Value Then
                    ' As with every decimal field here, values are taken as given, without the
                    ' precision and scale bounds the setters apply.
                    _discount_amount = Nothing
                Else
                    _discount_amount = CDec(tempObj)
                End If
            End If
            If dict.TryGetValue("discount_perc", tempObj) Then
                If tempObj Is DBNull.Value Then
                    _discount_perc = Nothing
                Else
                    _discount_perc = CDec(tempObj)
                End If
            End If
            If dict.TryGetValue("line_total_exc", tempObj) Then
                If tempObj Is DBNull.Value Then
                    _line_total_exc = Nothing
                Else
                    _line_total_exc = CDec(tempObj)
                End If
            End If
            If dict.TryGetValue("line_total_inc", tempObj) Then
                If tempObj Is DBNull.Value Then
                    _line_total_inc = Nothing
                Else
                    _line_total_inc = CDec(tempObj)
                End If
            End If
            ' Only the key is read. The cached _Order is not cleared, so loadOrder relies on its
            ' key-mismatch test to notice the change.
            If dict.TryGetValue("orderno", tempObj) Then
                If tempObj Is DBNull.Value Then
                    _orderno = Nothing
                Else
                    ' CType to a nullable integer maps a plain Nothing entry to an empty key. That
                    ' is how the Nothing values written by _ToDictionary for empty keys
                    ' round-trip.
                    _orderno = CType(tempObj, System.Nullable(Of Integer))
                End If
            End If
            If dict.TryGetValue("quantity", tempObj) Then
                If tempObj Is DBNull.Value Then
                    _quantity = Nothing
                Else
                    _quantity = CDec(tempObj)
                End If
            End If
            If dict.TryGetValue("quantity_arrived", tempObj) Then
                If tempObj Is DBNull.Value Then
                    _quantity_arrived = Nothing
                Else
                    _quantity_arrived = CDec(tempObj)
                End If
            End If
            If dict.TryGetValue("quantity_cancelled", tempObj) Then
                If tempObj Is DBNull.Value Then
                    _quantity_cancelled = Nothing
                Else
                    _quantity_cancelled = CDec(tempObj)
                End If
            End If
            If dict.TryGetValue("quantity_mainunit", tempObj) Then
                If tempObj Is DBNull.Value Then
                    _quantity_mainunit = Nothing
                Else
                    _quantity_mainunit = CDec(tempObj)
                End If
            End If
            ' Only the stockno key is read here; the "Stock" entry in the field map is never read
            ' back by this method.
            If dict.TryGetValue("stockno", tempObj) Then
                If tempObj Is DBNull.Value Then
                    _stockno = Nothing
                Else
                    _stockno = CType(tempObj, System.Nullable(Of Integer))
                End If
            End If
            If dict.TryGetValue("unit_price_exc", tempObj) Then
                If tempObj Is DBNull.Value Then
                    _unit_price_exc = Nothing
                Else
                    _unit_price_exc = CDec(tempObj)
                End If
            End If
            If dict.TryGetValue("unit_price_inc", tempObj) Then
                If tempObj Is DBNull.Value Then
                    _unit_price_inc = Nothing
                Else
                    _unit_price_inc = CDec(tempObj)
                End If
            End If
            If dict.TryGetValue("unitno", tempObj) Then
                If tempObj Is DBNull.Value Then
                    _unitno = Nothing
                Else
                    _unitno = CType(tempObj, System.Nullable(Of Integer))
                End If
            End If
            If dict.TryGetValue("vat_amount", tempObj) Then
                If tempObj Is DBNull.Value Then
                    _vat_amount = Nothing
                Else
                    _vat_amount = CDec(tempObj)
                End If
            End If
            If dict.TryGetValue("vatno", tempObj) Then
                If tempObj Is DBNull.Value Then
                    _vatno = Nothing
                Else
                    _vatno = CType(tempObj, System.Nullable(Of Integer))
                End If
            End If
            If dict.TryGetValue("projectno", tempObj) Then
                If tempObj Is DBNull.Value Then
                    _projectno = Nothing
                Else
                    _projectno = CType(tempObj, System.Nullable(Of Integer))
                End If
            End If
            If dict.TryGetValue("description_long", tempObj) Then
                If tempObj Is DBNull.Value Then
                    _description_long = Nothing
                Else
                    _description_long = CStr(tempObj)
                End If
            End If
            ' Last field read; the related-object names from the field map are never read here, so
            ' only keys restore relationships.
            If dict.TryGetValue("jobdetailno", tempObj) Then
                If tempObj Is DBNull.Value Then
                    _jobdetailno = Nothing
                Else
                    _jobdetailno = CType(tempObj, System.Nullable(Of Integer))
                End If
            End If
        End Sub
        ''' <summary>
        ''' Exports the twenty backing fields under the same names _FromDictionary reads, so the
        ''' output can be fed straight back in.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            ' Capacity 20 matches the number of entries written below.
            Dim dict As New Dictionary(Of String, Object)(20)
            dict("orderdetailno") = _orderdetailno
            dict("description") = _description
            dict("discount_amount") = _discount_amount
            dict("discount_perc") = _discount_perc
            dict("line_total_exc") = _line_total_exc
            dict("line_total_inc") = _line_total_inc
            ' Boxing a nullable integer with no value yields Nothing, so an empty key appears as a
            ' null entry rather than DBNull.
            dict("orderno") = _orderno
            dict("quantity") = _quantity
            dict("quantity_arrived") = _quantity_arrived
            dict("quantity_cancelled") = _quantity_cancelled
            dict("quantity_mainunit") = _quantity_mainunit
            dict("stockno") = _stockno
            dict("unit_price_exc") = _unit_price_exc
            dict("unit_price_inc") = _unit_price_inc
            dict("unitno") = _unitno
            dict("vat_amount") = _vat_amount
            dict("vatno") = _vatno
            dict("projectno") = _projectno
            dict("description_long") = _description_long
            dict("jobdetailno") = _jobdetailno
            Return dict
        End Function
        ''' <summary>
        ''' Fills fields from the current reader row, using colidx to map column names to ordinals;
        ''' columns absent from colidx are skipped and their fields left unchanged.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
            ' Reused as the out value of each TryGetValue, so every block reads the ordinal it
            ' just looked up.
            Dim idx As Integer = 0
            If colidx.TryGetValue("orderdetailno", idx) Then
                If reader.IsDBNull(idx) Then
                    _orderdetailno = Nothing
                Else
                    ' The typed getters read the column as the stated type; no conversion or
                    ' bounding is applied to integer columns.
                    _orderdetailno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("description", idx) Then
                If reader.IsDBNull(idx) Then
                    _description = Nothing
                Else
                    _description = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("discount_amount", idx) Then
                If reader.IsDBNull(idx) Then
                    _discount_amount = Nothing
                Else
                    ' Math.Min lowers a value above the precision 12, scale 2 bound to that bound;
                    ' values below the lower bound are kept as read.
                    _discount_amount = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("discount_perc", idx) Then
                If reader.IsDBNull(idx) Then
                    _discount_perc = Nothing
                Else
                    ' Capped with the scale 4 bound, matching the discount_perc setter.
                    _discount_perc = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 4))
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
            If colidx.TryGetValue("orderno", idx) Then
                If reader.IsDBNull(idx) Then
                    _orderno = Nothing
                Else
                    ' The key is stored without clearing _Order; loadOrder later compares keys and
                    ' fetches again if they differ.
                    _orderno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("quantity", idx) Then
                If reader.IsDBNull(idx) Then
                    _quantity = Nothing
                Else
                    ' Quantity columns use the precision 18, scale 6 cap, the same bound the
                    ' quantity setter applies.
                    _quantity = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(18, 6))
                End If
            End If
            If colidx.TryGetValue("quantity_arrived", idx) Then
                If reader.IsDBNull(idx) Then
                    _quantity_arrived = Nothing
                Else
                    _quantity_arrived = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(18, 6))
                End If
            End If
            If colidx.TryGetValue("quantity_cancelled", idx) Then
                If reader.IsDBNull(idx) Then
                    _quantity_cancelled = Nothing
                Else
                    _quantity_cancelled = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(18, 6))
                End If
            End If
            If colidx.TryGetValue("quantity_mainunit", idx) Then
                If reader.IsDBNull(idx) Then
                    _quantity_mainunit = Nothing
                Else
                    ' Capped with precision 12 and scale 2, matching its setter rather than the
                    ' other quantity fields.
                    _quantity_mainunit = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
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
            If colidx.TryGetValue("projectno", idx) Then
                If reader.IsDBNull(idx) Then
                    _projectno = Nothing
                Else
                    _projectno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("description_long", idx) Then
                If reader.IsDBNull(idx) Then
                    _description_long = Nothing
                Else
                    ' Long text is read in full; no length limit applies on this path or in its
                    ' setter.
                    _description_long = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("jobdetailno", idx) Then
                If reader.IsDBNull(idx) Then
                    _jobdetailno = Nothing
                Else
                    ' Job detail key read last; as with the other keys, the cached related object
                    ' is not cleared here.
                    _jobdetailno = reader.GetInt32(idx)
                End If
            End If
        End Sub


    End Class

End Namespace
