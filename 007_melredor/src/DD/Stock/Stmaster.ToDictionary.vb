' Converts a stock item's backing fields into a dictionary of column-style names and boxed values,
' overriding the _ToDictionary member that Stmaster inherits through DDbase. The single method
' reads the private fields directly, so it reflects the current in-memory state without going
' through property getters or any validation. Each entry is written by the indexer and keyed by a
' lowercase underscore name that usually matches the field name without its leading underscore. A
' new dictionary is built on every call, so reassigning or removing entries in it leaves the
' object's fields untouched.
Namespace DD.Stock
Partial Public Class Stmaster
    Inherits DDbase


    ''' <summary>
    ''' Value-type fields such as dates, numbers and flags are boxed into Object. Reference fields
    ''' that are Nothing are stored as Nothing rather than left out, so every key assigned below is
    ''' present in each result.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' The capacity of 142 is the exact number of entries assigned below, so the table never
        ' has to grow while it is filled. Adding a field means raising this number as well,
        ' otherwise the dictionary simply resizes on the 143rd insert.
        Dim d As New Dictionary(Of String, Object)(142)
        ' Writing through the indexer overwrites an existing key instead of throwing, so a
        ' repeated key name anywhere in this list would silently keep only the later value. Keys
        ' use the default case-sensitive string comparer.
        d("stockno") = _stockno
        d("is_web") = _is_web
        d("labels_to_print") = _labels_to_print
        d("avecopr") = _avecopr
        d("averagesales") = _averagesales
        d("barcode") = _barcode
        ' Here, and for useredit and voldiscount, the key drops the field's trailing "no". Code
        ' that matches keys to field names therefore cannot rely on simply stripping the
        ' underscore.
        d("bin") = _binno
        d("bom") = _bom
        d("branchno") = _branchno
        d("buying_unitno") = _buying_unitno
        d("colour") = _colour
        d("combinationitem") = _combinationitem
        d("datebought") = _datebought
        d("datesold") = _datesold
        d("delete_") = _delete_
        d("description1") = _description1
        d("description2") = _description2
        d("editdate") = _editdate
        d("exported") = _exported
        d("groupno") = _groupno
        d("haspic") = _haspic
        d("height_") = _height_
        d("instock") = _instock
        d("internalusageitem") = _internalusageitem
        d("is_trade_in") = _is_trade_in
        d("isactive") = _isactive
        d("lastbeforepr") = _lastbeforepr
        d("lastpr") = _lastpr
        d("length_") = _length_
        d("main_unitno") = _main_unitno
        d("mass_kg") = _mass_kg
        d("maxlevel") = _maxlevel
        d("minlevel") = _minlevel
        d("minorder") = _minorder
        d("model") = _model
        d("multiplecreditorno") = _multiplecreditorno
        d("multiwarehouseno") = _multiwarehouseno
        d("nsiitem") = _nsiitem
        d("onorder") = _onorder
        ' The ten price lists are written as ten separate numbered entries, pricelist1 through
        ' pricelist10, rather than as one collection value.
        d("pricelist1") = _pricelist1
        d("pricelist2") = _pricelist2
        d("pricelist3") = _pricelist3
        d("pricelist4") = _pricelist4
        d("pricelist5") = _pricelist5
        d("pricelist6") = _pricelist6
        d("pricelist7") = _pricelist7
        d("pricelist8") = _pricelist8
        d("pricelist9") = _pricelist9
        d("pricelist10") = _pricelist10
        d("pricing_method") = _pricing_method
        d("purchase_cost_latest") = _purchase_cost_latest
        d("recipeitem") = _recipeitem
        d("recipelinkno") = _recipelinkno
        d("refno") = _refno
        d("regressioncoefficient") = _regressioncoefficient
        d("reorderlevel") = _reorderlevel
        d("reorderqtymanual") = _reorderqtymanual
        d("reportto") = _reportto
        d("sameas") = _sameas
        d("seasonalitem") = _seasonalitem
        d("serialno") = _serialno
        d("serverno") = _serverno
        d("serviceitem") = _serviceitem
        d("slope") = _slope
        d("stcode") = _stcode
        d("stock_age_for_pricing") = _stock_age_for_pricing
        d("sugreorderqty") = _sugreorderqty
        d("supplier_overhead_percent") = _supplier_overhead_percent
        d("supplierno") = _supplierno
        d("supplierstno") = _supplierstno
        d("supplistdate") = _supplistdate
        d("supplistprice") = _supplistprice
        d("use_group_pricing") = _use_group_pricing
        d("useredit") = _usereditno
        d("valuationmethod") = _valuationmethod
        d("vatnopurchases") = _vatnopurchases
        d("vatnosales") = _vatnosales
        d("voldiscount") = _voldiscountno
        d("width_") = _width_
        d("is_scaleitem") = _is_scaleitem
        d("memo") = _memo
        d("brand_name") = _brand_name
        d("supplier_has_stock") = _supplier_has_stock
        d("supplier_stock_onhand") = _supplier_stock_onhand
        d("stock_reserved") = _stock_reserved
        d("stock_available") = _stock_available
        d("is_giftvoucher") = _is_giftvoucher
        d("order_qty") = _order_qty
        d("suggested_static_order_qty") = _suggested_static_order_qty
        d("is_on_sale") = _is_on_sale
        d("is_web_featured") = _is_web_featured
        d("label_print_price") = _label_print_price
        d("is_labour") = _is_labour
        d("last_purchase_cost") = _last_purchase_cost
        d("is_scaleitem_weighted") = _is_scaleitem_weighted
        d("webshop_product_id") = _webshop_product_id
        d("webshop_updated") = _webshop_updated
        d("is_variable_price") = _is_variable_price
        d("custom_list1no") = _custom_list1no
        d("custom_list2no") = _custom_list2no
        d("custom_list3no") = _custom_list3no
        d("custom_list4no") = _custom_list4no
        d("product_url") = _product_url
        d("webshop_virtualitem") = _webshop_virtualitem
        d("statusno") = _statusno
        d("webshop_itemname") = _webshop_itemname
        d("is_consignment") = _is_consignment
        d("date_added") = _date_added
        d("is_quicksale") = _is_quicksale
        d("is_quicksell_jobcard") = _is_quicksell_jobcard
        d("is_discontinued") = _is_discontinued
        d("is_exclude_shippingcosts") = _is_exclude_shippingcosts
        d("is_lot_tracking") = _is_lot_tracking
        d("stock_shortage") = _stock_shortage
        d("conditionno") = _conditionno
        d("onorder_reserved") = _onorder_reserved
        d("confirmed_demand") = _confirmed_demand
        d("web_meta_title") = _web_meta_title
        d("web_meta_description") = _web_meta_description
        d("web_backordertype") = _web_backordertype
        d("suggested_maxlevel") = _suggested_maxlevel
        d("suggested_minlevel") = _suggested_minlevel
        d("has_commission") = _has_commission
        d("is_discount") = _is_discount
        d("sales_multiple") = _sales_multiple
        d("bestbefore_days") = _bestbefore_days
        d("sales_wholeqty_only") = _sales_wholeqty_only
        d("currencyno") = _currencyno
        d("default_warehouseno") = _default_warehouseno
        d("web_showprice") = _web_showprice
        d("available_for_order") = _available_for_order
        d("prediction_next_month_sales") = _prediction_next_month_sales
        d("prediction_next_month_manufact") = _prediction_next_month_manufact
        d("custom_bool_1") = _custom_bool_1
        d("custom_bool_2") = _custom_bool_2
        d("custom_bool_3") = _custom_bool_3
        d("web_tags") = _web_tags
        d("onadd_custommsg") = _onadd_custommsg
        d("manufact_needed_conf_demand") = _manufact_needed_conf_demand
        d("measureno") = _measureno
        d("is_jobcard_only") = _is_jobcard_only
        ' This is the 142nd and final assignment, counting from stockno. Any entry added after it
        ' must also be counted in the capacity passed to the constructor at the top.
        d("is_quantity_from_price") = _is_quantity_from_price

        ' The dictionary is returned as built, and the method keeps no reference to it, so the
        ' caller owns it outright.
        Return d
    End Function


End Class
End Namespace
