' Gives Stmaster its last few stored columns: two length-capped strings, a clamped decimal, two
' flags, and a nullable key that links to a Stock_Measure record. Every setter follows the same
' steps. It adjusts the incoming value, passes it through PropertyModify, compares the result with
' the backing field, and stores it and calls PropertyHasChanged only when something changed. The
' Measure object sits in a cache alongside measureno and is filled through loadMeasure or
' setMeasure; changing the key clears that cache. _Fields maps each column or link name to a CLR
' type, and _SanitizeDictionary hands that map to DDbase.SanitizeDictionary.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports FirebirdSql.Data.FirebirdClient
Imports Newtonsoft.Json
Imports DataSchema

Namespace DD.Stock

    Partial Public Class Stmaster
        Inherits DDbase

        ''' <summary>
        ''' Values longer than 255 characters are cut to their first 255 before anything else
        ''' happens. Any later comparison works on the cut text.
        ''' </summary>
        <DataMember>
        Public Overridable Property web_tags As String
            Get
                Return _web_tags
            End Get
            Set(value As String)
                Dim haschanged As Boolean = False
                If Not value Is Nothing Then
                    ' A truncation marks the property as changed even if the cut text then equals
                    ' the stored value. In that case PropertyHasChanged still fires.
                    If value.Length > 255 Then
                        value = value.Substring(0, 255)
                        haschanged = True
                    End If
                End If
                ' The comparison below uses whatever PropertyModify returns, not the raw argument,
                ' so a value replaced there is the one stored.
                value = PropertyModify("web_tags", value)
                If value Is Nothing Then
                    If Not _web_tags Is Nothing Then
                        haschanged = True
                    End If
                Else
                    ' String.Equals compares by ordinal, so a change of case alone counts as a
                    ' change. A Nothing incoming value is handled in the other branch, because
                    ' calling Equals on it would fail.
                    If Not value.Equals(_web_tags) Then
                        haschanged = True
                    End If
                End If
                ' Returning early stops PropertyHasChanged from firing when an assignment leaves
                ' the value as it was.
                If Not haschanged Then Return
                _web_tags = value
                PropertyHasChanged("web_tags")
            End Set
        End Property

        ''' <summary>
        ''' Uses the same truncate, modify and compare steps as web_tags, but with a 512-character
        ''' cap. For example, a 600-character message is stored as its first 512 characters and
        ''' always raises the change notification.
        ''' </summary>
        <DataMember>
        Public Overridable Property onadd_custommsg As String
            Get
                Return _onadd_custommsg
            End Get
            Set(value As String)
                Dim haschanged As Boolean = False
                If Not value Is Nothing Then
                    If value.Length > 512 Then
                        value = value.Substring(0, 512)
                        haschanged = True
                    End If
                End If
                value = PropertyModify("onadd_custommsg", value)
                If value Is Nothing Then
                    If Not _onadd_custommsg Is Nothing Then
                        haschanged = True
                    End If
                Else
                    If Not value.Equals(_onadd_custommsg) Then
                        haschanged = True
                    End If
                End If
                If Not haschanged Then Return
                _onadd_custommsg = value
                PropertyHasChanged("onadd_custommsg")
            End Set
        End Property

        ''' <summary>
        ''' The value is clamped to the bounds Main gives for precision 14, scale 6. Clamping is
        ''' skipped while the data context is loading, so values read from the database are stored
        ''' as they come, even out of range.
        ''' </summary>
        <DataMember>
        Public Overridable Property manufact_needed_conf_demand As Decimal
            Get
                Return _manufact_needed_conf_demand
            End Get
            Set(value As Decimal)
                Dim haschanged As Boolean = False
                If value > Main.MaxValuePrecisionScale(14, 6) Then
                    ' With no context attached (_ddx is Nothing), clamping always applies. Only an
                    ' attached context whose _loading flag is set turns it off.
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MaxValuePrecisionScale(14, 6)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(14, 6) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MinValuePrecisionScale(14, 6)
                    End If
                End If
                value = PropertyModify("manufact_needed_conf_demand", value)
                ' This is a plain decimal comparison. Setting the same amount with a different
                ' scale, such as 1.0 against 1.00, does not count as a change.
                If _manufact_needed_conf_demand <> value Then
                    haschanged = True
                End If
                If Not haschanged Then Return
                _manufact_needed_conf_demand = value
                PropertyHasChanged("manufact_needed_conf_demand")
            End Set
        End Property

        ''' <summary>
        ''' Zero is treated as "no measure". Assigning 0 stores Nothing, so the key is never saved
        ''' as 0.
        ''' </summary>
        <DataMember>
        Public Overridable Property measureno As Integer?
            Get
                Return _measureno
            End Get
            Set(value As Integer?)
                ' When value is Nothing, the lifted comparison yields Nothing, which If treats as
                ' False. A null therefore passes through unchanged.
                If value = 0 Then
                    value = Nothing
                End If
                Dim haschanged As Boolean = False
                value = PropertyModify("measureno", value)
                If value Is Nothing Then
                    If Not _measureno Is Nothing Then
                        haschanged = True
                    End If
                Else
                    If Not value.Equals(_measureno) Then
                        haschanged = True
                    End If
                End If
                If Not haschanged Then Return
                If _ddx IsNot Nothing Then
                    ' The existence check runs only when there is a context and a non-null key,
                    ' the context is not loading, and __checkForeignExists is set. Keys read
                    ' during a load are not checked.
                    If Not value Is Nothing AndAlso (Not _ddx._loading And __checkForeignExists) Then
                        ' If the check fails, an exception is thrown before any field is written.
                        ' The old key and the cached Measure stay as they were.
                        If Not _ddx.Exists(Of melredor.Stock.Stock_Measure)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("STOCK_MEASURE #{0} Does Not Exist In Database [Stmaster]", value))
                        End If
                    End If
                End If
                ' Clearing the cached object makes the next Measure access load the record for the
                ' new key, not return the record for the old one.
                _Measure = Nothing
                _measureno = value

                PropertyHasChanged("measureno")
            End Set
        End Property
        ''' <summary>
        ''' Measure is excluded from JSON and data-contract serialization. Only measureno travels
        ''' with the object.
        ''' </summary>
        <JsonIgnore>
        <IgnoreDataMember>
        <Browsable(True)>
        Public Overridable ReadOnly Property Measure As melredor.Stock.Stock_Measure
            Get
                ' When no key is set, this returns Nothing without touching the cache or the
                ' context.
                If Not _measureno.HasValue Then Return Nothing
                ' If the object is not cached yet, it is loaded when __AutoLoad is set; otherwise
                ' an exception is thrown. With __AutoLoad set but no context attached, loadMeasure
                ' exits silently, so this can still return Nothing even though a key is present.
                If _Measure Is Nothing Then
                    'If not pre-loaded then try instantiating the object
                    If __AutoLoad Then
                        loadMeasure()
                    Else
                        Throw New Exception("Attempted to access Measure before calling loadMeasure [STOCK_MEASURE]")
                    End If
                End If
                Return _Measure
            End Get
        End Property
        ''' <summary>
        ''' Returns the key as text, or Nothing when no measure is linked.
        ''' </summary>
        Public ReadOnly Property measureno_NiceID As String
            Get
                If Not measureno.HasValue Then Return Nothing
                Return measureno.ToString
            End Get
        End Property
        ''' <summary>
        ''' Reports only whether an object is cached. It does not check that the object's key
        ''' matches measureno.
        ''' </summary>
        Public Function isloadedMeasure() As Boolean
            If _Measure Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' Drops the cached object but keeps measureno, so the next Measure access loads the record
        ''' again.
        ''' </summary>
        Public Sub unloadMeasure()
            _Measure = Nothing
        End Sub
        ''' <summary>
        ''' Without a context, the method exits quietly in auto-load mode and throws otherwise. The
        ''' Measure getter relies on the quiet exit.
        ''' </summary>
        Public Sub loadMeasure(Optional reload As Boolean = False, Optional cached As Boolean = False)
            Dim context As MelreDorContext = _ddx
            If context Is Nothing Then
                If __AutoLoad Then
                    Exit Sub
                Else
                    Throw New Exception("_ddx DataContext not set - loadMeasure")
                End If
            End If

            ' A null key also clears any cached object, so Measure and measureno stay consistent.
            If Not _measureno.HasValue Then
                _Measure = Nothing
                Exit Sub
            End If

            ' The load is skipped only when reload is False and the cached object's __primarykey
            ' already equals measureno. A stale object left over from another key is replaced.
            If Not _Measure Is Nothing AndAlso Not reload Then
                If _Measure IsNot Nothing AndAlso ((_Measure).__primarykey = _measureno) Then
                    Exit Sub
                End If
            End If

            ' The cached flag picks context.LoadCached over context.Load. The shown code does not
            ' show how the two differ.
            If cached Then
                _Measure = context.LoadCached(Of melredor.Stock.Stock_Measure)(_measureno)
            Else
                _Measure = context.Load(Of melredor.Stock.Stock_Measure)(_measureno)
            End If
        End Sub

        ''' <summary>
        ''' Sets the cached object and the key together. Unlike the measureno setter, it does no
        ''' zero-to-Nothing conversion, no PropertyModify call and no existence check.
        ''' </summary>
        Public Sub setMeasure(ByVal ob As melredor.Stock.Stock_Measure)
            Dim haschanged As Boolean = False
            ' Any change flag set here can still be overridden further down by the key comparison.
            If Me.isloadedMeasure Then
                If Not Me.Measure Is ob Then
                    haschanged = True
                End If
            Else
                haschanged = True
            End If
            _Measure = ob
            ' Passing Nothing clears the key. The change flag stays True here, because a loaded
            ' Measure cannot be Nothing and an unloaded one already set the flag.
            If ob Is Nothing Then
                _measureno = Nothing
            Else
                ' When the new object has the same key as the current one, no notification is
                ' raised even if a different instance replaced the cache. For example, with
                ' measureno 5 and ob.__primarykey 5, haschanged ends False.
                If _measureno.HasValue AndAlso _measureno = ob.__primarykey Then
                    haschanged = False
                Else
                    ' CInt converts the object's __primarykey to the integer key. With Option
                    ' Strict Off this conversion happens at run time and fails if the key cannot
                    ' be converted.
                    _measureno = CInt(ob.__primarykey)
                    haschanged = True
                End If
            End If
            If haschanged Then PropertyHasChanged("measureno")
        End Sub

        ''' <summary>
        ''' This is a plain flag: a value from PropertyModify that differs from the stored one is
        ''' saved and raises PropertyHasChanged.
        ''' </summary>
        <DataMember>
        Public Overridable Property is_jobcard_only As Boolean
            Get
                Return _is_jobcard_only
            End Get
            Set(value As Boolean)

                Dim hasChanged As Boolean = False

                value = PropertyModify("is_jobcard_only", value)

                If _is_jobcard_only <> value Then
                    hasChanged = True
                End If
                If Not hasChanged Then Return

                _is_jobcard_only = value
                PropertyHasChanged("is_jobcard_only")
            End Set
        End Property

        ''' <summary>
        ''' Uses the same change-only-on-difference rule as is_jobcard_only.
        ''' </summary>
        <DataMember>
        Public Overridable Property is_quantity_from_price As Boolean
            Get
                Return _is_quantity_from_price
            End Get
            Set(value As Boolean)

                Dim hasChanged As Boolean = False

                value = PropertyModify("is_quantity_from_price", value)

                If _is_quantity_from_price <> value Then
                    hasChanged = True
                End If
                If Not hasChanged Then Return

                _is_quantity_from_price = value
                PropertyHasChanged("is_quantity_from_price")
            End Set
        End Property


        ''' <summary>
        ''' Builds a new dictionary on each call, with no caching. It maps every column name, and
        ''' for each foreign key also its capitalised link name, to a CLR type.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            ' The 142 is only an initial capacity. Adding more entries grows the dictionary; it
            ' does not fail.
            Dim x As New Dictionary(Of String, Type)(142)
            x("stockno") = GetType(Integer)
            x("is_web") = GetType(Boolean)
            x("labels_to_print") = GetType(Integer)
            x("avecopr") = GetType(Decimal)
            x("averagesales") = GetType(Decimal)
            x("barcode") = GetType(String)
            x("bin") = GetType(Integer?)
            ' The default string comparer is case-sensitive, so "bin" and "Bin" are separate keys.
            ' Each link name is given the nullable integer type of its key, not the type of the
            ' linked object.
            x("Bin") = GetType(Integer?)
            x("bom") = GetType(Boolean)
            x("branchno") = GetType(Integer?)
            x("Branch") = GetType(Integer?)
            x("buying_unitno") = GetType(Integer?)
            x("Buying_Unit") = GetType(Integer?)
            x("colour") = GetType(String)
            x("combinationitem") = GetType(Boolean)
            x("datebought") = GetType(Date?)
            x("datesold") = GetType(Date?)
            x("delete_") = GetType(Boolean)
            x("description1") = GetType(String)
            x("description2") = GetType(String)
            x("editdate") = GetType(Date?)
            x("exported") = GetType(Boolean)
            x("groupno") = GetType(Integer?)
            x("Group") = GetType(Integer?)
            x("haspic") = GetType(Boolean)
            x("height_") = GetType(Decimal)
            x("instock") = GetType(Decimal)
            x("internalusageitem") = GetType(Boolean)
            x("is_trade_in") = GetType(Boolean)
            x("isactive") = GetType(Boolean)
            x("lastbeforepr") = GetType(Decimal)
            x("lastpr") = GetType(Decimal)
            x("length_") = GetType(Decimal)
            x("main_unitno") = GetType(Integer?)
            x("Main_Unit") = GetType(Integer?)
            x("mass_kg") = GetType(Decimal)
            x("maxlevel") = GetType(Decimal)
            x("minlevel") = GetType(Decimal)
            x("minorder") = GetType(Decimal)
            x("model") = GetType(String)
            x("multiplecreditorno") = GetType(Boolean)
            x("multiwarehouseno") = GetType(Integer)
            x("nsiitem") = GetType(Boolean)
            x("onorder") = GetType(Decimal)
            x("pricelist1") = GetType(Boolean)
            x("pricelist2") = GetType(Boolean)
            x("pricelist3") = GetType(Boolean)
            x("pricelist4") = GetType(Boolean)
            x("pricelist5") = GetType(Boolean)
            x("pricelist6") = GetType(Boolean)
            x("pricelist7") = GetType(Boolean)
            x("pricelist8") = GetType(Boolean)
            x("pricelist9") = GetType(Boolean)
            x("pricelist10") = GetType(Boolean)
            x("pricing_method") = GetType(String)
            x("purchase_cost_latest") = GetType(Decimal)
            x("recipeitem") = GetType(Boolean)
            x("recipelinkno") = GetType(Integer)
            x("refno") = GetType(String)
            x("regressioncoefficient") = GetType(Integer)
            x("reorderlevel") = GetType(Decimal)
            x("reorderqtymanual") = GetType(Decimal)
            x("reportto") = GetType(Integer)
            x("sameas") = GetType(Integer)
            x("seasonalitem") = GetType(Boolean)
            x("serialno") = GetType(Boolean)
            x("serverno") = GetType(Integer)
            x("serviceitem") = GetType(Boolean)
            x("slope") = GetType(Decimal)
            x("stcode") = GetType(String)
            x("stock_age_for_pricing") = GetType(Integer)
            x("sugreorderqty") = GetType(Decimal)
            x("supplier_overhead_percent") = GetType(Decimal)
            x("supplierno") = GetType(Integer?)
            x("Supplier") = GetType(Integer?)
            x("supplierstno") = GetType(String)
            x("supplistdate") = GetType(Date?)
            x("supplistprice") = GetType(Decimal)
            x("use_group_pricing") = GetType(Boolean)
            x("useredit") = GetType(Integer?)
            x("Useredit") = GetType(Integer?)
            x("valuationmethod") = GetType(String)
            x("vatnopurchases") = GetType(Integer?)
            x("Vatpurchases") = GetType(Integer?)
            x("vatnosales") = GetType(Integer?)
            x("Vatsales") = GetType(Integer?)
            x("voldiscount") = GetType(Integer?)
            x("Voldiscount") = GetType(Integer?)
            x("width_") = GetType(Decimal)
            x("is_scaleitem") = GetType(Boolean)
            x("memo") = GetType(String)
            x("brand_name") = GetType(String)
            x("supplier_has_stock") = GetType(Boolean)
            x("supplier_stock_onhand") = GetType(Boolean)
            x("stock_reserved") = GetType(Decimal)
            x("stock_available") = GetType(Decimal)
            x("is_giftvoucher") = GetType(Boolean)
            x("order_qty") = GetType(Decimal)
            x("suggested_static_order_qty") = GetType(Decimal)
            x("is_on_sale") = GetType(Boolean)
            x("is_web_featured") = GetType(Boolean)
            x("label_print_price") = GetType(Boolean)
            x("is_labour") = GetType(Boolean)
            x("last_purchase_cost") = GetType(Decimal)
            x("is_scaleitem_weighted") = GetType(Boolean)
            x("webshop_product_id") = GetType(String)
            x("webshop_updated") = GetType(Date?)
            x("is_variable_price") = GetType(Boolean)
            x("custom_list1no") = GetType(Integer?)
            x("Custom_List1") = GetType(Integer?)
            x("custom_list2no") = GetType(Integer?)
            x("Custom_List2") = GetType(Integer?)
            x("custom_list3no") = GetType(Integer?)
            x("Custom_List3") = GetType(Integer?)
            x("custom_list4no") = GetType(Integer?)
            x("Custom_List4") = GetType(Integer?)
            x("product_url") = GetType(String)
            x("webshop_virtualitem") = GetType(Boolean)
            x("statusno") = GetType(Integer?)
            x("Status") = GetType(Integer?)
            x("webshop_itemname") = GetType(String)
            x("is_consignment") = GetType(Boolean)
            x("date_added") = GetType(Date?)
            x("is_quicksale") = GetType(Boolean)
            x("is_quicksell_jobcard") = GetType(Boolean)
            x("is_discontinued") = GetType(Boolean)
            x("is_exclude_shippingcosts") = GetType(Boolean)
            x("is_lot_tracking") = GetType(Boolean)
            x("stock_shortage") = GetType(Decimal)
            x("conditionno") = GetType(Integer?)
            x("Condition") = GetType(Integer?)
            x("onorder_reserved") = GetType(Decimal)
            x("confirmed_demand") = GetType(Decimal)
            x("web_meta_title") = GetType(String)
            x("web_meta_description") = GetType(String)
            x("web_backordertype") = GetType(String)
            x("suggested_maxlevel") = GetType(Decimal)
            x("suggested_minlevel") = GetType(Decimal)
            x("has_commission") = GetType(Boolean)
            x("is_discount") = GetType(Boolean)
            x("sales_multiple") = GetType(Integer)
            x("bestbefore_days") = GetType(Integer)
            x("sales_wholeqty_only") = GetType(Boolean)
            x("currencyno") = GetType(Integer?)
            x("Currency") = GetType(Integer?)
            x("default_warehouseno") = GetType(Integer?)
            x("Default_Warehouse") = GetType(Integer?)
            x("web_showprice") = GetType(Boolean)
            x("available_for_order") = GetType(Boolean)
            x("prediction_next_month_sales") = GetType(Decimal)
            x("prediction_next_month_manufact") = GetType(Decimal)
            x("custom_bool_1") = GetType(Boolean)
            x("custom_bool_2") = GetType(Boolean)
            x("custom_bool_3") = GetType(Boolean)
            x("web_tags") = GetType(String)
            x("onadd_custommsg") = GetType(String)
            x("manufact_needed_conf_demand") = GetType(Decimal)
            x("measureno") = GetType(Integer?)
            x("Measure") = GetType(Integer?)
            x("is_jobcard_only") = GetType(Boolean)
            x("is_quantity_from_price") = GetType(Boolean)
            Return x
        End Function

        Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            ' Each call rebuilds the field map through _Fields and passes it, with the caller's
            ' dictionary, to the shared DDbase routine. The result comes from that routine.
            Return DDbase.SanitizeDictionary(_Fields, dict)
        End Function

    End Class

End Namespace
