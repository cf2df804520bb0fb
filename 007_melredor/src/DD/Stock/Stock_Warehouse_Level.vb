' Maps one row of the STOCK_WAREHOUSE_LEVEL table onto a DDbase entity: an integer key, three
' nullable foreign keys that each carry a lazily loaded related object, a set of decimal quantity
' and planning columns, and a nullable modification date. Every public setter follows the same
' path: adjust the input, pass it through PropertyModify, compare with the backing field, store
' it, then call PropertyHasChanged. The foreign-key setters also ask the _ddx context whether the
' target row exists and drop the cached related object. Data also enters through _FromDictionary
' and _FromSQLReader, which write backing fields directly and skip that path, and it leaves
' through _ToDictionary. Related objects can be read only after a load call, or on demand when
' __AutoLoad is set.
Imports System.Runtime.Serialization

Namespace DD.Stock

    ''' <summary>
    ''' Entity for one stock level record. DataContract and Serializable expose the key, the
    ''' foreign-key numbers and the decimal columns for serialization. The related objects and the
    ''' table metadata properties carry IgnoreDataMember, so a deserialized copy holds only numbers
    ''' and must load its related objects again.
    ''' </summary>
    <DataContract()> <Serializable()> Public Class Stock_Warehouse_Level
        Inherits DDbase

#Region "Constructors"

        ''' <summary>
        ''' The constructor is empty, so a new instance has key 0, all three foreign keys empty,
        ''' every decimal 0, no modification date and no related objects loaded.
        ''' </summary>
        Public Sub New()

        End Sub

#End Region

