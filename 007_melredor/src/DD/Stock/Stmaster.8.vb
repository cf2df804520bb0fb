Namespace DD.Stock
Partial Public Class Stmaster
    Inherits DDbase


    ''' <summary>
    ''' Builds a new map on every call. Replacing an entry in the returned map never changes this
    ''' object's fields. Keys are database column names, not field names. Most are the field name
    ''' without its leading underscore, but not all, so check the column before renaming a key.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' The capacity of 142 equals the number of entries written below, so the map is sized once
        ' and never regrows. When adding a field, raise this number with it; otherwise the map
        ' only grows, without error. No comparer is passed, so keys are case-sensitive: looking up
        ' "StockNo" will not find "stockno".
        _ToDictionary = New Dictionary(Of String, Object)(142)
        ' Entries are set through the indexer rather than Add. A key written twice keeps the later
        ' value instead of throwing, and the earlier field is lost from the output without
        ' warning, so every key here must stay unique. Dictionary enumeration order is not
        ' guaranteed, so callers should read values by key, not by position.
        _ToDictionary("stockno") = _stockno
        _ToDictionary("is_web") = _is_web
        _ToDictionary("labels_to_print") = _labels_to_print
        _ToDictionary("avecopr") = _avecopr
        _ToDictionary("averagesales") = _averagesales
        _ToDictionary("barcode") = _barcode
        ' The key is "bin", although the field is _binno. It follows the column name, so renaming
        ' it to match the field would break the column mapping.
        _ToDictionary("bin") = _binno
        _ToDictionary("bom") = _bom
        _ToDictionary("branchno") = _branchno
        _ToDictionary("buying_unitno") = _buying_unitno
        _ToDictionary("colour") = _colour
        _ToDictionary("combinationitem") = _combinationitem
        _ToDictionary("datebought") = _datebought
        _ToDictionary("datesold") = _datesold
        ' The trailing underscore is part of the column name, as with height_, length_ and width_.
        ' Keep it in the key.
        _ToDictionary("delete_") = _delete_
        _ToDictionary("description1") = _description1
        _ToDictionary("description2") = _description2
        _ToDictionary("editdate") = _editdate
        _ToDictionary("exported") = _exported
        _ToDictionary("groupno") = _groupno
        _ToDictionary("haspic") = _haspic
        _ToDictionary("height_") = _height_
        _ToDictionary("instock") = _instock
        _ToDictionary("internalusageitem") = _internalusageitem
        _ToDictionary("is_trade_in") = _is_trade_in
        _ToDictionary("isactive") = _isactive
        _ToDictionary("lastbeforepr") = _lastbeforepr
        _ToDictionary("lastpr") = _lastpr
        _ToDictionary("length_") = _length_
        _ToDictionary("main_unitno") = _main_unitno
        _ToDictionary("mass_kg") = _mass_kg
        _ToDictionary("maxlevel") = _maxlevel
        _ToDictionary("minlevel") = _minlevel
        _ToDictionary("minorder") = _minorder
        _ToDictionary("model") = _model
        _ToDictionary("multiplecreditorno") = _multiplecreditorno
        _ToDictionary("multiwarehouseno") = _multiwarehouseno
        _ToDictionary("nsiitem") = _nsiitem
        _ToDictionary("onorder") = _onorder
        _ToDictionary("pricelist1") = _pricelist1
        _ToDictionary("pricelist2") = _pricelist2
        _ToDictionary("pricelist3") = _pricelist3
        _ToDictionary("pricelist4") = _pricelist4
        _ToDictionary("pricelist5") = _pricelist5
        _ToDictionary("pricelist6") = _pricelist6
        _ToDictionary("pricelist7") = _pricelist7
        _ToDictionary("pricelist8") = _pricelist8
        _ToDictionary("pricelist9") = _pricelist9
        _ToDictionary("pricelist10") = _pricelist10
        _ToDictionary("pricing_method") = _pricing_method
        _ToDictionary("purchase_cost_latest") = _purchase_cost_latest
        _ToDictionary("recipeitem") = _recipeitem
        _ToDictionary("recipelinkno") = _recipelinkno
        _ToDictionary("refno") = _refno
        _ToDictionary("regressioncoefficient") = _regressioncoefficient
        _ToDictionary("reorderlevel") = _reorderlevel
        _ToDictionary("reorderqtymanual") = _reorderqtymanual
        _ToDictionary("reportto") = _reportto
        _ToDictionary("sameas") = _sameas
        _ToDictionary("seasonalitem") = _seasonalitem
        _ToDictionary("serialno") = _serialno
        _ToDictionary("serverno") = _serverno
        _ToDictionary("serviceitem") = _serviceitem
        _ToDictionary("slope") = _slope
        _ToDictionary("stcode") = _stcode
        _ToDictionary("stock_age_for_pricing") = _stock_age_for_pricing
        _ToDictionary("sugreorderqty") = _sugreorderqty
        _ToDictionary("supplier_overhead_percent") = _supplier_overhead_percent
        _ToDictionary("supplierno") = _supplierno
        _ToDictionary("supplierstno") = _supplierstno
        _ToDictionary("supplistdate") = _supplistdate
        _ToDictionary("supplistprice") = _supplistprice
        _ToDictionary("use_group_pricing") = _use_group_pricing
        ' The key "useredit" omits the "no" that the field name carries, because it follows the
        ' column name.
        _ToDictionary("useredit") = _usereditno
        _ToDictionary("valuationmethod") = _valuationmethod
        _ToDictionary("vatnopurchases") = _vatnopurchases
        _ToDictionary("vatnosales") = _vatnosales
        ' The key "voldiscount" likewise omits the field's "no" suffix to match its column.
        _ToDictionary("voldiscount") = _voldiscountno
        _ToDictionary("width_") = _width_
        _ToDictionary("is_scaleitem") = _is_scaleitem
        _ToDictionary("memo") = _memo
        _ToDictionary("brand_name") = _brand_name
        _ToDictionary("supplier_has_stock") = _supplier_has_stock
        _ToDictionary("supplier_stock_onhand") = _supplier_stock_onhand
        _ToDictionary("stock_reserved") = _stock_reserved
        _ToDictionary("stock_available") = _stock_available
        _ToDictionary("is_giftvoucher") = _is_giftvoucher
        _ToDictionary("order_qty") = _order_qty
        _ToDictionary("suggested_static_order_qty") = _suggested_static_order_qty
        _ToDictionary("is_on_sale") = _is_on_sale
        _ToDictionary("is_web_featured") = _is_web_featured
        _ToDictionary("label_print_price") = _label_print_price
        _ToDictionary("is_labour") = _is_labour
        _ToDictionary("last_purchase_cost") = _last_purchase_cost
        _ToDictionary("is_scaleitem_weighted") = _is_scaleitem_weighted
        _ToDictionary("webshop_product_id") = _webshop_product_id
        _ToDictionary("webshop_updated") = _webshop_updated
        _ToDictionary("is_variable_price") = _is_variable_price
        _ToDictionary("custom_list1no") = _custom_list1no
        _ToDictionary("custom_list2no") = _custom_list2no
        _ToDictionary("custom_list3no") = _custom_list3no
        _ToDictionary("custom_list4no") = _custom_list4no
        _ToDictionary("product_url") = _product_url
        _ToDictionary("webshop_virtualitem") = _webshop_virtualitem
        _ToDictionary("statusno") = _statusno
        _ToDictionary("webshop_itemname") = _webshop_itemname
        _ToDictionary("is_consignment") = _is_consignment
        _ToDictionary("date_added") = _date_added
        _ToDictionary("is_quicksale") = _is_quicksale
        _ToDictionary("is_quicksell_jobcard") = _is_quicksell_jobcard
        _ToDictionary("is_discontinued") = _is_discontinued
        _ToDictionary("is_exclude_shippingcosts") = _is_exclude_shippingcosts
        _ToDictionary("is_lot_tracking") = _is_lot_tracking
        _ToDictionary("stock_shortage") = _stock_shortage
        _ToDictionary("conditionno") = _conditionno
        _ToDictionary("onorder_reserved") = _onorder_reserved
        _ToDictionary("confirmed_demand") = _confirmed_demand
        _ToDictionary("web_meta_title") = _web_meta_title
        _ToDictionary("web_meta_description") = _web_meta_description
        _ToDictionary("web_backordertype") = _web_backordertype
        _ToDictionary("suggested_maxlevel") = _suggested_maxlevel
        _ToDictionary("suggested_minlevel") = _suggested_minlevel
        _ToDictionary("has_commission") = _has_commission
        _ToDictionary("is_discount") = _is_discount
        _ToDictionary("sales_multiple") = _sales_multiple
        _ToDictionary("bestbefore_days") = _bestbefore_days
        _ToDictionary("sales_wholeqty_only") = _sales_wholeqty_only
        _ToDictionary("currencyno") = _currencyno
        _ToDictionary("default_warehouseno") = _default_warehouseno
        _ToDictionary("web_showprice") = _web_showprice
        _ToDictionary("available_for_order") = _available_for_order
        _ToDictionary("prediction_next_month_sales") = _prediction_next_month_sales
        _ToDictionary("prediction_next_month_manufact") = _prediction_next_month_manufact
        _ToDictionary("custom_bool_1") = _custom_bool_1
        _ToDictionary("custom_bool_2") = _custom_bool_2
        _ToDictionary("custom_bool_3") = _custom_bool_3
        _ToDictionary("web_tags") = _web_tags
        _ToDictionary("onadd_custommsg") = _onadd_custommsg
        _ToDictionary("manufact_needed_conf_demand") = _manufact_needed_conf_demand
        _ToDictionary("measureno") = _measureno
        _ToDictionary("is_jobcard_only") = _is_jobcard_only
        ' This is the 142nd entry. Any entry added after it must come with a matching raise of the
        ' capacity above, and its key must not repeat one already used in this list.
        _ToDictionary("is_quantity_from_price") = _is_quantity_from_price

    End Function


End Class
End Namespace
