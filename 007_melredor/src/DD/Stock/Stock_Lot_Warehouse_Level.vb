' Represents one row of the STOCK_LOT_WAREHOUSE_LEVEL table as a change-tracked object. The row
' holds an integer key, four nullable foreign keys to stock, unit price, lot and warehouse
' records, three decimal quantities and a modification timestamp. Each writable property passes
' its value through the base class's PropertyModify, stores it only when it differs, and then
' reports the change with PropertyHasChanged. Each foreign key has a linked object that is cleared
' whenever the key changes. That object is fetched through the _ddx context by the matching load
' method, or on first read when __AutoLoad is set. Rows come in through _FromSQLReader or
' _FromDictionary and go out through _ToDictionary, and all three work on the backing fields
' directly rather than through the setters.
Option Explicit On
Option Strict Off

Imports System.ComponentModel
Imports System.Data
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

Namespace DD.Stock

    ''' <summary>
    ''' Marked Serializable and DataContract, so only members carrying DataMember take part in
    ''' contract serialization. The key metadata overrides and the linked-object properties are
    ''' excluded with IgnoreDataMember, and the _NiceID properties have no DataMember at all.
    ''' </summary>
    <Serializable()> <DataContract()> Public Class Stock_Lot_Warehouse_Level
        Inherits DDbase

        ''' <summary>
        ''' Overrides the base table name with a constant, so every instance reports the same table.
        ''' </summary>
        <IgnoreDataMember()> Public Overrides ReadOnly Property __table As String
            Get
                Return "STOCK_LOT_WAREHOUSE_LEVEL"
            End Get
        End Property

        ''' <summary>
        ''' Gives access to the key for code that only knows the base type. The setter goes through
        ''' the typed lotwarehouselevelno property, so under Option Strict Off an Object such as a
        ''' boxed Integer is converted implicitly. PropertyModify and change notification still run
        ''' on that path.
        ''' </summary>
        <IgnoreDataMember()> Public Overrides Property __primarykey As Object
            Get
                Return lotwarehouselevelno
            End Get
            Set(value As Object)
                lotwarehouselevelno = value
            End Set
        End Property

        ''' <summary>
        ''' Column name of the key. It is the same string used as the dictionary key and reader
        ''' column name for _lotwarehouselevelno in _FromDictionary, _ToDictionary and
        ''' _FromSQLReader.
        ''' </summary>
        <IgnoreDataMember()> Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return "lotwarehouselevelno"
            End Get
        End Property

        '________GLOBAL MEMBER VARIABLES______________
        Public ReadOnly Property lotwarehouselevelno_NiceID As String
            Get
                ' Returns the key as text. A key of 0 gives "0" rather than Nothing, unlike the
                ' nullable _NiceID properties further down.
                Return lotwarehouselevelno.ToString
            End Get
        End Property

        ''' <summary>
        ''' Backing field for the key; it starts at 0. _FromDictionary and _FromSQLReader write it
        ''' directly and map a database null to 0.
        ''' </summary>
        Private _lotwarehouselevelno As Integer
        <System.Runtime.Serialization.DataMember()> Public Overridable Property lotwarehouselevelno() As Integer
            Set(ByVal Value As Integer)
                Dim hasbeenchanged As Boolean = False
                Dim propname As String = "lotwarehouselevelno"
                ' PropertyModify may hand back a different value. The returned value, not the one
                ' passed in, is what gets compared and stored.
                Value = PropertyModify(propname, Value)
                ' An equal value leaves the field alone and raises no PropertyHasChanged, so
                ' assigning the current key again is silent.
                If _lotwarehouselevelno <> Value Then hasbeenchanged = True
                If hasbeenchanged Then
                    _lotwarehouselevelno = Value
                    PropertyHasChanged(propname)
                End If
            End Set
            Get
                Return _lotwarehouselevelno
            End Get
        End Property


        ''' <summary>
        ''' Stock foreign key; Nothing means no stock record is linked.
        ''' </summary>
        Private _stockno As System.Nullable(Of Integer)
        ''' <summary>
        ''' Holds the record for _stockno. It is filled by loadStock or setStock and dropped by the
        ''' stockno setter whenever the key changes.
        ''' </summary>
        Private _Stock As melredor.Stock.Stmaster = Nothing
        <System.Runtime.Serialization.DataMember()>
        Public Overridable Property stockno As System.Nullable(Of Integer)
            Set(ByVal Value As System.Nullable(Of Integer))
                ' Zero is treated as no link, so setting 0 stores Nothing. When Value is already
                ' Nothing, the comparison with 0 yields Nothing, which If treats as False, so a
                ' null passes through unchanged.
                If Value = 0 Then
                    Value = Nothing
                End If
                Dim hasbeenchanged As Boolean = False
                Dim propname As String = "stockno"
                Value = PropertyModify(propname, Value)
                ' Change test for nullables: null against null is no change, and null against a
                ' number is a change. Otherwise Equals compares the numbers; for example, 7
                ' against a stored 7 is no change, while 7 against Nothing is a change.
                If Not Value.HasValue() Then
                    If _stockno.HasValue() Then hasbeenchanged = True
                ElseIf Not Value.Equals(_stockno) Then
                    hasbeenchanged = True
                End If
                If hasbeenchanged Then
                    'Check FK
                    If Not _ddx Is Nothing Then
                        If Not Value Is Nothing Then
                            ' The existence check runs only when a _ddx context is set, the new
                            ' value is not null, the context is not loading and
                            ' __checkForeignExists is True. A detached object therefore accepts
                            ' any number.
                            If Not _ddx._loading And __checkForeignExists Then
                                If Not _ddx.Exists(Of melredor.Stock.Stmaster)(Value) Then
                                    ' Throwing here happens before any field is written, so
                                    ' _stockno, _Stock and the change notification all keep their
                                    ' old state.
                                    Throw New DatabaseNotFoundException(String.Format("STMASTER #{0} Does Not Exist In Database [Stock_Lot_Warehouse_Level]", Value))
                                End If
                            End If
                        End If
                    End If
                    ' The held record is cleared before the new key is stored, so Stock cannot
                    ' return the record of the previous number.
                    _Stock = Nothing
                    _stockno = Value
                    PropertyHasChanged(propname)
                End If
            End Set
            Get
                Return _stockno
            End Get
        End Property
        ''' <summary>
        ''' Hidden from contract and JSON serialization so that only stockno travels, while staying
        ''' visible to property browsers.
        ''' </summary>
        <IgnoreDataMember()>
        <JsonIgnore()>
        <ComponentModel.Browsable(True)>
        Public Overridable ReadOnly Property Stock As melredor.Stock.Stmaster
            Get
                ' No key means no record, and no load is attempted.
                If _stockno Is Nothing Then Return Nothing
                If _Stock Is Nothing Then
                    ' With __AutoLoad set, the first read loads through loadStock. If loadStock
                    ' finds no _ddx context it returns quietly, and this property then gives
                    ' Nothing. Without __AutoLoad, the caller must call loadStock or setStock
                    ' first or the read throws.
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
        ''' Text form of stockno, or Nothing when no stock is linked.
        ''' </summary>
        Public ReadOnly Property stockno_NiceID As String
            Get
                If stockno Is Nothing Then Return Nothing
                Return stockno.ToString
            End Get
        End Property
        ''' <summary>
        ''' True whenever a record is held in _Stock, whether it came from loadStock or setStock. It
        ''' does not compare that record's key with _stockno.
        ''' </summary>
        Public Function isloadedStock() As Boolean
            If _Stock Is Nothing Then Return False
            Return True
        End Function

        ''' <summary>
        ''' Drops only the held record; stockno keeps its value, so the next Stock read or loadStock
        ''' call fetches again.
        ''' </summary>
        Public Sub unloadStock()
            _Stock = Nothing
        End Sub

        ''' <summary>
        ''' reload forces a fresh fetch even when a record is already held. cached chooses the
        ''' context's LoadCached instead of Load.
        ''' </summary>
        Public Sub loadStock(Optional reload As Boolean = False, Optional cached As Boolean = False)
            Dim dd As MelreDorContext = _ddx
            If dd Is Nothing Then
                ' A missing context is silent under __AutoLoad, which lets the Stock getter return
                ' Nothing instead of failing; otherwise this throws.
                If __AutoLoad Then Return Else Throw New Exception("_ddx DataContext not set - loadStock")
            End If
            If _stockno Is Nothing Then
                ' A null key clears any held record and fetches nothing.
                _Stock = Nothing
            Else
                ' Without reload, a held record whose key equals _stockno is kept and nothing is
                ' fetched; under Option Strict Off the Object key is compared late bound. A held
                ' record with a different key falls through and is replaced.
                If Not _Stock Is Nothing Then
                    If Not reload Then
                        If Not _Stock Is Nothing Then
                            If _Stock.__primarykey = _stockno Then Return
                        End If
                    End If
                End If
                If cached Then
                    _Stock = dd.LoadCached(Of melredor.Stock.Stmaster)(_stockno)
                Else
                    _Stock = dd.Load(Of melredor.Stock.Stmaster)(_stockno)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Links a stock record by object and keeps _stockno in step with its key. Unlike the
        ''' stockno setter, it skips PropertyModify, the zero-to-null rule and the existence check,
        ''' and writes both backing fields itself.
        ''' </summary>
        Public Sub setStock(ByVal ob As melredor.Stock.Stmaster)
            Dim haschanged As Boolean
            ' First estimate of the change: it counts as no change only when the very same
            ' instance is already held. Stock is read here only after isloadedStock returns True,
            ' so the getter returns _Stock without loading.
            If isloadedStock() Then
                If Stock Is ob Then
                    haschanged = False
                Else
                    haschanged = True
                End If
            Else
                haschanged = True
            End If
            ' The object is stored before the key is compared, so a different instance carrying
            ' the same key still replaces the held one.
            _Stock = ob
            ' Passing Nothing clears the key and always notifies. Neither branch above can leave
            ' haschanged False for a Nothing argument, because a held record is never the same
            ' instance as Nothing.
            If ob Is Nothing Then
                _stockno = Nothing
            Else
                ' A matching key overrides the first estimate. For example, with _stockno 5 and
                ' nothing loaded, an object keyed 5 first gives haschanged True, then False here,
                ' so no notification is raised. A different or missing key takes the object's key
                ' through Convert.ToInt32 and notifies.
                If Not _stockno Is Nothing Then
                    If _stockno = ob.__primarykey Then
                        haschanged = False
                    Else
                        _stockno = Convert.ToInt32(ob.__primarykey)
                        haschanged = True
                    End If
                Else
                    _stockno = Convert.ToInt32(ob.__primarykey)
                    haschanged = True
                End If
            End If
            ' Only stockno is named in the notification; no separate one is raised for Stock.
            If haschanged Then
                PropertyHasChanged("stockno")
            End If
        End Sub

        ''' <summary>
        ''' Unit price foreign key, with the same zero-to-null, existence-check and clearing rules
        ''' as stockno.
        ''' </summary>
        Private _unitno As System.Nullable(Of Integer)
        Private _Unit As melredor.Stock.Stock_Unit_Price = Nothing
        <System.Runtime.Serialization.DataMember()>
        Public Overridable Property unitno As System.Nullable(Of Integer)
            Set(ByVal Value As System.Nullable(Of Integer))
                ' For example, unitno = 0 ends up as Nothing. If a unit was linked before, that
                ' counts as a change and clears _Unit.
                If Value = 0 Then
                    Value = Nothing
                End If
                Dim hasbeenchanged As Boolean = False
                Dim propname As String = "unitno"
                Value = PropertyModify(propname, Value)
                If Not Value.HasValue() Then
                    If _unitno.HasValue() Then hasbeenchanged = True
                ElseIf Not Value.Equals(_unitno) Then
                    hasbeenchanged = True
                End If
                If hasbeenchanged Then
                    'Check FK
                    If Not _ddx Is Nothing Then
                        If Not Value Is Nothing Then
                            ' STOCK_UNIT_PRICE existence is checked through _ddx only for a
                            ' non-null new value, outside loading, with __checkForeignExists set.
                            If Not _ddx._loading And __checkForeignExists Then
                                If Not _ddx.Exists(Of melredor.Stock.Stock_Unit_Price)(Value) Then
                                    Throw New DatabaseNotFoundException(String.Format("STOCK_UNIT_PRICE #{0} Does Not Exist In Database [Stock_Lot_Warehouse_Level]", Value))
                                End If
                            End If
                        End If
                    End If
                    ' Clearing _Unit here is what makes the next Unit read fetch the record for
                    ' the new number.
                    _Unit = Nothing
                    _unitno = Value
                    PropertyHasChanged(propname)
                End If
            End Set
            Get
                Return _unitno
            End Get
        End Property
        <IgnoreDataMember()>
        <ComponentModel.Browsable(True)>
        <JsonIgnore()>
        Public Overridable ReadOnly Property Unit As melredor.Stock.Stock_Unit_Price
            Get
                If _unitno Is Nothing Then Return Nothing
                If _Unit Is Nothing Then
                    ' Loads on first read when __AutoLoad is set; otherwise, reading Unit before
                    ' loadUnit or setUnit throws.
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
                If unitno Is Nothing Then Return Nothing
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
        ''' Follows the same load rules as loadStock, for STOCK_UNIT_PRICE keyed by _unitno. A null
        ''' key clears _Unit and fetches nothing.
        ''' </summary>
        Public Sub loadUnit(Optional reload As Boolean = False, Optional cached As Boolean = False)
            Dim dd As MelreDorContext = _ddx
            If dd Is Nothing Then
                If __AutoLoad Then Return Else Throw New Exception("_ddx DataContext not set - loadUnit")
            End If
            If _unitno Is Nothing Then
                _Unit = Nothing
            Else
                If Not _Unit Is Nothing Then
                    If Not reload Then
                        If Not _Unit Is Nothing Then
                            ' Example: with _Unit held under key 3 and _unitno 3, this returns at
                            ' once. After unitno is set to 4, the setter has already cleared
                            ' _Unit, so a fetch happens.
                            If _Unit.__primarykey = _unitno Then Return
                        End If
                    End If
                End If
                If cached Then
                    _Unit = dd.LoadCached(Of melredor.Stock.Stock_Unit_Price)(_unitno)
                Else
                    _Unit = dd.Load(Of melredor.Stock.Stock_Unit_Price)(_unitno)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Replaces the unit link by object and raises unitno when the key changes or Nothing is
        ''' passed. It skips the existence check done by the unitno setter.
        ''' </summary>
        Public Sub setUnit(ByVal ob As melredor.Stock.Stock_Unit_Price)
            Dim haschanged As Boolean
            If isloadedUnit() Then
                If Unit Is ob Then
                    haschanged = False
                Else
                    haschanged = True
                End If
            Else
                haschanged = True
            End If
            _Unit = ob
            If ob Is Nothing Then
                _unitno = Nothing
            Else
                If Not _unitno Is Nothing Then
                    ' Same key, no notification, even though the held instance may have just been
                    ' swapped for another.
                    If _unitno = ob.__primarykey Then
                        haschanged = False
                    Else
                        _unitno = Convert.ToInt32(ob.__primarykey)
                        haschanged = True
                    End If
                Else
                    _unitno = Convert.ToInt32(ob.__primarykey)
                    haschanged = True
                End If
            End If
            If haschanged Then
                PropertyHasChanged("unitno")
            End If
        End Sub

        ''' <summary>
        ''' Lot foreign key, handled the same way as stockno and unitno.
        ''' </summary>
        Private _lotno As System.Nullable(Of Integer)
        Private _Lot As melredor.Stock.Stock_Lot = Nothing
        <System.Runtime.Serialization.DataMember()>
        Public Overridable Property lotno As System.Nullable(Of Integer)
            Set(ByVal Value As System.Nullable(Of Integer))
                ' Example: a caller clearing the lot can assign either 0 or Nothing; both store
                ' Nothing.
                If Value = 0 Then
                    Value = Nothing
                End If
                Dim hasbeenchanged As Boolean = False
                Dim propname As String = "lotno"
                Value = PropertyModify(propname, Value)
                If Not Value.HasValue() Then
                    If _lotno.HasValue() Then hasbeenchanged = True
                ElseIf Not Value.Equals(_lotno) Then
                    hasbeenchanged = True
                End If
                If hasbeenchanged Then
                    'Check FK
                    If Not _ddx Is Nothing Then
                        If Not Value Is Nothing Then
                            ' Not checked while the context is loading, so rows read from the
                            ' database are not re-validated one link at a time.
                            If Not _ddx._loading And __checkForeignExists Then
                                If Not _ddx.Exists(Of melredor.Stock.Stock_Lot)(Value) Then
                                    Throw New DatabaseNotFoundException(String.Format("STOCK_LOT #{0} Does Not Exist In Database [Stock_Lot_Warehouse_Level]", Value))
                                End If
                            End If
                        End If
                    End If
                    ' _Lot is dropped before _lotno takes the new value, which keeps the pair
                    ' consistent for the Lot getter.
                    _Lot = Nothing
                    _lotno = Value
                    PropertyHasChanged(propname)
                End If
            End Set
            Get
                Return _lotno
            End Get
        End Property
        <IgnoreDataMember()>
        <ComponentModel.Browsable(True)>
        <JsonIgnore()>
        Public Overridable ReadOnly Property Lot As melredor.Stock.Stock_Lot
            Get
                ' A null lotno gives Nothing without touching the context or the __AutoLoad
                ' setting.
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
                If lotno Is Nothing Then Return Nothing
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
        ''' Fetches the STOCK_LOT for _lotno through the context, using the same reload, cached and
        ''' missing-context rules as loadStock.
        ''' </summary>
        Public Sub loadLot(Optional reload As Boolean = False, Optional cached As Boolean = False)
            Dim dd As MelreDorContext = _ddx
            If dd Is Nothing Then
                If __AutoLoad Then Return Else Throw New Exception("_ddx DataContext not set - loadLot")
            End If
            If _lotno Is Nothing Then
                _Lot = Nothing
            Else
                If Not _Lot Is Nothing Then
                    If Not reload Then
                        If Not _Lot Is Nothing Then
                            ' Skips the fetch only when reload is False and the held lot already
                            ' carries the current key.
                            If _Lot.__primarykey = _lotno Then Return
                        End If
                    End If
                End If
                If cached Then
                    _Lot = dd.LoadCached(Of melredor.Stock.Stock_Lot)(_lotno)
                Else
                    _Lot = dd.Load(Of melredor.Stock.Stock_Lot)(_lotno)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Links a lot by object; _lotno is derived from the lot's key, and the lotno notification
        ''' follows the same rules as setStock.
        ''' </summary>
        Public Sub setLot(ByVal ob As melredor.Stock.Stock_Lot)
            Dim haschanged As Boolean
            If isloadedLot() Then
                If Lot Is ob Then
                    haschanged = False
                Else
                    haschanged = True
                End If
            Else
                haschanged = True
            End If
            _Lot = ob
            If ob Is Nothing Then
                _lotno = Nothing
            Else
                If Not _lotno Is Nothing Then
                    ' Key comparison is late bound between a Nullable(Of Integer) and the Object
                    ' key under Option Strict Off.
                    If _lotno = ob.__primarykey Then
                        haschanged = False
                    Else
                        _lotno = Convert.ToInt32(ob.__primarykey)
                        haschanged = True
                    End If
                Else
                    _lotno = Convert.ToInt32(ob.__primarykey)
                    haschanged = True
                End If
            End If
            If haschanged Then
                PropertyHasChanged("lotno")
            End If
        End Sub

        ''' <summary>
        ''' Warehouse foreign key, handled the same way as the other three.
        ''' </summary>
        Private _warehouseno As System.Nullable(Of Integer)
        Private _Warehouse As melredor.Stock.Stock_Warehouse = Nothing
        <System.Runtime.Serialization.DataMember()>
        Public Overridable Property warehouseno As System.Nullable(Of Integer)
            Set(ByVal Value As System.Nullable(Of Integer))
                If Value = 0 Then
                    Value = Nothing
                End If
                Dim hasbeenchanged As Boolean = False
                Dim propname As String = "warehouseno"
                Value = PropertyModify(propname, Value)
                If Not Value.HasValue() Then
                    If _warehouseno.HasValue() Then hasbeenchanged = True
                ElseIf Not Value.Equals(_warehouseno) Then
                    hasbeenchanged = True
                End If
                If hasbeenchanged Then
                    'Check FK
                    If Not _ddx Is Nothing Then
                        If Not Value Is Nothing Then
                            If Not _ddx._loading And __checkForeignExists Then
                                ' A STOCK_WAREHOUSE number that the context reports as missing
                                ' throws DatabaseNotFoundException, and the old warehouse link
                                ' stays in place.
                                If Not _ddx.Exists(Of melredor.Stock.Stock_Warehouse)(Value) Then
                                    Throw New DatabaseNotFoundException(String.Format("STOCK_WAREHOUSE #{0} Does Not Exist In Database [Stock_Lot_Warehouse_Level]", Value))
                                End If
                            End If
                        End If
                    End If
                    ' Clears the held warehouse so the Warehouse getter reloads for the new
                    ' number.
                    _Warehouse = Nothing
                    _warehouseno = Value
                    PropertyHasChanged(propname)
                End If
            End Set
            Get
                Return _warehouseno
            End Get
        End Property
        <IgnoreDataMember()>
        <JsonIgnore()>
        <ComponentModel.Browsable(True)>
        Public Overridable ReadOnly Property Warehouse As melredor.Stock.Stock_Warehouse
            Get
                ' No warehouse number means Nothing, regardless of __AutoLoad.
                If _warehouseno Is Nothing Then Return Nothing
                If _Warehouse Is Nothing Then
                    If __AutoLoad Then
                        loadWarehouse()
                    Else
                        Throw New Exception("Attempted to access Warehouse before calling loadWarehouse [STOCK_WAREHOUSE]")
                    End If
                End If
                Return _Warehouse
            End Get
        End Property
        Public ReadOnly Property warehouseno_NiceID As String
            Get
                If warehouseno Is Nothing Then Return Nothing
                Return warehouseno.ToString
            End Get
        End Property
        Public Function isloadedWarehouse() As Boolean
            If _Warehouse Is Nothing Then Return False
            Return True
        End Function

        Public Sub unloadWarehouse()
            _Warehouse = Nothing
        End Sub

        ''' <summary>
        ''' Loads or reuses the STOCK_WAREHOUSE for _warehouseno; a missing context either returns
        ''' quietly under __AutoLoad or throws.
        ''' </summary>
        Public Sub loadWarehouse(Optional reload As Boolean = False, Optional cached As Boolean = False)
            Dim dd As MelreDorContext = _ddx
            If dd Is Nothing Then
                If __AutoLoad Then Return Else Throw New Exception("_ddx DataContext not set - loadWarehouse")
            End If
            If _warehouseno Is Nothing Then
                _Warehouse = Nothing
            Else
                If Not _Warehouse Is Nothing Then
                    If Not reload Then
                        If Not _Warehouse Is Nothing Then
                            If _Warehouse.__primarykey = _warehouseno Then Return
                        End If
                    End If
                End If
                If cached Then
                    _Warehouse = dd.LoadCached(Of melredor.Stock.Stock_Warehouse)(_warehouseno)
                Else
                    _Warehouse = dd.Load(Of melredor.Stock.Stock_Warehouse)(_warehouseno)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Sets the warehouse by object. Passing Nothing clears warehouseno and always notifies;
        ''' passing a record notifies only when its key differs from the current warehouseno.
        ''' </summary>
        Public Sub setWarehouse(ByVal ob As melredor.Stock.Stock_Warehouse)
            Dim haschanged As Boolean
            If isloadedWarehouse() Then
                If Warehouse Is ob Then
                    haschanged = False
                Else
                    haschanged = True
                End If
            Else
                haschanged = True
            End If
            _Warehouse = ob
            If ob Is Nothing Then
                _warehouseno = Nothing
            Else
                If Not _warehouseno Is Nothing Then
                    If _warehouseno = ob.__primarykey Then
                        haschanged = False
                    Else
                        _warehouseno = Convert.ToInt32(ob.__primarykey)
                        haschanged = True
                    End If
                Else
                    _warehouseno = Convert.ToInt32(ob.__primarykey)
                    haschanged = True
                End If
            End If
            If haschanged Then
                PropertyHasChanged("warehouseno")
            End If
        End Sub

        ''' <summary>
        ''' Quantity on hand, stored as Decimal. The setter clamps it into the range given by
        ''' Main.MaxValuePrecisionScale(14, 6) and Main.MinValuePrecisionScale(14, 6).
        ''' </summary>
        Private _quantity_on_hand As Decimal
        <System.Runtime.Serialization.DataMember()> Public Overridable Property quantity_on_hand() As Decimal
            Set(ByVal Value As Decimal)
                Dim hasbeenchanged As Boolean = False
                Dim propname As String = "quantity_on_hand"
                ' An out-of-range value is clamped unless the context is loading, in which case it
                ' is kept as given; with no context it is always clamped. For example, a value
                ' above the maximum set on a detached object is stored as the maximum.
                If Value > Main.MaxValuePrecisionScale(14, 6) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then Value = Main.MaxValuePrecisionScale(14, 6)
                End If
                If Value < Main.MinValuePrecisionScale(14, 6) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then Value = Main.MinValuePrecisionScale(14, 6)
                End If
                ' Clamping happens before PropertyModify, so PropertyModify sees the clamped
                ' value, and whatever it returns is stored without being clamped again.
                Value = PropertyModify(propname, Value)
                If _quantity_on_hand <> Value Then hasbeenchanged = True
                If hasbeenchanged Then
                    _quantity_on_hand = Value
                    PropertyHasChanged(propname)
                End If
            End Set
            Get
                Return _quantity_on_hand
            End Get
        End Property


        ''' <summary>
        ''' Reserved quantity, with the same clamping and change rules as quantity_on_hand. Nothing
        ''' in this class ties it to the other two quantities.
        ''' </summary>
        Private _quantity_reserved As Decimal
        <System.Runtime.Serialization.DataMember()> Public Overridable Property quantity_reserved() As Decimal
            Set(ByVal Value As Decimal)
                Dim hasbeenchanged As Boolean = False
                Dim propname As String = "quantity_reserved"
                If Value > Main.MaxValuePrecisionScale(14, 6) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then Value = Main.MaxValuePrecisionScale(14, 6)
                End If
                If Value < Main.MinValuePrecisionScale(14, 6) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then Value = Main.MinValuePrecisionScale(14, 6)
                End If
                Value = PropertyModify(propname, Value)
                If _quantity_reserved <> Value Then hasbeenchanged = True
                If hasbeenchanged Then
                    _quantity_reserved = Value
                    PropertyHasChanged(propname)
                End If
            End Set
            Get
                Return _quantity_reserved
            End Get
        End Property


        ''' <summary>
        ''' Available quantity is its own stored field. No code here computes it from the on-hand
        ''' and reserved quantities, so it changes only when set or read in.
        ''' </summary>
        Private _quantity_available As Decimal
        <System.Runtime.Serialization.DataMember()> Public Overridable Property quantity_available() As Decimal
            Set(ByVal Value As Decimal)
                Dim hasbeenchanged As Boolean = False
                Dim propname As String = "quantity_available"
                If Value > Main.MaxValuePrecisionScale(14, 6) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then Value = Main.MaxValuePrecisionScale(14, 6)
                End If
                If Value < Main.MinValuePrecisionScale(14, 6) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then Value = Main.MinValuePrecisionScale(14, 6)
                End If
                Value = PropertyModify(propname, Value)
                If _quantity_available <> Value Then hasbeenchanged = True
                If hasbeenchanged Then
                    _quantity_available = Value
                    PropertyHasChanged(propname)
                End If
            End Set
            Get
                Return _quantity_available
            End Get
        End Property


        ''' <summary>
        ''' Modification timestamp. It is compared like the nullable keys but has no zero rule, no
        ''' existence check and no linked object.
        ''' </summary>
        Private _c_modified As System.Nullable(Of DateTime)
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property c_modified() As System.Nullable(Of DateTime)
            Set(ByVal Value As System.Nullable(Of DateTime))
                Dim hasbeenchanged As Boolean = False
                Dim propname As String = "c_modified"
                Value = PropertyModify(propname, Value)
                If Not Value.HasValue() Then
                    If _c_modified.HasValue() Then hasbeenchanged = True
                ElseIf Not Value.Equals(_c_modified) Then
                    hasbeenchanged = True
                End If
                If hasbeenchanged Then
                    _c_modified = Value
                    PropertyHasChanged(propname)
                End If
            End Set
            Get
                Return _c_modified
            End Get
        End Property

        ''' <summary>
        ''' Maps field names to types for dictionary sanitizing. Alongside the column names it lists
        ''' Stock, Unit, Lot and Warehouse, each typed as Nullable(Of Integer) like its key column.
        ''' A new map is built on every call.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim fl As New Dictionary(Of String, Type)(9)
            fl("lotwarehouselevelno") = GetType(Integer)
            fl("stockno") = GetType(System.Nullable(Of Integer))
            fl("Stock") = GetType(System.Nullable(Of Integer))
            fl("unitno") = GetType(System.Nullable(Of Integer))
            fl("Unit") = GetType(System.Nullable(Of Integer))
            fl("lotno") = GetType(System.Nullable(Of Integer))
            fl("Lot") = GetType(System.Nullable(Of Integer))
            fl("warehouseno") = GetType(System.Nullable(Of Integer))
            fl("Warehouse") = GetType(System.Nullable(Of Integer))
            fl("quantity_on_hand") = GetType(Decimal)
            fl("quantity_reserved") = GetType(Decimal)
            fl("quantity_available") = GetType(Decimal)
            fl("c_modified") = GetType(System.Nullable(Of DateTime))
            Return fl
        End Function

        ''' <summary>
        ''' Shared, so a dictionary can be sanitized without an instance. It passes this class's
        ''' field map and the input to the shared SanitizeDictionary and returns that result.
        ''' </summary>
        Public Overloads Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return SanitizeDictionary(_Fields(), dict)
        End Function

        ''' <summary>
        ''' Fills backing fields straight from a dictionary, bypassing the setters: there is no
        ''' PropertyModify, zero-to-null rule, existence check, clamping or change notification.
        ''' Missing keys leave fields as they were, DBNull gives 0 or Nothing, and linked objects
        ''' already held are left in place.
        ''' </summary>
        Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
            ' When sanitize is True, the dictionary is replaced by the sanitized one before any
            ' key is read.
            If sanitize Then dict = _SanitizeDictionary(dict)
            Dim obj As Object = Nothing
            If (dict.TryGetValue("lotwarehouselevelno", obj)) Then
                If obj Is DBNull.Value Then
                    _lotwarehouselevelno = 0
                Else
                    ' CType converts the stored object under Option Strict Off. A value that
                    ' cannot be converted throws, and any fields assigned before it stay changed.
                    _lotwarehouselevelno = CType(obj, Integer)
                End If
            End If
            If (dict.TryGetValue("stockno", obj)) Then
                If obj Is DBNull.Value Then
                    _stockno = Nothing
                Else
                    ' A Nothing entry, such as _ToDictionary writes for an unset key, converts to
                    ' an empty nullable, the same result as DBNull.
                    _stockno = CType(obj, System.Nullable(Of Integer))
                End If
            End If
            If (dict.TryGetValue("unitno", obj)) Then
                If obj Is DBNull.Value Then
                    _unitno = Nothing
                Else
                    _unitno = CType(obj, System.Nullable(Of Integer))
                End If
            End If
            If (dict.TryGetValue("lotno", obj)) Then
                If obj Is DBNull.Value Then
                    _lotno = Nothing
                Else
                    _lotno = CType(obj, System.Nullable(Of Integer))
                End If
            End If
            If (dict.TryGetValue("warehouseno", obj)) Then
                If obj Is DBNull.Value Then
                    _warehouseno = Nothing
                Else
                    _warehouseno = CType(obj, System.Nullable(Of Integer))
                End If
            End If
            If (dict.TryGetValue("quantity_on_hand", obj)) Then
                If obj Is DBNull.Value Then
                    _quantity_on_hand = 0
                Else
                    ' Quantities from a dictionary are stored as given, without the range limits
                    ' the setters and _FromSQLReader apply.
                    _quantity_on_hand = CType(obj, Decimal)
                End If
            End If
            If (dict.TryGetValue("quantity_reserved", obj)) Then
                If obj Is DBNull.Value Then
                    _quantity_reserved = 0
                Else
                    _quantity_reserved = CType(obj, Decimal)
                End If
            End If
            If (dict.TryGetValue("quantity_available", obj)) Then
                If obj Is DBNull.Value Then
                    _quantity_available = 0
                Else
                    _quantity_available = CType(obj, Decimal)
                End If
            End If
            If (dict.TryGetValue("c_modified", obj)) Then
                If obj Is DBNull.Value Then
                    _c_modified = Nothing
                Else
                    _c_modified = CType(obj, System.Nullable(Of DateTime))
                End If
            End If
        End Sub

        ''' <summary>
        ''' Writes the nine backing fields under the same keys _FromDictionary reads, so the result
        ''' can be fed back to it. Null nullable fields box to Nothing rather than DBNull, and the
        ''' linked objects are not included.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim dict As New Dictionary(Of String, Object)(9)
            dict("lotwarehouselevelno") = _lotwarehouselevelno
            dict("stockno") = _stockno
            dict("unitno") = _unitno
            dict("lotno") = _lotno
            dict("warehouseno") = _warehouseno
            dict("quantity_on_hand") = _quantity_on_hand
            dict("quantity_reserved") = _quantity_reserved
            dict("quantity_available") = _quantity_available
            dict("c_modified") = _c_modified
            Return dict
        End Function

        ''' <summary>
        ''' Reads one row, using colidx to map column names to reader ordinals. Columns absent from
        ''' colidx are skipped and leave their fields as they were, and the setters are bypassed as
        ''' in _FromDictionary.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
            Dim i As Integer = 0
            If (colidx.TryGetValue("lotwarehouselevelno", i)) Then
                If reader.IsDBNull(i) Then
                    _lotwarehouselevelno = 0
                Else
                    ' IDataReader.GetInt32 does no conversion, so the column at that ordinal has
                    ' to hold a 32-bit integer.
                    _lotwarehouselevelno = reader.GetInt32(i)
                End If
            End If
            If (colidx.TryGetValue("stockno", i)) Then
                If reader.IsDBNull(i) Then
                    _stockno = Nothing
                Else
                    ' Zero read from the database is stored as 0 here, not turned into Nothing as
                    ' the stockno setter would do.
                    _stockno = reader.GetInt32(i)
                End If
            End If
            If (colidx.TryGetValue("unitno", i)) Then
                If reader.IsDBNull(i) Then
                    _unitno = Nothing
                Else
                    _unitno = reader.GetInt32(i)
                End If
            End If
            If (colidx.TryGetValue("lotno", i)) Then
                If reader.IsDBNull(i) Then
                    _lotno = Nothing
                Else
                    _lotno = reader.GetInt32(i)
                End If
            End If
            If (colidx.TryGetValue("warehouseno", i)) Then
                If reader.IsDBNull(i) Then
                    _warehouseno = Nothing
                Else
                    _warehouseno = reader.GetInt32(i)
                End If
            End If
            If (colidx.TryGetValue("quantity_on_hand", i)) Then
                If reader.IsDBNull(i) Then
                    _quantity_on_hand = 0
                Else
                    ' Only the upper bound is applied when reading: a value above
                    ' Main.MaxValuePrecisionScale(14, 6) is cut down to it, while a value below
                    ' the minimum is kept as read.
                    _quantity_on_hand = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(14, 6))
                End If
            End If
            If (colidx.TryGetValue("quantity_reserved", i)) Then
                If reader.IsDBNull(i) Then
                    _quantity_reserved = 0
                Else
                    _quantity_reserved = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(14, 6))
                End If
            End If
            If (colidx.TryGetValue("quantity_available", i)) Then
                If reader.IsDBNull(i) Then
                    _quantity_available = 0
                Else
                    _quantity_available = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(14, 6))
                End If
            End If
            If (colidx.TryGetValue("c_modified", i)) Then
                If reader.IsDBNull(i) Then
                    _c_modified = Nothing
                Else
                    ' The timestamp is taken as the reader returns it, and a database null leaves
                    ' c_modified empty.
                    _c_modified = reader.GetDateTime(i)
                End If
            End If
        End Sub
    End Class
End Namespace
