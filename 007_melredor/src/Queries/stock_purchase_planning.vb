' Represents one row of a stock purchase planning query that joins item, supplier, creditor, unit,
' group and warehouse data, and carries that row through three routes: a data reader, a
' string-keyed dictionary, and data contract serialization of the properties. The private fields
' are the only shared state. _FromSQLReader and _FromDictionary fill them by name, _ToDictionary
' copies them out, and the properties expose them behind change checks. Nothing is derived or
' validated in this class. Every computed figure, such as the day counts, cost products and level
' differences, comes from the SQL in __SQL_Select_All and stays as loaded until something replaces
' it.
Imports System.Runtime.Serialization
Imports melredor.AppCore

Namespace Queries

''' <summary>
''' One row of the purchase planning query. The row has no table or primary key of its own, and the
''' query can return the same stock item on several rows, one for each pairing of a supplier row and
''' a warehouse level row. Values enter the fields through _FromSQLReader or _FromDictionary; later
''' edits go through the properties, which notify only on a real change.
''' </summary>
Public Class stock_purchase_planning
    Inherits DDBaseGeneric(Of stock_purchase_planning)

    ''' <summary>
    ''' There are 146 fields, one per query column. The same 146 names are the keys in
    ''' _FromDictionary, _ToDictionary, _Fields and _FromSQLReader, and the SQL aliases use them
    ''' too. Adding or renaming a column means changing every one of those places, and the capacity
    ''' 146 in the two dictionary constructors should follow the new count.
    ''' </summary>
    Private _selected As Boolean
    ''' <summary>
    ''' Backing field for barcode. Because it is Private, only the barcode setter and the two load
    ''' methods write it, so it holds whatever the last of those wrote. The constructor leaves it
    ''' Nothing.
    ''' </summary>
    Private _barcode As String
    ''' <summary>
    ''' The date fields are Nullable so that a NULL column stays distinct from every real date,
    ''' including a date in year 1, which the query treats specially in the day counts.
    ''' </summary>
    Private _datebought As Nullable(Of Date)
    ''' <summary>
    ''' Holds the raw last-sale date. The query computes dayssincesold and daysbetweenboughtsold
    ''' from the database copy of this date, so the three fields agree only as of the moment the row
    ''' was read.
    ''' </summary>
    Private _datesold As Nullable(Of Date)
    ''' <summary>
    ''' No derived column depends on DATE_ADDED, so this field can be edited without leaving any
    ''' other field out of step.
    ''' </summary>
    Private _date_added As Nullable(Of Date)
    ''' <summary>
    ''' After a load this is Nothing whenever STMASTER.DESCRIPTION1 is NULL. Code that calls string
    ''' methods on description1 therefore has to allow for Nothing as well as for ordinary text.
    ''' </summary>
    Private _description1 As String
    ''' <summary>
    ''' Comes from the same STGROUPS row as _rmonths and _root_display_text. When GROUPNO finds no
    ''' group, the three load together as Nothing, 0 and Nothing.
    ''' </summary>
    Private _stockgroup As String
    ''' <summary>
    ''' A Decimal field cannot hold a missing value. A NULL column or a DBNull entry loads as 0, so
    ''' 0 here can mean a real zero or no data. The Nullable(Of Date) and Nullable(Of Integer)
    ''' fields keep that difference.
    ''' </summary>
    Private _rmonths As Decimal
    ''' <summary>
    ''' _crcode, _nametrading, _creditorno and _purchaser_employeeno come from the one CRMASTER row
    ''' joined for this row's supplier. On any row they describe the same creditor, and they change
    ''' together from one supplier row to the next.
    ''' </summary>
    Private _crcode As String
    ''' <summary>
    ''' Nothing in two different cases: the item has no supplier row at all, or the supplier number
    ''' matches no creditor. The supplierno field is what tells those cases apart.
    ''' </summary>
    Private _nametrading As String
    ''' <summary>
    ''' The item's own code. bomlookup gathers this same STMASTER column for parent items, so a code
    ''' held here may appear inside the componentof text of other rows.
    ''' </summary>
    Private _stcode As String
    ''' <summary>
    ''' Average cost per unit. Together with INSTOCK it makes costext. Last_purchase_cost and the
    ''' supplier prices are further cost figures on the row, each taken from a different column.
    ''' </summary>
    Private _avecopr As Decimal
    ''' <summary>
    ''' A NULL ISACTIVE loads as False, so an item with no recorded flag reads the same as one
    ''' marked inactive.
    ''' </summary>
    Private _isactive As Boolean
    ''' <summary>
    ''' A NULL IS_DISCONTINUED loads as False, so such an item reads as not discontinued.
    ''' </summary>
    Private _is_discontinued As Boolean
    ''' <summary>
    ''' The only price taken from the main-unit row. The buying-unit join supplies a name, a number
    ''' and a quantity, but no price.
    ''' </summary>
    Private _pr10_exc As Decimal
    ''' <summary>
    ''' The main-unit and buying-unit fields come from two separate aliases of STOCK_UNIT_PRICE.
    ''' When MAIN_UNITNO and BUYING_UNITNO hold the same number, both groups show values from the
    ''' same unit row.
    ''' </summary>
    Private _unitmain_name As String
    ''' <summary>
    ''' Equals STMASTER.MAIN_UNITNO whenever the join finds a row, because PRICENO is the join key.
    ''' The only way it can differ from that number is by being empty.
    ''' </summary>
    Private _unitmain_no As Nullable(Of Integer)
    ''' <summary>
    ''' Nothing when BUYING_UNITNO matches no STOCK_UNIT_PRICE row, and also when the matched row's
    ''' UNIT_NAME is NULL. unitbuy_no separates the two cases.
    ''' </summary>
    Private _unitbuy_name As String
    ''' <summary>
    ''' Equals STMASTER.BUYING_UNITNO whenever the buying-unit join finds a row, since PRICENO is
    ''' the column it matches on.
    ''' </summary>
    Private _unitbuy_no As Nullable(Of Integer)
    ''' <summary>
    ''' No method in this class multiplies or divides another quantity by this value. Nothing here
    ''' expresses the row's other quantities in buying units.
    ''' </summary>
    Private _unitbuy_qty As Decimal
    ''' <summary>
    ''' The value every per-item join in the query matches on: first_purchase, bomlookup,
    ''' STOCK_SUPPLIER and STOCK_WAREHOUSE_LEVEL are all joined through STOCKNO.
    ''' </summary>
    Private _stockno As Nullable(Of Integer)
    ''' <summary>
    ''' A snapshot. The database evaluates 'TODAY' when the query runs, so a row kept in memory past
    ''' midnight still shows the count from load time.
    ''' </summary>
    Private _dayssincesold As Nullable(Of Integer)
    ''' <summary>
    ''' A snapshot, like _dayssincesold. Nothing here recomputes it from _datebought.
    ''' </summary>
    Private _dayssincebought As Nullable(Of Integer)
    ''' <summary>
    ''' Zero when DATESOLD equals DATEBOUGHT. Empty when either date is NULL, because the year tests
    ''' in the iif are then not true and the NULL branch is taken.
    ''' </summary>
    Private _daysbetweenboughtsold As Nullable(Of Integer)
    ''' <summary>
    ''' Nothing when GROUPNO matches no group row, and also when the matched group's
    ''' ROOT_DISPLAY_TEXT is NULL.
    ''' </summary>
    Private _root_display_text As String
    Private _valuationmethod As String
    Private _pricing_method As String
    ''' <summary>
    ''' A manual reorder quantity, kept apart from the suggested quantities in the m_ and wh_
    ''' groups. The query neither combines nor compares them.
    ''' </summary>
    Private _reorderqtymanual As Decimal
    ''' <summary>
    ''' Loaded from STMASTER.MINORDER. No method here checks any order quantity against it.
    ''' </summary>
    Private _minorderqty As Decimal
    Private _creditorno As Nullable(Of Integer)
    Private _seasonalitem As Boolean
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
    Private _haspic As Boolean
    ''' <summary>
    ''' From here to _supp_onhand, and later _price_includes_shipping, _recommended_price and
    ''' _reference_price, the values come from one STOCK_SUPPLIER row. On a row without a supplier
    ''' match they are all False, 0 or empty together.
    ''' </summary>
    Private _do_not_use As Boolean
    ''' <summary>
    ''' A NULL flag on the supplier row and a row with no supplier match both load as False, the
    ''' same as a supplier that is not preferred.
    ''' </summary>
    Private _is_preferred_supplier As Boolean
    ''' <summary>
    ''' False both for a supplier without stock and for a row with no supplier match. supp_onhand
    ''' and supplierno give more detail.
    ''' </summary>
    Private _has_stock As Boolean
    ''' <summary>
    ''' A per-supplier date, so it can differ between rows of the same item. _datebought and
    ''' _date_first_bought, by contrast, are the same on every row of the item.
    ''' </summary>
    Private _last_purchased As Nullable(Of Date)
    Private _list_date As Nullable(Of Date)
    ''' <summary>
    ''' One factor of total. total is computed in the query, so a list price changed later does not
    ''' change _total.
    ''' </summary>
    Private _list_price As Decimal
    ''' <summary>
    ''' The supplier's code for the item. It is never compared here with stcode, the item's own
    ''' code.
    ''' </summary>
    Private _supplier_stcode As String
    ''' <summary>
    ''' Empty only when the row has no supplier match, or when SUPPLIERNO is NULL in the matched
    ''' row. The creditor fields can be empty while this still holds a number.
    ''' </summary>
    Private _supplierno As Nullable(Of Integer)
    ''' <summary>
    ''' The supplier's stock figure. It is separate from m_quantity_on_hand and wh_quantity_on_hand,
    ''' which are the item's own stock.
    ''' </summary>
    Private _supp_onhand As Decimal
    ''' <summary>
    ''' Declared nullable although the count(*) subquery cannot yield NULL. An empty value here can
    ''' come only from a dictionary or the setter.
    ''' </summary>
    Private _supplier_count As Nullable(Of Integer)
    Private _is_trade_in As Boolean
    ''' <summary>
    ''' Nothing both when STATUSNO matches no STOCK_STATUS row and when the matched status has a
    ''' NULL name.
    ''' </summary>
    Private _status As String
    ''' <summary>
    ''' Loaded from DESCRIPTION2, so it can be Nothing while description1 has text, and the reverse.
    ''' </summary>
    Private _stock_longdescription As String
    ''' <summary>
    ''' Joined through STMASTER.BIN, a number matched against STBINLOCATIONS.GROUPNO. Nothing when
    ''' no bin row matches.
    ''' </summary>
    Private _binname As String
    Private _warehousename As String
    Private _purchaser_employeeno As Nullable(Of Integer)
    ''' <summary>
    ''' Reached through two joins, CRMASTER and then employees. It needs both a supplier match and a
    ''' PURCHASER_EMPLOYEENO that matches an employee's empno.
    ''' </summary>
    Private _purchaser_empcode As String
    Private _brand_name As String
    Private _model As String
    ''' <summary>
    ''' Computed with coalesce, so unlike most derived Decimals here a 0 is a real result. It
    ''' appears when INSTOCK equals CONFIRMED_DEMAND, for example 7 − 7, or when both are NULL.
    ''' </summary>
    Private _stock_unreserved As Decimal
    ''' <summary>
    ''' A snapshot of AVECOPR × INSTOCK taken at query time. avecopr and m_quantity_on_hand can be
    ''' edited without this field following them.
    ''' </summary>
    Private _costext As Decimal
    ''' <summary>
    ''' Depends on m_maxlevel and m_quantity_available, which are also on the row, but it is not
    ''' recomputed from them.
    ''' </summary>
    Private _maxlevel_min_available As Decimal
    ''' <summary>
    ''' With maxlevel 50, available 20 and on order 10, this holds 20. A NULL ONORDER also loads as
    ''' 0, so a 0 cannot be told apart from an exact fit such as 50 − 40 − 10.
    ''' </summary>
    Private _maxlevelminavailableminonorder As Decimal
    ''' <summary>
    ''' A 0 here has several possible sources: an AVERAGESALES of 0 through the iif, a NULL in
    ''' either column, or simply 0 in stock, since 0 divided by any average is 0.
    ''' </summary>
    Private _turnover_ratio As Decimal
    ''' <summary>
    ''' A double-precision product computed in the query. A NEXT_ORDER_QTY of 0 gives 0, which reads
    ''' the same as a row with no supplier.
    ''' </summary>
    Private _total As Decimal
    ''' <summary>
    ''' No coalesce here. INSTOCK 10 with ONORDER NULL gives 0, not 10, while stock_unreserved for
    ''' the same item still starts from the 10.
    ''' </summary>
    Private _instock_plus_onorder As Decimal
    ''' <summary>
    ''' The a_ fields, through _a_sales_forperiod, reuse the suffixes of the m_ and wh_ groups, for
    ''' example _maxlevel and _quantity_on_order. The same suffix therefore names up to three
    ''' figures from three sources on one row.
    ''' </summary>
    Private _a_quantity_on_hand As Decimal
    Private _a_quantity_reserved As Decimal
    Private _a_quantity_available As Decimal
    Private _a_quantity_order As Decimal
    Private _a_sales_avg As Decimal
    Private _a_reorderlevel As Decimal
    Private _a_maxlevel As Decimal
    Private _a_minlevel As Decimal
    Private _a_maxlevel_suggested As Decimal
    Private _a_minlevel_suggested As Decimal
    Private _a_order_suggested_static As Decimal
    Private _a_order_suggested_regression As Decimal
    Private _a_quantity_on_order As Decimal
    Private _a_stock_shortage As Decimal
    Private _a_confirmed_demand As Decimal
    Private _a_growth As Decimal
    Private _a_accuracy As Decimal
    Private _a_prediction_next_month_sales As Decimal
    Private _a_prediction_next_manufact As Decimal
    Private _a_manufact_needed_conf_demand As Decimal
    ''' <summary>
    ''' The only a_ field whose suffix has no m_ or wh_ counterpart.
    ''' </summary>
    Private _a_sales_forperiod As Decimal
    ''' <summary>
    ''' The only s_ field. It comes from the supplier row, so unlike the m_ quantities it can differ
    ''' between the supplier rows of one item.
    ''' </summary>
    Private _s_quantity_order As Decimal
    ''' <summary>
    ''' Loaded from STMASTER.INSTOCK. The query uses the same column to build costext,
    ''' turnover_ratio, stock_unreserved and instock_plus_onorder.
    ''' </summary>
    Private _m_quantity_on_hand As Decimal
    Private _m_quantity_reserved As Decimal
    Private _m_quantity_available As Decimal
    Private _m_quantity_order As Decimal
    Private _m_sales_avg As Decimal
    Private _m_reorderlevel As Decimal
    Private _m_maxlevel As Decimal
    Private _m_minlevel As Decimal
    Private _m_minlevel_suggested As Decimal
    Private _m_maxlevel_suggested As Decimal
    ''' <summary>
    ''' Loaded from SUGREORDERQTY. The static suggestion in _m_order_suggested_static comes from a
    ''' different column, and neither is compared with reorderqtymanual.
    ''' </summary>
    Private _m_order_suggested_regression As Decimal
    Private _m_order_suggested_static As Decimal
    Private _m_quantity_on_order As Decimal
    ''' <summary>
    ''' No derived column uses STOCK_SHORTAGE, and the wh_ group has no shortage field, so this is
    ''' the only shortage figure the query loads.
    ''' </summary>
    Private _m_stock_shortage As Decimal
    Private _m_confirmed_demand As Decimal
    Private _m_growth As Decimal
    ''' <summary>
    ''' _m_accuracy is Nullable(Of Integer), while _a_accuracy and _wh_accuracy are Decimal. Every
    ''' method in the class treats it as an integer, so a fractional part cannot be kept in this
    ''' field.
    ''' </summary>
    Private _m_accuracy As Nullable(Of Integer)
    ''' <summary>
    ''' _m_prediction_next_month_sales, _m_prediction_next_manufact and
    ''' _m_manufact_needed_conf_demand are item-level predictions. The wh_ fields with the same
    ''' suffixes hold the per-warehouse ones.
    ''' </summary>
    Private _m_prediction_next_month_sales As Decimal
    Private _m_prediction_next_manufact As Decimal
    Private _m_manufact_needed_conf_demand As Decimal
    ''' <summary>
    ''' With 2 supplier rows, each warehouse level row appears twice. Summing this over every row of
    ''' the item therefore doubles the warehouse total: levels of 4 and 6 add up to 20, not 10.
    ''' </summary>
    Private _wh_quantity_on_hand As Decimal
    Private _wh_quantity_reserved As Decimal
    Private _wh_quantity_available As Decimal
    Private _wh_quantity_order As Decimal
    Private _wh_sales_avg As Decimal
    Private _wh_reorderlevel As Decimal
    Private _wh_maxlevel As Decimal
    Private _wh_minlevel As Decimal
    Private _wh_maxlevel_suggested As Decimal
    Private _wh_minlevel_suggested As Decimal
    Private _wh_order_suggested_static As Decimal
    Private _wh_order_suggested_regression As Decimal
    Private _wh_quantity_on_order As Decimal
    Private _wh_confirmed_demand As Decimal
    Private _wh_growth As Decimal
    Private _wh_accuracy As Decimal
    Private _wh_prediction_next_month_sales As Decimal
    Private _wh_prediction_next_manufact As Decimal
    Private _wh_manufact_needed_conf_demand As Decimal
    Private _warehouseno As Nullable(Of Integer)
    ''' <summary>
    ''' An item-level figure from STMASTER, the same on every row of the item. It is not the price
    ''' of the supplier on this row.
    ''' </summary>
    Private _last_purchase_cost As Decimal
    Private _defaultwarehouse As String
    Private _nsiitem As Boolean
    Private _serviceitem As Boolean
    Private _bom As Boolean
    ''' <summary>
    ''' A minimum over every goods-received detail of the item, whatever the supplier, so all rows
    ''' of the item show the same date.
    ''' </summary>
    Private _date_first_bought As Nullable(Of Date)
    Private _dayssincefirstpurchase As Nullable(Of Integer)
    Private _volumetric_mass As Decimal
    Private _mass_kg As Decimal
    Private _price_includes_shipping As Boolean
    ''' <summary>
    ''' A per-supplier price, 0 without a supplier match. reference_price is a separate column on
    ''' the same supplier row.
    ''' </summary>
    Private _recommended_price As Decimal
    Private _reference_price As Decimal
    ''' <summary>
    ''' LIST joins the parent codes into one text. The order of the codes and the separator between
    ''' them are chosen by the database's LIST function, not by this class.
    ''' </summary>
    Private _componentof As String
    Private _is_component As Boolean
    Private _is_web As Boolean
    Private _custom_bool_3 As Boolean

    ''' <summary>
    ''' Returns the same constant string on every call. Nothing in this class derives it from the
    ''' SQL text below, so editing the queries leaves it unchanged. IgnoreDataMember keeps it out of
    ''' data contract serialization.
    ''' </summary>
    <IgnoreDataMember()>
    Public ReadOnly Property __qhash As String
        Get
            Return "dfa7a33fb3fc9cecc5e5219eebcabc1b6af3a45e"
        End Get
    End Property

    ''' <summary>
    ''' The row is built by a query joining many tables, and this property returns Nothing instead
    ''' of naming any one of them.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __table As String
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Reads always give Nothing, and an assignment has no effect on later reads. Rows of this
    ''' query cannot be told apart through this property; stockno alone does not do it either,
    ''' because it repeats across rows.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides Property __primarykey As Object
        Get
            Return Nothing
        End Get
        Set(value As Object)

        End Set
    End Property

    ''' <summary>
    ''' Names no key column, matching __table and __primarykey, which return Nothing. This member
    ''' returns a String instance instead, so a caller that tests it for Nothing will not find it
    ''' missing.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Every field starts at its type default: Nothing for strings and nullables, False for
    ''' Booleans and 0 for Decimals. No value is read until one of the load methods runs.
    ''' </summary>
    Public Sub New()


    End Sub

    ''' <summary>
    ''' DataMember puts each property, not its field, into data contract serialization.
    ''' Deserializing assigns through these setters, so every non-default value calls
    ''' PropertyHasChanged. The load methods below write the fields directly and make no such calls.
    ''' </summary>
    <DataMember()>
    Public Overridable Property selected As Boolean
        Get
            ' The query supplies the constant 0 for selected, so it carries no item data. It
            ' changes only through this property or a dictionary.
            Return _selected
        End Get
        Set(value As Boolean)
            ' Boolean setters compare with <>. Assigning the value already held raises no
            ' notification, so repeated assignment of the same value notifies at most once.
            Dim changed As Boolean = False
            If _selected <> value Then
                changed = True
            End If
            If changed Then
                _selected = value
                ' The field is written before PropertyHasChanged is called. Code run from that
                ' call that reads the property sees the new value; swapping the two lines would
                ' expose the old one.
                PropertyHasChanged("selected")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From STMASTER.BARCODE. The value repeats on every row of the same item.
    ''' </summary>
    <DataMember()>
    Public Overridable Property barcode As String
        Get
            Return _barcode
        End Get
        Set(value As String)
            ' String comparison treats Nothing to Nothing as no change, while a string replacing
            ' Nothing, or Nothing replacing a string, is a change. String.Equals is ordinal and
            ' case-sensitive, so changing "ab12" to "AB12" counts as a change and notifies.
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _barcode IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_barcode) Then
                changed = True
            End If
            If changed Then
                _barcode = value
                PropertyHasChanged("barcode")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From STMASTER.DATEBOUGHT, kept raw even when its year is 1. The query turns a year-1 date
    ''' into a NULL dayssincebought, but not into a NULL here.
    ''' </summary>
    <DataMember()>
    Public Overridable Property datebought As Nullable(Of Date)
        Get
            Return _datebought
        End Get
        Set(value As Nullable(Of Date))
            ' For a nullable date, clearing a value that is already empty is no change. Date
            ' equality compares ticks only, so the same instant with a different DateTimeKind
            ' counts as no change, and the field keeps its old Kind.
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _datebought.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_datebought) Then
                changed = True
            End If
            If changed Then
                _datebought = value
                ' Only "datebought" is announced. dayssincebought and daysbetweenboughtsold were
                ' computed by the query from the old date; they keep their loaded values and raise
                ' no notification.
                PropertyHasChanged("datebought")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From STMASTER.DATESOLD, kept raw. The year-1 test applies only to dayssincesold and
    ''' daysbetweenboughtsold.
    ''' </summary>
    <DataMember()>
    Public Overridable Property datesold As Nullable(Of Date)
        Get
            Return _datesold
        End Get
        Set(value As Nullable(Of Date))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _datesold.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_datesold) Then
                changed = True
            End If
            If changed Then
                _datesold = value
                ' Only "datesold" is announced. dayssincesold and daysbetweenboughtsold keep the
                ' values the query computed from the old date.
                PropertyHasChanged("datesold")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From STMASTER.DATE_ADDED, taken as is without any year test.
    ''' </summary>
    <DataMember()>
    Public Overridable Property date_added As Nullable(Of Date)
        Get
            Return _date_added
        End Get
        Set(value As Nullable(Of Date))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _date_added.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_date_added) Then
                changed = True
            End If
            If changed Then
                _date_added = value
                PropertyHasChanged("date_added")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From STMASTER.DESCRIPTION1. The second description is loaded into stock_longdescription.
    ''' </summary>
    <DataMember()>
    Public Overridable Property description1 As String
        Get
            Return _description1
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _description1 IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_description1) Then
                changed = True
            End If
            If changed Then
                _description1 = value
                PropertyHasChanged("description1")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From STGROUPS.DISPLAY_TEXT through a left join on GROUPNO. It is Nothing when the item's
    ''' group number matches no group. The SQL alias is StockGroup, so the reader fills this field
    ''' only if colidx matches names without regard to case.
    ''' </summary>
    <DataMember()>
    Public Overridable Property stockgroup As String
        Get
            Return _stockgroup
        End Get
        Set(value As String)
            ' Setting stockgroup changes neither root_display_text nor rmonths, although all three
            ' came from one group row.
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _stockgroup IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_stockgroup) Then
                changed = True
            End If
            If changed Then
                _stockgroup = value
                PropertyHasChanged("stockgroup")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From STGROUPS.RMONTHS. It is 0 when the item has no matching group, because a NULL loads as
    ''' 0.
    ''' </summary>
    <DataMember()>
    Public Overridable Property rmonths As Decimal
        Get
            Return _rmonths
        End Get
        Set(value As Decimal)
            ' Decimal <> compares values, not scale. Setting 1.00 when the field holds 1.0 counts
            ' as no change, skips the notification and leaves the stored 1.0 with its single
            ' decimal place. Anything that formats the stored scale keeps seeing the old one.
            Dim changed As Boolean = False
            If _rmonths <> value Then
                changed = True
            End If
            If changed Then
                _rmonths = value
                PropertyHasChanged("rmonths")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From CRMASTER, reached through this row's STOCK_SUPPLIER row, so it belongs to the row's
    ''' supplier and changes between rows of one item. It is Nothing when there is no supplier row
    ''' or when SUPPLIERNO matches no creditor.
    ''' </summary>
    <DataMember()>
    Public Overridable Property crcode As String
        Get
            Return _crcode
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _crcode IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_crcode) Then
                changed = True
            End If
            If changed Then
                ' Only crcode changes. nametrading, creditorno and purchaser_employeeno, which
                ' came from the same creditor row, keep their values.
                _crcode = value
                PropertyHasChanged("crcode")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From CRMASTER through the same supplier join as crcode, so it is empty in exactly the same
    ''' cases.
    ''' </summary>
    <DataMember()>
    Public Overridable Property nametrading As String
        Get
            Return _nametrading
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _nametrading IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_nametrading) Then
                changed = True
            End If
            If changed Then
                _nametrading = value
                PropertyHasChanged("nametrading")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From STMASTER.STCODE and repeated on every row of the item. componentof holds codes taken
    ''' from this same column for the parent items.
    ''' </summary>
    <DataMember()>
    Public Overridable Property stcode As String
        Get
            Return _stcode
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _stcode IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_stcode) Then
                changed = True
            End If
            If changed Then
                _stcode = value
                ' componentof on other rows is not updated when this code changes. Those strings
                ' still hold the codes read at query time.
                PropertyHasChanged("stcode")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From STMASTER.AVECOPR. The query multiplies it by INSTOCK to form costext.
    ''' </summary>
    <DataMember()>
    Public Overridable Property avecopr As Decimal
        Get
            Return _avecopr
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _avecopr <> value Then
                changed = True
            End If
            If changed Then
                _avecopr = value
                ' Only "avecopr" is announced. costext keeps the product computed from the old
                ' cost: 2.50 × 12 = 30 stays 30 after avecopr becomes 3.
                PropertyHasChanged("avecopr")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From STMASTER.ISACTIVE. The query does not filter on it, so inactive items are returned as
    ''' well.
    ''' </summary>
    <DataMember()>
    Public Overridable Property isactive As Boolean
        Get
            Return _isactive
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _isactive <> value Then
                changed = True
            End If
            If changed Then
                _isactive = value
                PropertyHasChanged("isactive")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From STMASTER.IS_DISCONTINUED. Discontinued items are not filtered out either.
    ''' </summary>
    <DataMember()>
    Public Overridable Property is_discontinued As Boolean
        Get
            Return _is_discontinued
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _is_discontinued <> value Then
                changed = True
            End If
            If changed Then
                _is_discontinued = value
                PropertyHasChanged("is_discontinued")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From the STOCK_UNIT_PRICE row chosen by STMASTER.MAIN_UNITNO. It is 0 when that number
    ''' matches no unit row.
    ''' </summary>
    <DataMember()>
    Public Overridable Property pr10_exc As Decimal
        Get
            Return _pr10_exc
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _pr10_exc <> value Then
                changed = True
            End If
            If changed Then
                _pr10_exc = value
                PropertyHasChanged("pr10_exc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' UNIT_NAME of the STOCK_UNIT_PRICE row chosen by MAIN_UNITNO. It is Nothing when the join
    ''' finds no row.
    ''' </summary>
    <DataMember()>
    Public Overridable Property unitmain_name As String
        Get
            Return _unitmain_name
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _unitmain_name IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_unitmain_name) Then
                changed = True
            End If
            If changed Then
                _unitmain_name = value
                PropertyHasChanged("unitmain_name")
            End If
        End Set
    End Property

    ''' <summary>
    ''' PRICENO of the same main-unit row. It is empty when MAIN_UNITNO matches no unit row, even if
    ''' STMASTER holds a number.
    ''' </summary>
    <DataMember()>
    Public Overridable Property unitmain_no As Nullable(Of Integer)
        Get
            Return _unitmain_no
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            ' Below, value.Equals compares two nullables. 3 against an empty field is unequal and
            ' 3 against 3 is equal, so only a real change of number reaches the assignment.
            If Not value.HasValue Then
                If _unitmain_no.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_unitmain_no) Then
                changed = True
            End If
            If changed Then
                _unitmain_no = value
                PropertyHasChanged("unitmain_no")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From a second alias of STOCK_UNIT_PRICE, this one chosen by STMASTER.BUYING_UNITNO, so it
    ''' can name a different unit from unitmain_name.
    ''' </summary>
    <DataMember()>
    Public Overridable Property unitbuy_name As String
        Get
            Return _unitbuy_name
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _unitbuy_name IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_unitbuy_name) Then
                changed = True
            End If
            If changed Then
                _unitbuy_name = value
                PropertyHasChanged("unitbuy_name")
            End If
        End Set
    End Property

    ''' <summary>
    ''' PRICENO of the buying-unit row. It is empty when BUYING_UNITNO matches no unit row.
    ''' </summary>
    <DataMember()>
    Public Overridable Property unitbuy_no As Nullable(Of Integer)
        Get
            Return _unitbuy_no
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _unitbuy_no.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_unitbuy_no) Then
                changed = True
            End If
            If changed Then
                _unitbuy_no = value
                PropertyHasChanged("unitbuy_no")
            End If
        End Set
    End Property

    ''' <summary>
    ''' UNIT_QUANTITY of the buying-unit row. It is 0 when there is no such row, the same value a
    ''' real zero quantity would show.
    ''' </summary>
    <DataMember()>
    Public Overridable Property unitbuy_qty As Decimal
        Get
            Return _unitbuy_qty
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            ' When no buying-unit row matched, the field already holds 0. Assigning 0 then counts
            ' as no change and raises nothing.
            If _unitbuy_qty <> value Then
                changed = True
            End If
            If changed Then
                _unitbuy_qty = value
                PropertyHasChanged("unitbuy_qty")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From STMASTER.STOCKNO. It is not unique in the result: 2 supplier rows and 3 warehouse level
    ''' rows give 6 rows carrying the same number.
    ''' </summary>
    <DataMember()>
    Public Overridable Property stockno As Nullable(Of Integer)
        Get
            Return _stockno
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _stockno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_stockno) Then
                changed = True
            End If
            If changed Then
                ' Changing stockno changes only this row object's item number. None of the values
                ' loaded for the old item change with it.
                _stockno = value
                PropertyHasChanged("stockno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Days from DATESOLD to the 'TODAY' cast, computed in the query; a sale 12 days ago gives 12.
    ''' A DATESOLD in year 1 or NULL gives NULL, which loads as an empty value.
    ''' </summary>
    <DataMember()>
    Public Overridable Property dayssincesold As Nullable(Of Integer)
        Get
            Return _dayssincesold
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _dayssincesold.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_dayssincesold) Then
                changed = True
            End If
            If changed Then
                _dayssincesold = value
                PropertyHasChanged("dayssincesold")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Days from DATEBOUGHT to the 'TODAY' cast; a purchase 30 days ago gives 30. It is empty when
    ''' DATEBOUGHT is NULL or in year 1.
    ''' </summary>
    <DataMember()>
    Public Overridable Property dayssincebought As Nullable(Of Integer)
        Get
            Return _dayssincebought
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _dayssincebought.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_dayssincebought) Then
                changed = True
            End If
            If changed Then
                _dayssincebought = value
                PropertyHasChanged("dayssincebought")
            End If
        End Set
    End Property

    ''' <summary>
    ''' DATESOLD minus DATEBOUGHT, given only when both dates have a year above 1 and NULL
    ''' otherwise. It goes negative when the last sale is older than the last purchase: bought 5
    ''' days ago and sold 20 days ago gives (−20) − (−5) = −15.
    ''' </summary>
    <DataMember()>
    Public Overridable Property daysbetweenboughtsold As Nullable(Of Integer)
        Get
            Return _daysbetweenboughtsold
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _daysbetweenboughtsold.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_daysbetweenboughtsold) Then
                changed = True
            End If
            If changed Then
                _daysbetweenboughtsold = value
                ' No check ties an assigned day count to datebought or datesold, so an edited
                ' value can disagree with both dates.
                PropertyHasChanged("daysbetweenboughtsold")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From STGROUPS.ROOT_DISPLAY_TEXT through the same group join as stockgroup, so both are empty
    ''' together.
    ''' </summary>
    <DataMember()>
    Public Overridable Property root_display_text As String
        Get
            Return _root_display_text
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _root_display_text IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_root_display_text) Then
                changed = True
            End If
            If changed Then
                _root_display_text = value
                PropertyHasChanged("root_display_text")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Raw text from STMASTER.VALUATIONMETHOD. This class does not check it against any set of
    ''' values.
    ''' </summary>
    <DataMember()>
    Public Overridable Property valuationmethod As String
        Get
            Return _valuationmethod
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _valuationmethod IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_valuationmethod) Then
                changed = True
            End If
            If changed Then
                _valuationmethod = value
                PropertyHasChanged("valuationmethod")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Raw text from STMASTER.PRICING_METHOD, stored without any check.
    ''' </summary>
    <DataMember()>
    Public Overridable Property pricing_method As String
        Get
            Return _pricing_method
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _pricing_method IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_pricing_method) Then
                changed = True
            End If
            If changed Then
                _pricing_method = value
                PropertyHasChanged("pricing_method")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From STMASTER.REORDERQTYMANUAL. It is 0 when the column is NULL.
    ''' </summary>
    <DataMember()>
    Public Overridable Property reorderqtymanual As Decimal
        Get
            Return _reorderqtymanual
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _reorderqtymanual <> value Then
                changed = True
            End If
            If changed Then
                _reorderqtymanual = value
                PropertyHasChanged("reorderqtymanual")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From STMASTER.MINORDER under the alias MinOrderQty. The reader finds it under "minorderqty"
    ''' only if colidx ignores case.
    ''' </summary>
    <DataMember()>
    Public Overridable Property minorderqty As Decimal
        Get
            Return _minorderqty
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _minorderqty <> value Then
                changed = True
            End If
            If changed Then
                _minorderqty = value
                PropertyHasChanged("minorderqty")
            End If
        End Set
    End Property

    ''' <summary>
    ''' CRMASTER.CREDITORNO, the join key matched against STOCK_SUPPLIER.SUPPLIERNO, so when both
    ''' have values they are equal. It is empty while supplierno still has a value when that number
    ''' matches no creditor.
    ''' </summary>
    <DataMember()>
    Public Overridable Property creditorno As Nullable(Of Integer)
        Get
            Return _creditorno
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _creditorno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_creditorno) Then
                changed = True
            End If
            If changed Then
                _creditorno = value
                PropertyHasChanged("creditorno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From STMASTER.SEASONALITEM. A NULL loads as False.
    ''' </summary>
    <DataMember()>
    Public Overridable Property seasonalitem As Boolean
        Get
            Return _seasonalitem
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _seasonalitem <> value Then
                changed = True
            End If
            If changed Then
                _seasonalitem = value
                PropertyHasChanged("seasonalitem")
            End If
        End Set
    End Property

    ''' <summary>
    ''' pricelist1 to pricelist10 each come from the STMASTER column of the same name. A NULL loads
    ''' as False, the same as a cleared flag.
    ''' </summary>
    <DataMember()>
    Public Overridable Property pricelist1 As Boolean
        Get
            Return _pricelist1
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _pricelist1 <> value Then
                changed = True
            End If
            If changed Then
                _pricelist1 = value
                PropertyHasChanged("pricelist1")
            End If
        End Set
    End Property

    ''' <summary>
    ''' pricelist2 to pricelist10 repeat the pricelist1 pattern, each over its own STMASTER
    ''' PRICELISTn column. No method links these flags to pr10_exc or to any other price column.
    ''' </summary>
    <DataMember()>
    Public Overridable Property pricelist2 As Boolean
        Get
            Return _pricelist2
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _pricelist2 <> value Then
                changed = True
            End If
            If changed Then
                _pricelist2 = value
                PropertyHasChanged("pricelist2")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property pricelist3 As Boolean
        Get
            Return _pricelist3
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _pricelist3 <> value Then
                changed = True
            End If
            If changed Then
                _pricelist3 = value
                PropertyHasChanged("pricelist3")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property pricelist4 As Boolean
        Get
            Return _pricelist4
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _pricelist4 <> value Then
                changed = True
            End If
            If changed Then
                _pricelist4 = value
                PropertyHasChanged("pricelist4")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property pricelist5 As Boolean
        Get
            Return _pricelist5
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _pricelist5 <> value Then
                changed = True
            End If
            If changed Then
                _pricelist5 = value
                PropertyHasChanged("pricelist5")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property pricelist6 As Boolean
        Get
            Return _pricelist6
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _pricelist6 <> value Then
                changed = True
            End If
            If changed Then
                _pricelist6 = value
                PropertyHasChanged("pricelist6")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property pricelist7 As Boolean
        Get
            Return _pricelist7
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _pricelist7 <> value Then
                changed = True
            End If
            If changed Then
                _pricelist7 = value
                PropertyHasChanged("pricelist7")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property pricelist8 As Boolean
        Get
            Return _pricelist8
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _pricelist8 <> value Then
                changed = True
            End If
            If changed Then
                _pricelist8 = value
                PropertyHasChanged("pricelist8")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property pricelist9 As Boolean
        Get
            Return _pricelist9
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _pricelist9 <> value Then
                changed = True
            End If
            If changed Then
                _pricelist9 = value
                PropertyHasChanged("pricelist9")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property pricelist10 As Boolean
        Get
            Return _pricelist10
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _pricelist10 <> value Then
                changed = True
            End If
            If changed Then
                _pricelist10 = value
                PropertyHasChanged("pricelist10")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From STMASTER.HASPIC. A NULL loads as False.
    ''' </summary>
    <DataMember()>
    Public Overridable Property haspic As Boolean
        Get
            Return _haspic
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _haspic <> value Then
                changed = True
            End If
            If changed Then
                _haspic = value
                PropertyHasChanged("haspic")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From this row's STOCK_SUPPLIER row. It is also False when the item has no supplier row at
    ''' all, so False does not prove that a supplier link exists; supplierno shows that.
    ''' </summary>
    <DataMember()>
    Public Overridable Property do_not_use As Boolean
        Get
            Return _do_not_use
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _do_not_use <> value Then
                changed = True
            End If
            If changed Then
                _do_not_use = value
                ' Setting this flag neither removes nor hides the row; no method in this class
                ' acts on it.
                PropertyHasChanged("do_not_use")
            End If
        End Set
    End Property

    ''' <summary>
    ''' A flag on the supplier row. The query keeps every supplier, so an item with 3 suppliers
    ''' shows 3 sets of rows whatever this flag and do_not_use say.
    ''' </summary>
    <DataMember()>
    Public Overridable Property is_preferred_supplier As Boolean
        Get
            Return _is_preferred_supplier
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _is_preferred_supplier <> value Then
                changed = True
            End If
            If changed Then
                ' Setting True here leaves the flag on other rows of the same item untouched,
                ' because each row object holds its own copy.
                _is_preferred_supplier = value
                PropertyHasChanged("is_preferred_supplier")
            End If
        End Set
    End Property

    ''' <summary>
    ''' STOCK_SUPPLIER.HAS_STOCK for this supplier. The supplier's quantity is held separately in
    ''' supp_onhand.
    ''' </summary>
    <DataMember()>
    Public Overridable Property has_stock As Boolean
        Get
            Return _has_stock
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _has_stock <> value Then
                changed = True
            End If
            If changed Then
                _has_stock = value
                PropertyHasChanged("has_stock")
            End If
        End Set
    End Property

    ''' <summary>
    ''' STOCK_SUPPLIER.LAST_PURCHASED, which is per supplier. datebought is per item and repeats
    ''' across suppliers.
    ''' </summary>
    <DataMember()>
    Public Overridable Property last_purchased As Nullable(Of Date)
        Get
            Return _last_purchased
        End Get
        Set(value As Nullable(Of Date))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _last_purchased.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_last_purchased) Then
                changed = True
            End If
            If changed Then
                _last_purchased = value
                PropertyHasChanged("last_purchased")
            End If
        End Set
    End Property

    ''' <summary>
    ''' STOCK_SUPPLIER.LIST_DATE for this row's supplier. It is empty when there is no supplier row.
    ''' </summary>
    <DataMember()>
    Public Overridable Property list_date As Nullable(Of Date)
        Get
            Return _list_date
        End Get
        Set(value As Nullable(Of Date))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _list_date.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_list_date) Then
                changed = True
            End If
            If changed Then
                _list_date = value
                PropertyHasChanged("list_date")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The supplier's list price. The query multiplies it by NEXT_ORDER_QTY to form total, and it
    ''' is 0 without a supplier row.
    ''' </summary>
    <DataMember()>
    Public Overridable Property list_price As Decimal
        Get
            Return _list_price
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _list_price <> value Then
                changed = True
            End If
            If changed Then
                _list_price = value
                ' Only "list_price" is announced. total keeps the loaded product, so 12 × 4.50 =
                ' 54 stays 54 after the price becomes 5.
                PropertyHasChanged("list_price")
            End If
        End Set
    End Property

    ''' <summary>
    ''' STOCK_SUPPLIER.SUPPLIER_STCODE, the supplier's own code for the item, which can differ from
    ''' stcode.
    ''' </summary>
    <DataMember()>
    Public Overridable Property supplier_stcode As String
        Get
            Return _supplier_stcode
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _supplier_stcode IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_supplier_stcode) Then
                changed = True
            End If
            If changed Then
                _supplier_stcode = value
                PropertyHasChanged("supplier_stcode")
            End If
        End Set
    End Property

    ''' <summary>
    ''' STOCK_SUPPLIER.SUPPLIERNO. It is empty when the item has no supplier row, and in that case
    ''' every supplier and creditor field is empty, False or 0.
    ''' </summary>
    <DataMember()>
    Public Overridable Property supplierno As Nullable(Of Integer)
        Get
            Return _supplierno
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _supplierno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_supplierno) Then
                changed = True
            End If
            If changed Then
                _supplierno = value
                ' Only supplierno is replaced. crcode, nametrading, creditorno and the other
                ' supplier fields keep the values loaded for the previous supplier.
                PropertyHasChanged("supplierno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' STOCK_SUPPLIER.STOCK_ONHAND under the alias supp_onhand. It is 0 without a supplier row.
    ''' </summary>
    <DataMember()>
    Public Overridable Property supp_onhand As Decimal
        Get
            Return _supp_onhand
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _supp_onhand <> value Then
                changed = True
            End If
            If changed Then
                _supp_onhand = value
                PropertyHasChanged("supp_onhand")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The number of STOCK_SUPPLIER rows for the item, counted by a subquery. It is the same on
    ''' every row of the item and is 0, not NULL, when there are none. It counts supplier rows, not
    ''' result rows: 2 suppliers and 3 warehouse levels give 6 rows, each showing 2.
    ''' </summary>
    <DataMember()>
    Public Overridable Property supplier_count As Nullable(Of Integer)
        Get
            Return _supplier_count
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            ' Nothing compares supplier_count with the number of row objects for the item, so an
            ' edited count and the rows can disagree.
            If Not value.HasValue Then
                If _supplier_count.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_supplier_count) Then
                changed = True
            End If
            If changed Then
                _supplier_count = value
                PropertyHasChanged("supplier_count")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From STMASTER.IS_TRADE_IN. A NULL loads as False.
    ''' </summary>
    <DataMember()>
    Public Overridable Property is_trade_in As Boolean
        Get
            Return _is_trade_in
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _is_trade_in <> value Then
                changed = True
            End If
            If changed Then
                _is_trade_in = value
                PropertyHasChanged("is_trade_in")
            End If
        End Set
    End Property

    ''' <summary>
    ''' STOCK_STATUS.name for STMASTER.STATUSNO. It is Nothing when the number matches no status.
    ''' </summary>
    <DataMember()>
    Public Overridable Property status As String
        Get
            Return _status
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _status IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_status) Then
                changed = True
            End If
            If changed Then
                _status = value
                PropertyHasChanged("status")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From STMASTER.DESCRIPTION2 under a different name.
    ''' </summary>
    <DataMember()>
    Public Overridable Property stock_longdescription As String
        Get
            Return _stock_longdescription
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _stock_longdescription IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_stock_longdescription) Then
                changed = True
            End If
            If changed Then
                _stock_longdescription = value
                PropertyHasChanged("stock_longdescription")
            End If
        End Set
    End Property

    ''' <summary>
    ''' STBINLOCATIONS.DESCRIPTION, matched on STBINLOCATIONS.GROUPNO = STMASTER.BIN and aliased
    ''' BinName in the SQL.
    ''' </summary>
    <DataMember()>
    Public Overridable Property binname As String
        Get
            Return _binname
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _binname IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_binname) Then
                changed = True
            End If
            If changed Then
                _binname = value
                PropertyHasChanged("binname")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Name of the warehouse on this row's STOCK_WAREHOUSE_LEVEL row, so it changes between rows of
    ''' one item and can differ from defaultwarehouse on the same row. Aliased WarehouseName in the
    ''' SQL.
    ''' </summary>
    <DataMember()>
    Public Overridable Property warehousename As String
        Get
            Return _warehousename
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _warehousename IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_warehousename) Then
                changed = True
            End If
            If changed Then
                _warehousename = value
                PropertyHasChanged("warehousename")
            End If
        End Set
    End Property

    ''' <summary>
    ''' CRMASTER.PURCHASER_EMPLOYEENO, so it belongs to this row's supplier, not to the item.
    ''' </summary>
    <DataMember()>
    Public Overridable Property purchaser_employeeno As Nullable(Of Integer)
        Get
            Return _purchaser_employeeno
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _purchaser_employeeno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_purchaser_employeeno) Then
                changed = True
            End If
            If changed Then
                ' purchaser_empcode is not looked up again when the employee number changes.
                _purchaser_employeeno = value
                PropertyHasChanged("purchaser_employeeno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' employees.empcode for that employee number. It is Nothing when either the creditor row or
    ''' the employee row is absent.
    ''' </summary>
    <DataMember()>
    Public Overridable Property purchaser_empcode As String
        Get
            Return _purchaser_empcode
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _purchaser_empcode IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_purchaser_empcode) Then
                changed = True
            End If
            If changed Then
                _purchaser_empcode = value
                PropertyHasChanged("purchaser_empcode")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From STMASTER.BRAND_NAME and repeated on every row of the item.
    ''' </summary>
    <DataMember()>
    Public Overridable Property brand_name As String
        Get
            Return _brand_name
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _brand_name IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_brand_name) Then
                changed = True
            End If
            If changed Then
                _brand_name = value
                PropertyHasChanged("brand_name")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From STMASTER.MODEL and repeated on every row of the item.
    ''' </summary>
    <DataMember()>
    Public Overridable Property model As String
        Get
            Return _model
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _model IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_model) Then
                changed = True
            End If
            If changed Then
                _model = value
                PropertyHasChanged("model")
            End If
        End Set
    End Property

    ''' <summary>
    ''' INSTOCK minus CONFIRMED_DEMAND, each NULL counted as 0, so the result is never NULL. 10 in
    ''' stock with 4 confirmed gives 6; 10 with no demand recorded gives 10; 3 with 5 confirmed
    ''' gives −2. It subtracts confirmed demand, not STOCK_RESERVED.
    ''' </summary>
    <DataMember()>
    Public Overridable Property stock_unreserved As Decimal
        Get
            Return _stock_unreserved
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _stock_unreserved <> value Then
                changed = True
            End If
            If changed Then
                _stock_unreserved = value
                ' The setter accepts any figure. Nothing checks that it still equals INSTOCK minus
                ' CONFIRMED_DEMAND as held in m_quantity_on_hand and m_confirmed_demand.
                PropertyHasChanged("stock_unreserved")
            End If
        End Set
    End Property

    ''' <summary>
    ''' AVECOPR times INSTOCK in double precision: 2.50 × 12 gives 30. It is NULL when either factor
    ''' is NULL, which loads as 0. Aliased CostExt in the SQL.
    ''' </summary>
    <DataMember()>
    Public Overridable Property costext As Decimal
        Get
            Return _costext
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _costext <> value Then
                changed = True
            End If
            If changed Then
                _costext = value
                ' Assigning costext directly is allowed and notifies like any other field. Nothing
                ' checks that the new figure equals avecopr times m_quantity_on_hand.
                PropertyHasChanged("costext")
            End If
        End Set
    End Property

    ''' <summary>
    ''' MAXLEVEL minus STOCK_AVAILABLE: 50 − 20 gives 30. It is negative when available stock is
    ''' above the maximum, and 0 after loading when either term is NULL.
    ''' </summary>
    <DataMember()>
    Public Overridable Property maxlevel_min_available As Decimal
        Get
            Return _maxlevel_min_available
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _maxlevel_min_available <> value Then
                changed = True
            End If
            If changed Then
                _maxlevel_min_available = value
                PropertyHasChanged("maxlevel_min_available")
            End If
        End Set
    End Property

    ''' <summary>
    ''' MAXLEVEL minus STOCK_AVAILABLE minus ONORDER: 50 − 20 − 10 gives 20. A NULL ONORDER makes
    ''' the whole value NULL and it loads as 0, even while maxlevel_min_available still shows 30.
    ''' </summary>
    <DataMember()>
    Public Overridable Property maxlevelminavailableminonorder As Decimal
        Get
            Return _maxlevelminavailableminonorder
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _maxlevelminavailableminonorder <> value Then
                changed = True
            End If
            If changed Then
                _maxlevelminavailableminonorder = value
                PropertyHasChanged("maxlevelminavailableminonorder")
            End If
        End Set
    End Property

    ''' <summary>
    ''' INSTOCK divided by AVERAGESALES: 30 in stock at an average of 10 gives 3. The query returns
    ''' 0 when AVERAGESALES is 0 so it never divides by zero. A NULL AVERAGESALES gives NULL, which
    ''' also loads as 0.
    ''' </summary>
    <DataMember()>
    Public Overridable Property turnover_ratio As Decimal
        Get
            Return _turnover_ratio
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _turnover_ratio <> value Then
                changed = True
            End If
            If changed Then
                _turnover_ratio = value
                PropertyHasChanged("turnover_ratio")
            End If
        End Set
    End Property

    ''' <summary>
    ''' NEXT_ORDER_QTY times LIST_PRICE of this row's supplier: 12 at 4.50 gives 54. It is NULL
    ''' without a supplier row and 0 after loading. Aliased Total in the SQL.
    ''' </summary>
    <DataMember()>
    Public Overridable Property total As Decimal
        Get
            Return _total
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _total <> value Then
                changed = True
            End If
            If changed Then
                _total = value
                ' Nothing checks that an assigned total equals s_quantity_order times list_price.
                PropertyHasChanged("total")
            End If
        End Set
    End Property

    ''' <summary>
    ''' INSTOCK plus ONORDER with no NULL handling: 10 + 5 gives 15, but a NULL in either term gives
    ''' NULL, which loads as 0. stock_unreserved, by contrast, treats each NULL term as 0.
    ''' </summary>
    <DataMember()>
    Public Overridable Property instock_plus_onorder As Decimal
        Get
            Return _instock_plus_onorder
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _instock_plus_onorder <> value Then
                changed = True
            End If
            If changed Then
                _instock_plus_onorder = value
                PropertyHasChanged("instock_plus_onorder")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Every a_ column from a_quantity_on_hand to a_sales_forperiod is the constant 0 in the query.
    ''' After a database load they all hold 0 whatever the stock figures are; other values reach
    ''' them only through these properties or a dictionary.
    ''' </summary>
    <DataMember()>
    Public Overridable Property a_quantity_on_hand As Decimal
        Get
            Return _a_quantity_on_hand
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _a_quantity_on_hand <> value Then
                changed = True
            End If
            If changed Then
                _a_quantity_on_hand = value
                PropertyHasChanged("a_quantity_on_hand")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The a_ setters notify like every other setter, so a value assigned here raises
    ''' PropertyHasChanged even though the query itself only ever supplies 0.
    ''' </summary>
    <DataMember()>
    Public Overridable Property a_quantity_reserved As Decimal
        Get
            Return _a_quantity_reserved
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _a_quantity_reserved <> value Then
                changed = True
            End If
            If changed Then
                _a_quantity_reserved = value
                PropertyHasChanged("a_quantity_reserved")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property a_quantity_available As Decimal
        Get
            Return _a_quantity_available
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _a_quantity_available <> value Then
                changed = True
            End If
            If changed Then
                _a_quantity_available = value
                PropertyHasChanged("a_quantity_available")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property a_quantity_order As Decimal
        Get
            Return _a_quantity_order
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _a_quantity_order <> value Then
                changed = True
            End If
            If changed Then
                _a_quantity_order = value
                PropertyHasChanged("a_quantity_order")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property a_sales_avg As Decimal
        Get
            Return _a_sales_avg
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _a_sales_avg <> value Then
                changed = True
            End If
            If changed Then
                _a_sales_avg = value
                PropertyHasChanged("a_sales_avg")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property a_reorderlevel As Decimal
        Get
            Return _a_reorderlevel
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _a_reorderlevel <> value Then
                changed = True
            End If
            If changed Then
                _a_reorderlevel = value
                PropertyHasChanged("a_reorderlevel")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property a_maxlevel As Decimal
        Get
            Return _a_maxlevel
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _a_maxlevel <> value Then
                changed = True
            End If
            If changed Then
                _a_maxlevel = value
                PropertyHasChanged("a_maxlevel")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property a_minlevel As Decimal
        Get
            Return _a_minlevel
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _a_minlevel <> value Then
                changed = True
            End If
            If changed Then
                _a_minlevel = value
                PropertyHasChanged("a_minlevel")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property a_maxlevel_suggested As Decimal
        Get
            Return _a_maxlevel_suggested
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _a_maxlevel_suggested <> value Then
                changed = True
            End If
            If changed Then
                _a_maxlevel_suggested = value
                PropertyHasChanged("a_maxlevel_suggested")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property a_minlevel_suggested As Decimal
        Get
            Return _a_minlevel_suggested
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _a_minlevel_suggested <> value Then
                changed = True
            End If
            If changed Then
                _a_minlevel_suggested = value
                PropertyHasChanged("a_minlevel_suggested")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property a_order_suggested_static As Decimal
        Get
            Return _a_order_suggested_static
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _a_order_suggested_static <> value Then
                changed = True
            End If
            If changed Then
                _a_order_suggested_static = value
                PropertyHasChanged("a_order_suggested_static")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property a_order_suggested_regression As Decimal
        Get
            Return _a_order_suggested_regression
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _a_order_suggested_regression <> value Then
                changed = True
            End If
            If changed Then
                _a_order_suggested_regression = value
                PropertyHasChanged("a_order_suggested_regression")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property a_quantity_on_order As Decimal
        Get
            Return _a_quantity_on_order
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _a_quantity_on_order <> value Then
                changed = True
            End If
            If changed Then
                _a_quantity_on_order = value
                PropertyHasChanged("a_quantity_on_order")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property a_stock_shortage As Decimal
        Get
            Return _a_stock_shortage
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _a_stock_shortage <> value Then
                changed = True
            End If
            If changed Then
                _a_stock_shortage = value
                PropertyHasChanged("a_stock_shortage")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property a_confirmed_demand As Decimal
        Get
            Return _a_confirmed_demand
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _a_confirmed_demand <> value Then
                changed = True
            End If
            If changed Then
                _a_confirmed_demand = value
                PropertyHasChanged("a_confirmed_demand")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property a_growth As Decimal
        Get
            Return _a_growth
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _a_growth <> value Then
                changed = True
            End If
            If changed Then
                _a_growth = value
                PropertyHasChanged("a_growth")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal, so an assigned 0.85 is kept as 0.85 here. m_accuracy cannot hold that figure,
    ''' because its field is an integer.
    ''' </summary>
    <DataMember()>
    Public Overridable Property a_accuracy As Decimal
        Get
            Return _a_accuracy
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _a_accuracy <> value Then
                changed = True
            End If
            If changed Then
                _a_accuracy = value
                PropertyHasChanged("a_accuracy")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property a_prediction_next_month_sales As Decimal
        Get
            Return _a_prediction_next_month_sales
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _a_prediction_next_month_sales <> value Then
                changed = True
            End If
            If changed Then
                _a_prediction_next_month_sales = value
                PropertyHasChanged("a_prediction_next_month_sales")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property a_prediction_next_manufact As Decimal
        Get
            Return _a_prediction_next_manufact
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _a_prediction_next_manufact <> value Then
                changed = True
            End If
            If changed Then
                _a_prediction_next_manufact = value
                PropertyHasChanged("a_prediction_next_manufact")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property a_manufact_needed_conf_demand As Decimal
        Get
            Return _a_manufact_needed_conf_demand
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _a_manufact_needed_conf_demand <> value Then
                changed = True
            End If
            If changed Then
                _a_manufact_needed_conf_demand = value
                PropertyHasChanged("a_manufact_needed_conf_demand")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property a_sales_forperiod As Decimal
        Get
            Return _a_sales_forperiod
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _a_sales_forperiod <> value Then
                changed = True
            End If
            If changed Then
                _a_sales_forperiod = value
                PropertyHasChanged("a_sales_forperiod")
            End If
        End Set
    End Property

    ''' <summary>
    ''' STOCK_SUPPLIER.NEXT_ORDER_QTY, the same quantity that total multiplies by the list price. It
    ''' is 0 without a supplier row.
    ''' </summary>
    <DataMember()>
    Public Overridable Property s_quantity_order As Decimal
        Get
            Return _s_quantity_order
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _s_quantity_order <> value Then
                changed = True
            End If
            If changed Then
                _s_quantity_order = value
                ' Only "s_quantity_order" is announced. total was computed from the old quantity
                ' and keeps that value.
                PropertyHasChanged("s_quantity_order")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The m_ columns come from STMASTER and apply to the whole item, so every row of one item
    ''' repeats them. Summing over rows overcounts: 10 in stock with 2 suppliers and 3 warehouse
    ''' levels shows 10 on 6 rows, 60 in all.
    ''' </summary>
    <DataMember()>
    Public Overridable Property m_quantity_on_hand As Decimal
        Get
            Return _m_quantity_on_hand
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _m_quantity_on_hand <> value Then
                changed = True
            End If
            If changed Then
                _m_quantity_on_hand = value
                ' Only this name is announced. costext, turnover_ratio, stock_unreserved and
                ' instock_plus_onorder still hold values computed from the INSTOCK read at load
                ' time.
                PropertyHasChanged("m_quantity_on_hand")
            End If
        End Set
    End Property

    ''' <summary>
    ''' STMASTER.STOCK_RESERVED. This is not the figure that stock_unreserved subtracts; that one is
    ''' CONFIRMED_DEMAND.
    ''' </summary>
    <DataMember()>
    Public Overridable Property m_quantity_reserved As Decimal
        Get
            Return _m_quantity_reserved
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _m_quantity_reserved <> value Then
                changed = True
            End If
            If changed Then
                _m_quantity_reserved = value
                PropertyHasChanged("m_quantity_reserved")
            End If
        End Set
    End Property

    ''' <summary>
    ''' STMASTER.STOCK_AVAILABLE, the term subtracted in both maxlevel differences.
    ''' </summary>
    <DataMember()>
    Public Overridable Property m_quantity_available As Decimal
        Get
            Return _m_quantity_available
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _m_quantity_available <> value Then
                changed = True
            End If
            If changed Then
                _m_quantity_available = value
                ' maxlevel_min_available and maxlevelminavailableminonorder keep the results
                ' computed from the old available figure.
                PropertyHasChanged("m_quantity_available")
            End If
        End Set
    End Property

    ''' <summary>
    ''' STMASTER.ORDER_QTY. This is a different column from m_quantity_on_order, which comes from
    ''' ONORDER.
    ''' </summary>
    <DataMember()>
    Public Overridable Property m_quantity_order As Decimal
        Get
            Return _m_quantity_order
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _m_quantity_order <> value Then
                changed = True
            End If
            If changed Then
                _m_quantity_order = value
                PropertyHasChanged("m_quantity_order")
            End If
        End Set
    End Property

    ''' <summary>
    ''' STMASTER.AVERAGESALES, the divisor of turnover_ratio.
    ''' </summary>
    <DataMember()>
    Public Overridable Property m_sales_avg As Decimal
        Get
            Return _m_sales_avg
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _m_sales_avg <> value Then
                changed = True
            End If
            If changed Then
                _m_sales_avg = value
                ' turnover_ratio keeps its loaded quotient; nothing here divides by the new
                ' average.
                PropertyHasChanged("m_sales_avg")
            End If
        End Set
    End Property

    ''' <summary>
    ''' STMASTER.REORDERLEVEL for the whole item. The per-warehouse value is in wh_reorderlevel.
    ''' </summary>
    <DataMember()>
    Public Overridable Property m_reorderlevel As Decimal
        Get
            Return _m_reorderlevel
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _m_reorderlevel <> value Then
                changed = True
            End If
            If changed Then
                _m_reorderlevel = value
                PropertyHasChanged("m_reorderlevel")
            End If
        End Set
    End Property

    ''' <summary>
    ''' STMASTER.MAXLEVEL, the starting term of maxlevel_min_available and
    ''' maxlevelminavailableminonorder.
    ''' </summary>
    <DataMember()>
    Public Overridable Property m_maxlevel As Decimal
        Get
            Return _m_maxlevel
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _m_maxlevel <> value Then
                changed = True
            End If
            If changed Then
                _m_maxlevel = value
                ' Both maxlevel differences keep their loaded values. With max 50 and available
                ' 20, maxlevel_min_available stays 30 even after m_maxlevel becomes 60.
                PropertyHasChanged("m_maxlevel")
            End If
        End Set
    End Property

    ''' <summary>
    ''' STMASTER.MINLEVEL for the whole item.
    ''' </summary>
    <DataMember()>
    Public Overridable Property m_minlevel As Decimal
        Get
            Return _m_minlevel
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _m_minlevel <> value Then
                changed = True
            End If
            If changed Then
                _m_minlevel = value
                PropertyHasChanged("m_minlevel")
            End If
        End Set
    End Property

    ''' <summary>
    ''' STMASTER.SUGGESTED_MINLEVEL. Here the min property comes before the max one, the reverse of
    ''' the a_ and wh_ groups; all lookups use names, so the order has no effect.
    ''' </summary>
    <DataMember()>
    Public Overridable Property m_minlevel_suggested As Decimal
        Get
            Return _m_minlevel_suggested
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _m_minlevel_suggested <> value Then
                changed = True
            End If
            If changed Then
                _m_minlevel_suggested = value
                PropertyHasChanged("m_minlevel_suggested")
            End If
        End Set
    End Property

    ''' <summary>
    ''' STMASTER.SUGGESTED_MAXLEVEL.
    ''' </summary>
    <DataMember()>
    Public Overridable Property m_maxlevel_suggested As Decimal
        Get
            Return _m_maxlevel_suggested
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _m_maxlevel_suggested <> value Then
                changed = True
            End If
            If changed Then
                _m_maxlevel_suggested = value
                PropertyHasChanged("m_maxlevel_suggested")
            End If
        End Set
    End Property

    ''' <summary>
    ''' STMASTER.SUGREORDERQTY under the name m_order_suggested_regression.
    ''' </summary>
    <DataMember()>
    Public Overridable Property m_order_suggested_regression As Decimal
        Get
            Return _m_order_suggested_regression
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _m_order_suggested_regression <> value Then
                changed = True
            End If
            If changed Then
                _m_order_suggested_regression = value
                PropertyHasChanged("m_order_suggested_regression")
            End If
        End Set
    End Property

    ''' <summary>
    ''' STMASTER.SUGGESTED_STATIC_ORDER_QTY.
    ''' </summary>
    <DataMember()>
    Public Overridable Property m_order_suggested_static As Decimal
        Get
            Return _m_order_suggested_static
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _m_order_suggested_static <> value Then
                changed = True
            End If
            If changed Then
                _m_order_suggested_static = value
                PropertyHasChanged("m_order_suggested_static")
            End If
        End Set
    End Property

    ''' <summary>
    ''' STMASTER.ONORDER, the term added in instock_plus_onorder and subtracted in
    ''' maxlevelminavailableminonorder.
    ''' </summary>
    <DataMember()>
    Public Overridable Property m_quantity_on_order As Decimal
        Get
            Return _m_quantity_on_order
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _m_quantity_on_order <> value Then
                changed = True
            End If
            If changed Then
                _m_quantity_on_order = value
                ' maxlevelminavailableminonorder and instock_plus_onorder keep the values computed
                ' from the old on-order figure.
                PropertyHasChanged("m_quantity_on_order")
            End If
        End Set
    End Property

    ''' <summary>
    ''' STMASTER.STOCK_SHORTAGE for the whole item.
    ''' </summary>
    <DataMember()>
    Public Overridable Property m_stock_shortage As Decimal
        Get
            Return _m_stock_shortage
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _m_stock_shortage <> value Then
                changed = True
            End If
            If changed Then
                _m_stock_shortage = value
                PropertyHasChanged("m_stock_shortage")
            End If
        End Set
    End Property

    ''' <summary>
    ''' STMASTER.CONFIRMED_DEMAND, the figure stock_unreserved subtracts.
    ''' </summary>
    <DataMember()>
    Public Overridable Property m_confirmed_demand As Decimal
        Get
            Return _m_confirmed_demand
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _m_confirmed_demand <> value Then
                changed = True
            End If
            If changed Then
                _m_confirmed_demand = value
                ' stock_unreserved keeps the loaded difference: 10 in stock with 4 confirmed stays
                ' 6 after confirmed demand becomes 5.
                PropertyHasChanged("m_confirmed_demand")
            End If
        End Set
    End Property

    ''' <summary>
    ''' STMASTER.SLOPE under the name m_growth.
    ''' </summary>
    <DataMember()>
    Public Overridable Property m_growth As Decimal
        Get
            Return _m_growth
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _m_growth <> value Then
                changed = True
            End If
            If changed Then
                _m_growth = value
                PropertyHasChanged("m_growth")
            End If
        End Set
    End Property

    ''' <summary>
    ''' STMASTER.REGRESSIONCOEFFICIENT, read with GetInt32 into an integer field, so no fractional
    ''' part is kept.
    ''' </summary>
    <DataMember()>
    Public Overridable Property m_accuracy As Nullable(Of Integer)
        Get
            Return _m_accuracy
        End Get
        Set(value As Nullable(Of Integer))
            ' Compares as a nullable integer, like stockno. An accuracy with a fractional part,
            ' such as wh_accuracy can hold, must become an Integer before it can be given to this
            ' property.
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _m_accuracy.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_m_accuracy) Then
                changed = True
            End If
            If changed Then
                _m_accuracy = value
                PropertyHasChanged("m_accuracy")
            End If
        End Set
    End Property

    ''' <summary>
    ''' STMASTER.PREDICTION_NEXT_MONTH_SALES.
    ''' </summary>
    <DataMember()>
    Public Overridable Property m_prediction_next_month_sales As Decimal
        Get
            Return _m_prediction_next_month_sales
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _m_prediction_next_month_sales <> value Then
                changed = True
            End If
            If changed Then
                _m_prediction_next_month_sales = value
                PropertyHasChanged("m_prediction_next_month_sales")
            End If
        End Set
    End Property

    ''' <summary>
    ''' STMASTER.PREDICTION_NEXT_MONTH_MANUFACT, under a shorter name.
    ''' </summary>
    <DataMember()>
    Public Overridable Property m_prediction_next_manufact As Decimal
        Get
            Return _m_prediction_next_manufact
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _m_prediction_next_manufact <> value Then
                changed = True
            End If
            If changed Then
                _m_prediction_next_manufact = value
                PropertyHasChanged("m_prediction_next_manufact")
            End If
        End Set
    End Property

    ''' <summary>
    ''' STMASTER.MANUFACT_NEEDED_CONF_DEMAND.
    ''' </summary>
    <DataMember()>
    Public Overridable Property m_manufact_needed_conf_demand As Decimal
        Get
            Return _m_manufact_needed_conf_demand
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _m_manufact_needed_conf_demand <> value Then
                changed = True
            End If
            If changed Then
                _m_manufact_needed_conf_demand = value
                PropertyHasChanged("m_manufact_needed_conf_demand")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The wh_ columns come from this row's STOCK_WAREHOUSE_LEVEL row, so they change between rows
    ''' of one item. Adding wh_quantity_on_hand over the rows of one item that share a supplier row
    ''' gives the total over its warehouse levels. Without a level row they are NULL in the query
    ''' and 0 after loading.
    ''' </summary>
    <DataMember()>
    Public Overridable Property wh_quantity_on_hand As Decimal
        Get
            Return _wh_quantity_on_hand
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _wh_quantity_on_hand <> value Then
                changed = True
            End If
            If changed Then
                _wh_quantity_on_hand = value
                PropertyHasChanged("wh_quantity_on_hand")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From stock_warehouse_level.quantity_reserved, the warehouse counterpart of
    ''' m_quantity_reserved.
    ''' </summary>
    <DataMember()>
    Public Overridable Property wh_quantity_reserved As Decimal
        Get
            Return _wh_quantity_reserved
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _wh_quantity_reserved <> value Then
                changed = True
            End If
            If changed Then
                _wh_quantity_reserved = value
                PropertyHasChanged("wh_quantity_reserved")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From stock_warehouse_level.quantity_available. No derived column in the query uses it; both
    ''' maxlevel differences use the item-level STOCK_AVAILABLE.
    ''' </summary>
    <DataMember()>
    Public Overridable Property wh_quantity_available As Decimal
        Get
            Return _wh_quantity_available
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _wh_quantity_available <> value Then
                changed = True
            End If
            If changed Then
                _wh_quantity_available = value
                PropertyHasChanged("wh_quantity_available")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From stock_warehouse_level.quantity_order. It is the counterpart of m_quantity_order, not of
    ''' wh_quantity_on_order.
    ''' </summary>
    <DataMember()>
    Public Overridable Property wh_quantity_order As Decimal
        Get
            Return _wh_quantity_order
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _wh_quantity_order <> value Then
                changed = True
            End If
            If changed Then
                _wh_quantity_order = value
                PropertyHasChanged("wh_quantity_order")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From stock_warehouse_level.sales_avg. turnover_ratio divides by the item-level AVERAGESALES,
    ''' not by this value.
    ''' </summary>
    <DataMember()>
    Public Overridable Property wh_sales_avg As Decimal
        Get
            Return _wh_sales_avg
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _wh_sales_avg <> value Then
                changed = True
            End If
            If changed Then
                _wh_sales_avg = value
                PropertyHasChanged("wh_sales_avg")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From stock_warehouse_level.reorderlevel for this row's warehouse.
    ''' </summary>
    <DataMember()>
    Public Overridable Property wh_reorderlevel As Decimal
        Get
            Return _wh_reorderlevel
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _wh_reorderlevel <> value Then
                changed = True
            End If
            If changed Then
                _wh_reorderlevel = value
                PropertyHasChanged("wh_reorderlevel")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From stock_warehouse_level.maxlevel. The maxlevel differences on the row start from
    ''' STMASTER.MAXLEVEL instead.
    ''' </summary>
    <DataMember()>
    Public Overridable Property wh_maxlevel As Decimal
        Get
            Return _wh_maxlevel
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _wh_maxlevel <> value Then
                changed = True
            End If
            If changed Then
                _wh_maxlevel = value
                PropertyHasChanged("wh_maxlevel")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From stock_warehouse_level.minlevel for this row's warehouse.
    ''' </summary>
    <DataMember()>
    Public Overridable Property wh_minlevel As Decimal
        Get
            Return _wh_minlevel
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _wh_minlevel <> value Then
                changed = True
            End If
            If changed Then
                _wh_minlevel = value
                PropertyHasChanged("wh_minlevel")
            End If
        End Set
    End Property

    ''' <summary>
    ''' STOCK_WAREHOUSE_LEVEL.MAXLEVEL_SUGGESTED for this row's warehouse.
    ''' </summary>
    <DataMember()>
    Public Overridable Property wh_maxlevel_suggested As Decimal
        Get
            Return _wh_maxlevel_suggested
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _wh_maxlevel_suggested <> value Then
                changed = True
            End If
            If changed Then
                _wh_maxlevel_suggested = value
                PropertyHasChanged("wh_maxlevel_suggested")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From stock_warehouse_level.minlevel_suggested. As in the a_ group, it follows the max
    ''' property.
    ''' </summary>
    <DataMember()>
    Public Overridable Property wh_minlevel_suggested As Decimal
        Get
            Return _wh_minlevel_suggested
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _wh_minlevel_suggested <> value Then
                changed = True
            End If
            If changed Then
                _wh_minlevel_suggested = value
                PropertyHasChanged("wh_minlevel_suggested")
            End If
        End Set
    End Property

    ''' <summary>
    ''' STOCK_WAREHOUSE_LEVEL.QTY_ORDER_SUGGESTED_STATIC under a shorter name.
    ''' </summary>
    <DataMember()>
    Public Overridable Property wh_order_suggested_static As Decimal
        Get
            Return _wh_order_suggested_static
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _wh_order_suggested_static <> value Then
                changed = True
            End If
            If changed Then
                _wh_order_suggested_static = value
                PropertyHasChanged("wh_order_suggested_static")
            End If
        End Set
    End Property

    ''' <summary>
    ''' STOCK_WAREHOUSE_LEVEL.QTY_ORDER_SUGGESTED_REGRESSION under a shorter name.
    ''' </summary>
    <DataMember()>
    Public Overridable Property wh_order_suggested_regression As Decimal
        Get
            Return _wh_order_suggested_regression
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _wh_order_suggested_regression <> value Then
                changed = True
            End If
            If changed Then
                _wh_order_suggested_regression = value
                PropertyHasChanged("wh_order_suggested_regression")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From stock_warehouse_level.quantity_on_order. instock_plus_onorder uses the item-level
    ''' ONORDER, not this value.
    ''' </summary>
    <DataMember()>
    Public Overridable Property wh_quantity_on_order As Decimal
        Get
            Return _wh_quantity_on_order
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _wh_quantity_on_order <> value Then
                changed = True
            End If
            If changed Then
                _wh_quantity_on_order = value
                PropertyHasChanged("wh_quantity_on_order")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From STOCK_WAREHOUSE_LEVEL.QUANTITY_CONFIRMED_DEMAND. stock_unreserved subtracts the
    ''' item-level CONFIRMED_DEMAND instead.
    ''' </summary>
    <DataMember()>
    Public Overridable Property wh_confirmed_demand As Decimal
        Get
            Return _wh_confirmed_demand
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _wh_confirmed_demand <> value Then
                changed = True
            End If
            If changed Then
                _wh_confirmed_demand = value
                PropertyHasChanged("wh_confirmed_demand")
            End If
        End Set
    End Property

    ''' <summary>
    ''' STOCK_WAREHOUSE_LEVEL.PREDICTION_GROWTH, the warehouse counterpart of m_growth.
    ''' </summary>
    <DataMember()>
    Public Overridable Property wh_growth As Decimal
        Get
            Return _wh_growth
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _wh_growth <> value Then
                changed = True
            End If
            If changed Then
                _wh_growth = value
                PropertyHasChanged("wh_growth")
            End If
        End Set
    End Property

    ''' <summary>
    ''' STOCK_WAREHOUSE_LEVEL.PREDICTION_ACCURACY, kept as Decimal unlike m_accuracy.
    ''' </summary>
    <DataMember()>
    Public Overridable Property wh_accuracy As Decimal
        Get
            Return _wh_accuracy
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _wh_accuracy <> value Then
                changed = True
            End If
            If changed Then
                _wh_accuracy = value
                PropertyHasChanged("wh_accuracy")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From stock_warehouse_level.prediction_next_month_sales for this row's warehouse.
    ''' </summary>
    <DataMember()>
    Public Overridable Property wh_prediction_next_month_sales As Decimal
        Get
            Return _wh_prediction_next_month_sales
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _wh_prediction_next_month_sales <> value Then
                changed = True
            End If
            If changed Then
                _wh_prediction_next_month_sales = value
                PropertyHasChanged("wh_prediction_next_month_sales")
            End If
        End Set
    End Property

    ''' <summary>
    ''' STOCK_WAREHOUSE_LEVEL.PREDICTION_NEXT_MONTH_MANUFACT under a shorter name.
    ''' </summary>
    <DataMember()>
    Public Overridable Property wh_prediction_next_manufact As Decimal
        Get
            Return _wh_prediction_next_manufact
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _wh_prediction_next_manufact <> value Then
                changed = True
            End If
            If changed Then
                _wh_prediction_next_manufact = value
                PropertyHasChanged("wh_prediction_next_manufact")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From stock_warehouse_level.manufact_needed_conf_demand for this row's warehouse.
    ''' </summary>
    <DataMember()>
    Public Overridable Property wh_manufact_needed_conf_demand As Decimal
        Get
            Return _wh_manufact_needed_conf_demand
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _wh_manufact_needed_conf_demand <> value Then
                changed = True
            End If
            If changed Then
                _wh_manufact_needed_conf_demand = value
                PropertyHasChanged("wh_manufact_needed_conf_demand")
            End If
        End Set
    End Property

    ''' <summary>
    ''' STOCK_WAREHOUSE.WAREHOUSENO, reached through the level row. It is empty when there is no
    ''' level row, and also when the level row's warehouse number matches no warehouse, even though
    ''' the wh_ values are then present.
    ''' </summary>
    <DataMember()>
    Public Overridable Property warehouseno As Nullable(Of Integer)
        Get
            Return _warehouseno
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _warehouseno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_warehouseno) Then
                changed = True
            End If
            If changed Then
                _warehouseno = value
                ' Only warehouseno is replaced. warehousename and the wh_ values still describe
                ' the level row that was loaded.
                PropertyHasChanged("warehouseno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' STMASTER.LAST_PURCHASE_COST for the whole item. list_price, by contrast, changes per
    ''' supplier row.
    ''' </summary>
    <DataMember()>
    Public Overridable Property last_purchase_cost As Decimal
        Get
            Return _last_purchase_cost
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _last_purchase_cost <> value Then
                changed = True
            End If
            If changed Then
                _last_purchase_cost = value
                PropertyHasChanged("last_purchase_cost")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Name of the warehouse in STMASTER.DEFAULT_WAREHOUSENO, through a second alias of
    ''' STOCK_WAREHOUSE. It is the same on every row of the item, while warehousename changes per
    ''' row.
    ''' </summary>
    <DataMember()>
    Public Overridable Property defaultwarehouse As String
        Get
            Return _defaultwarehouse
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _defaultwarehouse IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_defaultwarehouse) Then
                changed = True
            End If
            If changed Then
                _defaultwarehouse = value
                PropertyHasChanged("defaultwarehouse")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From STMASTER.NSIITEM. A NULL loads as False.
    ''' </summary>
    <DataMember()>
    Public Overridable Property nsiitem As Boolean
        Get
            Return _nsiitem
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _nsiitem <> value Then
                changed = True
            End If
            If changed Then
                _nsiitem = value
                PropertyHasChanged("nsiitem")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The WHERE clause keeps only SERVICEITEM = 0, so after a database load this field is always
    ''' False. An item with NULL in that column is left out as well.
    ''' </summary>
    <DataMember()>
    Public Overridable Property serviceitem As Boolean
        Get
            Return _serviceitem
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _serviceitem <> value Then
                changed = True
            End If
            If changed Then
                _serviceitem = value
                PropertyHasChanged("serviceitem")
            End If
        End Set
    End Property

    ''' <summary>
    ''' STMASTER.BOM, a flag on the item itself. componentof and is_component describe the other
    ''' direction: the items this one is a component of.
    ''' </summary>
    <DataMember()>
    Public Overridable Property bom As Boolean
        Get
            Return _bom
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _bom <> value Then
                changed = True
            End If
            If changed Then
                _bom = value
                PropertyHasChanged("bom")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The earliest ARRIVED_DATE over the item's goods-received rows, from the first_purchase CTE.
    ''' It is empty when the item was never received.
    ''' </summary>
    <DataMember()>
    Public Overridable Property date_first_bought As Nullable(Of Date)
        Get
            Return _date_first_bought
        End Get
        Set(value As Nullable(Of Date))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _date_first_bought.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_date_first_bought) Then
                changed = True
            End If
            If changed Then
                _date_first_bought = value
                ' dayssincefirstpurchase keeps the count the query computed from the old date.
                PropertyHasChanged("date_first_bought")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Days from date_first_bought to the 'TODAY' cast; first received 40 days ago gives 40. It is
    ''' NULL when that date is NULL or in year 1.
    ''' </summary>
    <DataMember()>
    Public Overridable Property dayssincefirstpurchase As Nullable(Of Integer)
        Get
            Return _dayssincefirstpurchase
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _dayssincefirstpurchase.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_dayssincefirstpurchase) Then
                changed = True
            End If
            If changed Then
                _dayssincefirstpurchase = value
                PropertyHasChanged("dayssincefirstpurchase")
            End If
        End Set
    End Property

    ''' <summary>
    ''' WIDTH_ times HEIGHT_ times LENGTH_ in double precision, and 0 when any of the three is NULL:
    ''' 0.2 × 0.5 × 1.0 gives 0.1. It is the product of the three dimensions and does not use
    ''' mass_kg.
    ''' </summary>
    <DataMember()>
    Public Overridable Property volumetric_mass As Decimal
        Get
            Return _volumetric_mass
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _volumetric_mass <> value Then
                changed = True
            End If
            If changed Then
                _volumetric_mass = value
                PropertyHasChanged("volumetric_mass")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From STMASTER.MASS_KG. It is 0 when NULL.
    ''' </summary>
    <DataMember()>
    Public Overridable Property mass_kg As Decimal
        Get
            Return _mass_kg
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _mass_kg <> value Then
                changed = True
            End If
            If changed Then
                _mass_kg = value
                PropertyHasChanged("mass_kg")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Flag on this row's supplier. It is False when there is no supplier row.
    ''' </summary>
    <DataMember()>
    Public Overridable Property price_includes_shipping As Boolean
        Get
            Return _price_includes_shipping
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _price_includes_shipping <> value Then
                changed = True
            End If
            If changed Then
                _price_includes_shipping = value
                PropertyHasChanged("price_includes_shipping")
            End If
        End Set
    End Property

    ''' <summary>
    ''' STOCK_SUPPLIER.RECOMMENDED_PRICE for this row's supplier. It is 0 without a supplier row.
    ''' </summary>
    <DataMember()>
    Public Overridable Property recommended_price As Decimal
        Get
            Return _recommended_price
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _recommended_price <> value Then
                changed = True
            End If
            If changed Then
                _recommended_price = value
                PropertyHasChanged("recommended_price")
            End If
        End Set
    End Property

    ''' <summary>
    ''' STOCK_SUPPLIER.REFERENCE_PRICE for this row's supplier. It is 0 without a supplier row.
    ''' </summary>
    <DataMember()>
    Public Overridable Property reference_price As Decimal
        Get
            Return _reference_price
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _reference_price <> value Then
                changed = True
            End If
            If changed Then
                _reference_price = value
                PropertyHasChanged("reference_price")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Codes of every item whose bill of material lists this item, gathered by LIST into one
    ''' string. A component of several assemblies therefore adds no rows, only a longer string. It
    ''' is Nothing when the item is not a component.
    ''' </summary>
    <DataMember()>
    Public Overridable Property componentof As String
        Get
            Return _componentof
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _componentof IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_componentof) Then
                changed = True
            End If
            If changed Then
                _componentof = value
                PropertyHasChanged("componentof")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The query returns 1 exactly when componentof is not NULL and 0 otherwise, so the two fields
    ''' agree after a database load. Setting either one through its property leaves the other
    ''' unchanged.
    ''' </summary>
    <DataMember()>
    Public Overridable Property is_component As Boolean
        Get
            Return _is_component
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _is_component <> value Then
                changed = True
            End If
            If changed Then
                _is_component = value
                PropertyHasChanged("is_component")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From STMASTER.IS_WEB. A NULL loads as False.
    ''' </summary>
    <DataMember()>
    Public Overridable Property is_web As Boolean
        Get
            Return _is_web
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _is_web <> value Then
                changed = True
            End If
            If changed Then
                _is_web = value
                PropertyHasChanged("is_web")
            End If
        End Set
    End Property

    ''' <summary>
    ''' From STMASTER.CUSTOM_BOOL_3. A NULL loads as False.
    ''' </summary>
    <DataMember()>
    Public Overridable Property custom_bool_3 As Boolean
        Get
            Return _custom_bool_3
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _custom_bool_3 <> value Then
                changed = True
            End If
            If changed Then
                _custom_bool_3 = value
                PropertyHasChanged("custom_bool_3")
            End If
        End Set
    End Property

