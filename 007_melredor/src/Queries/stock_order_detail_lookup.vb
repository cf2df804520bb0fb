' Holds one purchase-order line as a read-only lookup record. Its columns are gathered by the SQL
' in __SQL_Select_All from the order line, its order header, and the stock item, unit, supplier
' and location tables, and __SQL_Count_All wraps the same text to count those rows. A record is
' filled through _FromSQLReader, which finds each column by name in a caller-built ordinal map, or
' through _FromDictionary. Both write the private fields directly and raise no change events.
' _ToDictionary exports the same 34 names, _Fields lists them with their .NET types, and the
' public properties raise PropertyHasChanged when a set alters a stored value.
Imports System.Runtime.Serialization
Imports melredor.Components

Namespace Queries
''' <summary>
''' Read-only row for one purchase-order line, filled from the query in __SQL_Select_All. It maps to
''' no table and has no primary key. It can be loaded and listed, but the base class has nothing to
''' write it back to. Many of its columns come from the order header rather than the line, as noted
''' on the query.
''' </summary>
Public Class stock_order_detail_lookup

    'Warning! This class is for lookups only. Write operations are not supported.
    Inherits DDBaseGeneric(Of stock_order_detail_lookup)

    ''' <summary>
    ''' Backing store for Selected, which is the only member that reads or writes it, so its value
    ''' depends on the caller alone and never on the row that was loaded.
    ''' </summary>
    Private _selected As Boolean = False
    ''' <summary>
    ''' Nullable Integer fields hold key numbers. An empty value means the column was null or the
    ''' record was never loaded from a source holding that key.
    ''' </summary>
    Private _orderdetailno As Integer?
    ''' <summary>
    ''' Taken from ST_ORDER, so every line of one order carries the same orderno. This is what ties
    ''' the header columns below to each other.
    ''' </summary>
    Private _orderno As Integer?
    ''' <summary>
    ''' The four flags come from the ST_ORDER header, not the line, so all lines of one order show
    ''' the same ordered, partly arrived, arrived and cancelled state.
    ''' </summary>
    Private _is_ordered As Boolean
    Private _is_arrived_partial As Boolean
    Private _is_arrived As Boolean
    Private _is_cancelled As Boolean
    ''' <summary>
    ''' Taken from the order line itself, so two lines of one order can describe different things
    ''' even when they share the same stock item.
    ''' </summary>
    Private _description As String
    ''' <summary>
    ''' Decimal fields hold amounts and quantities from the order line. After loading, a stored 0
    ''' and a null column look the same.
    ''' </summary>
    Private _quantity As Decimal
    ''' <summary>
    ''' The line's stock item number. For query rows this is never empty, because the INNER JOIN on
    ''' STMASTER drops lines whose STOCKNO has no match, and null never matches.
    ''' </summary>
    Private _stockno As Integer?
    Private _stcode As String
    ''' <summary>
    ''' Name of the STOCK_UNIT_PRICE row picked by the line's UNITNO, which is also the row whose
    ''' UNIT_QUANTITY feeds weight.
    ''' </summary>
    Private _unit_name As String
    Private _quantity_arrived As Decimal
    ''' <summary>
    ''' The query coalesces this column to 0, so rows read from the database load a real number here
    ''' rather than a null.
    ''' </summary>
    Private _quantity_cancelled As Decimal
    Private _quantity_mainunit As Decimal
    ''' <summary>
    ''' Order-header date, shared by all lines of the order. The time of day is kept as loaded.
    ''' </summary>
    Private _ordered_date As Date?
    ''' <summary>
    ''' Supplier columns come from CRMASTER by the order's SUPPLIERNO through a LEFT JOIN, so both
    ''' are Nothing when the order has no supplier or the supplier row is missing.
    ''' </summary>
    Private _supplier_code As String
    Private _supplier_nametrading As String
    ''' <summary>
    ''' Computed by the query, not stored: QUANTITY minus QUANTITY_ARRIVED minus QUANTITY_CANCELLED,
    ''' each of the last two read as 0 when null. For example, 10 ordered, 4 arrived and 1 cancelled
    ''' give 5.
    ''' </summary>
    Private _quantity_outstanding As Decimal
    ''' <summary>
    ''' SUPPLIER_STCODE from the matching STOCK_SUPPLIER row, or the item's own supplierstno when
    ''' there is no such row or its code is null.
    ''' </summary>
    Private _supplier_itemcode As String
    ''' <summary>
    ''' List price and date belong to the STOCK_SUPPLIER row for this item and the order's supplier.
    ''' They are null in the query, and so 0 and empty here, when that row is missing.
    ''' </summary>
    Private _list_price As Decimal
    Private _list_date As Date?
    ''' <summary>
    ''' Prices and line totals are read as stored on the order line. Nothing in this record
    ''' recomputes them from quantity or from each other.
    ''' </summary>
    Private _unit_price_exc As Decimal
    Private _unit_price_inc As Decimal
    Private _line_total_exc As Decimal
    Private _line_total_inc As Decimal
    ''' <summary>
    ''' Code of the employee named by the order header's EMPNO, found through a LEFT JOIN and
    ''' Nothing when there is no match.
    ''' </summary>
    Private _empcode As String
    ''' <summary>
    ''' Header note, so it repeats on every line of the order.
    ''' </summary>
    Private _note As String
    Private _grvnos As String
    Private _jobcardnos As String
    ''' <summary>
    ''' Branch and warehouse numbers come from the order header. Their names come from LEFT JOINs,
    ''' so a name can be Nothing while its number is set.
    ''' </summary>
    Private _branchno As Integer?
    Private _warehouseno As Integer?
    Private _branch_name As String
    Private _warehouse_name As String
    ''' <summary>
    ''' Weight of one unit of this line, from the item's mass_kg times the unit's UNIT_QUANTITY:
    ''' mass_kg 2 and UNIT_QUANTITY 3 give 6.
    ''' </summary>
    Private _weight As Decimal

    ''' <summary>
    ''' Not a database column. It is absent from _Fields, _ToDictionary and the query, so it is
    ''' never loaded or exported and starts False on each new instance.
    ''' </summary>
    Public Property Selected As Boolean
        Get
            Return _selected
        End Get
        Set(value As Boolean)
            ' The field is stored before the event is raised, so a handler that reads Selected
            ' sees the new value.
            _selected = value
            ' Raises PropertyHasChanged on every set, even when the value is unchanged, unlike the
            ' column setters below.
            PropertyHasChanged("Selected")
        End Set
    End Property

    ''' <summary>
    ''' Weight of the full ordered quantity, in the same unit as weight: weight 6 and quantity 5
    ''' give 30. A null mass_kg or unit quantity loads weight as 0, so this is 0 as well. It is
    ''' computed on every read. Setting weight or quantity raises PropertyHasChanged only under
    ''' those names, never under WeightOrdered.
    ''' </summary>
    Public ReadOnly Property WeightOrdered As Decimal
        Get
            ' Decimal multiplication throws OverflowException instead of wrapping, so an
            ' out-of-range product fails the read rather than returning a wrong total.
            Return Me.weight * Me.quantity
        End Get
    End Property

    ''' <summary>
    ''' Same as WeightOrdered but over quantity_outstanding: weight 6 and 2 outstanding give 12. It
    ''' is negative when more arrived than was ordered, and 0 whenever quantity_outstanding loaded
    ''' as null.
    ''' </summary>
    Public ReadOnly Property WeightOutstanding As Decimal
        Get
            Return Me.weight * Me.quantity_outstanding
        End Get
    End Property

    ''' <summary>
    ''' Constant string, excluded from DataContract serialization by IgnoreDataMember.
    ''' </summary>
    <IgnoreDataMember()>
    Public ReadOnly Property __qhash As String
        Get
            ' Fixed text that is not derived from the query at run time, so editing the SQL leaves
            ' it as it is.
            Return "d7a2553039bb6bf6cbbfc3628248ace61282208c"
        End Get
    End Property

    ''' <summary>
    ''' No table name, because this record is built only from the query.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __table As String
        Get
            ' Without a table name the base class has no target for an insert, update or delete
            ' built from this record.
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Always Nothing, because the setter discards whatever is assigned.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides Property __primarykey As Object
        Get
            ' Every row reports Nothing here. A line is told apart by orderdetailno instead,
            ' though one line can fill more than one row when STOCK_SUPPLIER has several matches.
            Return Nothing
        End Get
        Set(value As Object)
        End Set
    End Property

    ''' <summary>
    ''' Empty, matching the absent primary key.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            ' Empty rather than Nothing. Code that joins this name into SQL text therefore gets an
            ' empty string, not a null reference.
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' The column setters raise PropertyHasChanged only when the stored value actually differs. For
    ''' Integer?, setting Nothing over an empty field is no change, and setting a value over an
    ''' empty field is a change.
    ''' </summary>
    <DataMember()>
    Public Overridable Property orderdetailno As Integer?
        Get
            Return _orderdetailno
        End Get
        Set(value As Integer?)
            ' changed starts False, so a set with an equal value skips both the assignment and the
            ' event.
            Dim changed As Boolean = False
            ' An empty value is a change only when a number is stored, so Nothing over 5 is a
            ' change and Nothing over Nothing is not.
            If Not value.HasValue Then
                If _orderdetailno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_orderdetailno) Then
                changed = True
            End If
            If changed Then
                ' Assignment comes before the event in every column setter, so listeners read the
                ' new value. Load methods write the field without reaching this code.
                _orderdetailno = value
                PropertyHasChanged("orderdetailno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Shared by all rows of one order. The header flags, dates, note, grvnos and location columns
    ''' repeat across rows with the same orderno.
    ''' </summary>
    <DataMember()>
    Public Overridable Property orderno As Integer?
        Get
            Return _orderno
        End Get
        Set(value As Integer?)
            ' Same null-aware comparison as orderdetailno: only a change of number, or a switch
            ' between empty and set, raises the event.
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _orderno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_orderno) Then
                changed = True
            End If
            If changed Then
                _orderno = value
                PropertyHasChanged("orderno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Boolean setters compare with &lt;&gt;, so only a real flip from False to True, or back,
    ''' stores the value and raises the event.
    ''' </summary>
    <DataMember()>
    Public Overridable Property is_ordered As Boolean
        Get
            Return _is_ordered
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            ' A repeated set to the same value, for example True over True, returns without
            ' notifying.
            If _is_ordered <> value Then
                changed = True
            End If
            If changed Then
                _is_ordered = value
                PropertyHasChanged("is_ordered")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Header flag loaded as given. Nothing here checks it against is_arrived or against the line's
    ''' quantity_arrived.
    ''' </summary>
    <DataMember()>
    Public Overridable Property is_arrived_partial As Boolean
        Get
            Return _is_arrived_partial
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _is_arrived_partial <> value Then
                changed = True
            End If
            If changed Then
                _is_arrived_partial = value
                PropertyHasChanged("is_arrived_partial")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Header flag, like is_arrived_partial. Both can be loaded True at once, because no rule in
    ''' this record excludes it.
    ''' </summary>
    <DataMember()>
    Public Overridable Property is_arrived As Boolean
        Get
            Return _is_arrived
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _is_arrived <> value Then
                changed = True
            End If
            If changed Then
                _is_arrived = value
                PropertyHasChanged("is_arrived")
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is the order-level flag. The amount cancelled on this single line is
    ''' quantity_cancelled, which can be nonzero while this stays False.
    ''' </summary>
    <DataMember()>
    Public Overridable Property is_cancelled As Boolean
        Get
            Return _is_cancelled
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _is_cancelled <> value Then
                changed = True
            End If
            If changed Then
                _is_cancelled = value
                PropertyHasChanged("is_cancelled")
            End If
        End Set
    End Property

    ''' <summary>
    ''' String comparison is ordinal and case-sensitive, so "abc" replacing "ABC" counts as a
    ''' change. Nothing over Nothing does not.
    ''' </summary>
    <DataMember()>
    Public Overridable Property description As String
        Get
            Return _description
        End Get
        Set(value As String)
            ' String setters share one pattern: a Nothing value is a change only over stored text,
            ' and otherwise an ordinal String.Equals decides.
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _description IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_description) Then
                changed = True
            End If
            If changed Then
                _description = value
                PropertyHasChanged("description")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal &lt;&gt; ignores scale, so setting 1.00 over 1.0 raises no change and the stored
    ''' value stays 1.0.
    ''' </summary>
    <DataMember()>
    Public Overridable Property quantity As Decimal
        Get
            Return _quantity
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            ' A real difference in amount is needed, so 5 over 5 raises nothing while 5 over 4.5
            ' stores 5 and raises quantity. Either way no event is raised for WeightOrdered.
            If _quantity <> value Then
                changed = True
            End If
            If changed Then
                _quantity = value
                PropertyHasChanged("quantity")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Changing stockno here alters only this record. stcode, unit_name and weight keep the values
    ''' loaded for the old item.
    ''' </summary>
    <DataMember()>
    Public Overridable Property stockno As Integer?
        Get
            Return _stockno
        End Get
        Set(value As Integer?)
            Dim changed As Boolean = False
            ' Same null-aware comparison as the other Integer? columns.
            If Not value.HasValue Then
                If _stockno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_stockno) Then
                changed = True
            End If
            If changed Then
                _stockno = value
                PropertyHasChanged("stockno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Item code from STMASTER for this line's stockno. It can be Nothing if the item row holds a
    ''' null code.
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
                PropertyHasChanged("stcode")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unit name of the price row the line points to, which is not always the item's main unit.
    ''' </summary>
    <DataMember()>
    Public Overridable Property unit_name As String
        Get
            Return _unit_name
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _unit_name IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_unit_name) Then
                changed = True
            End If
            If changed Then
                _unit_name = value
                PropertyHasChanged("unit_name")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Passed through by the query without coalesce. Unlike quantity_cancelled, a null column
    ''' reaches the loaders as null and then loads as 0.
    ''' </summary>
    <DataMember()>
    Public Overridable Property quantity_arrived As Decimal
        Get
            Return _quantity_arrived
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            ' Decimal <> compares by value, so 4 over 4.00 is no change and no event is raised.
            If _quantity_arrived <> value Then
                changed = True
            End If
            If changed Then
                _quantity_arrived = value
                PropertyHasChanged("quantity_arrived")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Coalesced to 0 in the query, so a line with no cancellations loads 0 whether the column held
    ''' 0 or null.
    ''' </summary>
    <DataMember()>
    Public Overridable Property quantity_cancelled As Decimal
        Get
            Return _quantity_cancelled
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _quantity_cancelled <> value Then
                changed = True
            End If
            If changed Then
                _quantity_cancelled = value
                PropertyHasChanged("quantity_cancelled")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Raw line column in the main unit, passed through unchanged and not used by either weight
    ''' total.
    ''' </summary>
    <DataMember()>
    Public Overridable Property quantity_mainunit As Decimal
        Get
            Return _quantity_mainunit
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _quantity_mainunit <> value Then
                changed = True
            End If
            If changed Then
                _quantity_mainunit = value
                PropertyHasChanged("quantity_mainunit")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Date? comparison includes the time of day, so the same date at another time counts as a
    ''' change.
    ''' </summary>
    <DataMember()>
    Public Overridable Property ordered_date As Date?
        Get
            Return _ordered_date
        End Get
        Set(value As Date?)
            ' Same null-aware pattern as the Integer? setters, applied to Date? values.
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _ordered_date.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_ordered_date) Then
                changed = True
            End If
            If changed Then
                _ordered_date = value
                PropertyHasChanged("ordered_date")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Holds CRMASTER.CRCODE under the alias supplier_code, which is the key the loaders and
    ''' _ToDictionary use.
    ''' </summary>
    <DataMember()>
    Public Overridable Property supplier_code As String
        Get
            Return _supplier_code
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _supplier_code IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_supplier_code) Then
                changed = True
            End If
            If changed Then
                _supplier_code = value
                PropertyHasChanged("supplier_code")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Supplier trading name, aliased from CRMASTER.NAMETRADING and Nothing when the LEFT JOIN to
    ''' CRMASTER finds no row.
    ''' </summary>
    <DataMember()>
    Public Overridable Property supplier_nametrading As String
        Get
            Return _supplier_nametrading
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _supplier_nametrading IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_supplier_nametrading) Then
                changed = True
            End If
            If changed Then
                _supplier_nametrading = value
                PropertyHasChanged("supplier_nametrading")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nothing recomputes this after loading, so setting quantity, quantity_arrived or
    ''' quantity_cancelled leaves it and WeightOutstanding as they were.
    ''' </summary>
    <DataMember()>
    Public Overridable Property quantity_outstanding As Decimal
        Get
            Return _quantity_outstanding
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            ' The new value is stored as given, even a negative one such as -2 for 10 ordered and
            ' 12 arrived.
            If _quantity_outstanding <> value Then
                changed = True
            End If
            If changed Then
                _quantity_outstanding = value
                PropertyHasChanged("quantity_outstanding")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The fallback code from supplierstno fills this only when STOCK_SUPPLIER gives no code. A row
    ''' with a non-null SUPPLIER_STCODE always wins.
    ''' </summary>
    <DataMember()>
    Public Overridable Property supplier_itemcode As String
        Get
            Return _supplier_itemcode
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _supplier_itemcode IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_supplier_itemcode) Then
                changed = True
            End If
            If changed Then
                _supplier_itemcode = value
                PropertyHasChanged("supplier_itemcode")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Price from STOCK_SUPPLIER, separate from the line's own unit_price_exc and unit_price_inc.
    ''' The two can differ.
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
                PropertyHasChanged("list_price")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Date of the STOCK_SUPPLIER list price. It is empty when no supplier-item row matched.
    ''' </summary>
    <DataMember()>
    Public Overridable Property list_date As Date?
        Get
            Return _list_date
        End Get
        Set(value As Date?)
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
    ''' Line price excluding tax as stored on the order line. Nothing derives it from list_price.
    ''' </summary>
    <DataMember()>
    Public Overridable Property unit_price_exc As Decimal
        Get
            Return _unit_price_exc
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _unit_price_exc <> value Then
                changed = True
            End If
            If changed Then
                _unit_price_exc = value
                PropertyHasChanged("unit_price_exc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Line price including tax as stored. No rate is applied here to link it to unit_price_exc.
    ''' </summary>
    <DataMember()>
    Public Overridable Property unit_price_inc As Decimal
        Get
            Return _unit_price_inc
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _unit_price_inc <> value Then
                changed = True
            End If
            If changed Then
                _unit_price_inc = value
                PropertyHasChanged("unit_price_inc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored total for the line. Changing quantity or unit_price_exc does not update it.
    ''' </summary>
    <DataMember()>
    Public Overridable Property line_total_exc As Decimal
        Get
            Return _line_total_exc
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _line_total_exc <> value Then
                changed = True
            End If
            If changed Then
                _line_total_exc = value
                PropertyHasChanged("line_total_exc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored total including tax, independent of the other three price columns in this record.
    ''' </summary>
    <DataMember()>
    Public Overridable Property line_total_inc As Decimal
        Get
            Return _line_total_inc
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _line_total_inc <> value Then
                changed = True
            End If
            If changed Then
                _line_total_inc = value
                PropertyHasChanged("line_total_inc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Code of the employee on the order header, shared by every line of that order.
    ''' </summary>
    <DataMember()>
    Public Overridable Property empcode As String
        Get
            Return _empcode
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _empcode IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_empcode) Then
                changed = True
            End If
            If changed Then
                _empcode = value
                PropertyHasChanged("empcode")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Header note loaded as given. A note of any length is kept, since no cap applies here as it
    ''' does for grvnos.
    ''' </summary>
    <DataMember()>
    Public Overridable Property note As String
        Get
            Return _note
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _note IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_note) Then
                changed = True
            End If
            If changed Then
                _note = value
                PropertyHasChanged("note")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Order-wide goods-received numbers. Lines of the same order all show the same text.
    ''' </summary>
    <DataMember()>
    Public Overridable Property grvnos As String
        Get
            Return _grvnos
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _grvnos IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_grvnos) Then
                changed = True
            End If
            If changed Then
                _grvnos = value
                PropertyHasChanged("grvnos")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Per-line job card numbers from the link table, so lines of one order can show different
    ''' lists.
    ''' </summary>
    <DataMember()>
    Public Overridable Property jobcardnos As String
        Get
            Return _jobcardnos
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _jobcardnos IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_jobcardnos) Then
                changed = True
            End If
            If changed Then
                _jobcardnos = value
                PropertyHasChanged("jobcardnos")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Branch number from the order header. branch_name is looked up separately and does not follow
    ''' when this is set.
    ''' </summary>
    <DataMember()>
    Public Overridable Property branchno As Integer?
        Get
            Return _branchno
        End Get
        Set(value As Integer?)
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _branchno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_branchno) Then
                changed = True
            End If
            If changed Then
                _branchno = value
                PropertyHasChanged("branchno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Warehouse number from the order header. Setting it leaves warehouse_name unchanged.
    ''' </summary>
    <DataMember()>
    Public Overridable Property warehouseno As Integer?
        Get
            Return _warehouseno
        End Get
        Set(value As Integer?)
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
                PropertyHasChanged("warehouseno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Name from C_BRANCHES for the header's branch. It is Nothing when the header has no branch or
    ''' the branch row is missing.
    ''' </summary>
    <DataMember()>
    Public Overridable Property branch_name As String
        Get
            Return _branch_name
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _branch_name IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_branch_name) Then
                changed = True
            End If
            If changed Then
                _branch_name = value
                PropertyHasChanged("branch_name")
            End If
        End Set
    End Property

    ''' <summary>
    ''' NAME from STOCK_WAREHOUSE, aliased warehouse_name. It is Nothing when no warehouse matched.
    ''' </summary>
    <DataMember()>
    Public Overridable Property warehouse_name As String
        Get
            Return _warehouse_name
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _warehouse_name IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_warehouse_name) Then
                changed = True
            End If
            If changed Then
                _warehouse_name = value
                PropertyHasChanged("warehouse_name")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Per-unit weight. A change shows up in WeightOrdered and WeightOutstanding on their next
    ''' read, though only weight is announced.
    ''' </summary>
    <DataMember()>
    Public Overridable Property weight As Decimal
        Get
            Return _weight
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _weight <> value Then
                changed = True
            End If
            If changed Then
                _weight = value
                PropertyHasChanged("weight")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Name-to-type map of the 34 query columns, matching the private fields. Integer? and Date?
    ''' are used where the column may be null. Plain Decimal and Boolean are used where a null loads
    ''' as 0 or False.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' Capacity 34 equals the number of entries below. Change both together when adding a
        ' column.
        Dim fields As New Dictionary(Of String, Type)(34)
        ' Keys use the default case-sensitive comparer, so they must be spelled exactly as in
        ' _FromDictionary and _ToDictionary.
        fields("orderdetailno") = GetType(Integer?)
        fields("orderno") = GetType(Integer?)
        ' Boolean rather than Boolean?, so a null flag has no separate value and reads as False.
        fields("is_ordered") = GetType(Boolean)
        fields("is_arrived_partial") = GetType(Boolean)
        fields("is_arrived") = GetType(Boolean)
        fields("is_cancelled") = GetType(Boolean)
        fields("description") = GetType(String)
        fields("quantity") = GetType(Decimal)
        fields("stockno") = GetType(Integer?)
        fields("stcode") = GetType(String)
        fields("unit_name") = GetType(String)
        fields("quantity_arrived") = GetType(Decimal)
        fields("quantity_cancelled") = GetType(Decimal)
        fields("quantity_mainunit") = GetType(Decimal)
        ' The two date columns are Date?, so an absent date stays empty instead of becoming the
        ' minimum date.
        fields("ordered_date") = GetType(Date?)
        fields("supplier_code") = GetType(String)
        fields("supplier_nametrading") = GetType(String)
        fields("quantity_outstanding") = GetType(Decimal)
        fields("supplier_itemcode") = GetType(String)
        fields("list_price") = GetType(Decimal)
        fields("list_date") = GetType(Date?)
        fields("unit_price_exc") = GetType(Decimal)
        fields("unit_price_inc") = GetType(Decimal)
        fields("line_total_exc") = GetType(Decimal)
        fields("line_total_inc") = GetType(Decimal)
        fields("empcode") = GetType(String)
        fields("note") = GetType(String)
        fields("grvnos") = GetType(String)
        fields("jobcardnos") = GetType(String)
        fields("branchno") = GetType(Integer?)
        fields("warehouseno") = GetType(Integer?)
        fields("branch_name") = GetType(String)
        fields("warehouse_name") = GetType(String)
        fields("weight") = GetType(Decimal)
        ' A new dictionary is built on each call, so a caller can change the returned map without
        ' affecting any other caller.
        Return fields
    End Function

    ''' <summary>
    ''' Writes the backing fields directly, so loading raises no PropertyHasChanged. A key missing
    ''' from dict leaves that field as it was, so a reused instance keeps earlier values for absent
    ''' keys.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' val is reused for every key. After a failed TryGetValue it holds Nothing, but it is only
        ' read inside a successful branch.
        Dim val As Object = Nothing
        ' DirectCast unboxes only a boxed Integer or Nothing. A boxed Long, Short or String in
        ' dict throws InvalidCastException. Nothing passes through as an empty Integer?, so values
        ' produced by _ToDictionary load back unchanged.
        If dict.TryGetValue("orderdetailno", val) Then
            ' DBNull is tested first because DirectCast of DBNull.Value to Integer? throws
            ' InvalidCastException.
            If val Is DBNull.Value Then
                _orderdetailno = Nothing
            Else
                _orderdetailno = DirectCast(val, Integer?)
            End If
        End If
        If dict.TryGetValue("orderno", val) Then
            If val Is DBNull.Value Then
                _orderno = Nothing
            Else
                _orderno = DirectCast(val, Integer?)
            End If
        End If
        ' DBNull loads as False, the same as a stored false. CBool also accepts numbers, where 0
        ' is False and any other value is True, and "True"/"False" strings.
        If dict.TryGetValue("is_ordered", val) Then
            If val Is DBNull.Value Then
                _is_ordered = False
            Else
                ' A string such as "yes" makes CBool throw InvalidCastException, which stops the
                ' load partway with earlier fields already written.
                _is_ordered = CBool(val)
            End If
        End If
        If dict.TryGetValue("is_arrived_partial", val) Then
            If val Is DBNull.Value Then
                _is_arrived_partial = False
            Else
                _is_arrived_partial = CBool(val)
            End If
        End If
        If dict.TryGetValue("is_arrived", val) Then
            If val Is DBNull.Value Then
                _is_arrived = False
            Else
                _is_arrived = CBool(val)
            End If
        End If
        If dict.TryGetValue("is_cancelled", val) Then
            If val Is DBNull.Value Then
                _is_cancelled = False
            Else
                _is_cancelled = CBool(val)
            End If
        End If
        ' CStr converts any value to its string form, so a number in dict is accepted here, unlike
        ' the DirectCast fields.
        If dict.TryGetValue("description", val) Then
            If val Is DBNull.Value Then
                _description = Nothing
            Else
                _description = CStr(val)
            End If
        End If
        ' Nothing assigned to a Decimal is 0, so a null quantity cannot be told apart from zero
        ' after loading. The same holds for every Decimal column below.
        If dict.TryGetValue("quantity", val) Then
            If val Is DBNull.Value Then
                _quantity = Nothing
            Else
                ' CDec accepts any numeric type and numeric strings parsed with the current
                ' culture, so a boxed Double 2.5 loads as 2.5. A non-numeric string throws
                ' InvalidCastException.
                _quantity = CDec(val)
            End If
        End If
        If dict.TryGetValue("stockno", val) Then
            If val Is DBNull.Value Then
                _stockno = Nothing
            Else
                ' Same DirectCast rule as orderdetailno: a boxed Long such as 7L throws even
                ' though its value would fit.
                _stockno = DirectCast(val, Integer?)
            End If
        End If
        If dict.TryGetValue("stcode", val) Then
            If val Is DBNull.Value Then
                _stcode = Nothing
            Else
                _stcode = CStr(val)
            End If
        End If
        If dict.TryGetValue("unit_name", val) Then
            If val Is DBNull.Value Then
                _unit_name = Nothing
            Else
                _unit_name = CStr(val)
            End If
        End If
        If dict.TryGetValue("quantity_arrived", val) Then
            If val Is DBNull.Value Then
                _quantity_arrived = Nothing
            Else
                _quantity_arrived = CDec(val)
            End If
        End If
        If dict.TryGetValue("quantity_cancelled", val) Then
            If val Is DBNull.Value Then
                _quantity_cancelled = Nothing
            Else
                _quantity_cancelled = CDec(val)
            End If
        End If
        If dict.TryGetValue("quantity_mainunit", val) Then
            If val Is DBNull.Value Then
                _quantity_mainunit = Nothing
            Else
                _quantity_mainunit = CDec(val)
            End If
        End If
        ' Like the Integer? fields, DirectCast needs a boxed Date here, and a date held as a
        ' string throws.
        If dict.TryGetValue("ordered_date", val) Then
            If val Is DBNull.Value Then
                _ordered_date = Nothing
            Else
                _ordered_date = DirectCast(val, Date?)
            End If
        End If
        If dict.TryGetValue("supplier_code", val) Then
            If val Is DBNull.Value Then
                _supplier_code = Nothing
            Else
                _supplier_code = CStr(val)
            End If
        End If
        If dict.TryGetValue("supplier_nametrading", val) Then
            If val Is DBNull.Value Then
                _supplier_nametrading = Nothing
            Else
                _supplier_nametrading = CStr(val)
            End If
        End If
        If dict.TryGetValue("quantity_outstanding", val) Then
            If val Is DBNull.Value Then
                _quantity_outstanding = Nothing
            Else
                ' Taken as given and not checked against quantity, quantity_arrived or
                ' quantity_cancelled from the same dictionary.
                _quantity_outstanding = CDec(val)
            End If
        End If
        If dict.TryGetValue("supplier_itemcode", val) Then
            If val Is DBNull.Value Then
                _supplier_itemcode = Nothing
            Else
                _supplier_itemcode = CStr(val)
            End If
        End If
        If dict.TryGetValue("list_price", val) Then
            If val Is DBNull.Value Then
                _list_price = Nothing
            Else
                _list_price = CDec(val)
            End If
        End If
        If dict.TryGetValue("list_date", val) Then
            If val Is DBNull.Value Then
                _list_date = Nothing
            Else
                ' Same boxed-Date requirement as ordered_date. A DBNull or Nothing value leaves
                ' the field empty.
                _list_date = DirectCast(val, Date?)
            End If
        End If
        If dict.TryGetValue("unit_price_exc", val) Then
            If val Is DBNull.Value Then
                _unit_price_exc = Nothing
            Else
                _unit_price_exc = CDec(val)
            End If
        End If
        If dict.TryGetValue("unit_price_inc", val) Then
            If val Is DBNull.Value Then
                _unit_price_inc = Nothing
            Else
                _unit_price_inc = CDec(val)
            End If
        End If
        If dict.TryGetValue("line_total_exc", val) Then
            If val Is DBNull.Value Then
                _line_total_exc = Nothing
            Else
                _line_total_exc = CDec(val)
            End If
        End If
        If dict.TryGetValue("line_total_inc", val) Then
            If val Is DBNull.Value Then
                _line_total_inc = Nothing
            Else
                _line_total_inc = CDec(val)
            End If
        End If
        If dict.TryGetValue("empcode", val) Then
            If val Is DBNull.Value Then
                _empcode = Nothing
            Else
                _empcode = CStr(val)
            End If
        End If
        If dict.TryGetValue("note", val) Then
            If val Is DBNull.Value Then
                _note = Nothing
            Else
                _note = CStr(val)
            End If
        End If
        If dict.TryGetValue("grvnos", val) Then
            If val Is DBNull.Value Then
                _grvnos = Nothing
            Else
                ' Text is kept in full here, so a dictionary value longer than the query's 3200
                ' characters loads without trimming.
                _grvnos = CStr(val)
            End If
        End If
        If dict.TryGetValue("jobcardnos", val) Then
            If val Is DBNull.Value Then
                _jobcardnos = Nothing
            Else
                _jobcardnos = CStr(val)
            End If
        End If
        If dict.TryGetValue("branchno", val) Then
            If val Is DBNull.Value Then
                _branchno = Nothing
            Else
                _branchno = DirectCast(val, Integer?)
            End If
        End If
        If dict.TryGetValue("warehouseno", val) Then
            If val Is DBNull.Value Then
                _warehouseno = Nothing
            Else
                _warehouseno = DirectCast(val, Integer?)
            End If
        End If
        If dict.TryGetValue("branch_name", val) Then
            If val Is DBNull.Value Then
                _branch_name = Nothing
            Else
                _branch_name = CStr(val)
            End If
        End If
        If dict.TryGetValue("warehouse_name", val) Then
            If val Is DBNull.Value Then
                _warehouse_name = Nothing
            Else
                _warehouse_name = CStr(val)
            End If
        End If
        If dict.TryGetValue("weight", val) Then
            If val Is DBNull.Value Then
                _weight = Nothing
            Else
                ' No range check is made, so a negative weight loads as is and makes both weight
                ' totals negative.
                _weight = CDec(val)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keys are the query column names, held with the default case-sensitive comparer. Empty
    ''' Integer? and Date? fields go out as Nothing, not DBNull.Value. Decimal and Boolean fields
    ''' that loaded from null go out as 0 and False. Selected, WeightOrdered and WeightOutstanding
    ''' are not included.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' Capacity 34 matches the entries below, as in _Fields.
        Dim result As New Dictionary(Of String, Object)(34)
        ' Integer? boxes as a plain Integer when set and as Nothing when empty, so consumers see
        ' no Nullable wrapper.
        result("orderdetailno") = _orderdetailno
        result("orderno") = _orderno
        ' A Boolean boxes as Boolean, which CBool in _FromDictionary reads back unchanged.
        result("is_ordered") = _is_ordered
        result("is_arrived_partial") = _is_arrived_partial
        result("is_arrived") = _is_arrived
        result("is_cancelled") = _is_cancelled
        result("description") = _description
        ' Decimal boxes with its scale, so a loaded 1.50 exports as 1.50, not 1.5.
        result("quantity") = _quantity
        result("stockno") = _stockno
        result("stcode") = _stcode
        result("unit_name") = _unit_name
        result("quantity_arrived") = _quantity_arrived
        result("quantity_cancelled") = _quantity_cancelled
        result("quantity_mainunit") = _quantity_mainunit
        ' Date? boxes as Date or Nothing, the two forms the DirectCast in _FromDictionary accepts.
        result("ordered_date") = _ordered_date
        result("supplier_code") = _supplier_code
        result("supplier_nametrading") = _supplier_nametrading
        result("quantity_outstanding") = _quantity_outstanding
        result("supplier_itemcode") = _supplier_itemcode
        result("list_price") = _list_price
        result("list_date") = _list_date
        result("unit_price_exc") = _unit_price_exc
        result("unit_price_inc") = _unit_price_inc
        result("line_total_exc") = _line_total_exc
        result("line_total_inc") = _line_total_inc
        result("empcode") = _empcode
        result("note") = _note
        result("grvnos") = _grvnos
        result("jobcardnos") = _jobcardnos
        result("branchno") = _branchno
        result("warehouseno") = _warehouseno
        result("branch_name") = _branch_name
        result("warehouse_name") = _warehouse_name
        result("weight") = _weight
        ' The string values are the same instances held by the fields. Strings cannot be changed
        ' in place, so editing the map never alters this record.
        Return result
    End Function

    ''' <summary>
    ''' colidx maps a column name to its reader ordinal, and a column not in colidx is skipped and
    ''' keeps its previous value. Fields are set directly, so no PropertyHasChanged is raised per
    ''' column. Each column's database type must fit the typed getter used for it.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        ' idx is reused for each column and only read where TryGetValue found the name, so a stale
        ' ordinal from an earlier column is never used.
        Dim idx As Integer = 0
        If colidx.TryGetValue("orderdetailno", idx) Then
            ' IsDBNull is tested first because the typed getters return non-nullable values and
            ' cannot represent a null column.
            If reader.IsDBNull(idx) Then
                _orderdetailno = Nothing
            Else
                ' The Integer from GetInt32 widens to Integer? implicitly, giving a field that has
                ' a value.
                _orderdetailno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("orderno", idx) Then
            If reader.IsDBNull(idx) Then
                _orderno = Nothing
            Else
                _orderno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("is_ordered", idx) Then
            If reader.IsDBNull(idx) Then
                ' As in _FromDictionary, a null flag loads as False.
                _is_ordered = False
            Else
                ' GetBoolean reads the column as a boolean, with no numeric conversion of the kind
                ' CBool does in _FromDictionary.
                _is_ordered = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("is_arrived_partial", idx) Then
            If reader.IsDBNull(idx) Then
                _is_arrived_partial = False
            Else
                _is_arrived_partial = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("is_arrived", idx) Then
            If reader.IsDBNull(idx) Then
                _is_arrived = False
            Else
                _is_arrived = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("is_cancelled", idx) Then
            If reader.IsDBNull(idx) Then
                _is_cancelled = False
            Else
                _is_cancelled = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("description", idx) Then
            If reader.IsDBNull(idx) Then
                _description = Nothing
            Else
                ' Text is stored as returned, with no trimming, so padded values keep their
                ' trailing spaces.
                _description = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("quantity", idx) Then
            If reader.IsDBNull(idx) Then
                ' A null quantity loads as 0. Weight, prices, totals and the other quantities
                ' follow the same rule.
                _quantity = Nothing
            Else
                _quantity = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("stockno", idx) Then
            If reader.IsDBNull(idx) Then
                _stockno = Nothing
            Else
                _stockno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("stcode", idx) Then
            If reader.IsDBNull(idx) Then
                _stcode = Nothing
            Else
                _stcode = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("unit_name", idx) Then
            If reader.IsDBNull(idx) Then
                _unit_name = Nothing
            Else
                _unit_name = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("quantity_arrived", idx) Then
            If reader.IsDBNull(idx) Then
                _quantity_arrived = Nothing
            Else
                _quantity_arrived = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("quantity_cancelled", idx) Then
            If reader.IsDBNull(idx) Then
                _quantity_cancelled = Nothing
            Else
                _quantity_cancelled = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("quantity_mainunit", idx) Then
            If reader.IsDBNull(idx) Then
                _quantity_mainunit = Nothing
            Else
                _quantity_mainunit = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("ordered_date", idx) Then
            If reader.IsDBNull(idx) Then
                _ordered_date = Nothing
            Else
                ' GetDateTime keeps the time of day, which the ordered_date setter then includes
                ' in its comparison.
                _ordered_date = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("supplier_code", idx) Then
            If reader.IsDBNull(idx) Then
                _supplier_code = Nothing
            Else
                _supplier_code = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("supplier_nametrading", idx) Then
            If reader.IsDBNull(idx) Then
                _supplier_nametrading = Nothing
            Else
                _supplier_nametrading = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("quantity_outstanding", idx) Then
            If reader.IsDBNull(idx) Then
                _quantity_outstanding = Nothing
            Else
                ' When QUANTITY_ARRIVED is null the query counts it as 0 arrived, so the whole
                ' ordered quantity is outstanding.
                _quantity_outstanding = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("supplier_itemcode", idx) Then
            If reader.IsDBNull(idx) Then
                _supplier_itemcode = Nothing
            Else
                _supplier_itemcode = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("list_price", idx) Then
            If reader.IsDBNull(idx) Then
                _list_price = Nothing
            Else
                ' Null when the order's supplier has no STOCK_SUPPLIER row for the item. It then
                ' loads as 0, the same as a real zero price.
                _list_price = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("list_date", idx) Then
            If reader.IsDBNull(idx) Then
                _list_date = Nothing
            Else
                ' Empty under the same missing-row condition as list_price, so the two are empty
                ' together when that row is absent.
                _list_date = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("unit_price_exc", idx) Then
            If reader.IsDBNull(idx) Then
                _unit_price_exc = Nothing
            Else
                _unit_price_exc = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("unit_price_inc", idx) Then
            If reader.IsDBNull(idx) Then
                _unit_price_inc = Nothing
            Else
                _unit_price_inc = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("line_total_exc", idx) Then
            If reader.IsDBNull(idx) Then
                _line_total_exc = Nothing
            Else
                _line_total_exc = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("line_total_inc", idx) Then
            If reader.IsDBNull(idx) Then
                _line_total_inc = Nothing
            Else
                ' Read as stored on the line, like the other three price columns.
                _line_total_inc = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("empcode", idx) Then
            If reader.IsDBNull(idx) Then
                _empcode = Nothing
            Else
                _empcode = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("note", idx) Then
            If reader.IsDBNull(idx) Then
                _note = Nothing
            Else
                _note = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("grvnos", idx) Then
            If reader.IsDBNull(idx) Then
                _grvnos = Nothing
            Else
                ' Comma-separated goods-received numbers for the whole order, not just this line,
                ' capped at 3200 characters. Null when the order has none.
                _grvnos = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("jobcardnos", idx) Then
            If reader.IsDBNull(idx) Then
                _jobcardnos = Nothing
            Else
                ' Comma-separated job card numbers linked to this line only. Null when none are
                ' linked.
                _jobcardnos = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("branchno", idx) Then
            If reader.IsDBNull(idx) Then
                _branchno = Nothing
            Else
                ' Branch and warehouse numbers read the header's own columns, so they can be set
                ' even when their name lookups came back null.
                _branchno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("warehouseno", idx) Then
            If reader.IsDBNull(idx) Then
                _warehouseno = Nothing
            Else
                _warehouseno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("branch_name", idx) Then
            If reader.IsDBNull(idx) Then
                _branch_name = Nothing
            Else
                _branch_name = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("warehouse_name", idx) Then
            If reader.IsDBNull(idx) Then
                _warehouse_name = Nothing
            Else
                _warehouse_name = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("weight", idx) Then
            If reader.IsDBNull(idx) Then
                _weight = Nothing
            Else
                ' The query computes this as mass_kg cast to double precision times UNIT_QUANTITY.
                ' A null in either gives a null, which loads as 0.
                _weight = reader.GetDecimal(idx)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The query returns one row per order-detail line that has a matching order, stock item and
    ''' unit-price row. The three INNER JOINs drop any line that lacks one of these. Supplier,
    ''' supplier-item, employee, goods-received, branch and warehouse are LEFT JOINs, so their
    ''' columns come back null when there is no match. The query has no WHERE or ORDER BY of its
    ''' own.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __SQL_Select_All As String
        Get
            ' The grvnolookup CTE groups ST_GOODS_RECEIVING by ORDERNO and joins each group's
            ' grvno values with list(), skipping rows with a null orderno. SUBSTRING keeps the
            ' first 3200 characters, so a longer list can be cut partway through a number. The
            ' query sets no order for the listed values, and the jobcardnos subquery uses list()
            ' the same way for one line. STOCK_SUPPLIER is matched on both item and supplier, so
            ' each extra match for that pair adds another row for the same line.
            Return <sql><![CDATA[with grvnolookup as (
select ORDERNO,
cast(SUBSTRING(list(grvno) FROM 1 FOR 3200) as VARCHAR(3200))
 as grvnos 
from ST_GOODS_RECEIVING where orderno is not null group by ORDERNO
)

SELECT
  ST_ORDER_DETAIL.orderdetailno,
  ST_ORDER.ORDERNO,
  ST_ORDER.IS_ORDERED,
  ST_ORDER.IS_ARRIVED_PARTIAL,
  ST_ORDER.IS_ARRIVED,
  ST_ORDER.IS_CANCELLED,
  ST_ORDER_DETAIL.DESCRIPTION,
  ST_ORDER_DETAIL.QUANTITY,
  ST_ORDER_DETAIL.STOCKNO,
  STMASTER.STCODE,
  STOCK_UNIT_PRICE.UNIT_NAME,
  ST_ORDER_DETAIL.QUANTITY_ARRIVED,
  coalesce(ST_ORDER_DETAIL.QUANTITY_CANCELLED,0) as QUANTITY_CANCELLED,
  ST_ORDER_DETAIL.QUANTITY_MAINUNIT,
  ST_ORDER.ORDERED_DATE,             
  CRMASTER.CRCODE as supplier_code,
  CRMASTER.NAMETRADING as supplier_nametrading, 
  ST_ORDER_DETAIL.QUANTITY-coalesce(ST_ORDER_DETAIL.QUANTITY_ARRIVED,0)-coalesce(ST_ORDER_DETAIL.QUANTITY_CANCELLED,0) as quantity_outstanding,
  coalesce(STOCK_SUPPLIER.SUPPLIER_STCODE,stmaster.supplierstno) as supplier_itemcode,
  STOCK_SUPPLIER.LIST_PRICE,
  STOCK_SUPPLIER.LIST_DATE,
  ST_ORDER_DETAIL.UNIT_PRICE_EXC,
  ST_ORDER_DETAIL.UNIT_PRICE_INC,
  ST_ORDER_DETAIL.LINE_TOTAL_EXC,
  ST_ORDER_DETAIL.LINE_TOTAL_INC,
  EMPLOYEES.EMPCODE,
  ST_ORDER.NOTE,
  grvnolookup.grvnos as grvnos,
  (select list(jobcardno) from ST_ORDER_LNKDETAILJOBCARD WHERE ST_ORDER_LNKDETAILJOBCARD.orderdetailno = ST_ORDER_DETAIL.orderdetailno) as jobcardnos,
  ST_ORDER.BRANCHNO,
  ST_ORDER.WAREHOUSENO,
  C_BRANCHES.BRANCH_NAME,
  STOCK_WAREHOUSE.NAME as warehouse_name,
  cast(STMASTER.mass_kg as double precision) * STOCK_UNIT_PRICE.UNIT_QUANTITY as weight
FROM
  ST_ORDER_DETAIL
  INNER JOIN ST_ORDER ON ST_ORDER_DETAIL.ORDERNO = ST_ORDER.ORDERNO
  INNER JOIN STMASTER ON ST_ORDER_DETAIL.STOCKNO = STMASTER.STOCKNO
  INNER JOIN STOCK_UNIT_PRICE ON ST_ORDER_DETAIL.UNITNO = STOCK_UNIT_PRICE.PRICENO
  LEFT JOIN CRMASTER ON ST_ORDER.SUPPLIERNO = CRMASTER.CREDITORNO
  LEFT JOIN STOCK_SUPPLIER ON STOCK_SUPPLIER.STOCKNO = STMASTER.STOCKNO AND ST_ORDER.SUPPLIERNO = STOCK_SUPPLIER.SUPPLIERNO
  LEFT JOIN EMPLOYEES ON ST_ORDER.EMPNO = EMPLOYEES.EMPNO
  left join grvnolookup on grvnolookup.orderno = ST_ORDER.ORDERNO
  left join C_BRANCHES on (ST_ORDER.BRANCHNO = C_BRANCHES.BRANCHNO)
  left join STOCK_WAREHOUSE on ST_ORDER.WAREHOUSENO = STOCK_WAREHOUSE.WAREHOUSENO  
  ]]></sql>.Value
        End Get
    End Property

    ''' <summary>
    ''' Counts the rows of the same select by wrapping it as a derived table. The inner text must
    ''' stay identical to __SQL_Select_All, or the count and the loaded rows disagree, including the
    ''' extra rows from repeated STOCK_SUPPLIER matches.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __SQL_Count_All As String
        Get
            ' The outer query adds only count(*) and a closing parenthesis around the same text.
            ' The inner select still lists every column, including the jobcardnos subquery, though
            ' only the row count comes back.
            Return <sql><![CDATA[SELECT count(*) FROM (with grvnolookup as (
select ORDERNO,
cast(SUBSTRING(list(grvno) FROM 1 FOR 3200) as VARCHAR(3200))
 as grvnos 
from ST_GOODS_RECEIVING where orderno is not null group by ORDERNO
)

SELECT
  ST_ORDER_DETAIL.orderdetailno,
  ST_ORDER.ORDERNO,
  ST_ORDER.IS_ORDERED,
  ST_ORDER.IS_ARRIVED_PARTIAL,
  ST_ORDER.IS_ARRIVED,
  ST_ORDER.IS_CANCELLED,
  ST_ORDER_DETAIL.DESCRIPTION,
  ST_ORDER_DETAIL.QUANTITY,
  ST_ORDER_DETAIL.STOCKNO,
  STMASTER.STCODE,
  STOCK_UNIT_PRICE.UNIT_NAME,
  ST_ORDER_DETAIL.QUANTITY_ARRIVED,
  coalesce(ST_ORDER_DETAIL.QUANTITY_CANCELLED,0) as QUANTITY_CANCELLED,
  ST_ORDER_DETAIL.QUANTITY_MAINUNIT,
  ST_ORDER.ORDERED_DATE,             
  CRMASTER.CRCODE as supplier_code,
  CRMASTER.NAMETRADING as supplier_nametrading, 
  ST_ORDER_DETAIL.QUANTITY-coalesce(ST_ORDER_DETAIL.QUANTITY_ARRIVED,0)-coalesce(ST_ORDER_DETAIL.QUANTITY_CANCELLED,0) as quantity_outstanding,
  coalesce(STOCK_SUPPLIER.SUPPLIER_STCODE,stmaster.supplierstno) as supplier_itemcode,
  STOCK_SUPPLIER.LIST_PRICE,
  STOCK_SUPPLIER.LIST_DATE,
  ST_ORDER_DETAIL.UNIT_PRICE_EXC,
  ST_ORDER_DETAIL.UNIT_PRICE_INC,
  ST_ORDER_DETAIL.LINE_TOTAL_EXC,
  ST_ORDER_DETAIL.LINE_TOTAL_INC,
  EMPLOYEES.EMPCODE,
  ST_ORDER.NOTE,
  grvnolookup.grvnos as grvnos,
  (select list(jobcardno) from ST_ORDER_LNKDETAILJOBCARD WHERE ST_ORDER_LNKDETAILJOBCARD.orderdetailno = ST_ORDER_DETAIL.orderdetailno) as jobcardnos,
  ST_ORDER.BRANCHNO,
  ST_ORDER.WAREHOUSENO,
  C_BRANCHES.BRANCH_NAME,
  STOCK_WAREHOUSE.NAME as warehouse_name,
  cast(STMASTER.mass_kg as double precision) * STOCK_UNIT_PRICE.UNIT_QUANTITY as weight
FROM
  ST_ORDER_DETAIL
  INNER JOIN ST_ORDER ON ST_ORDER_DETAIL.ORDERNO = ST_ORDER.ORDERNO
  INNER JOIN STMASTER ON ST_ORDER_DETAIL.STOCKNO = STMASTER.STOCKNO
  INNER JOIN STOCK_UNIT_PRICE ON ST_ORDER_DETAIL.UNITNO = STOCK_UNIT_PRICE.PRICENO
  LEFT JOIN CRMASTER ON ST_ORDER.SUPPLIERNO = CRMASTER.CREDITORNO
  LEFT JOIN STOCK_SUPPLIER ON STOCK_SUPPLIER.STOCKNO = STMASTER.STOCKNO AND ST_ORDER.SUPPLIERNO = STOCK_SUPPLIER.SUPPLIERNO
  LEFT JOIN EMPLOYEES ON ST_ORDER.EMPNO = EMPLOYEES.EMPNO
  left join grvnolookup on grvnolookup.orderno = ST_ORDER.ORDERNO
  left join C_BRANCHES on (ST_ORDER.BRANCHNO = C_BRANCHES.BRANCHNO)
  left join STOCK_WAREHOUSE on ST_ORDER.WAREHOUSENO = STOCK_WAREHOUSE.WAREHOUSENO  
  )]]></sql>.Value
        End Get
    End Property

End Class
End Namespace
