' Loads, holds and hands back one row of a select that pairs each recurring invoice line with its
' header, customer, stock item, stock group, VAT row and unit price row. Rows enter through
' _FromSQLReader or _FromDictionary. _FromSQLReader takes a reader already positioned on a row,
' plus a map from lower-case column names to ordinals. After loading, each property assignment
' goes through a setter that compares the old and new values before calling the inherited
' PropertyHasChanged. _ToDictionary turns the fields back into name/value pairs that
' _FromDictionary accepts, and __SQL_Count_All counts the rows of the select that __SQL_Select_All
' returns. The overrides for table name and key report that the row has neither.
Imports System.Runtime.Serialization

Namespace Queries
''' <summary>
''' Record for one recurring invoice line, joined with its invoice header, customer, stock item,
''' stock group, VAT row and unit price row by __SQL_Select_All. The property setters raise
''' PropertyHasChanged only when a value really changes. _FromDictionary and _FromSQLReader write
''' the backing fields directly and raise nothing. The key names in _Fields, _FromDictionary,
''' _ToDictionary and _FromSQLReader must match each other and the column names the query returns,
''' or that value is silently skipped.
''' </summary>
Public Class invoice_recurring_detail
    Inherits DDBaseGeneric(Of invoice_recurring_detail)

    ''' <summary>
    ''' Returns a fixed literal. Nothing recomputes it when the SQL below is edited, so it only
    ''' changes when the literal itself is changed.
    ''' </summary>
    <IgnoreDataMember> _
    Public ReadOnly Property __qhash As String
        Get
            ' Being read-only, this value has no entry in _Fields, _ToDictionary, _FromDictionary
            ' or _FromSQLReader. No loaded row or dictionary can change what it returns.
            Return "534b94152748fd46826bc78bb3608e27854fa00f"
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing because the rows come from a multi-table join rather than one table, so
    ''' there is no single table name to give.
    ''' </summary>
    <IgnoreDataMember> _
    Public Overrides ReadOnly Property __table As String
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' This joined row has no primary key. The getter always returns Nothing and the setter
    ''' discards what is assigned, so reading back after a set still gives Nothing.
    ''' </summary>
    <IgnoreDataMember> _
    Public Overrides Property __primarykey As Object
        Get
            Return Nothing
        End Get
        Set(value As Object)

        End Set
    End Property

    ''' <summary>
    ''' An empty string rather than Nothing, matching the absent primary key above, so callers get
    ''' no key column name to filter on.
    ''' </summary>
    <IgnoreDataMember> _
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Filled from INV_RECUR_INVOICE_DETAIL.* and read with GetInt32. __primarykey does not expose
    ''' it and always reads Nothing, so code that needs to tell one loaded line from another has to
    ''' read this property directly.
    ''' </summary>
    Private _recurinvoicedetailno As Nullable(Of Int32)
    <DataMember()> _
    Public Overridable Property recurinvoicedetailno As Nullable(Of Int32)
        Get
            Return _recurinvoicedetailno
        End Get
        Set(value As Nullable(Of Int32))
            ' Change rule for nullable fields. Clearing an already empty field is no change, and
            ' clearing a set field is a change. A new value is a change unless it equals the
            ' stored one. When a value is given and the field is empty, Equals sees Nothing and
            ' returns False, so that counts as a change too.
            Dim changed As Boolean = False
            ' Worked cases: stored Nothing and value Nothing raise nothing. Stored 7 and value
            ' Nothing raise the event. Stored Nothing and value 7 raise it. Stored 7 and value 7
            ' stay quiet. Every other Int32? and DateTime? setter below follows the same four
            ' cases.
            If Not value.HasValue Then
                If _recurinvoicedetailno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_recurinvoicedetailno) Then
                changed = True
            End If

            ' The field is stored before PropertyHasChanged runs, so a handler that reads the
            ' property sees the new value. Assigning the same value again raises nothing.
            If changed Then
                _recurinvoicedetailno = value
                PropertyHasChanged("recurinvoicedetailno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The query joins INV_RECUR_INVOICE on this column. Setting it only stores the number and
    ''' raises the event. Header-derived fields such as invoiceamt, next_date and orderno keep the
    ''' values of the header that was joined when the row was loaded.
    ''' </summary>
    Private _recurinvoiceno As Nullable(Of Int32)
    <DataMember()> _
    Public Overridable Property recurinvoiceno As Nullable(Of Int32)
        Get
            Return _recurinvoiceno
        End Get
        Set(value As Nullable(Of Int32))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _recurinvoiceno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_recurinvoiceno) Then
                changed = True
            End If

            If changed Then
                _recurinvoiceno = value
                PropertyHasChanged("recurinvoiceno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The line's own DESCRIPTION from INV_RECUR_INVOICE_DETAIL.*. The stock group and VAT
    ''' descriptions also come from DESCRIPTION columns, but they arrive aliased as stock_group and
    ''' vatdescr and are kept in those fields instead.
    ''' </summary>
    Private _description As String
    <DataMember()> _
    Public Overridable Property description As String
        Get
            Return _description
        End Get
        Set(value As String)
            ' The comparison is ordinal and case-sensitive, so "abc" replacing "ABC" is a change.
            ' An empty string replacing Nothing, or the reverse, is also a change, because the two
            ' are kept apart here.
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
    ''' The setter does no range check, so values below 0 or above 100 are stored and reported like
    ''' any other. Nothing here recomputes linetotal_exc, linetotal_inc or vatamount when this
    ''' changes; those keep their loaded values.
    ''' </summary>
    Private _discount_perc As Decimal
    <DataMember()> _
    Public Overridable Property discount_perc As Decimal
        Get
            Return _discount_perc
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            ' Decimal inequality compares numeric value, not scale. Setting 1.00 over a stored 1.0
            ' is no change, and the stored 1.0 keeps its scale.
            If _discount_perc <> value Then
                changed = True
            End If

            If changed Then
                _discount_perc = value
                PropertyHasChanged("discount_perc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored as read. No code here ties it to quantity times unitprice_exc or applies
    ''' discount_perc, so a change to any of those raises only its own event and leaves this total
    ''' as it was.
    ''' </summary>
    Private _linetotal_exc As Decimal
    <DataMember()> _
    Public Overridable Property linetotal_exc As Decimal
        Get
            Return _linetotal_exc
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _linetotal_exc <> value Then
                changed = True
            End If

            If changed Then
                _linetotal_exc = value
                PropertyHasChanged("linetotal_exc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Independent of linetotal_exc and vatamount in this class. For example, setting linetotal_exc
    ''' to 100 leaves linetotal_inc at whatever value was loaded.
    ''' </summary>
    Private _linetotal_inc As Decimal
    <DataMember()> _
    Public Overridable Property linetotal_inc As Decimal
        Get
            Return _linetotal_inc
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _linetotal_inc <> value Then
                changed = True
            End If

            If changed Then
                _linetotal_inc = value
                PropertyHasChanged("linetotal_inc")
            End If
        End Set
    End Property

    Private _lookupcode As String
    <DataMember()> _
    Public Overridable Property lookupcode As String
        Get
            Return _lookupcode
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _lookupcode IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_lookupcode) Then
                changed = True
            End If

            If changed Then
                _lookupcode = value
                PropertyHasChanged("lookupcode")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The line's NOTE column, read through INV_RECUR_INVOICE_DETAIL.*. The header's note goes to
    ''' invoice_note instead, and this class never merges or copies between the two.
    ''' </summary>
    Private _note As String
    <DataMember()> _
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
    ''' Int32? fields keep a database null as an empty value, so HasValue tells a null apart from 0.
    ''' The Decimal and Boolean fields cannot make that distinction once loaded.
    ''' </summary>
    Private _orderer As Nullable(Of Int32)
    <DataMember()> _
    Public Overridable Property orderer As Nullable(Of Int32)
        Get
            Return _orderer
        End Get
        Set(value As Nullable(Of Int32))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _orderer.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_orderer) Then
                changed = True
            End If

            If changed Then
                _orderer = value
                PropertyHasChanged("orderer")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Also a factor in weight_ext, which the query computes from it. With a weight of 2.5 and
    ''' quantity changed here from 4 to 6, weight_ext stays at 10 until the row is loaded again.
    ''' </summary>
    Private _quantity As Decimal
    <DataMember()> _
    Public Overridable Property quantity As Decimal
        Get
            Return _quantity
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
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
    ''' The query joins STOCK_UNIT_PRICE.PRICENO on this column, and unitname is that row's
    ''' UNIT_NAME. Changing this number does not update unitname, which keeps the name from the unit
    ''' price row joined at load time.
    ''' </summary>
    Private _stock_unit As Nullable(Of Int32)
    <DataMember()> _
    Public Overridable Property stock_unit As Nullable(Of Int32)
        Get
            Return _stock_unit
        End Get
        Set(value As Nullable(Of Int32))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _stock_unit.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_stock_unit) Then
                changed = True
            End If

            If changed Then
                _stock_unit = value
                PropertyHasChanged("stock_unit")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The query joins STMASTER.STOCKNO on this column. stcode, weight and weight_ext come through
    ''' that join, and stock_group comes through it as well. A null or unmatched stockno therefore
    ''' loads with stcode and stock_group empty and both weights 0. Setting a new value here changes
    ''' none of them.
    ''' </summary>
    Private _stockno As Nullable(Of Int32)
    <DataMember()> _
    Public Overridable Property stockno As Nullable(Of Int32)
        Get
            Return _stockno
        End Get
        Set(value As Nullable(Of Int32))
            Dim changed As Boolean = False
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
    ''' No code here derives unitprice_inc from this price or from the VAT rate. Each price is
    ''' stored exactly as read from the line, and each raises only its own event when changed.
    ''' </summary>
    Private _unitprice_exc As Decimal
    <DataMember()> _
    Public Overridable Property unitprice_exc As Decimal
        Get
            Return _unitprice_exc
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _unitprice_exc <> value Then
                changed = True
            End If

            If changed Then
                _unitprice_exc = value
                PropertyHasChanged("unitprice_exc")
            End If
        End Set
    End Property

    Private _unitprice_inc As Decimal
    <DataMember()> _
    Public Overridable Property unitprice_inc As Decimal
        Get
            Return _unitprice_inc
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _unitprice_inc <> value Then
                changed = True
            End If

            If changed Then
                _unitprice_inc = value
                PropertyHasChanged("unitprice_inc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' A stored amount from the line. Nothing here derives it from vattype, linetotal_exc or
    ''' linetotal_inc, so those can be changed without this value moving.
    ''' </summary>
    Private _vatamount As Decimal
    <DataMember()> _
    Public Overridable Property vatamount As Decimal
        Get
            Return _vatamount
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _vatamount <> value Then
                changed = True
            End If

            If changed Then
                _vatamount = value
                PropertyHasChanged("vatamount")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The query joins C_VATTABLE.VATNO on this column to obtain vatdescr. A vattype with no VAT
    ''' row loads vatdescr as Nothing. Changing vattype here refreshes neither vatdescr nor
    ''' vatamount.
    ''' </summary>
    Private _vattype As Nullable(Of Int32)
    <DataMember()> _
    Public Overridable Property vattype As Nullable(Of Int32)
        Get
            Return _vattype
        End Get
        Set(value As Nullable(Of Int32))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _vattype.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_vattype) Then
                changed = True
            End If

            If changed Then
                _vattype = value
                PropertyHasChanged("vattype")
            End If
        End Set
    End Property

    Private _is_grouper As Boolean
    <DataMember()> _
    Public Overridable Property is_grouper As Boolean
        Get
            Return _is_grouper
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            ' For a Boolean the only changes are False to True and True to False. Assigning the
            ' current value again raises nothing.
            If _is_grouper <> value Then
                changed = True
            End If

            If changed Then
                _is_grouper = value
                PropertyHasChanged("is_grouper")
            End If
        End Set
    End Property

    Private _group_heading As String
    <DataMember()> _
    Public Overridable Property group_heading As String
        Get
            Return _group_heading
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _group_heading IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_group_heading) Then
                changed = True
            End If

            If changed Then
                _group_heading = value
                PropertyHasChanged("group_heading")
            End If
        End Set
    End Property

    Private _description_long As String
    <DataMember()> _
    Public Overridable Property description_long As String
        Get
            Return _description_long
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _description_long IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_description_long) Then
                changed = True
            End If

            If changed Then
                _description_long = value
                PropertyHasChanged("description_long")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Taken from DBMASTER, so it is Nothing when the line has no header or when the header's
    ''' customer has no DBMASTER row.
    ''' </summary>
    Private _dbcode As String
    <DataMember()> _
    Public Overridable Property dbcode As String
        Get
            Return _dbcode
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _dbcode IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_dbcode) Then
                changed = True
            End If

            If changed Then
                _dbcode = value
                PropertyHasChanged("dbcode")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Comes from DBMASTER, which is joined on the header's CUSTNO. It is empty when no customer
    ''' row matches, even if the header holds a customer number.
    ''' </summary>
    Private _custno As Nullable(Of Int32)
    <DataMember()> _
    Public Overridable Property custno As Nullable(Of Int32)
        Get
            Return _custno
        End Get
        Set(value As Nullable(Of Int32))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _custno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_custno) Then
                changed = True
            End If

            If changed Then
                _custno = value
                PropertyHasChanged("custno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' A customer-side number from DBMASTER, not from the line or the header. It is empty both when
    ''' the customer row holds a null here and when no customer row was joined at all.
    ''' </summary>
    Private _clerkno_empno As Nullable(Of Int32)
    <DataMember()> _
    Public Overridable Property clerkno_empno As Nullable(Of Int32)
        Get
            Return _clerkno_empno
        End Get
        Set(value As Nullable(Of Int32))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _clerkno_empno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_clerkno_empno) Then
                changed = True
            End If

            If changed Then
                _clerkno_empno = value
                PropertyHasChanged("clerkno_empno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Also from DBMASTER through the header's CUSTNO, so it is empty for a line without a header
    ''' or a matching customer.
    ''' </summary>
    Private _dealerno As Nullable(Of Int32)
    <DataMember()> _
    Public Overridable Property dealerno As Nullable(Of Int32)
        Get
            Return _dealerno
        End Get
        Set(value As Nullable(Of Int32))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _dealerno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_dealerno) Then
                changed = True
            End If

            If changed Then
                _dealerno = value
                PropertyHasChanged("dealerno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' A header value repeated on every line of the same recurring invoice, since the join yields
    ''' one row per line. Summing it across lines counts it once per line. For example, a header of
    ''' 300 with three lines gives 900.
    ''' </summary>
    Private _invoiceamt As Decimal
    <DataMember()> _
    Public Overridable Property invoiceamt As Decimal
        Get
            Return _invoiceamt
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _invoiceamt <> value Then
                changed = True
            End If

            If changed Then
                _invoiceamt = value
                PropertyHasChanged("invoiceamt")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Header column. A line whose RECURINVOICENO matches no header loads it as empty, the same as
    ''' a header that was never processed and holds a null.
    ''' </summary>
    Private _last_processed As Nullable(Of DateTime)
    <DataMember()> _
    Public Overridable Property last_processed As Nullable(Of DateTime)
        Get
            Return _last_processed
        End Get
        Set(value As Nullable(Of DateTime))
            ' Equals on DateTime compares ticks only and ignores Kind, so the same clock time with
            ' a different Kind is not a change.
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _last_processed.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_last_processed) Then
                changed = True
            End If

            If changed Then
                _last_processed = value
                PropertyHasChanged("last_processed")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Header date. This class does not check that begin_date precedes end_date, so either can be
    ''' set to any value, including one after the other.
    ''' </summary>
    Private _begin_date As Nullable(Of DateTime)
    <DataMember()> _
    Public Overridable Property begin_date As Nullable(Of DateTime)
        Get
            Return _begin_date
        End Get
        Set(value As Nullable(Of DateTime))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _begin_date.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_begin_date) Then
                changed = True
            End If

            If changed Then
                _begin_date = value
                PropertyHasChanged("begin_date")
            End If
        End Set
    End Property

    Private _end_date As Nullable(Of DateTime)
    <DataMember()> _
    Public Overridable Property end_date As Nullable(Of DateTime)
        Get
            Return _end_date
        End Get
        Set(value As Nullable(Of DateTime))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _end_date.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_end_date) Then
                changed = True
            End If

            If changed Then
                _end_date = value
                PropertyHasChanged("end_date")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Header column. A header without an interval and a line with no header both load it as an
    ''' empty value, so HasValue alone cannot tell which case applies.
    ''' </summary>
    Private _interval As Nullable(Of Int32)
    <DataMember()> _
    Public Overridable Property interval As Nullable(Of Int32)
        Get
            Return _interval
        End Get
        Set(value As Nullable(Of Int32))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _interval.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_interval) Then
                changed = True
            End If

            If changed Then
                _interval = value
                PropertyHasChanged("interval")
            End If
        End Set
    End Property

    ''' <summary>
    ''' days_till_next is derived from this column in the query only. Setting next_date here does
    ''' not change days_till_next. For example, a row loaded with next_date ten days ahead keeps
    ''' days_till_next at 10 after next_date is moved.
    ''' </summary>
    Private _next_date As Nullable(Of DateTime)
    <DataMember()> _
    Public Overridable Property next_date As Nullable(Of DateTime)
        Get
            Return _next_date
        End Get
        Set(value As Nullable(Of DateTime))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _next_date.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_next_date) Then
                changed = True
            End If

            If changed Then
                _next_date = value
                PropertyHasChanged("next_date")
            End If
        End Set
    End Property

    ''' <summary>
    ''' A header total, repeated on each line of the invoice like invoiceamt. It loads as 0 when the
    ''' line has no header, which cannot be told apart from a header whose total really is 0.
    ''' </summary>
    Private _totalinc As Decimal
    <DataMember()> _
    Public Overridable Property totalinc As Decimal
        Get
            Return _totalinc
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _totalinc <> value Then
                changed = True
            End If

            If changed Then
                _totalinc = value
                PropertyHasChanged("totalinc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Like totalinc, a header value. Nothing here recomputes it from the lines' linetotal_exc, so
    ''' editing a line total leaves it unchanged.
    ''' </summary>
    Private _totalex As Decimal
    <DataMember()> _
    Public Overridable Property totalex As Decimal
        Get
            Return _totalex
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _totalex <> value Then
                changed = True
            End If

            If changed Then
                _totalex = value
                PropertyHasChanged("totalex")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Filled by the query as whole days from today to next_date. See __SQL_Select_All for how a
    ''' missing next date is shown.
    ''' </summary>
    Private _days_till_next As Nullable(Of Int32)
    <DataMember()> _
    Public Overridable Property days_till_next As Nullable(Of Int32)
        Get
            Return _days_till_next
        End Get
        Set(value As Nullable(Of Int32))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _days_till_next.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_days_till_next) Then
                changed = True
            End If

            If changed Then
                _days_till_next = value
                PropertyHasChanged("days_till_next")
            End If
        End Set
    End Property

    ''' <summary>
    ''' A customer flag from DBMASTER. A missing customer row or a null column both load as False,
    ''' the same as a stored False.
    ''' </summary>
    Private _has_dtorder As Boolean
    <DataMember()> _
    Public Overridable Property has_dtorder As Boolean
        Get
            Return _has_dtorder
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _has_dtorder <> value Then
                changed = True
            End If

            If changed Then
                _has_dtorder = value
                PropertyHasChanged("has_dtorder")
            End If
        End Set
    End Property

    ''' <summary>
    ''' DBMASTER.NAME. It is Nothing when either the header join or the customer join found no row.
    ''' </summary>
    Private _name As String
    <DataMember()> _
    Public Overridable Property name As String
        Get
            Return _name
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _name IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_name) Then
                changed = True
            End If

            If changed Then
                _name = value
                PropertyHasChanged("name")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Customer-side number from DBMASTER, empty when no customer row was joined.
    ''' </summary>
    Private _rep_empno As Nullable(Of Int32)
    <DataMember()> _
    Public Overridable Property rep_empno As Nullable(Of Int32)
        Get
            Return _rep_empno
        End Get
        Set(value As Nullable(Of Int32))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _rep_empno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_rep_empno) Then
                changed = True
            End If

            If changed Then
                _rep_empno = value
                PropertyHasChanged("rep_empno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Not a stored column. The query always yields 0 for it, so every load starts False and the
    ''' flag reflects only what is set afterwards in memory.
    ''' </summary>
    Private _selected As Boolean
    <DataMember()> _
    Public Overridable Property selected As Boolean
        Get
            Return _selected
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            ' Every load from the reader starts the flag False. So after a load, the first
            ' assignment of True raises the event, and assigning False first raises nothing.
            If _selected <> value Then
                changed = True
            End If

            If changed Then
                _selected = value
                PropertyHasChanged("selected")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Header column. It is Nothing for a line without a matching header.
    ''' </summary>
    Private _orderno As String
    <DataMember()> _
    Public Overridable Property orderno As String
        Get
            Return _orderno
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _orderno IsNot Nothing Then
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
    ''' Holds the header's NOTE, aliased in the query so it does not collide with the line's own
    ''' note column from INV_RECUR_INVOICE_DETAIL.*.
    ''' </summary>
    Private _invoice_note As String
    <DataMember()> _
    Public Overridable Property invoice_note As String
        Get
            Return _invoice_note
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _invoice_note IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_invoice_note) Then
                changed = True
            End If

            If changed Then
                _invoice_note = value
                PropertyHasChanged("invoice_note")
            End If
        End Set
    End Property

    ''' <summary>
    ''' A header flag. It loads as False when the line has no header, the same as a header that
    ''' stores False.
    ''' </summary>
    Private _is_auto_escalation As Boolean
    <DataMember()> _
    Public Overridable Property is_auto_escalation As Boolean
        Get
            Return _is_auto_escalation
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _is_auto_escalation <> value Then
                changed = True
            End If

            If changed Then
                _is_auto_escalation = value
                PropertyHasChanged("is_auto_escalation")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Header date, loaded empty when there is no header row or the column is null. This class does
    ''' not derive it from escalation_interval or any other field.
    ''' </summary>
    Private _escalation_date As Nullable(Of DateTime)
    <DataMember()> _
    Public Overridable Property escalation_date As Nullable(Of DateTime)
        Get
            Return _escalation_date
        End Get
        Set(value As Nullable(Of DateTime))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _escalation_date.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_escalation_date) Then
                changed = True
            End If

            If changed Then
                _escalation_date = value
                PropertyHasChanged("escalation_date")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Header number, stored as read. It is not combined with escalation_date or
    ''' escalation_percentage anywhere in this class.
    ''' </summary>
    Private _escalation_interval As Nullable(Of Int32)
    <DataMember()> _
    Public Overridable Property escalation_interval As Nullable(Of Int32)
        Get
            Return _escalation_interval
        End Get
        Set(value As Nullable(Of Int32))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _escalation_interval.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_escalation_interval) Then
                changed = True
            End If

            If changed Then
                _escalation_interval = value
                PropertyHasChanged("escalation_interval")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only stored and compared here. No escalation is applied to prices or totals by this class. A
    ''' missing header loads it as 0.
    ''' </summary>
    Private _escalation_percentage As Decimal
    <DataMember()> _
    Public Overridable Property escalation_percentage As Decimal
        Get
            Return _escalation_percentage
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _escalation_percentage <> value Then
                changed = True
            End If

            If changed Then
                _escalation_percentage = value
                PropertyHasChanged("escalation_percentage")
            End If
        End Set
    End Property

    ''' <summary>
    ''' A header flag that loads as False when the line has no header row.
    ''' </summary>
    Private _is_contract_paid As Boolean
    <DataMember()> _
    Public Overridable Property is_contract_paid As Boolean
        Get
            Return _is_contract_paid
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _is_contract_paid <> value Then
                changed = True
            End If

            If changed Then
                _is_contract_paid = value
                PropertyHasChanged("is_contract_paid")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Header date, empty when the header has none or the line has no header.
    ''' </summary>
    Private _renewal_date As Nullable(Of DateTime)
    <DataMember()> _
    Public Overridable Property renewal_date As Nullable(Of DateTime)
        Get
            Return _renewal_date
        End Get
        Set(value As Nullable(Of DateTime))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _renewal_date.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_renewal_date) Then
                changed = True
            End If

            If changed Then
                _renewal_date = value
                PropertyHasChanged("renewal_date")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Header column kept as read. This class does not interpret it together with interval.
    ''' </summary>
    Private _intervaltype As String
    <DataMember()> _
    Public Overridable Property intervaltype As String
        Get
            Return _intervaltype
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _intervaltype IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_intervaltype) Then
                changed = True
            End If

            If changed Then
                _intervaltype = value
                PropertyHasChanged("intervaltype")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read from DBMASTER through the header's customer. It loads as False when no customer row
    ''' matches, since a null becomes False.
    ''' </summary>
    Private _aktief As Boolean
    <DataMember()> _
    Public Overridable Property aktief As Boolean
        Get
            Return _aktief
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            ' A loaded False may come from a missing customer row. Assigning True over it still
            ' raises PropertyHasChanged for aktief.
            If _aktief <> value Then
                changed = True
            End If

            If changed Then
                _aktief = value
                PropertyHasChanged("aktief")
            End If
        End Set
    End Property

    ''' <summary>
    ''' STMASTER.STCODE. It is Nothing when stockno is null or matches no stock item.
    ''' </summary>
    Private _stcode As String
    <DataMember()> _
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
    ''' STGROUPS.DESCRIPTION, aliased in the query so it does not collide with the line's
    ''' description column.
    ''' </summary>
    Private _stock_group As String
    <DataMember()> _
    Public Overridable Property stock_group As String
        Get
            Return _stock_group
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _stock_group IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_stock_group) Then
                changed = True
            End If

            If changed Then
                _stock_group = value
                PropertyHasChanged("stock_group")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Per-unit MASS_KG of the stock item. It loads as 0 when the line has no stock item or the
    ''' mass is null.
    ''' </summary>
    Private _weight As Decimal
    <DataMember()> _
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
    ''' Line weight computed by the query as MASS_KG times quantity. For example, 2.5 per unit and a
    ''' quantity of 4 give 10. It is not recalculated here when quantity or weight is changed.
    ''' </summary>
    Private _weight_ext As Decimal
    <DataMember()> _
    Public Overridable Property weight_ext As Decimal
        Get
            Return _weight_ext
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _weight_ext <> value Then
                changed = True
            End If

            If changed Then
                _weight_ext = value
                PropertyHasChanged("weight_ext")
            End If
        End Set
    End Property

    ''' <summary>
    ''' C_VATTABLE.DESCRIPTION, aliased in the query so it does not collide with the line's
    ''' description column.
    ''' </summary>
    Private _vatdescr As String
    <DataMember()> _
    Public Overridable Property vatdescr As String
        Get
            Return _vatdescr
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _vatdescr IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_vatdescr) Then
                changed = True
            End If

            If changed Then
                _vatdescr = value
                PropertyHasChanged("vatdescr")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Arrives under the alias UnitName. It is Nothing when stock_unit matches no STOCK_UNIT_PRICE
    ''' row.
    ''' </summary>
    Private _unitname As String
    <DataMember()> _
    Public Overridable Property unitname As String
        Get
            Return _unitname
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _unitname IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_unitname) Then
                changed = True
            End If

            If changed Then
                _unitname = value
                PropertyHasChanged("unitname")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Maps each field name to its .NET type. A new dictionary is built on every call, so a caller
    ''' may change what it gets back without affecting later calls.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' The capacity of 52 equals the number of entries below. Keep it in step when fields are
        ' added, otherwise the dictionary just resizes.
        Dim dict AS New Dictionary(Of String, Type)(52)
        ' Each type here matches the declared property type, not the reader getter. For example,
        ' recurinvoicedetailno maps to Nullable(Of Int32) although _FromSQLReader reads it with
        ' GetInt32.
        dict("recurinvoicedetailno") = GetType(nullable(Of Int32))
        dict("recurinvoiceno") = GetType(nullable(Of Int32))
        dict("description") = GetType(String)
        dict("discount_perc") = GetType(Decimal)
        dict("linetotal_exc") = GetType(Decimal)
        dict("linetotal_inc") = GetType(Decimal)
        dict("lookupcode") = GetType(String)
        dict("note") = GetType(String)
        dict("orderer") = GetType(nullable(Of Int32))
        dict("quantity") = GetType(Decimal)
        dict("stock_unit") = GetType(nullable(Of Int32))
        dict("stockno") = GetType(nullable(Of Int32))
        dict("unitprice_exc") = GetType(Decimal)
        dict("unitprice_inc") = GetType(Decimal)
        dict("vatamount") = GetType(Decimal)
        dict("vattype") = GetType(nullable(Of Int32))
        dict("is_grouper") = GetType(Boolean)
        dict("group_heading") = GetType(String)
        dict("description_long") = GetType(String)
        dict("dbcode") = GetType(String)
        dict("custno") = GetType(nullable(Of Int32))
        dict("clerkno_empno") = GetType(nullable(Of Int32))
        dict("dealerno") = GetType(nullable(Of Int32))
        dict("invoiceamt") = GetType(Decimal)
        dict("last_processed") = GetType(nullable(Of DateTime))
        dict("begin_date") = GetType(nullable(Of DateTime))
        dict("end_date") = GetType(nullable(Of DateTime))
        dict("interval") = GetType(nullable(Of Int32))
        dict("next_date") = GetType(nullable(Of DateTime))
        dict("totalinc") = GetType(Decimal)
        dict("totalex") = GetType(Decimal)
        dict("days_till_next") = GetType(nullable(Of Int32))
        dict("has_dtorder") = GetType(Boolean)
        dict("name") = GetType(String)
        dict("rep_empno") = GetType(nullable(Of Int32))
        dict("selected") = GetType(Boolean)
        dict("orderno") = GetType(String)
        dict("invoice_note") = GetType(String)
        dict("is_auto_escalation") = GetType(Boolean)
        dict("escalation_date") = GetType(nullable(Of DateTime))
        dict("escalation_interval") = GetType(nullable(Of Int32))
        dict("escalation_percentage") = GetType(Decimal)
        dict("is_contract_paid") = GetType(Boolean)
        dict("renewal_date") = GetType(nullable(Of DateTime))
        dict("intervaltype") = GetType(String)
        dict("aktief") = GetType(Boolean)
        dict("stcode") = GetType(String)
        dict("stock_group") = GetType(String)
        dict("weight") = GetType(Decimal)
        dict("weight_ext") = GetType(Decimal)
        dict("vatdescr") = GetType(String)
        dict("unitname") = GetType(String)
        Return dict
    End Function

    ''' <summary>
    ''' Copies values from dict into the backing fields without going through the setters, so no
    ''' PropertyHasChanged is raised. A key that is absent leaves its field as it was, so a partial
    ''' dictionary updates only the fields it names.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' One variable receives every lookup. Each TryGetValue overwrites it, so no value carries
        ' over to the next field.
        Dim x As Object = Nothing

        ' Keys are matched with the comparer dict was built with. A default Dictionary is
        ' case-sensitive, so a key such as RECURINVOICEDETAILNO is ignored unless the caller used
        ' a case-insensitive comparer.
        If dict.TryGetValue("recurinvoicedetailno", x) Then
            ' DBNull.Value maps to Nothing. For Decimal and Boolean fields that means 0 and False,
            ' so after loading, a database null cannot be told apart from a real 0 or False.
            If x Is DBNull.Value Then
                _recurinvoicedetailno = Nothing
            Else
                ' A plain Nothing, as opposed to DBNull.Value, also ends as an empty nullable.
                ' That is what _ToDictionary writes for empty fields, so its output loads back
                ' unchanged.
                _recurinvoicedetailno = CType(x, Int32?)
            End If
        End If

        ' Fields are copied in declaration order. If a conversion throws part way through, the
        ' fields above are already updated and those below keep their old values.
        If dict.TryGetValue("recurinvoiceno", x) Then
            If x Is DBNull.Value Then
                _recurinvoiceno = Nothing
            Else
                _recurinvoiceno = CType(x, Int32?)
            End If
        End If

        ' CType to String goes through the VB conversion runtime. A non-string value such as a
        ' boxed number is turned into its text rather than rejected.
        If dict.TryGetValue("description", x) Then
            If x Is DBNull.Value Then
                _description = Nothing
            Else
                _description = CType(x, String)
            End If
        End If

        If dict.TryGetValue("discount_perc", x) Then
            If x Is DBNull.Value Then
                ' Nothing assigned to a Decimal field stores 0.
                _discount_perc = Nothing
            Else
                ' A plain Nothing in the dictionary also ends as 0 here, since CType(Nothing,
                ' Decimal) is 0. A string such as "12" converts to 12. A value that cannot convert
                ' throws.
                _discount_perc = CType(x, Decimal)
            End If
        End If

        If dict.TryGetValue("linetotal_exc", x) Then
            If x Is DBNull.Value Then
                _linetotal_exc = Nothing
            Else
                _linetotal_exc = CType(x, Decimal)
            End If
        End If

        If dict.TryGetValue("linetotal_inc", x) Then
            If x Is DBNull.Value Then
                _linetotal_inc = Nothing
            Else
                _linetotal_inc = CType(x, Decimal)
            End If
        End If

        If dict.TryGetValue("lookupcode", x) Then
            If x Is DBNull.Value Then
                _lookupcode = Nothing
            Else
                _lookupcode = CType(x, String)
            End If
        End If

        If dict.TryGetValue("note", x) Then
            If x Is DBNull.Value Then
                _note = Nothing
            Else
                _note = CType(x, String)
            End If
        End If

        If dict.TryGetValue("orderer", x) Then
            If x Is DBNull.Value Then
                _orderer = Nothing
            Else
                _orderer = CType(x, Int32?)
            End If
        End If

        If dict.TryGetValue("quantity", x) Then
            If x Is DBNull.Value Then
                _quantity = Nothing
            Else
                _quantity = CType(x, Decimal)
            End If
        End If

        If dict.TryGetValue("stock_unit", x) Then
            If x Is DBNull.Value Then
                _stock_unit = Nothing
            Else
                _stock_unit = CType(x, Int32?)
            End If
        End If

        If dict.TryGetValue("stockno", x) Then
            If x Is DBNull.Value Then
                _stockno = Nothing
            Else
                _stockno = CType(x, Int32?)
            End If
        End If

        If dict.TryGetValue("unitprice_exc", x) Then
            If x Is DBNull.Value Then
                _unitprice_exc = Nothing
            Else
                _unitprice_exc = CType(x, Decimal)
            End If
        End If

        If dict.TryGetValue("unitprice_inc", x) Then
            If x Is DBNull.Value Then
                _unitprice_inc = Nothing
            Else
                _unitprice_inc = CType(x, Decimal)
            End If
        End If

        If dict.TryGetValue("vatamount", x) Then
            If x Is DBNull.Value Then
                _vatamount = Nothing
            Else
                _vatamount = CType(x, Decimal)
            End If
        End If

        If dict.TryGetValue("vattype", x) Then
            If x Is DBNull.Value Then
                _vattype = Nothing
            Else
                _vattype = CType(x, Int32?)
            End If
        End If

        If dict.TryGetValue("is_grouper", x) Then
            If x Is DBNull.Value Then
                ' Nothing assigned to a Boolean field stores False.
                _is_grouper = Nothing
            Else
                ' Numbers convert by VB rules, with any nonzero value giving True. An integer 0 or
                ' 1 therefore loads as False or True.
                _is_grouper = CType(x, Boolean)
            End If
        End If

        If dict.TryGetValue("group_heading", x) Then
            If x Is DBNull.Value Then
                _group_heading = Nothing
            Else
                _group_heading = CType(x, String)
            End If
        End If

        If dict.TryGetValue("description_long", x) Then
            If x Is DBNull.Value Then
                _description_long = Nothing
            Else
                _description_long = CType(x, String)
            End If
        End If

        If dict.TryGetValue("dbcode", x) Then
            If x Is DBNull.Value Then
                _dbcode = Nothing
            Else
                _dbcode = CType(x, String)
            End If
        End If

        If dict.TryGetValue("custno", x) Then
            If x Is DBNull.Value Then
                _custno = Nothing
            Else
                _custno = CType(x, Int32?)
            End If
        End If

        If dict.TryGetValue("clerkno_empno", x) Then
            If x Is DBNull.Value Then
                _clerkno_empno = Nothing
            Else
                _clerkno_empno = CType(x, Int32?)
            End If
        End If

        If dict.TryGetValue("dealerno", x) Then
            If x Is DBNull.Value Then
                _dealerno = Nothing
            Else
                _dealerno = CType(x, Int32?)
            End If
        End If

        If dict.TryGetValue("invoiceamt", x) Then
            If x Is DBNull.Value Then
                _invoiceamt = Nothing
            Else
                _invoiceamt = CType(x, Decimal)
            End If
        End If

        If dict.TryGetValue("last_processed", x) Then
            If x Is DBNull.Value Then
                _last_processed = Nothing
            Else
                _last_processed = CType(x, DateTime?)
            End If
        End If

        If dict.TryGetValue("begin_date", x) Then
            If x Is DBNull.Value Then
                _begin_date = Nothing
            Else
                _begin_date = CType(x, DateTime?)
            End If
        End If

        If dict.TryGetValue("end_date", x) Then
            If x Is DBNull.Value Then
                _end_date = Nothing
            Else
                _end_date = CType(x, DateTime?)
            End If
        End If

        If dict.TryGetValue("interval", x) Then
            If x Is DBNull.Value Then
                _interval = Nothing
            Else
                _interval = CType(x, Int32?)
            End If
        End If

        If dict.TryGetValue("next_date", x) Then
            If x Is DBNull.Value Then
                _next_date = Nothing
            Else
                _next_date = CType(x, DateTime?)
            End If
        End If

        If dict.TryGetValue("totalinc", x) Then
            If x Is DBNull.Value Then
                _totalinc = Nothing
            Else
                _totalinc = CType(x, Decimal)
            End If
        End If

        If dict.TryGetValue("totalex", x) Then
            If x Is DBNull.Value Then
                _totalex = Nothing
            Else
                _totalex = CType(x, Decimal)
            End If
        End If

        ' Copied as given, not recomputed from next_date. A dictionary can therefore hold a
        ' days_till_next that does not fit its next_date.
        If dict.TryGetValue("days_till_next", x) Then
            If x Is DBNull.Value Then
                _days_till_next = Nothing
            Else
                _days_till_next = CType(x, Int32?)
            End If
        End If

        If dict.TryGetValue("has_dtorder", x) Then
            If x Is DBNull.Value Then
                _has_dtorder = Nothing
            Else
                _has_dtorder = CType(x, Boolean)
            End If
        End If

        If dict.TryGetValue("name", x) Then
            If x Is DBNull.Value Then
                _name = Nothing
            Else
                _name = CType(x, String)
            End If
        End If

        If dict.TryGetValue("rep_empno", x) Then
            If x Is DBNull.Value Then
                _rep_empno = Nothing
            Else
                _rep_empno = CType(x, Int32?)
            End If
        End If

        ' A selected value kept in a dictionary is restored here. A load from the reader, by
        ' contrast, always gets 0 from the query.
        If dict.TryGetValue("selected", x) Then
            If x Is DBNull.Value Then
                _selected = Nothing
            Else
                _selected = CType(x, Boolean)
            End If
        End If

        If dict.TryGetValue("orderno", x) Then
            If x Is DBNull.Value Then
                _orderno = Nothing
            Else
                _orderno = CType(x, String)
            End If
        End If

        If dict.TryGetValue("invoice_note", x) Then
            If x Is DBNull.Value Then
                _invoice_note = Nothing
            Else
                _invoice_note = CType(x, String)
            End If
        End If

        If dict.TryGetValue("is_auto_escalation", x) Then
            If x Is DBNull.Value Then
                _is_auto_escalation = Nothing
            Else
                _is_auto_escalation = CType(x, Boolean)
            End If
        End If

        If dict.TryGetValue("escalation_date", x) Then
            If x Is DBNull.Value Then
                _escalation_date = Nothing
            Else
                _escalation_date = CType(x, DateTime?)
            End If
        End If

        If dict.TryGetValue("escalation_interval", x) Then
            If x Is DBNull.Value Then
                _escalation_interval = Nothing
            Else
                _escalation_interval = CType(x, Int32?)
            End If
        End If

        If dict.TryGetValue("escalation_percentage", x) Then
            If x Is DBNull.Value Then
                _escalation_percentage = Nothing
            Else
                _escalation_percentage = CType(x, Decimal)
            End If
        End If

        If dict.TryGetValue("is_contract_paid", x) Then
            If x Is DBNull.Value Then
                _is_contract_paid = Nothing
            Else
                _is_contract_paid = CType(x, Boolean)
            End If
        End If

        If dict.TryGetValue("renewal_date", x) Then
            If x Is DBNull.Value Then
                _renewal_date = Nothing
            Else
                _renewal_date = CType(x, DateTime?)
            End If
        End If

        If dict.TryGetValue("intervaltype", x) Then
            If x Is DBNull.Value Then
                _intervaltype = Nothing
            Else
                _intervaltype = CType(x, String)
            End If
        End If

        If dict.TryGetValue("aktief", x) Then
            If x Is DBNull.Value Then
                _aktief = Nothing
            Else
                _aktief = CType(x, Boolean)
            End If
        End If

        If dict.TryGetValue("stcode", x) Then
            If x Is DBNull.Value Then
                _stcode = Nothing
            Else
                _stcode = CType(x, String)
            End If
        End If

        If dict.TryGetValue("stock_group", x) Then
            If x Is DBNull.Value Then
                _stock_group = Nothing
            Else
                _stock_group = CType(x, String)
            End If
        End If

        ' Copied as given, so a dictionary may hold weight and weight_ext values that do not
        ' multiply out with quantity. Nothing here checks them.
        If dict.TryGetValue("weight", x) Then
            If x Is DBNull.Value Then
                _weight = Nothing
            Else
                _weight = CType(x, Decimal)
            End If
        End If

        If dict.TryGetValue("weight_ext", x) Then
            If x Is DBNull.Value Then
                _weight_ext = Nothing
            Else
                _weight_ext = CType(x, Decimal)
            End If
        End If

        If dict.TryGetValue("vatdescr", x) Then
            If x Is DBNull.Value Then
                _vatdescr = Nothing
            Else
                _vatdescr = CType(x, String)
            End If
        End If

        If dict.TryGetValue("unitname", x) Then
            If x Is DBNull.Value Then
                _unitname = Nothing
            Else
                _unitname = CType(x, String)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes every field under the same 52 keys as _Fields, including the joined and
    ''' query-computed ones.
    ''' </summary>
    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        ' The capacity matches the 52 keys written below.
        Dim dict As New Dictionary(Of String, Object)(52)
        ' Empty nullable fields box to Nothing, not DBNull.Value. Decimal and Boolean fields
        ' always carry a value, so 0 or False here may stand for a database null loaded earlier.
        dict("recurinvoicedetailno") = _recurinvoicedetailno
        ' Boxing copies each value, so editing the record after this call does not alter the
        ' numbers, dates or flags already in the dictionary.
        dict("recurinvoiceno") = _recurinvoiceno
        dict("description") = _description
        dict("discount_perc") = _discount_perc
        dict("linetotal_exc") = _linetotal_exc
        dict("linetotal_inc") = _linetotal_inc
        dict("lookupcode") = _lookupcode
        dict("note") = _note
        dict("orderer") = _orderer
        dict("quantity") = _quantity
        dict("stock_unit") = _stock_unit
        dict("stockno") = _stockno
        dict("unitprice_exc") = _unitprice_exc
        dict("unitprice_inc") = _unitprice_inc
        dict("vatamount") = _vatamount
        dict("vattype") = _vattype
        dict("is_grouper") = _is_grouper
        dict("group_heading") = _group_heading
        dict("description_long") = _description_long
        dict("dbcode") = _dbcode
        dict("custno") = _custno
        dict("clerkno_empno") = _clerkno_empno
        dict("dealerno") = _dealerno
        dict("invoiceamt") = _invoiceamt
        dict("last_processed") = _last_processed
        dict("begin_date") = _begin_date
        dict("end_date") = _end_date
        dict("interval") = _interval
        dict("next_date") = _next_date
        dict("totalinc") = _totalinc
        dict("totalex") = _totalex
        dict("days_till_next") = _days_till_next
        dict("has_dtorder") = _has_dtorder
        dict("name") = _name
        dict("rep_empno") = _rep_empno
        ' The in-memory selected flag is written out too. It survives _ToDictionary followed by
        ' _FromDictionary, though not a reload through the reader.
        dict("selected") = _selected
        dict("orderno") = _orderno
        dict("invoice_note") = _invoice_note
        dict("is_auto_escalation") = _is_auto_escalation
        dict("escalation_date") = _escalation_date
        dict("escalation_interval") = _escalation_interval
        dict("escalation_percentage") = _escalation_percentage
        dict("is_contract_paid") = _is_contract_paid
        dict("renewal_date") = _renewal_date
        dict("intervaltype") = _intervaltype
        dict("aktief") = _aktief
        dict("stcode") = _stcode
        dict("stock_group") = _stock_group
        dict("weight") = _weight
        dict("weight_ext") = _weight_ext
        dict("vatdescr") = _vatdescr
        dict("unitname") = _unitname
        ' Passing this dictionary straight to _FromDictionary restores every field, since it holds
        ' all 52 keys and each value converts back with CType.
        Return dict
    End Function

    ''' <summary>
    ''' Reads the reader's current row. colidx maps column names to ordinals. A name missing from
    ''' colidx is skipped, and that field keeps its previous value. As in _FromDictionary, fields
    ''' are set directly and no change is reported.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        ' x receives the ordinal of each column in turn.
        dim x AS Integer = 0

        ' The keys here are lower case, while Firebird reports unquoted column names and aliases
        ' such as VatDescr and UnitName in upper case. colidx must be built so that these
        ' lower-case lookups still find them.
        If colidx.TryGetValue("recurinvoicedetailno", x) Then
            ' IsDBNull is checked before the typed getter, because a typed getter cannot return a
            ' database null.
            If reader.IsDBNull(x) Then
                _recurinvoicedetailno = Nothing
            Else
                ' The column must be readable through the reader's GetInt32.
                _recurinvoicedetailno = reader.GetInt32(x)
            End If
        End If

        ' Example: if colidx holds recurinvoiceno at 1 and the row's value is 42, the field
        ' becomes 42. If the value is null, the field becomes empty. If colidx has no
        ' recurinvoiceno key, the field keeps its old value.
        If colidx.TryGetValue("recurinvoiceno", x) Then
            If reader.IsDBNull(x) Then
                _recurinvoiceno = Nothing
            Else
                _recurinvoiceno = reader.GetInt32(x)
            End If
        End If

        If colidx.TryGetValue("description", x) Then
            If reader.IsDBNull(x) Then
                _description = Nothing
            Else
                ' An empty string and a null column stay distinct: null gives Nothing and an empty
                ' column gives an empty string, and the setter comparison later treats those two
                ' as different.
                _description = reader.GetString(x)
            End If
        End If

        If colidx.TryGetValue("discount_perc", x) Then
            If reader.IsDBNull(x) Then
                _discount_perc = Nothing
            Else
                ' A database null loads as 0, the same as a stored zero.
                _discount_perc = reader.GetDecimal(x)
            End If
        End If

        If colidx.TryGetValue("linetotal_exc", x) Then
            If reader.IsDBNull(x) Then
                _linetotal_exc = Nothing
            Else
                _linetotal_exc = reader.GetDecimal(x)
            End If
        End If

        If colidx.TryGetValue("linetotal_inc", x) Then
            If reader.IsDBNull(x) Then
                _linetotal_inc = Nothing
            Else
                _linetotal_inc = reader.GetDecimal(x)
            End If
        End If

        If colidx.TryGetValue("lookupcode", x) Then
            If reader.IsDBNull(x) Then
                _lookupcode = Nothing
            Else
                _lookupcode = reader.GetString(x)
            End If
        End If

        If colidx.TryGetValue("note", x) Then
            If reader.IsDBNull(x) Then
                _note = Nothing
            Else
                _note = reader.GetString(x)
            End If
        End If

        If colidx.TryGetValue("orderer", x) Then
            If reader.IsDBNull(x) Then
                _orderer = Nothing
            Else
                _orderer = reader.GetInt32(x)
            End If
        End If

        If colidx.TryGetValue("quantity", x) Then
            If reader.IsDBNull(x) Then
                _quantity = Nothing
            Else
                _quantity = reader.GetDecimal(x)
            End If
        End If

        If colidx.TryGetValue("stock_unit", x) Then
            If reader.IsDBNull(x) Then
                _stock_unit = Nothing
            Else
                _stock_unit = reader.GetInt32(x)
            End If
        End If

        If colidx.TryGetValue("stockno", x) Then
            If reader.IsDBNull(x) Then
                _stockno = Nothing
            Else
                _stockno = reader.GetInt32(x)
            End If
        End If

        If colidx.TryGetValue("unitprice_exc", x) Then
            If reader.IsDBNull(x) Then
                _unitprice_exc = Nothing
            Else
                _unitprice_exc = reader.GetDecimal(x)
            End If
        End If

        If colidx.TryGetValue("unitprice_inc", x) Then
            If reader.IsDBNull(x) Then
                _unitprice_inc = Nothing
            Else
                _unitprice_inc = reader.GetDecimal(x)
            End If
        End If

        If colidx.TryGetValue("vatamount", x) Then
            If reader.IsDBNull(x) Then
                _vatamount = Nothing
            Else
                _vatamount = reader.GetDecimal(x)
            End If
        End If

        If colidx.TryGetValue("vattype", x) Then
            If reader.IsDBNull(x) Then
                _vattype = Nothing
            Else
                _vattype = reader.GetInt32(x)
            End If
        End If

        If colidx.TryGetValue("is_grouper", x) Then
            If reader.IsDBNull(x) Then
                _is_grouper = Nothing
            Else
                _is_grouper = reader.GetBoolean(x)
            End If
        End If

        If colidx.TryGetValue("group_heading", x) Then
            If reader.IsDBNull(x) Then
                _group_heading = Nothing
            Else
                _group_heading = reader.GetString(x)
            End If
        End If

        If colidx.TryGetValue("description_long", x) Then
            If reader.IsDBNull(x) Then
                _description_long = Nothing
            Else
                _description_long = reader.GetString(x)
            End If
        End If

        If colidx.TryGetValue("dbcode", x) Then
            If reader.IsDBNull(x) Then
                _dbcode = Nothing
            Else
                _dbcode = reader.GetString(x)
            End If
        End If

        If colidx.TryGetValue("custno", x) Then
            If reader.IsDBNull(x) Then
                _custno = Nothing
            Else
                _custno = reader.GetInt32(x)
            End If
        End If

        If colidx.TryGetValue("clerkno_empno", x) Then
            If reader.IsDBNull(x) Then
                _clerkno_empno = Nothing
            Else
                _clerkno_empno = reader.GetInt32(x)
            End If
        End If

        If colidx.TryGetValue("dealerno", x) Then
            If reader.IsDBNull(x) Then
                _dealerno = Nothing
            Else
                _dealerno = reader.GetInt32(x)
            End If
        End If

        If colidx.TryGetValue("invoiceamt", x) Then
            If reader.IsDBNull(x) Then
                _invoiceamt = Nothing
            Else
                ' The header's amount is read again for each of its lines. Each line object holds
                ' its own copy, so editing one leaves the others unchanged.
                _invoiceamt = reader.GetDecimal(x)
            End If
        End If

        If colidx.TryGetValue("last_processed", x) Then
            If reader.IsDBNull(x) Then
                _last_processed = Nothing
            Else
                ' LAST_PROCESSED comes from the header, so it is null and loads empty for a line
                ' without a header.
                _last_processed = reader.GetDateTime(x)
            End If
        End If

        If colidx.TryGetValue("begin_date", x) Then
            If reader.IsDBNull(x) Then
                _begin_date = Nothing
            Else
                _begin_date = reader.GetDateTime(x)
            End If
        End If

        If colidx.TryGetValue("end_date", x) Then
            If reader.IsDBNull(x) Then
                _end_date = Nothing
            Else
                _end_date = reader.GetDateTime(x)
            End If
        End If

        If colidx.TryGetValue("interval", x) Then
            If reader.IsDBNull(x) Then
                _interval = Nothing
            Else
                _interval = reader.GetInt32(x)
            End If
        End If

        If colidx.TryGetValue("next_date", x) Then
            If reader.IsDBNull(x) Then
                _next_date = Nothing
            Else
                ' Read with any time of day it holds, while days_till_next from the query drops
                ' that time. A next_date of tomorrow at 23:00 and one of tomorrow at 00:00 both
                ' give days_till_next 1.
                _next_date = reader.GetDateTime(x)
            End If
        End If

        If colidx.TryGetValue("totalinc", x) Then
            If reader.IsDBNull(x) Then
                _totalinc = Nothing
            Else
                _totalinc = reader.GetDecimal(x)
            End If
        End If

        If colidx.TryGetValue("totalex", x) Then
            If reader.IsDBNull(x) Then
                _totalex = Nothing
            Else
                _totalex = reader.GetDecimal(x)
            End If
        End If

        If colidx.TryGetValue("days_till_next", x) Then
            If reader.IsDBNull(x) Then
                _days_till_next = Nothing
            Else
                ' In Firebird the difference of two DATE values is a whole number of days, which
                ' is read here as Int32.
                _days_till_next = reader.GetInt32(x)
            End If
        End If

        If colidx.TryGetValue("has_dtorder", x) Then
            If reader.IsDBNull(x) Then
                _has_dtorder = Nothing
            Else
                ' A customer column, so it is null and loads as False whenever the header or
                ' customer join found no row.
                _has_dtorder = reader.GetBoolean(x)
            End If
        End If

        If colidx.TryGetValue("name", x) Then
            If reader.IsDBNull(x) Then
                _name = Nothing
            Else
                _name = reader.GetString(x)
            End If
        End If

        If colidx.TryGetValue("rep_empno", x) Then
            If reader.IsDBNull(x) Then
                _rep_empno = Nothing
            Else
                _rep_empno = reader.GetInt32(x)
            End If
        End If

        If colidx.TryGetValue("selected", x) Then
            If reader.IsDBNull(x) Then
                _selected = Nothing
            Else
                ' The query sends the integer literal 0 for this column, so this read relies on
                ' GetBoolean accepting an integer. The result is always False.
                _selected = reader.GetBoolean(x)
            End If
        End If

        If colidx.TryGetValue("orderno", x) Then
            If reader.IsDBNull(x) Then
                _orderno = Nothing
            Else
                _orderno = reader.GetString(x)
            End If
        End If

        If colidx.TryGetValue("invoice_note", x) Then
            If reader.IsDBNull(x) Then
                _invoice_note = Nothing
            Else
                _invoice_note = reader.GetString(x)
            End If
        End If

        If colidx.TryGetValue("is_auto_escalation", x) Then
            If reader.IsDBNull(x) Then
                _is_auto_escalation = Nothing
            Else
                _is_auto_escalation = reader.GetBoolean(x)
            End If
        End If

        If colidx.TryGetValue("escalation_date", x) Then
            If reader.IsDBNull(x) Then
                _escalation_date = Nothing
            Else
                _escalation_date = reader.GetDateTime(x)
            End If
        End If

        If colidx.TryGetValue("escalation_interval", x) Then
            If reader.IsDBNull(x) Then
                _escalation_interval = Nothing
            Else
                _escalation_interval = reader.GetInt32(x)
            End If
        End If

        If colidx.TryGetValue("escalation_percentage", x) Then
            If reader.IsDBNull(x) Then
                _escalation_percentage = Nothing
            Else
                _escalation_percentage = reader.GetDecimal(x)
            End If
        End If

        If colidx.TryGetValue("is_contract_paid", x) Then
            If reader.IsDBNull(x) Then
                _is_contract_paid = Nothing
            Else
                _is_contract_paid = reader.GetBoolean(x)
            End If
        End If

        If colidx.TryGetValue("renewal_date", x) Then
            If reader.IsDBNull(x) Then
                _renewal_date = Nothing
            Else
                _renewal_date = reader.GetDateTime(x)
            End If
        End If

        If colidx.TryGetValue("intervaltype", x) Then
            If reader.IsDBNull(x) Then
                _intervaltype = Nothing
            Else
                _intervaltype = reader.GetString(x)
            End If
        End If

        If colidx.TryGetValue("aktief", x) Then
            If reader.IsDBNull(x) Then
                _aktief = Nothing
            Else
                _aktief = reader.GetBoolean(x)
            End If
        End If

        If colidx.TryGetValue("stcode", x) Then
            If reader.IsDBNull(x) Then
                _stcode = Nothing
            Else
                _stcode = reader.GetString(x)
            End If
        End If

        If colidx.TryGetValue("stock_group", x) Then
            If reader.IsDBNull(x) Then
                _stock_group = Nothing
            Else
                ' Null when stockno matches no stock item or that item's GROUPNO matches no group,
                ' since STGROUPS is reached only through STMASTER.
                _stock_group = reader.GetString(x)
            End If
        End If

        If colidx.TryGetValue("weight", x) Then
            If reader.IsDBNull(x) Then
                _weight = Nothing
            Else
                ' Null when the line has no stock item, because STMASTER is left-joined. That
                ' loads as 0.
                _weight = reader.GetDecimal(x)
            End If
        End If

        If colidx.TryGetValue("weight_ext", x) Then
            If reader.IsDBNull(x) Then
                _weight_ext = Nothing
            Else
                ' Null whenever MASS_KG or QUANTITY is null, since a multiplication with null
                ' gives null. That loads as 0.
                _weight_ext = reader.GetDecimal(x)
            End If
        End If

        If colidx.TryGetValue("vatdescr", x) Then
            If reader.IsDBNull(x) Then
                _vatdescr = Nothing
            Else
                ' Null when vattype is null or matches no C_VATTABLE row. It then loads as
                ' Nothing.
                _vatdescr = reader.GetString(x)
            End If
        End If

        If colidx.TryGetValue("unitname", x) Then
            If reader.IsDBNull(x) Then
                _unitname = Nothing
            Else
                ' Null when stock_unit is null or matches no STOCK_UNIT_PRICE row, so unitname
                ' loads as Nothing.
                _unitname = reader.GetString(x)
            End If
        End If

    End Sub

    ''' <summary>
    ''' The select that every row of this record is loaded from. INV_RECUR_INVOICE_DETAIL.* supplies
    ''' the line columns, so the property list depends on that table's columns. Joined columns whose
    ''' names clash with a line column, such as NOTE and DESCRIPTION, are aliased to distinct names.
    ''' Every join is a left join, so a line is returned even without a matching header, customer,
    ''' stock item, group, VAT row or unit row. The joined columns are then null. Customer columns
    ''' depend on the header join as well, since DBMASTER is reached through the header's CUSTNO.
    ''' </summary>
    <IgnoreDataMember> _
    Public Overrides ReadOnly Property __SQL_Select_All As String
        Get
            ' The CDATA section keeps characters such as < in the SQL from being read as XML, and
            ' .Value yields the plain text. For days_till_next, NEXT_DATE is cast to DATE so the
            ' time of day is dropped before today is subtracted. A next date ten days ahead
            ' therefore gives 10 whatever its time. A null next date gives -1 through coalesce,
            ' the same value a next date one day in the past gives, so next_date has to be checked
            ' to tell them apart. For weight_ext, a mass of 2.5 and a quantity of 4 give 10.
            Return <sql><![CDATA[SELECT
INV_RECUR_INVOICE_DETAIL.*,
  DBMASTER.DBCODE,
  DBMASTER.CUSTNO,
  DBMASTER.CLERKNO_EMPNO,
  DBMASTER.DEALERNO,
  INV_RECUR_INVOICE.INVOICEAMT,
  INV_RECUR_INVOICE.LAST_PROCESSED,
  INV_RECUR_INVOICE.BEGIN_DATE,
  INV_RECUR_INVOICE.END_DATE,
  INV_RECUR_INVOICE.INTERVAL,
  INV_RECUR_INVOICE.NEXT_DATE,
  INV_RECUR_INVOICE.TOTALINC,
  INV_RECUR_INVOICE.TOTALEX,
  coalesce(CAST(INV_RECUR_INVOICE.NEXT_DATE AS DATE) - Current_Date, -1) AS days_till_next,
  DBMASTER.HAS_DTORDER,
  DBMASTER.NAME,
  DBMASTER.REP_EMPNO,
  0 AS selected,
  INV_RECUR_INVOICE.ORDERNO,
  INV_RECUR_INVOICE.NOTE as invoice_note,
  INV_RECUR_INVOICE.IS_AUTO_ESCALATION,
  INV_RECUR_INVOICE.ESCALATION_DATE,
  INV_RECUR_INVOICE.ESCALATION_INTERVAL,
  INV_RECUR_INVOICE.ESCALATION_PERCENTAGE,
  INV_RECUR_INVOICE.IS_CONTRACT_PAID,
  INV_RECUR_INVOICE.RENEWAL_DATE,
  INV_RECUR_INVOICE.INTERVALTYPE,
  DBMASTER.AKTIEF,
  STMASTER.STCODE,
  STGROUPS.DESCRIPTION as stock_group,
  STMASTER.MASS_KG as weight,
  STMASTER.MASS_KG * INV_RECUR_INVOICE_DETAIL.QUANTITY as weight_ext,
  C_VATTABLE.DESCRIPTION as VatDescr,
  STOCK_UNIT_PRICE.UNIT_NAME as UnitName
FROM
  INV_RECUR_INVOICE_DETAIL
  left join INV_RECUR_INVOICE ON (INV_RECUR_INVOICE_DETAIL.RECURINVOICENO = INV_RECUR_INVOICE.RECURINVOICENO) 
  left JOIN DBMASTER ON INV_RECUR_INVOICE.CUSTNO = DBMASTER.CUSTNO
  left join STMASTER on (INV_RECUR_INVOICE_DETAIL.STOCKNO = STMASTER.STOCKNO)
  left join STGROUPS on (STMASTER.GROUPNO = STGROUPS.GROUPNO)
  left join C_VATTABLE on (INV_RECUR_INVOICE_DETAIL.VATTYPE = C_VATTABLE.VATNO)
  left join STOCK_UNIT_PRICE on (INV_RECUR_INVOICE_DETAIL.STOCK_UNIT = STOCK_UNIT_PRICE.PRICENO)]]></sql>.Value
        End Get
    End Property

    ''' <summary>
    ''' Counts the rows of the same select by wrapping it as a derived table. The inner text is a
    ''' copy of __SQL_Select_All and must be kept identical to it, or the count and the loaded rows
    ''' disagree.
    ''' </summary>
    <IgnoreDataMember> _
    Public Overrides ReadOnly Property __SQL_Count_All As String
        Get
            ' Wrapping the full select keeps the count equal to its row count, including lines
            ' whose joins found nothing, since left joins never drop a line.
            Return <sql><![CDATA[SELECT count(*) FROM (SELECT
INV_RECUR_INVOICE_DETAIL.*,
  DBMASTER.DBCODE,
  DBMASTER.CUSTNO,
  DBMASTER.CLERKNO_EMPNO,
  DBMASTER.DEALERNO,
  INV_RECUR_INVOICE.INVOICEAMT,
  INV_RECUR_INVOICE.LAST_PROCESSED,
  INV_RECUR_INVOICE.BEGIN_DATE,
  INV_RECUR_INVOICE.END_DATE,
  INV_RECUR_INVOICE.INTERVAL,
  INV_RECUR_INVOICE.NEXT_DATE,
  INV_RECUR_INVOICE.TOTALINC,
  INV_RECUR_INVOICE.TOTALEX,
  coalesce(CAST(INV_RECUR_INVOICE.NEXT_DATE AS DATE) - Current_Date, -1) AS days_till_next,
  DBMASTER.HAS_DTORDER,
  DBMASTER.NAME,
  DBMASTER.REP_EMPNO,
  0 AS selected,
  INV_RECUR_INVOICE.ORDERNO,
  INV_RECUR_INVOICE.NOTE as invoice_note,
  INV_RECUR_INVOICE.IS_AUTO_ESCALATION,
  INV_RECUR_INVOICE.ESCALATION_DATE,
  INV_RECUR_INVOICE.ESCALATION_INTERVAL,
  INV_RECUR_INVOICE.ESCALATION_PERCENTAGE,
  INV_RECUR_INVOICE.IS_CONTRACT_PAID,
  INV_RECUR_INVOICE.RENEWAL_DATE,
  INV_RECUR_INVOICE.INTERVALTYPE,
  DBMASTER.AKTIEF,
  STMASTER.STCODE,
  STGROUPS.DESCRIPTION as stock_group,
  STMASTER.MASS_KG as weight,
  STMASTER.MASS_KG * INV_RECUR_INVOICE_DETAIL.QUANTITY as weight_ext,
  C_VATTABLE.DESCRIPTION as VatDescr,
  STOCK_UNIT_PRICE.UNIT_NAME as UnitName
FROM
  INV_RECUR_INVOICE_DETAIL
  left join INV_RECUR_INVOICE ON (INV_RECUR_INVOICE_DETAIL.RECURINVOICENO = INV_RECUR_INVOICE.RECURINVOICENO) 
  left JOIN DBMASTER ON INV_RECUR_INVOICE.CUSTNO = DBMASTER.CUSTNO
  left join STMASTER on (INV_RECUR_INVOICE_DETAIL.STOCKNO = STMASTER.STOCKNO)
  left join STGROUPS on (STMASTER.GROUPNO = STGROUPS.GROUPNO)
  left join C_VATTABLE on (INV_RECUR_INVOICE_DETAIL.VATTYPE = C_VATTABLE.VATNO)
  left join STOCK_UNIT_PRICE on (INV_RECUR_INVOICE_DETAIL.STOCK_UNIT = STOCK_UNIT_PRICE.PRICENO))]]></sql>.Value
        End Get
    End Property

End Class
End Namespace
