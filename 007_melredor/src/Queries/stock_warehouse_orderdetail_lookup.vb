' Holds one row of a read-only lookup that joins warehouse transfer order lines with their stock
' item, unit, parent transfer order and the three warehouses involved, and exposes the 23 result
' columns as change-tracked properties. Rows are filled either by _FromSQLReader, which reads a
' data reader positioned on a row of the __SQL_Select_All query, or by _FromDictionary. Both
' loaders write the backing fields directly, while the public setters compare the old and new
' values and call PropertyHasChanged only on a real change. _ToDictionary turns the same 23 fields
' back into a name-keyed map, and __SQL_Count_All counts the rows the select would return.
Namespace Queries
''' <summary>
''' The generic base is given this type itself as its argument, so base members typed on that
''' parameter work directly with this row type.
''' </summary>
Public Class stock_warehouse_orderdetail_lookup
    Inherits DDBaseGeneric(Of stock_warehouse_orderdetail_lookup)

    ''' <summary>
    ''' The row is built from a join of several tables and this reports Nothing as its table name;
    ''' IgnoreDataMember keeps this and the other double-underscore members out of serialized data.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember>
    Public Overrides ReadOnly Property __table As String
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' The getter always yields Nothing and the setter stores nothing, so a key assigned to an
    ''' instance is never read back.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember>
    Public Overrides Property __primarykey As Object
        Get
            Return Nothing
        End Get
        Set(value As Object)

        End Set
    End Property

    <Runtime.Serialization.IgnoreDataMember>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Order number of the line, nullable so that a NULL column loads as an empty value rather than
    ''' as 0.
    ''' </summary>
    <Runtime.Serialization.DataMember>
    Public Overridable Property orderno As System.Nullable(Of Integer)
        Get
            Return _orderno
        End Get
        Set(value As System.Nullable(Of Integer))
            Dim changed As Boolean = False
            ' The nullable setter pattern, shared by lotno, stockno, auditno and the date
            ' properties, handles the empty case first: clearing to Nothing is a change only if a
            ' value was held, so a second clear raises nothing.
            If Not value.HasValue Then
                If _orderno.HasValue Then
                    changed = True
                End If
            Else
                ' With a value supplied, Equals compares it against the boxed current field and is
                ' False when the field is empty or holds another number, so 5 over Nothing or 5
                ' over 4 is a change, while 5 over 5 is not.
                If Not value.Equals(_orderno) Then
                    changed = True
                End If
            End If
            ' Only on a real change is the field written and PropertyHasChanged given the name;
            ' that name is a literal string not checked against the property, so a rename must
            ' update it by hand.
            If changed Then
                _orderno = value
                PropertyHasChanged("orderno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Backing field for orderno; both loaders write it directly, bypassing the setter and its
    ''' change notification.
    ''' </summary>
    Private _orderno As System.Nullable(Of Integer)
    ''' <summary>
    ''' A plain Decimal, not nullable; in the query it is multiplied by costprice to give linecost.
    ''' </summary>
    <Runtime.Serialization.DataMember>
    Public Overridable Property quantity_sent As Decimal
        Get
            Return _quantity_sent
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            ' Decimal comparison is by numeric value, so setting 1.00 over 1.0 is not a change,
            ' raises nothing and leaves the old scale stored.
            If _quantity_sent <> value Then
                changed = True
            End If
            If changed Then
                _quantity_sent = value
                PropertyHasChanged("quantity_sent")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Starts at 0 on a new instance, and a NULL column also leaves 0 here, so a zero quantity and
    ''' a missing one look the same.
    ''' </summary>
    Private _quantity_sent As Decimal
    <Runtime.Serialization.DataMember>
    Public Overridable Property quantity_received As Decimal
        Get
            Return _quantity_received
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _quantity_received <> value Then
                changed = True
            End If
            If changed Then
                _quantity_received = value
                PropertyHasChanged("quantity_received")
            End If
        End Set
    End Property
    Private _quantity_received As Decimal
    ''' <summary>
    ''' quantity_requested, quantity_sent and quantity_received are independent decimals from the
    ''' detail line; nothing in this class relates them, and only quantity_sent feeds linecost.
    ''' </summary>
    <Runtime.Serialization.DataMember>
    Public Overridable Property quantity_requested As Decimal
        Get
            Return _quantity_requested
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _quantity_requested <> value Then
                changed = True
            End If
            If changed Then
                _quantity_requested = value
                PropertyHasChanged("quantity_requested")
            End If
        End Set
    End Property
    Private _quantity_requested As Decimal
    ''' <summary>
    ''' The line's own description from the detail table, distinct from wt_description, which is the
    ''' parent order's description renamed in the query.
    ''' </summary>
    <Runtime.Serialization.DataMember>
    Public Overridable Property description As String
        Get
            Return _description
        End Get
        Set(value As String)
            ' Nothing is tested first because Equals cannot be called on a Nothing value; with
            ' Nothing supplied, a change happens only when a string was held.
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _description IsNot Nothing Then
                    changed = True
                End If
            Else
                ' String.Equals is ordinal and case-sensitive, so changing only letter case, such
                ' as box to Box, counts as a change, and an empty string and Nothing are treated
                ' as different values.
                If Not value.Equals(_description) Then
                    changed = True
                End If
            End If
            If changed Then
                _description = value
                PropertyHasChanged("description")
            End If
        End Set
    End Property
    Private _description As String
    ''' <summary>
    ''' Per-unit cost from the detail line; linecost is derived from it in SQL, so setting this
    ''' property does not update linecost.
    ''' </summary>
    <Runtime.Serialization.DataMember>
    Public Overridable Property costprice As Decimal
        Get
            Return _costprice
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _costprice <> value Then
                changed = True
            End If
            If changed Then
                _costprice = value
                PropertyHasChanged("costprice")
            End If
        End Set
    End Property
    Private _costprice As Decimal
    <Runtime.Serialization.DataMember>
    Public Overridable Property lot_reference As String
        Get
            Return _lot_reference
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _lot_reference IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_lot_reference) Then
                    changed = True
                End If
            End If
            If changed Then
                _lot_reference = value
                PropertyHasChanged("lot_reference")
            End If
        End Set
    End Property
    Private _lot_reference As String
    <Runtime.Serialization.DataMember>
    Public Overridable Property lotno As System.Nullable(Of Integer)
        Get
            Return _lotno
        End Get
        Set(value As System.Nullable(Of Integer))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _lotno.HasValue Then
                    changed = True
                End If
            Else
                If Not value.Equals(_lotno) Then
                    changed = True
                End If
            End If
            If changed Then
                _lotno = value
                PropertyHasChanged("lotno")
            End If
        End Set
    End Property
    Private _lotno As System.Nullable(Of Integer)
    ''' <summary>
    ''' Read from the detail row; stcode below comes from the stmaster row matched on this number
    ''' through a left join, so stcode is Nothing when stockno is NULL or matches no stock item.
    ''' </summary>
    <Runtime.Serialization.DataMember>
    Public Overridable Property stockno As System.Nullable(Of Integer)
        Get
            Return _stockno
        End Get
        Set(value As System.Nullable(Of Integer))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _stockno.HasValue Then
                    changed = True
                End If
            Else
                If Not value.Equals(_stockno) Then
                    changed = True
                End If
            End If
            If changed Then
                _stockno = value
                PropertyHasChanged("stockno")
            End If
        End Set
    End Property
    Private _stockno As System.Nullable(Of Integer)
    <Runtime.Serialization.DataMember>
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
            Else
                If Not value.Equals(_stcode) Then
                    changed = True
                End If
            End If
            If changed Then
                _stcode = value
                PropertyHasChanged("stcode")
            End If
        End Set
    End Property
    Private _stcode As String
    ''' <summary>
    ''' Joined from STOCK_UNIT_PRICE by the detail's UNITNO against PRICENO; the unit number itself
    ''' is not selected, so only the name reaches this object.
    ''' </summary>
    <Runtime.Serialization.DataMember>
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
            Else
                If Not value.Equals(_unit_name) Then
                    changed = True
                End If
            End If
            If changed Then
                _unit_name = value
                PropertyHasChanged("unit_name")
            End If
        End Set
    End Property
    Private _unit_name As String
    ''' <summary>
    ''' auditno and the other order-level columns come from STOCK_WH_TRANSFER_ORDER through a left
    ''' join on orderno; a detail line with no matching order still yields a row, with these left
    ''' empty, False or 0.
    ''' </summary>
    <Runtime.Serialization.DataMember>
    Public Overridable Property auditno As System.Nullable(Of Integer)
        Get
            Return _auditno
        End Get
        Set(value As System.Nullable(Of Integer))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _auditno.HasValue Then
                    changed = True
                End If
            Else
                If Not value.Equals(_auditno) Then
                    changed = True
                End If
            End If
            If changed Then
                _auditno = value
                PropertyHasChanged("auditno")
            End If
        End Set
    End Property
    Private _auditno As System.Nullable(Of Integer)
    ''' <summary>
    ''' Filled from the order's DESCRIPTION column, aliased WT_DESCRIPTION in the query so it does
    ''' not clash with the line's own description.
    ''' </summary>
    <Runtime.Serialization.DataMember>
    Public Overridable Property wt_description As String
        Get
            Return _wt_description
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _wt_description IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_wt_description) Then
                    changed = True
                End If
            End If
            If changed Then
                _wt_description = value
                PropertyHasChanged("wt_description")
            End If
        End Set
    End Property
    Private _wt_description As String
    ''' <summary>
    ''' DateTime equality compares ticks only, so a new value with the same ticks but a different
    ''' Kind counts as no change and raises nothing.
    ''' </summary>
    <Runtime.Serialization.DataMember>
    Public Overridable Property send_datetime As System.Nullable(Of DateTime)
        Get
            Return _send_datetime
        End Get
        Set(value As System.Nullable(Of DateTime))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _send_datetime.HasValue Then
                    changed = True
                End If
            Else
                If Not value.Equals(_send_datetime) Then
                    changed = True
                End If
            End If
            If changed Then
                _send_datetime = value
                PropertyHasChanged("send_datetime")
            End If
        End Set
    End Property
    Private _send_datetime As System.Nullable(Of DateTime)
    <Runtime.Serialization.DataMember>
    Public Overridable Property receive_datetime As System.Nullable(Of DateTime)
        Get
            Return _receive_datetime
        End Get
        Set(value As System.Nullable(Of DateTime))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _receive_datetime.HasValue Then
                    changed = True
                End If
            Else
                If Not value.Equals(_receive_datetime) Then
                    changed = True
                End If
            End If
            If changed Then
                _receive_datetime = value
                PropertyHasChanged("receive_datetime")
            End If
        End Set
    End Property
    Private _receive_datetime As System.Nullable(Of DateTime)
    ''' <summary>
    ''' A plain Boolean, so once loaded a NULL IS_SENT column cannot be told apart from False.
    ''' </summary>
    <Runtime.Serialization.DataMember>
    Public Overridable Property is_sent As Boolean
        Get
            Return _is_sent
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            ' Not binds more loosely than =, so this reads as Not (_is_sent = value) and the
            ' change test is plain inequality.
            If Not _is_sent = value Then
                changed = True
            End If
            If changed Then
                _is_sent = value
                PropertyHasChanged("is_sent")
            End If
        End Set
    End Property
    Private _is_sent As Boolean
    <Runtime.Serialization.DataMember>
    Public Overridable Property is_received As Boolean
        Get
            Return _is_received
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If Not _is_received = value Then
                changed = True
            End If
            If changed Then
                _is_received = value
                PropertyHasChanged("is_received")
            End If
        End Set
    End Property
    Private _is_received As Boolean
    <Runtime.Serialization.DataMember>
    Public Overridable Property is_external As Boolean
        Get
            Return _is_external
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If Not _is_external = value Then
                changed = True
            End If
            If changed Then
                _is_external = value
                PropertyHasChanged("is_external")
            End If
        End Set
    End Property
    Private _is_external As Boolean
    ''' <summary>
    ''' The three warehouse names come from three separately aliased joins of the warehouse table,
    ''' on the order's sending, receiving and transit warehouse numbers, and each is Nothing on its
    ''' own when its number finds no warehouse.
    ''' </summary>
    <Runtime.Serialization.DataMember>
    Public Overridable Property sending_warehouse_name As String
        Get
            Return _sending_warehouse_name
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _sending_warehouse_name IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_sending_warehouse_name) Then
                    changed = True
                End If
            End If
            If changed Then
                _sending_warehouse_name = value
                PropertyHasChanged("sending_warehouse_name")
            End If
        End Set
    End Property
    Private _sending_warehouse_name As String
    <Runtime.Serialization.DataMember>
    Public Overridable Property receiving_warehouse_name As String
        Get
            Return _receiving_warehouse_name
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _receiving_warehouse_name IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_receiving_warehouse_name) Then
                    changed = True
                End If
            End If
            If changed Then
                _receiving_warehouse_name = value
                PropertyHasChanged("receiving_warehouse_name")
            End If
        End Set
    End Property
    Private _receiving_warehouse_name As String
    <Runtime.Serialization.DataMember>
    Public Overridable Property transit_warehouse_name As String
        Get
            Return _transit_warehouse_name
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _transit_warehouse_name IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_transit_warehouse_name) Then
                    changed = True
                End If
            End If
            If changed Then
                _transit_warehouse_name = value
                PropertyHasChanged("transit_warehouse_name")
            End If
        End Set
    End Property
    Private _transit_warehouse_name As String
    ''' <summary>
    ''' Creation time of the parent order, not of the detail line.
    ''' </summary>
    <Runtime.Serialization.DataMember>
    Public Overridable Property created_datetime As System.Nullable(Of DateTime)
        Get
            Return _created_datetime
        End Get
        Set(value As System.Nullable(Of DateTime))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _created_datetime.HasValue Then
                    changed = True
                End If
            Else
                If Not value.Equals(_created_datetime) Then
                    changed = True
                End If
            End If
            If changed Then
                _created_datetime = value
                PropertyHasChanged("created_datetime")
            End If
        End Set
    End Property
    Private _created_datetime As System.Nullable(Of DateTime)
    ''' <summary>
    ''' Computed by the query as COSTPRICE times QUANTITY_SENT, for example 2.50 times 4 giving
    ''' 10.00; it is not recalculated when costprice or quantity_sent is set here, and setting it
    ''' changes only the local value.
    ''' </summary>
    <Runtime.Serialization.DataMember>
    Public Overridable Property linecost As Decimal
        Get
            Return _linecost
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _linecost <> value Then
                changed = True
            End If
            If changed Then
                _linecost = value
                PropertyHasChanged("linecost")
            End If
        End Set
    End Property
    ''' <summary>
    ''' If either factor is NULL the SQL product is NULL, which the reader turns into 0 here, so a
    ''' linecost of 0 can mean unknown as well as zero.
    ''' </summary>
    Private _linecost As Decimal

    ''' <summary>
    ''' Builds a fresh map of every data column name to its .NET type on each call; the names and
    ''' types mirror the properties, the keys of _ToDictionary and the getters in _FromSQLReader, so
    ''' a column added in one place needs adding in all of them.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' Capacity 23 equals the number of entries added below, so the dictionary does not grow
        ' while it is filled.
        Dim objRet As New Dictionary(Of String, Type)(23)

        objRet("orderno") = GetType(System.Nullable(Of Integer))
        objRet("quantity_sent") = GetType(Decimal)
        objRet("quantity_received") = GetType(Decimal)
        objRet("quantity_requested") = GetType(Decimal)
        objRet("description") = GetType(String)
        objRet("costprice") = GetType(Decimal)
        objRet("lot_reference") = GetType(String)
        objRet("lotno") = GetType(System.Nullable(Of Integer))
        objRet("stockno") = GetType(System.Nullable(Of Integer))
        objRet("stcode") = GetType(String)
        objRet("unit_name") = GetType(String)
        objRet("auditno") = GetType(System.Nullable(Of Integer))
        objRet("wt_description") = GetType(String)
        objRet("send_datetime") = GetType(System.Nullable(Of DateTime))
        objRet("receive_datetime") = GetType(System.Nullable(Of DateTime))
        objRet("is_sent") = GetType(Boolean)
        objRet("is_received") = GetType(Boolean)
        objRet("is_external") = GetType(Boolean)
        objRet("sending_warehouse_name") = GetType(String)
        objRet("receiving_warehouse_name") = GetType(String)
        objRet("transit_warehouse_name") = GetType(String)
        objRet("created_datetime") = GetType(System.Nullable(Of DateTime))
        objRet("linecost") = GetType(Decimal)


        Return objRet
    End Function

    ''' <summary>
    ''' Copies values from a name-keyed map into the backing fields without going through the
    ''' setters, so no PropertyHasChanged calls are made; keys missing from dict leave their fields
    ''' as they were, so a partial map updates only some columns.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' Reused as the out target for every lookup and read only inside a successful TryGetValue,
        ' so a value from one key is never taken for the next.
        Dim tmp As Object = Nothing
        If (dict.TryGetValue("orderno", tmp)) Then

            ' DBNull.Value marks a database NULL and maps to Nothing, which for value-type fields
            ' such as the decimals and booleans stores 0 or False; a plain Nothing entry in the
            ' map goes to the CType branch instead.
            If (tmp Is DBNull.Value) Then
                _orderno = Nothing
            Else
                ' CType unboxes to Nullable(Of Integer): a boxed 7 gives 7 and Nothing gives an
                ' empty value, so the map made by _ToDictionary reads back unchanged.
                _orderno = CType(tmp, System.Nullable(Of Integer))
            End If
        End If
        If (dict.TryGetValue("quantity_sent", tmp)) Then

            If (tmp Is DBNull.Value) Then
                _quantity_sent = Nothing
            Else
                ' A Nothing entry becomes 0 here, since CType of Nothing to Decimal yields the
                ' type's default.
                _quantity_sent = CType(tmp, Decimal)
            End If
        End If
        If (dict.TryGetValue("quantity_received", tmp)) Then

            If (tmp Is DBNull.Value) Then
                _quantity_received = Nothing
            Else
                _quantity_received = CType(tmp, Decimal)
            End If
        End If
        If (dict.TryGetValue("quantity_requested", tmp)) Then

            If (tmp Is DBNull.Value) Then
                _quantity_requested = Nothing
            Else
                _quantity_requested = CType(tmp, Decimal)
            End If
        End If
        If (dict.TryGetValue("description", tmp)) Then

            If (tmp Is DBNull.Value) Then
                _description = Nothing
            Else
                ' Strings pass through CType unchanged, and a Nothing entry stays Nothing.
                _description = CType(tmp, String)
            End If
        End If
        If (dict.TryGetValue("costprice", tmp)) Then

            If (tmp Is DBNull.Value) Then
                _costprice = Nothing
            Else
                _costprice = CType(tmp, Decimal)
            End If
        End If
        If (dict.TryGetValue("lot_reference", tmp)) Then

            If (tmp Is DBNull.Value) Then
                _lot_reference = Nothing
            Else
                _lot_reference = CType(tmp, String)
            End If
        End If
        If (dict.TryGetValue("lotno", tmp)) Then

            If (tmp Is DBNull.Value) Then
                _lotno = Nothing
            Else
                _lotno = CType(tmp, System.Nullable(Of Integer))
            End If
        End If
        If (dict.TryGetValue("stockno", tmp)) Then

            If (tmp Is DBNull.Value) Then
                _stockno = Nothing
            Else
                _stockno = CType(tmp, System.Nullable(Of Integer))
            End If
        End If
        If (dict.TryGetValue("stcode", tmp)) Then

            If (tmp Is DBNull.Value) Then
                _stcode = Nothing
            Else
                _stcode = CType(tmp, String)
            End If
        End If
        If (dict.TryGetValue("unit_name", tmp)) Then

            If (tmp Is DBNull.Value) Then
                _unit_name = Nothing
            Else
                _unit_name = CType(tmp, String)
            End If
        End If
        If (dict.TryGetValue("auditno", tmp)) Then

            If (tmp Is DBNull.Value) Then
                _auditno = Nothing
            Else
                _auditno = CType(tmp, System.Nullable(Of Integer))
            End If
        End If
        If (dict.TryGetValue("wt_description", tmp)) Then

            If (tmp Is DBNull.Value) Then
                _wt_description = Nothing
            Else
                _wt_description = CType(tmp, String)
            End If
        End If
        If (dict.TryGetValue("send_datetime", tmp)) Then

            If (tmp Is DBNull.Value) Then
                _send_datetime = Nothing
            Else
                _send_datetime = CType(tmp, System.Nullable(Of DateTime))
            End If
        End If
        If (dict.TryGetValue("receive_datetime", tmp)) Then

            If (tmp Is DBNull.Value) Then
                _receive_datetime = Nothing
            Else
                _receive_datetime = CType(tmp, System.Nullable(Of DateTime))
            End If
        End If
        If (dict.TryGetValue("is_sent", tmp)) Then

            If (tmp Is DBNull.Value) Then
                ' Assigning Nothing to a Boolean stores False, so a NULL flag and an explicit
                ' False load the same.
                _is_sent = Nothing
            Else
                _is_sent = CType(tmp, Boolean)
            End If
        End If
        If (dict.TryGetValue("is_received", tmp)) Then

            If (tmp Is DBNull.Value) Then
                _is_received = Nothing
            Else
                _is_received = CType(tmp, Boolean)
            End If
        End If
        If (dict.TryGetValue("is_external", tmp)) Then

            If (tmp Is DBNull.Value) Then
                _is_external = Nothing
            Else
                _is_external = CType(tmp, Boolean)
            End If
        End If
        If (dict.TryGetValue("sending_warehouse_name", tmp)) Then

            If (tmp Is DBNull.Value) Then
                _sending_warehouse_name = Nothing
            Else
                _sending_warehouse_name = CType(tmp, String)
            End If
        End If
        If (dict.TryGetValue("receiving_warehouse_name", tmp)) Then

            If (tmp Is DBNull.Value) Then
                _receiving_warehouse_name = Nothing
            Else
                _receiving_warehouse_name = CType(tmp, String)
            End If
        End If
        If (dict.TryGetValue("transit_warehouse_name", tmp)) Then

            If (tmp Is DBNull.Value) Then
                _transit_warehouse_name = Nothing
            Else
                _transit_warehouse_name = CType(tmp, String)
            End If
        End If
        If (dict.TryGetValue("created_datetime", tmp)) Then

            If (tmp Is DBNull.Value) Then
                _created_datetime = Nothing
            Else
                _created_datetime = CType(tmp, System.Nullable(Of DateTime))
            End If
        End If
        If (dict.TryGetValue("linecost", tmp)) Then

            If (tmp Is DBNull.Value) Then
                _linecost = Nothing
            Else
                _linecost = CType(tmp, Decimal)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Boxes each backing field under the same lower-case names the loaders use; empty nullables
    ''' and Nothing strings come out as Nothing rather than DBNull.Value, and feeding the map back
    ''' through _FromDictionary restores every field as it was.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' All 23 keys are always present, even when a value is Nothing, so consumers can rely on a
        ' key existing but not on its value being set.
        Dim objRet As New Dictionary(Of String, Object)(23)
        objRet("orderno") = _orderno
        objRet("quantity_sent") = _quantity_sent
        objRet("quantity_received") = _quantity_received
        objRet("quantity_requested") = _quantity_requested
        objRet("description") = _description
        objRet("costprice") = _costprice
        objRet("lot_reference") = _lot_reference
        objRet("lotno") = _lotno
        objRet("stockno") = _stockno
        objRet("stcode") = _stcode
        objRet("unit_name") = _unit_name
        objRet("auditno") = _auditno
        objRet("wt_description") = _wt_description
        objRet("send_datetime") = _send_datetime
        objRet("receive_datetime") = _receive_datetime
        objRet("is_sent") = _is_sent
        objRet("is_received") = _is_received
        objRet("is_external") = _is_external
        objRet("sending_warehouse_name") = _sending_warehouse_name
        objRet("receiving_warehouse_name") = _receiving_warehouse_name
        objRet("transit_warehouse_name") = _transit_warehouse_name
        objRet("created_datetime") = _created_datetime
        objRet("linecost") = _linecost

        Return objRet
    End Function
    ''' <summary>
    ''' Fills the fields from the reader's current row; colidx maps column names to ordinals and is
    ''' supplied by the caller, so the reader must already be positioned on a row and the ordinals
    ''' must belong to it. A column absent from colidx is skipped and keeps its earlier value, so a
    ''' result set selecting only some columns can still be read.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))

        ' One index variable serves every column; it is used only after TryGetValue returns True,
        ' so the value left by a failed lookup is never read.
        Dim idx As Integer = 0
        If colidx.TryGetValue("orderno", idx) Then
            ' IsDBNull is checked before each typed getter because those getters have no way to
            ' return a NULL.
            If reader.IsDBNull(idx) Then
                _orderno = Nothing
            Else
                ' GetInt32 expects the column to hold a 32-bit integer, and the Integer result
                ' widens implicitly into the nullable field.
                _orderno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("quantity_sent", idx) Then
            If reader.IsDBNull(idx) Then
                _quantity_sent = Nothing
            Else
                ' Read with GetDecimal, matching the Decimal type listed for this column in
                ' _Fields.
                _quantity_sent = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("quantity_received", idx) Then
            If reader.IsDBNull(idx) Then
                _quantity_received = Nothing
            Else
                _quantity_received = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("quantity_requested", idx) Then
            If reader.IsDBNull(idx) Then
                _quantity_requested = Nothing
            Else
                _quantity_requested = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("description", idx) Then
            If reader.IsDBNull(idx) Then
                _description = Nothing
            Else
                _description = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("costprice", idx) Then
            If reader.IsDBNull(idx) Then
                _costprice = Nothing
            Else
                _costprice = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("lot_reference", idx) Then
            If reader.IsDBNull(idx) Then
                _lot_reference = Nothing
            Else
                _lot_reference = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("lotno", idx) Then
            If reader.IsDBNull(idx) Then
                _lotno = Nothing
            Else
                _lotno = reader.GetInt32(idx)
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
        If colidx.TryGetValue("auditno", idx) Then
            If reader.IsDBNull(idx) Then
                _auditno = Nothing
            Else
                _auditno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("wt_description", idx) Then
            If reader.IsDBNull(idx) Then
                _wt_description = Nothing
            Else
                _wt_description = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("send_datetime", idx) Then
            If reader.IsDBNull(idx) Then
                _send_datetime = Nothing
            Else
                ' The three date columns are the only ones read with GetDateTime, and a NULL
                ' leaves the nullable field empty rather than set to a default date.
                _send_datetime = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("receive_datetime", idx) Then
            If reader.IsDBNull(idx) Then
                _receive_datetime = Nothing
            Else
                _receive_datetime = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("is_sent", idx) Then
            If reader.IsDBNull(idx) Then
                _is_sent = Nothing
            Else
                _is_sent = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("is_received", idx) Then
            If reader.IsDBNull(idx) Then
                _is_received = Nothing
            Else
                _is_received = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("is_external", idx) Then
            If reader.IsDBNull(idx) Then
                _is_external = Nothing
            Else
                _is_external = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("sending_warehouse_name", idx) Then
            If reader.IsDBNull(idx) Then
                _sending_warehouse_name = Nothing
            Else
                _sending_warehouse_name = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("receiving_warehouse_name", idx) Then
            If reader.IsDBNull(idx) Then
                _receiving_warehouse_name = Nothing
            Else
                _receiving_warehouse_name = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("transit_warehouse_name", idx) Then
            If reader.IsDBNull(idx) Then
                _transit_warehouse_name = Nothing
            Else
                _transit_warehouse_name = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("created_datetime", idx) Then
            If reader.IsDBNull(idx) Then
                _created_datetime = Nothing
            Else
                _created_datetime = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("linecost", idx) Then
            If reader.IsDBNull(idx) Then
                _linecost = Nothing
            Else
                _linecost = reader.GetDecimal(idx)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns a fixed literal and, unlike the other infrastructure properties here, does not
    ''' override a base member.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember>
    Public ReadOnly Property __qhash As String
        Get
            Return "96934ea7182daebf79b00b1c267a4daef9e702f9"
        End Get
    End Property

    ''' <summary>
    ''' Joins STOCK_WH_TRANSFER_ORDER_DETAIL to the stock item, the unit price row, the parent order
    ''' and three copies of the warehouse table, all as left joins, so every detail line yields at
    ''' least one row even when related rows are missing. Aliases such as WT_DESCRIPTION and
    ''' linecost supply the names the loaders look up, and with no WHERE or ORDER BY, filtering and
    ''' ordering are not done in this text.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Select_All As String
        Get
            ' A VB XML literal holding a CDATA section carries the multi-line SQL verbatim, and
            ' .Value returns its text, so quotes and line breaks need no escaping.
            Return <sql><![CDATA[SELECT
STOCK_WH_TRANSFER_ORDER_DETAIL.orderno,
STOCK_WH_TRANSFER_ORDER_DETAIL.QUANTITY_SENT,
STOCK_WH_TRANSFER_ORDER_DETAIL.QUANTITY_RECEIVED,
STOCK_WH_TRANSFER_ORDER_DETAIL.QUANTITY_REQUESTED,
STOCK_WH_TRANSFER_ORDER_DETAIL.DESCRIPTION,
STOCK_WH_TRANSFER_ORDER_DETAIL.COSTPRICE,
STOCK_WH_TRANSFER_ORDER_DETAIL.LOT_REFERENCE,
STOCK_WH_TRANSFER_ORDER_DETAIL.LOTNO,
STOCK_WH_TRANSFER_ORDER_DETAIL.stockno,
stmaster.STCODE,
STOCK_UNIT_PRICE.UNIT_NAME,
STOCK_WH_TRANSFER_ORDER.AUDITNO,
STOCK_WH_TRANSFER_ORDER.DESCRIPTION as WT_DESCRIPTION,
STOCK_WH_TRANSFER_ORDER.SEND_DATETIME,
STOCK_WH_TRANSFER_ORDER.RECEIVE_DATETIME,
STOCK_WH_TRANSFER_ORDER.IS_SENT,
STOCK_WH_TRANSFER_ORDER.IS_RECEIVED,
STOCK_WH_TRANSFER_ORDER.IS_EXTERNAL,
sending_warehouse.NAME as sending_warehouse_name,
receiving_warehouse.name as receiving_warehouse_name,
transit_warehouse.name as transit_warehouse_name,
STOCK_WH_TRANSFER_ORDER.CREATED_DATETIME,
STOCK_WH_TRANSFER_ORDER_DETAIL.COSTPRICE * STOCK_WH_TRANSFER_ORDER_DETAIL.QUANTITY_SENT as linecost

FROM STOCK_WH_TRANSFER_ORDER_DETAIL
left join stmaster on (STOCK_WH_TRANSFER_ORDER_DETAIL.STOCKNO = stmaster.STOCKNO)
left join STOCK_UNIT_PRICE on (STOCK_WH_TRANSFER_ORDER_DETAIL.UNITNO = STOCK_UNIT_PRICE.PRICENO)
left join STOCK_WH_TRANSFER_ORDER on (STOCK_WH_TRANSFER_ORDER_DETAIL.ORDERNO = STOCK_WH_TRANSFER_ORDER.ORDERNO)
left join STOCK_WAREHOUSE as sending_warehouse on (STOCK_WH_TRANSFER_ORDER.SENDING_WAREHOUSENO = sending_warehouse.WAREHOUSENO)
left join stock_warehouse as receiving_warehouse on (STOCK_WH_TRANSFER_ORDER.RECEIVING_WAREHOUSENO = receiving_warehouse.WAREHOUSENO)
left join stock_warehouse as transit_warehouse on (STOCK_WH_TRANSFER_ORDER.TRANSIT_WAREHOUSENO = transit_warehouse.WAREHOUSENO)]]></sql>.Value
        End Get
    End Property

    ''' <summary>
    ''' Wraps the same select text as a derived table and counts its rows, so the count equals the
    ''' number of rows the select returns, including any extra rows a join adds when more than one
    ''' related row matches; the two strings are separate, so a change to the select must be copied
    ''' here by hand.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Count_All As String
        Get
            Return <sql><![CDATA[SELECT count(*) FROM (SELECT
STOCK_WH_TRANSFER_ORDER_DETAIL.orderno,
STOCK_WH_TRANSFER_ORDER_DETAIL.QUANTITY_SENT,
STOCK_WH_TRANSFER_ORDER_DETAIL.QUANTITY_RECEIVED,
STOCK_WH_TRANSFER_ORDER_DETAIL.QUANTITY_REQUESTED,
STOCK_WH_TRANSFER_ORDER_DETAIL.DESCRIPTION,
STOCK_WH_TRANSFER_ORDER_DETAIL.COSTPRICE,
STOCK_WH_TRANSFER_ORDER_DETAIL.LOT_REFERENCE,
STOCK_WH_TRANSFER_ORDER_DETAIL.LOTNO,
STOCK_WH_TRANSFER_ORDER_DETAIL.stockno,
stmaster.STCODE,
STOCK_UNIT_PRICE.UNIT_NAME,
STOCK_WH_TRANSFER_ORDER.AUDITNO,
STOCK_WH_TRANSFER_ORDER.DESCRIPTION as WT_DESCRIPTION,
STOCK_WH_TRANSFER_ORDER.SEND_DATETIME,
STOCK_WH_TRANSFER_ORDER.RECEIVE_DATETIME,
STOCK_WH_TRANSFER_ORDER.IS_SENT,
STOCK_WH_TRANSFER_ORDER.IS_RECEIVED,
STOCK_WH_TRANSFER_ORDER.IS_EXTERNAL,
sending_warehouse.NAME as sending_warehouse_name,
receiving_warehouse.name as receiving_warehouse_name,
transit_warehouse.name as transit_warehouse_name,
STOCK_WH_TRANSFER_ORDER.CREATED_DATETIME,
STOCK_WH_TRANSFER_ORDER_DETAIL.COSTPRICE * STOCK_WH_TRANSFER_ORDER_DETAIL.QUANTITY_SENT as linecost

FROM STOCK_WH_TRANSFER_ORDER_DETAIL
left join stmaster on (STOCK_WH_TRANSFER_ORDER_DETAIL.STOCKNO = stmaster.STOCKNO)
left join STOCK_UNIT_PRICE on (STOCK_WH_TRANSFER_ORDER_DETAIL.UNITNO = STOCK_UNIT_PRICE.PRICENO)
left join STOCK_WH_TRANSFER_ORDER on (STOCK_WH_TRANSFER_ORDER_DETAIL.ORDERNO = STOCK_WH_TRANSFER_ORDER.ORDERNO)
left join STOCK_WAREHOUSE as sending_warehouse on (STOCK_WH_TRANSFER_ORDER.SENDING_WAREHOUSENO = sending_warehouse.WAREHOUSENO)
left join stock_warehouse as receiving_warehouse on (STOCK_WH_TRANSFER_ORDER.RECEIVING_WAREHOUSENO = receiving_warehouse.WAREHOUSENO)
left join stock_warehouse as transit_warehouse on (STOCK_WH_TRANSFER_ORDER.TRANSIT_WAREHOUSENO = transit_warehouse.WAREHOUSENO))]]></sql>.Value
        End Get
    End Property

End Class
End Namespace
