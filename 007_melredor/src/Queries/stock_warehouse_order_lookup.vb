' Holds one row of a stock transfer order listing, in which each order row is joined to warehouse
' names, employee codes and a per-order cost total. The query text in __SQL_Select_All yields
' columns named after the 27 field keys. _FromSQLReader copies the reader's current row into the
' backing fields by those names. _ToDictionary and _FromDictionary move the same fields out of and
' into a dictionary under the same keys. The public setters compare the old and new values before
' calling PropertyHasChanged from the base class, and __SQL_Count_All wraps the same query to
' count its rows.
Imports System.Runtime.Serialization

Namespace Queries

''' <summary>
''' Read-only record for one stock transfer order, filled from the joined query in __SQL_Select_All.
''' Values loaded from a reader or dictionary go straight into the backing fields, so loading never
''' raises PropertyHasChanged. Only the public setters do that.
''' </summary>
Public Class stock_warehouse_order_lookup
    Inherits DDBaseGeneric(Of stock_warehouse_order_lookup)

    ''' <summary>
    ''' Fixed string. IgnoreDataMember keeps it out of data-contract serialization, like the other
    ''' double-underscore members.
    ''' </summary>
    <IgnoreDataMember> Public ReadOnly Property __qhash As String
        Get
            Return "f8d760e27b81d5e2ceebcd50a7d678a141e85454"
        End Get
    End Property

    ''' <summary>
    ''' The rows come from a query that joins several tables, so no single table is named here.
    ''' </summary>
    <IgnoreDataMember> Public Overrides ReadOnly Property __table As String
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' The getter always returns Nothing and the setter discards its value. This record has no
    ''' primary key to read or assign.
    ''' </summary>
    <IgnoreDataMember> Public Overrides Property __primarykey As Object
        Get
            Return Nothing
        End Get
        Set(value As Object)

        End Set
    End Property

    ''' <summary>
    ''' An empty string, matching the missing primary key above.
    ''' </summary>
    <IgnoreDataMember> Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return ""
        End Get
    End Property


    ''' <summary>
    ''' Every string setter follows this pattern. It raises PropertyHasChanged only when the value
    ''' really differs, and a second identical assignment raises nothing.
    ''' </summary>
    <DataMember> Public Overridable Property receiving_wh_name() As System.String
        Get
            ' Reading never raises a notification. The value is whatever the last setter call or
            ' loader left in the field.
            Return _receiving_wh_name
        End Get
        Set(value As System.String)
            ' The flag separates deciding from acting. Both branches below only set it, and the
            ' single block after them does the write and the notification together, so one can
            ' never happen without the other.
            Dim _changed As Boolean = False
            ' Nothing is checked first because calling Equals on a Nothing value would throw.
            If value Is Nothing Then
                ' When both the old and new values are Nothing, the flag stays False, so clearing
                ' a name that is already empty raises nothing.
                If _receiving_wh_name IsNot Nothing Then _changed = True
            Else
                ' String.Equals is ordinal and case-sensitive, so changing "abc" to "ABC" counts
                ' as a change.
                If Not value.Equals(_receiving_wh_name) Then _changed = True
            End If
            ' With no change the setter ends here, and neither the field nor any listener is
            ' touched.
            If _changed = True Then
                ' The field is assigned before PropertyHasChanged, so anything reacting to the
                ' notification reads the new value.
                _receiving_wh_name = value
                ' The name is a string literal, so it must be edited by hand if the property is
                ' renamed. The same literal also appears as a key in _Fields, _FromDictionary,
                ' _ToDictionary and _FromSQLReader.
                PropertyHasChanged("receiving_wh_name")
            End If
        End Set
    End Property
    ''' <summary>
    ''' The loaders write this field directly, which is how a row gets loaded without notifications.
    ''' A new instance starts with Nothing here.
    ''' </summary>
    Private _receiving_wh_name As System.String

    ''' <summary>
    ''' Comes from the sendingwh alias of STOCK_WAREHOUSE. That table is LEFT JOINed on
    ''' SENDING_WAREHOUSENO, so the name is NULL, and loads as Nothing, when the order has no
    ''' sending warehouse number or the number matches no warehouse.
    ''' </summary>
    <DataMember> Public Overridable Property sending_wh_name() As System.String
        Get
            Return _sending_wh_name
        End Get
        Set(value As System.String)
            Dim _changed As Boolean = False
            If value Is Nothing Then
                If _sending_wh_name IsNot Nothing Then _changed = True
            Else
                ' Whitespace counts as well: assigning "Main " over "Main" is a change, because
                ' the strings differ by one trailing space.
                If Not value.Equals(_sending_wh_name) Then _changed = True
            End If
            If _changed = True Then
                _sending_wh_name = value
                PropertyHasChanged("sending_wh_name")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Like every backing field here, it is written by three paths: this setter, _FromDictionary
    ''' and _FromSQLReader.
    ''' </summary>
    Private _sending_wh_name As System.String

    ''' <summary>
    ''' In the nullable setters, "value Is Nothing" tests for a missing value, not a missing object.
    ''' </summary>
    <DataMember> Public Overridable Property orderno() As System.Nullable(Of System.Int32)
        Get
            Return _orderno
        End Get
        Set(value As System.Nullable(Of System.Int32))
            Dim _changed As Boolean = False
            If value Is Nothing Then
                ' Clearing a number that was already empty leaves the flag False, while clearing a
                ' stored 5 sets it to True.
                If _orderno IsNot Nothing Then _changed = True
            Else
                ' If _orderno has no value and the new value is 5, Equals returns False and the
                ' change is raised. Setting 5 over 5 raises nothing.
                If Not value.Equals(_orderno) Then _changed = True
            End If
            If _changed = True Then
                _orderno = value
                ' Listeners see orderno change even though this record has no primary key.
                ' __primarykey stays Nothing whatever orderno holds.
                PropertyHasChanged("orderno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' With nothing assigned, the field stays empty rather than 0, so a new instance reports no
    ''' order number until a loader or the setter fills it.
    ''' </summary>
    Private _orderno As System.Nullable(Of System.Int32)

    ''' <summary>
    ''' Read straight from STOCK_WH_TRANSFER_ORDER.AUDITNO with no join, so it is empty only when
    ''' the stored column is NULL.
    ''' </summary>
    <DataMember> Public Overridable Property auditno() As System.Nullable(Of System.Int32)
        Get
            Return _auditno
        End Get
        Set(value As System.Nullable(Of System.Int32))
            Dim _changed As Boolean = False
            If value Is Nothing Then
                If _auditno IsNot Nothing Then _changed = True
            Else
                ' With 7 stored and 7 assigned, Equals compares the two underlying integers and
                ' returns True, so the flag stays False and nothing is raised.
                If Not value.Equals(_auditno) Then _changed = True
            End If
            If _changed = True Then
                _auditno = value
                PropertyHasChanged("auditno")
            End If
        End Set
    End Property
    Private _auditno As System.Nullable(Of System.Int32)

    ''' <summary>
    ''' Loaded directly from the order row's DESCRIPTION column, with no join involved.
    ''' </summary>
    <DataMember> Public Overridable Property description() As System.String
        Get
            Return _description
        End Get
        Set(value As System.String)
            Dim _changed As Boolean = False
            If value Is Nothing Then
                If _description IsNot Nothing Then _changed = True
            Else
                If Not value.Equals(_description) Then _changed = True
            End If
            If _changed = True Then
                _description = value
                PropertyHasChanged("description")
            End If
        End Set
    End Property
    Private _description As System.String

    ''' <summary>
    ''' DateTime equality compares ticks only. Setting the same instant with a different
    ''' DateTimeKind raises no change and keeps the old Kind.
    ''' </summary>
    <DataMember> Public Overridable Property send_datetime() As System.Nullable(Of System.DateTime)
        Get
            Return _send_datetime
        End Get
        Set(value As System.Nullable(Of System.DateTime))
            Dim _changed As Boolean = False
            If value Is Nothing Then
                If _send_datetime IsNot Nothing Then _changed = True
            Else
                ' A value one millisecond later than the stored one differs in ticks, so it is
                ' raised as a change even though both print the same to the second.
                If Not value.Equals(_send_datetime) Then _changed = True
            End If
            If _changed = True Then
                _send_datetime = value
                PropertyHasChanged("send_datetime")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Holds the send time exactly as loaded. Nothing in this class converts between local and
    ''' universal time.
    ''' </summary>
    Private _send_datetime As System.Nullable(Of System.DateTime)

    ''' <summary>
    ''' SEND_USERNO is also the join key for the sendemp alias. Setting this property does not
    ''' refresh send_empcode, which changes only when the row is loaded again.
    ''' </summary>
    <DataMember> Public Overridable Property send_userno() As System.Nullable(Of System.Int32)
        Get
            Return _send_userno
        End Get
        Set(value As System.Nullable(Of System.Int32))
            Dim _changed As Boolean = False
            If value Is Nothing Then
                If _send_userno IsNot Nothing Then _changed = True
            Else
                If Not value.Equals(_send_userno) Then _changed = True
            End If
            If _changed = True Then
                _send_userno = value
                PropertyHasChanged("send_userno")
            End If
        End Set
    End Property
    Private _send_userno As System.Nullable(Of System.Int32)

    ''' <summary>
    ''' Read unchanged from RECEIVE_DATETIME. The Kind carried by the loaded DateTime is whatever
    ''' the data provider's GetDateTime returns.
    ''' </summary>
    <DataMember> Public Overridable Property receive_datetime() As System.Nullable(Of System.DateTime)
        Get
            Return _receive_datetime
        End Get
        Set(value As System.Nullable(Of System.DateTime))
            Dim _changed As Boolean = False
            If value Is Nothing Then
                If _receive_datetime IsNot Nothing Then _changed = True
            Else
                If Not value.Equals(_receive_datetime) Then _changed = True
            End If
            If _changed = True Then
                _receive_datetime = value
                PropertyHasChanged("receive_datetime")
            End If
        End Set
    End Property
    Private _receive_datetime As System.Nullable(Of System.DateTime)

    ''' <summary>
    ''' RECEIVE_USERNO drives the recvemp join that yields recv_empcode. Changing it here leaves
    ''' recv_empcode as it was loaded.
    ''' </summary>
    <DataMember> Public Overridable Property receive_userno() As System.Nullable(Of System.Int32)
        Get
            Return _receive_userno
        End Get
        Set(value As System.Nullable(Of System.Int32))
            Dim _changed As Boolean = False
            If value Is Nothing Then
                If _receive_userno IsNot Nothing Then _changed = True
            Else
                If Not value.Equals(_receive_userno) Then _changed = True
            End If
            If _changed = True Then
                _receive_userno = value
                PropertyHasChanged("receive_userno")
            End If
        End Set
    End Property
    Private _receive_userno As System.Nullable(Of System.Int32)

    ''' <summary>
    ''' Boolean setters compare with &lt;&gt;, since a Boolean can never be Nothing here.
    ''' </summary>
    <DataMember> Public Overridable Property is_sent() As System.Boolean
        Get
            Return _is_sent
        End Get
        Set(value As System.Boolean)
            Dim _changed As Boolean = False
            ' With False stored and True assigned, <> gives True and the change is raised. False
            ' over False raises nothing.
            If _is_sent <> value Then _changed = True
            If _changed = True Then
                _is_sent = value
                PropertyHasChanged("is_sent")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Defaults to False on a new instance, before any load or assignment.
    ''' </summary>
    Private _is_sent As System.Boolean

    ''' <summary>
    ''' Independent of is_sent. Neither setter reads or adjusts the other flag, so this class
    ''' enforces no rule between them.
    ''' </summary>
    <DataMember> Public Overridable Property is_received() As System.Boolean
        Get
            Return _is_received
        End Get
        Set(value As System.Boolean)
            Dim _changed As Boolean = False
            ' The same <> comparison as is_sent, so True over True raises nothing.
            If _is_received <> value Then _changed = True
            If _changed = True Then
                _is_received = value
                PropertyHasChanged("is_received")
            End If
        End Set
    End Property
    Private _is_received As System.Boolean

    ''' <summary>
    ''' SENDING_WAREHOUSENO is the join key behind sending_wh_name. Changing it here does not update
    ''' that name on this object.
    ''' </summary>
    <DataMember> Public Overridable Property sending_warehouseno() As System.Nullable(Of System.Int32)
        Get
            Return _sending_warehouseno
        End Get
        Set(value As System.Nullable(Of System.Int32))
            Dim _changed As Boolean = False
            If value Is Nothing Then
                If _sending_warehouseno IsNot Nothing Then _changed = True
            Else
                If Not value.Equals(_sending_warehouseno) Then _changed = True
            End If
            If _changed = True Then
                _sending_warehouseno = value
                PropertyHasChanged("sending_warehouseno")
            End If
        End Set
    End Property
    Private _sending_warehouseno As System.Nullable(Of System.Int32)

    ''' <summary>
    ''' RECEIVING_WAREHOUSENO feeds the receivingwh join that yields receiving_wh_name. The two
    ''' fields are stored separately, so setting one never moves the other.
    ''' </summary>
    <DataMember> Public Overridable Property receiving_warehouseno() As System.Nullable(Of System.Int32)
        Get
            Return _receiving_warehouseno
        End Get
        Set(value As System.Nullable(Of System.Int32))
            Dim _changed As Boolean = False
            If value Is Nothing Then
                If _receiving_warehouseno IsNot Nothing Then _changed = True
            Else
                If Not value.Equals(_receiving_warehouseno) Then _changed = True
            End If
            If _changed = True Then
                _receiving_warehouseno = value
                PropertyHasChanged("receiving_warehouseno")
            End If
        End Set
    End Property
    Private _receiving_warehouseno As System.Nullable(Of System.Int32)

    ''' <summary>
    ''' Decimal &lt;&gt; ignores scale. Assigning 5.00 over 5.0 raises no change, and the stored
    ''' value stays 5.0.
    ''' </summary>
    <DataMember> Public Overridable Property total_qty() As System.Decimal
        Get
            Return _total_qty
        End Get
        Set(value As System.Decimal)
            Dim _changed As Boolean = False
            ' The comparison is numeric: 5 over 5.0 leaves the flag False, while 5.1 over 5.0
            ' raises the change.
            If _total_qty <> value Then _changed = True
            If _changed = True Then
                _total_qty = value
                PropertyHasChanged("total_qty")
            End If
        End Set
    End Property
    ''' <summary>
    ''' A new instance starts at 0 here before any load.
    ''' </summary>
    Private _total_qty As System.Decimal

    ''' <summary>
    ''' Taken from the order row's SENDING_BRANCHNO with no join, so no branch name comes with it.
    ''' </summary>
    <DataMember> Public Overridable Property sending_branchno() As System.Nullable(Of System.Int32)
        Get
            Return _sending_branchno
        End Get
        Set(value As System.Nullable(Of System.Int32))
            Dim _changed As Boolean = False
            If value Is Nothing Then
                If _sending_branchno IsNot Nothing Then _changed = True
            Else
                If Not value.Equals(_sending_branchno) Then _changed = True
            End If
            If _changed = True Then
                _sending_branchno = value
                PropertyHasChanged("sending_branchno")
            End If
        End Set
    End Property
    Private _sending_branchno As System.Nullable(Of System.Int32)

    ''' <summary>
    ''' Loaded from IS_EXTERNAL on the order row itself, with no join.
    ''' </summary>
    <DataMember> Public Overridable Property is_external() As System.Boolean
        Get
            Return _is_external
        End Get
        Set(value As System.Boolean)
            Dim _changed As Boolean = False
            If _is_external <> value Then _changed = True
            If _changed = True Then
                _is_external = value
                PropertyHasChanged("is_external")
            End If
        End Set
    End Property
    Private _is_external As System.Boolean

    ''' <summary>
    ''' Loaded through the sendemp join, which matches SEND_USERNO against EMPLOYEES.EMPNO. It is
    ''' NULL, and so Nothing, when no user number is stored or none matches.
    ''' </summary>
    <DataMember> Public Overridable Property send_empcode() As System.String
        Get
            Return _send_empcode
        End Get
        Set(value As System.String)
            Dim _changed As Boolean = False
            If value Is Nothing Then
                If _send_empcode IsNot Nothing Then _changed = True
            Else
                If Not value.Equals(_send_empcode) Then _changed = True
            End If
            If _changed = True Then
                _send_empcode = value
                PropertyHasChanged("send_empcode")
            End If
        End Set
    End Property
    Private _send_empcode As System.String

    ''' <summary>
    ''' Handled like send_empcode but comes through the recvemp join on RECEIVE_USERNO.
    ''' </summary>
    <DataMember> Public Overridable Property recv_empcode() As System.String
        Get
            Return _recv_empcode
        End Get
        Set(value As System.String)
            Dim _changed As Boolean = False
            If value Is Nothing Then
                If _recv_empcode IsNot Nothing Then _changed = True
            Else
                If Not value.Equals(_recv_empcode) Then _changed = True
            End If
            If _changed = True Then
                _recv_empcode = value
                PropertyHasChanged("recv_empcode")
            End If
        End Set
    End Property
    Private _recv_empcode As System.String

    ''' <summary>
    ''' Read straight from the JOBCARDNO column of the order row.
    ''' </summary>
    <DataMember> Public Overridable Property jobcardno() As System.Nullable(Of System.Int32)
        Get
            Return _jobcardno
        End Get
        Set(value As System.Nullable(Of System.Int32))
            Dim _changed As Boolean = False
            If value Is Nothing Then
                If _jobcardno IsNot Nothing Then _changed = True
            Else
                If Not value.Equals(_jobcardno) Then _changed = True
            End If
            If _changed = True Then
                _jobcardno = value
                PropertyHasChanged("jobcardno")
            End If
        End Set
    End Property
    Private _jobcardno As System.Nullable(Of System.Int32)

    ''' <summary>
    ''' Loaded from CUSTOM_BOOL1 and handled exactly like is_sent: it is compared with &lt;&gt; and
    ''' defaults to False.
    ''' </summary>
    <DataMember> Public Overridable Property custom_bool1() As System.Boolean
        Get
            Return _custom_bool1
        End Get
        Set(value As System.Boolean)
            Dim _changed As Boolean = False
            If _custom_bool1 <> value Then _changed = True
            If _changed = True Then
                _custom_bool1 = value
                PropertyHasChanged("custom_bool1")
            End If
        End Set
    End Property
    Private _custom_bool1 As System.Boolean

    ''' <summary>
    ''' Same handling as custom_bool1, loaded from CUSTOM_BOOL2.
    ''' </summary>
    <DataMember> Public Overridable Property custom_bool2() As System.Boolean
        Get
            Return _custom_bool2
        End Get
        Set(value As System.Boolean)
            Dim _changed As Boolean = False
            If _custom_bool2 <> value Then _changed = True
            If _changed = True Then
                _custom_bool2 = value
                PropertyHasChanged("custom_bool2")
            End If
        End Set
    End Property
    Private _custom_bool2 As System.Boolean

    ''' <summary>
    ''' Read from CREATED_DATETIME. The setter applies the same tick-based comparison as
    ''' send_datetime.
    ''' </summary>
    <DataMember> Public Overridable Property created_datetime() As System.Nullable(Of System.DateTime)
        Get
            Return _created_datetime
        End Get
        Set(value As System.Nullable(Of System.DateTime))
            Dim _changed As Boolean = False
            If value Is Nothing Then
                If _created_datetime IsNot Nothing Then _changed = True
            Else
                If Not value.Equals(_created_datetime) Then _changed = True
            End If
            If _changed = True Then
                _created_datetime = value
                PropertyHasChanged("created_datetime")
            End If
        End Set
    End Property
    Private _created_datetime As System.Nullable(Of System.DateTime)

    ''' <summary>
    ''' Comes through the created_emp join on Created_USERNO. That user number is not selected, so
    ''' this object holds the code but not the number behind it.
    ''' </summary>
    <DataMember> Public Overridable Property created_empcode() As System.String
        Get
            Return _created_empcode
        End Get
        Set(value As System.String)
            Dim _changed As Boolean = False
            If value Is Nothing Then
                If _created_empcode IsNot Nothing Then _changed = True
            Else
                If Not value.Equals(_created_empcode) Then _changed = True
            End If
            If _changed = True Then
                _created_empcode = value
                PropertyHasChanged("created_empcode")
            End If
        End Set
    End Property
    Private _created_empcode As System.String

    ''' <summary>
    ''' Read from the order row's prodrunno column, which the SQL names in lower case, unlike most
    ''' other order columns.
    ''' </summary>
    <DataMember> Public Overridable Property prodrunno() As System.Nullable(Of System.Int32)
        Get
            Return _prodrunno
        End Get
        Set(value As System.Nullable(Of System.Int32))
            Dim _changed As Boolean = False
            If value Is Nothing Then
                If _prodrunno IsNot Nothing Then _changed = True
            Else
                If Not value.Equals(_prodrunno) Then _changed = True
            End If
            If _changed = True Then
                _prodrunno = value
                PropertyHasChanged("prodrunno")
            End If
        End Set
    End Property
    Private _prodrunno As System.Nullable(Of System.Int32)

    ''' <summary>
    ''' Loaded from ordertotals.totalcost, which the query derives from the detail rows. Setting it
    ''' changes only this object.
    ''' </summary>
    <DataMember> Public Overridable Property totalcost() As System.Decimal
        Get
            Return _totalcost
        End Get
        Set(value As System.Decimal)
            Dim _changed As Boolean = False
            ' 2.50 over 2.5 is equal in value and raises nothing, while 13.00 over 10.00 raises
            ' the change.
            If _totalcost <> value Then _changed = True
            If _changed = True Then
                _totalcost = value
                PropertyHasChanged("totalcost")
            End If
        End Set
    End Property
    Private _totalcost As System.Decimal

    ''' <summary>
    ''' Loaded from IS_APPROVED. Its setter does not touch approved_empcode.
    ''' </summary>
    <DataMember> Public Overridable Property is_approved() As System.Boolean
        Get
            Return _is_approved
        End Get
        Set(value As System.Boolean)
            Dim _changed As Boolean = False
            If _is_approved <> value Then _changed = True
            If _changed = True Then
                _is_approved = value
                PropertyHasChanged("is_approved")
            End If
        End Set
    End Property
    Private _is_approved As System.Boolean

    ''' <summary>
    ''' Comes through the approved_emp join on approvedbyno. That column is not loaded into any
    ''' field.
    ''' </summary>
    <DataMember> Public Overridable Property approved_empcode() As System.String
        Get
            Return _approved_empcode
        End Get
        Set(value As System.String)
            Dim _changed As Boolean = False
            If value Is Nothing Then
                If _approved_empcode IsNot Nothing Then _changed = True
            Else
                If Not value.Equals(_approved_empcode) Then _changed = True
            End If
            If _changed = True Then
                _approved_empcode = value
                PropertyHasChanged("approved_empcode")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Last backing field. With the other 26 it makes up the full set that the loaders and
    ''' _ToDictionary handle.
    ''' </summary>
    Private _approved_empcode As System.String

    ''' <summary>
    ''' Maps each field name to its declared type. The keys must match the property names, the
    ''' dictionary keys used below and the column aliases in the SQL.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' The capacity of 27 equals the number of fields, so filling the map never grows it.
        Dim ht As Dictionary(Of String, Type) = New Dictionary(Of String, Type)(27)
        ' The map is filled in the same order as the properties and the SQL columns. The indexer
        ' replaces an existing key, so a repeated name would silently keep only its last type and
        ' leave 26 entries.
        ht("receiving_wh_name") = GetType(System.String)
        ht("sending_wh_name") = GetType(System.String)
        ' The nullable wrapper is recorded here, so a reader of this map can tell that orderno may
        ' be empty while is_sent cannot.
        ht("orderno") = GetType(System.Nullable(Of System.Int32))
        ht("auditno") = GetType(System.Nullable(Of System.Int32))
        ht("description") = GetType(System.String)
        ht("send_datetime") = GetType(System.Nullable(Of System.DateTime))
        ht("send_userno") = GetType(System.Nullable(Of System.Int32))
        ht("receive_datetime") = GetType(System.Nullable(Of System.DateTime))
        ht("receive_userno") = GetType(System.Nullable(Of System.Int32))
        ht("is_sent") = GetType(System.Boolean)
        ht("is_received") = GetType(System.Boolean)
        ht("sending_warehouseno") = GetType(System.Nullable(Of System.Int32))
        ht("receiving_warehouseno") = GetType(System.Nullable(Of System.Int32))
        ' Recorded as plain Decimal to match the property, even though the source column can be
        ' NULL and then loads as 0.
        ht("total_qty") = GetType(System.Decimal)
        ht("sending_branchno") = GetType(System.Nullable(Of System.Int32))
        ht("is_external") = GetType(System.Boolean)
        ht("send_empcode") = GetType(System.String)
        ht("recv_empcode") = GetType(System.String)
        ht("jobcardno") = GetType(System.Nullable(Of System.Int32))
        ht("custom_bool1") = GetType(System.Boolean)
        ht("custom_bool2") = GetType(System.Boolean)
        ht("created_datetime") = GetType(System.Nullable(Of System.DateTime))
        ht("created_empcode") = GetType(System.String)
        ht("prodrunno") = GetType(System.Nullable(Of System.Int32))
        ht("totalcost") = GetType(System.Decimal)
        ht("is_approved") = GetType(System.Boolean)
        ht("approved_empcode") = GetType(System.String)
        ' A new dictionary is built on every call, so a caller that changes the result does not
        ' affect later calls.
        Return ht
    End Function

    ''' <summary>
    ''' Fills the backing fields directly, so no change notifications fire. A key that is absent
    ''' leaves its field as it was, which allows partial updates.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' One holder is reused for every lookup. TryGetValue overwrites it each time, so no value
        ' from an earlier key carries over.
        Dim _obj As Object = Nothing
        ' When TryGetValue returns False, the whole block is skipped. A key that is present but
        ' holds Nothing reaches the CType branch, and converting Nothing to String gives Nothing.
        If dict.TryGetValue("receiving_wh_name", _obj) Then
            ' DBNull marks a database null and is mapped to Nothing.
            If _obj Is DBNull.Value Then
                _receiving_wh_name = Nothing
            Else
                ' CType from Object uses the Visual Basic runtime conversion, so a non-string
                ' value is converted rather than rejected: an Int32 12 stored under this key loads
                ' as "12".
                _receiving_wh_name = CType(_obj, System.String)
            End If
        End If
        If dict.TryGetValue("sending_wh_name", _obj) Then
            If _obj Is DBNull.Value Then
                _sending_wh_name = Nothing
            Else
                _sending_wh_name = CType(_obj, System.String)
            End If
        End If
        If dict.TryGetValue("orderno", _obj) Then
            If _obj Is DBNull.Value Then
                _orderno = Nothing
            Else
                ' The value arrives as Object, and CType converts it at run time. A value that
                ' cannot be converted to Int32 throws here.
                _orderno = CType(_obj, System.Nullable(Of System.Int32))
            End If
        End If
        If dict.TryGetValue("auditno", _obj) Then
            If _obj Is DBNull.Value Then
                _auditno = Nothing
            Else
                ' The blocks run top to bottom and do not depend on each other. If a conversion
                ' throws here, the fields handled above already hold what this call gave them, and
                ' the rest keep their old values.
                _auditno = CType(_obj, System.Nullable(Of System.Int32))
            End If
        End If
        If dict.TryGetValue("description", _obj) Then
            If _obj Is DBNull.Value Then
                _description = Nothing
            Else
                _description = CType(_obj, System.String)
            End If
        End If
        If dict.TryGetValue("send_datetime", _obj) Then
            If _obj Is DBNull.Value Then
                _send_datetime = Nothing
            Else
                ' The runtime conversion applies here too. A value it cannot turn into a DateTime
                ' throws and stops the load at this key.
                _send_datetime = CType(_obj, System.Nullable(Of System.DateTime))
            End If
        End If
        If dict.TryGetValue("send_userno", _obj) Then
            If _obj Is DBNull.Value Then
                _send_userno = Nothing
            Else
                _send_userno = CType(_obj, System.Nullable(Of System.Int32))
            End If
        End If
        If dict.TryGetValue("receive_datetime", _obj) Then
            If _obj Is DBNull.Value Then
                _receive_datetime = Nothing
            Else
                _receive_datetime = CType(_obj, System.Nullable(Of System.DateTime))
            End If
        End If
        If dict.TryGetValue("receive_userno", _obj) Then
            If _obj Is DBNull.Value Then
                _receive_userno = Nothing
            Else
                _receive_userno = CType(_obj, System.Nullable(Of System.Int32))
            End If
        End If
        ' A DBNull flag and a missing key differ: DBNull resets the field to False, while a
        ' missing key keeps whatever the field held.
        If dict.TryGetValue("is_sent", _obj) Then
            If _obj Is DBNull.Value Then
                ' Assigning Nothing to a Boolean stores False, so a null flag cannot be told apart
                ' from False once loaded.
                _is_sent = Nothing
            Else
                ' The runtime Boolean conversion also accepts numbers, so an integer 1 loads as
                ' True and 0 as False.
                _is_sent = CType(_obj, System.Boolean)
            End If
        End If
        If dict.TryGetValue("is_received", _obj) Then
            If _obj Is DBNull.Value Then
                _is_received = Nothing
            Else
                _is_received = CType(_obj, System.Boolean)
            End If
        End If
        If dict.TryGetValue("sending_warehouseno", _obj) Then
            If _obj Is DBNull.Value Then
                _sending_warehouseno = Nothing
            Else
                _sending_warehouseno = CType(_obj, System.Nullable(Of System.Int32))
            End If
        End If
        If dict.TryGetValue("receiving_warehouseno", _obj) Then
            If _obj Is DBNull.Value Then
                _receiving_warehouseno = Nothing
            Else
                _receiving_warehouseno = CType(_obj, System.Nullable(Of System.Int32))
            End If
        End If
        If dict.TryGetValue("total_qty", _obj) Then
            If _obj Is DBNull.Value Then
                ' Assigning Nothing to a Decimal stores 0, so a null quantity reads as 0.
                _total_qty = Nothing
            Else
                ' A Double such as 2.5 converts to the Decimal 2.5, and a value outside Decimal's
                ' range throws.
                _total_qty = CType(_obj, System.Decimal)
            End If
        End If
        If dict.TryGetValue("sending_branchno", _obj) Then
            If _obj Is DBNull.Value Then
                _sending_branchno = Nothing
            Else
                _sending_branchno = CType(_obj, System.Nullable(Of System.Int32))
            End If
        End If
        If dict.TryGetValue("is_external", _obj) Then
            If _obj Is DBNull.Value Then
                _is_external = Nothing
            Else
                _is_external = CType(_obj, System.Boolean)
            End If
        End If
        If dict.TryGetValue("send_empcode", _obj) Then
            If _obj Is DBNull.Value Then
                _send_empcode = Nothing
            Else
                _send_empcode = CType(_obj, System.String)
            End If
        End If
        If dict.TryGetValue("recv_empcode", _obj) Then
            If _obj Is DBNull.Value Then
                _recv_empcode = Nothing
            Else
                _recv_empcode = CType(_obj, System.String)
            End If
        End If
        If dict.TryGetValue("jobcardno", _obj) Then
            If _obj Is DBNull.Value Then
                _jobcardno = Nothing
            Else
                _jobcardno = CType(_obj, System.Nullable(Of System.Int32))
            End If
        End If
        If dict.TryGetValue("custom_bool1", _obj) Then
            If _obj Is DBNull.Value Then
                _custom_bool1 = Nothing
            Else
                _custom_bool1 = CType(_obj, System.Boolean)
            End If
        End If
        If dict.TryGetValue("custom_bool2", _obj) Then
            If _obj Is DBNull.Value Then
                _custom_bool2 = Nothing
            Else
                _custom_bool2 = CType(_obj, System.Boolean)
            End If
        End If
        If dict.TryGetValue("created_datetime", _obj) Then
            If _obj Is DBNull.Value Then
                _created_datetime = Nothing
            Else
                _created_datetime = CType(_obj, System.Nullable(Of System.DateTime))
            End If
        End If
        If dict.TryGetValue("created_empcode", _obj) Then
            If _obj Is DBNull.Value Then
                _created_empcode = Nothing
            Else
                _created_empcode = CType(_obj, System.String)
            End If
        End If
        If dict.TryGetValue("prodrunno", _obj) Then
            If _obj Is DBNull.Value Then
                _prodrunno = Nothing
            Else
                _prodrunno = CType(_obj, System.Nullable(Of System.Int32))
            End If
        End If
        If dict.TryGetValue("totalcost", _obj) Then
            If _obj Is DBNull.Value Then
                ' A null total becomes 0 as well.
                _totalcost = Nothing
            Else
                ' Converted the same way as total_qty. A value written by _ToDictionary is already
                ' a boxed Decimal and passes through unchanged.
                _totalcost = CType(_obj, System.Decimal)
            End If
        End If
        If dict.TryGetValue("is_approved", _obj) Then
            If _obj Is DBNull.Value Then
                _is_approved = Nothing
            Else
                _is_approved = CType(_obj, System.Boolean)
            End If
        End If
        ' Last of the 27 blocks. A dictionary holding only a few keys updates just those fields,
        ' and keys outside the 27 are ignored.
        If dict.TryGetValue("approved_empcode", _obj) Then
            If _obj Is DBNull.Value Then
                _approved_empcode = Nothing
            Else
                _approved_empcode = CType(_obj, System.String)
            End If
        End If


    End Sub


    ''' <summary>
    ''' Writes all 27 fields under the same keys _FromDictionary reads, so the result can be fed
    ''' straight back in.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' Sized for the 27 entries written below.
        Dim ht As Dictionary(Of String, Object) = New Dictionary(Of String, Object)(27)
        ' Each entry is read from the backing field, not the property, so an overriding getter in
        ' a derived class is bypassed.
        ht("receiving_wh_name") = _receiving_wh_name
        ht("sending_wh_name") = _sending_wh_name
        ' A nullable field with no value is boxed as Nothing, not DBNull. _FromDictionary turns it
        ' back into Nothing through CType.
        ht("orderno") = _orderno
        ht("auditno") = _auditno
        ht("description") = _description
        ht("send_datetime") = _send_datetime
        ht("send_userno") = _send_userno
        ht("receive_datetime") = _receive_datetime
        ht("receive_userno") = _receive_userno
        ' Booleans and decimals always carry a value here, even when the source column was null.
        ht("is_sent") = _is_sent
        ht("is_received") = _is_received
        ht("sending_warehouseno") = _sending_warehouseno
        ht("receiving_warehouseno") = _receiving_warehouseno
        ' Boxed as a Decimal copy, so a later change to _total_qty does not alter the stored
        ' entry.
        ht("total_qty") = _total_qty
        ht("sending_branchno") = _sending_branchno
        ht("is_external") = _is_external
        ht("send_empcode") = _send_empcode
        ht("recv_empcode") = _recv_empcode
        ht("jobcardno") = _jobcardno
        ht("custom_bool1") = _custom_bool1
        ht("custom_bool2") = _custom_bool2
        ' A nullable DateTime that has a value is boxed as a plain DateTime. The CType in
        ' _FromDictionary turns it back into the nullable form.
        ht("created_datetime") = _created_datetime
        ht("created_empcode") = _created_empcode
        ht("prodrunno") = _prodrunno
        ht("totalcost") = _totalcost
        ht("is_approved") = _is_approved
        ht("approved_empcode") = _approved_empcode

        ' Each call returns a new dictionary. Replacing its entries leaves this object's fields as
        ' they are.
        Return ht
    End Function

    ''' <summary>
    ''' colidx maps a column name to its ordinal in the reader. A name absent from colidx leaves its
    ''' field untouched, so a query returning fewer columns still loads.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))

        ' Reused for each lookup. TryGetValue sets it before each use.
        Dim _index As Integer = 0
        ' Only the reader's current row is read, and the method never advances the reader, so the
        ' caller must first move it onto a row. When TryGetValue returns False, the column is
        ' skipped.
        If colidx.TryGetValue("receiving_wh_name", _index) Then
            ' IsDBNull is checked first because the typed getters below do not accept null
            ' columns.
            If reader.IsDBNull(_index) Then
                _receiving_wh_name = Nothing
            Else
                ' GetString expects a string column, and the provider decides what happens for any
                ' other column type.
                _receiving_wh_name = reader.GetString(_index)
            End If
        End If
        If colidx.TryGetValue("sending_wh_name", _index) Then
            If reader.IsDBNull(_index) Then
                _sending_wh_name = Nothing
            Else
                _sending_wh_name = reader.GetString(_index)
            End If
        End If
        If colidx.TryGetValue("orderno", _index) Then
            If reader.IsDBNull(_index) Then
                _orderno = Nothing
            Else
                ' No conversion is done here. The provider's GetInt32 decides what happens when
                ' the column is not a 32-bit integer.
                _orderno = reader.GetInt32(_index)
            End If
        End If
        If colidx.TryGetValue("auditno", _index) Then
            If reader.IsDBNull(_index) Then
                _auditno = Nothing
            Else
                _auditno = reader.GetInt32(_index)
            End If
        End If
        If colidx.TryGetValue("description", _index) Then
            If reader.IsDBNull(_index) Then
                _description = Nothing
            Else
                _description = reader.GetString(_index)
            End If
        End If
        If colidx.TryGetValue("send_datetime", _index) Then
            If reader.IsDBNull(_index) Then
                _send_datetime = Nothing
            Else
                ' GetDateTime returns the provider's value as is, including whatever DateTimeKind
                ' the provider sets.
                _send_datetime = reader.GetDateTime(_index)
            End If
        End If
        If colidx.TryGetValue("send_userno", _index) Then
            If reader.IsDBNull(_index) Then
                _send_userno = Nothing
            Else
                _send_userno = reader.GetInt32(_index)
            End If
        End If
        If colidx.TryGetValue("receive_datetime", _index) Then
            If reader.IsDBNull(_index) Then
                _receive_datetime = Nothing
            Else
                _receive_datetime = reader.GetDateTime(_index)
            End If
        End If
        If colidx.TryGetValue("receive_userno", _index) Then
            If reader.IsDBNull(_index) Then
                _receive_userno = Nothing
            Else
                _receive_userno = reader.GetInt32(_index)
            End If
        End If
        If colidx.TryGetValue("is_sent", _index) Then
            If reader.IsDBNull(_index) Then
                ' A null bit column loads as False.
                _is_sent = Nothing
            Else
                ' GetBoolean reads the column as the provider supplies it. Unlike _FromDictionary,
                ' this method does no numeric-to-Boolean conversion.
                _is_sent = reader.GetBoolean(_index)
            End If
        End If
        If colidx.TryGetValue("is_received", _index) Then
            If reader.IsDBNull(_index) Then
                _is_received = Nothing
            Else
                _is_received = reader.GetBoolean(_index)
            End If
        End If
        If colidx.TryGetValue("sending_warehouseno", _index) Then
            If reader.IsDBNull(_index) Then
                _sending_warehouseno = Nothing
            Else
                ' Only the number is read here. sending_wh_name is filled from its own column in
                ' the same row, not looked up from this value.
                _sending_warehouseno = reader.GetInt32(_index)
            End If
        End If
        If colidx.TryGetValue("receiving_warehouseno", _index) Then
            If reader.IsDBNull(_index) Then
                _receiving_warehouseno = Nothing
            Else
                _receiving_warehouseno = reader.GetInt32(_index)
            End If
        End If
        If colidx.TryGetValue("total_qty", _index) Then
            If reader.IsDBNull(_index) Then
                ' A null TOTAL_QTY loads as 0.
                _total_qty = Nothing
            Else
                ' GetDecimal keeps the stored scale. The <> test in the setter ignores that scale
                ' on later assignments.
                _total_qty = reader.GetDecimal(_index)
            End If
        End If
        If colidx.TryGetValue("sending_branchno", _index) Then
            If reader.IsDBNull(_index) Then
                _sending_branchno = Nothing
            Else
                _sending_branchno = reader.GetInt32(_index)
            End If
        End If
        If colidx.TryGetValue("is_external", _index) Then
            If reader.IsDBNull(_index) Then
                _is_external = Nothing
            Else
                _is_external = reader.GetBoolean(_index)
            End If
        End If
        If colidx.TryGetValue("send_empcode", _index) Then
            If reader.IsDBNull(_index) Then
                _send_empcode = Nothing
            Else
                ' Read from the sendemp.EMPCODE column, which the SQL aliases as send_empcode so
                ' that it lines up with this key.
                _send_empcode = reader.GetString(_index)
            End If
        End If
        If colidx.TryGetValue("recv_empcode", _index) Then
            If reader.IsDBNull(_index) Then
                _recv_empcode = Nothing
            Else
                _recv_empcode = reader.GetString(_index)
            End If
        End If
        If colidx.TryGetValue("jobcardno", _index) Then
            If reader.IsDBNull(_index) Then
                _jobcardno = Nothing
            Else
                _jobcardno = reader.GetInt32(_index)
            End If
        End If
        If colidx.TryGetValue("custom_bool1", _index) Then
            If reader.IsDBNull(_index) Then
                _custom_bool1 = Nothing
            Else
                _custom_bool1 = reader.GetBoolean(_index)
            End If
        End If
        If colidx.TryGetValue("custom_bool2", _index) Then
            If reader.IsDBNull(_index) Then
                _custom_bool2 = Nothing
            Else
                _custom_bool2 = reader.GetBoolean(_index)
            End If
        End If
        If colidx.TryGetValue("created_datetime", _index) Then
            If reader.IsDBNull(_index) Then
                _created_datetime = Nothing
            Else
                _created_datetime = reader.GetDateTime(_index)
            End If
        End If
        If colidx.TryGetValue("created_empcode", _index) Then
            If reader.IsDBNull(_index) Then
                _created_empcode = Nothing
            Else
                _created_empcode = reader.GetString(_index)
            End If
        End If
        If colidx.TryGetValue("prodrunno", _index) Then
            If reader.IsDBNull(_index) Then
                _prodrunno = Nothing
            Else
                ' The SQL selects prodrunno in lower case and without an alias, so it is matched
                ' under the key prodrunno.
                _prodrunno = reader.GetInt32(_index)
            End If
        End If
        ' totalcost comes from a LEFT JOIN. An order with no detail rows gets NULL here and loads
        ' as 0.
        If colidx.TryGetValue("totalcost", _index) Then
            If reader.IsDBNull(_index) Then
                _totalcost = Nothing
            Else
                ' This column is the SUM of COSTPRICE * QUANTITY_SENT, whose type the database
                ' chooses. GetDecimal relies on the provider returning it in a form it can read as
                ' Decimal.
                _totalcost = reader.GetDecimal(_index)
            End If
        End If
        ' IS_APPROVED is read from the order row itself, while the approver's code comes from a
        ' separate joined column below.
        If colidx.TryGetValue("is_approved", _index) Then
            If reader.IsDBNull(_index) Then
                _is_approved = Nothing
            Else
                _is_approved = reader.GetBoolean(_index)
            End If
        End If
        If colidx.TryGetValue("approved_empcode", _index) Then
            If reader.IsDBNull(_index) Then
                _approved_empcode = Nothing
            Else
                ' Last column read. Each block looks up its index through colidx, so only the
                ' column names matter, not their order in the query.
                _approved_empcode = reader.GetString(_index)
            End If
        End If


    End Sub

    ''' <summary>
    ''' The listing query. Each column alias must equal a key in _Fields, because the reader loads
    ''' columns by those names.
    ''' </summary>
    <IgnoreDataMember> Public Overrides ReadOnly Property __SQL_Select_All As String
        Get

            ' ordertotals sums COSTPRICE * QUANTITY_SENT per order. For example, details (2.50 ×
            ' 4) and (1.00 × 3) give 10.00 + 3.00 = 13.00. SUM skips rows where either factor is
            ' null, and the total is NULL when every row is null. The GROUP BY gives at most one
            ' row per order. Every join is a LEFT JOIN, so an order still appears when a warehouse
            ' or employee is missing; only that name or code comes back NULL. If a WAREHOUSENO or
            ' EMPNO matched more than one row, the order would be repeated once per match. The
            ' CDATA section lets the SQL span lines and keep characters such as < and & without
            ' escaping.
            Dim sb As XElement = <sql><![CDATA[with ordertotals as
(
select
orderno,
sum(COSTPRICE * QUANTITY_SENT) as totalcost
from 
STOCK_WH_TRANSFER_ORDER_DETAIL
group by 
orderno
)

SELECT
  receivingwh.NAME AS receiving_wh_name,
  sendingwh.NAME AS sending_wh_name,
  STOCK_WH_TRANSFER_ORDER.ORDERNO,
  STOCK_WH_TRANSFER_ORDER.AUDITNO,
  STOCK_WH_TRANSFER_ORDER.DESCRIPTION,
  STOCK_WH_TRANSFER_ORDER.SEND_DATETIME,
  STOCK_WH_TRANSFER_ORDER.SEND_USERNO,
  STOCK_WH_TRANSFER_ORDER.RECEIVE_DATETIME,
  STOCK_WH_TRANSFER_ORDER.RECEIVE_USERNO,
  STOCK_WH_TRANSFER_ORDER.IS_SENT,
  STOCK_WH_TRANSFER_ORDER.IS_RECEIVED,
  STOCK_WH_TRANSFER_ORDER.SENDING_WAREHOUSENO,
  STOCK_WH_TRANSFER_ORDER.RECEIVING_WAREHOUSENO,
  STOCK_WH_TRANSFER_ORDER.TOTAL_QTY,
  STOCK_WH_TRANSFER_ORDER.SENDING_BRANCHNO,             
  STOCK_WH_TRANSFER_ORDER.IS_EXTERNAL,
  sendemp.EMPCODE AS send_empcode,
  recvemp.EMPCODE AS recv_empcode,
  STOCK_WH_TRANSFER_ORDER.JOBCARDNO,
  STOCK_WH_TRANSFER_ORDER.CUSTOM_BOOL1,
  STOCK_WH_TRANSFER_ORDER.CUSTOM_BOOL2,
  STOCK_WH_TRANSFER_ORDER.CREATED_DATETIME,
  created_emp.EMPCODE as created_empcode,
  STOCK_WH_TRANSFER_ORDER.prodrunno,
  ordertotals.totalcost,
  STOCK_WH_TRANSFER_ORDER.IS_APPROVED,
  approved_emp.empcode as approved_empcode
FROM
  STOCK_WH_TRANSFER_ORDER
  left join ordertotals on ordertotals.orderno = STOCK_WH_TRANSFER_ORDER.orderno
  LEFT JOIN STOCK_WAREHOUSE sendingwh ON STOCK_WH_TRANSFER_ORDER.SENDING_WAREHOUSENO = sendingwh.WAREHOUSENO
  LEFT JOIN STOCK_WAREHOUSE receivingwh ON STOCK_WH_TRANSFER_ORDER.RECEIVING_WAREHOUSENO = receivingwh.WAREHOUSENO
  LEFT JOIN EMPLOYEES sendemp ON STOCK_WH_TRANSFER_ORDER.SEND_USERNO = sendemp.EMPNO
  LEFT JOIN EMPLOYEES recvemp ON STOCK_WH_TRANSFER_ORDER.RECEIVE_USERNO = recvemp.EMPNO
  LEFT JOIN EMPLOYEES created_emp ON STOCK_WH_TRANSFER_ORDER.Created_USERNO = created_emp.EMPNO
  LEFT JOIN EMPLOYEES approved_emp ON STOCK_WH_TRANSFER_ORDER.approvedbyno = approved_emp.EMPNO
  ]]></sql>

            ' Value returns only the text inside the element, without the sql tags.
            Return sb.Value

        End Get
    End Property
    ''' <summary>
    ''' Counts the rows the listing query returns.
    ''' </summary>
    <IgnoreDataMember> Public Overrides ReadOnly Property __SQL_Count_All As String
        Get

            ' The inner text must stay identical to __SQL_Select_All, join for join. Otherwise the
            ' count and the listed rows disagree.
            Dim sb As XElement = <sql><![CDATA[SELECT count(*) FROM (with ordertotals as
(
select
orderno,
sum(COSTPRICE * QUANTITY_SENT) as totalcost
from 
STOCK_WH_TRANSFER_ORDER_DETAIL
group by 
orderno
)

SELECT
  receivingwh.NAME AS receiving_wh_name,
  sendingwh.NAME AS sending_wh_name,
  STOCK_WH_TRANSFER_ORDER.ORDERNO,
  STOCK_WH_TRANSFER_ORDER.AUDITNO,
  STOCK_WH_TRANSFER_ORDER.DESCRIPTION,
  STOCK_WH_TRANSFER_ORDER.SEND_DATETIME,
  STOCK_WH_TRANSFER_ORDER.SEND_USERNO,
  STOCK_WH_TRANSFER_ORDER.RECEIVE_DATETIME,
  STOCK_WH_TRANSFER_ORDER.RECEIVE_USERNO,
  STOCK_WH_TRANSFER_ORDER.IS_SENT,
  STOCK_WH_TRANSFER_ORDER.IS_RECEIVED,
  STOCK_WH_TRANSFER_ORDER.SENDING_WAREHOUSENO,
  STOCK_WH_TRANSFER_ORDER.RECEIVING_WAREHOUSENO,
  STOCK_WH_TRANSFER_ORDER.TOTAL_QTY,
  STOCK_WH_TRANSFER_ORDER.SENDING_BRANCHNO,             
  STOCK_WH_TRANSFER_ORDER.IS_EXTERNAL,
  sendemp.EMPCODE AS send_empcode,
  recvemp.EMPCODE AS recv_empcode,
  STOCK_WH_TRANSFER_ORDER.JOBCARDNO,
  STOCK_WH_TRANSFER_ORDER.CUSTOM_BOOL1,
  STOCK_WH_TRANSFER_ORDER.CUSTOM_BOOL2,
  STOCK_WH_TRANSFER_ORDER.CREATED_DATETIME,
  created_emp.EMPCODE as created_empcode,
  STOCK_WH_TRANSFER_ORDER.prodrunno,
  ordertotals.totalcost,
  STOCK_WH_TRANSFER_ORDER.IS_APPROVED,
  approved_emp.empcode as approved_empcode
FROM
  STOCK_WH_TRANSFER_ORDER
  left join ordertotals on ordertotals.orderno = STOCK_WH_TRANSFER_ORDER.orderno
  LEFT JOIN STOCK_WAREHOUSE sendingwh ON STOCK_WH_TRANSFER_ORDER.SENDING_WAREHOUSENO = sendingwh.WAREHOUSENO
  LEFT JOIN STOCK_WAREHOUSE receivingwh ON STOCK_WH_TRANSFER_ORDER.RECEIVING_WAREHOUSENO = receivingwh.WAREHOUSENO
  LEFT JOIN EMPLOYEES sendemp ON STOCK_WH_TRANSFER_ORDER.SEND_USERNO = sendemp.EMPNO
  LEFT JOIN EMPLOYEES recvemp ON STOCK_WH_TRANSFER_ORDER.RECEIVE_USERNO = recvemp.EMPNO
  LEFT JOIN EMPLOYEES created_emp ON STOCK_WH_TRANSFER_ORDER.Created_USERNO = created_emp.EMPNO
  LEFT JOIN EMPLOYEES approved_emp ON STOCK_WH_TRANSFER_ORDER.approvedbyno = approved_emp.EMPNO
  )]]></sql>

            ' Value returns the wrapped SQL text without the sql tags.
            Return sb.Value

        End Get
    End Property

End Class

End Namespace
