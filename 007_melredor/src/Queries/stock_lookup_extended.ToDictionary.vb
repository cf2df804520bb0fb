' Copies every backing field of a stock_lookup_extended row into a new string-keyed dictionary of
' boxed values, overriding the base class's _ToDictionary so generic code can read any row as
' name/value pairs. Each key is the field name without its leading underscore. The method reads
' fields and never writes them, so it can be called at any time, and each call returns a separate
' dictionary.
Namespace Queries

	Partial Public Class stock_lookup_extended
		Inherits DDBaseGeneric(Of stock_lookup_extended)

		''' <summary>
		''' Builds the map in one pass of 164 assignments, one per field, and hands it back. Nothing
		''' is validated or converted beyond boxing to Object, so a field holding Nothing is stored
		''' as Nothing under its key rather than being left out.
		''' </summary>
		Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
			' The starting capacity of 164 equals the number of entries added below, so the table
			' never has to grow. Adding a field means raising this number too, though growth would
			' still work if it is left. The default comparer is ordinal and case-sensitive, so
			' callers must use these exact lowercase keys.
			Dim r As New System.Collections.Generic.Dictionary(Of String, Object)(164)
			' Uses indexer assignment rather than Add, so a repeated key would silently replace
			' the earlier value instead of throwing. Keep every key string unique when editing
			' this list.
			r("binloc") = _binloc
			r("barcode") = _barcode
			r("datebought") = _datebought
			r("datesold") = _datesold
			r("description1") = _description1
			r("stockgroup") = _stockgroup
			r("crcode") = _crcode
			r("supplier_namereg") = _supplier_namereg
			r("supplier_nametrade") = _supplier_nametrade
			r("stcode") = _stcode
			r("avecopr") = _avecopr
			r("instock") = _instock
			r("stock_available") = _stock_available
			r("stock_reserved") = _stock_reserved
			r("onorder") = _onorder
			r("available_plus_onorder") = _available_plus_onorder
			r("isactive") = _isactive
			r("stockno") = _stockno
			r("supplistdate") = _supplistdate
			r("supplistprice") = _supplistprice
			r("dayssincesold") = _dayssincesold
			r("dayssincebought") = _dayssincebought
			r("daysbetweenboughtsold") = _daysbetweenboughtsold
			r("avgcostext") = _avgcostext
			r("supplistext") = _supplistext
			r("root_display_text") = _root_display_text
			r("is_web") = _is_web
			r("selected") = _selected
			' The ten pricelist keys run 1 to 10 in order. The pr*_exc block below and the pr*_inc
			' block after it follow the same numbering, so a caller can build a key with a loop
			' counter.
			r("pricelist1") = _pricelist1
			r("pricelist2") = _pricelist2
			r("pricelist3") = _pricelist3
			r("pricelist4") = _pricelist4
			r("pricelist5") = _pricelist5
			r("pricelist6") = _pricelist6
			r("pricelist7") = _pricelist7
			r("pricelist8") = _pricelist8
			r("pricelist9") = _pricelist9
			r("pricelist10") = _pricelist10
			r("valuationmethod") = _valuationmethod
			r("pricing_method") = _pricing_method
			r("is_scaleitem") = _is_scaleitem
			r("is_trade_in") = _is_trade_in
			' Trailing underscores in field names are kept in the key. For example, _delete_
			' becomes "delete_", and _width_ becomes "width_".
			r("delete_") = _delete_
			r("vatnopurchases") = _vatnopurchases
			r("vatnosales") = _vatnosales
			r("haspic") = _haspic
			r("supplierstno") = _supplierstno
			r("supplier_has_stock") = _supplier_has_stock
			r("brand_name") = _brand_name
			r("vatpur") = _vatpur
			r("vatsale") = _vatsale
			r("vatsyspur") = _vatsyspur
			r("taxsyssale") = _taxsyssale
			r("mu") = _mu
			r("margin_avgcost") = _margin_avgcost
			r("margin_lastpurchase") = _margin_lastpurchase
			r("last_purchase_cost") = _last_purchase_cost
			r("main_unitno") = _main_unitno
			r("serviceitem") = _serviceitem
			r("buyunit_name") = _buyunit_name
			r("buyunit_qty") = _buyunit_qty
			r("buying_unitno") = _buying_unitno
			r("nsiitem") = _nsiitem
			r("use_group_pricing") = _use_group_pricing
			r("su_inc_or_exc") = _su_inc_or_exc
			r("su_fixedormarkup") = _su_fixedormarkup
			r("su_markup10") = _su_markup10
			r("su_margin10") = _su_margin10
			' Ten exclusive price keys come first, then ten inclusive ones. For example, for
			' counter 3 the keys are "pr3_exc" and "pr3_inc".
			r("pr1_exc") = _pr1_exc
			r("pr2_exc") = _pr2_exc
			r("pr3_exc") = _pr3_exc
			r("pr4_exc") = _pr4_exc
			r("pr5_exc") = _pr5_exc
			r("pr6_exc") = _pr6_exc
			r("pr7_exc") = _pr7_exc
			r("pr8_exc") = _pr8_exc
			r("pr9_exc") = _pr9_exc
			r("pr10_exc") = _pr10_exc
			r("pr1_inc") = _pr1_inc
			r("pr2_inc") = _pr2_inc
			r("pr3_inc") = _pr3_inc
			r("pr4_inc") = _pr4_inc
			r("pr5_inc") = _pr5_inc
			r("pr6_inc") = _pr6_inc
			r("pr7_inc") = _pr7_inc
			r("pr8_inc") = _pr8_inc
			r("pr9_inc") = _pr9_inc
			r("pr10_inc") = _pr10_inc
			r("visible_sales") = _visible_sales
			' The special and special_l2 keys are copied as stored; no check relates begin to end
			' here.
			r("special_begin") = _special_begin
			r("special_end") = _special_end
			r("special_exc") = _special_exc
			r("special_inc") = _special_inc
			r("special_while_stocklasts") = _special_while_stocklasts
			r("special_restriction") = _special_restriction
			r("special_active") = _special_active
			r("special_l2_begin") = _special_l2_begin
			r("special_l2_end") = _special_l2_end
			r("special_l2_discount_perc") = _special_l2_discount_perc
			r("description2") = _description2
			r("is_longdescription_empty") = _is_longdescription_empty
			r("mass_kg") = _mass_kg
			r("width_") = _width_
			r("length_") = _length_
			r("height_") = _height_
			r("serialnumbertracking") = _serialnumbertracking
			r("is_web_featured") = _is_web_featured
			r("turnover_ratio") = _turnover_ratio
			r("averagesales") = _averagesales
			r("customlist1_description") = _customlist1_description
			r("customlist2_description") = _customlist2_description
			r("customlist3_description") = _customlist3_description
			r("customlist4_description") = _customlist4_description
			r("stockgroupno") = _stockgroupno
			r("statusname") = _statusname
			r("webshop_virtualitem") = _webshop_virtualitem
			r("masteritemcode") = _masteritemcode
			r("masteritemstockno") = _masteritemstockno
			r("is_webcombo") = _is_webcombo
			r("is_consignment") = _is_consignment
			r("date_added") = _date_added
			r("is_quicksale") = _is_quicksale
			r("is_discontinued") = _is_discontinued
			r("model") = _model
			r("minorder") = _minorder
			r("reorderlevel") = _reorderlevel
			r("reorderqtymanual") = _reorderqtymanual
			r("is_on_sale") = _is_on_sale
			r("stock_shortage") = _stock_shortage
			r("confirmed_demand") = _confirmed_demand
			r("stock_condition") = _stock_condition
			r("bom") = _bom
			r("recipeitem") = _recipeitem
			r("web_backordertype") = _web_backordertype
			r("stock_unreserved") = _stock_unreserved
			r("editdate") = _editdate
			r("has_commission") = _has_commission
			r("masterisweb") = _masterisweb
			r("itemonweb") = _itemonweb
			r("is_labour") = _is_labour
			r("is_giftvoucher") = _is_giftvoucher
			r("is_discount") = _is_discount
			r("is_lot_tracking") = _is_lot_tracking
			r("sales_multiple") = _sales_multiple
			r("bestbefore_days") = _bestbefore_days
			r("sales_wholeqty_only") = _sales_wholeqty_only
			r("defaultwarehouse") = _defaultwarehouse
			r("web_showprice") = _web_showprice
			r("available_for_order") = _available_for_order
			r("last_take_date") = _last_take_date
			r("stock_volume_discount_name") = _stock_volume_discount_name
			r("mastercount") = _mastercount
			r("supplier_stock_onhand") = _supplier_stock_onhand
			' The three custom_bool keys are numbered 1 to 3, unlike the four customlist
			' description keys above.
			r("custom_bool_1") = _custom_bool_1
			r("custom_bool_2") = _custom_bool_2
			r("custom_bool_3") = _custom_bool_3
			r("colour") = _colour
			r("supplier_overhead_percent") = _supplier_overhead_percent
			r("lastpurchasecostincl") = _lastpurchasecostincl
			r("avgcostincl") = _avgcostincl
			r("last_invoice_unitpriceincl") = _last_invoice_unitpriceincl
			r("allsuppliers_stock_onhand") = _allsuppliers_stock_onhand
			r("componentof") = _componentof
			r("is_component") = _is_component
			' Replacing or removing an entry in the returned dictionary leaves this object's
			' fields unchanged, because only the values were copied in. An object held in a
			' reference-type field is still shared.
			Return r
		End Function

	End Class

End Namespace