#Region "JSON Persistence Methods"

    ''' <summary>
    ''' Loads fields from a dictionary keyed by the same lower-case names that _ToDictionary writes.
    ''' Only keys that are present are touched, so a dictionary holding just "barcode" updates only
    ''' _barcode. Fields are written directly, so no PropertyHasChanged call is made.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)

        ' tmp is reused for every key. Each TryGetValue overwrites it, and the If around each
        ' block stops a failed lookup from being read.
        Dim tmp As Object = Nothing

        ' DBNull becomes the type default: False for Booleans, 0 for Decimals, and Nothing for
        ' strings and nullables. A plain Nothing, which is what _ToDictionary writes for an empty
        ' string or nullable, goes through the conversion functions instead. CBool gives False,
        ' CStr gives Nothing, CDec gives 0 and CType gives an empty nullable.
        If dict.TryGetValue("selected", tmp) Then
            ' DBNull is tested with Is, a reference check. This works because DBNull.Value is the
            ' single DBNull instance.
            If tmp Is DBNull.Value Then
                _selected = False
            Else
                ' A value the conversion cannot handle throws part way through the method. Fields
                ' assigned from earlier keys keep their new values, and the remaining fields keep
                ' their old ones, so the row is left partly loaded.
                _selected = CBool(tmp)
            End If
        End If

        ' CStr turns a non-string value into its text, so a number 12 stored under "barcode" loads
        ' as the string 12.
        If dict.TryGetValue("barcode", tmp) Then
            If tmp Is DBNull.Value Then
                _barcode = Nothing
            Else
                _barcode = CStr(tmp)
            End If
        End If

        If dict.TryGetValue("datebought", tmp) Then
            If tmp Is DBNull.Value Then
                _datebought = Nothing
            Else
                ' A boxed Date, as _ToDictionary writes, converts back to the same nullable value
                ' unchanged.
                _datebought = CType(tmp, Nullable(Of Date))
            End If
        End If

        If dict.TryGetValue("datesold", tmp) Then
            If tmp Is DBNull.Value Then
                _datesold = Nothing
            Else
                _datesold = CType(tmp, Nullable(Of Date))
            End If
        End If

        If dict.TryGetValue("date_added", tmp) Then
            If tmp Is DBNull.Value Then
                _date_added = Nothing
            Else
                _date_added = CType(tmp, Nullable(Of Date))
            End If
        End If

        If dict.TryGetValue("description1", tmp) Then
            If tmp Is DBNull.Value Then
                _description1 = Nothing
            Else
                _description1 = CStr(tmp)
            End If
        End If

        If dict.TryGetValue("stockgroup", tmp) Then
            If tmp Is DBNull.Value Then
                _stockgroup = Nothing
            Else
                _stockgroup = CStr(tmp)
            End If
        End If

        ' Assigning Nothing to a Decimal stores 0, so after loading, a DBNull rmonths looks the
        ' same as a stored 0.
        If dict.TryGetValue("rmonths", tmp) Then
            If tmp Is DBNull.Value Then
                _rmonths = Nothing
            Else
                ' CDec accepts any boxed numeric value, so a Double 2.5 or an Integer 3 under
                ' "rmonths" loads as 2.5 or 3.
                _rmonths = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("crcode", tmp) Then
            If tmp Is DBNull.Value Then
                _crcode = Nothing
            Else
                _crcode = CStr(tmp)
            End If
        End If

        If dict.TryGetValue("nametrading", tmp) Then
            If tmp Is DBNull.Value Then
                _nametrading = Nothing
            Else
                _nametrading = CStr(tmp)
            End If
        End If

        If dict.TryGetValue("stcode", tmp) Then
            If tmp Is DBNull.Value Then
                _stcode = Nothing
            Else
                _stcode = CStr(tmp)
            End If
        End If

        If dict.TryGetValue("avecopr", tmp) Then
            If tmp Is DBNull.Value Then
                _avecopr = Nothing
            Else
                ' A value loaded here is not multiplied into costext. The dictionary's own
                ' "costext" entry is read separately further down.
                _avecopr = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("isactive", tmp) Then
            If tmp Is DBNull.Value Then
                _isactive = False
            Else
                ' CBool gives False for a numeric 0 and True for any other number, so 1 under
                ' "isactive" loads as True.
                _isactive = CBool(tmp)
            End If
        End If

        If dict.TryGetValue("is_discontinued", tmp) Then
            If tmp Is DBNull.Value Then
                _is_discontinued = False
            Else
                _is_discontinued = CBool(tmp)
            End If
        End If

        If dict.TryGetValue("pr10_exc", tmp) Then
            If tmp Is DBNull.Value Then
                _pr10_exc = Nothing
            Else
                _pr10_exc = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("unitmain_name", tmp) Then
            If tmp Is DBNull.Value Then
                _unitmain_name = Nothing
            Else
                _unitmain_name = CStr(tmp)
            End If
        End If

        If dict.TryGetValue("unitmain_no", tmp) Then
            If tmp Is DBNull.Value Then
                _unitmain_no = Nothing
            Else
                ' A boxed Integer, as _ToDictionary writes, converts back to the same nullable
                ' value unchanged.
                _unitmain_no = CType(tmp, Nullable(Of Integer))
            End If
        End If

        If dict.TryGetValue("unitbuy_name", tmp) Then
            If tmp Is DBNull.Value Then
                _unitbuy_name = Nothing
            Else
                _unitbuy_name = CStr(tmp)
            End If
        End If

        If dict.TryGetValue("unitbuy_no", tmp) Then
            If tmp Is DBNull.Value Then
                _unitbuy_no = Nothing
            Else
                _unitbuy_no = CType(tmp, Nullable(Of Integer))
            End If
        End If

        If dict.TryGetValue("unitbuy_qty", tmp) Then
            If tmp Is DBNull.Value Then
                _unitbuy_qty = Nothing
            Else
                _unitbuy_qty = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("stockno", tmp) Then
            If tmp Is DBNull.Value Then
                _stockno = Nothing
            Else
                ' The keys are handled in field declaration order, not in order of any dependency.
                ' Each block stands alone, so moving one changes nothing unless a conversion
                ' throws part way through.
                _stockno = CType(tmp, Nullable(Of Integer))
            End If
        End If

        If dict.TryGetValue("dayssincesold", tmp) Then
            If tmp Is DBNull.Value Then
                _dayssincesold = Nothing
            Else
                _dayssincesold = CType(tmp, Nullable(Of Integer))
            End If
        End If

        If dict.TryGetValue("dayssincebought", tmp) Then
            If tmp Is DBNull.Value Then
                _dayssincebought = Nothing
            Else
                _dayssincebought = CType(tmp, Nullable(Of Integer))
            End If
        End If

        If dict.TryGetValue("daysbetweenboughtsold", tmp) Then
            If tmp Is DBNull.Value Then
                _daysbetweenboughtsold = Nothing
            Else
                _daysbetweenboughtsold = CType(tmp, Nullable(Of Integer))
            End If
        End If

        If dict.TryGetValue("root_display_text", tmp) Then
            If tmp Is DBNull.Value Then
                _root_display_text = Nothing
            Else
                _root_display_text = CStr(tmp)
            End If
        End If

        If dict.TryGetValue("valuationmethod", tmp) Then
            If tmp Is DBNull.Value Then
                _valuationmethod = Nothing
            Else
                _valuationmethod = CStr(tmp)
            End If
        End If

        If dict.TryGetValue("pricing_method", tmp) Then
            If tmp Is DBNull.Value Then
                _pricing_method = Nothing
            Else
                _pricing_method = CStr(tmp)
            End If
        End If

        If dict.TryGetValue("reorderqtymanual", tmp) Then
            If tmp Is DBNull.Value Then
                _reorderqtymanual = Nothing
            Else
                _reorderqtymanual = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("minorderqty", tmp) Then
            If tmp Is DBNull.Value Then
                _minorderqty = Nothing
            Else
                _minorderqty = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("creditorno", tmp) Then
            If tmp Is DBNull.Value Then
                _creditorno = Nothing
            Else
                ' creditorno is loaded independently of supplierno, so a dictionary can give them
                ' values that no join would produce together.
                _creditorno = CType(tmp, Nullable(Of Integer))
            End If
        End If

        If dict.TryGetValue("seasonalitem", tmp) Then
            If tmp Is DBNull.Value Then
                _seasonalitem = False
            Else
                _seasonalitem = CBool(tmp)
            End If
        End If

        If dict.TryGetValue("pricelist1", tmp) Then
            If tmp Is DBNull.Value Then
                _pricelist1 = False
            Else
                _pricelist1 = CBool(tmp)
            End If
        End If

        If dict.TryGetValue("pricelist2", tmp) Then
            If tmp Is DBNull.Value Then
                _pricelist2 = False
            Else
                _pricelist2 = CBool(tmp)
            End If
        End If

        If dict.TryGetValue("pricelist3", tmp) Then
            If tmp Is DBNull.Value Then
                _pricelist3 = False
            Else
                _pricelist3 = CBool(tmp)
            End If
        End If

        If dict.TryGetValue("pricelist4", tmp) Then
            If tmp Is DBNull.Value Then
                _pricelist4 = False
            Else
                _pricelist4 = CBool(tmp)
            End If
        End If

        If dict.TryGetValue("pricelist5", tmp) Then
            If tmp Is DBNull.Value Then
                _pricelist5 = False
            Else
                _pricelist5 = CBool(tmp)
            End If
        End If

        If dict.TryGetValue("pricelist6", tmp) Then
            If tmp Is DBNull.Value Then
                _pricelist6 = False
            Else
                _pricelist6 = CBool(tmp)
            End If
        End If

        If dict.TryGetValue("pricelist7", tmp) Then
            If tmp Is DBNull.Value Then
                _pricelist7 = False
            Else
                _pricelist7 = CBool(tmp)
            End If
        End If

        If dict.TryGetValue("pricelist8", tmp) Then
            If tmp Is DBNull.Value Then
                _pricelist8 = False
            Else
                _pricelist8 = CBool(tmp)
            End If
        End If

        If dict.TryGetValue("pricelist9", tmp) Then
            If tmp Is DBNull.Value Then
                _pricelist9 = False
            Else
                _pricelist9 = CBool(tmp)
            End If
        End If

        If dict.TryGetValue("pricelist10", tmp) Then
            If tmp Is DBNull.Value Then
                _pricelist10 = False
            Else
                _pricelist10 = CBool(tmp)
            End If
        End If

        If dict.TryGetValue("haspic", tmp) Then
            If tmp Is DBNull.Value Then
                _haspic = False
            Else
                _haspic = CBool(tmp)
            End If
        End If

        If dict.TryGetValue("do_not_use", tmp) Then
            If tmp Is DBNull.Value Then
                _do_not_use = False
            Else
                _do_not_use = CBool(tmp)
            End If
        End If

        If dict.TryGetValue("is_preferred_supplier", tmp) Then
            If tmp Is DBNull.Value Then
                _is_preferred_supplier = False
            Else
                _is_preferred_supplier = CBool(tmp)
            End If
        End If

        If dict.TryGetValue("has_stock", tmp) Then
            If tmp Is DBNull.Value Then
                _has_stock = False
            Else
                _has_stock = CBool(tmp)
            End If
        End If

        If dict.TryGetValue("last_purchased", tmp) Then
            If tmp Is DBNull.Value Then
                _last_purchased = Nothing
            Else
                _last_purchased = CType(tmp, Nullable(Of Date))
            End If
        End If

        If dict.TryGetValue("list_date", tmp) Then
            If tmp Is DBNull.Value Then
                _list_date = Nothing
            Else
                _list_date = CType(tmp, Nullable(Of Date))
            End If
        End If

        If dict.TryGetValue("list_price", tmp) Then
            If tmp Is DBNull.Value Then
                _list_price = Nothing
            Else
                _list_price = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("supplier_stcode", tmp) Then
            If tmp Is DBNull.Value Then
                _supplier_stcode = Nothing
            Else
                _supplier_stcode = CStr(tmp)
            End If
        End If

        ' A dictionary that holds only some of the supplier keys leaves the other supplier fields
        ' as an earlier load set them, so one row can end up mixing two suppliers.
        If dict.TryGetValue("supplierno", tmp) Then
            If tmp Is DBNull.Value Then
                _supplierno = Nothing
            Else
                _supplierno = CType(tmp, Nullable(Of Integer))
            End If
        End If

        If dict.TryGetValue("supp_onhand", tmp) Then
            If tmp Is DBNull.Value Then
                _supp_onhand = Nothing
            Else
                _supp_onhand = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("supplier_count", tmp) Then
            If tmp Is DBNull.Value Then
                _supplier_count = Nothing
            Else
                _supplier_count = CType(tmp, Nullable(Of Integer))
            End If
        End If

        If dict.TryGetValue("is_trade_in", tmp) Then
            If tmp Is DBNull.Value Then
                _is_trade_in = False
            Else
                _is_trade_in = CBool(tmp)
            End If
        End If

        If dict.TryGetValue("status", tmp) Then
            If tmp Is DBNull.Value Then
                _status = Nothing
            Else
                _status = CStr(tmp)
            End If
        End If

        If dict.TryGetValue("stock_longdescription", tmp) Then
            If tmp Is DBNull.Value Then
                _stock_longdescription = Nothing
            Else
                _stock_longdescription = CStr(tmp)
            End If
        End If

        If dict.TryGetValue("binname", tmp) Then
            If tmp Is DBNull.Value Then
                _binname = Nothing
            Else
                _binname = CStr(tmp)
            End If
        End If

        If dict.TryGetValue("warehousename", tmp) Then
            If tmp Is DBNull.Value Then
                _warehousename = Nothing
            Else
                _warehousename = CStr(tmp)
            End If
        End If

        If dict.TryGetValue("purchaser_employeeno", tmp) Then
            If tmp Is DBNull.Value Then
                _purchaser_employeeno = Nothing
            Else
                _purchaser_employeeno = CType(tmp, Nullable(Of Integer))
            End If
        End If

        If dict.TryGetValue("purchaser_empcode", tmp) Then
            If tmp Is DBNull.Value Then
                _purchaser_empcode = Nothing
            Else
                _purchaser_empcode = CStr(tmp)
            End If
        End If

        If dict.TryGetValue("brand_name", tmp) Then
            If tmp Is DBNull.Value Then
                _brand_name = Nothing
            Else
                _brand_name = CStr(tmp)
            End If
        End If

        If dict.TryGetValue("model", tmp) Then
            If tmp Is DBNull.Value Then
                _model = Nothing
            Else
                _model = CStr(tmp)
            End If
        End If

        If dict.TryGetValue("stock_unreserved", tmp) Then
            If tmp Is DBNull.Value Then
                _stock_unreserved = Nothing
            Else
                ' Derived figures such as stock_unreserved are read from their own keys. None is
                ' recomputed from the quantity keys loaded nearby.
                _stock_unreserved = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("costext", tmp) Then
            If tmp Is DBNull.Value Then
                _costext = Nothing
            Else
                _costext = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("maxlevel_min_available", tmp) Then
            If tmp Is DBNull.Value Then
                _maxlevel_min_available = Nothing
            Else
                _maxlevel_min_available = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("maxlevelminavailableminonorder", tmp) Then
            If tmp Is DBNull.Value Then
                _maxlevelminavailableminonorder = Nothing
            Else
                _maxlevelminavailableminonorder = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("turnover_ratio", tmp) Then
            If tmp Is DBNull.Value Then
                _turnover_ratio = Nothing
            Else
                _turnover_ratio = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("total", tmp) Then
            If tmp Is DBNull.Value Then
                _total = Nothing
            Else
                _total = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("instock_plus_onorder", tmp) Then
            If tmp Is DBNull.Value Then
                _instock_plus_onorder = Nothing
            Else
                _instock_plus_onorder = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("a_quantity_on_hand", tmp) Then
            If tmp Is DBNull.Value Then
                _a_quantity_on_hand = Nothing
            Else
                ' The a_ keys load like any other Decimal, so a dictionary can give these fields
                ' values the query never produces.
                _a_quantity_on_hand = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("a_quantity_reserved", tmp) Then
            If tmp Is DBNull.Value Then
                _a_quantity_reserved = Nothing
            Else
                _a_quantity_reserved = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("a_quantity_available", tmp) Then
            If tmp Is DBNull.Value Then
                _a_quantity_available = Nothing
            Else
                _a_quantity_available = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("a_quantity_order", tmp) Then
            If tmp Is DBNull.Value Then
                _a_quantity_order = Nothing
            Else
                _a_quantity_order = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("a_sales_avg", tmp) Then
            If tmp Is DBNull.Value Then
                _a_sales_avg = Nothing
            Else
                _a_sales_avg = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("a_reorderlevel", tmp) Then
            If tmp Is DBNull.Value Then
                _a_reorderlevel = Nothing
            Else
                _a_reorderlevel = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("a_maxlevel", tmp) Then
            If tmp Is DBNull.Value Then
                _a_maxlevel = Nothing
            Else
                _a_maxlevel = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("a_minlevel", tmp) Then
            If tmp Is DBNull.Value Then
                _a_minlevel = Nothing
            Else
                _a_minlevel = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("a_maxlevel_suggested", tmp) Then
            If tmp Is DBNull.Value Then
                _a_maxlevel_suggested = Nothing
            Else
                _a_maxlevel_suggested = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("a_minlevel_suggested", tmp) Then
            If tmp Is DBNull.Value Then
                _a_minlevel_suggested = Nothing
            Else
                _a_minlevel_suggested = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("a_order_suggested_static", tmp) Then
            If tmp Is DBNull.Value Then
                _a_order_suggested_static = Nothing
            Else
                _a_order_suggested_static = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("a_order_suggested_regression", tmp) Then
            If tmp Is DBNull.Value Then
                _a_order_suggested_regression = Nothing
            Else
                _a_order_suggested_regression = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("a_quantity_on_order", tmp) Then
            If tmp Is DBNull.Value Then
                _a_quantity_on_order = Nothing
            Else
                _a_quantity_on_order = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("a_stock_shortage", tmp) Then
            If tmp Is DBNull.Value Then
                _a_stock_shortage = Nothing
            Else
                _a_stock_shortage = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("a_confirmed_demand", tmp) Then
            If tmp Is DBNull.Value Then
                _a_confirmed_demand = Nothing
            Else
                _a_confirmed_demand = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("a_growth", tmp) Then
            If tmp Is DBNull.Value Then
                _a_growth = Nothing
            Else
                _a_growth = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("a_accuracy", tmp) Then
            If tmp Is DBNull.Value Then
                _a_accuracy = Nothing
            Else
                _a_accuracy = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("a_prediction_next_month_sales", tmp) Then
            If tmp Is DBNull.Value Then
                _a_prediction_next_month_sales = Nothing
            Else
                _a_prediction_next_month_sales = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("a_prediction_next_manufact", tmp) Then
            If tmp Is DBNull.Value Then
                _a_prediction_next_manufact = Nothing
            Else
                _a_prediction_next_manufact = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("a_manufact_needed_conf_demand", tmp) Then
            If tmp Is DBNull.Value Then
                _a_manufact_needed_conf_demand = Nothing
            Else
                _a_manufact_needed_conf_demand = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("a_sales_forperiod", tmp) Then
            If tmp Is DBNull.Value Then
                _a_sales_forperiod = Nothing
            Else
                _a_sales_forperiod = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("s_quantity_order", tmp) Then
            If tmp Is DBNull.Value Then
                _s_quantity_order = Nothing
            Else
                _s_quantity_order = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("m_quantity_on_hand", tmp) Then
            If tmp Is DBNull.Value Then
                _m_quantity_on_hand = Nothing
            Else
                _m_quantity_on_hand = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("m_quantity_reserved", tmp) Then
            If tmp Is DBNull.Value Then
                _m_quantity_reserved = Nothing
            Else
                _m_quantity_reserved = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("m_quantity_available", tmp) Then
            If tmp Is DBNull.Value Then
                _m_quantity_available = Nothing
            Else
                _m_quantity_available = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("m_quantity_order", tmp) Then
            If tmp Is DBNull.Value Then
                _m_quantity_order = Nothing
            Else
                _m_quantity_order = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("m_sales_avg", tmp) Then
            If tmp Is DBNull.Value Then
                _m_sales_avg = Nothing
            Else
                _m_sales_avg = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("m_reorderlevel", tmp) Then
            If tmp Is DBNull.Value Then
                _m_reorderlevel = Nothing
            Else
                _m_reorderlevel = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("m_maxlevel", tmp) Then
            If tmp Is DBNull.Value Then
                _m_maxlevel = Nothing
            Else
                _m_maxlevel = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("m_minlevel", tmp) Then
            If tmp Is DBNull.Value Then
                _m_minlevel = Nothing
            Else
                _m_minlevel = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("m_minlevel_suggested", tmp) Then
            If tmp Is DBNull.Value Then
                _m_minlevel_suggested = Nothing
            Else
                _m_minlevel_suggested = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("m_maxlevel_suggested", tmp) Then
            If tmp Is DBNull.Value Then
                _m_maxlevel_suggested = Nothing
            Else
                _m_maxlevel_suggested = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("m_order_suggested_regression", tmp) Then
            If tmp Is DBNull.Value Then
                _m_order_suggested_regression = Nothing
            Else
                _m_order_suggested_regression = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("m_order_suggested_static", tmp) Then
            If tmp Is DBNull.Value Then
                _m_order_suggested_static = Nothing
            Else
                _m_order_suggested_static = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("m_quantity_on_order", tmp) Then
            If tmp Is DBNull.Value Then
                _m_quantity_on_order = Nothing
            Else
                _m_quantity_on_order = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("m_stock_shortage", tmp) Then
            If tmp Is DBNull.Value Then
                _m_stock_shortage = Nothing
            Else
                _m_stock_shortage = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("m_confirmed_demand", tmp) Then
            If tmp Is DBNull.Value Then
                _m_confirmed_demand = Nothing
            Else
                _m_confirmed_demand = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("m_growth", tmp) Then
            If tmp Is DBNull.Value Then
                _m_growth = Nothing
            Else
                _m_growth = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("m_accuracy", tmp) Then
            If tmp Is DBNull.Value Then
                _m_accuracy = Nothing
            Else
                ' Converted to Nullable(Of Integer), not Decimal, to match the field type.
                _m_accuracy = CType(tmp, Nullable(Of Integer))
            End If
        End If

        If dict.TryGetValue("m_prediction_next_month_sales", tmp) Then
            If tmp Is DBNull.Value Then
                _m_prediction_next_month_sales = Nothing
            Else
                _m_prediction_next_month_sales = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("m_prediction_next_manufact", tmp) Then
            If tmp Is DBNull.Value Then
                _m_prediction_next_manufact = Nothing
            Else
                _m_prediction_next_manufact = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("m_manufact_needed_conf_demand", tmp) Then
            If tmp Is DBNull.Value Then
                _m_manufact_needed_conf_demand = Nothing
            Else
                _m_manufact_needed_conf_demand = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("wh_quantity_on_hand", tmp) Then
            If tmp Is DBNull.Value Then
                _wh_quantity_on_hand = Nothing
            Else
                _wh_quantity_on_hand = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("wh_quantity_reserved", tmp) Then
            If tmp Is DBNull.Value Then
                _wh_quantity_reserved = Nothing
            Else
                _wh_quantity_reserved = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("wh_quantity_available", tmp) Then
            If tmp Is DBNull.Value Then
                _wh_quantity_available = Nothing
            Else
                _wh_quantity_available = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("wh_quantity_order", tmp) Then
            If tmp Is DBNull.Value Then
                _wh_quantity_order = Nothing
            Else
                _wh_quantity_order = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("wh_sales_avg", tmp) Then
            If tmp Is DBNull.Value Then
                _wh_sales_avg = Nothing
            Else
                _wh_sales_avg = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("wh_reorderlevel", tmp) Then
            If tmp Is DBNull.Value Then
                _wh_reorderlevel = Nothing
            Else
                _wh_reorderlevel = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("wh_maxlevel", tmp) Then
            If tmp Is DBNull.Value Then
                _wh_maxlevel = Nothing
            Else
                _wh_maxlevel = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("wh_minlevel", tmp) Then
            If tmp Is DBNull.Value Then
                _wh_minlevel = Nothing
            Else
                _wh_minlevel = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("wh_maxlevel_suggested", tmp) Then
            If tmp Is DBNull.Value Then
                _wh_maxlevel_suggested = Nothing
            Else
                _wh_maxlevel_suggested = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("wh_minlevel_suggested", tmp) Then
            If tmp Is DBNull.Value Then
                _wh_minlevel_suggested = Nothing
            Else
                _wh_minlevel_suggested = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("wh_order_suggested_static", tmp) Then
            If tmp Is DBNull.Value Then
                _wh_order_suggested_static = Nothing
            Else
                _wh_order_suggested_static = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("wh_order_suggested_regression", tmp) Then
            If tmp Is DBNull.Value Then
                _wh_order_suggested_regression = Nothing
            Else
                _wh_order_suggested_regression = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("wh_quantity_on_order", tmp) Then
            If tmp Is DBNull.Value Then
                _wh_quantity_on_order = Nothing
            Else
                _wh_quantity_on_order = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("wh_confirmed_demand", tmp) Then
            If tmp Is DBNull.Value Then
                _wh_confirmed_demand = Nothing
            Else
                _wh_confirmed_demand = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("wh_growth", tmp) Then
            If tmp Is DBNull.Value Then
                _wh_growth = Nothing
            Else
                _wh_growth = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("wh_accuracy", tmp) Then
            If tmp Is DBNull.Value Then
                _wh_accuracy = Nothing
            Else
                ' CDec keeps a fraction here, for example 0.85, unlike the integer conversion used
                ' for m_accuracy.
                _wh_accuracy = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("wh_prediction_next_month_sales", tmp) Then
            If tmp Is DBNull.Value Then
                _wh_prediction_next_month_sales = Nothing
            Else
                _wh_prediction_next_month_sales = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("wh_prediction_next_manufact", tmp) Then
            If tmp Is DBNull.Value Then
                _wh_prediction_next_manufact = Nothing
            Else
                _wh_prediction_next_manufact = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("wh_manufact_needed_conf_demand", tmp) Then
            If tmp Is DBNull.Value Then
                _wh_manufact_needed_conf_demand = Nothing
            Else
                _wh_manufact_needed_conf_demand = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("warehouseno", tmp) Then
            If tmp Is DBNull.Value Then
                _warehouseno = Nothing
            Else
                _warehouseno = CType(tmp, Nullable(Of Integer))
            End If
        End If

        If dict.TryGetValue("last_purchase_cost", tmp) Then
            If tmp Is DBNull.Value Then
                _last_purchase_cost = Nothing
            Else
                _last_purchase_cost = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("defaultwarehouse", tmp) Then
            If tmp Is DBNull.Value Then
                _defaultwarehouse = Nothing
            Else
                _defaultwarehouse = CStr(tmp)
            End If
        End If

        If dict.TryGetValue("nsiitem", tmp) Then
            If tmp Is DBNull.Value Then
                _nsiitem = False
            Else
                _nsiitem = CBool(tmp)
            End If
        End If

        If dict.TryGetValue("serviceitem", tmp) Then
            If tmp Is DBNull.Value Then
                _serviceitem = False
            Else
                ' A True read here is kept, even though rows returned by the query never carry
                ' one.
                _serviceitem = CBool(tmp)
            End If
        End If

        If dict.TryGetValue("bom", tmp) Then
            If tmp Is DBNull.Value Then
                _bom = False
            Else
                _bom = CBool(tmp)
            End If
        End If

        If dict.TryGetValue("date_first_bought", tmp) Then
            If tmp Is DBNull.Value Then
                _date_first_bought = Nothing
            Else
                _date_first_bought = CType(tmp, Nullable(Of Date))
            End If
        End If

        If dict.TryGetValue("dayssincefirstpurchase", tmp) Then
            If tmp Is DBNull.Value Then
                _dayssincefirstpurchase = Nothing
            Else
                _dayssincefirstpurchase = CType(tmp, Nullable(Of Integer))
            End If
        End If

        If dict.TryGetValue("volumetric_mass", tmp) Then
            If tmp Is DBNull.Value Then
                _volumetric_mass = Nothing
            Else
                _volumetric_mass = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("mass_kg", tmp) Then
            If tmp Is DBNull.Value Then
                _mass_kg = Nothing
            Else
                _mass_kg = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("price_includes_shipping", tmp) Then
            If tmp Is DBNull.Value Then
                _price_includes_shipping = False
            Else
                _price_includes_shipping = CBool(tmp)
            End If
        End If

        If dict.TryGetValue("recommended_price", tmp) Then
            If tmp Is DBNull.Value Then
                _recommended_price = Nothing
            Else
                _recommended_price = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("reference_price", tmp) Then
            If tmp Is DBNull.Value Then
                _reference_price = Nothing
            Else
                _reference_price = CDec(tmp)
            End If
        End If

        If dict.TryGetValue("componentof", tmp) Then
            If tmp Is DBNull.Value Then
                _componentof = Nothing
            Else
                _componentof = CStr(tmp)
            End If
        End If

        If dict.TryGetValue("is_component", tmp) Then
            If tmp Is DBNull.Value Then
                _is_component = False
            Else
                ' is_component is read from its own key rather than derived from componentof, so a
                ' dictionary can set the two out of step.
                _is_component = CBool(tmp)
            End If
        End If

        If dict.TryGetValue("is_web", tmp) Then
            If tmp Is DBNull.Value Then
                _is_web = False
            Else
                _is_web = CBool(tmp)
            End If
        End If

        If dict.TryGetValue("custom_bool_3", tmp) Then
            If tmp Is DBNull.Value Then
                _custom_bool_3 = False
            Else
                ' After the last key the method ends with no notification and no validation. The
                ' fields hold exactly what the dictionary gave, after conversion.
                _custom_bool_3 = CBool(tmp)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes all 146 fields under their lower-case names, mirroring _FromDictionary. Passing the
    ''' result back to _FromDictionary restores the same values. An empty nullable or a Nothing
    ''' string is stored as Nothing, never as DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)

        ' The capacity 146 equals the number of entries written below, so the dictionary never has
        ' to grow while it is filled.
        Dim dict As New Dictionary(Of String, Object)(146)

        ' Keys are typed out separately in each method. Renaming a key here without the same
        ' change in _FromDictionary would drop that field from the round trip, because TryGetValue
        ' would then find nothing.
        dict("selected") = _selected
        ' A Nothing string is stored under its key as Nothing, so the key is present even when its
        ' value is empty.
        dict("barcode") = _barcode
        ' A Nullable(Of Date) boxes to its Date when it has a value and to Nothing when it is
        ' empty. Readers of this dictionary therefore see either a Date or Nothing, never a
        ' Nullable wrapper.
        dict("datebought") = _datebought
        ' The Date keeps its time of day and its Kind; nothing here cuts it down to a date alone.
        dict("datesold") = _datesold
        dict("date_added") = _date_added
        dict("description1") = _description1
        dict("stockgroup") = _stockgroup
        ' Decimal fields are written as they are, so a value that was loaded from a NULL column
        ' appears here as 0.
        dict("rmonths") = _rmonths
        dict("crcode") = _crcode
        dict("nametrading") = _nametrading
        dict("stcode") = _stcode
        ' Written as stored. costext below is not recomputed from this value.
        dict("avecopr") = _avecopr
        dict("isactive") = _isactive
        dict("is_discontinued") = _is_discontinued
        dict("pr10_exc") = _pr10_exc
        dict("unitmain_name") = _unitmain_name
        dict("unitmain_no") = _unitmain_no
        dict("unitbuy_name") = _unitbuy_name
        dict("unitbuy_no") = _unitbuy_no
        dict("unitbuy_qty") = _unitbuy_qty
        dict("stockno") = _stockno
        dict("dayssincesold") = _dayssincesold
        dict("dayssincebought") = _dayssincebought
        dict("daysbetweenboughtsold") = _daysbetweenboughtsold
        dict("root_display_text") = _root_display_text
        dict("valuationmethod") = _valuationmethod
        dict("pricing_method") = _pricing_method
        dict("reorderqtymanual") = _reorderqtymanual
        dict("minorderqty") = _minorderqty
        dict("creditorno") = _creditorno
        dict("seasonalitem") = _seasonalitem
        dict("pricelist1") = _pricelist1
        dict("pricelist2") = _pricelist2
        dict("pricelist3") = _pricelist3
        dict("pricelist4") = _pricelist4
        dict("pricelist5") = _pricelist5
        dict("pricelist6") = _pricelist6
        dict("pricelist7") = _pricelist7
        dict("pricelist8") = _pricelist8
        dict("pricelist9") = _pricelist9
        dict("pricelist10") = _pricelist10
        dict("haspic") = _haspic
        dict("do_not_use") = _do_not_use
        dict("is_preferred_supplier") = _is_preferred_supplier
        dict("has_stock") = _has_stock
        dict("last_purchased") = _last_purchased
        dict("list_date") = _list_date
        ' A boxed Decimal keeps its scale, so a list price read as 4.50 is stored as 4.50, not
        ' 4.5.
        dict("list_price") = _list_price
        dict("supplier_stcode") = _supplier_stcode
        dict("supplierno") = _supplierno
        dict("supp_onhand") = _supp_onhand
        ' Written as a boxed Integer or as Nothing, like the other nullable integers.
        dict("supplier_count") = _supplier_count
        dict("is_trade_in") = _is_trade_in
        dict("status") = _status
        dict("stock_longdescription") = _stock_longdescription
        dict("binname") = _binname
        dict("warehousename") = _warehousename
        dict("purchaser_employeeno") = _purchaser_employeeno
        dict("purchaser_empcode") = _purchaser_empcode
        dict("brand_name") = _brand_name
        dict("model") = _model
        ' Written as held, even if the quantities it was derived from have been edited since the
        ' load.
        dict("stock_unreserved") = _stock_unreserved
        dict("costext") = _costext
        dict("maxlevel_min_available") = _maxlevel_min_available
        dict("maxlevelminavailableminonorder") = _maxlevelminavailableminonorder
        dict("turnover_ratio") = _turnover_ratio
        ' total goes in as held; the dictionary does not multiply s_quantity_order by list_price.
        dict("total") = _total
        dict("instock_plus_onorder") = _instock_plus_onorder
        ' The a_ entries are written like any other Decimal, and hold 0 after a plain database
        ' load.
        dict("a_quantity_on_hand") = _a_quantity_on_hand
        dict("a_quantity_reserved") = _a_quantity_reserved
        dict("a_quantity_available") = _a_quantity_available
        dict("a_quantity_order") = _a_quantity_order
        dict("a_sales_avg") = _a_sales_avg
        dict("a_reorderlevel") = _a_reorderlevel
        dict("a_maxlevel") = _a_maxlevel
        dict("a_minlevel") = _a_minlevel
        dict("a_maxlevel_suggested") = _a_maxlevel_suggested
        dict("a_minlevel_suggested") = _a_minlevel_suggested
        dict("a_order_suggested_static") = _a_order_suggested_static
        dict("a_order_suggested_regression") = _a_order_suggested_regression
        dict("a_quantity_on_order") = _a_quantity_on_order
        dict("a_stock_shortage") = _a_stock_shortage
        dict("a_confirmed_demand") = _a_confirmed_demand
        dict("a_growth") = _a_growth
        dict("a_accuracy") = _a_accuracy
        dict("a_prediction_next_month_sales") = _a_prediction_next_month_sales
        dict("a_prediction_next_manufact") = _a_prediction_next_manufact
        dict("a_manufact_needed_conf_demand") = _a_manufact_needed_conf_demand
        dict("a_sales_forperiod") = _a_sales_forperiod
        dict("s_quantity_order") = _s_quantity_order
        dict("m_quantity_on_hand") = _m_quantity_on_hand
        dict("m_quantity_reserved") = _m_quantity_reserved
        dict("m_quantity_available") = _m_quantity_available
        dict("m_quantity_order") = _m_quantity_order
        dict("m_sales_avg") = _m_sales_avg
        dict("m_reorderlevel") = _m_reorderlevel
        dict("m_maxlevel") = _m_maxlevel
        dict("m_minlevel") = _m_minlevel
        dict("m_minlevel_suggested") = _m_minlevel_suggested
        dict("m_maxlevel_suggested") = _m_maxlevel_suggested
        dict("m_order_suggested_regression") = _m_order_suggested_regression
        dict("m_order_suggested_static") = _m_order_suggested_static
        dict("m_quantity_on_order") = _m_quantity_on_order
        dict("m_stock_shortage") = _m_stock_shortage
        dict("m_confirmed_demand") = _m_confirmed_demand
        dict("m_growth") = _m_growth
        ' _m_accuracy is written as a boxed Integer or Nothing, not as a Decimal like its m_
        ' neighbours. A reader that expects a Decimal under every m_ key gets a different type
        ' here.
        dict("m_accuracy") = _m_accuracy
        dict("m_prediction_next_month_sales") = _m_prediction_next_month_sales
        dict("m_prediction_next_manufact") = _m_prediction_next_manufact
        dict("m_manufact_needed_conf_demand") = _m_manufact_needed_conf_demand
        dict("wh_quantity_on_hand") = _wh_quantity_on_hand
        dict("wh_quantity_reserved") = _wh_quantity_reserved
        dict("wh_quantity_available") = _wh_quantity_available
        dict("wh_quantity_order") = _wh_quantity_order
        dict("wh_sales_avg") = _wh_sales_avg
        dict("wh_reorderlevel") = _wh_reorderlevel
        dict("wh_maxlevel") = _wh_maxlevel
        dict("wh_minlevel") = _wh_minlevel
        dict("wh_maxlevel_suggested") = _wh_maxlevel_suggested
        dict("wh_minlevel_suggested") = _wh_minlevel_suggested
        dict("wh_order_suggested_static") = _wh_order_suggested_static
        dict("wh_order_suggested_regression") = _wh_order_suggested_regression
        dict("wh_quantity_on_order") = _wh_quantity_on_order
        dict("wh_confirmed_demand") = _wh_confirmed_demand
        dict("wh_growth") = _wh_growth
        dict("wh_accuracy") = _wh_accuracy
        dict("wh_prediction_next_month_sales") = _wh_prediction_next_month_sales
        dict("wh_prediction_next_manufact") = _wh_prediction_next_manufact
        dict("wh_manufact_needed_conf_demand") = _wh_manufact_needed_conf_demand
        dict("warehouseno") = _warehouseno
        dict("last_purchase_cost") = _last_purchase_cost
        dict("defaultwarehouse") = _defaultwarehouse
        dict("nsiitem") = _nsiitem
        dict("serviceitem") = _serviceitem
        dict("bom") = _bom
        dict("date_first_bought") = _date_first_bought
        dict("dayssincefirstpurchase") = _dayssincefirstpurchase
        dict("volumetric_mass") = _volumetric_mass
        dict("mass_kg") = _mass_kg
        dict("price_includes_shipping") = _price_includes_shipping
        dict("recommended_price") = _recommended_price
        dict("reference_price") = _reference_price
        ' componentof and is_component are written separately, so a mismatch set through the
        ' properties passes into the dictionary unchanged.
        dict("componentof") = _componentof
        dict("is_component") = _is_component
        dict("is_web") = _is_web
        dict("custom_bool_3") = _custom_bool_3

        ' Each call returns a new dictionary, and changing its entries does not reach the fields.
        Return dict

    End Function

    ''' <summary>
    ''' Maps each column name to its field type, using the same 146 names as the other methods. A
    ''' Nullable type marks a column that can stay empty; Decimal and Boolean columns turn NULL into
    ''' 0 or False. A new dictionary is built on every call.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)

        ' The capacity matches the 146 entries added below.
        Dim dict As New Dictionary(Of String, Type)(146)

        ' selected is listed as Boolean although the query produces it as the literal 0. Each
        ' entry describes the field type, not the SQL expression.
        dict("selected") = GetType(Boolean)
        dict("barcode") = GetType(String)
        ' Listed as Nullable(Of Date), while _ToDictionary's value under the same key is a boxed
        ' Date or Nothing, because a nullable boxes to its underlying type.
        dict("datebought") = GetType(Nullable(Of Date))
        dict("datesold") = GetType(Nullable(Of Date))
        dict("date_added") = GetType(Nullable(Of Date))
        dict("description1") = GetType(String)
        dict("stockgroup") = GetType(String)
        ' rmonths maps to Decimal, the type _FromSQLReader reads with GetDecimal.
        dict("rmonths") = GetType(Decimal)
        dict("crcode") = GetType(String)
        dict("nametrading") = GetType(String)
        dict("stcode") = GetType(String)
        dict("avecopr") = GetType(Decimal)
        dict("isactive") = GetType(Boolean)
        dict("is_discontinued") = GetType(Boolean)
        dict("pr10_exc") = GetType(Decimal)
        dict("unitmain_name") = GetType(String)
        ' The unit numbers are nullable integers because the left joins to STOCK_UNIT_PRICE can
        ' leave them NULL.
        dict("unitmain_no") = GetType(Nullable(Of Integer))
        dict("unitbuy_name") = GetType(String)
        dict("unitbuy_no") = GetType(Nullable(Of Integer))
        dict("unitbuy_qty") = GetType(Decimal)
        dict("stockno") = GetType(Nullable(Of Integer))
        ' The three day counts are nullable integers because the query's iif yields NULL for a
        ' missing or year-1 date.
        dict("dayssincesold") = GetType(Nullable(Of Integer))
        dict("dayssincebought") = GetType(Nullable(Of Integer))
        dict("daysbetweenboughtsold") = GetType(Nullable(Of Integer))
        dict("root_display_text") = GetType(String)
        dict("valuationmethod") = GetType(String)
        dict("pricing_method") = GetType(String)
        dict("reorderqtymanual") = GetType(Decimal)
        dict("minorderqty") = GetType(Decimal)
        dict("creditorno") = GetType(Nullable(Of Integer))
        dict("seasonalitem") = GetType(Boolean)
        dict("pricelist1") = GetType(Boolean)
        dict("pricelist2") = GetType(Boolean)
        dict("pricelist3") = GetType(Boolean)
        dict("pricelist4") = GetType(Boolean)
        dict("pricelist5") = GetType(Boolean)
        dict("pricelist6") = GetType(Boolean)
        dict("pricelist7") = GetType(Boolean)
        dict("pricelist8") = GetType(Boolean)
        dict("pricelist9") = GetType(Boolean)
        dict("pricelist10") = GetType(Boolean)
        dict("haspic") = GetType(Boolean)
        dict("do_not_use") = GetType(Boolean)
        dict("is_preferred_supplier") = GetType(Boolean)
        dict("has_stock") = GetType(Boolean)
        dict("last_purchased") = GetType(Nullable(Of Date))
        dict("list_date") = GetType(Nullable(Of Date))
        dict("list_price") = GetType(Decimal)
        dict("supplier_stcode") = GetType(String)
        dict("supplierno") = GetType(Nullable(Of Integer))
        dict("supp_onhand") = GetType(Decimal)
        ' supplier_count is nullable although its count(*) subquery cannot yield NULL.
        dict("supplier_count") = GetType(Nullable(Of Integer))
        dict("is_trade_in") = GetType(Boolean)
        dict("status") = GetType(String)
        dict("stock_longdescription") = GetType(String)
        dict("binname") = GetType(String)
        dict("warehousename") = GetType(String)
        dict("purchaser_employeeno") = GetType(Nullable(Of Integer))
        dict("purchaser_empcode") = GetType(String)
        dict("brand_name") = GetType(String)
        dict("model") = GetType(String)
        dict("stock_unreserved") = GetType(Decimal)
        ' The query computes costext, turnover_ratio, total and volumetric_mass in double
        ' precision, yet all four are listed as Decimal here.
        dict("costext") = GetType(Decimal)
        dict("maxlevel_min_available") = GetType(Decimal)
        dict("maxlevelminavailableminonorder") = GetType(Decimal)
        dict("turnover_ratio") = GetType(Decimal)
        dict("total") = GetType(Decimal)
        dict("instock_plus_onorder") = GetType(Decimal)
        ' Every a_ entry is Decimal, matching its field, though the query supplies the integer
        ' literal 0 for each.
        dict("a_quantity_on_hand") = GetType(Decimal)
        dict("a_quantity_reserved") = GetType(Decimal)
        dict("a_quantity_available") = GetType(Decimal)
        dict("a_quantity_order") = GetType(Decimal)
        dict("a_sales_avg") = GetType(Decimal)
        dict("a_reorderlevel") = GetType(Decimal)
        dict("a_maxlevel") = GetType(Decimal)
        dict("a_minlevel") = GetType(Decimal)
        dict("a_maxlevel_suggested") = GetType(Decimal)
        dict("a_minlevel_suggested") = GetType(Decimal)
        dict("a_order_suggested_static") = GetType(Decimal)
        dict("a_order_suggested_regression") = GetType(Decimal)
        dict("a_quantity_on_order") = GetType(Decimal)
        dict("a_stock_shortage") = GetType(Decimal)
        dict("a_confirmed_demand") = GetType(Decimal)
        dict("a_growth") = GetType(Decimal)
        dict("a_accuracy") = GetType(Decimal)
        dict("a_prediction_next_month_sales") = GetType(Decimal)
        dict("a_prediction_next_manufact") = GetType(Decimal)
        dict("a_manufact_needed_conf_demand") = GetType(Decimal)
        dict("a_sales_forperiod") = GetType(Decimal)
        dict("s_quantity_order") = GetType(Decimal)
        dict("m_quantity_on_hand") = GetType(Decimal)
        dict("m_quantity_reserved") = GetType(Decimal)
        dict("m_quantity_available") = GetType(Decimal)
        dict("m_quantity_order") = GetType(Decimal)
        dict("m_sales_avg") = GetType(Decimal)
        dict("m_reorderlevel") = GetType(Decimal)
        dict("m_maxlevel") = GetType(Decimal)
        dict("m_minlevel") = GetType(Decimal)
        dict("m_minlevel_suggested") = GetType(Decimal)
        dict("m_maxlevel_suggested") = GetType(Decimal)
        dict("m_order_suggested_regression") = GetType(Decimal)
        dict("m_order_suggested_static") = GetType(Decimal)
        dict("m_quantity_on_order") = GetType(Decimal)
        dict("m_stock_shortage") = GetType(Decimal)
        dict("m_confirmed_demand") = GetType(Decimal)
        dict("m_growth") = GetType(Decimal)
        ' Listed as Nullable(Of Integer), in step with the field, the dictionary conversion and
        ' the reader's GetInt32.
        dict("m_accuracy") = GetType(Nullable(Of Integer))
        dict("m_prediction_next_month_sales") = GetType(Decimal)
        dict("m_prediction_next_manufact") = GetType(Decimal)
        dict("m_manufact_needed_conf_demand") = GetType(Decimal)
        dict("wh_quantity_on_hand") = GetType(Decimal)
        dict("wh_quantity_reserved") = GetType(Decimal)
        dict("wh_quantity_available") = GetType(Decimal)
        dict("wh_quantity_order") = GetType(Decimal)
        dict("wh_sales_avg") = GetType(Decimal)
        dict("wh_reorderlevel") = GetType(Decimal)
        dict("wh_maxlevel") = GetType(Decimal)
        dict("wh_minlevel") = GetType(Decimal)
        dict("wh_maxlevel_suggested") = GetType(Decimal)
        dict("wh_minlevel_suggested") = GetType(Decimal)
        dict("wh_order_suggested_static") = GetType(Decimal)
        dict("wh_order_suggested_regression") = GetType(Decimal)
        dict("wh_quantity_on_order") = GetType(Decimal)
        dict("wh_confirmed_demand") = GetType(Decimal)
        dict("wh_growth") = GetType(Decimal)
        ' wh_accuracy maps to Decimal, while m_accuracy above maps to Nullable(Of Integer).
        dict("wh_accuracy") = GetType(Decimal)
        dict("wh_prediction_next_month_sales") = GetType(Decimal)
        dict("wh_prediction_next_manufact") = GetType(Decimal)
        dict("wh_manufact_needed_conf_demand") = GetType(Decimal)
        dict("warehouseno") = GetType(Nullable(Of Integer))
        dict("last_purchase_cost") = GetType(Decimal)
        dict("defaultwarehouse") = GetType(String)
        dict("nsiitem") = GetType(Boolean)
        ' serviceitem is still listed as Boolean, even though the query's WHERE clause fixes its
        ' value.
        dict("serviceitem") = GetType(Boolean)
        dict("bom") = GetType(Boolean)
        dict("date_first_bought") = GetType(Nullable(Of Date))
        dict("dayssincefirstpurchase") = GetType(Nullable(Of Integer))
        dict("volumetric_mass") = GetType(Decimal)
        dict("mass_kg") = GetType(Decimal)
        dict("price_includes_shipping") = GetType(Boolean)
        dict("recommended_price") = GetType(Decimal)
        dict("reference_price") = GetType(Decimal)
        dict("componentof") = GetType(String)
        ' is_component is Boolean, although the query builds it with iif as 0 or 1.
        dict("is_component") = GetType(Boolean)
        dict("is_web") = GetType(Boolean)
        dict("custom_bool_3") = GetType(Boolean)

        Return dict

    End Function

