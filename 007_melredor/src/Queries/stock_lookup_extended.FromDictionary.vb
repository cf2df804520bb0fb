' Fills a stock_lookup_extended instance from a dictionary of column names and values, with one
' assignment per recognised key, so name/value pairs become typed backing fields. _FromDictionary
' overrides a method of DDBaseGeneric(Of stock_lookup_extended), so callers that hold the generic
' base type reach this mapping. Each key is looked up on its own with TryGetValue, and DBNull is
' tested before any conversion is tried. A key that is absent leaves its field as it was. One
' local, this_value, is reused by every lookup, so its content only matters inside the If that has
' just succeeded.
Namespace Queries

    Partial Public Class stock_lookup_extended
        Inherits DDBaseGeneric(Of stock_lookup_extended)

        ''' <summary>
        ''' Copies each key it recognises from dict into the instance. A partial dictionary
        ''' therefore updates only the fields it names, and the same object can be refreshed column
        ''' by column. Fields are assigned in the order written and nothing is rolled back. If a
        ''' cast fails part-way, for example an InvalidCastException on avecopr, then binloc through
        ''' stcode are already overwritten while the later fields keep their earlier values. A
        ''' Nothing dict fails on the first TryGetValue with a NullReferenceException, before any
        ''' field changes.
        ''' </summary>
        Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            ' Receives each looked-up value in turn. TryGetValue overwrites it on every call, so
            ' no value carries over from one key into the next assignment.
            Dim this_value As Object = Nothing
            Dim t_Nullable_Datetime As Nullable(Of DateTime) = Nothing
            Dim t_Nullable_Integer As Nullable(Of Integer) = Nothing
            Dim t_Nullable_Long As Nullable(Of Long) = Nothing

            ' Keys are matched exactly as written, under whatever comparer dict was built with.
            ' With the default ordinal comparer, "BinLoc" counts as absent, and the field is left
            ' untouched rather than cleared.
            If dict.TryGetValue("binloc", this_value) Then
                ' For String columns, both DBNull and a plain Nothing end as Nothing. Any other
                ' value goes through the VB runtime's CType conversion, so a boxed Integer 12
                ' becomes "12" instead of throwing.
                _binloc = If(this_value Is DBNull.Value, Nothing, CType(this_value, String))
            End If

            If dict.TryGetValue("barcode", this_value) Then
                _barcode = If(this_value Is DBNull.Value, Nothing, CType(this_value, String))
            End If

            If dict.TryGetValue("datebought", this_value) Then
                ' Date columns convert to Nullable(Of DateTime), so the If expression's result
                ' type is nullable and a DBNull datebought really has HasValue False. A boxed
                ' DateTime converts directly. A value that cannot be converted raises
                ' InvalidCastException and stops the method here.
                _datebought = If(this_value Is DBNull.Value, Nothing, CType(this_value, Nullable(Of DateTime)))
            End If

            If dict.TryGetValue("datesold", this_value) Then
                ' datesold is stored independently of datebought. Nothing here checks that one
                ' precedes the other.
                _datesold = If(this_value Is DBNull.Value, Nothing, CType(this_value, Nullable(Of DateTime)))
            End If

            If dict.TryGetValue("description1", this_value) Then
                _description1 = If(this_value Is DBNull.Value, Nothing, CType(this_value, String))
            End If

            If dict.TryGetValue("stockgroup", this_value) Then
                _stockgroup = If(this_value Is DBNull.Value, Nothing, CType(this_value, String))
            End If

            If dict.TryGetValue("crcode", this_value) Then
                _crcode = If(this_value Is DBNull.Value, Nothing, CType(this_value, String))
            End If

            If dict.TryGetValue("supplier_namereg", this_value) Then
                _supplier_namereg = If(this_value Is DBNull.Value, Nothing, CType(this_value, String))
            End If

            If dict.TryGetValue("supplier_nametrade", this_value) Then
                _supplier_nametrade = If(this_value Is DBNull.Value, Nothing, CType(this_value, String))
            End If

            If dict.TryGetValue("stcode", this_value) Then
                _stcode = If(this_value Is DBNull.Value, Nothing, CType(this_value, String))
            End If

            If dict.TryGetValue("avecopr", this_value) Then
                ' For Decimal columns, the If operator takes its result type from the CType
                ' branch, so the Nothing branch becomes the Decimal default. A DBNull avecopr is
                ' therefore stored as 0D, not as an empty value. A boxed Double 12.5 converts to
                ' 12.5D through the runtime conversion.
                _avecopr = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("instock", this_value) Then
                ' Follows the same Decimal rule. instock = DBNull gives 0, and a boxed Integer 7
                ' gives 7D.
                _instock = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("stock_available", this_value) Then
                ' stock_available and stock_reserved are taken as supplied. Neither is derived
                ' from instock or from the other here.
                _stock_available = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("stock_reserved", this_value) Then
                _stock_reserved = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("onorder", this_value) Then
                _onorder = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("available_plus_onorder", this_value) Then
                ' The value is read as delivered. Nothing here recomputes it from stock_available
                ' and onorder, so the three fields agree only if the source supplied consistent
                ' values, for example 5 plus 3 giving 8.
                _available_plus_onorder = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("isactive", this_value) Then
                ' Boolean columns follow the same typing. The result type is Boolean, so DBNull
                ' becomes False. A boxed Integer converts by the VB rule that any nonzero value is
                ' True, so 1 and -1 both give True and 0 gives False.
                _isactive = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("stockno", this_value) Then
                ' Unlike the Decimal and Boolean columns, stockno converts to Nullable(Of
                ' Integer), so a DBNull leaves it without a value instead of 0. A boxed Integer 42
                ' becomes 42.
                _stockno = If(this_value Is DBNull.Value, Nothing, CType(this_value, Nullable(Of Integer)))
            End If

            If dict.TryGetValue("supplistdate", this_value) Then
                _supplistdate = If(this_value Is DBNull.Value, Nothing, CType(this_value, Nullable(Of DateTime)))
            End If

            If dict.TryGetValue("supplistprice", this_value) Then
                _supplistprice = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("dayssincesold", this_value) Then
                ' The day counts are copied as supplied, not derived from datebought and datesold.
                ' The method never compares them with the dates, so they stay whatever the source
                ' computed.
                _dayssincesold = If(this_value Is DBNull.Value, Nothing, CType(this_value, Nullable(Of Integer)))
            End If

            If dict.TryGetValue("dayssincebought", this_value) Then
                _dayssincebought = If(this_value Is DBNull.Value, Nothing, CType(this_value, Nullable(Of Integer)))
            End If

            If dict.TryGetValue("daysbetweenboughtsold", this_value) Then
                _daysbetweenboughtsold = If(this_value Is DBNull.Value, Nothing, CType(this_value, Nullable(Of Integer)))
            End If

            If dict.TryGetValue("avgcostext", this_value) Then
                ' avgcostext and supplistext are read separately from avecopr, instock and
                ' supplistprice. No multiplication happens here, so a DBNull extension gives 0
                ' even when both of its inputs are present.
                _avgcostext = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("supplistext", this_value) Then
                _supplistext = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("root_display_text", this_value) Then
                _root_display_text = If(this_value Is DBNull.Value, Nothing, CType(this_value, String))
            End If

            If dict.TryGetValue("is_web", this_value) Then
                _is_web = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("selected", this_value) Then
                _selected = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("pricelist1", this_value) Then
                ' The ten pricelist flags are separate keys, each looked up on its own. A
                ' dictionary that carries only pricelist3 changes just that one flag and leaves
                ' the other nine as they were.
                _pricelist1 = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("pricelist2", this_value) Then
                _pricelist2 = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("pricelist3", this_value) Then
                _pricelist3 = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("pricelist4", this_value) Then
                _pricelist4 = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("pricelist5", this_value) Then
                _pricelist5 = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("pricelist6", this_value) Then
                _pricelist6 = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("pricelist7", this_value) Then
                _pricelist7 = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("pricelist8", this_value) Then
                _pricelist8 = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("pricelist9", this_value) Then
                _pricelist9 = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("pricelist10", this_value) Then
                _pricelist10 = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("valuationmethod", this_value) Then
                ' Text columns such as valuationmethod and pricing_method are stored exactly as
                ' given, with no trimming or case change. Any comparison made later sees the
                ' source text unaltered.
                _valuationmethod = If(this_value Is DBNull.Value, Nothing, CType(this_value, String))
            End If

            If dict.TryGetValue("pricing_method", this_value) Then
                _pricing_method = If(this_value Is DBNull.Value, Nothing, CType(this_value, String))
            End If

            If dict.TryGetValue("is_scaleitem", this_value) Then
                _is_scaleitem = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("is_trade_in", this_value) Then
                _is_trade_in = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("delete_", this_value) Then
                ' The key is delete_, with a trailing underscore, and the field uses the same
                ' spelling. A dictionary that uses plain delete would leave this field unchanged.
                _delete_ = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("vatnopurchases", this_value) Then
                ' The vatno columns are Nullable(Of Integer), so DBNull leaves them without a
                ' value. The matching vat text columns further down are Strings, and DBNull leaves
                ' those as Nothing.
                _vatnopurchases = If(this_value Is DBNull.Value, Nothing, CType(this_value, Nullable(Of Integer)))
            End If

            If dict.TryGetValue("vatnosales", this_value) Then
                _vatnosales = If(this_value Is DBNull.Value, Nothing, CType(this_value, Nullable(Of Integer)))
            End If

            If dict.TryGetValue("haspic", this_value) Then
                _haspic = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("supplierstno", this_value) Then
                _supplierstno = If(this_value Is DBNull.Value, Nothing, CType(this_value, String))
            End If

            If dict.TryGetValue("supplier_has_stock", this_value) Then
                _supplier_has_stock = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("brand_name", this_value) Then
                _brand_name = If(this_value Is DBNull.Value, Nothing, CType(this_value, String))
            End If

            If dict.TryGetValue("vatpur", this_value) Then
                _vatpur = If(this_value Is DBNull.Value, Nothing, CType(this_value, String))
            End If

            If dict.TryGetValue("vatsale", this_value) Then
                _vatsale = If(this_value Is DBNull.Value, Nothing, CType(this_value, String))
            End If

            If dict.TryGetValue("vatsyspur", this_value) Then
                _vatsyspur = If(this_value Is DBNull.Value, Nothing, CType(this_value, String))
            End If

            If dict.TryGetValue("taxsyssale", this_value) Then
                _taxsyssale = If(this_value Is DBNull.Value, Nothing, CType(this_value, String))
            End If

            If dict.TryGetValue("mu", this_value) Then
                ' mu is a Decimal like the margin and cost columns after it, so a DBNull in any of
                ' them stores 0. No margin is computed here from mu or from the cost fields.
                _mu = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("margin_avgcost", this_value) Then
                _margin_avgcost = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("margin_lastpurchase", this_value) Then
                _margin_lastpurchase = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("last_purchase_cost", this_value) Then
                _last_purchase_cost = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("main_unitno", this_value) Then
                ' main_unitno and buying_unitno are Nullable(Of Integer), so DBNull leaves no
                ' value. buyunit_qty beside them is a Decimal, so DBNull gives 0.
                _main_unitno = If(this_value Is DBNull.Value, Nothing, CType(this_value, Nullable(Of Integer)))
            End If

            If dict.TryGetValue("serviceitem", this_value) Then
                _serviceitem = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("buyunit_name", this_value) Then
                _buyunit_name = If(this_value Is DBNull.Value, Nothing, CType(this_value, String))
            End If

            If dict.TryGetValue("buyunit_qty", this_value) Then
                _buyunit_qty = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("buying_unitno", this_value) Then
                _buying_unitno = If(this_value Is DBNull.Value, Nothing, CType(this_value, Nullable(Of Integer)))
            End If

            If dict.TryGetValue("nsiitem", this_value) Then
                _nsiitem = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("use_group_pricing", this_value) Then
                _use_group_pricing = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("su_inc_or_exc", this_value) Then
                _su_inc_or_exc = If(this_value Is DBNull.Value, Nothing, CType(this_value, String))
            End If

            If dict.TryGetValue("su_fixedormarkup", this_value) Then
                _su_fixedormarkup = If(this_value Is DBNull.Value, Nothing, CType(this_value, String))
            End If

            If dict.TryGetValue("su_markup10", this_value) Then
                _su_markup10 = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("su_margin10", this_value) Then
                ' su_margin10 is the only column converted to Nullable(Of Long), while su_markup10
                ' just above is a Decimal. As a result, a DBNull margin stays without a value but
                ' a DBNull markup becomes 0. A boxed Long 15 gives 15.
                _su_margin10 = If(this_value Is DBNull.Value, Nothing, CType(this_value, Nullable(Of Long)))
            End If

            If dict.TryGetValue("pr1_exc", this_value) Then
                ' Each pr*_exc amount and its pr*_inc partner further down are read separately.
                ' Neither is computed from the other here, so a DBNull pr1_exc gives 0 while
                ' pr1_inc keeps whatever the source sent.
                _pr1_exc = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("pr2_exc", this_value) Then
                _pr2_exc = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("pr3_exc", this_value) Then
                _pr3_exc = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("pr4_exc", this_value) Then
                _pr4_exc = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("pr5_exc", this_value) Then
                _pr5_exc = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("pr6_exc", this_value) Then
                _pr6_exc = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("pr7_exc", this_value) Then
                _pr7_exc = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("pr8_exc", this_value) Then
                _pr8_exc = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("pr9_exc", this_value) Then
                _pr9_exc = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("pr10_exc", this_value) Then
                _pr10_exc = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("pr1_inc", this_value) Then
                ' The inclusive prices mirror the exclusive ones key for key. Changing one list
                ' without the other breaks their correspondence, since each of the twenty lookups
                ' is independent.
                _pr1_inc = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("pr2_inc", this_value) Then
                _pr2_inc = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("pr3_inc", this_value) Then
                _pr3_inc = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("pr4_inc", this_value) Then
                _pr4_inc = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("pr5_inc", this_value) Then
                _pr5_inc = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("pr6_inc", this_value) Then
                _pr6_inc = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("pr7_inc", this_value) Then
                _pr7_inc = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("pr8_inc", this_value) Then
                _pr8_inc = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("pr9_inc", this_value) Then
                _pr9_inc = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("pr10_inc", this_value) Then
                _pr10_inc = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("visible_sales", this_value) Then
                _visible_sales = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("special_begin", this_value) Then
                ' The special window dates are stored with no check that special_begin precedes
                ' special_end or that special_active agrees with them. A DBNull date leaves no
                ' value, whereas the Decimal special_exc and special_inc fall to 0.
                _special_begin = If(this_value Is DBNull.Value, Nothing, CType(this_value, Nullable(Of DateTime)))
            End If

            If dict.TryGetValue("special_end", this_value) Then
                _special_end = If(this_value Is DBNull.Value, Nothing, CType(this_value, Nullable(Of DateTime)))
            End If

            If dict.TryGetValue("special_exc", this_value) Then
                _special_exc = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("special_inc", this_value) Then
                _special_inc = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("special_while_stocklasts", this_value) Then
                _special_while_stocklasts = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("special_restriction", this_value) Then
                _special_restriction = If(this_value Is DBNull.Value, Nothing, CType(this_value, String))
            End If

            If dict.TryGetValue("special_active", this_value) Then
                _special_active = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("special_l2_begin", this_value) Then
                ' The l2 window follows the same pattern as the first special. Its dates are
                ' nullable and are not compared with today or with each other.
                _special_l2_begin = If(this_value Is DBNull.Value, Nothing, CType(this_value, Nullable(Of DateTime)))
            End If

            If dict.TryGetValue("special_l2_end", this_value) Then
                _special_l2_end = If(this_value Is DBNull.Value, Nothing, CType(this_value, Nullable(Of DateTime)))
            End If

            If dict.TryGetValue("special_l2_discount_perc", this_value) Then
                ' The percentage is stored as a Decimal exactly as supplied. No scaling between
                ' fractions and percentages happens here, so 15 stays 15 and 0.15 stays 0.15.
                _special_l2_discount_perc = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("description2", this_value) Then
                _description2 = If(this_value Is DBNull.Value, Nothing, CType(this_value, String))
            End If

            If dict.TryGetValue("is_longdescription_empty", this_value) Then
                _is_longdescription_empty = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("mass_kg", this_value) Then
                _mass_kg = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("width_", this_value) Then
                ' width_, length_ and height_ use a trailing underscore in both key and field
                ' name. Like mass_kg, they are Decimal, so DBNull gives 0.
                _width_ = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("length_", this_value) Then
                _length_ = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("height_", this_value) Then
                _height_ = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("serialnumbertracking", this_value) Then
                _serialnumbertracking = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("is_web_featured", this_value) Then
                _is_web_featured = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("turnover_ratio", this_value) Then
                ' turnover_ratio and averagesales are copied, not calculated, so they reflect
                ' whatever the source computed for the row.
                _turnover_ratio = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("averagesales", this_value) Then
                _averagesales = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("customlist1_description", this_value) Then
                _customlist1_description = If(this_value Is DBNull.Value, Nothing, CType(this_value, String))
            End If

            If dict.TryGetValue("customlist2_description", this_value) Then
                _customlist2_description = If(this_value Is DBNull.Value, Nothing, CType(this_value, String))
            End If

            If dict.TryGetValue("customlist3_description", this_value) Then
                _customlist3_description = If(this_value Is DBNull.Value, Nothing, CType(this_value, String))
            End If

            If dict.TryGetValue("customlist4_description", this_value) Then
                _customlist4_description = If(this_value Is DBNull.Value, Nothing, CType(this_value, String))
            End If

            If dict.TryGetValue("stockgroupno", this_value) Then
                ' stockgroupno and the stockgroup text read earlier are independent keys. Nothing
                ' here checks that they describe the same group, and either can be present without
                ' the other.
                _stockgroupno = If(this_value Is DBNull.Value, Nothing, CType(this_value, Nullable(Of Integer)))
            End If

            If dict.TryGetValue("statusname", this_value) Then
                _statusname = If(this_value Is DBNull.Value, Nothing, CType(this_value, String))
            End If

            If dict.TryGetValue("webshop_virtualitem", this_value) Then
                _webshop_virtualitem = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("masteritemcode", this_value) Then
                _masteritemcode = If(this_value Is DBNull.Value, Nothing, CType(this_value, String))
            End If

            If dict.TryGetValue("masteritemstockno", this_value) Then
                ' masteritemstockno is Nullable(Of Integer), so DBNull leaves no value.
                ' masteritemcode above is a String, and DBNull leaves it as Nothing.
                _masteritemstockno = If(this_value Is DBNull.Value, Nothing, CType(this_value, Nullable(Of Integer)))
            End If

            If dict.TryGetValue("is_webcombo", this_value) Then
                _is_webcombo = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("is_consignment", this_value) Then
                _is_consignment = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("date_added", this_value) Then
                _date_added = If(this_value Is DBNull.Value, Nothing, CType(this_value, Nullable(Of DateTime)))
            End If

            If dict.TryGetValue("is_quicksale", this_value) Then
                _is_quicksale = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("is_discontinued", this_value) Then
                _is_discontinued = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("model", this_value) Then
                _model = If(this_value Is DBNull.Value, Nothing, CType(this_value, String))
            End If

            If dict.TryGetValue("minorder", this_value) Then
                ' minorder, reorderlevel and reorderqtymanual are Decimal, so a DBNull in any of
                ' them is stored as 0, the same as an explicit zero from the source.
                _minorder = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("reorderlevel", this_value) Then
                _reorderlevel = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("reorderqtymanual", this_value) Then
                _reorderqtymanual = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("is_on_sale", this_value) Then
                _is_on_sale = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("stock_shortage", this_value) Then
                ' stock_shortage and confirmed_demand are read as supplied. No shortage is derived
                ' here from instock, onorder or demand.
                _stock_shortage = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("confirmed_demand", this_value) Then
                _confirmed_demand = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("stock_condition", this_value) Then
                _stock_condition = If(this_value Is DBNull.Value, Nothing, CType(this_value, String))
            End If

            If dict.TryGetValue("bom", this_value) Then
                _bom = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("recipeitem", this_value) Then
                _recipeitem = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("web_backordertype", this_value) Then
                _web_backordertype = If(this_value Is DBNull.Value, Nothing, CType(this_value, String))
            End If

            If dict.TryGetValue("stock_unreserved", this_value) Then
                ' stock_unreserved is copied rather than worked out from instock and
                ' stock_reserved. For example, 10 in stock with 4 reserved gives 6 here only if
                ' the source sent 6.
                _stock_unreserved = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("editdate", this_value) Then
                _editdate = If(this_value Is DBNull.Value, Nothing, CType(this_value, Nullable(Of DateTime)))
            End If

            If dict.TryGetValue("has_commission", this_value) Then
                _has_commission = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("masterisweb", this_value) Then
                _masterisweb = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("itemonweb", this_value) Then
                _itemonweb = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("is_labour", this_value) Then
                _is_labour = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("is_giftvoucher", this_value) Then
                _is_giftvoucher = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("is_discount", this_value) Then
                _is_discount = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("is_lot_tracking", this_value) Then
                _is_lot_tracking = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("sales_multiple", this_value) Then
                ' sales_multiple and bestbefore_days are Nullable(Of Integer), so DBNull leaves
                ' them without a value. sales_wholeqty_only just below is Boolean, so DBNull gives
                ' False.
                _sales_multiple = If(this_value Is DBNull.Value, Nothing, CType(this_value, Nullable(Of Integer)))
            End If

            If dict.TryGetValue("bestbefore_days", this_value) Then
                _bestbefore_days = If(this_value Is DBNull.Value, Nothing, CType(this_value, Nullable(Of Integer)))
            End If

            If dict.TryGetValue("sales_wholeqty_only", this_value) Then
                _sales_wholeqty_only = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("defaultwarehouse", this_value) Then
                _defaultwarehouse = If(this_value Is DBNull.Value, Nothing, CType(this_value, String))
            End If

            If dict.TryGetValue("web_showprice", this_value) Then
                _web_showprice = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("available_for_order", this_value) Then
                _available_for_order = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("last_take_date", this_value) Then
                _last_take_date = If(this_value Is DBNull.Value, Nothing, CType(this_value, Nullable(Of DateTime)))
            End If

            If dict.TryGetValue("stock_volume_discount_name", this_value) Then
                _stock_volume_discount_name = If(this_value Is DBNull.Value, Nothing, CType(this_value, String))
            End If

            If dict.TryGetValue("mastercount", this_value) Then
                ' mastercount is Nullable(Of Integer), so a DBNull stays without a value rather
                ' than becoming 0.
                _mastercount = If(this_value Is DBNull.Value, Nothing, CType(this_value, Nullable(Of Integer)))
            End If

            If dict.TryGetValue("supplier_stock_onhand", this_value) Then
                ' supplier_stock_onhand and allsuppliers_stock_onhand further down are separate
                ' Decimal keys. Nothing here sums or compares them.
                _supplier_stock_onhand = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("custom_bool_1", this_value) Then
                ' The three custom flags are Booleans, so DBNull gives False for each. Each is
                ' looked up independently of the others.
                _custom_bool_1 = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("custom_bool_2", this_value) Then
                _custom_bool_2 = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("custom_bool_3", this_value) Then
                _custom_bool_3 = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

            If dict.TryGetValue("colour", this_value) Then
                _colour = If(this_value Is DBNull.Value, Nothing, CType(this_value, String))
            End If

            If dict.TryGetValue("supplier_overhead_percent", this_value) Then
                _supplier_overhead_percent = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("lastpurchasecostincl", this_value) Then
                _lastpurchasecostincl = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("avgcostincl", this_value) Then
                _avgcostincl = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("last_invoice_unitpriceincl", this_value) Then
                _last_invoice_unitpriceincl = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("allsuppliers_stock_onhand", this_value) Then
                _allsuppliers_stock_onhand = If(this_value Is DBNull.Value, Nothing, CType(this_value, Decimal))
            End If

            If dict.TryGetValue("componentof", this_value) Then
                _componentof = If(this_value Is DBNull.Value, Nothing, CType(this_value, String))
            End If

            If dict.TryGetValue("is_component", this_value) Then
                ' This is the last lookup. If the method reaches it without an exception, every
                ' recognised key has been applied. Any other keys in dict are ignored, because the
                ' method looks up names one by one and never enumerates the dictionary.
                _is_component = If(this_value Is DBNull.Value, Nothing, CType(this_value, Boolean))
            End If

        End Sub

    End Class

End Namespace
