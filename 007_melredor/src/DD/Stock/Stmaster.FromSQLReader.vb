' Copies one row of a data reader into the private fields of a Stmaster object. Each column is
' found by name through a precomputed dictionary that maps column names to ordinals. The single
' method walks a fixed list of column names. For each name present in the dictionary, it reads
' that ordinal and stores a fixed default when the value is DB null, or a typed value otherwise.
' Columns absent from the dictionary leave their field as it was, so a query that selects only
' some columns updates only those fields. The reader must already be positioned on a row, and
' decimal columns are capped from above through Main.MaxValuePrecisionScale before storage.
Imports System.Data
Imports FirebirdSql.Data.FirebirdClient
Imports System.Collections.Generic

Imports System.Text
Imports System.Data.SqlClient

Namespace DD.Stock
Partial Public Class Stmaster
    Inherits DDbase

#Region "Methods"

    ''' <summary>
    ''' Fills this instance's fields from the reader's current row and returns nothing. colidx
    ''' supplies each column's ordinal, so the column order of the query does not matter; only the
    ''' names must match the keys used below, under whatever comparer colidx was built with. Nothing
    ''' is caught here. If a getter throws partway through, fields handled by earlier blocks are
    ''' already overwritten and later ones keep their previous values.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        ' i receives each ordinal in turn from TryGetValue. A failed lookup also overwrites it,
        ' with 0, so its value is only meaningful inside the If block that follows a successful
        ' lookup.
        Dim i As Int32 = 0
        ' Every block below follows this shape: look up the ordinal, test IsDBNull, and only then
        ' call the typed getter, because typed getters cannot return a DB null value. Example:
        ' stockno NULL sets _stockno to 0, and stockno 42 sets 42.
        If colidx.TryGetValue("stockno", i) Then
            If reader.IsDBNull(i) Then
                ' Null maps to the literal 0 here, while many integer columns further down assign
                ' Nothing instead. For a plain Integer field the two give the same 0, but for a
                ' nullable field Nothing leaves it empty rather than zero.
                _stockno = 0
            Else
                ' GetInt32 needs a value the reader can return as a 32-bit integer; any other
                ' stored type makes the reader raise an exception rather than convert silently.
                _stockno = reader.GetInt32(i)
            End If
        End If
        ' Boolean columns map null to False, so after loading, a False field cannot tell a stored
        ' false apart from a missing value.
        If colidx.TryGetValue("is_web", i) Then
            If reader.IsDBNull(i) Then
                _is_web = False
            Else
                ' GetBoolean needs a value the reader can return as a boolean; the same applies to
                ' every flag column below.
                _is_web = reader.GetBoolean(i)
            End If
        End If
        ' Null becomes 0, so a row with no value stored and a row storing zero load identically.
        If colidx.TryGetValue("labels_to_print", i) Then
            If reader.IsDBNull(i) Then
                _labels_to_print = 0
            Else
                _labels_to_print = reader.GetInt32(i)
            End If
        End If
        ' Decimal columns go through Math.Min against the value Main.MaxValuePrecisionScale
        ' returns for the pair passed, here 15 and 7. A stored value above that bound is replaced
        ' by the bound. Values at or below it, including any negative value, pass through
        ' unchanged, since Min only limits from above.
        If colidx.TryGetValue("avecopr", i) Then
            If reader.IsDBNull(i) Then
                ' Decimal nulls become Nothing, which is null for a nullable field and 0 for a
                ' plain Decimal field.
                _avecopr = Nothing
            Else
                ' Example: a stored 3.25 that is below the bound comes back from Min as 3.25. Only
                ' a value larger than the returned bound would be clipped down to it.
                _avecopr = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(15, 7))
            End If
        End If
        ' Each decimal column carries its own precision and scale pair; this one uses 12 and 6
        ' rather than the 15 and 7 above. Changing one column's pair has no effect on the others.
        If colidx.TryGetValue("averagesales", i) Then
            If reader.IsDBNull(i) Then
                _averagesales = Nothing
            Else
                _averagesales = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 6))
            End If
        End If
        ' String columns map null to Nothing, so code using _barcode has to handle Nothing
        ' separately from an empty string that was actually stored.
        If colidx.TryGetValue("barcode", i) Then
            If reader.IsDBNull(i) Then
                _barcode = Nothing
            Else
                _barcode = reader.GetString(i)
            End If
        End If
        ' The column key is "bin" but the target field is _binno. Searching for the field name
        ' will not find the column key that fills it.
        If colidx.TryGetValue("bin", i) Then
            If reader.IsDBNull(i) Then
                _binno = Nothing
            Else
                _binno = reader.GetInt32(i)
            End If
        End If
        ' Null becomes False; a non-null value is stored as returned by GetBoolean.
        If colidx.TryGetValue("bom", i) Then
            If reader.IsDBNull(i) Then
                _bom = False
            Else
                _bom = reader.GetBoolean(i)
            End If
        End If
        ' Null becomes Nothing, unlike stockno above, which uses a literal 0.
        If colidx.TryGetValue("branchno", i) Then
            If reader.IsDBNull(i) Then
                _branchno = Nothing
            Else
                _branchno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("buying_unitno", i) Then
            If reader.IsDBNull(i) Then
                _buying_unitno = Nothing
            Else
                _buying_unitno = reader.GetInt32(i)
            End If
        End If
        ' Stored as returned by GetString, with no trimming or length check.
        If colidx.TryGetValue("colour", i) Then
            If reader.IsDBNull(i) Then
                _colour = Nothing
            Else
                _colour = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("combinationitem", i) Then
            If reader.IsDBNull(i) Then
                _combinationitem = False
            Else
                _combinationitem = reader.GetBoolean(i)
            End If
        End If
        ' For a field declared as a plain Date, Nothing becomes DateTime.MinValue rather than an
        ' empty marker. Code reading _datebought would then see that minimum date for a NULL row.
        If colidx.TryGetValue("datebought", i) Then
            If reader.IsDBNull(i) Then
                _datebought = Nothing
            Else
                _datebought = reader.GetDateTime(i)
            End If
        End If
        ' Null handling is the same as datebought: Nothing for a null value, the reader's DateTime
        ' otherwise.
        If colidx.TryGetValue("datesold", i) Then
            If reader.IsDBNull(i) Then
                _datesold = Nothing
            Else
                _datesold = reader.GetDateTime(i)
            End If
        End If
        ' The key includes the trailing underscore, and it must match the dictionary key exactly
        ' for this block to run at all.
        If colidx.TryGetValue("delete_", i) Then
            If reader.IsDBNull(i) Then
                _delete_ = False
            Else
                _delete_ = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("description1", i) Then
            If reader.IsDBNull(i) Then
                _description1 = Nothing
            Else
                _description1 = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("description2", i) Then
            If reader.IsDBNull(i) Then
                _description2 = Nothing
            Else
                _description2 = reader.GetString(i)
            End If
        End If
        ' Null becomes Nothing, with the same plain-Date caveat as datebought.
        If colidx.TryGetValue("editdate", i) Then
            If reader.IsDBNull(i) Then
                _editdate = Nothing
            Else
                _editdate = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("exported", i) Then
            If reader.IsDBNull(i) Then
                _exported = False
            Else
                _exported = reader.GetBoolean(i)
            End If
        End If
        ' Null becomes Nothing; otherwise the Int32 value is stored.
        If colidx.TryGetValue("groupno", i) Then
            If reader.IsDBNull(i) Then
                _groupno = Nothing
            Else
                _groupno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("haspic", i) Then
            If reader.IsDBNull(i) Then
                _haspic = False
            Else
                _haspic = reader.GetBoolean(i)
            End If
        End If
        ' height_, length_, mass_kg and width_ all use the same pair, 9 and 4, so each is clipped
        ' to the same bound.
        If colidx.TryGetValue("height_", i) Then
            If reader.IsDBNull(i) Then
                _height_ = Nothing
            Else
                _height_ = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(9, 4))
            End If
        End If
        ' This one uses 14 and 6. Example: a value above the bound for that pair is stored as the
        ' bound itself, not as an error.
        If colidx.TryGetValue("instock", i) Then
            If reader.IsDBNull(i) Then
                _instock = Nothing
            Else
                _instock = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(14, 6))
            End If
        End If
        ' Null becomes False.
        If colidx.TryGetValue("internalusageitem", i) Then
            If reader.IsDBNull(i) Then
                _internalusageitem = False
            Else
                _internalusageitem = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("is_trade_in", i) Then
            If reader.IsDBNull(i) Then
                _is_trade_in = False
            Else
                _is_trade_in = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("isactive", i) Then
            If reader.IsDBNull(i) Then
                _isactive = False
            Else
                _isactive = reader.GetBoolean(i)
            End If
        End If
        ' lastbeforepr, lastpr, maxlevel, minlevel and minorder all share the 15 and 7 pair used
        ' by avecopr, so they are clipped to the same bound.
        If colidx.TryGetValue("lastbeforepr", i) Then
            If reader.IsDBNull(i) Then
                _lastbeforepr = Nothing
            Else
                _lastbeforepr = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(15, 7))
            End If
        End If
        ' Same rule as lastbeforepr: Nothing on null, otherwise the smaller of the stored value
        ' and the bound.
        If colidx.TryGetValue("lastpr", i) Then
            If reader.IsDBNull(i) Then
                _lastpr = Nothing
            Else
                _lastpr = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(15, 7))
            End If
        End If
        If colidx.TryGetValue("length_", i) Then
            If reader.IsDBNull(i) Then
                _length_ = Nothing
            Else
                _length_ = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(9, 4))
            End If
        End If
        ' Null becomes Nothing; otherwise the Int32 value is stored.
        If colidx.TryGetValue("main_unitno", i) Then
            If reader.IsDBNull(i) Then
                _main_unitno = Nothing
            Else
                _main_unitno = reader.GetInt32(i)
            End If
        End If
        ' Clipped with the 9 and 4 pair, the same as height_.
        If colidx.TryGetValue("mass_kg", i) Then
            If reader.IsDBNull(i) Then
                _mass_kg = Nothing
            Else
                _mass_kg = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(9, 4))
            End If
        End If
        If colidx.TryGetValue("maxlevel", i) Then
            If reader.IsDBNull(i) Then
                _maxlevel = Nothing
            Else
                _maxlevel = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(15, 7))
            End If
        End If
        If colidx.TryGetValue("minlevel", i) Then
            If reader.IsDBNull(i) Then
                _minlevel = Nothing
            Else
                _minlevel = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(15, 7))
            End If
        End If
        If colidx.TryGetValue("minorder", i) Then
            If reader.IsDBNull(i) Then
                _minorder = Nothing
            Else
                _minorder = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(15, 7))
            End If
        End If
        If colidx.TryGetValue("model", i) Then
            If reader.IsDBNull(i) Then
                _model = Nothing
            Else
                _model = reader.GetString(i)
            End If
        End If
        ' Read with GetBoolean rather than GetInt32, so the column must be readable as a boolean.
        ' Null becomes False.
        If colidx.TryGetValue("multiplecreditorno", i) Then
            If reader.IsDBNull(i) Then
                _multiplecreditorno = False
            Else
                _multiplecreditorno = reader.GetBoolean(i)
            End If
        End If
        ' Null becomes a literal 0, in contrast to branchno and groupno, which assign Nothing.
        If colidx.TryGetValue("multiwarehouseno", i) Then
            If reader.IsDBNull(i) Then
                _multiwarehouseno = 0
            Else
                _multiwarehouseno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("nsiitem", i) Then
            If reader.IsDBNull(i) Then
                _nsiitem = False
            Else
                _nsiitem = reader.GetBoolean(i)
            End If
        End If
        ' Uses 13 and 5, a pair no other column here shares.
        If colidx.TryGetValue("onorder", i) Then
            If reader.IsDBNull(i) Then
                _onorder = Nothing
            Else
                _onorder = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(13, 5))
            End If
        End If
        ' pricelist1 to pricelist10 are ten independent blocks with identical handling, each
        ' mapping null to False. A missing key skips only its own flag.
        If colidx.TryGetValue("pricelist1", i) Then
            If reader.IsDBNull(i) Then
                _pricelist1 = False
            Else
                _pricelist1 = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("pricelist2", i) Then
            If reader.IsDBNull(i) Then
                _pricelist2 = False
            Else
                _pricelist2 = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("pricelist3", i) Then
            If reader.IsDBNull(i) Then
                _pricelist3 = False
            Else
                _pricelist3 = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("pricelist4", i) Then
            If reader.IsDBNull(i) Then
                _pricelist4 = False
            Else
                _pricelist4 = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("pricelist5", i) Then
            If reader.IsDBNull(i) Then
                _pricelist5 = False
            Else
                _pricelist5 = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("pricelist6", i) Then
            If reader.IsDBNull(i) Then
                _pricelist6 = False
            Else
                _pricelist6 = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("pricelist7", i) Then
            If reader.IsDBNull(i) Then
                _pricelist7 = False
            Else
                _pricelist7 = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("pricelist8", i) Then
            If reader.IsDBNull(i) Then
                _pricelist8 = False
            Else
                _pricelist8 = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("pricelist9", i) Then
            If reader.IsDBNull(i) Then
                _pricelist9 = False
            Else
                _pricelist9 = reader.GetBoolean(i)
            End If
        End If
        ' Last of the ten pricelist flags; handled exactly like pricelist1.
        If colidx.TryGetValue("pricelist10", i) Then
            If reader.IsDBNull(i) Then
                _pricelist10 = False
            Else
                _pricelist10 = reader.GetBoolean(i)
            End If
        End If
        ' Null becomes Nothing; otherwise the string is stored as returned.
        If colidx.TryGetValue("pricing_method", i) Then
            If reader.IsDBNull(i) Then
                _pricing_method = Nothing
            Else
                _pricing_method = reader.GetString(i)
            End If
        End If
        ' Uses scale 2, so the bound comes from the 12 and 2 pair rather than the higher-scale
        ' pairs used for the price columns above.
        If colidx.TryGetValue("purchase_cost_latest", i) Then
            If reader.IsDBNull(i) Then
                _purchase_cost_latest = Nothing
            Else
                _purchase_cost_latest = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("recipeitem", i) Then
            If reader.IsDBNull(i) Then
                _recipeitem = False
            Else
                _recipeitem = reader.GetBoolean(i)
            End If
        End If
        ' Null becomes a literal 0, like stockno.
        If colidx.TryGetValue("recipelinkno", i) Then
            If reader.IsDBNull(i) Then
                _recipelinkno = 0
            Else
                _recipelinkno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("refno", i) Then
            If reader.IsDBNull(i) Then
                _refno = Nothing
            Else
                _refno = reader.GetString(i)
            End If
        End If
        ' Read with GetInt32, so only an integer-readable value loads here. Null becomes 0.
        If colidx.TryGetValue("regressioncoefficient", i) Then
            If reader.IsDBNull(i) Then
                _regressioncoefficient = 0
            Else
                _regressioncoefficient = reader.GetInt32(i)
            End If
        End If
        ' reorderlevel uses 11 and 2, while reorderqtymanual just below uses 11 and 3, so the two
        ' are clipped to different bounds.
        If colidx.TryGetValue("reorderlevel", i) Then
            If reader.IsDBNull(i) Then
                _reorderlevel = Nothing
            Else
                _reorderlevel = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(11, 2))
            End If
        End If
        If colidx.TryGetValue("reorderqtymanual", i) Then
            If reader.IsDBNull(i) Then
                _reorderqtymanual = Nothing
            Else
                _reorderqtymanual = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(11, 3))
            End If
        End If
        ' reportto, sameas and serverno each map null to a literal 0 rather than Nothing.
        If colidx.TryGetValue("reportto", i) Then
            If reader.IsDBNull(i) Then
                _reportto = 0
            Else
                _reportto = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("sameas", i) Then
            If reader.IsDBNull(i) Then
                _sameas = 0
            Else
                _sameas = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("seasonalitem", i) Then
            If reader.IsDBNull(i) Then
                _seasonalitem = False
            Else
                _seasonalitem = reader.GetBoolean(i)
            End If
        End If
        ' Read with GetBoolean; null becomes False.
        If colidx.TryGetValue("serialno", i) Then
            If reader.IsDBNull(i) Then
                _serialno = False
            Else
                _serialno = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("serverno", i) Then
            If reader.IsDBNull(i) Then
                _serverno = 0
            Else
                _serverno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("serviceitem", i) Then
            If reader.IsDBNull(i) Then
                _serviceitem = False
            Else
                _serviceitem = reader.GetBoolean(i)
            End If
        End If
        ' Uses 11 and 6.
        If colidx.TryGetValue("slope", i) Then
            If reader.IsDBNull(i) Then
                _slope = Nothing
            Else
                _slope = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(11, 6))
            End If
        End If
        ' Null becomes Nothing; otherwise the string is stored as returned.
        If colidx.TryGetValue("stcode", i) Then
            If reader.IsDBNull(i) Then
                _stcode = Nothing
            Else
                _stcode = reader.GetString(i)
            End If
        End If
        ' Null becomes a literal 0.
        If colidx.TryGetValue("stock_age_for_pricing", i) Then
            If reader.IsDBNull(i) Then
                _stock_age_for_pricing = 0
            Else
                _stock_age_for_pricing = reader.GetInt32(i)
            End If
        End If
        ' sugreorderqty uses 12 and 3, and supplier_overhead_percent just below uses 10 and 4.
        If colidx.TryGetValue("sugreorderqty", i) Then
            If reader.IsDBNull(i) Then
                _sugreorderqty = Nothing
            Else
                _sugreorderqty = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 3))
            End If
        End If
        If colidx.TryGetValue("supplier_overhead_percent", i) Then
            If reader.IsDBNull(i) Then
                _supplier_overhead_percent = Nothing
            Else
                _supplier_overhead_percent = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(10, 4))
            End If
        End If
        ' Null becomes Nothing.
        If colidx.TryGetValue("supplierno", i) Then
            If reader.IsDBNull(i) Then
                _supplierno = Nothing
            Else
                _supplierno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("supplierstno", i) Then
            If reader.IsDBNull(i) Then
                _supplierstno = Nothing
            Else
                _supplierstno = reader.GetString(i)
            End If
        End If
        ' Null becomes Nothing, with the same plain-Date caveat as datebought.
        If colidx.TryGetValue("supplistdate", i) Then
            If reader.IsDBNull(i) Then
                _supplistdate = Nothing
            Else
                _supplistdate = reader.GetDateTime(i)
            End If
        End If
        ' Clipped with the 14 and 6 pair, like instock.
        If colidx.TryGetValue("supplistprice", i) Then
            If reader.IsDBNull(i) Then
                _supplistprice = Nothing
            Else
                _supplistprice = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(14, 6))
            End If
        End If
        If colidx.TryGetValue("use_group_pricing", i) Then
            If reader.IsDBNull(i) Then
                _use_group_pricing = False
            Else
                _use_group_pricing = reader.GetBoolean(i)
            End If
        End If
        ' The key "useredit" fills _usereditno; the column name and field name differ.
        If colidx.TryGetValue("useredit", i) Then
            If reader.IsDBNull(i) Then
                _usereditno = Nothing
            Else
                _usereditno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("valuationmethod", i) Then
            If reader.IsDBNull(i) Then
                _valuationmethod = Nothing
            Else
                _valuationmethod = reader.GetString(i)
            End If
        End If
        ' vatnopurchases and vatnosales are separate blocks, each mapping null to Nothing.
        If colidx.TryGetValue("vatnopurchases", i) Then
            If reader.IsDBNull(i) Then
                _vatnopurchases = Nothing
            Else
                _vatnopurchases = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("vatnosales", i) Then
            If reader.IsDBNull(i) Then
                _vatnosales = Nothing
            Else
                _vatnosales = reader.GetInt32(i)
            End If
        End If
        ' The key "voldiscount" fills _voldiscountno, another place where the column and field
        ' names differ.
        If colidx.TryGetValue("voldiscount", i) Then
            If reader.IsDBNull(i) Then
                _voldiscountno = Nothing
            Else
                _voldiscountno = reader.GetInt32(i)
            End If
        End If
        ' Clipped with the same 9 and 4 pair as height_, length_ and mass_kg.
        If colidx.TryGetValue("width_", i) Then
            If reader.IsDBNull(i) Then
                _width_ = Nothing
            Else
                _width_ = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(9, 4))
            End If
        End If
        ' Null becomes False.
        If colidx.TryGetValue("is_scaleitem", i) Then
            If reader.IsDBNull(i) Then
                _is_scaleitem = False
            Else
                _is_scaleitem = reader.GetBoolean(i)
            End If
        End If
        ' Null becomes Nothing; there is no length limit, so the whole stored text is loaded.
        If colidx.TryGetValue("memo", i) Then
            If reader.IsDBNull(i) Then
                _memo = Nothing
            Else
                _memo = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("brand_name", i) Then
            If reader.IsDBNull(i) Then
                _brand_name = Nothing
            Else
                _brand_name = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("supplier_has_stock", i) Then
            If reader.IsDBNull(i) Then
                _supplier_has_stock = False
            Else
                _supplier_has_stock = reader.GetBoolean(i)
            End If
        End If
        ' Read with GetBoolean, so the column must be readable as a boolean; null becomes False.
        If colidx.TryGetValue("supplier_stock_onhand", i) Then
            If reader.IsDBNull(i) Then
                _supplier_stock_onhand = False
            Else
                _supplier_stock_onhand = reader.GetBoolean(i)
            End If
        End If
        ' The 12 and 2 pair is shared by stock_reserved, stock_available, order_qty,
        ' suggested_static_order_qty, last_purchase_cost, stock_shortage, onorder_reserved and
        ' confirmed_demand.
        If colidx.TryGetValue("stock_reserved", i) Then
            If reader.IsDBNull(i) Then
                _stock_reserved = Nothing
            Else
                _stock_reserved = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
        ' Same handling as stock_reserved: Nothing on null, otherwise clipped with 12 and 2.
        If colidx.TryGetValue("stock_available", i) Then
            If reader.IsDBNull(i) Then
                _stock_available = Nothing
            Else
                _stock_available = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("is_giftvoucher", i) Then
            If reader.IsDBNull(i) Then
                _is_giftvoucher = False
            Else
                _is_giftvoucher = reader.GetBoolean(i)
            End If
        End If
        ' Nothing on null, otherwise clipped with 12 and 2.
        If colidx.TryGetValue("order_qty", i) Then
            If reader.IsDBNull(i) Then
                _order_qty = Nothing
            Else
                _order_qty = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("suggested_static_order_qty", i) Then
            If reader.IsDBNull(i) Then
                _suggested_static_order_qty = Nothing
            Else
                _suggested_static_order_qty = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("is_on_sale", i) Then
            If reader.IsDBNull(i) Then
                _is_on_sale = False
            Else
                _is_on_sale = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("is_web_featured", i) Then
            If reader.IsDBNull(i) Then
                _is_web_featured = False
            Else
                _is_web_featured = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("label_print_price", i) Then
            If reader.IsDBNull(i) Then
                _label_print_price = False
            Else
                _label_print_price = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("is_labour", i) Then
            If reader.IsDBNull(i) Then
                _is_labour = False
            Else
                _is_labour = reader.GetBoolean(i)
            End If
        End If
        ' Nothing on null, otherwise clipped with 12 and 2.
        If colidx.TryGetValue("last_purchase_cost", i) Then
            If reader.IsDBNull(i) Then
                _last_purchase_cost = Nothing
            Else
                _last_purchase_cost = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("is_scaleitem_weighted", i) Then
            If reader.IsDBNull(i) Then
                _is_scaleitem_weighted = False
            Else
                _is_scaleitem_weighted = reader.GetBoolean(i)
            End If
        End If
        ' Null becomes Nothing; the identifier is kept as a string exactly as the reader returns
        ' it.
        If colidx.TryGetValue("webshop_product_id", i) Then
            If reader.IsDBNull(i) Then
                _webshop_product_id = Nothing
            Else
                _webshop_product_id = reader.GetString(i)
            End If
        End If
        ' Null becomes Nothing, with the same plain-Date caveat as datebought.
        If colidx.TryGetValue("webshop_updated", i) Then
            If reader.IsDBNull(i) Then
                _webshop_updated = Nothing
            Else
                _webshop_updated = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("is_variable_price", i) Then
            If reader.IsDBNull(i) Then
                _is_variable_price = False
            Else
                _is_variable_price = reader.GetBoolean(i)
            End If
        End If
        ' custom_list1no to custom_list4no are four independent blocks, each mapping null to
        ' Nothing.
        If colidx.TryGetValue("custom_list1no", i) Then
            If reader.IsDBNull(i) Then
                _custom_list1no = Nothing
            Else
                _custom_list1no = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("custom_list2no", i) Then
            If reader.IsDBNull(i) Then
                _custom_list2no = Nothing
            Else
                _custom_list2no = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("custom_list3no", i) Then
            If reader.IsDBNull(i) Then
                _custom_list3no = Nothing
            Else
                _custom_list3no = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("custom_list4no", i) Then
            If reader.IsDBNull(i) Then
                _custom_list4no = Nothing
            Else
                _custom_list4no = reader.GetInt32(i)
            End If
        End If
        ' Null becomes Nothing; the text is stored without validation.
        If colidx.TryGetValue("product_url", i) Then
            If reader.IsDBNull(i) Then
                _product_url = Nothing
            Else
                _product_url = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("webshop_virtualitem", i) Then
            If reader.IsDBNull(i) Then
                _webshop_virtualitem = False
            Else
                _webshop_virtualitem = reader.GetBoolean(i)
            End If
        End If
        ' Null becomes Nothing.
        If colidx.TryGetValue("statusno", i) Then
            If reader.IsDBNull(i) Then
                _statusno = Nothing
            Else
                _statusno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("webshop_itemname", i) Then
            If reader.IsDBNull(i) Then
                _webshop_itemname = Nothing
            Else
                _webshop_itemname = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("is_consignment", i) Then
            If reader.IsDBNull(i) Then
                _is_consignment = False
            Else
                _is_consignment = reader.GetBoolean(i)
            End If
        End If
        ' Null becomes Nothing, with the same plain-Date caveat as datebought.
        If colidx.TryGetValue("date_added", i) Then
            If reader.IsDBNull(i) Then
                _date_added = Nothing
            Else
                _date_added = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("is_quicksale", i) Then
            If reader.IsDBNull(i) Then
                _is_quicksale = False
            Else
                _is_quicksale = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("is_quicksell_jobcard", i) Then
            If reader.IsDBNull(i) Then
                _is_quicksell_jobcard = False
            Else
                _is_quicksell_jobcard = reader.GetBoolean(i)
            End If
        End If
        ' Null becomes False.
        If colidx.TryGetValue("is_discontinued", i) Then
            If reader.IsDBNull(i) Then
                _is_discontinued = False
            Else
                _is_discontinued = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("is_exclude_shippingcosts", i) Then
            If reader.IsDBNull(i) Then
                _is_exclude_shippingcosts = False
            Else
                _is_exclude_shippingcosts = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("is_lot_tracking", i) Then
            If reader.IsDBNull(i) Then
                _is_lot_tracking = False
            Else
                _is_lot_tracking = reader.GetBoolean(i)
            End If
        End If
        ' Nothing on null, otherwise clipped with 12 and 2.
        If colidx.TryGetValue("stock_shortage", i) Then
            If reader.IsDBNull(i) Then
                _stock_shortage = Nothing
            Else
                _stock_shortage = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
        ' Null becomes Nothing.
        If colidx.TryGetValue("conditionno", i) Then
            If reader.IsDBNull(i) Then
                _conditionno = Nothing
            Else
                _conditionno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("onorder_reserved", i) Then
            If reader.IsDBNull(i) Then
                _onorder_reserved = Nothing
            Else
                _onorder_reserved = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("confirmed_demand", i) Then
            If reader.IsDBNull(i) Then
                _confirmed_demand = Nothing
            Else
                _confirmed_demand = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
        ' web_meta_title, web_meta_description and web_backordertype are each plain string copies,
        ' with Nothing for null.
        If colidx.TryGetValue("web_meta_title", i) Then
            If reader.IsDBNull(i) Then
                _web_meta_title = Nothing
            Else
                _web_meta_title = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("web_meta_description", i) Then
            If reader.IsDBNull(i) Then
                _web_meta_description = Nothing
            Else
                _web_meta_description = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("web_backordertype", i) Then
            If reader.IsDBNull(i) Then
                _web_backordertype = Nothing
            Else
                _web_backordertype = reader.GetString(i)
            End If
        End If
        ' suggested_maxlevel and suggested_minlevel use the same 15 and 7 pair as maxlevel and
        ' minlevel.
        If colidx.TryGetValue("suggested_maxlevel", i) Then
            If reader.IsDBNull(i) Then
                _suggested_maxlevel = Nothing
            Else
                _suggested_maxlevel = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(15, 7))
            End If
        End If
        If colidx.TryGetValue("suggested_minlevel", i) Then
            If reader.IsDBNull(i) Then
                _suggested_minlevel = Nothing
            Else
                _suggested_minlevel = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(15, 7))
            End If
        End If
        If colidx.TryGetValue("has_commission", i) Then
            If reader.IsDBNull(i) Then
                _has_commission = False
            Else
                _has_commission = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("is_discount", i) Then
            If reader.IsDBNull(i) Then
                _is_discount = False
            Else
                _is_discount = reader.GetBoolean(i)
            End If
        End If
        ' sales_multiple and bestbefore_days map null to a literal 0, so 0 is what code reading
        ' these fields sees for an unset row.
        If colidx.TryGetValue("sales_multiple", i) Then
            If reader.IsDBNull(i) Then
                _sales_multiple = 0
            Else
                _sales_multiple = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("bestbefore_days", i) Then
            If reader.IsDBNull(i) Then
                _bestbefore_days = 0
            Else
                _bestbefore_days = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("sales_wholeqty_only", i) Then
            If reader.IsDBNull(i) Then
                _sales_wholeqty_only = False
            Else
                _sales_wholeqty_only = reader.GetBoolean(i)
            End If
        End If
        ' currencyno and default_warehouseno each map null to Nothing.
        If colidx.TryGetValue("currencyno", i) Then
            If reader.IsDBNull(i) Then
                _currencyno = Nothing
            Else
                _currencyno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("default_warehouseno", i) Then
            If reader.IsDBNull(i) Then
                _default_warehouseno = Nothing
            Else
                _default_warehouseno = reader.GetInt32(i)
            End If
        End If
        ' Null becomes False.
        If colidx.TryGetValue("web_showprice", i) Then
            If reader.IsDBNull(i) Then
                _web_showprice = False
            Else
                _web_showprice = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("available_for_order", i) Then
            If reader.IsDBNull(i) Then
                _available_for_order = False
            Else
                _available_for_order = reader.GetBoolean(i)
            End If
        End If
        ' Both prediction columns are clipped with 14 and 6, the same as instock and
        ' supplistprice.
        If colidx.TryGetValue("prediction_next_month_sales", i) Then
            If reader.IsDBNull(i) Then
                _prediction_next_month_sales = Nothing
            Else
                _prediction_next_month_sales = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(14, 6))
            End If
        End If
        If colidx.TryGetValue("prediction_next_month_manufact", i) Then
            If reader.IsDBNull(i) Then
                _prediction_next_month_manufact = Nothing
            Else
                _prediction_next_month_manufact = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(14, 6))
            End If
        End If
        ' custom_bool_1 to custom_bool_3 are three independent flags, each mapping null to False.
        If colidx.TryGetValue("custom_bool_1", i) Then
            If reader.IsDBNull(i) Then
                _custom_bool_1 = False
            Else
                _custom_bool_1 = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("custom_bool_2", i) Then
            If reader.IsDBNull(i) Then
                _custom_bool_2 = False
            Else
                _custom_bool_2 = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("custom_bool_3", i) Then
            If reader.IsDBNull(i) Then
                _custom_bool_3 = False
            Else
                _custom_bool_3 = reader.GetBoolean(i)
            End If
        End If
        ' Null becomes Nothing.
        If colidx.TryGetValue("web_tags", i) Then
            If reader.IsDBNull(i) Then
                _web_tags = Nothing
            Else
                _web_tags = reader.GetString(i)
            End If
        End If
        ' Null becomes Nothing; otherwise the string is stored as returned.
        If colidx.TryGetValue("onadd_custommsg", i) Then
            If reader.IsDBNull(i) Then
                _onadd_custommsg = Nothing
            Else
                _onadd_custommsg = reader.GetString(i)
            End If
        End If
        ' Clipped with 14 and 6, like the prediction columns.
        If colidx.TryGetValue("manufact_needed_conf_demand", i) Then
            If reader.IsDBNull(i) Then
                _manufact_needed_conf_demand = Nothing
            Else
                _manufact_needed_conf_demand = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(14, 6))
            End If
        End If
        ' Null becomes Nothing.
        If colidx.TryGetValue("measureno", i) Then
            If reader.IsDBNull(i) Then
                _measureno = Nothing
            Else
                _measureno = reader.GetInt32(i)
            End If
        End If
        ' Null becomes False.
        If colidx.TryGetValue("is_jobcard_only", i) Then
            If reader.IsDBNull(i) Then
                _is_jobcard_only = False
            Else
                _is_jobcard_only = reader.GetBoolean(i)
            End If
        End If
        ' This is the last block. A new column needs its own block with a matching key, a null
        ' default, and, for decimals, its own precision and scale pair. Block order matters only
        ' when an earlier getter throws, because later blocks then never run.
        If colidx.TryGetValue("is_quantity_from_price", i) Then
            If reader.IsDBNull(i) Then
                _is_quantity_from_price = False
            Else
                _is_quantity_from_price = reader.GetBoolean(i)
            End If
        End If
    End Sub


#End Region

End Class
End Namespace
