' Copies one result row of a stock lookup query into the fields of a stock_lookup_extended object
' by overriding the _FromSQLReader hook of DDBaseGeneric. The caller supplies an IDataReader
' already positioned on a row, plus a dictionary that maps column names to ordinals, so a query
' selecting any subset of the known columns can fill the object. Every known column goes through
' the same pattern: look up its ordinal, store Nothing for a database null, otherwise read it with
' the typed getter that matches the field. Columns absent from the dictionary leave their fields
' untouched, so values from an earlier load survive on a reused instance.
#Region " class stock_lookup_extended "
Namespace Queries
	Partial Public Class stock_lookup_extended
		Inherits DDBaseGeneric(Of stock_lookup_extended)

		''' <summary>
		''' Fills fields from the reader's current row. Read must already have returned True,
		''' because nothing here advances the reader. colidx decides which fields are touched: a
		''' name found there is read at its ordinal, and a name not found is skipped rather than
		''' cleared. Lookups are by name, so one map can serve every row of a result set, but it
		''' must describe that same result set or the ordinals will point at the wrong columns.
		''' </summary>
		Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Generic.Dictionary(Of String, Integer))
			' Shared out-parameter for every TryGetValue call. Each successful lookup overwrites
			' it before it is used, so the initial 0 is never read as an ordinal. A failed lookup
			' resets it to 0, but the If then skips the block, so that value is never used either.
			Dim ord As Integer = 0

			' Matching uses exact keys under whatever comparer the dictionary was built with. With
			' the default comparer, a key of "BinLoc" would not match "binloc", and the field
			' would silently keep its old value.
			If colidx.TryGetValue("binloc", ord) Then
				' The null check must come before the typed getter, because typed getters such as
				' GetString raise an exception on a database null instead of returning Nothing.
				If reader.IsDBNull(ord) Then
					' Assigning Nothing yields a null reference for a String or Nullable field,
					' and the type's default value for a plain value type. A null column therefore
					' clears the field, while a column missing from colidx keeps the previous
					' value.
					_binloc = Nothing
				Else
					' Example: with colidx("binloc") = 2 and "A-01" in column 2, _binloc becomes
					' "A-01". With DBNull in column 2 it becomes Nothing, and with no "binloc" key
					' at all it keeps whatever it held before.
					_binloc = reader.GetString(ord)
				End If
			End If

			' Columns are read in this fixed source order, not in ordinal order. A reader opened
			' with CommandBehavior.SequentialAccess therefore only works if the query lists these
			' columns in the same order, because that mode forbids going back to an earlier
			' ordinal.
			If colidx.TryGetValue("barcode", ord) Then
				If reader.IsDBNull(ord) Then
					_barcode = Nothing
				Else
					_barcode = reader.GetString(ord)
				End If
			End If

			' Typed getters do not parse text, so datebought must arrive as a date/time column. A
			' text column holding a date string would raise an exception rather than be converted.
			If colidx.TryGetValue("datebought", ord) Then
				If reader.IsDBNull(ord) Then
					_datebought = Nothing
				Else
					_datebought = reader.GetDateTime(ord)
				End If
			End If

			' datesold is read independently of datebought, with no check that one precedes the
			' other. Either can be Nothing while the other holds a date.
			If colidx.TryGetValue("datesold", ord) Then
				If reader.IsDBNull(ord) Then
					_datesold = Nothing
				Else
					_datesold = reader.GetDateTime(ord)
				End If
			End If

			If colidx.TryGetValue("description1", ord) Then
				If reader.IsDBNull(ord) Then
					_description1 = Nothing
				Else
					_description1 = reader.GetString(ord)
				End If
			End If

			If colidx.TryGetValue("stockgroup", ord) Then
				If reader.IsDBNull(ord) Then
					_stockgroup = Nothing
				Else
					_stockgroup = reader.GetString(ord)
				End If
			End If

			If colidx.TryGetValue("crcode", ord) Then
				If reader.IsDBNull(ord) Then
					_crcode = Nothing
				Else
					_crcode = reader.GetString(ord)
				End If
			End If

			' The registered and trading supplier names come from two separate columns. A query
			' can return one without the other, and the absent one keeps its earlier value.
			If colidx.TryGetValue("supplier_namereg", ord) Then
				If reader.IsDBNull(ord) Then
					_supplier_namereg = Nothing
				Else
					_supplier_namereg = reader.GetString(ord)
				End If
			End If

			If colidx.TryGetValue("supplier_nametrade", ord) Then
				If reader.IsDBNull(ord) Then
					_supplier_nametrade = Nothing
				Else
					_supplier_nametrade = reader.GetString(ord)
				End If
			End If

			If colidx.TryGetValue("stcode", ord) Then
				If reader.IsDBNull(ord) Then
					_stcode = Nothing
				Else
					_stcode = reader.GetString(ord)
				End If
			End If

			' The first decimal column. The provider decides which column types GetDecimal
			' accepts, and a mismatch raises an exception that ends this method. When that
			' happens, fields handled above are already set and those below are unchanged.
			If colidx.TryGetValue("avecopr", ord) Then
				If reader.IsDBNull(ord) Then
					_avecopr = Nothing
				Else
					_avecopr = reader.GetDecimal(ord)
				End If
			End If

			' instock, stock_available, stock_reserved, onorder and available_plus_onorder are
			' each stored exactly as delivered. No arithmetic here ties them together, so they
			' agree only if the query computes them consistently.
			If colidx.TryGetValue("instock", ord) Then
				If reader.IsDBNull(ord) Then
					_instock = Nothing
				Else
					_instock = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("stock_available", ord) Then
				If reader.IsDBNull(ord) Then
					_stock_available = Nothing
				Else
					_stock_available = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("stock_reserved", ord) Then
				If reader.IsDBNull(ord) Then
					_stock_reserved = Nothing
				Else
					_stock_reserved = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("onorder", ord) Then
				If reader.IsDBNull(ord) Then
					_onorder = Nothing
				Else
					_onorder = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("available_plus_onorder", ord) Then
				If reader.IsDBNull(ord) Then
					_available_plus_onorder = Nothing
				Else
					_available_plus_onorder = reader.GetDecimal(ord)
				End If
			End If

			' The first boolean column. A null isactive becomes Nothing, not False, so if the
			' field is Nullable, readers of it must handle the no-value case separately from
			' False.
			If colidx.TryGetValue("isactive", ord) Then
				If reader.IsDBNull(ord) Then
					_isactive = Nothing
				Else
					_isactive = reader.GetBoolean(ord)
				End If
			End If

			' stockno is read with GetInt32, so the column's provider type must be a 32-bit
			' integer. A wider integer column would need GetInt64, as used for su_margin10 further
			' down.
			If colidx.TryGetValue("stockno", ord) Then
				If reader.IsDBNull(ord) Then
					_stockno = Nothing
				Else
					_stockno = reader.GetInt32(ord)
				End If
			End If

			' supplistdate and supplistprice come from separate columns and are cleared
			' independently. A price can be present while the date is Nothing, and the reverse is
			' also possible.
			If colidx.TryGetValue("supplistdate", ord) Then
				If reader.IsDBNull(ord) Then
					_supplistdate = Nothing
				Else
					_supplistdate = reader.GetDateTime(ord)
				End If
			End If

			If colidx.TryGetValue("supplistprice", ord) Then
				If reader.IsDBNull(ord) Then
					_supplistprice = Nothing
				Else
					_supplistprice = reader.GetDecimal(ord)
				End If
			End If

			' The three day counts arrive already computed by the query; this method does no date
			' arithmetic with datebought or datesold. Each is read as a 32-bit integer, so the
			' query must produce that width for them.
			If colidx.TryGetValue("dayssincesold", ord) Then
				If reader.IsDBNull(ord) Then
					_dayssincesold = Nothing
				Else
					_dayssincesold = reader.GetInt32(ord)
				End If
			End If

			If colidx.TryGetValue("dayssincebought", ord) Then
				If reader.IsDBNull(ord) Then
					_dayssincebought = Nothing
				Else
					_dayssincebought = reader.GetInt32(ord)
				End If
			End If

			If colidx.TryGetValue("daysbetweenboughtsold", ord) Then
				If reader.IsDBNull(ord) Then
					_daysbetweenboughtsold = Nothing
				Else
					_daysbetweenboughtsold = reader.GetInt32(ord)
				End If
			End If

			' avgcostext and supplistext are taken as delivered. Nothing here derives them from
			' avecopr, instock or supplistprice.
			If colidx.TryGetValue("avgcostext", ord) Then
				If reader.IsDBNull(ord) Then
					_avgcostext = Nothing
				Else
					_avgcostext = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("supplistext", ord) Then
				If reader.IsDBNull(ord) Then
					_supplistext = Nothing
				Else
					_supplistext = reader.GetDecimal(ord)
				End If
			End If

			' root_display_text is stored verbatim as a string, with no trimming or formatting
			' applied.
			If colidx.TryGetValue("root_display_text", ord) Then
				If reader.IsDBNull(ord) Then
					_root_display_text = Nothing
				Else
					_root_display_text = reader.GetString(ord)
				End If
			End If

			If colidx.TryGetValue("is_web", ord) Then
				If reader.IsDBNull(ord) Then
					_is_web = Nothing
				Else
					_is_web = reader.GetBoolean(ord)
				End If
			End If

			' selected is loaded from the row like every other column, so its value reflects
			' whatever the query returned for this row.
			If colidx.TryGetValue("selected", ord) Then
				If reader.IsDBNull(ord) Then
					_selected = Nothing
				Else
					_selected = reader.GetBoolean(ord)
				End If
			End If

			' The ten pricelist flags are read independently. A query may return any subset, and
			' each flag missing from colidx keeps its prior value, so one flag's value says
			' nothing about its neighbours.
			If colidx.TryGetValue("pricelist1", ord) Then
				If reader.IsDBNull(ord) Then
					_pricelist1 = Nothing
				Else
					_pricelist1 = reader.GetBoolean(ord)
				End If
			End If

			If colidx.TryGetValue("pricelist2", ord) Then
				If reader.IsDBNull(ord) Then
					_pricelist2 = Nothing
				Else
					_pricelist2 = reader.GetBoolean(ord)
				End If
			End If

			If colidx.TryGetValue("pricelist3", ord) Then
				If reader.IsDBNull(ord) Then
					_pricelist3 = Nothing
				Else
					_pricelist3 = reader.GetBoolean(ord)
				End If
			End If

			If colidx.TryGetValue("pricelist4", ord) Then
				If reader.IsDBNull(ord) Then
					_pricelist4 = Nothing
				Else
					_pricelist4 = reader.GetBoolean(ord)
				End If
			End If

			If colidx.TryGetValue("pricelist5", ord) Then
				If reader.IsDBNull(ord) Then
					_pricelist5 = Nothing
				Else
					_pricelist5 = reader.GetBoolean(ord)
				End If
			End If

			If colidx.TryGetValue("pricelist6", ord) Then
				If reader.IsDBNull(ord) Then
					_pricelist6 = Nothing
				Else
					_pricelist6 = reader.GetBoolean(ord)
				End If
			End If

			If colidx.TryGetValue("pricelist7", ord) Then
				If reader.IsDBNull(ord) Then
					_pricelist7 = Nothing
				Else
					_pricelist7 = reader.GetBoolean(ord)
				End If
			End If

			If colidx.TryGetValue("pricelist8", ord) Then
				If reader.IsDBNull(ord) Then
					_pricelist8 = Nothing
				Else
					_pricelist8 = reader.GetBoolean(ord)
				End If
			End If

			If colidx.TryGetValue("pricelist9", ord) Then
				If reader.IsDBNull(ord) Then
					_pricelist9 = Nothing
				Else
					_pricelist9 = reader.GetBoolean(ord)
				End If
			End If

			If colidx.TryGetValue("pricelist10", ord) Then
				If reader.IsDBNull(ord) Then
					_pricelist10 = Nothing
				Else
					_pricelist10 = reader.GetBoolean(ord)
				End If
			End If

			' valuationmethod and pricing_method are stored as raw text. No validation or mapping
			' to a fixed set of values happens here.
			If colidx.TryGetValue("valuationmethod", ord) Then
				If reader.IsDBNull(ord) Then
					_valuationmethod = Nothing
				Else
					_valuationmethod = reader.GetString(ord)
				End If
			End If

			If colidx.TryGetValue("pricing_method", ord) Then
				If reader.IsDBNull(ord) Then
					_pricing_method = Nothing
				Else
					_pricing_method = reader.GetString(ord)
				End If
			End If

			If colidx.TryGetValue("is_scaleitem", ord) Then
				If reader.IsDBNull(ord) Then
					_is_scaleitem = Nothing
				Else
					_is_scaleitem = reader.GetBoolean(ord)
				End If
			End If

			If colidx.TryGetValue("is_trade_in", ord) Then
				If reader.IsDBNull(ord) Then
					_is_trade_in = Nothing
				Else
					_is_trade_in = reader.GetBoolean(ord)
				End If
			End If

			' The trailing underscore is part of the column name, so the dictionary key must
			' include it exactly for this field to load.
			If colidx.TryGetValue("delete_", ord) Then
				If reader.IsDBNull(ord) Then
					_delete_ = Nothing
				Else
					_delete_ = reader.GetBoolean(ord)
				End If
			End If

			' vatnopurchases and vatnosales are 32-bit integer columns, while vatpur, vatsale,
			' vatsyspur and taxsyssale below are read as strings. Each is read from its own
			' column, with no lookup between the numeric and text forms.
			If colidx.TryGetValue("vatnopurchases", ord) Then
				If reader.IsDBNull(ord) Then
					_vatnopurchases = Nothing
				Else
					_vatnopurchases = reader.GetInt32(ord)
				End If
			End If

			If colidx.TryGetValue("vatnosales", ord) Then
				If reader.IsDBNull(ord) Then
					_vatnosales = Nothing
				Else
					_vatnosales = reader.GetInt32(ord)
				End If
			End If

			If colidx.TryGetValue("haspic", ord) Then
				If reader.IsDBNull(ord) Then
					_haspic = Nothing
				Else
					_haspic = reader.GetBoolean(ord)
				End If
			End If

			If colidx.TryGetValue("supplierstno", ord) Then
				If reader.IsDBNull(ord) Then
					_supplierstno = Nothing
				Else
					_supplierstno = reader.GetString(ord)
				End If
			End If

			If colidx.TryGetValue("supplier_has_stock", ord) Then
				If reader.IsDBNull(ord) Then
					_supplier_has_stock = Nothing
				Else
					_supplier_has_stock = reader.GetBoolean(ord)
				End If
			End If

			If colidx.TryGetValue("brand_name", ord) Then
				If reader.IsDBNull(ord) Then
					_brand_name = Nothing
				Else
					_brand_name = reader.GetString(ord)
				End If
			End If

			If colidx.TryGetValue("vatpur", ord) Then
				If reader.IsDBNull(ord) Then
					_vatpur = Nothing
				Else
					_vatpur = reader.GetString(ord)
				End If
			End If

			If colidx.TryGetValue("vatsale", ord) Then
				If reader.IsDBNull(ord) Then
					_vatsale = Nothing
				Else
					_vatsale = reader.GetString(ord)
				End If
			End If

			If colidx.TryGetValue("vatsyspur", ord) Then
				If reader.IsDBNull(ord) Then
					_vatsyspur = Nothing
				Else
					_vatsyspur = reader.GetString(ord)
				End If
			End If

			If colidx.TryGetValue("taxsyssale", ord) Then
				If reader.IsDBNull(ord) Then
					_taxsyssale = Nothing
				Else
					_taxsyssale = reader.GetString(ord)
				End If
			End If

			' mu, margin_avgcost and margin_lastpurchase are stored as delivered. None is
			' recomputed here from last_purchase_cost or the price columns.
			If colidx.TryGetValue("mu", ord) Then
				If reader.IsDBNull(ord) Then
					_mu = Nothing
				Else
					_mu = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("margin_avgcost", ord) Then
				If reader.IsDBNull(ord) Then
					_margin_avgcost = Nothing
				Else
					_margin_avgcost = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("margin_lastpurchase", ord) Then
				If reader.IsDBNull(ord) Then
					_margin_lastpurchase = Nothing
				Else
					_margin_lastpurchase = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("last_purchase_cost", ord) Then
				If reader.IsDBNull(ord) Then
					_last_purchase_cost = Nothing
				Else
					_last_purchase_cost = reader.GetDecimal(ord)
				End If
			End If

			' main_unitno and buying_unitno are 32-bit integers. buyunit_name and buyunit_qty are
			' separate string and decimal columns, and nothing here checks them against the unit
			' numbers.
			If colidx.TryGetValue("main_unitno", ord) Then
				If reader.IsDBNull(ord) Then
					_main_unitno = Nothing
				Else
					_main_unitno = reader.GetInt32(ord)
				End If
			End If

			If colidx.TryGetValue("serviceitem", ord) Then
				If reader.IsDBNull(ord) Then
					_serviceitem = Nothing
				Else
					_serviceitem = reader.GetBoolean(ord)
				End If
			End If

			If colidx.TryGetValue("buyunit_name", ord) Then
				If reader.IsDBNull(ord) Then
					_buyunit_name = Nothing
				Else
					_buyunit_name = reader.GetString(ord)
				End If
			End If

			If colidx.TryGetValue("buyunit_qty", ord) Then
				If reader.IsDBNull(ord) Then
					_buyunit_qty = Nothing
				Else
					_buyunit_qty = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("buying_unitno", ord) Then
				If reader.IsDBNull(ord) Then
					_buying_unitno = Nothing
				Else
					_buying_unitno = reader.GetInt32(ord)
				End If
			End If

			If colidx.TryGetValue("nsiitem", ord) Then
				If reader.IsDBNull(ord) Then
					_nsiitem = Nothing
				Else
					_nsiitem = reader.GetBoolean(ord)
				End If
			End If

			If colidx.TryGetValue("use_group_pricing", ord) Then
				If reader.IsDBNull(ord) Then
					_use_group_pricing = Nothing
				Else
					_use_group_pricing = reader.GetBoolean(ord)
				End If
			End If

			' The su_ text settings are stored as raw strings, and no allowed values are enforced
			' here.
			If colidx.TryGetValue("su_inc_or_exc", ord) Then
				If reader.IsDBNull(ord) Then
					_su_inc_or_exc = Nothing
				Else
					_su_inc_or_exc = reader.GetString(ord)
				End If
			End If

			If colidx.TryGetValue("su_fixedormarkup", ord) Then
				If reader.IsDBNull(ord) Then
					_su_fixedormarkup = Nothing
				Else
					_su_fixedormarkup = reader.GetString(ord)
				End If
			End If

			If colidx.TryGetValue("su_markup10", ord) Then
				If reader.IsDBNull(ord) Then
					_su_markup10 = Nothing
				Else
					_su_markup10 = reader.GetDecimal(ord)
				End If
			End If

			' su_margin10 is the only column read with GetInt64, whereas su_markup10 beside it
			' uses GetDecimal. The column must therefore be delivered as a 64-bit integer, or the
			' getter raises an exception and the remaining fields are not loaded.
			If colidx.TryGetValue("su_margin10", ord) Then
				If reader.IsDBNull(ord) Then
					_su_margin10 = Nothing
				Else
					_su_margin10 = reader.GetInt64(ord)
				End If
			End If

			' pr1_exc through pr10_exc are read one by one as decimals. Each can independently be
			' Nothing, present, or left unchanged when its key is absent.
			If colidx.TryGetValue("pr1_exc", ord) Then
				If reader.IsDBNull(ord) Then
					_pr1_exc = Nothing
				Else
					_pr1_exc = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("pr2_exc", ord) Then
				If reader.IsDBNull(ord) Then
					_pr2_exc = Nothing
				Else
					_pr2_exc = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("pr3_exc", ord) Then
				If reader.IsDBNull(ord) Then
					_pr3_exc = Nothing
				Else
					_pr3_exc = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("pr4_exc", ord) Then
				If reader.IsDBNull(ord) Then
					_pr4_exc = Nothing
				Else
					_pr4_exc = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("pr5_exc", ord) Then
				If reader.IsDBNull(ord) Then
					_pr5_exc = Nothing
				Else
					_pr5_exc = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("pr6_exc", ord) Then
				If reader.IsDBNull(ord) Then
					_pr6_exc = Nothing
				Else
					_pr6_exc = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("pr7_exc", ord) Then
				If reader.IsDBNull(ord) Then
					_pr7_exc = Nothing
				Else
					_pr7_exc = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("pr8_exc", ord) Then
				If reader.IsDBNull(ord) Then
					_pr8_exc = Nothing
				Else
					_pr8_exc = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("pr9_exc", ord) Then
				If reader.IsDBNull(ord) Then
					_pr9_exc = Nothing
				Else
					_pr9_exc = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("pr10_exc", ord) Then
				If reader.IsDBNull(ord) Then
					_pr10_exc = Nothing
				Else
					_pr10_exc = reader.GetDecimal(ord)
				End If
			End If

			' Each _inc price is read from its own column, separately from its _exc counterpart.
			' No tax calculation links the two here, so they are only consistent if the query
			' makes them so.
			If colidx.TryGetValue("pr1_inc", ord) Then
				If reader.IsDBNull(ord) Then
					_pr1_inc = Nothing
				Else
					_pr1_inc = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("pr2_inc", ord) Then
				If reader.IsDBNull(ord) Then
					_pr2_inc = Nothing
				Else
					_pr2_inc = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("pr3_inc", ord) Then
				If reader.IsDBNull(ord) Then
					_pr3_inc = Nothing
				Else
					_pr3_inc = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("pr4_inc", ord) Then
				If reader.IsDBNull(ord) Then
					_pr4_inc = Nothing
				Else
					_pr4_inc = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("pr5_inc", ord) Then
				If reader.IsDBNull(ord) Then
					_pr5_inc = Nothing
				Else
					_pr5_inc = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("pr6_inc", ord) Then
				If reader.IsDBNull(ord) Then
					_pr6_inc = Nothing
				Else
					_pr6_inc = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("pr7_inc", ord) Then
				If reader.IsDBNull(ord) Then
					_pr7_inc = Nothing
				Else
					_pr7_inc = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("pr8_inc", ord) Then
				If reader.IsDBNull(ord) Then
					_pr8_inc = Nothing
				Else
					_pr8_inc = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("pr9_inc", ord) Then
				If reader.IsDBNull(ord) Then
					_pr9_inc = Nothing
				Else
					_pr9_inc = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("pr10_inc", ord) Then
				If reader.IsDBNull(ord) Then
					_pr10_inc = Nothing
				Else
					_pr10_inc = reader.GetDecimal(ord)
				End If
			End If

			' visible_sales is stored as the raw boolean from the row, with no derivation from
			' other flags.
			If colidx.TryGetValue("visible_sales", ord) Then
				If reader.IsDBNull(ord) Then
					_visible_sales = Nothing
				Else
					_visible_sales = reader.GetBoolean(ord)
				End If
			End If

			' special_begin and special_end are stored with no check that begin precedes end. A
			' null on either side becomes Nothing independently of the other.
			If colidx.TryGetValue("special_begin", ord) Then
				If reader.IsDBNull(ord) Then
					_special_begin = Nothing
				Else
					_special_begin = reader.GetDateTime(ord)
				End If
			End If

			If colidx.TryGetValue("special_end", ord) Then
				If reader.IsDBNull(ord) Then
					_special_end = Nothing
				Else
					_special_end = reader.GetDateTime(ord)
				End If
			End If

			' special_exc and special_inc are separate decimal columns. Neither is computed from
			' the other or from the regular price columns.
			If colidx.TryGetValue("special_exc", ord) Then
				If reader.IsDBNull(ord) Then
					_special_exc = Nothing
				Else
					_special_exc = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("special_inc", ord) Then
				If reader.IsDBNull(ord) Then
					_special_inc = Nothing
				Else
					_special_inc = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("special_while_stocklasts", ord) Then
				If reader.IsDBNull(ord) Then
					_special_while_stocklasts = Nothing
				Else
					_special_while_stocklasts = reader.GetBoolean(ord)
				End If
			End If

			' special_restriction is stored as raw text. special_active comes straight from the
			' row and is not worked out here from the special dates.
			If colidx.TryGetValue("special_restriction", ord) Then
				If reader.IsDBNull(ord) Then
					_special_restriction = Nothing
				Else
					_special_restriction = reader.GetString(ord)
				End If
			End If

			If colidx.TryGetValue("special_active", ord) Then
				If reader.IsDBNull(ord) Then
					_special_active = Nothing
				Else
					_special_active = reader.GetBoolean(ord)
				End If
			End If

			' The special_l2 dates follow the same independent handling as special_begin and
			' special_end, with no range check between them.
			If colidx.TryGetValue("special_l2_begin", ord) Then
				If reader.IsDBNull(ord) Then
					_special_l2_begin = Nothing
				Else
					_special_l2_begin = reader.GetDateTime(ord)
				End If
			End If

			If colidx.TryGetValue("special_l2_end", ord) Then
				If reader.IsDBNull(ord) Then
					_special_l2_end = Nothing
				Else
					_special_l2_end = reader.GetDateTime(ord)
				End If
			End If

			' The discount percentage is stored exactly as delivered, with no scaling or range
			' check.
			If colidx.TryGetValue("special_l2_discount_perc", ord) Then
				If reader.IsDBNull(ord) Then
					_special_l2_discount_perc = Nothing
				Else
					_special_l2_discount_perc = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("description2", ord) Then
				If reader.IsDBNull(ord) Then
					_description2 = Nothing
				Else
					_description2 = reader.GetString(ord)
				End If
			End If

			' is_longdescription_empty arrives as a flag from the query, and this method never
			' reads a long description itself.
			If colidx.TryGetValue("is_longdescription_empty", ord) Then
				If reader.IsDBNull(ord) Then
					_is_longdescription_empty = Nothing
				Else
					_is_longdescription_empty = reader.GetBoolean(ord)
				End If
			End If

			' mass_kg and the dimension columns are plain decimals with no unit conversion.
			If colidx.TryGetValue("mass_kg", ord) Then
				If reader.IsDBNull(ord) Then
					_mass_kg = Nothing
				Else
					_mass_kg = reader.GetDecimal(ord)
				End If
			End If

			' As with delete_, the keys width_, length_ and height_ must include the trailing
			' underscore, or these fields are skipped.
			If colidx.TryGetValue("width_", ord) Then
				If reader.IsDBNull(ord) Then
					_width_ = Nothing
				Else
					_width_ = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("length_", ord) Then
				If reader.IsDBNull(ord) Then
					_length_ = Nothing
				Else
					_length_ = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("height_", ord) Then
				If reader.IsDBNull(ord) Then
					_height_ = Nothing
				Else
					_height_ = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("serialnumbertracking", ord) Then
				If reader.IsDBNull(ord) Then
					_serialnumbertracking = Nothing
				Else
					_serialnumbertracking = reader.GetBoolean(ord)
				End If
			End If

			If colidx.TryGetValue("is_web_featured", ord) Then
				If reader.IsDBNull(ord) Then
					_is_web_featured = Nothing
				Else
					_is_web_featured = reader.GetBoolean(ord)
				End If
			End If

			' turnover_ratio and averagesales are taken as computed by the query; no division
			' happens here, so there is no divide-by-zero case in this method.
			If colidx.TryGetValue("turnover_ratio", ord) Then
				If reader.IsDBNull(ord) Then
					_turnover_ratio = Nothing
				Else
					_turnover_ratio = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("averagesales", ord) Then
				If reader.IsDBNull(ord) Then
					_averagesales = Nothing
				Else
					_averagesales = reader.GetDecimal(ord)
				End If
			End If

			' The four customlist descriptions are independent string columns, each cleared or
			' kept on its own.
			If colidx.TryGetValue("customlist1_description", ord) Then
				If reader.IsDBNull(ord) Then
					_customlist1_description = Nothing
				Else
					_customlist1_description = reader.GetString(ord)
				End If
			End If

			If colidx.TryGetValue("customlist2_description", ord) Then
				If reader.IsDBNull(ord) Then
					_customlist2_description = Nothing
				Else
					_customlist2_description = reader.GetString(ord)
				End If
			End If

			If colidx.TryGetValue("customlist3_description", ord) Then
				If reader.IsDBNull(ord) Then
					_customlist3_description = Nothing
				Else
					_customlist3_description = reader.GetString(ord)
				End If
			End If

			If colidx.TryGetValue("customlist4_description", ord) Then
				If reader.IsDBNull(ord) Then
					_customlist4_description = Nothing
				Else
					_customlist4_description = reader.GetString(ord)
				End If
			End If

			' The numeric stockgroupno and the text stockgroup read earlier come from separate
			' columns, so either can be present without the other.
			If colidx.TryGetValue("stockgroupno", ord) Then
				If reader.IsDBNull(ord) Then
					_stockgroupno = Nothing
				Else
					_stockgroupno = reader.GetInt32(ord)
				End If
			End If

			If colidx.TryGetValue("statusname", ord) Then
				If reader.IsDBNull(ord) Then
					_statusname = Nothing
				Else
					_statusname = reader.GetString(ord)
				End If
			End If

			If colidx.TryGetValue("webshop_virtualitem", ord) Then
				If reader.IsDBNull(ord) Then
					_webshop_virtualitem = Nothing
				Else
					_webshop_virtualitem = reader.GetBoolean(ord)
				End If
			End If

			' masteritemcode (a string) and masteritemstockno (a 32-bit integer) are loaded
			' independently. This method does not check that they refer to the same item.
			If colidx.TryGetValue("masteritemcode", ord) Then
				If reader.IsDBNull(ord) Then
					_masteritemcode = Nothing
				Else
					_masteritemcode = reader.GetString(ord)
				End If
			End If

			If colidx.TryGetValue("masteritemstockno", ord) Then
				If reader.IsDBNull(ord) Then
					_masteritemstockno = Nothing
				Else
					_masteritemstockno = reader.GetInt32(ord)
				End If
			End If

			If colidx.TryGetValue("is_webcombo", ord) Then
				If reader.IsDBNull(ord) Then
					_is_webcombo = Nothing
				Else
					_is_webcombo = reader.GetBoolean(ord)
				End If
			End If

			If colidx.TryGetValue("is_consignment", ord) Then
				If reader.IsDBNull(ord) Then
					_is_consignment = Nothing
				Else
					_is_consignment = reader.GetBoolean(ord)
				End If
			End If

			' date_added follows the same GetDateTime rule as the other dates: the column must
			' arrive as a date/time type.
			If colidx.TryGetValue("date_added", ord) Then
				If reader.IsDBNull(ord) Then
					_date_added = Nothing
				Else
					_date_added = reader.GetDateTime(ord)
				End If
			End If

			If colidx.TryGetValue("is_quicksale", ord) Then
				If reader.IsDBNull(ord) Then
					_is_quicksale = Nothing
				Else
					_is_quicksale = reader.GetBoolean(ord)
				End If
			End If

			If colidx.TryGetValue("is_discontinued", ord) Then
				If reader.IsDBNull(ord) Then
					_is_discontinued = Nothing
				Else
					_is_discontinued = reader.GetBoolean(ord)
				End If
			End If

			If colidx.TryGetValue("model", ord) Then
				If reader.IsDBNull(ord) Then
					_model = Nothing
				Else
					_model = reader.GetString(ord)
				End If
			End If

			' minorder, reorderlevel and reorderqtymanual are decimals stored as delivered, with
			' no check between them.
			If colidx.TryGetValue("minorder", ord) Then
				If reader.IsDBNull(ord) Then
					_minorder = Nothing
				Else
					_minorder = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("reorderlevel", ord) Then
				If reader.IsDBNull(ord) Then
					_reorderlevel = Nothing
				Else
					_reorderlevel = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("reorderqtymanual", ord) Then
				If reader.IsDBNull(ord) Then
					_reorderqtymanual = Nothing
				Else
					_reorderqtymanual = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("is_on_sale", ord) Then
				If reader.IsDBNull(ord) Then
					_is_on_sale = Nothing
				Else
					_is_on_sale = reader.GetBoolean(ord)
				End If
			End If

			' stock_shortage and confirmed_demand arrive precomputed, and nothing here compares
			' them with instock or onorder.
			If colidx.TryGetValue("stock_shortage", ord) Then
				If reader.IsDBNull(ord) Then
					_stock_shortage = Nothing
				Else
					_stock_shortage = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("confirmed_demand", ord) Then
				If reader.IsDBNull(ord) Then
					_confirmed_demand = Nothing
				Else
					_confirmed_demand = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("stock_condition", ord) Then
				If reader.IsDBNull(ord) Then
					_stock_condition = Nothing
				Else
					_stock_condition = reader.GetString(ord)
				End If
			End If

			' bom and recipeitem are independent booleans, so both may be True at once as far as
			' this method is concerned.
			If colidx.TryGetValue("bom", ord) Then
				If reader.IsDBNull(ord) Then
					_bom = Nothing
				Else
					_bom = reader.GetBoolean(ord)
				End If
			End If

			If colidx.TryGetValue("recipeitem", ord) Then
				If reader.IsDBNull(ord) Then
					_recipeitem = Nothing
				Else
					_recipeitem = reader.GetBoolean(ord)
				End If
			End If

			If colidx.TryGetValue("web_backordertype", ord) Then
				If reader.IsDBNull(ord) Then
					_web_backordertype = Nothing
				Else
					_web_backordertype = reader.GetString(ord)
				End If
			End If

			' stock_unreserved is read as delivered next to stock_reserved and instock. Its value
			' is not derived from them here.
			If colidx.TryGetValue("stock_unreserved", ord) Then
				If reader.IsDBNull(ord) Then
					_stock_unreserved = Nothing
				Else
					_stock_unreserved = reader.GetDecimal(ord)
				End If
			End If

			' editdate is stored as read, and loading a row never updates it.
			If colidx.TryGetValue("editdate", ord) Then
				If reader.IsDBNull(ord) Then
					_editdate = Nothing
				Else
					_editdate = reader.GetDateTime(ord)
				End If
			End If

			If colidx.TryGetValue("has_commission", ord) Then
				If reader.IsDBNull(ord) Then
					_has_commission = Nothing
				Else
					_has_commission = reader.GetBoolean(ord)
				End If
			End If

			If colidx.TryGetValue("masterisweb", ord) Then
				If reader.IsDBNull(ord) Then
					_masterisweb = Nothing
				Else
					_masterisweb = reader.GetBoolean(ord)
				End If
			End If

			If colidx.TryGetValue("itemonweb", ord) Then
				If reader.IsDBNull(ord) Then
					_itemonweb = Nothing
				Else
					_itemonweb = reader.GetBoolean(ord)
				End If
			End If

			If colidx.TryGetValue("is_labour", ord) Then
				If reader.IsDBNull(ord) Then
					_is_labour = Nothing
				Else
					_is_labour = reader.GetBoolean(ord)
				End If
			End If

			If colidx.TryGetValue("is_giftvoucher", ord) Then
				If reader.IsDBNull(ord) Then
					_is_giftvoucher = Nothing
				Else
					_is_giftvoucher = reader.GetBoolean(ord)
				End If
			End If

			If colidx.TryGetValue("is_discount", ord) Then
				If reader.IsDBNull(ord) Then
					_is_discount = Nothing
				Else
					_is_discount = reader.GetBoolean(ord)
				End If
			End If

			If colidx.TryGetValue("is_lot_tracking", ord) Then
				If reader.IsDBNull(ord) Then
					_is_lot_tracking = Nothing
				Else
					_is_lot_tracking = reader.GetBoolean(ord)
				End If
			End If

			' sales_multiple and bestbefore_days are 32-bit integer columns. A null leaves them as
			' Nothing rather than 0 if the fields are Nullable.
			If colidx.TryGetValue("sales_multiple", ord) Then
				If reader.IsDBNull(ord) Then
					_sales_multiple = Nothing
				Else
					_sales_multiple = reader.GetInt32(ord)
				End If
			End If

			If colidx.TryGetValue("bestbefore_days", ord) Then
				If reader.IsDBNull(ord) Then
					_bestbefore_days = Nothing
				Else
					_bestbefore_days = reader.GetInt32(ord)
				End If
			End If

			If colidx.TryGetValue("sales_wholeqty_only", ord) Then
				If reader.IsDBNull(ord) Then
					_sales_wholeqty_only = Nothing
				Else
					_sales_wholeqty_only = reader.GetBoolean(ord)
				End If
			End If

			' defaultwarehouse is stored as raw text rather than a numeric key.
			If colidx.TryGetValue("defaultwarehouse", ord) Then
				If reader.IsDBNull(ord) Then
					_defaultwarehouse = Nothing
				Else
					_defaultwarehouse = reader.GetString(ord)
				End If
			End If

			If colidx.TryGetValue("web_showprice", ord) Then
				If reader.IsDBNull(ord) Then
					_web_showprice = Nothing
				Else
					_web_showprice = reader.GetBoolean(ord)
				End If
			End If

			If colidx.TryGetValue("available_for_order", ord) Then
				If reader.IsDBNull(ord) Then
					_available_for_order = Nothing
				Else
					_available_for_order = reader.GetBoolean(ord)
				End If
			End If

			' last_take_date uses GetDateTime and, like the other dates, is Nothing when the
			' column is null.
			If colidx.TryGetValue("last_take_date", ord) Then
				If reader.IsDBNull(ord) Then
					_last_take_date = Nothing
				Else
					_last_take_date = reader.GetDateTime(ord)
				End If
			End If

			If colidx.TryGetValue("stock_volume_discount_name", ord) Then
				If reader.IsDBNull(ord) Then
					_stock_volume_discount_name = Nothing
				Else
					_stock_volume_discount_name = reader.GetString(ord)
				End If
			End If

			' mastercount is read as a 32-bit integer. A COUNT expression that the provider
			' returns as a 64-bit integer would fail here, so the query must deliver a 32-bit
			' value.
			If colidx.TryGetValue("mastercount", ord) Then
				If reader.IsDBNull(ord) Then
					_mastercount = Nothing
				Else
					_mastercount = reader.GetInt32(ord)
				End If
			End If

			' supplier_stock_onhand and allsuppliers_stock_onhand further down come from separate
			' columns, and neither is summed here.
			If colidx.TryGetValue("supplier_stock_onhand", ord) Then
				If reader.IsDBNull(ord) Then
					_supplier_stock_onhand = Nothing
				Else
					_supplier_stock_onhand = reader.GetDecimal(ord)
				End If
			End If

			' The three custom_bool flags are independent and follow the same null-to-Nothing rule
			' as the other booleans.
			If colidx.TryGetValue("custom_bool_1", ord) Then
				If reader.IsDBNull(ord) Then
					_custom_bool_1 = Nothing
				Else
					_custom_bool_1 = reader.GetBoolean(ord)
				End If
			End If

			If colidx.TryGetValue("custom_bool_2", ord) Then
				If reader.IsDBNull(ord) Then
					_custom_bool_2 = Nothing
				Else
					_custom_bool_2 = reader.GetBoolean(ord)
				End If
			End If

			If colidx.TryGetValue("custom_bool_3", ord) Then
				If reader.IsDBNull(ord) Then
					_custom_bool_3 = Nothing
				Else
					_custom_bool_3 = reader.GetBoolean(ord)
				End If
			End If

			If colidx.TryGetValue("colour", ord) Then
				If reader.IsDBNull(ord) Then
					_colour = Nothing
				Else
					_colour = reader.GetString(ord)
				End If
			End If

			' supplier_overhead_percent is stored without scaling. The incl cost and price columns
			' after it are read as delivered rather than computed from the excl figures.
			If colidx.TryGetValue("supplier_overhead_percent", ord) Then
				If reader.IsDBNull(ord) Then
					_supplier_overhead_percent = Nothing
				Else
					_supplier_overhead_percent = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("lastpurchasecostincl", ord) Then
				If reader.IsDBNull(ord) Then
					_lastpurchasecostincl = Nothing
				Else
					_lastpurchasecostincl = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("avgcostincl", ord) Then
				If reader.IsDBNull(ord) Then
					_avgcostincl = Nothing
				Else
					_avgcostincl = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("last_invoice_unitpriceincl", ord) Then
				If reader.IsDBNull(ord) Then
					_last_invoice_unitpriceincl = Nothing
				Else
					_last_invoice_unitpriceincl = reader.GetDecimal(ord)
				End If
			End If

			If colidx.TryGetValue("allsuppliers_stock_onhand", ord) Then
				If reader.IsDBNull(ord) Then
					_allsuppliers_stock_onhand = Nothing
				Else
					_allsuppliers_stock_onhand = reader.GetDecimal(ord)
				End If
			End If

			' componentof is raw text and is_component is a separate boolean, so this method does
			' not check that they agree.
			If colidx.TryGetValue("componentof", ord) Then
				If reader.IsDBNull(ord) Then
					_componentof = Nothing
				Else
					_componentof = reader.GetString(ord)
				End If
			End If

			' This is the last column handled. The method only reads names listed here and never
			' iterates over the reader's columns, so a column added to the query also needs a
			' block like this, or it is silently ignored.
			If colidx.TryGetValue("is_component", ord) Then
				If reader.IsDBNull(ord) Then
					_is_component = Nothing
				Else
					_is_component = reader.GetBoolean(ord)
				End If
			End If

		End Sub

	End Class
End Namespace
#End Region