#Region "Properties"

        ''' <summary>
        ''' Table name that DDbase code reads to address this entity. IgnoreDataMember keeps it out
        ''' of serialized output, because it is fixed per type rather than per row.
        ''' </summary>
        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __table As String
            Get
                Return "STOCK_WAREHOUSE_LEVEL"
            End Get
        End Property


        ''' <summary>
        ''' Untyped view of warehouselevelno for DDbase code that handles any entity. The getter
        ''' boxes the integer; the setter goes through the typed property, so PropertyModify and
        ''' change notification still run.
        ''' </summary>
        <IgnoreDataMember()> _
        Public Overrides Property __primarykey As Object
            Get
                Return warehouselevelno
            End Get
            Set(value As Object)
                ' CInt converts the boxed value, so a key passed as Long, String or Decimal is
                ' accepted when it converts to an Integer; a value that cannot convert raises an
                ' exception before anything is stored.
                warehouselevelno = CInt(value)
            End Set
        End Property

        ''' <summary>
        ''' Column name of the primary key, kept next to __table so callers can build key lookups.
        ''' It must stay equal to the name warehouselevelno used in _Fields, _FromDictionary,
        ''' _ToDictionary and _FromSQLReader.
        ''' </summary>
        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return "warehouselevelno"
            End Get
        End Property


        ''' <summary>
        ''' String form of the key for display. A new, unsaved record shows "0" because the integer
        ''' key has no empty state.
        ''' </summary>
        Public ReadOnly Property warehouselevelno_NiceID As String
            Get
                Return warehouselevelno.ToString
            End Get
        End Property

        ''' <summary> 
        ''' -- auto id/primary key/clustered index
        ''' PRIMARY KEY CLUSTERED (warehouselevelno)
        ''' </summary>
        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        <DataMember()> _
        Public Overridable Property warehouselevelno As Integer
        Get
          Return _warehouselevelno
        End Get
        Set(value As Integer)
          ' Key setter pattern: __changed starts false and becomes true only when the final value
          ' differs from the stored one. Setting the same number again therefore leaves the field
          ' alone and raises no notification.
          Dim __changed as Boolean = false
          ' PropertyModify receives the property name and the candidate value, and its return
          ' value replaces the candidate. The comparison below uses that returned value, not the
          ' caller's original.
          value = PropertyModify( "warehouselevelno", value)
          if _warehouselevelno <> value then __changed = true
          If __changed then
            _warehouselevelno = value
            ' PropertyHasChanged receives the column name. It runs only after the field is
            ' updated, so anything it triggers sees the new value.
            PropertyHasChanged( "warehouselevelno" )
          End If
        End Set
        End Property
        ''' <summary>
        ''' Backing store for the key. _FromDictionary and _FromSQLReader write it directly, without
        ''' PropertyModify or change notification.
        ''' </summary>
        Private   _warehouselevelno as Integer

        ''' <summary> 
        ''' -- STMASTER
        ''' CONSTRAINT [FK_STOCK_WAREHOUSE_STOCK_LEVEL_STMASTER] FOREIGN KEY 
        ''' REFERENCES [STMASTER] (stockno)
        ''' </summary>
        <DataMember()> _
        Public Overridable Property stockno As Integer?
        Get
          Return _stockno
        End Get
        Set(value As Integer?)
          ' Zero is treated as "no stock". For Integer? the comparison with 0 is Nothing when
          ' value is Nothing, which If treats as false, so an empty input stays empty and only a
          ' real 0 is turned into Nothing. Example: setting 0 when the field holds 12 stores
          ' Nothing and reports a change.
          If value = 0 then value = nothing
          Dim __changed as Boolean = false
          ' The value after PropertyModify decides the change test, so PropertyModify can itself
          ' turn a number into Nothing or the other way round.
          value = PropertyModify( "stockno", value)
          ' Two branches are needed because Equals cannot be called through a Nothing value. With
          ' a value present, Equals against the old Integer? compares the numbers, so 5 against
          ' Nothing counts as a change and 5 against 5 does not. With Nothing, it is a change only
          ' if a number was stored before.
          If not value Is Nothing Then
            If not value.Equals( _stockno ) Then __changed = true
          Else
            If not _stockno Is Nothing Then __changed = true
          End If
          If __changed then
            ' The existence query runs only when a context is attached, the new value is not
            ' empty, the context is not loading and __checkForeignExists is set. Clearing the link
            ' or loading rows therefore costs no query. Because the exception is raised before any
            ' field is written, a failed set leaves the old stockno and the cached Stock object as
            ' they were.
            if _ddx IsNot Nothing AndAlso not value is nothing AndAlso (_ddx._loading = false And __checkForeignExists) AndAlso _ddx.Exists(of Global.melredor.Stock.Stmaster)(value) = false then
              throw new DatabaseNotFoundException( string.format("STMASTER #{0} Does Not Exist In Database [Stock_Warehouse_Level]", value) )
            end if
            ' The cached Stmaster belongs to the old key, so it is dropped before the key changes.
            ' The next Stock read then loads the row for the new number instead of returning the
            ' stale object.
            _Stock = nothing
            _stockno = value
            PropertyHasChanged( "stockno" )
          End If
        End Set
        End Property
        ''' <summary>
        ''' Nullable so that "no stock" can be stored as an empty value rather than 0, matching the
        ''' conversion done in the setter.
        ''' </summary>
        Private   _stockno as Integer?

        ''' <summary>
        ''' Navigation to the related Stmaster. It is excluded from both JSON and data-contract
        ''' serialization, so serialized output carries only the stockno number.
        ''' </summary>
        <Newtonsoft.Json.JsonIgnore()> _
        <IgnoreDataMember()> _
        <System.ComponentModel.Browsable(true)> _
        Public Overridable ReadOnly Property Stock() As Global.melredor.Stock.Stmaster
        Get
          ' With no stockno there is nothing to load, so the getter returns Nothing even if an
          ' object is still cached in _Stock.
          if not _stockno.HasValue then Return nothing
          If _Stock is nothing then
            ' With __AutoLoad set the first read triggers loadStock. If no _ddx context is
            ' attached, loadStock returns without loading, so this getter then returns Nothing
            ' instead of throwing.
            If __AutoLoad Then
              loadStock()
            Else
              ' Without __AutoLoad, callers must call loadStock or setStock before reading Stock.
              ' Reading it first is reported as an exception instead of a silent database query.
              Throw new Exception( "Attempted to access Stock before calling loadStock [STMASTER]" )
            End If
          End If
          ' A cached object is returned without comparing its key to _stockno; only the setter and
          ' loadStock keep the two in step.
          Return _Stock
        End Get
        End Property

        ''' <summary>
        ''' Text form of stockno for display. It returns Nothing rather than an empty string when no
        ''' stock is linked, so callers must handle Nothing.
        ''' </summary>
        Public ReadOnly Property stockno_NiceID As String
            Get
                if not stockno.HasValue then Return nothing
                Return stockno.ToString
            End Get
        End Property

        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Public Function isloadedStock() As Boolean
        If _Stock is nothing Then Return False
        Return True
        End Function

        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Public Sub unloadStock()
          _Stock = nothing
        End Sub

        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Public Sub loadStock(Optional ByVal reload As Boolean = false, optional ByVal cached As Boolean = false)
          Dim tddx As MelreDorContext = _ddx
          ' Reads the context once into a local. With no context, the method returns quietly when
          ' __AutoLoad is set, because the Stock getter relies on that. Otherwise it throws, since
          ' an explicit load request cannot be met.
          If tddx Is Nothing Then
            If __AutoLoad Then Exit Sub
          Throw new Exception( "_ddx DataContext not set - loadStock" )
          End If
          ' An empty stockno means no related row, so any cached object is cleared and no query is
          ' made.
          if not _stockno.HasValue then
            _Stock = Nothing
            Exit Sub
          End If

          If Not _Stock Is Nothing Then
            ' Skips the fetch when nothing is forced and the cached object's key equals _stockno.
            ' Example: with stockno 5 and a cached Stmaster whose key is 5, loadStock() returns at
            ' once, while loadStock(True) fetches row 5 again.
            if reload = false AndAlso not _Stock Is nothing AndAlso _Stock.__primarykey = _stockno Then Exit Sub
          End If
          ' Both branches pass the nullable key, which is known to have a value at this point, and
          ' both replace _Stock with whatever the context returns.
          if cached then
            _Stock = tddx.LoadCached(Of Global.melredor.Stock.Stmaster)(_stockno)
          else
            _Stock = tddx.Load(Of Global.melredor.Stock.Stmaster)(_stockno)
          end if
        End Sub

        ''' <summary>
        '''   Sets reference to a loaded Stmaster 
        ''' </summary>
        Public Sub setStock(ByVal ob As Global.melredor.Stock.Stmaster)
          Dim __changed As Boolean
          ' This first decision matters only when the argument is Nothing. For a real object, both
          ' branches below overwrite __changed.
          if isloadedStock
            if Stock IsNot  ob Then
              __changed = true
            else
              __changed = false
            end if
          else
            __changed = true
          end if

            ' The object is stored before the key is checked, so even when the key is unchanged
            ' the passed instance replaces the cached one.
            _Stock = ob
            ' Passing Nothing unlinks the stock completely by clearing the key too. A notification
            ' follows unless the key was already empty.
            If ob Is Nothing Then
                _stockno = Nothing
            Else
                ' The key test compares numbers, not instances. Example: with stockno 7 and a new
                ' object whose key is 7, the field stays 7 and no notification is raised. With key
                ' 9, stockno becomes 9 and PropertyHasChanged("stockno") runs.
                If _stockno IsNot Nothing AndAlso _stockno = ob.__primarykey Then
                    __changed = False
                Else
                    ' Convert.ToInt32 turns the related object's boxed key into the integer field.
                    ' A key that cannot be converted raises an exception after _Stock has already
                    ' been replaced.
                    _stockno = Convert.ToInt32(ob.__primarykey)
                    __changed = True
                End If
            End If
            ' The notification carries the key column name stockno, not Stock, so listeners react
            ' to setStock the same way as to the stockno setter.
            If __changed = True Then PropertyHasChanged("stockno")
        End Sub
        ''' <summary>
        ''' Cache for the related Stmaster. It is written by loadStock and setStock, cleared by
        ''' unloadStock and by the stockno setter, and left unchanged by the bulk loaders.
        ''' </summary>
        Private   _Stock as Global.melredor.Stock.Stmaster = Nothing


        ''' <summary> 
        ''' -- STOCK_UNIT_PRICE
        ''' CONSTRAINT [FK_STOCK_WAREHOUSE_LEVEL_STOCK_UNIT_PRICE] FOREIGN KEY 
        ''' REFERENCES [STOCK_UNIT_PRICE] (unitno)
        ''' </summary>
        <DataMember()> _
        Public Overridable Property unitno As Integer?
        Get
          Return _unitno
        End Get
        Set(value As Integer?)
          ' Same zero-to-empty rule as stockno. For example, setting unitno to 0 stores Nothing,
          ' and an empty input stays empty.
          If value = 0 then value = nothing
          Dim __changed as Boolean = false
          value = PropertyModify( "unitno", value)
          If not value Is Nothing Then
            ' Equals compares the numbers inside the two Integer? values, so 3 replacing Nothing,
            ' or 3 replacing 4, counts as a change.
            If not value.Equals( _unitno ) Then __changed = true
          Else
            If not _unitno Is Nothing Then __changed = true
          End If
          If __changed then
            ' Existence check against Stock_Unit_Price under the same conditions as for stockno.
            ' It throws before anything changes, so the old unitno and the cached Unit survive a
            ' failed set.
            if _ddx IsNot Nothing AndAlso not value is nothing AndAlso (_ddx._loading = false And __checkForeignExists) AndAlso _ddx.Exists(of Global.melredor.Stock.Stock_Unit_Price)(value) = false then
              throw new DatabaseNotFoundException( string.format("STOCK_UNIT_PRICE #{0} Does Not Exist In Database [Stock_Warehouse_Level]", value) )
            end if
            ' The cached unit belongs to the previous key, so it is discarded before the new key
            ' is stored.
            _Unit = nothing
            _unitno = value
            PropertyHasChanged( "unitno" )
          End If
        End Set
        End Property
        Private   _unitno as Integer?

        ''' <summary>
        ''' Navigation to the related Stock_Unit_Price. It is excluded from serialization, so only
        ''' unitno travels.
        ''' </summary>
        <IgnoreDataMember()> _
        <System.ComponentModel.Browsable(true)> _
        <Newtonsoft.Json.JsonIgnore()> _
        Public Overridable ReadOnly Property Unit() As Global.melredor.Stock.Stock_Unit_Price
        Get
          ' No unitno means no unit, whatever is cached.
          if not _unitno.HasValue then Return nothing
          If _Unit is nothing then
            ' Auto-load path. Without a context, loadUnit returns quietly and this getter returns
            ' Nothing.
            If __AutoLoad Then
              loadUnit()
            Else
              Throw new Exception( "Attempted to access Unit before calling loadUnit [STOCK_UNIT_PRICE]" )
            End If
          End If
          Return _Unit
        End Get
        End Property

        ''' <summary>
        ''' Display text of unitno; Nothing when no unit is linked.
        ''' </summary>
        Public ReadOnly Property unitno_NiceID As String
            Get
                if not unitno.HasValue then Return nothing
                Return unitno.ToString
            End Get
        End Property

        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Public Function isloadedUnit() As Boolean
        If _Unit is nothing Then Return False
        Return True
        End Function

        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Public Sub unloadUnit()
          _Unit = nothing
        End Sub

        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Public Sub loadUnit(Optional ByVal reload As Boolean = false, optional ByVal cached As Boolean = false)
          Dim tddx As MelreDorContext = _ddx
          If tddx Is Nothing Then
            If __AutoLoad Then Exit Sub
          Throw new Exception( "_ddx DataContext not set - loadUnit" )
          End If
          if not _unitno.HasValue then
            _Unit = Nothing
            Exit Sub
          End If

          If Not _Unit Is Nothing Then
            ' Reuses the cached unit when its key equals _unitno and no reload is requested.
            ' Example: unitno 4 with a cached unit whose key is 4 makes no query.
            if reload = false AndAlso not _Unit Is nothing AndAlso _Unit.__primarykey = _unitno Then Exit Sub
          End If
          if cached then
            _Unit = tddx.LoadCached(Of Global.melredor.Stock.Stock_Unit_Price)(_unitno)
          else
            _Unit = tddx.Load(Of Global.melredor.Stock.Stock_Unit_Price)(_unitno)
          end if
        End Sub

        ''' <summary>
        '''   Sets reference to a loaded Stock_Unit_Price 
        ''' </summary>
        Public Sub setUnit(ByVal ob As Global.melredor.Stock.Stock_Unit_Price)
          Dim __changed As Boolean
          if isloadedUnit
            if Unit IsNot  ob Then
              __changed = true
            else
              __changed = false
            end if
          else
            __changed = true
          end if

            _Unit = ob
            ' Passing Nothing clears both the object and unitno.
            If ob Is Nothing Then
                _unitno = Nothing
            Else
                ' A notification is raised only when the numeric key actually changes. An equal
                ' key still swaps in the passed instance without notifying.
                If _unitno IsNot Nothing AndAlso _unitno = ob.__primarykey Then
                    __changed = False
                Else
                    ' The related object's key is converted to Integer; a non-convertible key
                    ' throws after _Unit has already been replaced.
                    _unitno = Convert.ToInt32(ob.__primarykey)
                    __changed = True
                End If
            End If
            If __changed = True Then PropertyHasChanged("unitno")
        End Sub
        ''' <summary>
        ''' Cached unit object, kept in step with _unitno by loadUnit, setUnit and the unitno
        ''' setter.
        ''' </summary>
        Private   _Unit as Global.melredor.Stock.Stock_Unit_Price = Nothing


        ''' <summary> 
        ''' -- STOCK_WAREHOUSE
        ''' CONSTRAINT [FK_STOCK_WAREHOUSE_LEVEL_STOCK_WAREHOUSE] FOREIGN KEY 
        ''' REFERENCES [STOCK_WAREHOUSE] (warehouseno)
        ''' </summary>
        <DataMember()> _
        Public Overridable Property warehouseno As Integer?
        Get
          Return _warehouseno
        End Get
        Set(value As Integer?)
          ' Zero is stored as an empty warehouse link; an empty input stays empty.
          If value = 0 then value = nothing
          Dim __changed as Boolean = false
          value = PropertyModify( "warehouseno", value)
          If not value Is Nothing Then
            ' Change test on the numeric values, with a separate branch for an empty input.
            If not value.Equals( _warehouseno ) Then __changed = true
          Else
            If not _warehouseno Is Nothing Then __changed = true
          End If
          If __changed then
            ' Existence query against Stock_Warehouse under the same conditions as the other
            ' foreign keys. A failed check throws before anything is stored.
            if _ddx IsNot Nothing AndAlso not value is nothing AndAlso (_ddx._loading = false And __checkForeignExists) AndAlso _ddx.Exists(of Global.melredor.Stock.Stock_Warehouse)(value) = false then
              throw new DatabaseNotFoundException( string.format("STOCK_WAREHOUSE #{0} Does Not Exist In Database [Stock_Warehouse_Level]", value) )
            end if
            ' Drops the warehouse cached for the previous key.
            _Warehouse = nothing
            _warehouseno = value
            PropertyHasChanged( "warehouseno" )
          End If
        End Set
        End Property
        Private   _warehouseno as Integer?

        ''' <summary>
        ''' Navigation to the related Stock_Warehouse; excluded from serialization.
        ''' </summary>
        <Newtonsoft.Json.JsonIgnore()> _
        <IgnoreDataMember()> _
        <System.ComponentModel.Browsable(true)> _
        Public Overridable ReadOnly Property Warehouse() As Global.melredor.Stock.Stock_Warehouse
        Get
          ' No warehouseno means no warehouse, even if one is cached.
          if not _warehouseno.HasValue then Return nothing
          If _Warehouse is nothing then
            ' Same auto-load behaviour as Stock: with no context, Nothing is returned; without
            ' __AutoLoad, an exception is raised.
            If __AutoLoad Then
              loadWarehouse()
            Else
              Throw new Exception( "Attempted to access Warehouse before calling loadWarehouse [STOCK_WAREHOUSE]" )
            End If
          End If
          Return _Warehouse
        End Get
        End Property

        ''' <summary>
        ''' Display text of warehouseno, or Nothing when unlinked.
        ''' </summary>
        Public ReadOnly Property warehouseno_NiceID As String
            Get
                if not warehouseno.HasValue then Return nothing
                Return warehouseno.ToString
            End Get
        End Property

        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Public Function isloadedWarehouse() As Boolean
        If _Warehouse is nothing Then Return False
        Return True
        End Function

        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Public Sub unloadWarehouse()
          _Warehouse = nothing
        End Sub

        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Public Sub loadWarehouse(Optional ByVal reload As Boolean = false, optional ByVal cached As Boolean = false)
          Dim tddx As MelreDorContext = _ddx
          If tddx Is Nothing Then
            If __AutoLoad Then Exit Sub
          Throw new Exception( "_ddx DataContext not set - loadWarehouse" )
          End If
          if not _warehouseno.HasValue then
            _Warehouse = Nothing
            Exit Sub
          End If

          If Not _Warehouse Is Nothing Then
            ' Returns early when the cached warehouse already has key _warehouseno and reload is
            ' False.
            if reload = false AndAlso not _Warehouse Is nothing AndAlso _Warehouse.__primarykey = _warehouseno Then Exit Sub
          End If
          if cached then
            _Warehouse = tddx.LoadCached(Of Global.melredor.Stock.Stock_Warehouse)(_warehouseno)
          else
            _Warehouse = tddx.Load(Of Global.melredor.Stock.Stock_Warehouse)(_warehouseno)
          end if
        End Sub

        ''' <summary>
        '''   Sets reference to a loaded Stock_Warehouse 
        ''' </summary>
        Public Sub setWarehouse(ByVal ob As Global.melredor.Stock.Stock_Warehouse)
          Dim __changed As Boolean
          if isloadedWarehouse
            if Warehouse IsNot  ob Then
              __changed = true
            else
              __changed = false
            end if
          else
            __changed = true
          end if

            _Warehouse = ob
            If ob Is Nothing Then
                _warehouseno = Nothing
            Else
                ' An equal key means no notification. Example: warehouseno 2 and an object whose
                ' key is 2 replaces the instance silently; key 3 stores 3 and notifies.
                If _warehouseno IsNot Nothing AndAlso _warehouseno = ob.__primarykey Then
                    __changed = False
                Else
                    _warehouseno = Convert.ToInt32(ob.__primarykey)
                    __changed = True
                End If
            End If
            ' The notification uses the key column name, matching the warehouseno setter.
            If __changed = True Then PropertyHasChanged("warehouseno")
        End Sub
        ''' <summary>
        ''' Cached warehouse object, kept in step with _warehouseno by loadWarehouse, setWarehouse
        ''' and the warehouseno setter.
        ''' </summary>
        Private   _Warehouse as Global.melredor.Stock.Stock_Warehouse = Nothing


        ''' <summary>
        '''   -- quantity_on_hand - actual fisically available on store location (not reserved and not available for other transactions than reservations  
        ''' DECIMAL(14, 6) default 0  default 0
        ''' </summary>
        <DataMember()> _
        Public Overridable Property quantity_on_hand As Decimal
        Get
          Return _quantity_on_hand
        End Get
        Set(value As Decimal)
          Dim __changed as Boolean = false
          ' The leading 1 = 1 is a constant true, so only the bound test matters. A value above
          ' the largest number Main.MaxValuePrecisionScale reports for DECIMAL(14, 6) is cut down
          ' to that bound, so a stored value fits the column. While the attached context is
          ' loading, the out-of-range value is kept as given.
          If 1 = 1 AndAlso value > Main.MaxValuePrecisionScale(14, 6) Then
            if _ddx is nothing OrElse not _ddx._loading Then value = Main.MaxValuePrecisionScale(14, 6)
          End If
          ' Lower bound, mirroring the upper one. Below the minimum reported for precision 14 and
          ' scale 6, the value is raised to that minimum unless the context is loading.
          If 1 = 1 AndAlso value < Main.MinValuePrecisionScale(14, 6) Then
            if _ddx is nothing OrElse not _ddx._loading Then value = Main.MinValuePrecisionScale(14, 6)
          End If
          ' PropertyModify sees the value after clamping, and its result is not clamped again.
          value = PropertyModify( "quantity_on_hand", value)
          ' Decimal comparison ignores trailing zeros, so 1.50 replacing 1.5 is not a change and
          ' raises no notification.
          if _quantity_on_hand <> value then __changed = true
          If __changed then
            _quantity_on_hand = value
            PropertyHasChanged( "quantity_on_hand" )
          End If
        End Set
        End Property
        ''' <summary>
        ''' Backing field for quantity_on_hand. The bulk loaders write it directly: _FromSQLReader
        ''' caps it only from above, and _FromDictionary does not cap it.
        ''' </summary>
        Private   _quantity_on_hand as Decimal

        ''' <summary>
        '''   -- quantity_reserved - but not in realtime on order_items table, only after confirm temp reservations -> OrderConfirmOPE called 
        ''' DECIMAL(14, 6) default 0  default 0
        ''' </summary>
        <DataMember()> _
        Public Overridable Property quantity_reserved As Decimal
        Get
          Return _quantity_reserved
        End Get
        Set(value As Decimal)
          Dim __changed as Boolean = false
          ' Same clamp to the DECIMAL(14, 6) range as quantity_on_hand, skipped while the context
          ' is loading.
          If 1 = 1 AndAlso value > Main.MaxValuePrecisionScale(14, 6) Then
            if _ddx is nothing OrElse not _ddx._loading Then value = Main.MaxValuePrecisionScale(14, 6)
          End If
          If 1 = 1 AndAlso value < Main.MinValuePrecisionScale(14, 6) Then
            if _ddx is nothing OrElse not _ddx._loading Then value = Main.MinValuePrecisionScale(14, 6)
          End If
          ' The change test and notification use the value returned by PropertyModify.
          value = PropertyModify( "quantity_reserved", value)
          if _quantity_reserved <> value then __changed = true
          If __changed then
            _quantity_reserved = value
            PropertyHasChanged( "quantity_reserved" )
          End If
        End Set
        End Property
        Private   _quantity_reserved as Decimal

        ''' <summary>
        '''   -- quantity_available - qunatity_available = qty_on_hand - effective Quantity Available from order_items + added temporary reserved 
        ''' DECIMAL(14, 6) default 0  default 0
        ''' </summary>
        <DataMember()> _
        Public Overridable Property quantity_available As Decimal
        Get
          Return _quantity_available
        End Get
        Set(value As Decimal)
          Dim __changed as Boolean = false
          ' Clamped to the DECIMAL(14, 6) range like the other quantities. This setter stores the
          ' value it is given; no other field here is read to compute it.
          If 1 = 1 AndAlso value > Main.MaxValuePrecisionScale(14, 6) Then
            if _ddx is nothing OrElse not _ddx._loading Then value = Main.MaxValuePrecisionScale(14, 6)
          End If
          If 1 = 1 AndAlso value < Main.MinValuePrecisionScale(14, 6) Then
            if _ddx is nothing OrElse not _ddx._loading Then value = Main.MinValuePrecisionScale(14, 6)
          End If
          value = PropertyModify( "quantity_available", value)
          if _quantity_available <> value then __changed = true
          If __changed then
            _quantity_available = value
            PropertyHasChanged( "quantity_available" )
          End If
        End Set
        End Property
        Private   _quantity_available as Decimal

        ''' <summary>
        '''   -- quantity_order - ordered by director and auto by ORDER_RESTOCK_STOCK_AUTO 
        ''' DECIMAL(14, 6) default 0  default 0
        ''' </summary>
        <DataMember()> _
        Public Overridable Property quantity_order As Decimal
        Get
          Return _quantity_order
        End Get
        Set(value As Decimal)
          Dim __changed as Boolean = false
          ' Range clamp for DECIMAL(14, 6), with the same exception for loading.
          If 1 = 1 AndAlso value > Main.MaxValuePrecisionScale(14, 6) Then
            if _ddx is nothing OrElse not _ddx._loading Then value = Main.MaxValuePrecisionScale(14, 6)
          End If
          If 1 = 1 AndAlso value < Main.MinValuePrecisionScale(14, 6) Then
            if _ddx is nothing OrElse not _ddx._loading Then value = Main.MinValuePrecisionScale(14, 6)
          End If
          value = PropertyModify( "quantity_order", value)
          if _quantity_order <> value then __changed = true
          If __changed then
            _quantity_order = value
            PropertyHasChanged( "quantity_order" )
          End If
        End Set
        End Property
        Private   _quantity_order as Decimal

        ''' <summary>
        '''   -- sales_avg - quantity - moving average on 2 decimal places 
        ''' DECIMAL(12, 2) default NULL  default NULL
        ''' </summary>
        <DataMember()> _
        Public Overridable Property sales_avg As Decimal
        Get
          Return _sales_avg
        End Get
        Set(value As Decimal)
          Dim __changed as Boolean = false
          ' This column uses precision 12 and scale 2, so its bounds come from
          ' MaxValuePrecisionScale(12, 2) and MinValuePrecisionScale(12, 2), not the (14, 6) used
          ' elsewhere. The setter clamps to the range only; it does not round to two decimals.
          If 1 = 1 AndAlso value > Main.MaxValuePrecisionScale(12, 2) Then
            if _ddx is nothing OrElse not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
          End If
          If 1 = 1 AndAlso value < Main.MinValuePrecisionScale(12, 2) Then
            if _ddx is nothing OrElse not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
          End If
          ' Although the column allows NULL, the property is a plain Decimal, so an empty database
          ' value is held here as 0.
          value = PropertyModify( "sales_avg", value)
          if _sales_avg <> value then __changed = true
          If __changed then
            _sales_avg = value
            PropertyHasChanged( "sales_avg" )
          End If
        End Set
        End Property
        Private   _sales_avg as Decimal

        ''' <summary> 
        ''' -- reorderlevel - minimalni zasoba na sklade ktere se vyplni objednanim zbozi ode me
        ''' DECIMAL(14, 6) default 0  default 0
        ''' </summary>
        <DataMember()> _
        Public Overridable Property reorderlevel As Decimal
        Get
          Return _reorderlevel
        End Get
        Set(value As Decimal)
          Dim __changed as Boolean = false
          ' Clamp to the DECIMAL(14, 6) range, skipped while loading.
          If 1 = 1 AndAlso value > Main.MaxValuePrecisionScale(14, 6) Then
            if _ddx is nothing OrElse not _ddx._loading Then value = Main.MaxValuePrecisionScale(14, 6)
          End If
          If 1 = 1 AndAlso value < Main.MinValuePrecisionScale(14, 6) Then
            if _ddx is nothing OrElse not _ddx._loading Then value = Main.MinValuePrecisionScale(14, 6)
          End If
          ' This setter does not check reorderlevel against minlevel or maxlevel; each level is
          ' stored on its own.
          value = PropertyModify( "reorderlevel", value)
          if _reorderlevel <> value then __changed = true
          If __changed then
            _reorderlevel = value
            PropertyHasChanged( "reorderlevel" )
          End If
        End Set
        End Property
        Private   _reorderlevel as Decimal

        ''' <summary>
        '''   -- maxlevel - maximalni zasoba na sklade kam bych rad natlacil zbozi na sklad 
        ''' DECIMAL(14, 6) default 0  default 0
        ''' </summary>
        <DataMember()> _
        Public Overridable Property maxlevel As Decimal
        Get
          Return _maxlevel
        End Get
        Set(value As Decimal)
          Dim __changed as Boolean = false
          ' DECIMAL(14, 6) clamp, same rules as the other quantities.
          If 1 = 1 AndAlso value > Main.MaxValuePrecisionScale(14, 6) Then
            if _ddx is nothing OrElse not _ddx._loading Then value = Main.MaxValuePrecisionScale(14, 6)
          End If
          If 1 = 1 AndAlso value < Main.MinValuePrecisionScale(14, 6) Then
            if _ddx is nothing OrElse not _ddx._loading Then value = Main.MinValuePrecisionScale(14, 6)
          End If
          value = PropertyModify( "maxlevel", value)
          if _maxlevel <> value then __changed = true
          If __changed then
            _maxlevel = value
            PropertyHasChanged( "maxlevel" )
          End If
        End Set
        End Property
        Private   _maxlevel as Decimal

        ''' <summary>
        '''   -- minlevel - minimalni zasoba na sklade o ktizne si jeste rekneme ze to ujde = vetsi/roven nez nula^^
        ''' DECIMAL(14, 6) default 0  default 0
        ''' </summary>
        <DataMember()> _
        Public Overridable Property minlevel As Decimal
        Get
          Return _minlevel
        End Get
        Set(value As Decimal)
          Dim __changed as Boolean = false
          ' Clamp to the DECIMAL(14, 6) range. A negative value inside that range is stored
          ' unchanged.
          If 1 = 1 AndAlso value > Main.MaxValuePrecisionScale(14, 6) Then
            if _ddx is nothing OrElse not _ddx._loading Then value = Main.MaxValuePrecisionScale(14, 6)
          End If
          If 1 = 1 AndAlso value < Main.MinValuePrecisionScale(14, 6) Then
            if _ddx is nothing OrElse not _ddx._loading Then value = Main.MinValuePrecisionScale(14, 6)
          End If
          value = PropertyModify( "minlevel", value)
          if _minlevel <> value then __changed = true
          If __changed then
            _minlevel = value
            PropertyHasChanged( "minlevel" )
          End If
        End Set
        End Property
        Private   _minlevel as Decimal

        ''' <summary>
        '''   -- maxlevel - predlozeny auto doporuceny automaticky spocitany 50% z priemeru a nalepime si na zaklade mnh overheadu pro predvidatelnou (mene %) skodu+zpomaleni dodavek 
        ''' DECIMAL(14, 6) default 0  default 0
        ''' </summary>
        <DataMember()> _
        Public Overridable Property maxlevel_suggested As Decimal
        Get
          Return _maxlevel_suggested
        End Get
        Set(value As Decimal)
          Dim __changed as Boolean = false
          ' DECIMAL(14, 6) clamp, skipped while the context is loading.
          If 1 = 1 AndAlso value > Main.MaxValuePrecisionScale(14, 6) Then
            if _ddx is nothing OrElse not _ddx._loading Then value = Main.MaxValuePrecisionScale(14, 6)
          End If
          If 1 = 1 AndAlso value < Main.MinValuePrecisionScale(14, 6) Then
            if _ddx is nothing OrElse not _ddx._loading Then value = Main.MinValuePrecisionScale(14, 6)
          End If
          value = PropertyModify( "maxlevel_suggested", value)
          if _maxlevel_suggested <> value then __changed = true
          If __changed then
            _maxlevel_suggested = value
            PropertyHasChanged( "maxlevel_suggested" )
          End If
        End Set
        End Property
        Private   _maxlevel_suggested as Decimal

        ''' <summary>
        '''   -- minlevel - predlozeny auto doporuceny automaticky spocitany 50% z priemeru a nalepime si na zaklade mnoho expirace/zakazniku/produktu 
        ''' DECIMAL(14, 6) default 0  default 0
        ''' </summary>
        <DataMember()> _
        Public Overridable Property minlevel_suggested As Decimal
        Get
          Return _minlevel_suggested
        End Get
        Set(value As Decimal)
          Dim __changed as Boolean = false
          ' DECIMAL(14, 6) clamp, skipped while the context is loading.
          If 1 = 1 AndAlso value > Main.MaxValuePrecisionScale(14, 6) Then
            if _ddx is nothing OrElse not _ddx._loading Then value = Main.MaxValuePrecisionScale(14, 6)
          End If
          If 1 = 1 AndAlso value < Main.MinValuePrecisionScale(14, 6) Then
            if _ddx is nothing OrElse not _ddx._loading Then value = Main.MinValuePrecisionScale(14, 6)
          End If
          value = PropertyModify( "minlevel_suggested", value)
          if _minlevel_suggested <> value then __changed = true
          If __changed then
            _minlevel_suggested = value
            PropertyHasChanged( "minlevel_suggested" )
          End If
        End Set
        End Property
        Private   _minlevel_suggested as Decimal

        ''' <summary>
        '''   -- quantity_order_suggested_static - predlozeny auto doporuceny vypocet z minulosti za rok +/- rozhodovaci uvaha nakupcho, vychazi z zadaneho avg obratu za rok, melo by reflektovat, ze obcas je v rocich boom a recese obchodu takze to moze vychazet neresnce podle situace 
        ''' DECIMAL(14, 6) default 0  default 0
        ''' </summary>
        <DataMember()> _
        Public Overridable Property qty_order_suggested_static As Decimal
        Get
          Return _qty_order_suggested_static
        End Get
        Set(value As Decimal)
          Dim __changed as Boolean = false
          ' DECIMAL(14, 6) clamp, skipped while the context is loading.
          If 1 = 1 AndAlso value > Main.MaxValuePrecisionScale(14, 6) Then
            if _ddx is nothing OrElse not _ddx._loading Then value = Main.MaxValuePrecisionScale(14, 6)
          End If
          If 1 = 1 AndAlso value < Main.MinValuePrecisionScale(14, 6) Then
            if _ddx is nothing OrElse not _ddx._loading Then value = Main.MinValuePrecisionScale(14, 6)
          End If
          value = PropertyModify( "qty_order_suggested_static", value)
          if _qty_order_suggested_static <> value then __changed = true
          If __changed then
            _qty_order_suggested_static = value
            PropertyHasChanged( "qty_order_suggested_static" )
          End If
        End Set
        End Property
        Private   _qty_order_suggested_static as Decimal

        ''' <summary>
        '''   -- quantity_order_suggested_regression - predlozeny auto doporuceny vypocet summ kumulativni (zatim) regrese z min 3 rovnych mesicu poslednich 12 mesicu zvazik dvakrat predchoziho roku, 1?-MAPE (+2 mesice pro rozbeh nakupciho ze by se nasobi x1.5, pokud predvidana % prezkoumatelnosti data provediho na 12 neuprammeri na mene stredni percentualni odchylce nez pri trendu za 1/4 roku). Trendove funkce jsou maximalne polynom 2. radu, nic vyssi. 
        ''' DECIMAL(14, 6) default 0  default 0
        ''' </summary>
        <DataMember()> _
        Public Overridable Property qty_order_suggested_regression As Decimal
        Get
          Return _qty_order_suggested_regression
        End Get
        Set(value As Decimal)
          Dim __changed as Boolean = false
          ' DECIMAL(14, 6) clamp. The value is stored as given, with no calculation in this class.
          If 1 = 1 AndAlso value > Main.MaxValuePrecisionScale(14, 6) Then
            if _ddx is nothing OrElse not _ddx._loading Then value = Main.MaxValuePrecisionScale(14, 6)
          End If
          If 1 = 1 AndAlso value < Main.MinValuePrecisionScale(14, 6) Then
            if _ddx is nothing OrElse not _ddx._loading Then value = Main.MinValuePrecisionScale(14, 6)
          End If
          value = PropertyModify( "qty_order_suggested_regression", value)
          if _qty_order_suggested_regression <> value then __changed = true
          If __changed then
            _qty_order_suggested_regression = value
            PropertyHasChanged( "qty_order_suggested_regression" )
          End If
        End Set
        End Property
        Private   _qty_order_suggested_regression as Decimal

        ''' <summary>
        '''   -- quantity_on_order - i without defined estimated delivery date, if estimated = current_date, then it is shown in orders_needed_
        ''' DECIMAL(14, 6) default 0  default 0
        ''' </summary>
        <DataMember()> _
        Public Overridable Property quantity_on_order As Decimal
        Get
          Return _quantity_on_order
        End Get
        Set(value As Decimal)
          Dim __changed as Boolean = false
          ' DECIMAL(14, 6) clamp, skipped while the context is loading.
          If 1 = 1 AndAlso value > Main.MaxValuePrecisionScale(14, 6) Then
            if _ddx is nothing OrElse not _ddx._loading Then value = Main.MaxValuePrecisionScale(14, 6)
          End If
          If 1 = 1 AndAlso value < Main.MinValuePrecisionScale(14, 6) Then
            if _ddx is nothing OrElse not _ddx._loading Then value = Main.MinValuePrecisionScale(14, 6)
          End If
          value = PropertyModify( "quantity_on_order", value)
          if _quantity_on_order <> value then __changed = true
          If __changed then
            _quantity_on_order = value
            PropertyHasChanged( "quantity_on_order" )
          End If
        End Set
        End Property
        Private   _quantity_on_order as Decimal

        ''' <summary>
        '''   -- quantity_confirmed_demand - reflects orders and orders_expected to effectively know minimal max lvl 
        ''' DECIMAL(14, 6) default 0  default 0
        ''' </summary>
        <DataMember()> _
        Public Overridable Property quantity_confirmed_demand As Decimal
        Get
          Return _quantity_confirmed_demand
        End Get
        Set(value As Decimal)
          Dim __changed as Boolean = false
          ' DECIMAL(14, 6) clamp, skipped while the context is loading.
          If 1 = 1 AndAlso value > Main.MaxValuePrecisionScale(14, 6) Then
            if _ddx is nothing OrElse not _ddx._loading Then value = Main.MaxValuePrecisionScale(14, 6)
          End If
          If 1 = 1 AndAlso value < Main.MinValuePrecisionScale(14, 6) Then
            if _ddx is nothing OrElse not _ddx._loading Then value = Main.MinValuePrecisionScale(14, 6)
          End If
          value = PropertyModify( "quantity_confirmed_demand", value)
          if _quantity_confirmed_demand <> value then __changed = true
          If __changed then
            _quantity_confirmed_demand = value
            PropertyHasChanged( "quantity_confirmed_demand" )
          End If
        End Set
        End Property
        Private   _quantity_confirmed_demand as Decimal

        ''' <summary>
        '''   -- prediction_growth - next month equals to current month x X%, automatic or user inputed number 
        ''' DECIMAL(14, 6) default 0  default 0
        ''' </summary>
        <DataMember()> _
        Public Overridable Property prediction_growth As Decimal
        Get
          Return _prediction_growth
        End Get
        Set(value As Decimal)
          Dim __changed as Boolean = false
          ' DECIMAL(14, 6) clamp; the stored number is not checked against any percentage range.
          If 1 = 1 AndAlso value > Main.MaxValuePrecisionScale(14, 6) Then
            if _ddx is nothing OrElse not _ddx._loading Then value = Main.MaxValuePrecisionScale(14, 6)
          End If
          If 1 = 1 AndAlso value < Main.MinValuePrecisionScale(14, 6) Then
            if _ddx is nothing OrElse not _ddx._loading Then value = Main.MinValuePrecisionScale(14, 6)
          End If
          value = PropertyModify( "prediction_growth", value)
          if _prediction_growth <> value then __changed = true
          If __changed then
            _prediction_growth = value
            PropertyHasChanged( "prediction_growth" )
          End If
        End Set
        End Property
        Private   _prediction_growth as Decimal

        ''' <summary>
        '''   -- prediction_accuracy - reliable calc; (computed from xx amout of past days or min 30)MAPE l (100-..).. oak prediction accuracy 
        ''' DECIMAL(14, 6) default 0  default 0
        ''' </summary>
        <DataMember()> _
        Public Overridable Property prediction_accuracy As Decimal
        Get
          Return _prediction_accuracy
        End Get
        Set(value As Decimal)
          Dim __changed as Boolean = false
          ' DECIMAL(14, 6) clamp, skipped while the context is loading.
          If 1 = 1 AndAlso value > Main.MaxValuePrecisionScale(14, 6) Then
            if _ddx is nothing OrElse not _ddx._loading Then value = Main.MaxValuePrecisionScale(14, 6)
          End If
          If 1 = 1 AndAlso value < Main.MinValuePrecisionScale(14, 6) Then
            if _ddx is nothing OrElse not _ddx._loading Then value = Main.MinValuePrecisionScale(14, 6)
          End If
          value = PropertyModify( "prediction_accuracy", value)
          if _prediction_accuracy <> value then __changed = true
          If __changed then
            _prediction_accuracy = value
            PropertyHasChanged( "prediction_accuracy" )
          End If
        End Set
        End Property
        Private   _prediction_accuracy as Decimal

        ''' <summary>
        '''   -- prediction_next_month_sales - based on accuracy and growth, next month equals to stock lvl conf demand next month and sales avg of past 12 months, caclulated in OrderSuggestOPE 
        ''' DECIMAL(14, 6) default 0  default 0
        ''' </summary>
        <DataMember()> _
        Public Overridable Property prediction_next_month_sales As Decimal
        Get
          Return _prediction_next_month_sales
        End Get
        Set(value As Decimal)
          Dim __changed as Boolean = false
          ' DECIMAL(14, 6) clamp, skipped while the context is loading.
          If 1 = 1 AndAlso value > Main.MaxValuePrecisionScale(14, 6) Then
            if _ddx is nothing OrElse not _ddx._loading Then value = Main.MaxValuePrecisionScale(14, 6)
          End If
          If 1 = 1 AndAlso value < Main.MinValuePrecisionScale(14, 6) Then
            if _ddx is nothing OrElse not _ddx._loading Then value = Main.MinValuePrecisionScale(14, 6)
          End If
          value = PropertyModify( "prediction_next_month_sales", value)
          if _prediction_next_month_sales <> value then __changed = true
          If __changed then
            _prediction_next_month_sales = value
            PropertyHasChanged( "prediction_next_month_sales" )
          End If
        End Set
        End Property
        Private   _prediction_next_month_sales as Decimal

        ''' <summary>
        '''   -- quantity_shortage - shortage should show shortage from lvl if ! minus, and from order_needed if plus 
        ''' DECIMAL(14, 6) default 0  default 0
        ''' </summary>
        <DataMember()> _
        Public Overridable Property quantity_shortage As Decimal
        Get
          Return _quantity_shortage
        End Get
        Set(value As Decimal)
          Dim __changed as Boolean = false
          ' DECIMAL(14, 6) clamp. Negative values within range are kept, so the sign of a shortage
          ' is preserved.
          If 1 = 1 AndAlso value > Main.MaxValuePrecisionScale(14, 6) Then
            if _ddx is nothing OrElse not _ddx._loading Then value = Main.MaxValuePrecisionScale(14, 6)
          End If
          If 1 = 1 AndAlso value < Main.MinValuePrecisionScale(14, 6) Then
            if _ddx is nothing OrElse not _ddx._loading Then value = Main.MinValuePrecisionScale(14, 6)
          End If
          value = PropertyModify( "quantity_shortage", value)
          if _quantity_shortage <> value then __changed = true
          If __changed then
            _quantity_shortage = value
            PropertyHasChanged( "quantity_shortage" )
          End If
        End Set
        End Property
        Private   _quantity_shortage as Decimal

        ''' <summary>
        '''   -- prediction_next_month_manufact 
        ''' DECIMAL(14, 6) default 0  default 0
        ''' </summary>
        <DataMember()> _
        Public Overridable Property prediction_next_month_manufact As Decimal
        Get
          Return _prediction_next_month_manufact
        End Get
        Set(value As Decimal)
          Dim __changed as Boolean = false
          ' DECIMAL(14, 6) clamp, skipped while the context is loading.
          If 1 = 1 AndAlso value > Main.MaxValuePrecisionScale(14, 6) Then
            if _ddx is nothing OrElse not _ddx._loading Then value = Main.MaxValuePrecisionScale(14, 6)
          End If
          If 1 = 1 AndAlso value < Main.MinValuePrecisionScale(14, 6) Then
            if _ddx is nothing OrElse not _ddx._loading Then value = Main.MinValuePrecisionScale(14, 6)
          End If
          value = PropertyModify( "prediction_next_month_manufact", value)
          if _prediction_next_month_manufact <> value then __changed = true
          If __changed then
            _prediction_next_month_manufact = value
            PropertyHasChanged( "prediction_next_month_manufact" )
          End If
        End Set
        End Property
        Private   _prediction_next_month_manufact as Decimal

        ''' <summary>
        '''   -- manufact_needed_conf_demand 
        ''' DECIMAL(14, 6) default 0  default 0
        ''' </summary>
        <DataMember()> _
        Public Overridable Property manufact_needed_conf_demand As Decimal
        Get
          Return _manufact_needed_conf_demand
        End Get
        Set(value As Decimal)
          Dim __changed as Boolean = false
          ' DECIMAL(14, 6) clamp, skipped while the context is loading.
          If 1 = 1 AndAlso value > Main.MaxValuePrecisionScale(14, 6) Then
            if _ddx is nothing OrElse not _ddx._loading Then value = Main.MaxValuePrecisionScale(14, 6)
          End If
          If 1 = 1 AndAlso value < Main.MinValuePrecisionScale(14, 6) Then
            if _ddx is nothing OrElse not _ddx._loading Then value = Main.MinValuePrecisionScale(14, 6)
          End If
          value = PropertyModify( "manufact_needed_conf_demand", value)
          if _manufact_needed_conf_demand <> value then __changed = true
          If __changed then
            _manufact_needed_conf_demand = value
            PropertyHasChanged( "manufact_needed_conf_demand" )
          End If
        End Set
        End Property
        Private   _manufact_needed_conf_demand as Decimal

        ''' <summary> 
        ''' -- last modified
        ''' DATETIME default NULL  default NULL
        ''' </summary>
        <DataMember()> _
        Public Overridable Property c_modified As Date?
        Get
          Return _c_modified
        End Get
        Set(value As Date?)
          Dim __changed as Boolean = false
          ' The date has no range clamp and no zero-to-empty rule; only PropertyModify may adjust
          ' it.
          value = PropertyModify( "c_modified", value)
          If not value Is Nothing Then
            ' Equals on Date? compares the full DateTime value, so a time differing by one tick
            ' counts as a change.
            If not value.Equals( _c_modified ) Then __changed = true
          Else
            If not _c_modified Is Nothing Then __changed = true
          End If
          If __changed then
            _c_modified = value
            PropertyHasChanged( "c_modified" )
          End If
        End Set
        End Property
        Private   _c_modified as Date?


#End Region

#Region "Copy From / To Dictionary or Reader"

        ''' <summary>
        ''' Builds the table of accepted field names and their types that SanitizeDictionary checks
        ''' an incoming dictionary against. Each call builds a fresh dictionary. Add throws on a
        ''' repeated key, so each name may appear only once. The 25 passed to the constructor is
        ''' only an initial capacity; the dictionary grows to hold every entry added.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim result As New Dictionary(Of String, Type)(25)
            result.Add("warehouselevelno", GetType(Integer))
            result.Add("stockno", GetType(Integer?))
            ' The navigation names Stock, Unit and Warehouse are listed with the Integer? type of
            ' their key columns. _FromDictionary reads only the key names, so a value arriving
            ' under a navigation name is not copied into any field there.
            result.Add("Stock", GetType(Integer?))
            result.Add("unitno", GetType(Integer?))
            result.Add("Unit", GetType(Integer?))
            result.Add("warehouseno", GetType(Integer?))
            result.Add("Warehouse", GetType(Integer?))
            result.Add("quantity_on_hand", GetType(Decimal))
            result.Add("quantity_reserved", GetType(Decimal))
            result.Add("quantity_available", GetType(Decimal))
            result.Add("quantity_order", GetType(Decimal))
            result.Add("sales_avg", GetType(Decimal))
            result.Add("reorderlevel", GetType(Decimal))
            result.Add("maxlevel", GetType(Decimal))
            result.Add("minlevel", GetType(Decimal))
            result.Add("maxlevel_suggested", GetType(Decimal))
            result.Add("minlevel_suggested", GetType(Decimal))
            result.Add("qty_order_suggested_static", GetType(Decimal))
            result.Add("qty_order_suggested_regression", GetType(Decimal))
            result.Add("quantity_on_order", GetType(Decimal))
            result.Add("quantity_confirmed_demand", GetType(Decimal))
            result.Add("prediction_growth", GetType(Decimal))
            result.Add("prediction_accuracy", GetType(Decimal))
            result.Add("prediction_next_month_sales", GetType(Decimal))
            result.Add("quantity_shortage", GetType(Decimal))
            result.Add("prediction_next_month_manufact", GetType(Decimal))
            result.Add("manufact_needed_conf_demand", GetType(Decimal))
            result.Add("c_modified", GetType(Date?))
            Return result
        End Function

        ''' <summary>
        ''' Shared entry point that sanitizes a dictionary against this type's _Fields. Shadows
        ''' hides the base member of the same name, so the version called depends on the type it is
        ''' called through.
        ''' </summary>
        Public Shared Shadows Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return SanitizeDictionary(_Fields, dict)
        End Function

        ''' <summary>
        ''' Bulk copy from a name/value dictionary into the backing fields. Only keys that are
        ''' present are applied; any other field keeps its current value. The fields are written
        ''' directly, so PropertyModify, range clamps, existence checks and PropertyHasChanged do
        ''' not run, and cached related objects are not cleared. Each Object value is converted to
        ''' the field type at run time, and an incompatible value raises InvalidCastException
        ''' partway through, leaving earlier fields already copied.
        ''' </summary>
        Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            ' With sanitize set, the dictionary is first filtered through _Fields, and the result
            ' replaces the caller's reference for the rest of the method.
            If sanitize Then dict = _SanitizeDictionary(dict)
            Dim tmpObj As Object = Nothing
            If dict.TryGetValue("warehouselevelno", tmpObj) Then
                If tmpObj Is DBNull.Value Then
                    ' DBNull becomes Nothing, which for an Integer key means 0.
                    _warehouselevelno = Nothing
                Else
                    _warehouselevelno = tmpObj
                End If
            End If
            ' Only the number changes here. A Stmaster already in _Stock stays cached, and the
            ' Stock getter returns it without comparing keys; loadStock, by contrast, refetches
            ' when the keys differ.
            If dict.TryGetValue("stockno", tmpObj) Then
                If tmpObj Is DBNull.Value Then
                    _stockno = Nothing
                Else
                    ' An Integer value fits directly. A zero here is stored as 0 and is not turned
                    ' into an empty value as the setter would do.
                    _stockno = tmpObj
                End If
            End If
            ' Same rule as stockno: DBNull clears the number, and the cached Unit is left in
            ' place.
            If dict.TryGetValue("unitno", tmpObj) Then
                If tmpObj Is DBNull.Value Then
                    _unitno = Nothing
                Else
                    _unitno = tmpObj
                End If
            End If
            ' Same rule for the warehouse key; the cached Warehouse object is not dropped.
            If dict.TryGetValue("warehouseno", tmpObj) Then
                If tmpObj Is DBNull.Value Then
                    _warehouseno = Nothing
                Else
                    _warehouseno = tmpObj
                End If
            End If
            If dict.TryGetValue("quantity_on_hand", tmpObj) Then
                If tmpObj Is DBNull.Value Then
                    ' For the non-nullable Decimal fields, DBNull stores 0.
                    _quantity_on_hand = Nothing
                Else
                    ' The value is copied without the DECIMAL(14, 6) clamp the setter applies, so
                    ' an out-of-range number is kept as given.
                    _quantity_on_hand = tmpObj
                End If
            End If
            If dict.TryGetValue("quantity_reserved", tmpObj) Then
                If tmpObj Is DBNull.Value Then
                    _quantity_reserved = Nothing
                Else
                    _quantity_reserved = tmpObj
                End If
            End If
            If dict.TryGetValue("quantity_available", tmpObj) Then
                If tmpObj Is DBNull.Value Then
                    _quantity_available = Nothing
                Else
                    _quantity_available = tmpObj
                End If
            End If
            If dict.TryGetValue("quantity_order", tmpObj) Then
                If tmpObj Is DBNull.Value Then
                    _quantity_order = Nothing
                Else
                    _quantity_order = tmpObj
                End If
            End If
            ' sales_avg follows the same direct copy; its (12, 2) bounds are not applied here
            ' either.
            If dict.TryGetValue("sales_avg", tmpObj) Then
                If tmpObj Is DBNull.Value Then
                    _sales_avg = Nothing
                Else
                    _sales_avg = tmpObj
                End If
            End If
            If dict.TryGetValue("reorderlevel", tmpObj) Then
                If tmpObj Is DBNull.Value Then
                    _reorderlevel = Nothing
                Else
                    _reorderlevel = tmpObj
                End If
            End If
            If dict.TryGetValue("maxlevel", tmpObj) Then
                If tmpObj Is DBNull.Value Then
                    _maxlevel = Nothing
                Else
                    _maxlevel = tmpObj
                End If
            End If
            If dict.TryGetValue("minlevel", tmpObj) Then
                If tmpObj Is DBNull.Value Then
                    _minlevel = Nothing
                Else
                    _minlevel = tmpObj
                End If
            End If
            If dict.TryGetValue("maxlevel_suggested", tmpObj) Then
                If tmpObj Is DBNull.Value Then
                    _maxlevel_suggested = Nothing
                Else
                    _maxlevel_suggested = tmpObj
                End If
            End If
            If dict.TryGetValue("minlevel_suggested", tmpObj) Then
                If tmpObj Is DBNull.Value Then
                    _minlevel_suggested = Nothing
                Else
                    _minlevel_suggested = tmpObj
                End If
            End If
            If dict.TryGetValue("qty_order_suggested_static", tmpObj) Then
                If tmpObj Is DBNull.Value Then
                    _qty_order_suggested_static = Nothing
                Else
                    _qty_order_suggested_static = tmpObj
                End If
            End If
            If dict.TryGetValue("qty_order_suggested_regression", tmpObj) Then
                If tmpObj Is DBNull.Value Then
                    _qty_order_suggested_regression = Nothing
                Else
                    _qty_order_suggested_regression = tmpObj
                End If
            End If
            If dict.TryGetValue("quantity_on_order", tmpObj) Then
                If tmpObj Is DBNull.Value Then
                    _quantity_on_order = Nothing
                Else
                    _quantity_on_order = tmpObj
                End If
            End If
            If dict.TryGetValue("quantity_confirmed_demand", tmpObj) Then
                If tmpObj Is DBNull.Value Then
                    _quantity_confirmed_demand = Nothing
                Else
                    _quantity_confirmed_demand = tmpObj
                End If
            End If
            If dict.TryGetValue("prediction_growth", tmpObj) Then
                If tmpObj Is DBNull.Value Then
                    _prediction_growth = Nothing
                Else
                    _prediction_growth = tmpObj
                End If
            End If
            If dict.TryGetValue("prediction_accuracy", tmpObj) Then
                If tmpObj Is DBNull.Value Then
                    _prediction_accuracy = Nothing
                Else
                    _prediction_accuracy = tmpObj
                End If
            End If
            If dict.TryGetValue("prediction_next_month_sales", tmpObj) Then
                If tmpObj Is DBNull.Value Then
                    _prediction_next_month_sales = Nothing
                Else
                    _prediction_next_month_sales = tmpObj
                End If
            End If
            If dict.TryGetValue("quantity_shortage", tmpObj) Then
                If tmpObj Is DBNull.Value Then
                    _quantity_shortage = Nothing
                Else
                    _quantity_shortage = tmpObj
                End If
            End If
            If dict.TryGetValue("prediction_next_month_manufact", tmpObj) Then
                If tmpObj Is DBNull.Value Then
                    _prediction_next_month_manufact = Nothing
                Else
                    _prediction_next_month_manufact = tmpObj
                End If
            End If
            If dict.TryGetValue("manufact_needed_conf_demand", tmpObj) Then
                If tmpObj Is DBNull.Value Then
                    _manufact_needed_conf_demand = Nothing
                Else
                    _manufact_needed_conf_demand = tmpObj
                End If
            End If
            ' DBNull clears the date, giving an empty Date? rather than a default date.
            If dict.TryGetValue("c_modified", tmpObj) Then
                If tmpObj Is DBNull.Value Then
                    _c_modified = Nothing
                Else
                    _c_modified = tmpObj
                End If
            End If
        End Sub

        ''' <summary>
        ''' Produces a dictionary whose keys are the same names _FromDictionary reads, so its output
        ''' can be fed back to restore the numbers. It holds the 25 column values but no related
        ''' objects or navigation names. Empty nullable fields are boxed as Nothing rather than
        ''' DBNull.Value, and a new dictionary is built on each call.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim result As New Dictionary(Of String, Object)(25)
            result.Add("warehouselevelno", _warehouselevelno)
            result.Add("stockno", _stockno)
            result.Add("unitno", _unitno)
            result.Add("warehouseno", _warehouseno)
            result.Add("quantity_on_hand", _quantity_on_hand)
            result.Add("quantity_reserved", _quantity_reserved)
            result.Add("quantity_available", _quantity_available)
            result.Add("quantity_order", _quantity_order)
            result.Add("sales_avg", _sales_avg)
            result.Add("reorderlevel", _reorderlevel)
            result.Add("maxlevel", _maxlevel)
            result.Add("minlevel", _minlevel)
            result.Add("maxlevel_suggested", _maxlevel_suggested)
            result.Add("minlevel_suggested", _minlevel_suggested)
            result.Add("qty_order_suggested_static", _qty_order_suggested_static)
            result.Add("qty_order_suggested_regression", _qty_order_suggested_regression)
            result.Add("quantity_on_order", _quantity_on_order)
            result.Add("quantity_confirmed_demand", _quantity_confirmed_demand)
            result.Add("prediction_growth", _prediction_growth)
            result.Add("prediction_accuracy", _prediction_accuracy)
            result.Add("prediction_next_month_sales", _prediction_next_month_sales)
            result.Add("quantity_shortage", _quantity_shortage)
            result.Add("prediction_next_month_manufact", _prediction_next_month_manufact)
            result.Add("manufact_needed_conf_demand", _manufact_needed_conf_demand)
            result.Add("c_modified", _c_modified)
            Return result
        End Function

        ''' <summary>
        ''' Fills the backing fields from the current row of a data reader. colidx maps column names
        ''' to ordinals, and any column missing from it is skipped, so a partial SELECT fills only
        ''' those fields. Like _FromDictionary, it bypasses the setters and leaves cached related
        ''' objects in place. The reader must already be positioned on a row.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
            Dim cIdx As Integer = 0
            If colidx.TryGetValue("warehouselevelno", cIdx) Then
                If reader.IsDBNull(cIdx) Then
                    _warehouselevelno = Nothing
                Else
                    ' GetInt32 requires the column to hold an integer type; a column of another
                    ' type raises an exception instead of being converted.
                    _warehouselevelno = reader.GetInt32(cIdx)
                End If
            End If
            If colidx.TryGetValue("stockno", cIdx) Then
                If reader.IsDBNull(cIdx) Then
                    _stockno = Nothing
                Else
                    ' Foreign keys are read as they are, so a stored 0 becomes 0 here, not the
                    ' empty value the setter would produce.
                    _stockno = reader.GetInt32(cIdx)
                End If
            End If
            If colidx.TryGetValue("unitno", cIdx) Then
                If reader.IsDBNull(cIdx) Then
                    _unitno = Nothing
                Else
                    _unitno = reader.GetInt32(cIdx)
                End If
            End If
            If colidx.TryGetValue("warehouseno", cIdx) Then
                If reader.IsDBNull(cIdx) Then
                    _warehouseno = Nothing
                Else
                    _warehouseno = reader.GetInt32(cIdx)
                End If
            End If
            If colidx.TryGetValue("quantity_on_hand", cIdx) Then
                If reader.IsDBNull(cIdx) Then
                    _quantity_on_hand = Nothing
                Else
                    ' Math.Min applies only the upper DECIMAL(14, 6) bound, and it applies even
                    ' while the context is loading, unlike the setter. Example: a database value
                    ' above the bound B is stored as B, while a value below the lower bound is
                    ' kept unchanged because no Math.Max follows.
                    _quantity_on_hand = Math.Min(reader.GetDecimal(cIdx), Main.MaxValuePrecisionScale(14, 6))
                End If
            End If
            If colidx.TryGetValue("quantity_reserved", cIdx) Then
                If reader.IsDBNull(cIdx) Then
                    _quantity_reserved = Nothing
                Else
                    ' Same upper-bound cap as quantity_on_hand.
                    _quantity_reserved = Math.Min(reader.GetDecimal(cIdx), Main.MaxValuePrecisionScale(14, 6))
                End If
            End If
            If colidx.TryGetValue("quantity_available", cIdx) Then
                If reader.IsDBNull(cIdx) Then
                    _quantity_available = Nothing
                Else
                    _quantity_available = Math.Min(reader.GetDecimal(cIdx), Main.MaxValuePrecisionScale(14, 6))
                End If
            End If
            If colidx.TryGetValue("quantity_order", cIdx) Then
                If reader.IsDBNull(cIdx) Then
                    _quantity_order = Nothing
                Else
                    _quantity_order = Math.Min(reader.GetDecimal(cIdx), Main.MaxValuePrecisionScale(14, 6))
                End If
            End If
            If colidx.TryGetValue("sales_avg", cIdx) Then
                If reader.IsDBNull(cIdx) Then
                    _sales_avg = Nothing
                Else
                    ' sales_avg is capped with the (12, 2) bound, matching its setter's upper
                    ' limit.
                    _sales_avg = Math.Min(reader.GetDecimal(cIdx), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("reorderlevel", cIdx) Then
                If reader.IsDBNull(cIdx) Then
                    _reorderlevel = Nothing
                Else
                    _reorderlevel = Math.Min(reader.GetDecimal(cIdx), Main.MaxValuePrecisionScale(14, 6))
                End If
            End If
            If colidx.TryGetValue("maxlevel", cIdx) Then
                If reader.IsDBNull(cIdx) Then
                    _maxlevel = Nothing
                Else
                    _maxlevel = Math.Min(reader.GetDecimal(cIdx), Main.MaxValuePrecisionScale(14, 6))
                End If
            End If
            If colidx.TryGetValue("minlevel", cIdx) Then
                If reader.IsDBNull(cIdx) Then
                    _minlevel = Nothing
                Else
                    _minlevel = Math.Min(reader.GetDecimal(cIdx), Main.MaxValuePrecisionScale(14, 6))
                End If
            End If
            If colidx.TryGetValue("maxlevel_suggested", cIdx) Then
                If reader.IsDBNull(cIdx) Then
                    _maxlevel_suggested = Nothing
                Else
                    _maxlevel_suggested = Math.Min(reader.GetDecimal(cIdx), Main.MaxValuePrecisionScale(14, 6))
                End If
            End If
            If colidx.TryGetValue("minlevel_suggested", cIdx) Then
                If reader.IsDBNull(cIdx) Then
                    _minlevel_suggested = Nothing
                Else
                    _minlevel_suggested = Math.Min(reader.GetDecimal(cIdx), Main.MaxValuePrecisionScale(14, 6))
                End If
            End If
            If colidx.TryGetValue("qty_order_suggested_static", cIdx) Then
                If reader.IsDBNull(cIdx) Then
                    _qty_order_suggested_static = Nothing
                Else
                    _qty_order_suggested_static = Math.Min(reader.GetDecimal(cIdx), Main.MaxValuePrecisionScale(14, 6))
                End If
            End If
            If colidx.TryGetValue("qty_order_suggested_regression", cIdx) Then
                If reader.IsDBNull(cIdx) Then
                    _qty_order_suggested_regression = Nothing
                Else
                    _qty_order_suggested_regression = Math.Min(reader.GetDecimal(cIdx), Main.MaxValuePrecisionScale(14, 6))
                End If
            End If
            If colidx.TryGetValue("quantity_on_order", cIdx) Then
                If reader.IsDBNull(cIdx) Then
                    _quantity_on_order = Nothing
                Else
                    _quantity_on_order = Math.Min(reader.GetDecimal(cIdx), Main.MaxValuePrecisionScale(14, 6))
                End If
            End If
            If colidx.TryGetValue("quantity_confirmed_demand", cIdx) Then
                If reader.IsDBNull(cIdx) Then
                    _quantity_confirmed_demand = Nothing
                Else
                    _quantity_confirmed_demand = Math.Min(reader.GetDecimal(cIdx), Main.MaxValuePrecisionScale(14, 6))
                End If
            End If
            If colidx.TryGetValue("prediction_growth", cIdx) Then
                If reader.IsDBNull(cIdx) Then
                    _prediction_growth = Nothing
                Else
                    ' Upper cap only; a negative growth figure is read unchanged.
                    _prediction_growth = Math.Min(reader.GetDecimal(cIdx), Main.MaxValuePrecisionScale(14, 6))
                End If
            End If
            If colidx.TryGetValue("prediction_accuracy", cIdx) Then
                If reader.IsDBNull(cIdx) Then
                    _prediction_accuracy = Nothing
                Else
                    _prediction_accuracy = Math.Min(reader.GetDecimal(cIdx), Main.MaxValuePrecisionScale(14, 6))
                End If
            End If
            If colidx.TryGetValue("prediction_next_month_sales", cIdx) Then
                If reader.IsDBNull(cIdx) Then
                    _prediction_next_month_sales = Nothing
                Else
                    _prediction_next_month_sales = Math.Min(reader.GetDecimal(cIdx), Main.MaxValuePrecisionScale(14, 6))
                End If
            End If
            If colidx.TryGetValue("quantity_shortage", cIdx) Then
                If reader.IsDBNull(cIdx) Then
                    _quantity_shortage = Nothing
                Else
                    ' Upper cap only, so negative shortage values are kept exactly as stored.
                    _quantity_shortage = Math.Min(reader.GetDecimal(cIdx), Main.MaxValuePrecisionScale(14, 6))
                End If
            End If
            If colidx.TryGetValue("prediction_next_month_manufact", cIdx) Then
                If reader.IsDBNull(cIdx) Then
                    _prediction_next_month_manufact = Nothing
                Else
                    _prediction_next_month_manufact = Math.Min(reader.GetDecimal(cIdx), Main.MaxValuePrecisionScale(14, 6))
                End If
            End If
            If colidx.TryGetValue("manufact_needed_conf_demand", cIdx) Then
                If reader.IsDBNull(cIdx) Then
                    _manufact_needed_conf_demand = Nothing
                Else
                    _manufact_needed_conf_demand = Math.Min(reader.GetDecimal(cIdx), Main.MaxValuePrecisionScale(14, 6))
                End If
            End If
            If colidx.TryGetValue("c_modified", cIdx) Then
                If reader.IsDBNull(cIdx) Then
                    _c_modified = Nothing
                Else
                    ' GetDateTime fills the nullable date. A column that is not a date type raises
                    ' an exception instead of being converted.
                    _c_modified = reader.GetDateTime(cIdx)
                End If
            End If
        End Sub

#End Region

    End Class

End Namespace
