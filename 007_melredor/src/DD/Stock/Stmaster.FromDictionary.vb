' Copies values out of a string-keyed dictionary into the private backing fields of a Stmaster,
' one known key at a time. The single override can first hand the dictionary to
' _SanitizeDictionary, then works through a fixed list of keys, reading each with TryGetValue. A
' key that is present overwrites its field, and DBNull.Value is mapped to a per-field default of
' 0, False or Nothing. A key that is absent leaves its field as it was, so the call can merge a
' partial dictionary into an object that already holds data. Fields are written in the listed
' order, and no other state is touched.
Imports ServiceStack.Text

Namespace DD.Stock
Partial Public Class Stmaster
    Inherits DDbase
    ''' <summary>
    ''' Overrides the DDbase hook so callers can fill this type from a dictionary without knowing
    ''' its field names. Keys are matched with whatever comparer dict was built with, so under the
    ''' default ordinal comparer they must match the lower-case names below exactly. When sanitize
    ''' is False and dict is Nothing, the first TryGetValue throws NullReferenceException before any
    ''' field changes.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        ' The reassignment only rebinds the local parameter, and the rest of the method reads
        ' whatever dictionary _SanitizeDictionary returned. The caller's variable is not changed,
        ' because dict is passed ByVal.
        If sanitize Then dict = _SanitizeDictionary(dict)
        ' Shared out-parameter for every TryGetValue below. A field is only written when its own
        ' lookup returned True, so a value left over from one key never reaches the next key's
        ' field.
        Dim _val As Object = Nothing
        ' Each line nests a second single-line If inside the first, and the Else binds to the
        ' inner one. When the key is missing nothing runs; when it holds DBNull.Value the default
        ' is stored; otherwise the Object value is assigned and converted at run time to the
        ' field's type. For example, a dictionary of stockno = 42 and instock = DBNull.Value sets
        ' _stockno to 42 and _instock to 0 and leaves every other field unchanged.
        If dict.TryGetValue("stockno", _val) Then If _val Is DBNull.Value Then _stockno = 0 Else _stockno = _val
        ' Flag-style keys fall back to False on DBNull.Value. A value that can't be converted to
        ' the field's type raises InvalidCastException, and since there is no rollback, fields
        ' assigned on the lines above keep their new values.
        If dict.TryGetValue("is_web", _val) Then If _val Is DBNull.Value Then _is_web = False Else _is_web = _val
        ' Count and amount keys fall back to 0 on DBNull.Value. A plain Nothing stored under a key
        ' is not DBNull.Value, so it takes the Else branch and is assigned as Nothing, which a
        ' value-type field stores as its default.
        If dict.TryGetValue("labels_to_print", _val) Then If _val Is DBNull.Value Then _labels_to_print = 0 Else _labels_to_print = _val
        If dict.TryGetValue("avecopr", _val) Then If _val Is DBNull.Value Then _avecopr = 0 Else _avecopr = _val
        If dict.TryGetValue("averagesales", _val) Then If _val Is DBNull.Value Then _averagesales = 0 Else _averagesales = _val
        ' Text and reference keys fall back to Nothing on DBNull.Value, so later readers of these
        ' fields get Nothing, not an empty value, for an empty column.
        If dict.TryGetValue("barcode", _val) Then If _val Is DBNull.Value Then _barcode = Nothing Else _barcode = _val
        ' The key and the field name differ here: bin fills _binno. Renaming either side alone
        ' breaks the mapping without any error, because a missing key is simply skipped.
        If dict.TryGetValue("bin", _val) Then If _val Is DBNull.Value Then _binno = Nothing Else _binno = _val
        If dict.TryGetValue("bom", _val) Then If _val Is DBNull.Value Then _bom = False Else _bom = _val
        If dict.TryGetValue("branchno", _val) Then If _val Is DBNull.Value Then _branchno = Nothing Else _branchno = _val
        If dict.TryGetValue("buying_unitno", _val) Then If _val Is DBNull.Value Then _buying_unitno = Nothing Else _buying_unitno = _val
        If dict.TryGetValue("colour", _val) Then If _val Is DBNull.Value Then _colour = Nothing Else _colour = _val
        If dict.TryGetValue("combinationitem", _val) Then If _val Is DBNull.Value Then _combinationitem = False Else _combinationitem = _val
        ' Date keys also fall back to Nothing on DBNull.Value. If the field is a non-nullable
        ' Date, that stores Date.MinValue rather than an empty marker.
        If dict.TryGetValue("datebought", _val) Then If _val Is DBNull.Value Then _datebought = Nothing Else _datebought = _val
        If dict.TryGetValue("datesold", _val) Then If _val Is DBNull.Value Then _datesold = Nothing Else _datesold = _val
        ' delete_ is copied as a plain flag. Nothing in this method acts on it, such as skipping
        ' the remaining keys when it is True.
        If dict.TryGetValue("delete_", _val) Then If _val Is DBNull.Value Then _delete_ = False Else _delete_ = _val
        If dict.TryGetValue("description1", _val) Then If _val Is DBNull.Value Then _description1 = Nothing Else _description1 = _val
        If dict.TryGetValue("description2", _val) Then If _val Is DBNull.Value Then _description2 = Nothing Else _description2 = _val
        If dict.TryGetValue("editdate", _val) Then If _val Is DBNull.Value Then _editdate = Nothing Else _editdate = _val
        If dict.TryGetValue("exported", _val) Then If _val Is DBNull.Value Then _exported = False Else _exported = _val
        If dict.TryGetValue("groupno", _val) Then If _val Is DBNull.Value Then _groupno = Nothing Else _groupno = _val
        If dict.TryGetValue("haspic", _val) Then If _val Is DBNull.Value Then _haspic = False Else _haspic = _val
        ' Dimension keys use 0 as the DBNull default, so an empty column reads back the same as a
        ' measured zero.
        If dict.TryGetValue("height_", _val) Then If _val Is DBNull.Value Then _height_ = 0 Else _height_ = _val
        If dict.TryGetValue("instock", _val) Then If _val Is DBNull.Value Then _instock = 0 Else _instock = _val
        If dict.TryGetValue("internalusageitem", _val) Then If _val Is DBNull.Value Then _internalusageitem = False Else _internalusageitem = _val
        If dict.TryGetValue("is_trade_in", _val) Then If _val Is DBNull.Value Then _is_trade_in = False Else _is_trade_in = _val
        If dict.TryGetValue("isactive", _val) Then If _val Is DBNull.Value Then _isactive = False Else _isactive = _val
        If dict.TryGetValue("lastbeforepr", _val) Then If _val Is DBNull.Value Then _lastbeforepr = 0 Else _lastbeforepr = _val
        If dict.TryGetValue("lastpr", _val) Then If _val Is DBNull.Value Then _lastpr = 0 Else _lastpr = _val
        If dict.TryGetValue("length_", _val) Then If _val Is DBNull.Value Then _length_ = 0 Else _length_ = _val
        If dict.TryGetValue("main_unitno", _val) Then If _val Is DBNull.Value Then _main_unitno = Nothing Else _main_unitno = _val
        If dict.TryGetValue("mass_kg", _val) Then If _val Is DBNull.Value Then _mass_kg = 0 Else _mass_kg = _val
        If dict.TryGetValue("maxlevel", _val) Then If _val Is DBNull.Value Then _maxlevel = 0 Else _maxlevel = _val
        If dict.TryGetValue("minlevel", _val) Then If _val Is DBNull.Value Then _minlevel = 0 Else _minlevel = _val
        If dict.TryGetValue("minorder", _val) Then If _val Is DBNull.Value Then _minorder = 0 Else _minorder = _val
        If dict.TryGetValue("model", _val) Then If _val Is DBNull.Value Then _model = Nothing Else _model = _val
        ' multiplecreditorno defaults to False, while multiwarehouseno on the next line defaults
        ' to Nothing, so the two no-suffixed keys are not handled alike.
        If dict.TryGetValue("multiplecreditorno", _val) Then If _val Is DBNull.Value Then _multiplecreditorno = False Else _multiplecreditorno = _val
        If dict.TryGetValue("multiwarehouseno", _val) Then If _val Is DBNull.Value Then _multiwarehouseno = Nothing Else _multiwarehouseno = _val
        If dict.TryGetValue("nsiitem", _val) Then If _val Is DBNull.Value Then _nsiitem = False Else _nsiitem = _val
        If dict.TryGetValue("onorder", _val) Then If _val Is DBNull.Value Then _onorder = 0 Else _onorder = _val
        ' The ten pricelist flags, pricelist1 through pricelist10, are each read on their own
        ' line. A dictionary carrying only some of them updates only those fields.
        If dict.TryGetValue("pricelist1", _val) Then If _val Is DBNull.Value Then _pricelist1 = False Else _pricelist1 = _val
        If dict.TryGetValue("pricelist2", _val) Then If _val Is DBNull.Value Then _pricelist2 = False Else _pricelist2 = _val
        If dict.TryGetValue("pricelist3", _val) Then If _val Is DBNull.Value Then _pricelist3 = False Else _pricelist3 = _val
        If dict.TryGetValue("pricelist4", _val) Then If _val Is DBNull.Value Then _pricelist4 = False Else _pricelist4 = _val
        If dict.TryGetValue("pricelist5", _val) Then If _val Is DBNull.Value Then _pricelist5 = False Else _pricelist5 = _val
        If dict.TryGetValue("pricelist6", _val) Then If _val Is DBNull.Value Then _pricelist6 = False Else _pricelist6 = _val
        If dict.TryGetValue("pricelist7", _val) Then If _val Is DBNull.Value Then _pricelist7 = False Else _pricelist7 = _val
        If dict.TryGetValue("pricelist8", _val) Then If _val Is DBNull.Value Then _pricelist8 = False Else _pricelist8 = _val
        If dict.TryGetValue("pricelist9", _val) Then If _val Is DBNull.Value Then _pricelist9 = False Else _pricelist9 = _val
        If dict.TryGetValue("pricelist10", _val) Then If _val Is DBNull.Value Then _pricelist10 = False Else _pricelist10 = _val
        ' pricing_method falls back to Nothing. No value check is made here, so any value that
        ' converts to the field type is kept.
        If dict.TryGetValue("pricing_method", _val) Then If _val Is DBNull.Value Then _pricing_method = Nothing Else _pricing_method = _val
        If dict.TryGetValue("purchase_cost_latest", _val) Then If _val Is DBNull.Value Then _purchase_cost_latest = 0 Else _purchase_cost_latest = _val
        If dict.TryGetValue("recipeitem", _val) Then If _val Is DBNull.Value Then _recipeitem = False Else _recipeitem = _val
        If dict.TryGetValue("recipelinkno", _val) Then If _val Is DBNull.Value Then _recipelinkno = Nothing Else _recipelinkno = _val
        If dict.TryGetValue("refno", _val) Then If _val Is DBNull.Value Then _refno = Nothing Else _refno = _val
        If dict.TryGetValue("regressioncoefficient", _val) Then If _val Is DBNull.Value Then _regressioncoefficient = Nothing Else _regressioncoefficient = _val
        If dict.TryGetValue("reorderlevel", _val) Then If _val Is DBNull.Value Then _reorderlevel = 0 Else _reorderlevel = _val
        If dict.TryGetValue("reorderqtymanual", _val) Then If _val Is DBNull.Value Then _reorderqtymanual = 0 Else _reorderqtymanual = _val
        If dict.TryGetValue("reportto", _val) Then If _val Is DBNull.Value Then _reportto = Nothing Else _reportto = _val
        If dict.TryGetValue("sameas", _val) Then If _val Is DBNull.Value Then _sameas = Nothing Else _sameas = _val
        If dict.TryGetValue("seasonalitem", _val) Then If _val Is DBNull.Value Then _seasonalitem = False Else _seasonalitem = _val
        ' Despite the name, the DBNull default here is False, the same as for the flag keys.
        If dict.TryGetValue("serialno", _val) Then If _val Is DBNull.Value Then _serialno = False Else _serialno = _val
        If dict.TryGetValue("serverno", _val) Then If _val Is DBNull.Value Then _serverno = Nothing Else _serverno = _val
        If dict.TryGetValue("serviceitem", _val) Then If _val Is DBNull.Value Then _serviceitem = False Else _serviceitem = _val
        If dict.TryGetValue("slope", _val) Then If _val Is DBNull.Value Then _slope = 0 Else _slope = _val
        If dict.TryGetValue("stcode", _val) Then If _val Is DBNull.Value Then _stcode = Nothing Else _stcode = _val
        If dict.TryGetValue("stock_age_for_pricing", _val) Then If _val Is DBNull.Value Then _stock_age_for_pricing = Nothing Else _stock_age_for_pricing = _val
        If dict.TryGetValue("sugreorderqty", _val) Then If _val Is DBNull.Value Then _sugreorderqty = 0 Else _sugreorderqty = _val
        If dict.TryGetValue("supplier_overhead_percent", _val) Then If _val Is DBNull.Value Then _supplier_overhead_percent = 0 Else _supplier_overhead_percent = _val
        If dict.TryGetValue("supplierno", _val) Then If _val Is DBNull.Value Then _supplierno = Nothing Else _supplierno = _val
        If dict.TryGetValue("supplierstno", _val) Then If _val Is DBNull.Value Then _supplierstno = Nothing Else _supplierstno = _val
        If dict.TryGetValue("supplistdate", _val) Then If _val Is DBNull.Value Then _supplistdate = Nothing Else _supplistdate = _val
        If dict.TryGetValue("supplistprice", _val) Then If _val Is DBNull.Value Then _supplistprice = 0 Else _supplistprice = _val
        If dict.TryGetValue("use_group_pricing", _val) Then If _val Is DBNull.Value Then _use_group_pricing = False Else _use_group_pricing = _val
        ' Another renamed mapping: useredit fills _usereditno.
        If dict.TryGetValue("useredit", _val) Then If _val Is DBNull.Value Then _usereditno = Nothing Else _usereditno = _val
        If dict.TryGetValue("valuationmethod", _val) Then If _val Is DBNull.Value Then _valuationmethod = Nothing Else _valuationmethod = _val
        If dict.TryGetValue("vatnopurchases", _val) Then If _val Is DBNull.Value Then _vatnopurchases = Nothing Else _vatnopurchases = _val
        If dict.TryGetValue("vatnosales", _val) Then If _val Is DBNull.Value Then _vatnosales = Nothing Else _vatnosales = _val
        ' voldiscount fills _voldiscountno. This is the third key, after bin and useredit, whose
        ' name differs from its field.
        If dict.TryGetValue("voldiscount", _val) Then If _val Is DBNull.Value Then _voldiscountno = Nothing Else _voldiscountno = _val
        If dict.TryGetValue("width_", _val) Then If _val Is DBNull.Value Then _width_ = 0 Else _width_ = _val
        If dict.TryGetValue("is_scaleitem", _val) Then If _val Is DBNull.Value Then _is_scaleitem = False Else _is_scaleitem = _val
        If dict.TryGetValue("memo", _val) Then If _val Is DBNull.Value Then _memo = Nothing Else _memo = _val
        If dict.TryGetValue("brand_name", _val) Then If _val Is DBNull.Value Then _brand_name = Nothing Else _brand_name = _val
        If dict.TryGetValue("supplier_has_stock", _val) Then If _val Is DBNull.Value Then _supplier_has_stock = False Else _supplier_has_stock = _val
        ' supplier_stock_onhand defaults to False, not 0, on DBNull.Value, matching the flag keys
        ' rather than the stock quantities around it.
        If dict.TryGetValue("supplier_stock_onhand", _val) Then If _val Is DBNull.Value Then _supplier_stock_onhand = False Else _supplier_stock_onhand = _val
        ' stock_reserved and stock_available are copied as given. Nothing here recomputes one from
        ' the other or from instock, so the dictionary must already hold consistent values.
        If dict.TryGetValue("stock_reserved", _val) Then If _val Is DBNull.Value Then _stock_reserved = 0 Else _stock_reserved = _val
        If dict.TryGetValue("stock_available", _val) Then If _val Is DBNull.Value Then _stock_available = 0 Else _stock_available = _val
        If dict.TryGetValue("is_giftvoucher", _val) Then If _val Is DBNull.Value Then _is_giftvoucher = False Else _is_giftvoucher = _val
        If dict.TryGetValue("order_qty", _val) Then If _val Is DBNull.Value Then _order_qty = 0 Else _order_qty = _val
        If dict.TryGetValue("suggested_static_order_qty", _val) Then If _val Is DBNull.Value Then _suggested_static_order_qty = 0 Else _suggested_static_order_qty = _val
        If dict.TryGetValue("is_on_sale", _val) Then If _val Is DBNull.Value Then _is_on_sale = False Else _is_on_sale = _val
        If dict.TryGetValue("is_web_featured", _val) Then If _val Is DBNull.Value Then _is_web_featured = False Else _is_web_featured = _val
        If dict.TryGetValue("label_print_price", _val) Then If _val Is DBNull.Value Then _label_print_price = False Else _label_print_price = _val
        If dict.TryGetValue("is_labour", _val) Then If _val Is DBNull.Value Then _is_labour = False Else _is_labour = _val
        If dict.TryGetValue("last_purchase_cost", _val) Then If _val Is DBNull.Value Then _last_purchase_cost = 0 Else _last_purchase_cost = _val
        If dict.TryGetValue("is_scaleitem_weighted", _val) Then If _val Is DBNull.Value Then _is_scaleitem_weighted = False Else _is_scaleitem_weighted = _val
        ' The webshop keys below follow the same rule as the rest: present keys overwrite,
        ' DBNull.Value clears to Nothing, and absent keys keep whatever an earlier load or setter
        ' left.
        If dict.TryGetValue("webshop_product_id", _val) Then If _val Is DBNull.Value Then _webshop_product_id = Nothing Else _webshop_product_id = _val
        If dict.TryGetValue("webshop_updated", _val) Then If _val Is DBNull.Value Then _webshop_updated = Nothing Else _webshop_updated = _val
        If dict.TryGetValue("is_variable_price", _val) Then If _val Is DBNull.Value Then _is_variable_price = False Else _is_variable_price = _val
        ' The four custom list keys are independent of each other. Clearing one with DBNull.Value
        ' does not touch the others.
        If dict.TryGetValue("custom_list1no", _val) Then If _val Is DBNull.Value Then _custom_list1no = Nothing Else _custom_list1no = _val
        If dict.TryGetValue("custom_list2no", _val) Then If _val Is DBNull.Value Then _custom_list2no = Nothing Else _custom_list2no = _val
        If dict.TryGetValue("custom_list3no", _val) Then If _val Is DBNull.Value Then _custom_list3no = Nothing Else _custom_list3no = _val
        If dict.TryGetValue("custom_list4no", _val) Then If _val Is DBNull.Value Then _custom_list4no = Nothing Else _custom_list4no = _val
        If dict.TryGetValue("product_url", _val) Then If _val Is DBNull.Value Then _product_url = Nothing Else _product_url = _val
        If dict.TryGetValue("webshop_virtualitem", _val) Then If _val Is DBNull.Value Then _webshop_virtualitem = False Else _webshop_virtualitem = _val
        If dict.TryGetValue("statusno", _val) Then If _val Is DBNull.Value Then _statusno = Nothing Else _statusno = _val
        If dict.TryGetValue("webshop_itemname", _val) Then If _val Is DBNull.Value Then _webshop_itemname = Nothing Else _webshop_itemname = _val
        If dict.TryGetValue("is_consignment", _val) Then If _val Is DBNull.Value Then _is_consignment = False Else _is_consignment = _val
        ' date_added is overwritten like any other field, so loading a dictionary that has this
        ' key replaces a date already set on the object.
        If dict.TryGetValue("date_added", _val) Then If _val Is DBNull.Value Then _date_added = Nothing Else _date_added = _val
        If dict.TryGetValue("is_quicksale", _val) Then If _val Is DBNull.Value Then _is_quicksale = False Else _is_quicksale = _val
        If dict.TryGetValue("is_quicksell_jobcard", _val) Then If _val Is DBNull.Value Then _is_quicksell_jobcard = False Else _is_quicksell_jobcard = _val
        If dict.TryGetValue("is_discontinued", _val) Then If _val Is DBNull.Value Then _is_discontinued = False Else _is_discontinued = _val
        If dict.TryGetValue("is_exclude_shippingcosts", _val) Then If _val Is DBNull.Value Then _is_exclude_shippingcosts = False Else _is_exclude_shippingcosts = _val
        If dict.TryGetValue("is_lot_tracking", _val) Then If _val Is DBNull.Value Then _is_lot_tracking = False Else _is_lot_tracking = _val
        ' stock_shortage, like the other quantity fields, is taken from the dictionary rather than
        ' derived in this method from stock and demand values.
        If dict.TryGetValue("stock_shortage", _val) Then If _val Is DBNull.Value Then _stock_shortage = 0 Else _stock_shortage = _val
        If dict.TryGetValue("conditionno", _val) Then If _val Is DBNull.Value Then _conditionno = Nothing Else _conditionno = _val
        If dict.TryGetValue("onorder_reserved", _val) Then If _val Is DBNull.Value Then _onorder_reserved = 0 Else _onorder_reserved = _val
        If dict.TryGetValue("confirmed_demand", _val) Then If _val Is DBNull.Value Then _confirmed_demand = 0 Else _confirmed_demand = _val
        If dict.TryGetValue("web_meta_title", _val) Then If _val Is DBNull.Value Then _web_meta_title = Nothing Else _web_meta_title = _val
        If dict.TryGetValue("web_meta_description", _val) Then If _val Is DBNull.Value Then _web_meta_description = Nothing Else _web_meta_description = _val
        If dict.TryGetValue("web_backordertype", _val) Then If _val Is DBNull.Value Then _web_backordertype = Nothing Else _web_backordertype = _val
        If dict.TryGetValue("suggested_maxlevel", _val) Then If _val Is DBNull.Value Then _suggested_maxlevel = 0 Else _suggested_maxlevel = _val
        If dict.TryGetValue("suggested_minlevel", _val) Then If _val Is DBNull.Value Then _suggested_minlevel = 0 Else _suggested_minlevel = _val
        If dict.TryGetValue("has_commission", _val) Then If _val Is DBNull.Value Then _has_commission = False Else _has_commission = _val
        If dict.TryGetValue("is_discount", _val) Then If _val Is DBNull.Value Then _is_discount = False Else _is_discount = _val
        ' sales_multiple and bestbefore_days fall back to Nothing, not 0, on DBNull.Value. For a
        ' non-nullable numeric field this still stores zero, while a Nullable field holds no
        ' value.
        If dict.TryGetValue("sales_multiple", _val) Then If _val Is DBNull.Value Then _sales_multiple = Nothing Else _sales_multiple = _val
        If dict.TryGetValue("bestbefore_days", _val) Then If _val Is DBNull.Value Then _bestbefore_days = Nothing Else _bestbefore_days = _val
        If dict.TryGetValue("sales_wholeqty_only", _val) Then If _val Is DBNull.Value Then _sales_wholeqty_only = False Else _sales_wholeqty_only = _val
        If dict.TryGetValue("currencyno", _val) Then If _val Is DBNull.Value Then _currencyno = Nothing Else _currencyno = _val
        If dict.TryGetValue("default_warehouseno", _val) Then If _val Is DBNull.Value Then _default_warehouseno = Nothing Else _default_warehouseno = _val
        If dict.TryGetValue("web_showprice", _val) Then If _val Is DBNull.Value Then _web_showprice = False Else _web_showprice = _val
        If dict.TryGetValue("available_for_order", _val) Then If _val Is DBNull.Value Then _available_for_order = False Else _available_for_order = _val
        ' The prediction keys are stored without validation, so negative or fractional values pass
        ' straight through if the field type accepts them.
        If dict.TryGetValue("prediction_next_month_sales", _val) Then If _val Is DBNull.Value Then _prediction_next_month_sales = 0 Else _prediction_next_month_sales = _val
        If dict.TryGetValue("prediction_next_month_manufact", _val) Then If _val Is DBNull.Value Then _prediction_next_month_manufact = 0 Else _prediction_next_month_manufact = _val
        ' The three custom_bool keys follow the flag rule: DBNull.Value becomes False.
        If dict.TryGetValue("custom_bool_1", _val) Then If _val Is DBNull.Value Then _custom_bool_1 = False Else _custom_bool_1 = _val
        If dict.TryGetValue("custom_bool_2", _val) Then If _val Is DBNull.Value Then _custom_bool_2 = False Else _custom_bool_2 = _val
        If dict.TryGetValue("custom_bool_3", _val) Then If _val Is DBNull.Value Then _custom_bool_3 = False Else _custom_bool_3 = _val
        If dict.TryGetValue("web_tags", _val) Then If _val Is DBNull.Value Then _web_tags = Nothing Else _web_tags = _val
        If dict.TryGetValue("onadd_custommsg", _val) Then If _val Is DBNull.Value Then _onadd_custommsg = Nothing Else _onadd_custommsg = _val
        If dict.TryGetValue("manufact_needed_conf_demand", _val) Then If _val Is DBNull.Value Then _manufact_needed_conf_demand = 0 Else _manufact_needed_conf_demand = _val
        If dict.TryGetValue("measureno", _val) Then If _val Is DBNull.Value Then _measureno = Nothing Else _measureno = _val
        If dict.TryGetValue("is_jobcard_only", _val) Then If _val Is DBNull.Value Then _is_jobcard_only = False Else _is_jobcard_only = _val
        ' This is the last key read. Keys not listed in this method are ignored, so a new column
        ' needs its own line here or its field is never set from a dictionary.
        If dict.TryGetValue("is_quantity_from_price", _val) Then If _val Is DBNull.Value Then _is_quantity_from_price = False Else _is_quantity_from_price = _val
    End Sub
End Class
End Namespace