#End Region

#Region "SQL Persistence Methods"

    ''' <summary>
    ''' Reads the current record of reader into the fields. colidx maps column names to ordinals,
    ''' and every lookup here uses a lower-case key. The query's mixed-case aliases are StockGroup,
    ''' DaysSinceSold, DaysSinceBought, DaysBetweenBoughtSold, MinOrderQty, BinName, WarehouseName,
    ''' CostExt, STOCK_UNRESERVED, Total, DaysSinceFirstPurchase and Volumetric_Mass. They reach
    ''' their fields only when colidx holds lower-cased names or compares names without regard to
    ''' case.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))

        ' ordinal is reused for every column. Each TryGetValue sets it, and it is read only when
        ' that lookup succeeded.
        Dim ordinal As Integer = 0

        ' A column missing from colidx is skipped, and its field keeps the value it had. Reading a
        ' narrower result set therefore leaves earlier values in place instead of clearing them.
        If colidx.TryGetValue("selected", ordinal) Then
            ' Each column is checked with IsDBNull before its typed getter, because the typed
            ' IDataReader getters are not meant for a NULL column. A NULL becomes False, 0 or
            ' Nothing, the same defaults as in _FromDictionary.
            If reader.IsDBNull(ordinal) Then
                _selected = False
            Else
                _selected = reader.GetBoolean(ordinal)
            End If
        End If

        If colidx.TryGetValue("barcode", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _barcode = Nothing
            Else
                ' Strings are stored exactly as the reader returns them, with no trimming and no
                ' change of case.
                _barcode = reader.GetString(ordinal)
            End If
        End If

        If colidx.TryGetValue("datebought", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _datebought = Nothing
            Else
                ' GetDateTime returns a Date, which is stored as a nullable with a value. Only a
                ' NULL column leaves the field empty.
                _datebought = reader.GetDateTime(ordinal)
            End If
        End If

        If colidx.TryGetValue("datesold", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _datesold = Nothing
            Else
                _datesold = reader.GetDateTime(ordinal)
            End If
        End If

        If colidx.TryGetValue("date_added", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _date_added = Nothing
            Else
                _date_added = reader.GetDateTime(ordinal)
            End If
        End If

        If colidx.TryGetValue("description1", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _description1 = Nothing
            Else
                _description1 = reader.GetString(ordinal)
            End If
        End If

        If colidx.TryGetValue("stockgroup", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _stockgroup = Nothing
            Else
                _stockgroup = reader.GetString(ordinal)
            End If
        End If

        If colidx.TryGetValue("rmonths", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                ' A NULL rmonths stores Nothing in a Decimal, which is 0.
                _rmonths = Nothing
            Else
                ' GetDecimal is used for every Decimal field. How a column of another numeric type
                ' converts is decided by the reader, not by this method.
                _rmonths = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("crcode", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _crcode = Nothing
            Else
                _crcode = reader.GetString(ordinal)
            End If
        End If

        If colidx.TryGetValue("nametrading", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _nametrading = Nothing
            Else
                _nametrading = reader.GetString(ordinal)
            End If
        End If

        If colidx.TryGetValue("stcode", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _stcode = Nothing
            Else
                _stcode = reader.GetString(ordinal)
            End If
        End If

        If colidx.TryGetValue("avecopr", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _avecopr = Nothing
            Else
                _avecopr = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("isactive", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _isactive = False
            Else
                _isactive = reader.GetBoolean(ordinal)
            End If
        End If

        If colidx.TryGetValue("is_discontinued", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _is_discontinued = False
            Else
                _is_discontinued = reader.GetBoolean(ordinal)
            End If
        End If

        If colidx.TryGetValue("pr10_exc", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _pr10_exc = Nothing
            Else
                _pr10_exc = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("unitmain_name", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _unitmain_name = Nothing
            Else
                _unitmain_name = reader.GetString(ordinal)
            End If
        End If

        If colidx.TryGetValue("unitmain_no", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _unitmain_no = Nothing
            Else
                ' GetInt32 reads a 32-bit integer into the nullable field.
                _unitmain_no = reader.GetInt32(ordinal)
            End If
        End If

        If colidx.TryGetValue("unitbuy_name", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _unitbuy_name = Nothing
            Else
                _unitbuy_name = reader.GetString(ordinal)
            End If
        End If

        If colidx.TryGetValue("unitbuy_no", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _unitbuy_no = Nothing
            Else
                _unitbuy_no = reader.GetInt32(ordinal)
            End If
        End If

        If colidx.TryGetValue("unitbuy_qty", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _unitbuy_qty = Nothing
            Else
                _unitbuy_qty = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("stockno", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _stockno = Nothing
            Else
                _stockno = reader.GetInt32(ordinal)
            End If
        End If

        If colidx.TryGetValue("dayssincesold", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _dayssincesold = Nothing
            Else
                ' The day-count columns are date differences from the query. GetInt32 stores them
                ' as whole numbers in the nullable fields.
                _dayssincesold = reader.GetInt32(ordinal)
            End If
        End If

        If colidx.TryGetValue("dayssincebought", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _dayssincebought = Nothing
            Else
                _dayssincebought = reader.GetInt32(ordinal)
            End If
        End If

        If colidx.TryGetValue("daysbetweenboughtsold", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _daysbetweenboughtsold = Nothing
            Else
                _daysbetweenboughtsold = reader.GetInt32(ordinal)
            End If
        End If

        If colidx.TryGetValue("root_display_text", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _root_display_text = Nothing
            Else
                _root_display_text = reader.GetString(ordinal)
            End If
        End If

        If colidx.TryGetValue("valuationmethod", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _valuationmethod = Nothing
            Else
                _valuationmethod = reader.GetString(ordinal)
            End If
        End If

        If colidx.TryGetValue("pricing_method", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _pricing_method = Nothing
            Else
                _pricing_method = reader.GetString(ordinal)
            End If
        End If

        If colidx.TryGetValue("reorderqtymanual", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _reorderqtymanual = Nothing
            Else
                _reorderqtymanual = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("minorderqty", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _minorderqty = Nothing
            Else
                _minorderqty = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("creditorno", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _creditorno = Nothing
            Else
                ' creditorno is read from CRMASTER's column, so it can be empty on a row where
                ' supplierno, read further down, has a number.
                _creditorno = reader.GetInt32(ordinal)
            End If
        End If

        If colidx.TryGetValue("seasonalitem", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _seasonalitem = False
            Else
                _seasonalitem = reader.GetBoolean(ordinal)
            End If
        End If

        If colidx.TryGetValue("pricelist1", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _pricelist1 = False
            Else
                _pricelist1 = reader.GetBoolean(ordinal)
            End If
        End If

        If colidx.TryGetValue("pricelist2", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _pricelist2 = False
            Else
                _pricelist2 = reader.GetBoolean(ordinal)
            End If
        End If

        If colidx.TryGetValue("pricelist3", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _pricelist3 = False
            Else
                _pricelist3 = reader.GetBoolean(ordinal)
            End If
        End If

        If colidx.TryGetValue("pricelist4", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _pricelist4 = False
            Else
                _pricelist4 = reader.GetBoolean(ordinal)
            End If
        End If

        If colidx.TryGetValue("pricelist5", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _pricelist5 = False
            Else
                _pricelist5 = reader.GetBoolean(ordinal)
            End If
        End If

        If colidx.TryGetValue("pricelist6", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _pricelist6 = False
            Else
                _pricelist6 = reader.GetBoolean(ordinal)
            End If
        End If

        If colidx.TryGetValue("pricelist7", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _pricelist7 = False
            Else
                _pricelist7 = reader.GetBoolean(ordinal)
            End If
        End If

        If colidx.TryGetValue("pricelist8", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _pricelist8 = False
            Else
                _pricelist8 = reader.GetBoolean(ordinal)
            End If
        End If

        If colidx.TryGetValue("pricelist9", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _pricelist9 = False
            Else
                _pricelist9 = reader.GetBoolean(ordinal)
            End If
        End If

        If colidx.TryGetValue("pricelist10", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _pricelist10 = False
            Else
                _pricelist10 = reader.GetBoolean(ordinal)
            End If
        End If

        If colidx.TryGetValue("haspic", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _haspic = False
            Else
                _haspic = reader.GetBoolean(ordinal)
            End If
        End If

        If colidx.TryGetValue("do_not_use", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _do_not_use = False
            Else
                _do_not_use = reader.GetBoolean(ordinal)
            End If
        End If

        If colidx.TryGetValue("is_preferred_supplier", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _is_preferred_supplier = False
            Else
                _is_preferred_supplier = reader.GetBoolean(ordinal)
            End If
        End If

        If colidx.TryGetValue("has_stock", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _has_stock = False
            Else
                _has_stock = reader.GetBoolean(ordinal)
            End If
        End If

        If colidx.TryGetValue("last_purchased", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _last_purchased = Nothing
            Else
                _last_purchased = reader.GetDateTime(ordinal)
            End If
        End If

        If colidx.TryGetValue("list_date", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _list_date = Nothing
            Else
                _list_date = reader.GetDateTime(ordinal)
            End If
        End If

        If colidx.TryGetValue("list_price", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _list_price = Nothing
            Else
                _list_price = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("supplier_stcode", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _supplier_stcode = Nothing
            Else
                _supplier_stcode = reader.GetString(ordinal)
            End If
        End If

        If colidx.TryGetValue("supplierno", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _supplierno = Nothing
            Else
                _supplierno = reader.GetInt32(ordinal)
            End If
        End If

        If colidx.TryGetValue("supp_onhand", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _supp_onhand = Nothing
            Else
                _supp_onhand = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("supplier_count", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _supplier_count = Nothing
            Else
                ' supplier_count comes from a count(*) subquery whose result is never NULL, so for
                ' rows of this query the IsDBNull branch is not taken.
                _supplier_count = reader.GetInt32(ordinal)
            End If
        End If

        If colidx.TryGetValue("is_trade_in", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _is_trade_in = False
            Else
                _is_trade_in = reader.GetBoolean(ordinal)
            End If
        End If

        If colidx.TryGetValue("status", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _status = Nothing
            Else
                _status = reader.GetString(ordinal)
            End If
        End If

        If colidx.TryGetValue("stock_longdescription", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _stock_longdescription = Nothing
            Else
                _stock_longdescription = reader.GetString(ordinal)
            End If
        End If

        If colidx.TryGetValue("binname", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _binname = Nothing
            Else
                _binname = reader.GetString(ordinal)
            End If
        End If

        If colidx.TryGetValue("warehousename", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _warehousename = Nothing
            Else
                _warehousename = reader.GetString(ordinal)
            End If
        End If

        If colidx.TryGetValue("purchaser_employeeno", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _purchaser_employeeno = Nothing
            Else
                _purchaser_employeeno = reader.GetInt32(ordinal)
            End If
        End If

        If colidx.TryGetValue("purchaser_empcode", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _purchaser_empcode = Nothing
            Else
                _purchaser_empcode = reader.GetString(ordinal)
            End If
        End If

        If colidx.TryGetValue("brand_name", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _brand_name = Nothing
            Else
                _brand_name = reader.GetString(ordinal)
            End If
        End If

        If colidx.TryGetValue("model", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _model = Nothing
            Else
                _model = reader.GetString(ordinal)
            End If
        End If

        If colidx.TryGetValue("stock_unreserved", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _stock_unreserved = Nothing
            Else
                ' STOCK_UNRESERVED is built with coalesce and is never NULL, so on rows of this
                ' query only the GetDecimal branch runs.
                _stock_unreserved = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("costext", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _costext = Nothing
            Else
                ' CostExt is a double-precision product in the query and is read here with
                ' GetDecimal into the Decimal field.
                _costext = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("maxlevel_min_available", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _maxlevel_min_available = Nothing
            Else
                _maxlevel_min_available = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("maxlevelminavailableminonorder", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _maxlevelminavailableminonorder = Nothing
            Else
                _maxlevelminavailableminonorder = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("turnover_ratio", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _turnover_ratio = Nothing
            Else
                _turnover_ratio = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("total", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _total = Nothing
            Else
                _total = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("instock_plus_onorder", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _instock_plus_onorder = Nothing
            Else
                _instock_plus_onorder = reader.GetDecimal(ordinal)
            End If
        End If

        ' Each a_ column is the literal 0, never NULL, so on rows of this query only the
        ' GetDecimal branch runs.
        If colidx.TryGetValue("a_quantity_on_hand", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _a_quantity_on_hand = Nothing
            Else
                _a_quantity_on_hand = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("a_quantity_reserved", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _a_quantity_reserved = Nothing
            Else
                _a_quantity_reserved = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("a_quantity_available", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _a_quantity_available = Nothing
            Else
                _a_quantity_available = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("a_quantity_order", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _a_quantity_order = Nothing
            Else
                _a_quantity_order = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("a_sales_avg", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _a_sales_avg = Nothing
            Else
                _a_sales_avg = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("a_reorderlevel", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _a_reorderlevel = Nothing
            Else
                _a_reorderlevel = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("a_maxlevel", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _a_maxlevel = Nothing
            Else
                _a_maxlevel = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("a_minlevel", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _a_minlevel = Nothing
            Else
                _a_minlevel = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("a_maxlevel_suggested", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _a_maxlevel_suggested = Nothing
            Else
                _a_maxlevel_suggested = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("a_minlevel_suggested", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _a_minlevel_suggested = Nothing
            Else
                _a_minlevel_suggested = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("a_order_suggested_static", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _a_order_suggested_static = Nothing
            Else
                _a_order_suggested_static = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("a_order_suggested_regression", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _a_order_suggested_regression = Nothing
            Else
                _a_order_suggested_regression = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("a_quantity_on_order", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _a_quantity_on_order = Nothing
            Else
                _a_quantity_on_order = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("a_stock_shortage", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _a_stock_shortage = Nothing
            Else
                _a_stock_shortage = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("a_confirmed_demand", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _a_confirmed_demand = Nothing
            Else
                _a_confirmed_demand = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("a_growth", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _a_growth = Nothing
            Else
                _a_growth = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("a_accuracy", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _a_accuracy = Nothing
            Else
                _a_accuracy = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("a_prediction_next_month_sales", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _a_prediction_next_month_sales = Nothing
            Else
                _a_prediction_next_month_sales = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("a_prediction_next_manufact", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _a_prediction_next_manufact = Nothing
            Else
                _a_prediction_next_manufact = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("a_manufact_needed_conf_demand", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _a_manufact_needed_conf_demand = Nothing
            Else
                _a_manufact_needed_conf_demand = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("a_sales_forperiod", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _a_sales_forperiod = Nothing
            Else
                _a_sales_forperiod = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("s_quantity_order", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _s_quantity_order = Nothing
            Else
                _s_quantity_order = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("m_quantity_on_hand", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _m_quantity_on_hand = Nothing
            Else
                _m_quantity_on_hand = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("m_quantity_reserved", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _m_quantity_reserved = Nothing
            Else
                _m_quantity_reserved = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("m_quantity_available", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _m_quantity_available = Nothing
            Else
                _m_quantity_available = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("m_quantity_order", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _m_quantity_order = Nothing
            Else
                _m_quantity_order = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("m_sales_avg", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _m_sales_avg = Nothing
            Else
                _m_sales_avg = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("m_reorderlevel", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _m_reorderlevel = Nothing
            Else
                _m_reorderlevel = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("m_maxlevel", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _m_maxlevel = Nothing
            Else
                _m_maxlevel = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("m_minlevel", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _m_minlevel = Nothing
            Else
                _m_minlevel = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("m_minlevel_suggested", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _m_minlevel_suggested = Nothing
            Else
                _m_minlevel_suggested = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("m_maxlevel_suggested", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _m_maxlevel_suggested = Nothing
            Else
                _m_maxlevel_suggested = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("m_order_suggested_regression", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _m_order_suggested_regression = Nothing
            Else
                _m_order_suggested_regression = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("m_order_suggested_static", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _m_order_suggested_static = Nothing
            Else
                _m_order_suggested_static = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("m_quantity_on_order", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _m_quantity_on_order = Nothing
            Else
                _m_quantity_on_order = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("m_stock_shortage", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _m_stock_shortage = Nothing
            Else
                _m_stock_shortage = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("m_confirmed_demand", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _m_confirmed_demand = Nothing
            Else
                _m_confirmed_demand = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("m_growth", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _m_growth = Nothing
            Else
                _m_growth = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("m_accuracy", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _m_accuracy = Nothing
            Else
                ' Read with GetInt32 to fit the Nullable(Of Integer) field; every other m_ column
                ' is read with GetDecimal.
                _m_accuracy = reader.GetInt32(ordinal)
            End If
        End If

        If colidx.TryGetValue("m_prediction_next_month_sales", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _m_prediction_next_month_sales = Nothing
            Else
                _m_prediction_next_month_sales = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("m_prediction_next_manufact", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _m_prediction_next_manufact = Nothing
            Else
                _m_prediction_next_manufact = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("m_manufact_needed_conf_demand", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _m_manufact_needed_conf_demand = Nothing
            Else
                _m_manufact_needed_conf_demand = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("wh_quantity_on_hand", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _wh_quantity_on_hand = Nothing
            Else
                ' The wh_ columns are NULL when the item has no level row, and each then loads as
                ' 0 through the IsDBNull branch.
                _wh_quantity_on_hand = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("wh_quantity_reserved", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _wh_quantity_reserved = Nothing
            Else
                _wh_quantity_reserved = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("wh_quantity_available", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _wh_quantity_available = Nothing
            Else
                _wh_quantity_available = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("wh_quantity_order", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _wh_quantity_order = Nothing
            Else
                _wh_quantity_order = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("wh_sales_avg", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _wh_sales_avg = Nothing
            Else
                _wh_sales_avg = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("wh_reorderlevel", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _wh_reorderlevel = Nothing
            Else
                _wh_reorderlevel = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("wh_maxlevel", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _wh_maxlevel = Nothing
            Else
                _wh_maxlevel = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("wh_minlevel", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _wh_minlevel = Nothing
            Else
                _wh_minlevel = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("wh_maxlevel_suggested", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _wh_maxlevel_suggested = Nothing
            Else
                _wh_maxlevel_suggested = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("wh_minlevel_suggested", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _wh_minlevel_suggested = Nothing
            Else
                _wh_minlevel_suggested = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("wh_order_suggested_static", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _wh_order_suggested_static = Nothing
            Else
                _wh_order_suggested_static = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("wh_order_suggested_regression", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _wh_order_suggested_regression = Nothing
            Else
                _wh_order_suggested_regression = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("wh_quantity_on_order", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _wh_quantity_on_order = Nothing
            Else
                _wh_quantity_on_order = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("wh_confirmed_demand", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _wh_confirmed_demand = Nothing
            Else
                _wh_confirmed_demand = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("wh_growth", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _wh_growth = Nothing
            Else
                _wh_growth = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("wh_accuracy", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _wh_accuracy = Nothing
            Else
                _wh_accuracy = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("wh_prediction_next_month_sales", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _wh_prediction_next_month_sales = Nothing
            Else
                _wh_prediction_next_month_sales = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("wh_prediction_next_manufact", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _wh_prediction_next_manufact = Nothing
            Else
                _wh_prediction_next_manufact = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("wh_manufact_needed_conf_demand", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _wh_manufact_needed_conf_demand = Nothing
            Else
                _wh_manufact_needed_conf_demand = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("warehouseno", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _warehouseno = Nothing
            Else
                _warehouseno = reader.GetInt32(ordinal)
            End If
        End If

        If colidx.TryGetValue("last_purchase_cost", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _last_purchase_cost = Nothing
            Else
                _last_purchase_cost = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("defaultwarehouse", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _defaultwarehouse = Nothing
            Else
                _defaultwarehouse = reader.GetString(ordinal)
            End If
        End If

        If colidx.TryGetValue("nsiitem", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _nsiitem = False
            Else
                _nsiitem = reader.GetBoolean(ordinal)
            End If
        End If

        If colidx.TryGetValue("serviceitem", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _serviceitem = False
            Else
                ' The WHERE clause keeps only rows with SERVICEITEM = 0, so on rows of this query
                ' this reads that 0.
                _serviceitem = reader.GetBoolean(ordinal)
            End If
        End If

        If colidx.TryGetValue("bom", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _bom = False
            Else
                _bom = reader.GetBoolean(ordinal)
            End If
        End If

        If colidx.TryGetValue("date_first_bought", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _date_first_bought = Nothing
            Else
                ' date_first_bought is NULL when the item has no goods-received details, or when
                ' none of them has an ARRIVED_DATE, and the field is then left empty.
                _date_first_bought = reader.GetDateTime(ordinal)
            End If
        End If

        If colidx.TryGetValue("dayssincefirstpurchase", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _dayssincefirstpurchase = Nothing
            Else
                _dayssincefirstpurchase = reader.GetInt32(ordinal)
            End If
        End If

        If colidx.TryGetValue("volumetric_mass", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _volumetric_mass = Nothing
            Else
                ' Volumetric_Mass is wrapped in coalesce, so on rows of this query the IsDBNull
                ' branch is not taken.
                _volumetric_mass = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("mass_kg", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _mass_kg = Nothing
            Else
                _mass_kg = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("price_includes_shipping", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _price_includes_shipping = False
            Else
                _price_includes_shipping = reader.GetBoolean(ordinal)
            End If
        End If

        If colidx.TryGetValue("recommended_price", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _recommended_price = Nothing
            Else
                _recommended_price = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("reference_price", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _reference_price = Nothing
            Else
                _reference_price = reader.GetDecimal(ordinal)
            End If
        End If

        If colidx.TryGetValue("componentof", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _componentof = Nothing
            Else
                _componentof = reader.GetString(ordinal)
            End If
        End If

        If colidx.TryGetValue("is_component", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _is_component = False
            Else
                ' is_component comes from an iif that gives 0 or 1 and never NULL, so only the
                ' GetBoolean branch runs on rows of this query.
                _is_component = reader.GetBoolean(ordinal)
            End If
        End If

        If colidx.TryGetValue("is_web", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _is_web = False
            Else
                _is_web = reader.GetBoolean(ordinal)
            End If
        End If

        If colidx.TryGetValue("custom_bool_3", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _custom_bool_3 = False
            Else
                ' The method ends after the last column with no notification, and it gives the
                ' caller no sign of which columns were found in colidx.
                _custom_bool_3 = reader.GetBoolean(ordinal)
            End If
        End If

    End Sub

    ''' <summary>
    ''' The full planning query, built as a new string on every read of the property.
    ''' IgnoreDataMember keeps the SQL out of serialized rows.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __SQL_Select_All As String
        Get

            ' Row grain of the query: one row per STMASTER item for each pairing of its
            ' STOCK_SUPPLIER row and its STOCK_WAREHOUSE_LEVEL row, and both joins match on
            ' STOCKNO alone. An item with 2 supplier rows and 3 warehouse level rows gives 2 × 3 =
            ' 6 rows. An item with neither still gives 1 row, with NULL in every supplier and
            ' warehouse column. This is why the class has no primary key and why stockno repeats.
            Dim rv As String = <sql><![CDATA[with first_purchase as (
select stockno,min(ST_GOODS_RECEIVING.ARRIVED_DATE) as date_first_bought 
from ST_GOODS_RECEIVING_DETAIL
inner join ST_GOODS_RECEIVING on (ST_GOODS_RECEIVING_DETAIL.GRVNO = ST_GOODS_RECEIVING.GRVNO)
group by stockno
), bomlookup as (
select ST_BILL_OF_MATERIAL_COMPONENT.stockno as component_stockno,LIST(STMASTER.STCODE) as main_stcode 
from 
ST_BILL_OF_MATERIAL_COMPONENT
inner join ST_BILL_OF_MATERIAL on (ST_BILL_OF_MATERIAL_COMPONENT.BOMNO = ST_BILL_OF_MATERIAL.BOMNO)
inner join STMASTER on (ST_BILL_OF_MATERIAL.STOCKNO = STMASTER.STOCKNO)
group by ST_BILL_OF_MATERIAL_COMPONENT.stockno
)
SELECT
  0 AS selected,
  STMASTER.BARCODE,
  STMASTER.DATEBOUGHT,
  STMASTER.DATESOLD,   
  STMASTER.DATE_ADDED,
  STMASTER.DESCRIPTION1,
  STGROUPS.DISPLAY_TEXT AS StockGroup,
  STGROUPS.RMONTHS,
  CRMASTER.CRCODE,
  CRMASTER.NAMETRADING,
  STMASTER.STCODE,
  STMASTER.AVECOPR,
  STMASTER.ISACTIVE,
  STMASTER.IS_DISCONTINUED,
  unitmain.PR10_EXC,
  unitmain.UNIT_NAME as unitmain_name,
  unitmain.PRICENO as unitmain_no,   
  unitbuy.UNIT_NAME as unitbuy_name,
  unitbuy.priceno as unitbuy_no,
  unitbuy.UNIT_QUANTITY as unitbuy_qty,
  STMASTER.STOCKNO,
  iif(Extract(YEAR FROM STMASTER.DATESOLD) = 1, NULL, (CAST('TODAY' AS DATE) - STMASTER.DATESOLD)) AS DaysSinceSold,
  iif(Extract(YEAR FROM STMASTER.DATEBOUGHT) = 1, NULL, (CAST('TODAY' AS DATE) - STMASTER.DATEBOUGHT)) AS DaysSinceBought,
  iif((Extract(YEAR FROM STMASTER.DATEBOUGHT) > 1 AND Extract(YEAR FROM STMASTER.DATESOLD) > 1), (STMASTER.DATESOLD - STMASTER.DATEBOUGHT), NULL) AS DaysBetweenBoughtSold,
  STGROUPS.ROOT_DISPLAY_TEXT,
  STMASTER.VALUATIONMETHOD,
  STMASTER.PRICING_METHOD,  
  STMASTER.REORDERQTYMANUAL,
  STMASTER.MINORDER AS MinOrderQty,
  CRMASTER.CREDITORNO,
  STMASTER.SEASONALITEM,
  STMASTER.PRICELIST1,
  STMASTER.PRICELIST2,
  STMASTER.PRICELIST3,
  STMASTER.PRICELIST4,
  STMASTER.PRICELIST5,
  STMASTER.PRICELIST6,
  STMASTER.PRICELIST7,
  STMASTER.PRICELIST8,
  STMASTER.PRICELIST9,
  STMASTER.PRICELIST10,
  STMASTER.HASPIC,
  STOCK_SUPPLIER.DO_NOT_USE,
  STOCK_SUPPLIER.IS_PREFERRED_SUPPLIER,
  STOCK_SUPPLIER.HAS_STOCK,
  STOCK_SUPPLIER.LAST_PURCHASED,
  STOCK_SUPPLIER.LIST_DATE,
  STOCK_SUPPLIER.LIST_PRICE,
  STOCK_SUPPLIER.SUPPLIER_STCODE,
  STOCK_SUPPLIER.SUPPLIERNO,
  STOCK_SUPPLIER.STOCK_ONHAND as supp_onhand,
  (select count(*) from stock_supplier where STOCK_SUPPLIER.STOCKNO = STMASTER.STOCKNO) as supplier_count,
  STMASTER.IS_TRADE_IN,                                
  STOCK_STATUS.name as status,
  STMASTER.DESCRIPTION2 as stock_longdescription,
  STBINLOCATIONS.DESCRIPTION as BinName,
  STOCK_WAREHOUSE.name as WarehouseName,
  CRMASTER.PURCHASER_EMPLOYEENO,
  emp_purchaser.empcode as purchaser_empcode,
  STMASTER.BRAND_NAME,
  STMASTER.MODEL,                                                                                 
  
  coalesce(stmaster.instock,0)-coalesce(stmaster.confirmed_demand,0) as STOCK_UNRESERVED,
  
    CAST(STMASTER.AVECOPR AS DOUBLE PRECISION) * CAST(STMASTER.INSTOCK AS DOUBLE PRECISION) AS CostExt,
  STMASTER.MAXLEVEL - STMASTER.STOCK_AVAILABLE as maxlevel_min_available,
  STMASTER.MAXLEVEL - STMASTER.STOCK_AVAILABLE - STMASTER.ONORDER as maxlevelminavailableminonorder,
  iif(STMASTER.AVERAGESALES=0,0,cast(STMASTER.INSTOCK as DOUBLE PRECISION)/STMASTER.AVERAGESALES) as turnover_ratio,
  cast(STOCK_SUPPLIER.NEXT_ORDER_QTY as double precision)*STOCK_SUPPLIER.LIST_PRICE as Total,
  STMASTER.INSTOCK+STMASTER.ONORDER as instock_plus_onorder,  

0 as a_quantity_on_hand,
0 as a_quantity_reserved,
0 as a_quantity_available,  

0 as a_quantity_order,
0 as a_sales_avg,
0 as a_reorderlevel,
0 as a_maxlevel,
0 as a_minlevel,
0 as a_maxlevel_suggested,
0 as a_minlevel_suggested,
0 as a_order_suggested_static,
0 as a_order_suggested_regression,   
0 as a_quantity_on_order,
0 as a_stock_shortage,
0 as a_confirmed_demand,
0 as a_growth,
0 as a_accuracy,
0 as a_prediction_next_month_sales,
0 as a_prediction_next_manufact,
0 as a_manufact_needed_conf_demand,
0 as a_sales_forperiod,

STOCK_SUPPLIER.NEXT_ORDER_QTY as s_quantity_order,
              
STMASTER.INSTOCK as m_quantity_on_hand,   
STMASTER.STOCK_RESERVED as m_quantity_reserved,        
STMASTER.STOCK_AVAILABLE as m_quantity_available,
                        
STMASTER.ORDER_QTY as m_quantity_order,    
STMASTER.AVERAGESALES as m_sales_avg,
STMASTER.REORDERLEVEL as m_reorderlevel,
STMASTER.MAXLEVEL as m_maxlevel,       
STMASTER.MINLEVEL as m_minlevel,                        
STMASTER.SUGGESTED_MINLEVEL as m_minlevel_suggested,
STMASTER.SUGGESTED_MAXLEVEL as m_maxlevel_suggested,
STMASTER.SUGREORDERQTY as m_order_suggested_regression,
STMASTER.SUGGESTED_STATIC_ORDER_QTY as m_order_suggested_static,
STMASTER.ONORDER as m_quantity_on_order,
stmaster.stock_shortage as m_stock_shortage,
STMASTER.CONFIRMED_DEMAND as m_confirmed_demand,
STMASTER.SLOPE as m_growth,
STMASTER.REGRESSIONCOEFFICIENT as m_accuracy,
stmaster.prediction_next_month_sales as m_prediction_next_month_sales,
stmaster.prediction_next_month_manufact as m_prediction_next_manufact,
stmaster.manufact_needed_conf_demand as m_manufact_needed_conf_demand,


stock_warehouse_level.quantity_on_hand as wh_quantity_on_hand,
stock_warehouse_level.quantity_reserved as wh_quantity_reserved,
stock_warehouse_level.quantity_available as wh_quantity_available,  

stock_warehouse_level.quantity_order as wh_quantity_order,
stock_warehouse_level.sales_avg as wh_sales_avg,
stock_warehouse_level.reorderlevel as wh_reorderlevel,
stock_warehouse_level.maxlevel as wh_maxlevel,
stock_warehouse_level.minlevel as wh_minlevel,
stock_warehouse_level.maxlevel_suggested as wh_maxlevel_suggested,
stock_warehouse_level.minlevel_suggested as wh_minlevel_suggested,
stock_warehouse_level.qty_order_suggested_static as wh_order_suggested_static,
stock_warehouse_level.qty_order_suggested_regression as wh_order_suggested_regression,
stock_warehouse_level.quantity_on_order as wh_quantity_on_order,
STOCK_WAREHOUSE_LEVEL.QUANTITY_CONFIRMED_DEMAND as wh_confirmed_demand,

STOCK_WAREHOUSE_LEVEL.PREDICTION_GROWTH as wh_growth,
STOCK_WAREHOUSE_LEVEL.PREDICTION_ACCURACY as wh_accuracy,
stock_warehouse_level.prediction_next_month_sales as wh_prediction_next_month_sales,
stock_warehouse_level.prediction_next_month_manufact as wh_prediction_next_manufact,
stock_warehouse_level.manufact_needed_conf_demand as wh_manufact_needed_conf_demand,

STOCK_WAREHOUSE.WAREHOUSENO,
STMASTER.LAST_PURCHASE_COST,
DefaultWarehouse.name as defaultwarehouse,
stmaster.nsiitem,
stmaster.serviceitem,
STMASTER.BOM,
first_purchase.date_first_bought,
iif(Extract(YEAR FROM first_purchase.date_first_bought) = 1, NULL, (CAST('TODAY' AS DATE) - first_purchase.date_first_bought)) AS DaysSinceFirstPurchase,
coalesce(cast(stmaster.width_ as double precision) * STMASTER.HEIGHT_ * STMASTER.LENGTH_,0) as Volumetric_Mass,
STMASTER.MASS_KG,
STOCK_SUPPLIER.PRICE_INCLUDES_SHIPPING,
STOCK_SUPPLIER.RECOMMENDED_PRICE,
STOCK_SUPPLIER.REFERENCE_PRICE,
bomlookup.main_stcode as componentof,
iif(bomlookup.main_stcode is null,0,1) as is_component,
stmaster.is_web,
stmaster.custom_bool_3

FROM
  STMASTER
  left join first_purchase on first_purchase.stockno = stmaster.stockno
  left join bomlookup on bomlookup.component_stockno = stmaster.stockno
  LEFT JOIN STGROUPS ON STMASTER.GROUPNO = STGROUPS.GROUPNO
  left join STOCK_STATUS on STOCK_STATUS.STOCKSTATUSNO = STMASTER.STATUSNO   
  left join STBINLOCATIONS on STBINLOCATIONS.GROUPNO = stmaster.bin   
  left join STOCK_WAREHOUSE as DefaultWarehouse on DefaultWarehouse.WAREHOUSENO = STMASTER.DEFAULT_WAREHOUSENO    
  LEFT JOIN STOCK_UNIT_PRICE as unitmain ON STMASTER.MAIN_UNITNO = unitmain.PRICENO
  LEFT JOIN STOCK_UNIT_PRICE as unitbuy ON STMASTER.BUYING_UNITNO = unitbuy.PRICENO
  LEFT JOIN STOCK_SUPPLIER ON STOCK_SUPPLIER.STOCKNO = STMASTER.STOCKNO
  LEFT JOIN CRMASTER ON STOCK_SUPPLIER.SUPPLIERNO = CRMASTER.CREDITORNO   
  left join employees as emp_purchaser on  emp_purchaser.empno = crmaster.purchaser_employeeno
  LEFT JOIN STOCK_WAREHOUSE_LEVEL on (STOCK_WAREHOUSE_LEVEL.STOCKNO = STMASTER.STOCKNO)
  left join STOCK_WAREHOUSE  on STOCK_WAREHOUSE.WAREHOUSENO = STOCK_WAREHOUSE_LEVEL.WAREHOUSENO
WHERE
  STMASTER.SERVICEITEM = 0 AND
  STMASTER.IS_DISCOUNT = 0



]]></sql>.Value

            ' The XML literal's Value gives the text inside the CDATA section, so the SQL keeps
            ' its line breaks and any < or > characters without escaping. The element is built
            ' anew on each Get.
            Return rv

        End Get
    End Property

    ''' <summary>
    ''' Row count for the planning query, built by wrapping the full select as a derived table under
    ''' SELECT count(*). IgnoreDataMember keeps it out of serialized rows.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __SQL_Count_All As String
        Get

            ' Counts result rows, not stock items: an item with 2 supplier rows and 3 warehouse
            ' level rows adds 6 to the count. The inner select is a copy of the text in
            ' __SQL_Select_All, not a reference to it. An edit to one must be repeated in the
            ' other, or this count stops matching the rows the select returns.
            Dim rv As String = <sql><![CDATA[SELECT count(*) FROM (with first_purchase as (
select stockno,min(ST_GOODS_RECEIVING.ARRIVED_DATE) as date_first_bought 
from ST_GOODS_RECEIVING_DETAIL
inner join ST_GOODS_RECEIVING on (ST_GOODS_RECEIVING_DETAIL.GRVNO = ST_GOODS_RECEIVING.GRVNO)
group by stockno
), bomlookup as (
select ST_BILL_OF_MATERIAL_COMPONENT.stockno as component_stockno,LIST(STMASTER.STCODE) as main_stcode 
from 
ST_BILL_OF_MATERIAL_COMPONENT
inner join ST_BILL_OF_MATERIAL on (ST_BILL_OF_MATERIAL_COMPONENT.BOMNO = ST_BILL_OF_MATERIAL.BOMNO)
inner join STMASTER on (ST_BILL_OF_MATERIAL.STOCKNO = STMASTER.STOCKNO)
group by ST_BILL_OF_MATERIAL_COMPONENT.stockno
)
SELECT
  0 AS selected,
  STMASTER.BARCODE,
  STMASTER.DATEBOUGHT,
  STMASTER.DATESOLD,   
  STMASTER.DATE_ADDED,
  STMASTER.DESCRIPTION1,
  STGROUPS.DISPLAY_TEXT AS StockGroup,
  STGROUPS.RMONTHS,
  CRMASTER.CRCODE,
  CRMASTER.NAMETRADING,
  STMASTER.STCODE,
  STMASTER.AVECOPR,
  STMASTER.ISACTIVE,
  STMASTER.IS_DISCONTINUED,
  unitmain.PR10_EXC,
  unitmain.UNIT_NAME as unitmain_name,
  unitmain.PRICENO as unitmain_no,   
  unitbuy.UNIT_NAME as unitbuy_name,
  unitbuy.priceno as unitbuy_no,
  unitbuy.UNIT_QUANTITY as unitbuy_qty,
  STMASTER.STOCKNO,
  iif(Extract(YEAR FROM STMASTER.DATESOLD) = 1, NULL, (CAST('TODAY' AS DATE) - STMASTER.DATESOLD)) AS DaysSinceSold,
  iif(Extract(YEAR FROM STMASTER.DATEBOUGHT) = 1, NULL, (CAST('TODAY' AS DATE) - STMASTER.DATEBOUGHT)) AS DaysSinceBought,
  iif((Extract(YEAR FROM STMASTER.DATEBOUGHT) > 1 AND Extract(YEAR FROM STMASTER.DATESOLD) > 1), (STMASTER.DATESOLD - STMASTER.DATEBOUGHT), NULL) AS DaysBetweenBoughtSold,
  STGROUPS.ROOT_DISPLAY_TEXT,
  STMASTER.VALUATIONMETHOD,
  STMASTER.PRICING_METHOD,  
  STMASTER.REORDERQTYMANUAL,
  STMASTER.MINORDER AS MinOrderQty,
  CRMASTER.CREDITORNO,
  STMASTER.SEASONALITEM,
  STMASTER.PRICELIST1,
  STMASTER.PRICELIST2,
  STMASTER.PRICELIST3,
  STMASTER.PRICELIST4,
  STMASTER.PRICELIST5,
  STMASTER.PRICELIST6,
  STMASTER.PRICELIST7,
  STMASTER.PRICELIST8,
  STMASTER.PRICELIST9,
  STMASTER.PRICELIST10,
  STMASTER.HASPIC,
  STOCK_SUPPLIER.DO_NOT_USE,
  STOCK_SUPPLIER.IS_PREFERRED_SUPPLIER,
  STOCK_SUPPLIER.HAS_STOCK,
  STOCK_SUPPLIER.LAST_PURCHASED,
  STOCK_SUPPLIER.LIST_DATE,
  STOCK_SUPPLIER.LIST_PRICE,
  STOCK_SUPPLIER.SUPPLIER_STCODE,
  STOCK_SUPPLIER.SUPPLIERNO,
  STOCK_SUPPLIER.STOCK_ONHAND as supp_onhand,
  (select count(*) from stock_supplier where STOCK_SUPPLIER.STOCKNO = STMASTER.STOCKNO) as supplier_count,
  STMASTER.IS_TRADE_IN,                                
  STOCK_STATUS.name as status,
  STMASTER.DESCRIPTION2 as stock_longdescription,
  STBINLOCATIONS.DESCRIPTION as BinName,
  STOCK_WAREHOUSE.name as WarehouseName,
  CRMASTER.PURCHASER_EMPLOYEENO,
  emp_purchaser.empcode as purchaser_empcode,
  STMASTER.BRAND_NAME,
  STMASTER.MODEL,                                                                                 
  
  coalesce(stmaster.instock,0)-coalesce(stmaster.confirmed_demand,0) as STOCK_UNRESERVED,
  
    CAST(STMASTER.AVECOPR AS DOUBLE PRECISION) * CAST(STMASTER.INSTOCK AS DOUBLE PRECISION) AS CostExt,
  STMASTER.MAXLEVEL - STMASTER.STOCK_AVAILABLE as maxlevel_min_available,
  STMASTER.MAXLEVEL - STMASTER.STOCK_AVAILABLE - STMASTER.ONORDER as maxlevelminavailableminonorder,
  iif(STMASTER.AVERAGESALES=0,0,cast(STMASTER.INSTOCK as DOUBLE PRECISION)/STMASTER.AVERAGESALES) as turnover_ratio,
  cast(STOCK_SUPPLIER.NEXT_ORDER_QTY as double precision)*STOCK_SUPPLIER.LIST_PRICE as Total,
  STMASTER.INSTOCK+STMASTER.ONORDER as instock_plus_onorder,  

0 as a_quantity_on_hand,
0 as a_quantity_reserved,
0 as a_quantity_available,  

0 as a_quantity_order,
0 as a_sales_avg,
0 as a_reorderlevel,
0 as a_maxlevel,
0 as a_minlevel,
0 as a_maxlevel_suggested,
0 as a_minlevel_suggested,
0 as a_order_suggested_static,
0 as a_order_suggested_regression,   
0 as a_quantity_on_order,
0 as a_stock_shortage,
0 as a_confirmed_demand,
0 as a_growth,
0 as a_accuracy,
0 as a_prediction_next_month_sales,
0 as a_prediction_next_manufact,
0 as a_manufact_needed_conf_demand,
0 as a_sales_forperiod,

STOCK_SUPPLIER.NEXT_ORDER_QTY as s_quantity_order,
              
STMASTER.INSTOCK as m_quantity_on_hand,   
STMASTER.STOCK_RESERVED as m_quantity_reserved,        
STMASTER.STOCK_AVAILABLE as m_quantity_available,
                        
STMASTER.ORDER_QTY as m_quantity_order,    
STMASTER.AVERAGESALES as m_sales_avg,
STMASTER.REORDERLEVEL as m_reorderlevel,
STMASTER.MAXLEVEL as m_maxlevel,       
STMASTER.MINLEVEL as m_minlevel,                        
STMASTER.SUGGESTED_MINLEVEL as m_minlevel_suggested,
STMASTER.SUGGESTED_MAXLEVEL as m_maxlevel_suggested,
STMASTER.SUGREORDERQTY as m_order_suggested_regression,
STMASTER.SUGGESTED_STATIC_ORDER_QTY as m_order_suggested_static,
STMASTER.ONORDER as m_quantity_on_order,
stmaster.stock_shortage as m_stock_shortage,
STMASTER.CONFIRMED_DEMAND as m_confirmed_demand,
STMASTER.SLOPE as m_growth,
STMASTER.REGRESSIONCOEFFICIENT as m_accuracy,
stmaster.prediction_next_month_sales as m_prediction_next_month_sales,
stmaster.prediction_next_month_manufact as m_prediction_next_manufact,
stmaster.manufact_needed_conf_demand as m_manufact_needed_conf_demand,


stock_warehouse_level.quantity_on_hand as wh_quantity_on_hand,
stock_warehouse_level.quantity_reserved as wh_quantity_reserved,
stock_warehouse_level.quantity_available as wh_quantity_available,  

stock_warehouse_level.quantity_order as wh_quantity_order,
stock_warehouse_level.sales_avg as wh_sales_avg,
stock_warehouse_level.reorderlevel as wh_reorderlevel,
stock_warehouse_level.maxlevel as wh_maxlevel,
stock_warehouse_level.minlevel as wh_minlevel,
stock_warehouse_level.maxlevel_suggested as wh_maxlevel_suggested,
stock_warehouse_level.minlevel_suggested as wh_minlevel_suggested,
stock_warehouse_level.qty_order_suggested_static as wh_order_suggested_static,
stock_warehouse_level.qty_order_suggested_regression as wh_order_suggested_regression,
stock_warehouse_level.quantity_on_order as wh_quantity_on_order,
STOCK_WAREHOUSE_LEVEL.QUANTITY_CONFIRMED_DEMAND as wh_confirmed_demand,

STOCK_WAREHOUSE_LEVEL.PREDICTION_GROWTH as wh_growth,
STOCK_WAREHOUSE_LEVEL.PREDICTION_ACCURACY as wh_accuracy,
stock_warehouse_level.prediction_next_month_sales as wh_prediction_next_month_sales,
stock_warehouse_level.prediction_next_month_manufact as wh_prediction_next_manufact,
stock_warehouse_level.manufact_needed_conf_demand as wh_manufact_needed_conf_demand,

STOCK_WAREHOUSE.WAREHOUSENO,
STMASTER.LAST_PURCHASE_COST,
DefaultWarehouse.name as defaultwarehouse,
stmaster.nsiitem,
stmaster.serviceitem,
STMASTER.BOM,
first_purchase.date_first_bought,
iif(Extract(YEAR FROM first_purchase.date_first_bought) = 1, NULL, (CAST('TODAY' AS DATE) - first_purchase.date_first_bought)) AS DaysSinceFirstPurchase,
coalesce(cast(stmaster.width_ as double precision) * STMASTER.HEIGHT_ * STMASTER.LENGTH_,0) as Volumetric_Mass,
STMASTER.MASS_KG,
STOCK_SUPPLIER.PRICE_INCLUDES_SHIPPING,
STOCK_SUPPLIER.RECOMMENDED_PRICE,
STOCK_SUPPLIER.REFERENCE_PRICE,
bomlookup.main_stcode as componentof,
iif(bomlookup.main_stcode is null,0,1) as is_component,
stmaster.is_web,
stmaster.custom_bool_3

FROM
  STMASTER
  left join first_purchase on first_purchase.stockno = stmaster.stockno
  left join bomlookup on bomlookup.component_stockno = stmaster.stockno
  LEFT JOIN STGROUPS ON STMASTER.GROUPNO = STGROUPS.GROUPNO
  left join STOCK_STATUS on STOCK_STATUS.STOCKSTATUSNO = STMASTER.STATUSNO   
  left join STBINLOCATIONS on STBINLOCATIONS.GROUPNO = stmaster.bin   
  left join STOCK_WAREHOUSE as DefaultWarehouse on DefaultWarehouse.WAREHOUSENO = STMASTER.DEFAULT_WAREHOUSENO    
  LEFT JOIN STOCK_UNIT_PRICE as unitmain ON STMASTER.MAIN_UNITNO = unitmain.PRICENO
  LEFT JOIN STOCK_UNIT_PRICE as unitbuy ON STMASTER.BUYING_UNITNO = unitbuy.PRICENO
  LEFT JOIN STOCK_SUPPLIER ON STOCK_SUPPLIER.STOCKNO = STMASTER.STOCKNO
  LEFT JOIN CRMASTER ON STOCK_SUPPLIER.SUPPLIERNO = CRMASTER.CREDITORNO   
  left join employees as emp_purchaser on  emp_purchaser.empno = crmaster.purchaser_employeeno
  LEFT JOIN STOCK_WAREHOUSE_LEVEL on (STOCK_WAREHOUSE_LEVEL.STOCKNO = STMASTER.STOCKNO)
  left join STOCK_WAREHOUSE  on STOCK_WAREHOUSE.WAREHOUSENO = STOCK_WAREHOUSE_LEVEL.WAREHOUSENO
WHERE
  STMASTER.SERVICEITEM = 0 AND
  STMASTER.IS_DISCOUNT = 0



)]]></sql>.Value

            ' Like __SQL_Select_All, this text takes no parameters. It counts every row the WHERE
            ' clause keeps, and this class offers no way to narrow it.
            Return rv

        End Get
    End Property

#End Region

End Class

End Namespace
