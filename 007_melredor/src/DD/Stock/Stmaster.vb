' Holds one row of the STMASTER table (primary key stockno) as a serializable object whose setters
' report edits to the DDbase base class. Every shown setter first passes its value through
' PropertyModify and then calls PropertyHasChanged only when the stored value actually differs.
' Decimal setters clamp to fixed bounds and string setters truncate to a maximum length. Each
' nullable foreign key has a companion object field and a group of members: a key property that
' can check the key exists, a lazy navigation property, and isloaded, unload, load and set
' methods. These load related records through the MelreDorContext held in _ddx, so a context must
' be attached before related objects can be read unless __AutoLoad is on.
Imports melredor.DD.Base
Imports melredor.Common
Imports melredor.Stock
Imports melredor.Supplier
Imports melredor.Employee

Namespace DD.Stock
<Serializable()>
<System.Runtime.Serialization.DataContract()>
Partial Public Class Stmaster
    Inherits DDbase

    ''' <summary>
    ''' Backing stores for columns. A nullable integer key followed by an object field of the
    ''' related type, such as _groupno and _Group, caches the related record for that key; each
    ''' cache starts as Nothing.
    ''' </summary>
    Private _editdate As Nullable(Of Date)
    Private _exported As Boolean
    Private _groupno As Nullable(Of Integer)
    Private _Group As Global.melredor.Stock.Stgroups = Nothing
    Private _haspic As Boolean
    Private _height_ As Decimal
    Private _instock As Decimal
    Private _internalusageitem As Boolean
    Private _is_trade_in As Boolean
    Private _isactive As Boolean
    Private _lastbeforepr As Decimal
    Private _lastpr As Decimal
    Private _length_ As Decimal
    Private _main_unitno As Nullable(Of Integer)
    Private _Main_Unit As Global.melredor.Stock.Stock_Unit_Price = Nothing
    Private _mass_kg As Decimal
    Private _maxlevel As Decimal
    Private _minlevel As Decimal
    Private _minorder As Decimal
    Private _model As String
    Private _multiplecreditorno As Boolean
    Private _multiwarehouseno As Integer
    Private _nsiitem As Boolean
    Private _onorder As Decimal
    Private _pricelist1 As Boolean
    Private _pricelist2 As Boolean
    Private _pricelist3 As Boolean
    Private _pricelist4 As Boolean
    Private _pricelist5 As Boolean
    Private _pricelist6 As Boolean
    Private _pricelist7 As Boolean
    Private _pricelist8 As Boolean
    Private _pricelist9 As Boolean
    Private _pricelist10 As Boolean
    Private _pricing_method As String
    Private _purchase_cost_latest As Decimal
    Private _recipeitem As Boolean
    Private _recipelinkno As Integer
    Private _refno As String
    Private _regressioncoefficient As Integer
    Private _reorderlevel As Decimal
    Private _reorderqtymanual As Decimal
    Private _reportto As Integer
    Private _sameas As Integer
    Private _seasonalitem As Boolean
    Private _serialno As Boolean
    Private _serverno As Integer
    Private _serviceitem As Boolean
    Private _slope As Decimal
    Private _stcode As String
    Private _stock_age_for_pricing As Integer
    Private _sugreorderqty As Decimal
    Private _supplier_overhead_percent As Decimal
    Private _supplierno As Nullable(Of Integer)
    Private _Supplier As Crmaster = Nothing
    Private _supplierstno As String
    Private _supplistdate As Nullable(Of Date)
    Private _supplistprice As Decimal
    Private _use_group_pricing As Boolean
    Private _usereditno As Nullable(Of Integer)
    Private _Useredit As Employees = Nothing
    Private _valuationmethod As String
    Private _vatnopurchases As Nullable(Of Integer)
    Private _Vatpurchases As C_Vattable = Nothing
    Private _vatnosales As Nullable(Of Integer)
    Private _Vatsales As C_Vattable = Nothing
    Private _voldiscountno As Nullable(Of Integer)
    Private _Voldiscount As Global.melredor.Stock.Stock_Volume_Discount = Nothing
    Private _width_ As Decimal
    Private _is_scaleitem As Boolean
    Private _memo As String
    Private _brand_name As String
    Private _supplier_has_stock As Boolean
    Private _supplier_stock_onhand As Boolean
    Private _stock_reserved As Decimal
    Private _stock_available As Decimal
    Private _is_giftvoucher As Boolean
    Private _order_qty As Decimal
    Private _suggested_static_order_qty As Decimal
    Private _is_on_sale As Boolean
    Private _is_web_featured As Boolean
    Private _label_print_price As Boolean
    Private _is_labour As Boolean
    Private _last_purchase_cost As Decimal
    Private _is_scaleitem_weighted As Boolean
    Private _webshop_product_id As String
    Private _webshop_updated As Nullable(Of Date)
    Private _is_variable_price As Boolean
    Private _custom_list1no As Nullable(Of Integer)
    Private _Custom_List1 As Global.melredor.Stock.Stmaster_Custom_List1 = Nothing
    Private _custom_list2no As Nullable(Of Integer)
    Private _Custom_List2 As Global.melredor.Stock.Stmaster_Custom_List2 = Nothing
    Private _custom_list3no As Nullable(Of Integer)
    Private _Custom_List3 As Global.melredor.Stock.Stmaster_Custom_List3 = Nothing
    Private _custom_list4no As Nullable(Of Integer)
    Private _Custom_List4 As Global.melredor.Stock.Stmaster_Custom_List4 = Nothing
    Private _product_url As String
    Private _webshop_virtualitem As Boolean
    Private _statusno As Nullable(Of Integer)
    Private _Status As Global.melredor.Stock.Stock_Status = Nothing
    Private _webshop_itemname As String
    Private _is_consignment As Boolean
    Private _date_added As Nullable(Of Date)
    Private _is_quicksale As Boolean
    Private _is_quicksell_jobcard As Boolean
    Private _is_discontinued As Boolean
    Private _is_exclude_shippingcosts As Boolean
    Private _is_lot_tracking As Boolean
    Private _stock_shortage As Decimal
    Private _conditionno As Nullable(Of Integer)
    Private _Condition As Global.melredor.Stock.Stock_Condition = Nothing
    Private _onorder_reserved As Decimal
    Private _confirmed_demand As Decimal
    Private _web_meta_title As String
    Private _web_meta_description As String
    Private _web_backordertype As String
    Private _suggested_maxlevel As Decimal
    Private _suggested_minlevel As Decimal
    Private _has_commission As Boolean
    Private _is_discount As Boolean
    Private _sales_multiple As Integer
    Private _bestbefore_days As Integer
    Private _sales_wholeqty_only As Boolean
    Private _currencyno As Nullable(Of Integer)
    Private _Currency As C_Currency = Nothing
    Private _default_warehouseno As Nullable(Of Integer)
    Private _Default_Warehouse As Global.melredor.Stock.Stock_Warehouse = Nothing
    Private _web_showprice As Boolean
    Private _available_for_order As Boolean
    Private _prediction_next_month_sales As Decimal
    Private _prediction_next_month_manufact As Decimal
    Private _custom_bool_1 As Boolean
    Private _custom_bool_2 As Boolean
    Private _custom_bool_3 As Boolean
    Private _web_tags As String
    Private _onadd_custommsg As String
    Private _manufact_needed_conf_demand As Decimal
    Private _measureno As Nullable(Of Integer)
    Private _Measure As Global.melredor.Stock.Stock_Measure = Nothing
    Private _is_jobcard_only As Boolean
    Private _is_quantity_from_price As Boolean

#Region " Properties "
    ''' <summary>
    ''' Excluded from serialization because it is fixed per class; it names the table the base class
    ''' works against.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "STMASTER"
        End Get
    End Property
    ''' <summary>
    ''' Exposes stockno to the base class as an untyped key so shared code can read and write it
    ''' without knowing this type.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides Property __primarykey() As Object
        Get
            Return stockno
        End Get
        Set(ByVal value As Object)
            ' CInt converts whatever the caller passes, so Nothing becomes 0 and a value that
            ' cannot convert throws rather than being ignored.
            stockno = CInt(value)
        End Set
    End Property
    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "stockno"
        End Get
    End Property
    ''' <summary>
    ''' Plain text form of the key for display; for example stockno 42 gives "42".
    ''' </summary>
    Public ReadOnly Property stockno_NiceID() As String
        Get
            Return stockno.ToString
        End Get
    End Property

    Private _stockno As Integer
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property stockno() As Integer
        Get
            Return _stockno
        End Get
        Set(ByVal value As Integer)
            ' The setter pattern used by every simple property: let PropertyModify replace the
            ' value, compare with the stored one, and store and notify only on a real change, so
            ' assigning the same number twice raises no change.
            Dim DoUpdate As Boolean = False
            ' PropertyModify runs before the comparison, so whatever it returns, not the caller's
            ' argument, decides whether a change happened.
            value = CInt(PropertyModify("stockno", value))
            If _stockno <> value Then DoUpdate = True

            If DoUpdate Then
                _stockno = value
                PropertyHasChanged("stockno")
            End If
        End Set
    End Property

    Private _is_web As Boolean
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property is_web() As Boolean
        Get
            Return _is_web
        End Get
        Set(ByVal value As Boolean)
            Dim DoUpdate As Boolean = False
            ' The CBool cast turns PropertyModify's Object result back into a Boolean before it is
            ' compared.
            value = CBool(PropertyModify("is_web", value))
            If _is_web <> value Then DoUpdate = True

            If DoUpdate Then
                _is_web = value
                PropertyHasChanged("is_web")
            End If
        End Set
    End Property

    Private _labels_to_print As Integer
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property labels_to_print() As Integer
        Get
            Return _labels_to_print
        End Get
        Set(ByVal value As Integer)
            Dim DoUpdate As Boolean = False
            value = CInt(PropertyModify("labels_to_print", value))
            If _labels_to_print <> value Then DoUpdate = True

            If DoUpdate Then
                _labels_to_print = value
                PropertyHasChanged("labels_to_print")
            End If
        End Set
    End Property

    Private _avecopr As Decimal
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property avecopr() As Decimal
        Get
            Return _avecopr
        End Get
        Set(ByVal value As Decimal)
            Dim DoUpdate As Boolean = False
            ' Values above the upper bound are clamped only when no context is attached or the
            ' context is not loading, so values read from the database are kept as they are while
            ' user edits are limited.
            If value > Main.MaxValuePrecisionScale(15, 7) Then If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MaxValuePrecisionScale(15, 7)
            ' Same rule for the lower bound: while _ddx._loading is true an out-of-range value
            ' passes through unchanged.
            If value < Main.MinValuePrecisionScale(15, 7) Then If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MinValuePrecisionScale(15, 7)
            ' Clamping happens before PropertyModify, so PropertyModify only ever sees a value
            ' inside the bounds outside of loading.
            value = CDec(PropertyModify("avecopr", value))
            If _avecopr <> value Then DoUpdate = True

            If DoUpdate Then
                _avecopr = value
                PropertyHasChanged("avecopr")
            End If
        End Set
    End Property

    Private _averagesales As Decimal
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property averagesales() As Decimal
        Get
            Return _averagesales
        End Get
        Set(ByVal value As Decimal)
            Dim DoUpdate As Boolean = False
            ' This column uses the bounds returned for (12, 6) rather than the (15, 7) used by
            ' avecopr, so the two decimals can reject different magnitudes.
            If value > Main.MaxValuePrecisionScale(12, 6) Then If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MaxValuePrecisionScale(12, 6)
            If value < Main.MinValuePrecisionScale(12, 6) Then If _ddx Is Nothing OrElse _ddx._loading = False Then value = Main.MinValuePrecisionScale(12, 6)
            value = CDec(PropertyModify("averagesales", value))
            If _averagesales <> value Then DoUpdate = True

            If DoUpdate Then
                _averagesales = value
                PropertyHasChanged("averagesales")
            End If
        End Set
    End Property

    Private _barcode As String
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property barcode() As String
        Get
            Return _barcode
        End Get
        Set(ByVal value As String)
            Dim DoUpdate As Boolean = False
            ' Values over 25 characters keep only their first 25, and DoUpdate is set here, so an
            ' over-long value always raises a change notification even when its first 25
            ' characters equal the stored barcode.
            If value IsNot Nothing AndAlso value.Length > 25 Then value = value.Substring(0, 25) : DoUpdate = True
            value = CStr(PropertyModify("barcode", value))
            ' Nothing and non-Nothing are compared explicitly because calling Equals on a Nothing
            ' value would throw; setting Nothing when the field is already Nothing is not a
            ' change.
            If value Is Nothing Then
                If _barcode IsNot Nothing Then DoUpdate = True
            ElseIf value.Equals(_barcode) = False Then
                DoUpdate = True
            End If

            If DoUpdate Then
                _barcode = value
                PropertyHasChanged("barcode")
            End If
        End Set
    End Property

    Private _binno As Nullable(Of Integer)
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property binno() As Nullable(Of Integer)
        Get
            Return _binno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' A key of 0 is stored as Nothing; for example binno = 0 leaves the field empty. When
            ' value is already Nothing the comparison yields Nothing, which If treats as false, so
            ' Nothing passes through.
            If value = 0 Then value = Nothing 'Primary keys cannot be zero
            Dim DoUpdate As Boolean = False
            value = CType(PropertyModify("binno", value), Nullable(Of Integer))
            ' Nullable comparison follows the same null-safe pattern as the strings: Nothing to
            ' Nothing is no change, Nothing to a number or a number to Nothing is a change.
            If value Is Nothing Then
                If _binno IsNot Nothing Then DoUpdate = True
            ElseIf value.Equals(_binno) = False Then
                DoUpdate = True
            End If

            If DoUpdate Then
                ' The existence check runs only with a context attached, outside loading, and
                ' while __checkForeignExists is set; then a key with no STBINLOCATIONS row throws
                ' DatabaseNotFoundException and nothing is stored or notified.
                If _ddx IsNot Nothing Then If value IsNot Nothing AndAlso (_ddx._loading = False And __checkForeignExists) AndAlso _ddx.Exists(Of Global.melredor.Stock.Stbinlocations)(value) = False Then Throw New DatabaseNotFoundException(String.Format("STBINLOCATIONS #{0} Does Not Exist In Database [Stmaster]", value))
                ' The cached object is dropped before the key changes so Bin cannot keep returning
                ' the record of the old key; the next read reloads it.
                _Bin = Nothing 'Object ob is no longer valid because the foreign key changed
                _binno = value
                PropertyHasChanged("binno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Cache of the related bin record for _binno; it is not serialized, so after deserialization
    ''' it must be loaded again.
    ''' </summary>
    Private _Bin As Global.melredor.Stock.Stbinlocations = Nothing
    <Newtonsoft.Json.JsonIgnore()> _
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Bin() As Global.melredor.Stock.Stbinlocations
        Get
            ' With no key there is nothing to load, so Nothing is returned without touching the
            ' context.
            If _binno Is Nothing Then Return Nothing
            If _Bin Is Nothing Then
                ' With __AutoLoad on, a missing object is loaded on first read; if no context is
                ' attached loadBin exits quietly and this still returns Nothing. With __AutoLoad
                ' off, reading before loadBin throws.
                If __AutoLoad Then
                    Me.loadBin()
                Else
                    Throw New System.Exception("Attempted to access Bin before calling loadBin [STBINLOCATIONS]")
                End If
            End If
            Return _Bin
        End Get
    End Property
    Public ReadOnly Property binno_NiceID() As String
        Get
            If binno Is Nothing Then Return Nothing
            Return binno.ToString
        End Get
    End Property
    ''' <summary>
    ''' Reports only whether the cache holds an object; it does not check that the cached object
    ''' still matches _binno.
    ''' </summary>
    Public Function isloadedBin() As Boolean
        If _Bin Is Nothing Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Clears the cache but keeps binno, so a later Bin read reloads under __AutoLoad or throws
    ''' without it.
    ''' </summary>
    Public Sub unloadBin()
        _Bin = Nothing
    End Sub
    ''' <summary>
    ''' Fills the cache from the context: reload forces a fresh read, and cached chooses LoadCached
    ''' over Load.
    ''' </summary>
    Public Sub loadBin(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        ' Copies the field into a local of the concrete context type so the typed Load and
        ' LoadCached calls below can be used.
        Dim _ddx As MelreDorContext = Me._ddx
        If _ddx Is Nothing Then
            ' Under __AutoLoad a missing context is not an error, which lets the lazy getter
            ' return Nothing instead of throwing.
            If __AutoLoad Then Exit Sub
            Throw New System.Exception("_ddx DataContext not set - loadBin")
        End If
        If _binno Is Nothing Then
            _Bin = Nothing
            Exit Sub
        End If
        ' Loads when nothing is cached, when reload is requested, or when the cached object's
        ' primary key differs from _binno; otherwise the existing object is reused.
        If _Bin Is Nothing OrElse reload OrElse (_Bin IsNot Nothing AndAlso _Bin.__primarykey <> _binno) Then
            If cached Then
                _Bin = _ddx.LoadCached(Of Global.melredor.Stock.Stbinlocations)(_binno)
            Else
                _Bin = _ddx.Load(Of Global.melredor.Stock.Stbinlocations)(_binno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the related object and its key together, and unlike the binno setter it skips
    ''' PropertyModify and the existence check.
    ''' </summary>
    Public Sub setBin(ByVal ob As Global.melredor.Stock.Stbinlocations)
        Dim DoUpdate As Boolean
        ' First guess at whether to notify: a change if nothing was cached or a different instance
        ' was cached, no change if the very same instance is passed again.
        If isloadedBin() Then
            If Bin IsNot ob Then
                DoUpdate = True
            Else
                DoUpdate = False
            End If
        Else
            DoUpdate = True
        End If
        ' The cache is replaced before the key so the object and key agree once this method
        ' returns.
        _Bin = ob
        ' Passing Nothing clears the key; notification then depends only on the first guess, so
        ' with nothing cached it fires even if binno was already Nothing.
        If ob Is Nothing Then
            _binno = Nothing
        ElseIf _binno IsNot Nothing AndAlso _binno = ob.__primarykey Then
            DoUpdate = False
        Else
            _binno = Convert.ToInt32(ob.__primarykey)
            DoUpdate = True
        End If
        ' Notification is raised under the key column name, the same name the binno setter uses,
        ' so both paths report the change identically.
        If DoUpdate Then PropertyHasChanged("binno")
    End Sub

    Private _bom As Boolean
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property bom() As Boolean
        Get
            Return _bom
        End Get
        Set(ByVal value As Boolean)
            Dim DoUpdate As Boolean = False
            value = CBool(PropertyModify("bom", value))
            If _bom <> value Then DoUpdate = True

            If DoUpdate Then
                _bom = value
                PropertyHasChanged("bom")
            End If
        End Set
    End Property

    Private _branchno As Nullable(Of Integer)
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property branchno() As Nullable(Of Integer)
        Get
            Return _branchno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' As with binno, 0 becomes Nothing so an empty branch is stored as a null key.
            If value = 0 Then value = Nothing 'Primary keys cannot be zero
            Dim DoUpdate As Boolean = False
            value = CType(PropertyModify("branchno", value), Nullable(Of Integer))
            If value Is Nothing Then
                If _branchno IsNot Nothing Then DoUpdate = True
            ElseIf value.Equals(_branchno) = False Then
                DoUpdate = True
            End If

            If DoUpdate Then
                ' Fails before any state changes when the C_BRANCHES row is missing, leaving both
                ' the key and the cached Branch untouched.
                If _ddx IsNot Nothing Then If value IsNot Nothing AndAlso (_ddx._loading = False And __checkForeignExists) AndAlso _ddx.Exists(Of C_Branches)(value) = False Then Throw New DatabaseNotFoundException(String.Format("C_BRANCHES #{0} Does Not Exist In Database [Stmaster]", value))
                ' Dropping the cached branch ties its lifetime to the current key value.
                _Branch = Nothing 'Object ob is no longer valid because the foreign key changed
                _branchno = value
                PropertyHasChanged("branchno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Cache of the C_BRANCHES record for _branchno; Browsable(True) keeps it visible to property
    ''' grids while the serializer attributes keep it out of JSON and data contracts.
    ''' </summary>
    Private _Branch As C_Branches = Nothing
    <Newtonsoft.Json.JsonIgnore()> _
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Branch() As C_Branches
        Get
            If _branchno Is Nothing Then Return Nothing
            If _Branch Is Nothing Then
                ' Same lazy rule as Bin: load on demand under __AutoLoad, otherwise throw so
                ' callers must call loadBranch first.
                If __AutoLoad Then
                    Me.loadBranch()
                Else
                    Throw New System.Exception("Attempted to access Branch before calling loadBranch [C_BRANCHES]")
                End If
            End If
            Return _Branch
        End Get
    End Property
    Public ReadOnly Property branchno_NiceID() As String
        Get
            If branchno Is Nothing Then Return Nothing
            Return branchno.ToString
        End Get
    End Property
    Public Function isloadedBranch() As Boolean
        If _Branch Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadBranch()
        _Branch = Nothing
    End Sub
    ''' <summary>
    ''' Same flow as loadBin: no context is fatal unless __AutoLoad is on, a null key clears the
    ''' cache, and otherwise the branch is loaded only when missing, stale or a reload is requested.
    ''' </summary>
    Public Sub loadBranch(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim _ddx As MelreDorContext = Me._ddx
        If _ddx Is Nothing Then
            If __AutoLoad Then Exit Sub
            Throw New System.Exception("_ddx DataContext not set - loadBranch")
        End If
        If _branchno Is Nothing Then
            _Branch = Nothing
            Exit Sub
        End If
        ' The stale check compares the cached object's key with _branchno, so a cache left over
        ' from another key is replaced.
        If _Branch Is Nothing OrElse reload OrElse (_Branch IsNot Nothing AndAlso _Branch.__primarykey <> _branchno) Then
            If cached Then
                _Branch = _ddx.LoadCached(Of C_Branches)(_branchno)
            Else
                _Branch = _ddx.Load(Of C_Branches)(_branchno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Like setBin: the object and key are written together and a change event fires only when the
    ''' key actually moves or a new instance replaces nothing or another instance.
    ''' </summary>
    Public Sub setBranch(ByVal ob As C_Branches)
        Dim DoUpdate As Boolean
        If isloadedBranch() Then
            If Branch IsNot ob Then
                DoUpdate = True
            Else
                DoUpdate = False
            End If
        Else
            DoUpdate = True
        End If
        _Branch = ob
        ' Clearing with Nothing empties both the cache and the key without any existence check.
        If ob Is Nothing Then
            _branchno = Nothing
        ElseIf _branchno IsNot Nothing AndAlso _branchno = ob.__primarykey Then
            DoUpdate = False
        Else
            _branchno = Convert.ToInt32(ob.__primarykey)
            DoUpdate = True
        End If
        If DoUpdate Then PropertyHasChanged("branchno")
    End Sub

    Private _buying_unitno As Nullable(Of Integer)
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property buying_unitno() As Nullable(Of Integer)
        Get
            Return _buying_unitno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' Zero is treated as no buying unit and stored as Nothing.
            If value = 0 Then value = Nothing 'Primary keys cannot be zero
            Dim DoUpdate As Boolean = False
            value = CType(PropertyModify("buying_unitno", value), Nullable(Of Integer))
            If value Is Nothing Then
                If _buying_unitno IsNot Nothing Then DoUpdate = True
            ElseIf value.Equals(_buying_unitno) = False Then
                DoUpdate = True
            End If

            If DoUpdate Then
                ' The existence check targets STOCK_UNIT_PRICE; a key that fails it throws before
                ' the cache is cleared, so the old unit stays loaded.
                If _ddx IsNot Nothing Then If value IsNot Nothing AndAlso (_ddx._loading = False And __checkForeignExists) AndAlso _ddx.Exists(Of Global.melredor.Stock.Stock_Unit_Price)(value) = False Then Throw New DatabaseNotFoundException(String.Format("STOCK_UNIT_PRICE #{0} Does Not Exist In Database [Stmaster]", value))
                _Buying_Unit = Nothing 'Object ob is no longer valid because the foreign key changed
                _buying_unitno = value
                PropertyHasChanged("buying_unitno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Cache of the Stock_Unit_Price for _buying_unitno; the same type also backs _Main_Unit under
    ''' a separate key.
    ''' </summary>
    Private _Buying_Unit As Global.melredor.Stock.Stock_Unit_Price = Nothing
    <Newtonsoft.Json.JsonIgnore()> _
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Buying_Unit() As Global.melredor.Stock.Stock_Unit_Price
        Get
            ' Returns Nothing for a null key, otherwise loads on demand or throws depending on
            ' __AutoLoad.
            If _buying_unitno Is Nothing Then Return Nothing
            If _Buying_Unit Is Nothing Then
                If __AutoLoad Then
                    Me.loadBuying_Unit()
                Else
                    Throw New System.Exception("Attempted to access Buying_Unit before calling loadBuying_Unit [STOCK_UNIT_PRICE]")
                End If
            End If
            Return _Buying_Unit
        End Get
    End Property
    Public ReadOnly Property buying_unitno_NiceID() As String
        Get
            If buying_unitno Is Nothing Then Return Nothing
            Return buying_unitno.ToString
        End Get
    End Property
    Public Function isloadedBuying_Unit() As Boolean
        If _Buying_Unit Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadBuying_Unit()
        _Buying_Unit = Nothing
    End Sub
    Public Sub loadBuying_Unit(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim _ddx As MelreDorContext = Me._ddx
        If _ddx Is Nothing Then
            If __AutoLoad Then Exit Sub
            Throw New System.Exception("_ddx DataContext not set - loadBuying_Unit")
        End If
        If _buying_unitno Is Nothing Then
            _Buying_Unit = Nothing
            Exit Sub
        End If
        ' Reload, an empty cache or a key mismatch triggers a fresh read; otherwise the cached
        ' unit is kept.
        If _Buying_Unit Is Nothing OrElse reload OrElse (_Buying_Unit IsNot Nothing AndAlso _Buying_Unit.__primarykey <> _buying_unitno) Then
            If cached Then
                _Buying_Unit = _ddx.LoadCached(Of Global.melredor.Stock.Stock_Unit_Price)(_buying_unitno)
            Else
                _Buying_Unit = _ddx.Load(Of Global.melredor.Stock.Stock_Unit_Price)(_buying_unitno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Assigns the unit object and copies its primary key into _buying_unitno through
    ''' Convert.ToInt32, so a non-integer key would throw.
    ''' </summary>
    Public Sub setBuying_Unit(ByVal ob As Global.melredor.Stock.Stock_Unit_Price)
        Dim DoUpdate As Boolean
        If isloadedBuying_Unit() Then
            If Buying_Unit IsNot ob Then
                DoUpdate = True
            Else
                DoUpdate = False
            End If
        Else
            DoUpdate = True
        End If
        _Buying_Unit = ob
        If ob Is Nothing Then
            _buying_unitno = Nothing
        ElseIf _buying_unitno IsNot Nothing AndAlso _buying_unitno = ob.__primarykey Then
            ' Same key, no notification, even though the cached instance has just been replaced by
            ' ob.
            DoUpdate = False
        Else
            _buying_unitno = Convert.ToInt32(ob.__primarykey)
            DoUpdate = True
        End If
        If DoUpdate Then PropertyHasChanged("buying_unitno")
    End Sub

    Private _colour As String
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property colour() As String
        Get
            Return _colour
        End Get
        Set(ByVal value As String)
            Dim DoUpdate As Boolean = False
            ' Colour is limited to 50 characters; for example a 60 character value keeps its first
            ' 50 and always notifies.
            If value IsNot Nothing AndAlso value.Length > 50 Then value = value.Substring(0, 50) : DoUpdate = True
            value = CStr(PropertyModify("colour", value))
            If value Is Nothing Then
                If _colour IsNot Nothing Then DoUpdate = True
            ElseIf value.Equals(_colour) = False Then
                DoUpdate = True
            End If

            If DoUpdate Then
                _colour = value
                PropertyHasChanged("colour")
            End If
        End Set
    End Property

    Private _combinationitem As Boolean
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property combinationitem() As Boolean
        Get
            Return _combinationitem
        End Get
        Set(ByVal value As Boolean)
            Dim DoUpdate As Boolean = False
            ' Boolean flags have no clamping or truncation; only PropertyModify can alter the
            ' value before comparison.
            value = CBool(PropertyModify("combinationitem", value))
            If _combinationitem <> value Then DoUpdate = True

            If DoUpdate Then
                _combinationitem = value
                PropertyHasChanged("combinationitem")
            End If
        End Set
    End Property

    Private _datebought As Nullable(Of Date)
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property datebought() As Nullable(Of Date)
        Get
            Return _datebought
        End Get
        Set(ByVal value As Nullable(Of Date))
            Dim DoUpdate As Boolean = False
            ' Dates are stored as given with no range check; only PropertyModify can change them.
            value = CType(PropertyModify("datebought", value), Nullable(Of Date))
            If value Is Nothing Then
                If _datebought IsNot Nothing Then DoUpdate = True
            ElseIf value.Equals(_datebought) = False Then
                DoUpdate = True
            End If

            If DoUpdate Then
                _datebought = value
                PropertyHasChanged("datebought")
            End If
        End Set
    End Property

    Private _datesold As Nullable(Of Date)
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property datesold() As Nullable(Of Date)
        Get
            Return _datesold
        End Get
        Set(ByVal value As Nullable(Of Date))
            Dim DoUpdate As Boolean = False
            value = CType(PropertyModify("datesold", value), Nullable(Of Date))
            If value Is Nothing Then
                If _datesold IsNot Nothing Then DoUpdate = True
            ElseIf value.Equals(_datesold) = False Then
                DoUpdate = True
            End If

            If DoUpdate Then
                _datesold = value
                PropertyHasChanged("datesold")
            End If
        End Set
    End Property

    Private _delete_ As Boolean
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property delete_() As Boolean
        Get
            Return _delete_
        End Get
        Set(ByVal value As Boolean)
            Dim DoUpdate As Boolean = False
            ' delete_ is an ordinary column flag here; setting it only records the value and
            ' raises the change, with no deletion performed in this setter.
            value = CBool(PropertyModify("delete_", value))
            If _delete_ <> value Then DoUpdate = True

            If DoUpdate Then
                _delete_ = value
                PropertyHasChanged("delete_")
            End If
        End Set
    End Property

    Private _description1 As String
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property description1() As String
        Get
            Return _description1
        End Get
        Set(ByVal value As String)
            Dim DoUpdate As Boolean = False
            ' Description1 is cut to 255 characters before PropertyModify sees it, so
            ' PropertyModify never receives a longer string.
            If value IsNot Nothing AndAlso value.Length > 255 Then value = value.Substring(0, 255) : DoUpdate = True
            value = CStr(PropertyModify("description1", value))
            If value Is Nothing Then
                If _description1 IsNot Nothing Then DoUpdate = True
            ElseIf value.Equals(_description1) = False Then
                DoUpdate = True
            End If

            If DoUpdate Then
                _description1 = value
                PropertyHasChanged("description1")
            End If
        End Set
    End Property

    Private _description2 As String
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property description2() As String
        Get
            Return _description2
        End Get
        Set(ByVal value As String)
            Dim DoUpdate As Boolean = False
            ' Description2 allows up to 500 characters; longer input keeps the first 500 and
            ' always counts as a change.
            If value IsNot Nothing AndAlso value.Length > 500 Then value = value.Substring(0, 500) : DoUpdate = True
            value = CStr(PropertyModify("description2", value))
            If value Is Nothing Then
                If _description2 IsNot Nothing Then DoUpdate = True
            ElseIf value.Equals(_description2) = False Then
                DoUpdate = True
            End If

            ' The field is written only after all checks, so a value that compares equal leaves
            ' both the field and the change tracking untouched.
            If DoUpdate Then
                _description2 = value
                PropertyHasChanged("description2")
            End If
        End Set
    End Property

#End Region

End Class
End Namespace
