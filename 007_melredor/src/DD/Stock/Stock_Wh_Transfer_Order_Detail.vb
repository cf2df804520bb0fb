' Maps one row of STOCK_WH_TRANSFER_ORDER_DETAIL, keyed by orderdetailno, to typed properties:
' four nullable foreign keys (orderno, stockno, unitno, lotno), decimal quantities and cost, and
' text columns. Each setter normalizes its value (zero keys become Nothing, decimals are clamped,
' strings are truncated), passes it through PropertyModify and raises PropertyHasChanged only on a
' real change. Key setters can also check through the _ddx context that the target row exists.
' Each key has a cached related object that the loadX methods fetch through _ddx and the setX
' methods assign together with the key, and a key change discards it. _FromDictionary and
' _FromSQLReader write backing fields directly and skip all setter logic, while _ToDictionary
' exports the column values.
Imports System.Runtime.Serialization
Imports System.ComponentModel
Imports Newtonsoft.Json

Namespace DD.Stock
''' <summary>
''' Only members marked DataMember take part in data-contract serialization. The table name, the key
''' accessors and the four related-object properties carry IgnoreDataMember, and the related objects
''' also carry JsonIgnore, so a serialized row holds only key and column values.
''' </summary>
<Serializable()> _
<DataContract()> _
 Public Class Stock_Wh_Transfer_Order_Detail
    Inherits DDbase

    <IgnoreDataMember> _
    Public Overrides ReadOnly Property __table As String
        Get
            Return "STOCK_WH_TRANSFER_ORDER_DETAIL"
        End Get
    End Property

    ''' <summary>
    ''' Generic key accessor typed as Object. It reads and writes through the orderdetailno
    ''' property, so a write here goes through PropertyModify and raises the change notification
    ''' like a direct assignment. The Object value is converted to Integer implicitly.
    ''' </summary>
    <IgnoreDataMember> _
    Public Overrides Property __primarykey() As Object
        Get
            Return orderdetailno
        End Get
        Set(ByVal value As Object)
            orderdetailno = value
        End Set
    End Property

    <IgnoreDataMember> _
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "orderdetailno"
        End Get
    End Property

    ''' <summary>
    ''' Display form of the key: the plain text of orderdetailno, so key 42 gives "42". An unset key
    ''' of 0 gives "0", not Nothing.
    ''' </summary>
    Public ReadOnly Property orderdetailno_NiceID() As String
        Get
            Return orderdetailno.ToString
        End Get
    End Property
    ''' <summary>
    ''' Backing field of the row key. As a non-nullable Integer it starts at 0, and its setter does
    ''' not map 0 to Nothing the way the foreign-key setters do.
    ''' </summary>
    Dim _orderdetailno As Integer
    <DataMember> _
    Public Overridable Property orderdetailno() As Integer
        Get
            Return _orderdetailno
        End Get
        Set(ByVal value As Integer)


            Dim changed As Boolean = False
            ' The value returned by PropertyModify replaces the incoming value, so whatever it
            ' returns is what gets compared and stored.
            value = PropertyModify("orderdetailno", value)


            ' Only a real difference stores and notifies. Assigning the current value again raises
            ' no PropertyHasChanged.
            If _orderdetailno <> value Then
                changed = True
            End If

            If changed Then
                _orderdetailno = value
                PropertyHasChanged("orderdetailno")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Nullable foreign key to STOCK_WH_TRANSFER_ORDER. Nothing means the row has no order, and the
    ''' cached _Order object is tied to this value.
    ''' </summary>
    Dim _orderno As Integer?
    <DataMember> _
    Public Overridable Property orderno() As Integer?
        Get
            Return _orderno
        End Get
        Set(ByVal value As Integer?)

            ' A zero key is treated as no key, so setting 0 stores Nothing. When value is already
            ' Nothing the comparison yields Nothing rather than True, and the line does nothing.
            If value = 0 Then value = Nothing
            Dim changed As Boolean = False
            value = PropertyModify("orderno", value)


            ' Nullable-aware comparison: Nothing against Nothing is no change, Nothing against 5
            ' is a change, and 5 against 5 uses Equals and is no change.
            If value Is Nothing Then
                If _orderno IsNot Nothing Then changed = True
            Else
                If Not value.Equals(_orderno) Then changed = True
            End If

            If changed Then
                ' The existence query runs only when a context is attached, the new value is not
                ' Nothing, the context is not loading and __checkForeignExists is set. The
                ' parenthesised part uses the non-short-circuit And, so both of its operands are
                ' evaluated. Clearing the key to Nothing never queries the database.
                If Not _ddx Is Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Stock.Stock_Wh_Transfer_Order)(value) Then
                    ' Throwing here leaves _orderno and _Order untouched, so a failed assignment
                    ' keeps the previous key and cached object.
                    Throw New DatabaseNotFoundException(String.Format("STOCK_WH_TRANSFER_ORDER #{0} Does Not Exist In Database [Stock_Wh_Transfer_Order_Detail]", value))
                End If


                ' The cached object belongs to the old key, so it is dropped before the new key is
                ' stored. The next read of Order then loads again for the new key.
                _Order = Nothing


                _orderno = value
                PropertyHasChanged("orderno")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Cache for the related order row. loadOrder and setOrder fill it, and the orderno setter and
    ''' unloadOrder clear it. The dictionary and reader loaders write _orderno without clearing it,
    ''' which is why loadOrder compares keys.
    ''' </summary>
    Dim _Order As melredor.Stock.Stock_Wh_Transfer_Order = Nothing
    ''' <summary>
    ''' Property to hold the data associated with orderno. Must call .loadOrder to populate
    ''' </summary>
    <Browsable(True)> _
    <IgnoreDataMember> _
    <JsonIgnore()> _
    Public Overridable ReadOnly Property Order() As melredor.Stock.Stock_Wh_Transfer_Order
        Get
            ' With no key the property returns Nothing at once, before any load attempt or
            ' exception.
            If _orderno Is Nothing Then Return Nothing
            If _Order Is Nothing Then
                ' In auto-load mode the first read triggers loadOrder. If no context is attached,
                ' loadOrder exits quietly and this property returns Nothing instead of throwing.
                If __AutoLoad Then
                    loadOrder()

                Else
                    ' Without auto-loading, callers must call loadOrder or setOrder before reading
                    ' Order whenever a key is set.
                    Throw New Exception("Attempted to access Order before calling loadOrder [STOCK_WH_TRANSFER_ORDER]")
                End If
            End If
            Return _Order
        End Get
    End Property

    ''' <summary>
    ''' Reads through the orderno property: it returns Nothing when there is no key and the key's
    ''' text otherwise, e.g. "17".
    ''' </summary>
    Public ReadOnly Property orderno_NiceID() As String
        Get
            If orderno Is Nothing Then Return Nothing
            Return orderno.ToString
        End Get
    End Property

    ''' <summary>
    ''' Determines if the associated object has been loaded
    ''' </summary>
    ''' <returns></returns>
    Public Function isloadedOrder() As Boolean
        ' Reports only whether an object is cached, not whether it matches the current orderno.
        If _Order Is Nothing Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Drops the cached object but keeps orderno. A later read of Order then reloads it in
    ''' auto-load mode, or throws otherwise.
    ''' </summary>
    Public Sub unloadOrder()
        _Order = Nothing
    End Sub

    ''' <summary>
    '''  loads the asscociated object into the Order property
    ''' </summary>
    ''' <param name="reload">Specifies if the object should be refreshed if already loaded</param>
    Public Sub loadOrder(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)

        Dim ddx As MelreDorContext = _ddx
        ' A missing context is tolerated silently only in auto-load mode, which is the mode in
        ' which the Order getter calls this method.
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadOrder")
            End If
        End If

        ' No key means no related object, so any previously cached object is cleared.
        If _orderno Is Nothing Then
            _Order = Nothing
            Exit Sub
        End If

        ' Loads when nothing is cached, when reload is requested, or when the cached object's key
        ' differs from _orderno. For example, a cached order with key 5 while _orderno is 7 after
        ' a reader load triggers a fetch. Otherwise the cached object is kept without a database
        ' call.
        If _Order Is Nothing OrElse reload OrElse _Order.__primarykey <> _orderno Then

            ' The cached flag chooses between the context's LoadCached and Load for the same key.
            If cached Then
                _Order = ddx.LoadCached(Of melredor.Stock.Stock_Wh_Transfer_Order)(_orderno)
            Else
                _Order = ddx.Load(Of melredor.Stock.Stock_Wh_Transfer_Order)(_orderno)
            End If


        End If



    End Sub

    ''' <summary>
    ''' Assigns the related object and the foreign key together. Unlike the orderno setter, it
    ''' applies neither PropertyModify nor the existence check. The key comes from the object's
    ''' __primarykey.
    ''' </summary>
    Public Sub setOrder(ob As melredor.Stock.Stock_Wh_Transfer_Order)


        Dim changed As Boolean
        ' First estimate of change: false only when an object is already cached and the same
        ' instance is passed again. The comparison reads the Order getter, which returns Nothing
        ' while _orderno is Nothing.
        If isloadedOrder() Then
            If Order Is ob Then
                changed = False
            Else
                changed = True
            End If
        Else
            changed = True
        End If

        _Order = ob
        ' Passing Nothing clears both object and key, and the notification then depends only on
        ' the first estimate. So clearing an unloaded row still notifies even if the key was
        ' already Nothing.
        If ob Is Nothing Then
            _orderno = Nothing
        Else


            ' A key match overrides the first estimate: a different instance with the same key,
            ' e.g. key 5 replacing a cached object with key 5, raises no notification. A new key
            ' is converted with Convert.ToInt32 and always notifies.
            If _orderno IsNot Nothing AndAlso _orderno = ob.__primarykey Then
                changed = False
            Else
                _orderno = Convert.ToInt32(ob.__primarykey)
                changed = True
            End If


        End If


        ' The notification uses the column name orderno, not Order, which matches what the orderno
        ' setter raises.
        If changed Then PropertyHasChanged("orderno")

    End Sub


    ''' <summary>
    ''' Nullable foreign key to STMASTER, handled like orderno: 0 becomes Nothing, a new non-null
    ''' key is checked for existence, and the cached _Stock is dropped.
    ''' </summary>
    Dim _stockno As Integer?
    <DataMember> _
    Public Overridable Property stockno() As Integer?
        Get
            Return _stockno
        End Get
        Set(ByVal value As Integer?)

            If value = 0 Then value = Nothing
            Dim changed As Boolean = False
            value = PropertyModify("stockno", value)


            If value Is Nothing Then
                If _stockno IsNot Nothing Then changed = True
            Else
                If Not value.Equals(_stockno) Then changed = True
            End If

            If changed Then
                ' Same guarded existence check as for orderno, here against Stmaster. A missing
                ' row raises DatabaseNotFoundException naming STMASTER and leaves stockno
                ' unchanged.
                If Not _ddx Is Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Stock.Stmaster)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("STMASTER #{0} Does Not Exist In Database [Stock_Wh_Transfer_Order_Detail]", value))
                End If


                _Stock = Nothing


                _stockno = value
                PropertyHasChanged("stockno")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Cache for the Stmaster row of stockno. Only loadStock and setStock fill it, and the stockno
    ''' setter and unloadStock clear it.
    ''' </summary>
    Dim _Stock As melredor.Stock.Stmaster = Nothing
    ''' <summary>
    ''' Property to hold the data associated with stockno. Must call .loadStock to populate
    ''' </summary>
    <JsonIgnore()> _
    <Browsable(True)> _
    <IgnoreDataMember> _
    Public Overridable ReadOnly Property Stock() As melredor.Stock.Stmaster
        Get
            If _stockno Is Nothing Then Return Nothing
            If _Stock Is Nothing Then
                ' Auto-load path. With no context attached, this returns Nothing silently.
                If __AutoLoad Then
                    loadStock()

                Else
                    Throw New Exception("Attempted to access Stock before calling loadStock [STMASTER]")
                End If
            End If
            Return _Stock
        End Get
    End Property

    Public ReadOnly Property stockno_NiceID() As String
        Get
            If stockno Is Nothing Then Return Nothing
            Return stockno.ToString
        End Get
    End Property

    ''' <summary>
    ''' Determines if the associated object has been loaded
    ''' </summary>
    ''' <returns></returns>
    Public Function isloadedStock() As Boolean
        If _Stock Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadStock()
        _Stock = Nothing
    End Sub

    ''' <summary>
    '''  loads the asscociated object into the Stock property
    ''' </summary>
    ''' <param name="reload">Specifies if the object should be refreshed if already loaded</param>
    Public Sub loadStock(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)

        Dim ddx As MelreDorContext = _ddx
        ' The context check comes before the key check, so outside auto-load mode a missing
        ' context throws even when stockno is Nothing.
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadStock")
            End If
        End If

        If _stockno Is Nothing Then
            _Stock = Nothing
            Exit Sub
        End If

        ' Same reload test as for Order: the cached Stmaster is reused only while its key equals
        ' _stockno and reload is false.
        If _Stock Is Nothing OrElse reload OrElse _Stock.__primarykey <> _stockno Then

            If cached Then
                _Stock = ddx.LoadCached(Of melredor.Stock.Stmaster)(_stockno)
            Else
                _Stock = ddx.Load(Of melredor.Stock.Stmaster)(_stockno)
            End If


        End If



    End Sub

    ''' <summary>
    ''' Follows setOrder: passing the same instance or an object with the same key gives no
    ''' notification, and Nothing clears the key. PropertyModify and the existence check are not
    ''' applied.
    ''' </summary>
    Public Sub setStock(ob As melredor.Stock.Stmaster)


        Dim changed As Boolean
        If isloadedStock() Then
            If Stock Is ob Then
                changed = False
            Else
                changed = True
            End If
        Else
            changed = True
        End If

        _Stock = ob
        If ob Is Nothing Then
            _stockno = Nothing
        Else


            If _stockno IsNot Nothing AndAlso _stockno = ob.__primarykey Then
                changed = False
            Else
                _stockno = Convert.ToInt32(ob.__primarykey)
                changed = True
            End If


        End If


        If changed Then PropertyHasChanged("stockno")

    End Sub


    ''' <summary>
    ''' Nullable foreign key to STOCK_UNIT_PRICE. The related property is named Unit, but the
    ''' notification is still raised under unitno.
    ''' </summary>
    Dim _unitno As Integer?
    <DataMember> _
    Public Overridable Property unitno() As Integer?
        Get
            Return _unitno
        End Get
        Set(ByVal value As Integer?)

            If value = 0 Then value = Nothing
            Dim changed As Boolean = False
            value = PropertyModify("unitno", value)


            If value Is Nothing Then
                If _unitno IsNot Nothing Then changed = True
            Else
                If Not value.Equals(_unitno) Then changed = True
            End If

            If changed Then
                ' Existence check against Stock_Unit_Price. It is skipped while the context is
                ' loading or when __checkForeignExists is off.
                If Not _ddx Is Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Stock.Stock_Unit_Price)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("STOCK_UNIT_PRICE #{0} Does Not Exist In Database [Stock_Wh_Transfer_Order_Detail]", value))
                End If


                _Unit = Nothing


                _unitno = value
                PropertyHasChanged("unitno")
            End If

        End Set
    End Property

    Dim _Unit As melredor.Stock.Stock_Unit_Price = Nothing
    ''' <summary>
    ''' Property to hold the data associated with unitno. Must call .loadUnit to populate
    ''' </summary>
    <Browsable(True)> _
    <IgnoreDataMember> _
    <JsonIgnore()> _
    Public Overridable ReadOnly Property Unit() As melredor.Stock.Stock_Unit_Price
        Get
            If _unitno Is Nothing Then Return Nothing
            If _Unit Is Nothing Then
                ' As with Order and Stock, auto-loading makes the first read fetch the price row,
                ' and a missing context yields Nothing.
                If __AutoLoad Then
                    loadUnit()

                Else
                    Throw New Exception("Attempted to access Unit before calling loadUnit [STOCK_UNIT_PRICE]")
                End If
            End If
            Return _Unit
        End Get
    End Property

    Public ReadOnly Property unitno_NiceID() As String
        Get
            If unitno Is Nothing Then Return Nothing
            Return unitno.ToString
        End Get
    End Property

    ''' <summary>
    ''' Determines if the associated object has been loaded
    ''' </summary>
    ''' <returns></returns>
    Public Function isloadedUnit() As Boolean
        If _Unit Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadUnit()
        _Unit = Nothing
    End Sub

    ''' <summary>
    '''  loads the asscociated object into the Unit property
    ''' </summary>
    ''' <param name="reload">Specifies if the object should be refreshed if already loaded</param>
    Public Sub loadUnit(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)

        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadUnit")
            End If
        End If

        If _unitno Is Nothing Then
            _Unit = Nothing
            Exit Sub
        End If

        ' Same cache test as the other relations. Passing cached as True routes the fetch through
        ' LoadCached.
        If _Unit Is Nothing OrElse reload OrElse _Unit.__primarykey <> _unitno Then

            If cached Then
                _Unit = ddx.LoadCached(Of melredor.Stock.Stock_Unit_Price)(_unitno)
            Else
                _Unit = ddx.Load(Of melredor.Stock.Stock_Unit_Price)(_unitno)
            End If


        End If



    End Sub

    ''' <summary>
    ''' Same change rules as setOrder. A new object's key is converted with Convert.ToInt32 into
    ''' unitno.
    ''' </summary>
    Public Sub setUnit(ob As melredor.Stock.Stock_Unit_Price)


        Dim changed As Boolean
        If isloadedUnit() Then
            If Unit Is ob Then
                changed = False
            Else
                changed = True
            End If
        Else
            changed = True
        End If

        _Unit = ob
        If ob Is Nothing Then
            _unitno = Nothing
        Else


            If _unitno IsNot Nothing AndAlso _unitno = ob.__primarykey Then
                changed = False
            Else
                _unitno = Convert.ToInt32(ob.__primarykey)
                changed = True
            End If


        End If


        If changed Then PropertyHasChanged("unitno")

    End Sub


    ''' <summary>
    ''' Decimal quantity kept within the bounds that MaxValuePrecisionScale and
    ''' MinValuePrecisionScale give for precision 18 and scale 6.
    ''' </summary>
    Dim _quantity_sent As Decimal
    <DataMember> _
    Public Overridable Property quantity_sent() As Decimal
        Get
            Return _quantity_sent
        End Get
        Set(ByVal value As Decimal)

            Dim changed As Boolean = False
            ' Out-of-range values are clamped to the nearer bound, except while the attached
            ' context is loading, when they are stored as given.
            If value > MaxValuePrecisionScale(18, 6) Then

                ' With no context at all, clamping always applies.
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MaxValuePrecisionScale(18, 6)
                End If
            End If
            If value < MinValuePrecisionScale(18, 6) Then

                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MinValuePrecisionScale(18, 6)
                End If
            End If

            ' Clamping happens before PropertyModify, so that function sees the clamped value and
            ' its result is not clamped again.
            value = PropertyModify("quantity_sent", value)


            ' The comparison happens after clamping, so setting the same too-large value twice
            ' notifies only the first time, since both clamp to the same bound.
            If _quantity_sent <> value Then
                changed = True
            End If

            If changed Then
                _quantity_sent = value
                PropertyHasChanged("quantity_sent")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Same bounds and clamping as quantity_sent.
    ''' </summary>
    Dim _quantity_received As Decimal
    <DataMember> _
    Public Overridable Property quantity_received() As Decimal
        Get
            Return _quantity_received
        End Get
        Set(ByVal value As Decimal)

            Dim changed As Boolean = False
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

            value = PropertyModify("quantity_received", value)


            If _quantity_received <> value Then
                changed = True
            End If

            If changed Then
                _quantity_received = value
                PropertyHasChanged("quantity_received")
            End If

        End Set
    End Property

    Dim _stcode As String
    <DataMember> _
    Public Overridable Property stcode() As String
        Get
            Return _stcode
        End Get
        Set(ByVal value As String)

            Dim changed As Boolean = False
            ' Strings over 255 characters are cut to their first 255. The cut itself sets changed,
            ' so a notification is raised even when the cut text equals the stored value.
            If Not value Is Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                changed = True
            End If
            value = PropertyModify("stcode", value)


            ' Nothing differs from a stored string but not from a stored Nothing. String.Equals is
            ' ordinal, so case differences count as changes.
            If value Is Nothing Then
                If _stcode IsNot Nothing Then changed = True
            Else
                If Not value.Equals(_stcode) Then changed = True
            End If

            If changed Then
                _stcode = value
                PropertyHasChanged("stcode")
            End If

        End Set
    End Property

    Dim _description As String
    <DataMember> _
    Public Overridable Property description() As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)

            Dim changed As Boolean = False
            ' description has a 150-character limit, shorter than the 255 of the other text
            ' columns. A 200-character description keeps characters 0 to 149.
            If Not value Is Nothing AndAlso value.Length > 150 Then
                value = value.Substring(0, 150)
                changed = True
            End If
            value = PropertyModify("description", value)


            If value Is Nothing Then
                If _description IsNot Nothing Then changed = True
            Else
                If Not value.Equals(_description) Then changed = True
            End If

            If changed Then
                _description = value
                PropertyHasChanged("description")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Cost price is bounded for precision 12 and scale 2, narrower than the quantity columns, with
    ''' the same loading exception.
    ''' </summary>
    Dim _costprice As Decimal
    <DataMember> _
    Public Overridable Property costprice() As Decimal
        Get
            Return _costprice
        End Get
        Set(ByVal value As Decimal)

            Dim changed As Boolean = False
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

            value = PropertyModify("costprice", value)


            If _costprice <> value Then
                changed = True
            End If

            If changed Then
                _costprice = value
                PropertyHasChanged("costprice")
            End If

        End Set
    End Property

    Dim _lot_reference As String
    <DataMember> _
    Public Overridable Property lot_reference() As String
        Get
            Return _lot_reference
        End Get
        Set(ByVal value As String)

            Dim changed As Boolean = False
            ' lot_reference is free text limited to 255 characters. It is independent of lotno,
            ' and setting one does not change the other.
            If Not value Is Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                changed = True
            End If
            value = PropertyModify("lot_reference", value)


            If value Is Nothing Then
                If _lot_reference IsNot Nothing Then changed = True
            Else
                If Not value.Equals(_lot_reference) Then changed = True
            End If

            If changed Then
                _lot_reference = value
                PropertyHasChanged("lot_reference")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Nullable foreign key to STOCK_LOT, with the same zero-to-Nothing rule, existence check and
    ''' cache reset as the other keys.
    ''' </summary>
    Dim _lotno As Integer?
    <DataMember> _
    Public Overridable Property lotno() As Integer?
        Get
            Return _lotno
        End Get
        Set(ByVal value As Integer?)

            If value = 0 Then value = Nothing
            Dim changed As Boolean = False
            value = PropertyModify("lotno", value)


            If value Is Nothing Then
                If _lotno IsNot Nothing Then changed = True
            Else
                If Not value.Equals(_lotno) Then changed = True
            End If

            If changed Then
                If Not _ddx Is Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Stock.Stock_Lot)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("STOCK_LOT #{0} Does Not Exist In Database [Stock_Wh_Transfer_Order_Detail]", value))
                End If


                ' Dropping _Lot here keeps the Lot property from returning the lot of the previous
                ' key.
                _Lot = Nothing


                _lotno = value
                PropertyHasChanged("lotno")
            End If

        End Set
    End Property

    Dim _Lot As melredor.Stock.Stock_Lot = Nothing
    ''' <summary>
    ''' Property to hold the data associated with lotno. Must call .loadLot to populate
    ''' </summary>
    <Browsable(True)> _
    <JsonIgnore()> _
    <IgnoreDataMember> _
    Public Overridable ReadOnly Property Lot() As melredor.Stock.Stock_Lot
        Get
            If _lotno Is Nothing Then Return Nothing
            If _Lot Is Nothing Then
                ' In auto-load mode a read loads the lot lazily. Otherwise it throws until loadLot
                ' or setLot has run.
                If __AutoLoad Then
                    loadLot()

                Else
                    Throw New Exception("Attempted to access Lot before calling loadLot [STOCK_LOT]")
                End If
            End If
            Return _Lot
        End Get
    End Property

    Public ReadOnly Property lotno_NiceID() As String
        Get
            If lotno Is Nothing Then Return Nothing
            Return lotno.ToString
        End Get
    End Property

    ''' <summary>
    ''' Determines if the associated object has been loaded
    ''' </summary>
    ''' <returns></returns>
    Public Function isloadedLot() As Boolean
        If _Lot Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadLot()
        _Lot = Nothing
    End Sub

    ''' <summary>
    '''  loads the asscociated object into the Lot property
    ''' </summary>
    ''' <param name="reload">Specifies if the object should be refreshed if already loaded</param>
    Public Sub loadLot(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)

        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadLot")
            End If
        End If

        If _lotno Is Nothing Then
            _Lot = Nothing
            Exit Sub
        End If

        ' The cached lot is reused only while its key still equals _lotno and reload is false.
        If _Lot Is Nothing OrElse reload OrElse _Lot.__primarykey <> _lotno Then

            If cached Then
                _Lot = ddx.LoadCached(Of melredor.Stock.Stock_Lot)(_lotno)
            Else
                _Lot = ddx.Load(Of melredor.Stock.Stock_Lot)(_lotno)
            End If


        End If



    End Sub

    ''' <summary>
    ''' Same change rules as the other setX methods. A same-key object replaces the cache without
    ''' notifying.
    ''' </summary>
    Public Sub setLot(ob As melredor.Stock.Stock_Lot)


        Dim changed As Boolean
        If isloadedLot() Then
            If Lot Is ob Then
                changed = False
            Else
                changed = True
            End If
        Else
            changed = True
        End If

        _Lot = ob
        If ob Is Nothing Then
            _lotno = Nothing
        Else


            If _lotno IsNot Nothing AndAlso _lotno = ob.__primarykey Then
                changed = False
            Else
                _lotno = Convert.ToInt32(ob.__primarykey)
                changed = True
            End If


        End If


        If changed Then PropertyHasChanged("lotno")

    End Sub


    ''' <summary>
    ''' Requested quantity with the same 18/6 bounds. Nothing in this class compares the requested,
    ''' sent and received quantities with each other.
    ''' </summary>
    Dim _quantity_requested As Decimal
    <DataMember> _
    Public Overridable Property quantity_requested() As Decimal
        Get
            Return _quantity_requested
        End Get
        Set(ByVal value As Decimal)

            Dim changed As Boolean = False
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

            value = PropertyModify("quantity_requested", value)


            If _quantity_requested <> value Then
                changed = True
            End If

            If changed Then
                _quantity_requested = value
                PropertyHasChanged("quantity_requested")
            End If

        End Set
    End Property

    ''' <summary>
    ''' note is limited to 255 characters, with the same truncation and notification rule as stcode.
    ''' </summary>
    Dim _note As String
    <DataMember> _
    Public Overridable Property note() As String
        Get
            Return _note
        End Get
        Set(ByVal value As String)

            Dim changed As Boolean = False
            If Not value Is Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                changed = True
            End If
            value = PropertyModify("note", value)


            If value Is Nothing Then
                If _note IsNot Nothing Then changed = True
            Else
                If Not value.Equals(_note) Then changed = True
            End If

            If changed Then
                _note = value
                PropertyHasChanged("note")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Name-to-type map passed to SanitizeDictionary. Besides the thirteen column names, it lists
    ''' the related-object names Order, Stock, Unit and Lot with Integer?, the type of their key
    ''' columns. A new dictionary is built on every call.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim d As New Dictionary(Of String, Type)(13)
        d.Add("orderdetailno", GetType(Integer))
        d.Add("orderno", GetType(Integer?))
        d.Add("Order", GetType(Integer?))
        d.Add("stockno", GetType(Integer?))
        d.Add("Stock", GetType(Integer?))
        d.Add("unitno", GetType(Integer?))
        d.Add("Unit", GetType(Integer?))
        d.Add("quantity_sent", GetType(Decimal))
        d.Add("quantity_received", GetType(Decimal))
        d.Add("stcode", GetType(String))
        d.Add("description", GetType(String))
        d.Add("costprice", GetType(Decimal))
        d.Add("lot_reference", GetType(String))
        d.Add("lotno", GetType(Integer?))
        d.Add("Lot", GetType(Integer?))
        d.Add("quantity_requested", GetType(Decimal))
        d.Add("note", GetType(String))

        Return d
    End Function

    ''' <summary>
    ''' Passes the field map from _Fields and the given dictionary to SanitizeDictionary and returns
    ''' its result.
    ''' </summary>
    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields(), dict)
    End Function


    ''' <summary>
    ''' Fills backing fields from a name-to-value dictionary, bypassing the setters. No
    ''' PropertyModify, clamping, truncation, existence check or notification is applied. Cached
    ''' related objects are kept, and the loadX methods later detect any key mismatch.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)


        ' Sanitizing is opt-in. Without it, each value is assigned as given.
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim v As Object = Nothing
        ' An absent key leaves its field unchanged, so a partial dictionary updates only the
        ' listed columns.
        If dict.TryGetValue("orderdetailno", v) Then
            ' DBNull maps to Nothing, which means 0 for the Integer and Decimal fields and no key
            ' for the nullable keys.
            If v Is DBNull.Value Then
                _orderdetailno = Nothing
            Else
                ' The Object is converted by Visual Basic's implicit conversion on assignment. A
                ' value that cannot convert, such as non-numeric text for a numeric field, throws
                ' here.
                _orderdetailno = v
            End If
        End If
        If dict.TryGetValue("orderno", v) Then
            If v Is DBNull.Value Then
                _orderno = Nothing
            Else
                _orderno = v
            End If
        End If
        If dict.TryGetValue("stockno", v) Then
            If v Is DBNull.Value Then
                _stockno = Nothing
            Else
                _stockno = v
            End If
        End If
        If dict.TryGetValue("unitno", v) Then
            If v Is DBNull.Value Then
                _unitno = Nothing
            Else
                _unitno = v
            End If
        End If
        If dict.TryGetValue("quantity_sent", v) Then
            If v Is DBNull.Value Then
                _quantity_sent = Nothing
            Else
                _quantity_sent = v
            End If
        End If
        If dict.TryGetValue("quantity_received", v) Then
            If v Is DBNull.Value Then
                _quantity_received = Nothing
            Else
                _quantity_received = v
            End If
        End If
        If dict.TryGetValue("stcode", v) Then
            If v Is DBNull.Value Then
                _stcode = Nothing
            Else
                _stcode = v
            End If
        End If
        If dict.TryGetValue("description", v) Then
            If v Is DBNull.Value Then
                _description = Nothing
            Else
                _description = v
            End If
        End If
        If dict.TryGetValue("costprice", v) Then
            If v Is DBNull.Value Then
                _costprice = Nothing
            Else
                _costprice = v
            End If
        End If
        If dict.TryGetValue("lot_reference", v) Then
            If v Is DBNull.Value Then
                _lot_reference = Nothing
            Else
                _lot_reference = v
            End If
        End If
        If dict.TryGetValue("lotno", v) Then
            If v Is DBNull.Value Then
                _lotno = Nothing
            Else
                _lotno = v
            End If
        End If
        If dict.TryGetValue("quantity_requested", v) Then
            If v Is DBNull.Value Then
                _quantity_requested = Nothing
            Else
                _quantity_requested = v
            End If
        End If
        If dict.TryGetValue("note", v) Then
            If v Is DBNull.Value Then
                _note = Nothing
            Else
                _note = v
            End If
        End If
    End Sub

    ''' <summary>
    ''' Exports the thirteen column values under the same keys _FromDictionary reads. Related
    ''' objects are not included, and unset nullable keys appear as Nothing rather than DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim d As New Dictionary(Of String, Object)(13)
        d.Add("orderdetailno", _orderdetailno)
        d.Add("orderno", _orderno)
        d.Add("stockno", _stockno)
        d.Add("unitno", _unitno)
        d.Add("quantity_sent", _quantity_sent)
        d.Add("quantity_received", _quantity_received)
        d.Add("stcode", _stcode)
        d.Add("description", _description)
        d.Add("costprice", _costprice)
        d.Add("lot_reference", _lot_reference)
        d.Add("lotno", _lotno)
        d.Add("quantity_requested", _quantity_requested)
        d.Add("note", _note)

        Return d
    End Function

    ''' <summary>
    ''' Fills fields from the current row of a data reader, with colidx mapping column names to
    ''' ordinals. Columns missing from colidx are left unchanged, so a query selecting only some
    ''' columns fills only those. Like _FromDictionary, it bypasses the setters and their checks.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim idx As Integer = 0
        If colidx.TryGetValue("orderdetailno", idx) Then
            ' A database NULL becomes Nothing, which for the non-nullable orderdetailno means 0.
            If reader.IsDBNull(idx) Then
                _orderdetailno = Nothing
            Else
                _orderdetailno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("orderno", idx) Then
            If reader.IsDBNull(idx) Then
                _orderno = Nothing
            Else
                _orderno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("stockno", idx) Then
            If reader.IsDBNull(idx) Then
                _stockno = Nothing
            Else
                _stockno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("unitno", idx) Then
            If reader.IsDBNull(idx) Then
                _unitno = Nothing
            Else
                _unitno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("quantity_sent", idx) Then
            If reader.IsDBNull(idx) Then
                _quantity_sent = Nothing
            Else
                ' Decimals read here are capped only at the upper bound: a value above
                ' MaxValuePrecisionScale(18, 6) is reduced to it, while values below the lower
                ' bound are kept.
                _quantity_sent = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(18, 6))
            End If
        End If
        If colidx.TryGetValue("quantity_received", idx) Then
            If reader.IsDBNull(idx) Then
                _quantity_received = Nothing
            Else
                _quantity_received = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(18, 6))
            End If
        End If
        If colidx.TryGetValue("stcode", idx) Then
            If reader.IsDBNull(idx) Then
                _stcode = Nothing
            Else
                ' Strings are read in full, without the 255-character cut that the stcode setter
                ' applies.
                _stcode = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("description", idx) Then
            If reader.IsDBNull(idx) Then
                _description = Nothing
            Else
                ' description is also read without the setter's 150-character limit.
                _description = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("costprice", idx) Then
            If reader.IsDBNull(idx) Then
                _costprice = Nothing
            Else
                ' costprice uses the narrower 12/2 upper bound, matching its setter.
                _costprice = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("lot_reference", idx) Then
            If reader.IsDBNull(idx) Then
                _lot_reference = Nothing
            Else
                _lot_reference = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("lotno", idx) Then
            If reader.IsDBNull(idx) Then
                _lotno = Nothing
            Else
                ' lotno is read as stored, so a 0 in the column stays 0 here, whereas the setter
                ' would turn it into Nothing.
                _lotno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("quantity_requested", idx) Then
            If reader.IsDBNull(idx) Then
                _quantity_requested = Nothing
            Else
                _quantity_requested = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(18, 6))
            End If
        End If
        If colidx.TryGetValue("note", idx) Then
            If reader.IsDBNull(idx) Then
                _note = Nothing
            Else
                _note = reader.GetString(idx)
            End If
        End If
    End Sub

End Class
End Namespace
