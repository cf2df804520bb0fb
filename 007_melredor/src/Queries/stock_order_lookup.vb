' Holds one row of a stock order listing that is built by a query, not read from a single table.
' Each instance carries the order's own columns, the names looked up for its supplier, employees,
' warehouse, project and branch, and two supplier figures the SQL computes. Rows come in through
' _FromSQLReader, which reads typed values at the ordinals given in colidx, or through
' _FromDictionary, and they go back out through _ToDictionary. Both loaders write the backing
' fields and skip the setters, so in this class only the setters call PropertyHasChanged, and each
' one does so only when the value differs. The column names are repeated by hand across _Fields,
' the three conversion methods and the SELECT list, and __SQL_Count_All wraps that same SELECT to
' count the rows it lists.
Namespace Queries
''' <summary>
''' Record backed by a query rather than a table. Each row is one stock order joined to its
''' supplier, its employees, warehouse, project and branch, plus a supplier balance and credit
''' figure worked out in the SQL. The load methods write the backing fields directly, so loading
''' raises no change notices.
''' </summary>
Public Class stock_order_lookup
    Inherits DDBaseGeneric(Of stock_order_lookup)

    ''' <summary>
    ''' Returns a fixed string. Nothing here derives it from the query text, so editing the SQL
    ''' below does not change it.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember()> _
    Public ReadOnly Property __qhash As String
        Get
            Return "217683e61c35c8f5d0f71f63888cc2899819c863"
        End Get
    End Property

    ''' <summary>
    ''' There is no table and no key, because rows come from the joined query in __SQL_Select_All
    ''' and not from a single table.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table As String
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' The setter discards whatever is assigned, so the key always reads back as Nothing.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides Property __primarykey As Object
        Get
            Return Nothing
        End Get
        Set(value As Object)
        End Set
    End Property

    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' nametrading comes from CRMASTER through a left join on SUPPLIERNO, so it loads as Nothing
    ''' when the order has no supplier number. Setting it changes only this field: crcode, telno and
    ''' the two supplier figures keep their loaded values.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property nametrading() As String
        Get
            Return _nametrading
        End Get
        Set(value As String)
            ' The setter raises a notice only on a real change. Strings compare with ordinal,
            ' case-sensitive Equals, so replacing "abc" with "ABC" counts as a change, while
            ' assigning Nothing over Nothing does not.
            Dim changed As Boolean = False
            ' The Nothing case is handled on its own because calling Equals on a Nothing reference
            ' would throw NullReferenceException. This branch only asks whether the field held a
            ' string before.
            If value Is Nothing Then
                If _nametrading IsNot Nothing Then
                    changed = True
                End If
            Else
                ' Here value is known to be a string, so Equals can be called on it directly. When
                ' the field is still Nothing, Equals returns False and the assignment counts as a
                ' change, for example "abc" over Nothing.
                If Not value.Equals(_nametrading) Then
                    changed = True
                End If
            End If
            If changed = True Then
                ' The field is updated before PropertyHasChanged is called, so anything that reads
                ' nametrading while handling the notice already sees the new value.
                _nametrading = value
                PropertyHasChanged("nametrading")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Starts as Nothing. _FromDictionary and _FromSQLReader write this field directly, which is
    ''' how a load avoids the setter and its notice.
    ''' </summary>
    Private _nametrading As String = Nothing

    ''' <summary>
    ''' crcode and telno come from the same CRMASTER left join as nametrading, so they are Nothing
    ''' in the same cases, and they use the same two-branch change test.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property crcode() As String
        Get
            Return _crcode
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _crcode IsNot Nothing Then
                    changed = True
                End If
            Else
                ' The comparison is ordinal, so trailing spaces count: "C01 " replacing "C01" is a
                ' change and raises a notice.
                If Not value.Equals(_crcode) Then
                    changed = True
                End If
            End If
            If changed = True Then
                _crcode = value
                PropertyHasChanged("crcode")
            End If
        End Set
    End Property
    Private _crcode As String = Nothing

    <Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property telno() As String
        Get
            Return _telno
        End Get
        Set(value As String)
            ' telno is carried as plain text, with no formatting or checking, so it holds exactly
            ' what CRMASTER.TELNO held.
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _telno IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_telno) Then
                    changed = True
                End If
            End If
            If changed = True Then
                _telno = value
                PropertyHasChanged("telno")
            End If
        End Set
    End Property
    Private _telno As String = Nothing

    ''' <summary>
    ''' orderno is the column the SELECT sorts by, so rows read in sequence arrive in ascending
    ''' order number. __pkcolname names no key column, so nothing in this class treats orderno as
    ''' the record's key.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property orderno() As Nullable(Of Integer)
        Get
            Return _orderno
        End Get
        Set(value As Nullable(Of Integer))
            ' "value Is Nothing" tests for an empty Nullable. Equals compares against the boxed
            ' field, so 5 over an empty field is a change and 5 over 5 is not.
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _orderno IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_orderno) Then
                    changed = True
                End If
            End If
            If changed = True Then
                ' The property name is passed as a literal. Renaming the property without changing
                ' this string would report the old name.
                _orderno = value
                PropertyHasChanged("orderno")
            End If
        End Set
    End Property
    Private _orderno As Nullable(Of Integer) = Nothing

    ''' <summary>
    ''' Loaded straight from ST_ORDER.ORDERED_DATE with no join. A null column becomes an empty
    ''' Nullable, not a default date.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property ordered_date() As Nullable(Of Date)
        Get
            Return _ordered_date
        End Get
        Set(value As Nullable(Of Date))
            ' Date equality compares ticks, so the same day at a different time of day counts as a
            ' change.
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _ordered_date IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_ordered_date) Then
                    changed = True
                End If
            End If
            If changed = True Then
                _ordered_date = value
                PropertyHasChanged("ordered_date")
            End If
        End Set
    End Property
    Private _ordered_date As Nullable(Of Date) = Nothing

    <Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property note() As String
        Get
            Return _note
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _note IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_note) Then
                    changed = True
                End If
            End If
            If changed = True Then
                _note = value
                PropertyHasChanged("note")
            End If
        End Set
    End Property
    Private _note As String = Nothing

    ''' <summary>
    ''' total_inc holds the order's TOTAL_INC as loaded. creditlimit_after was computed from it in
    ''' SQL, so raising total_inc here from 1200 to 1500 leaves creditlimit_after at 6300, not 6000,
    ''' until the row is read again.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property total_inc() As Decimal
        Get
            Return _total_inc
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            ' Decimal <> compares by value, so 1.0 replacing 1.00 raises no notice even though the
            ' scale differs.
            If _total_inc <> value Then
                changed = True
            End If
            If changed = True Then
                _total_inc = value
                PropertyHasChanged("total_inc")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Nothing on a Decimal is 0, so a missing total and a total of zero cannot be told apart.
    ''' </summary>
    Private _total_inc As Decimal = Nothing

    ''' <summary>
    ''' The status flags from is_ordered through is_approved are independent Booleans. No setter
    ''' checks one against another, so a row can hold is_arrived and is_cancelled both True.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property is_ordered() As Boolean
        Get
            Return _is_ordered
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            ' Nothing on a Boolean is False, so a database null and a stored false end up the same
            ' here.
            If _is_ordered <> value Then
                changed = True
            End If
            If changed = True Then
                _is_ordered = value
                PropertyHasChanged("is_ordered")
            End If
        End Set
    End Property
    Private _is_ordered As Boolean = Nothing

    <Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property is_arrived() As Boolean
        Get
            Return _is_arrived
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _is_arrived <> value Then
                changed = True
            End If
            If changed = True Then
                _is_arrived = value
                PropertyHasChanged("is_arrived")
            End If
        End Set
    End Property
    Private _is_arrived As Boolean = Nothing

    ''' <summary>
    ''' is_arrived_partial is its own ST_ORDER column. It is not derived from is_arrived, and
    ''' changing either flag leaves the other alone.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property is_arrived_partial() As Boolean
        Get
            Return _is_arrived_partial
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _is_arrived_partial <> value Then
                changed = True
            End If
            If changed = True Then
                _is_arrived_partial = value
                PropertyHasChanged("is_arrived_partial")
            End If
        End Set
    End Property
    Private _is_arrived_partial As Boolean = Nothing

    ''' <summary>
    ''' Uses the same nullable date test as ordered_date. An empty value may mean the column was
    ''' null or that the column was never loaded, and the object cannot tell these apart afterwards.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property estimated_time_arrival() As Nullable(Of Date)
        Get
            Return _estimated_time_arrival
        End Get
        Set(value As Nullable(Of Date))
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _estimated_time_arrival IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_estimated_time_arrival) Then
                    changed = True
                End If
            End If
            If changed = True Then
                _estimated_time_arrival = value
                PropertyHasChanged("estimated_time_arrival")
            End If
        End Set
    End Property
    Private _estimated_time_arrival As Nullable(Of Date) = Nothing

    ''' <summary>
    ''' empno is the order's employee number, and empcode was looked up from it in SQL. Changing
    ''' empno here leaves empcode showing the earlier employee's code until the row is reloaded.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property empno() As Nullable(Of Integer)
        Get
            Return _empno
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _empno IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_empno) Then
                    changed = True
                End If
            End If
            If changed = True Then
                _empno = value
                PropertyHasChanged("empno")
            End If
        End Set
    End Property
    Private _empno As Nullable(Of Integer) = Nothing

    ''' <summary>
    ''' From EMPLOYEES, left-joined on EMPNO. It is Nothing when EMPNO is null or matches no
    ''' employee.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property empcode() As String
        Get
            Return _empcode
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _empcode IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_empcode) Then
                    changed = True
                End If
            End If
            If changed = True Then
                _empcode = value
                PropertyHasChanged("empcode")
            End If
        End Set
    End Property
    Private _empcode As String = Nothing

    ''' <summary>
    ''' This is the code of the employee in ST_ORDER.EDIT_USER, from a second join on EMPLOYEES. It
    ''' is aliased so it does not collide with empcode.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property empcode_edit() As String
        Get
            Return _empcode_edit
        End Get
        Set(value As String)
            ' EDIT_USER itself is not a property here, so only that employee's code is available.
            ' It is Nothing when EDIT_USER is null or matches no employee.
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _empcode_edit IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_empcode_edit) Then
                    changed = True
                End If
            End If
            If changed = True Then
                _empcode_edit = value
                PropertyHasChanged("empcode_edit")
            End If
        End Set
    End Property
    Private _empcode_edit As String = Nothing

    <Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property is_supporting_docs_received() As Boolean
        Get
            Return _is_supporting_docs_received
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _is_supporting_docs_received <> value Then
                changed = True
            End If
            If changed = True Then
                _is_supporting_docs_received = value
                PropertyHasChanged("is_supporting_docs_received")
            End If
        End Set
    End Property
    Private _is_supporting_docs_received As Boolean = Nothing

    ''' <summary>
    ''' Cancelled orders are still listed. The SELECT has no WHERE clause, so every ST_ORDER row
    ''' that passes the supplierbalances join appears, whatever its flags.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property is_cancelled() As Boolean
        Get
            Return _is_cancelled
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _is_cancelled <> value Then
                changed = True
            End If
            If changed = True Then
                _is_cancelled = value
                PropertyHasChanged("is_cancelled")
            End If
        End Set
    End Property
    Private _is_cancelled As Boolean = Nothing

    <Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property is_approved() As Boolean
        Get
            Return _is_approved
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _is_approved <> value Then
                changed = True
            End If
            If changed = True Then
                _is_approved = value
                PropertyHasChanged("is_approved")
            End If
        End Set
    End Property
    Private _is_approved As Boolean = Nothing

    ''' <summary>
    ''' custom_bool1 to custom_bool3 copy ST_ORDER.CUSTOM_BOOL1 to CUSTOM_BOOL3 one to one. Nothing
    ''' in this class gives them any meaning beyond the stored flag.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property custom_bool1() As Boolean
        Get
            Return _custom_bool1
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _custom_bool1 <> value Then
                changed = True
            End If
            If changed = True Then
                _custom_bool1 = value
                PropertyHasChanged("custom_bool1")
            End If
        End Set
    End Property
    Private _custom_bool1 As Boolean = Nothing

    <Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property custom_bool2() As Boolean
        Get
            Return _custom_bool2
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _custom_bool2 <> value Then
                changed = True
            End If
            If changed = True Then
                _custom_bool2 = value
                PropertyHasChanged("custom_bool2")
            End If
        End Set
    End Property
    Private _custom_bool2 As Boolean = Nothing

    <Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property custom_bool3() As Boolean
        Get
            Return _custom_bool3
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _custom_bool3 <> value Then
                changed = True
            End If
            If changed = True Then
                _custom_bool3 = value
                PropertyHasChanged("custom_bool3")
            End If
        End Set
    End Property
    Private _custom_bool3 As Boolean = Nothing

    ''' <summary>
    ''' internalnote and note are separate ST_ORDER columns with the same handling. Neither is
    ''' trimmed or length-checked here.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property internalnote() As String
        Get
            Return _internalnote
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _internalnote IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_internalnote) Then
                    changed = True
                End If
            End If
            If changed = True Then
                _internalnote = value
                PropertyHasChanged("internalnote")
            End If
        End Set
    End Property
    Private _internalnote As String = Nothing

    ''' <summary>
    ''' The query coalesces a null IS_RFQ to 0, so this loads as False without going through the
    ''' null branch.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property is_rfq() As Boolean
        Get
            Return _is_rfq
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            ' Because the SQL coalesces IS_RFQ, a False here may stand for a stored 0 or a stored
            ' null, and the object keeps no record of which.
            If _is_rfq <> value Then
                changed = True
            End If
            If changed = True Then
                _is_rfq = value
                PropertyHasChanged("is_rfq")
            End If
        End Set
    End Property
    Private _is_rfq As Boolean = Nothing

    ''' <summary>
    ''' The query always returns 0 for this column, so every loaded row starts unselected. Any other
    ''' value is set after loading.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property selected() As Boolean
        Get
            Return _selected
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            ' selected is an ordinary property, so marking a loaded row raises PropertyHasChanged
            ' like any other column, even though the SQL supplies only a constant.
            If _selected <> value Then
                changed = True
            End If
            If changed = True Then
                _selected = value
                PropertyHasChanged("selected")
            End If
        End Set
    End Property
    Private _selected As Boolean = Nothing

    ''' <summary>
    ''' warehouseno and warehouse_name arrive as a pair from the stock_warehouse left join. Setting
    ''' warehouseno does not refresh warehouse_name.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property warehouseno() As Nullable(Of Integer)
        Get
            Return _warehouseno
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _warehouseno IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_warehouseno) Then
                    changed = True
                End If
            End If
            If changed = True Then
                _warehouseno = value
                PropertyHasChanged("warehouseno")
            End If
        End Set
    End Property
    Private _warehouseno As Nullable(Of Integer) = Nothing

    ''' <summary>
    ''' Aliased from stock_warehouse.NAME. It is Nothing when the order has no warehouse number or
    ''' the number matches no warehouse row.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property warehouse_name() As String
        Get
            Return _warehouse_name
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _warehouse_name IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_warehouse_name) Then
                    changed = True
                End If
            End If
            If changed = True Then
                _warehouse_name = value
                PropertyHasChanged("warehouse_name")
            End If
        End Set
    End Property
    Private _warehouse_name As String = Nothing

    ''' <summary>
    ''' Loaded from ST_ORDER.CREATED_DATE. Nothing here fills it in when an instance is made, so a
    ''' new instance starts with an empty value.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property created_date() As Nullable(Of Date)
        Get
            Return _created_date
        End Get
        Set(value As Nullable(Of Date))
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _created_date IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_created_date) Then
                    changed = True
                End If
            End If
            If changed = True Then
                _created_date = value
                PropertyHasChanged("created_date")
            End If
        End Set
    End Property
    Private _created_date As Nullable(Of Date) = Nothing

    ''' <summary>
    ''' The join goes through ST_ORDER.PROJECTNO, which has no property here. Only the project's
    ''' name is carried, and it is Nothing when no project row matches.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property project_name() As String
        Get
            Return _project_name
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _project_name IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_project_name) Then
                    changed = True
                End If
            End If
            If changed = True Then
                _project_name = value
                PropertyHasChanged("project_name")
            End If
        End Set
    End Property
    Private _project_name As String = Nothing

    ''' <summary>
    ''' prodrunno and jobcardno are plain ST_ORDER columns passed through without a join, so no name
    ''' or description comes with them.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property prodrunno() As Nullable(Of Integer)
        Get
            Return _prodrunno
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _prodrunno IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_prodrunno) Then
                    changed = True
                End If
            End If
            If changed = True Then
                _prodrunno = value
                PropertyHasChanged("prodrunno")
            End If
        End Set
    End Property
    Private _prodrunno As Nullable(Of Integer) = Nothing

    ''' <summary>
    ''' Paired like warehouseno: branch_name comes from the C_BRANCHES left join and is not
    ''' refreshed when branchno changes.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property branchno() As Nullable(Of Integer)
        Get
            Return _branchno
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _branchno IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_branchno) Then
                    changed = True
                End If
            End If
            If changed = True Then
                _branchno = value
                PropertyHasChanged("branchno")
            End If
        End Set
    End Property
    Private _branchno As Nullable(Of Integer) = Nothing

    <Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property branch_name() As String
        Get
            Return _branch_name
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _branch_name IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_branch_name) Then
                    changed = True
                End If
            End If
            If changed = True Then
                _branch_name = value
                PropertyHasChanged("branch_name")
            End If
        End Set
    End Property
    Private _branch_name As String = Nothing

    ''' <summary>
    ''' supplierno also decides which rows exist. The SQL inner-joins supplierbalances on
    ''' coalesce(SUPPLIERNO,0), so a null number matches the filler row 0. A number that is neither
    ''' 0 nor a CRMASTER CREDITORNO matches nothing, and that order is left out of both the list and
    ''' the count.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property supplierno() As Nullable(Of Integer)
        Get
            Return _supplierno
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _supplierno IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_supplierno) Then
                    changed = True
                End If
            End If
            If changed = True Then
                _supplierno = value
                PropertyHasChanged("supplierno")
            End If
        End Set
    End Property
    Private _supplierno As Nullable(Of Integer) = Nothing

    <Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property jobcardno() As Nullable(Of Integer)
        Get
            Return _jobcardno
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _jobcardno IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_jobcardno) Then
                    changed = True
                End If
            End If
            If changed = True Then
                _jobcardno = value
                PropertyHasChanged("jobcardno")
            End If
        End Set
    End Property
    Private _jobcardno As Nullable(Of Integer) = Nothing

    ''' <summary>
    ''' This is credits minus debits over all of the supplier's detail lines. An order with no
    ''' supplier gets 0 from the filler row in the query, not null.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property supplier_balance() As Decimal
        Get
            Return _supplier_balance
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            ' Worked example: detail lines with credits totalling 3000 and debits totalling 500
            ' give 2500. The figure is kept as loaded and is not recomputed when the supplier's
            ' lines change.
            If _supplier_balance <> value Then
                changed = True
            End If
            If changed = True Then
                _supplier_balance = value
                PropertyHasChanged("supplier_balance")
            End If
        End Set
    End Property
    Private _supplier_balance As Decimal = Nothing

    ''' <summary>
    ''' Credit limit minus the current balance minus this order's total. For example, a limit of
    ''' 10000, a balance of 2500 and an order of 1200 give 6300. A negative value means the order
    ''' goes past the limit. When the SQL result is null, this loads as 0.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Overridable Property creditlimit_after() As Decimal
        Get
            Return _creditlimit_after
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            ' When the supplier has no detail lines, the balance is coalesced to 0 before the
            ' subtraction. A limit of 5000 and an order of 800 then give 4200.
            If _creditlimit_after <> value Then
                changed = True
            End If
            If changed = True Then
                _creditlimit_after = value
                PropertyHasChanged("creditlimit_after")
            End If
        End Set
    End Property
    Private _creditlimit_after As Decimal = Nothing

    ''' <summary>
    ''' Maps the 34 column names to their types, and the capacity matches the entry count. The keys
    ''' are the same names used by the query aliases, _FromDictionary and _ToDictionary.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim result As Dictionary(Of String, Type) = New Dictionary(Of String, Type)(34)
        ' Entries are set through the indexer, so a name written twice keeps the later type
        ' instead of raising the ArgumentException that Add would give.
        result("nametrading") = GetType(String)
        result("crcode") = GetType(String)
        result("telno") = GetType(String)
        result("orderno") = GetType(Nullable(Of Integer))
        ' Date and Integer columns are listed as Nullable types, while Boolean and Decimal are
        ' not. This matches which fields can hold an empty value and which fall back to False or
        ' 0.
        result("ordered_date") = GetType(Nullable(Of Date))
        result("note") = GetType(String)
        result("total_inc") = GetType(Decimal)
        result("is_ordered") = GetType(Boolean)
        result("is_arrived") = GetType(Boolean)
        result("is_arrived_partial") = GetType(Boolean)
        result("estimated_time_arrival") = GetType(Nullable(Of Date))
        result("empno") = GetType(Nullable(Of Integer))
        result("empcode") = GetType(String)
        result("empcode_edit") = GetType(String)
        result("is_supporting_docs_received") = GetType(Boolean)
        result("is_cancelled") = GetType(Boolean)
        result("is_approved") = GetType(Boolean)
        result("custom_bool1") = GetType(Boolean)
        result("custom_bool2") = GetType(Boolean)
        result("custom_bool3") = GetType(Boolean)
        result("internalnote") = GetType(String)
        result("is_rfq") = GetType(Boolean)
        result("selected") = GetType(Boolean)
        result("warehouseno") = GetType(Nullable(Of Integer))
        result("warehouse_name") = GetType(String)
        result("created_date") = GetType(Nullable(Of Date))
        result("project_name") = GetType(String)
        result("prodrunno") = GetType(Nullable(Of Integer))
        result("branchno") = GetType(Nullable(Of Integer))
        result("branch_name") = GetType(String)
        result("supplierno") = GetType(Nullable(Of Integer))
        result("jobcardno") = GetType(Nullable(Of Integer))
        result("supplier_balance") = GetType(Decimal)
        result("creditlimit_after") = GetType(Decimal)
        Return result
    End Function

    ''' <summary>
    ''' Assigns the backing fields directly, so PropertyHasChanged never fires during a load. A
    ''' missing key leaves its field as it was. DBNull clears the field, which for Boolean and
    ''' Decimal fields means False and 0.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' obj is reused for every key. TryGetValue overwrites it on each call, so no value carries
        ' over from one column to the next.
        Dim obj As Object = Nothing
        ' Every column goes through the same three-way test: a missing key keeps the current
        ' field, DBNull empties it, and anything else is converted.
        If dict.TryGetValue("nametrading", obj) Then
            ' DBNull.Value is a single shared instance, so the reference test with Is is enough to
            ' detect a database null.
            If obj Is DBNull.Value Then
                _nametrading = Nothing
            Else
                ' CStr also converts values that are not strings, so a number arrives as its text.
                _nametrading = CStr(obj)
            End If
        End If
        If dict.TryGetValue("crcode", obj) Then
            If obj Is DBNull.Value Then
                _crcode = Nothing
            Else
                _crcode = CStr(obj)
            End If
        End If
        If dict.TryGetValue("telno", obj) Then
            If obj Is DBNull.Value Then
                _telno = Nothing
            Else
                _telno = CStr(obj)
            End If
        End If
        ' A plain Nothing entry, as opposed to DBNull, is not caught by the test above and goes on
        ' to the conversion. This is how the Nothing entries written by _ToDictionary come back
        ' in.
        If dict.TryGetValue("orderno", obj) Then
            If obj Is DBNull.Value Then
                _orderno = Nothing
            Else
                ' DirectCast accepts only a boxed Integer, or Nothing, which gives an empty value.
                ' A boxed Long or Short throws InvalidCastException instead of converting.
                _orderno = DirectCast(obj, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("ordered_date", obj) Then
            If obj Is DBNull.Value Then
                _ordered_date = Nothing
            Else
                ' The same rule applies here: only a boxed Date or Nothing is accepted, and a date
                ' held as a string throws.
                _ordered_date = DirectCast(obj, Nullable(Of Date))
            End If
        End If
        If dict.TryGetValue("note", obj) Then
            If obj Is DBNull.Value Then
                _note = Nothing
            Else
                _note = CStr(obj)
            End If
        End If
        ' CDec(Nothing) gives 0, so a Nothing entry for a Decimal column loads the same way as
        ' DBNull.
        If dict.TryGetValue("total_inc", obj) Then
            If obj Is DBNull.Value Then
                _total_inc = Nothing
            Else
                ' CDec converts numbers and numeric strings. Strings are parsed with the current
                ' culture, so "1,5" reads differently from one locale to another.
                _total_inc = CDec(obj)
            End If
        End If
        If dict.TryGetValue("is_ordered", obj) Then
            If obj Is DBNull.Value Then
                _is_ordered = Nothing
            Else
                ' CBool turns any non-zero number into True and accepts "True" or "False" text.
                ' Any other text throws.
                _is_ordered = CBool(obj)
            End If
        End If
        If dict.TryGetValue("is_arrived", obj) Then
            If obj Is DBNull.Value Then
                _is_arrived = Nothing
            Else
                ' CBool(Nothing) gives False, which matches the DBNull branch for every Boolean
                ' column.
                _is_arrived = CBool(obj)
            End If
        End If
        If dict.TryGetValue("is_arrived_partial", obj) Then
            If obj Is DBNull.Value Then
                _is_arrived_partial = Nothing
            Else
                _is_arrived_partial = CBool(obj)
            End If
        End If
        If dict.TryGetValue("estimated_time_arrival", obj) Then
            If obj Is DBNull.Value Then
                _estimated_time_arrival = Nothing
            Else
                ' estimated_time_arrival and created_date use the same DirectCast rule as
                ' ordered_date, so each must arrive as a boxed Date or Nothing.
                _estimated_time_arrival = DirectCast(obj, Nullable(Of Date))
            End If
        End If
        If dict.TryGetValue("empno", obj) Then
            If obj Is DBNull.Value Then
                _empno = Nothing
            Else
                _empno = DirectCast(obj, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("empcode", obj) Then
            If obj Is DBNull.Value Then
                _empcode = Nothing
            Else
                _empcode = CStr(obj)
            End If
        End If
        If dict.TryGetValue("empcode_edit", obj) Then
            If obj Is DBNull.Value Then
                _empcode_edit = Nothing
            Else
                _empcode_edit = CStr(obj)
            End If
        End If
        If dict.TryGetValue("is_supporting_docs_received", obj) Then
            If obj Is DBNull.Value Then
                _is_supporting_docs_received = Nothing
            Else
                _is_supporting_docs_received = CBool(obj)
            End If
        End If
        If dict.TryGetValue("is_cancelled", obj) Then
            If obj Is DBNull.Value Then
                _is_cancelled = Nothing
            Else
                _is_cancelled = CBool(obj)
            End If
        End If
        If dict.TryGetValue("is_approved", obj) Then
            If obj Is DBNull.Value Then
                _is_approved = Nothing
            Else
                _is_approved = CBool(obj)
            End If
        End If
        If dict.TryGetValue("custom_bool1", obj) Then
            If obj Is DBNull.Value Then
                _custom_bool1 = Nothing
            Else
                _custom_bool1 = CBool(obj)
            End If
        End If
        If dict.TryGetValue("custom_bool2", obj) Then
            If obj Is DBNull.Value Then
                _custom_bool2 = Nothing
            Else
                _custom_bool2 = CBool(obj)
            End If
        End If
        If dict.TryGetValue("custom_bool3", obj) Then
            If obj Is DBNull.Value Then
                _custom_bool3 = Nothing
            Else
                _custom_bool3 = CBool(obj)
            End If
        End If
        If dict.TryGetValue("internalnote", obj) Then
            If obj Is DBNull.Value Then
                _internalnote = Nothing
            Else
                _internalnote = CStr(obj)
            End If
        End If
        If dict.TryGetValue("is_rfq", obj) Then
            If obj Is DBNull.Value Then
                _is_rfq = Nothing
            Else
                _is_rfq = CBool(obj)
            End If
        End If
        ' On the reader path the SQL always supplies 0 here, but a dictionary can carry True.
        ' _ToDictionary writes whatever selected held, so a selection survives a round trip
        ' through these two methods.
        If dict.TryGetValue("selected", obj) Then
            If obj Is DBNull.Value Then
                _selected = Nothing
            Else
                _selected = CBool(obj)
            End If
        End If
        If dict.TryGetValue("warehouseno", obj) Then
            If obj Is DBNull.Value Then
                _warehouseno = Nothing
            Else
                _warehouseno = DirectCast(obj, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("warehouse_name", obj) Then
            If obj Is DBNull.Value Then
                _warehouse_name = Nothing
            Else
                _warehouse_name = CStr(obj)
            End If
        End If
        If dict.TryGetValue("created_date", obj) Then
            If obj Is DBNull.Value Then
                _created_date = Nothing
            Else
                _created_date = DirectCast(obj, Nullable(Of Date))
            End If
        End If
        If dict.TryGetValue("project_name", obj) Then
            If obj Is DBNull.Value Then
                _project_name = Nothing
            Else
                _project_name = CStr(obj)
            End If
        End If
        If dict.TryGetValue("prodrunno", obj) Then
            If obj Is DBNull.Value Then
                _prodrunno = Nothing
            Else
                _prodrunno = DirectCast(obj, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("branchno", obj) Then
            If obj Is DBNull.Value Then
                _branchno = Nothing
            Else
                _branchno = DirectCast(obj, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("branch_name", obj) Then
            If obj Is DBNull.Value Then
                _branch_name = Nothing
            Else
                _branch_name = CStr(obj)
            End If
        End If
        If dict.TryGetValue("supplierno", obj) Then
            If obj Is DBNull.Value Then
                _supplierno = Nothing
            Else
                _supplierno = DirectCast(obj, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("jobcardno", obj) Then
            If obj Is DBNull.Value Then
                _jobcardno = Nothing
            Else
                _jobcardno = DirectCast(obj, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("supplier_balance", obj) Then
            If obj Is DBNull.Value Then
                _supplier_balance = Nothing
            Else
                ' CDec throws OverflowException for a value outside Decimal's range, such as a
                ' very large Double, and the load stops at that column.
                _supplier_balance = CDec(obj)
            End If
        End If
        If dict.TryGetValue("creditlimit_after", obj) Then
            If obj Is DBNull.Value Then
                _creditlimit_after = Nothing
            Else
                _creditlimit_after = CDec(obj)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Empty Nullable fields and Nothing strings are stored as Nothing, never as DBNull. Boolean
    ''' and Decimal entries always carry a value, so a database null comes back out as False or 0.
    ''' Passing the result to _FromDictionary restores empty Nullable fields, because DirectCast of
    ''' Nothing gives an empty value.
    ''' </summary>
    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        ' All 34 keys are written on every call, so the result never lacks a key, and passing it
        ' to _FromDictionary overwrites every field.
        Dim result As Dictionary(Of String, Object) = New Dictionary(Of String, Object)(34)
        ' Strings are immutable, so a later assignment to the property replaces the field's
        ' reference and leaves the string already stored in this dictionary as it was.
        result("nametrading") = _nametrading
        result("crcode") = _crcode
        result("telno") = _telno
        ' A Nullable(Of Integer) boxes either to a plain boxed Integer or to Nothing, never to a
        ' boxed Nullable. Those two forms are what DirectCast in _FromDictionary accepts.
        result("orderno") = _orderno
        result("ordered_date") = _ordered_date
        result("note") = _note
        result("total_inc") = _total_inc
        result("is_ordered") = _is_ordered
        result("is_arrived") = _is_arrived
        result("is_arrived_partial") = _is_arrived_partial
        result("estimated_time_arrival") = _estimated_time_arrival
        result("empno") = _empno
        result("empcode") = _empcode
        result("empcode_edit") = _empcode_edit
        result("is_supporting_docs_received") = _is_supporting_docs_received
        result("is_cancelled") = _is_cancelled
        result("is_approved") = _is_approved
        result("custom_bool1") = _custom_bool1
        result("custom_bool2") = _custom_bool2
        result("custom_bool3") = _custom_bool3
        result("internalnote") = _internalnote
        result("is_rfq") = _is_rfq
        ' selected is written like any other column, so a selection made after loading is kept in
        ' the dictionary.
        result("selected") = _selected
        result("warehouseno") = _warehouseno
        result("warehouse_name") = _warehouse_name
        result("created_date") = _created_date
        result("project_name") = _project_name
        result("prodrunno") = _prodrunno
        result("branchno") = _branchno
        result("branch_name") = _branch_name
        result("supplierno") = _supplierno
        result("jobcardno") = _jobcardno
        result("supplier_balance") = _supplier_balance
        result("creditlimit_after") = _creditlimit_after
        Return result
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals. When a name is missing from it, that field is
    ''' left unchanged, so a result with fewer columns still loads. Fields are set directly, with no
    ''' change notices.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As System.Collections.Generic.Dictionary(Of String, Integer))
        ' idx starts at 0 only because Nothing on an Integer is 0. Every use sits behind a
        ' successful TryGetValue, so that 0 is never used as an ordinal.
        Dim idx As Integer = Nothing
        ' The reader must already be positioned on a row, because each column is read from the
        ' current record. This method reads that one row and never calls Read itself.
        If colidx.TryGetValue("nametrading", idx) Then
            ' IsDBNull has to be checked first, because a typed getter such as GetString cannot
            ' give back a null.
            If reader.IsDBNull(idx) Then
                _nametrading = Nothing
            Else
                ' Unlike CStr in _FromDictionary, GetString is a typed getter, so which column
                ' types it accepts is decided by the data provider, not by VB conversion rules.
                _nametrading = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("crcode", idx) Then
            If reader.IsDBNull(idx) Then
                _crcode = Nothing
            Else
                _crcode = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("telno", idx) Then
            If reader.IsDBNull(idx) Then
                _telno = Nothing
            Else
                _telno = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("orderno", idx) Then
            If reader.IsDBNull(idx) Then
                _orderno = Nothing
            Else
                ' GetInt32 returns an Integer, and CType widens it to a Nullable that has a value.
                ' The empty case is reached only through IsDBNull.
                _orderno = CType(reader.GetInt32(idx), Nullable(Of Integer))
            End If
        End If
        If colidx.TryGetValue("ordered_date", idx) Then
            If reader.IsDBNull(idx) Then
                _ordered_date = Nothing
            Else
                ' GetDateTime reads the full value, time of day included, so the setter's change
                ' test later compares the whole timestamp.
                _ordered_date = CType(reader.GetDateTime(idx), Nullable(Of Date))
            End If
        End If
        If colidx.TryGetValue("note", idx) Then
            If reader.IsDBNull(idx) Then
                _note = Nothing
            Else
                _note = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("total_inc", idx) Then
            If reader.IsDBNull(idx) Then
                _total_inc = Nothing
            Else
                ' Decimal keeps its scale, so 12.50 read here stays 12.50 in the field, even
                ' though the setter's comparison treats it as equal to 12.5.
                _total_inc = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("is_ordered", idx) Then
            If reader.IsDBNull(idx) Then
                _is_ordered = Nothing
            Else
                _is_ordered = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("is_arrived", idx) Then
            If reader.IsDBNull(idx) Then
                _is_arrived = Nothing
            Else
                _is_arrived = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("is_arrived_partial", idx) Then
            If reader.IsDBNull(idx) Then
                _is_arrived_partial = Nothing
            Else
                _is_arrived_partial = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("estimated_time_arrival", idx) Then
            If reader.IsDBNull(idx) Then
                _estimated_time_arrival = Nothing
            Else
                _estimated_time_arrival = CType(reader.GetDateTime(idx), Nullable(Of Date))
            End If
        End If
        If colidx.TryGetValue("empno", idx) Then
            If reader.IsDBNull(idx) Then
                _empno = Nothing
            Else
                _empno = CType(reader.GetInt32(idx), Nullable(Of Integer))
            End If
        End If
        If colidx.TryGetValue("empcode", idx) Then
            If reader.IsDBNull(idx) Then
                _empcode = Nothing
            Else
                _empcode = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("empcode_edit", idx) Then
            If reader.IsDBNull(idx) Then
                _empcode_edit = Nothing
            Else
                _empcode_edit = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("is_supporting_docs_received", idx) Then
            If reader.IsDBNull(idx) Then
                _is_supporting_docs_received = Nothing
            Else
                _is_supporting_docs_received = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("is_cancelled", idx) Then
            If reader.IsDBNull(idx) Then
                _is_cancelled = Nothing
            Else
                _is_cancelled = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("is_approved", idx) Then
            If reader.IsDBNull(idx) Then
                _is_approved = Nothing
            Else
                _is_approved = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("custom_bool1", idx) Then
            If reader.IsDBNull(idx) Then
                _custom_bool1 = Nothing
            Else
                _custom_bool1 = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("custom_bool2", idx) Then
            If reader.IsDBNull(idx) Then
                _custom_bool2 = Nothing
            Else
                _custom_bool2 = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("custom_bool3", idx) Then
            If reader.IsDBNull(idx) Then
                _custom_bool3 = Nothing
            Else
                _custom_bool3 = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("internalnote", idx) Then
            If reader.IsDBNull(idx) Then
                _internalnote = Nothing
            Else
                _internalnote = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("is_rfq", idx) Then
            If reader.IsDBNull(idx) Then
                _is_rfq = Nothing
            Else
                ' With __SQL_Select_All the coalesce means this column is never null, but the
                ' IsDBNull branch still applies to any reader whose is_rfq column can be null.
                _is_rfq = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("selected", idx) Then
            If reader.IsDBNull(idx) Then
                _selected = Nothing
            Else
                ' selected is read from the constant column of the SELECT, so every row read this
                ' way starts False. Reading into an instance that was already marked overwrites
                ' its earlier selection.
                _selected = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("warehouseno", idx) Then
            If reader.IsDBNull(idx) Then
                _warehouseno = Nothing
            Else
                _warehouseno = CType(reader.GetInt32(idx), Nullable(Of Integer))
            End If
        End If
        If colidx.TryGetValue("warehouse_name", idx) Then
            If reader.IsDBNull(idx) Then
                _warehouse_name = Nothing
            Else
                _warehouse_name = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("created_date", idx) Then
            If reader.IsDBNull(idx) Then
                _created_date = Nothing
            Else
                _created_date = CType(reader.GetDateTime(idx), Nullable(Of Date))
            End If
        End If
        If colidx.TryGetValue("project_name", idx) Then
            If reader.IsDBNull(idx) Then
                _project_name = Nothing
            Else
                _project_name = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("prodrunno", idx) Then
            If reader.IsDBNull(idx) Then
                _prodrunno = Nothing
            Else
                _prodrunno = CType(reader.GetInt32(idx), Nullable(Of Integer))
            End If
        End If
        If colidx.TryGetValue("branchno", idx) Then
            If reader.IsDBNull(idx) Then
                _branchno = Nothing
            Else
                _branchno = CType(reader.GetInt32(idx), Nullable(Of Integer))
            End If
        End If
        If colidx.TryGetValue("branch_name", idx) Then
            If reader.IsDBNull(idx) Then
                _branch_name = Nothing
            Else
                _branch_name = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("supplierno", idx) Then
            If reader.IsDBNull(idx) Then
                _supplierno = Nothing
            Else
                ' supplierno can be null here even though the row passed the inner join, because
                ' coalesce matched it to the filler row 0.
                _supplierno = CType(reader.GetInt32(idx), Nullable(Of Integer))
            End If
        End If
        If colidx.TryGetValue("jobcardno", idx) Then
            If reader.IsDBNull(idx) Then
                _jobcardno = Nothing
            Else
                _jobcardno = CType(reader.GetInt32(idx), Nullable(Of Integer))
            End If
        End If
        If colidx.TryGetValue("supplier_balance", idx) Then
            If reader.IsDBNull(idx) Then
                _supplier_balance = Nothing
            Else
                ' With __SQL_Select_All this column is never null: the first branch of
                ' supplierbalances coalesces its sum and the filler row supplies 0, so the DBNull
                ' branch above is not reached for it.
                _supplier_balance = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("creditlimit_after", idx) Then
            ' This column is null whenever the order has no CRMASTER row or a null TOTAL_INC. In
            ' that case the field is set to 0, not left empty.
            If reader.IsDBNull(idx) Then
                _creditlimit_after = Nothing
            Else
                ' The value is stored as read, with no clamping, so a shortfall such as 1000 - 900
                ' - 300 = -200 stays negative in the field.
                _creditlimit_after = reader.GetDecimal(idx)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The XML literal holds the SQL verbatim inside CDATA, and .Value returns the text without the
    ''' tags, so &lt; and &amp; in the SQL need no escaping.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __SQL_Select_All As String
        Get
            ' supplierbalances sums credit minus debit for each creditor. The left join keeps
            ' creditors that have no detail lines; their sum is null and is coalesced to 0. A
            ' detail line with a null credit or debit gives a null difference and drops out of the
            ' sum.
            Return <sql><![CDATA[with supplierbalances as (
select 
CRMASTER.CREDITORNO,
coalesce(sum(credit-DEBIT),0) as balance 
from
CRMASTER 
left join CRDETAIL on (CRDETAIL.CREDITORNO = CRMASTER.CREDITORNO) 
group by CRMASTER.CREDITORNO

union

select 
0 as CREDITORNO,
0 as balance
from
rdb$database 
 
)

SELECT
  CRMASTER.NAMETRADING,
  CRMASTER.CRCODE,
  CRMASTER.TELNO,
  ST_ORDER.ORDERNO,
  ST_ORDER.ORDERED_DATE,
  ST_ORDER.NOTE,
  ST_ORDER.TOTAL_INC,
  ST_ORDER.IS_ORDERED,
  ST_ORDER.IS_ARRIVED,
  ST_ORDER.IS_ARRIVED_PARTIAL,
  ST_ORDER.ESTIMATED_TIME_ARRIVAL,
  ST_ORDER.EMPNO,
  EMPLOYEES.EMPCODE,
  EMPLOYEES_edit.EMPCODE as empcode_edit,  
  ST_ORDER.IS_SUPPORTING_DOCS_RECEIVED,
  ST_ORDER.IS_CANCELLED,
  ST_ORDER.IS_APPROVED,
  ST_ORDER.CUSTOM_BOOL1,
  ST_ORDER.CUSTOM_BOOL2,
  ST_ORDER.CUSTOM_BOOL3,
  ST_ORDER.INTERNALNOTE,
  coalesce(ST_ORDER.IS_RFQ,0) as IS_RFQ,
  0 as selected,             
  st_order.warehouseno,
  stock_warehouse.NAME as warehouse_name,
  ST_ORDER.CREATED_DATE,
  c_projects.PROJECT_NAME,
  ST_ORDER.prodrunno,
  ST_ORDER.BRANCHNO,
  C_BRANCHES.BRANCH_NAME,
  ST_ORDER.SUPPLIERNO,                                     
  ST_ORDER.JOBCARDNO,
  supplierbalances.balance as supplier_balance,
  CRMASTER.creditlimit - coalesce(supplierbalances.balance,0) - st_order.TOTAL_INC as creditlimit_after
FROM
  ST_ORDER
  LEFT OUTER JOIN CRMASTER ON ST_ORDER.SUPPLIERNO = CRMASTER.CREDITORNO
  LEFT JOIN EMPLOYEES ON ST_ORDER.EMPNO = EMPLOYEES.EMPNO                        
  left join EMPLOYEES as EMPLOYEES_edit on ST_ORDER.EDIT_USER = EMPLOYEES_edit.empno
  left join stock_warehouse on stock_warehouse.warehouseno = st_order.warehouseno
  left join c_projects on c_projects.projectno = st_order.projectno
  left join C_BRANCHES on (ST_ORDER.BRANCHNO = C_BRANCHES.BRANCHNO)
  inner join supplierbalances on coalesce(ST_ORDER.SUPPLIERNO,0) = supplierbalances.creditorno
order by ST_ORDER.ORDERNO]]></sql>.Value()
        End Get
    End Property

    ''' <summary>
    ''' Wraps the whole list query as a derived table and counts its rows. The inner text has to
    ''' stay identical to __SQL_Select_All, or the count and the list will disagree.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __SQL_Count_All As String
        Get
            ' The ORDER BY inside the derived table has no effect on the count. Orders dropped by
            ' the supplierbalances inner join are not counted either, which keeps the count equal
            ' to the number of listed rows.
            Return <sql><![CDATA[SELECT count(*) FROM (with supplierbalances as (
select 
CRMASTER.CREDITORNO,
coalesce(sum(credit-DEBIT),0) as balance 
from
CRMASTER 
left join CRDETAIL on (CRDETAIL.CREDITORNO = CRMASTER.CREDITORNO) 
group by CRMASTER.CREDITORNO

union

select 
0 as CREDITORNO,
0 as balance
from
rdb$database 
 
)

SELECT
  CRMASTER.NAMETRADING,
  CRMASTER.CRCODE,
  CRMASTER.TELNO,
  ST_ORDER.ORDERNO,
  ST_ORDER.ORDERED_DATE,
  ST_ORDER.NOTE,
  ST_ORDER.TOTAL_INC,
  ST_ORDER.IS_ORDERED,
  ST_ORDER.IS_ARRIVED,
  ST_ORDER.IS_ARRIVED_PARTIAL,
  ST_ORDER.ESTIMATED_TIME_ARRIVAL,
  ST_ORDER.EMPNO,
  EMPLOYEES.EMPCODE,
  EMPLOYEES_edit.EMPCODE as empcode_edit,  
  ST_ORDER.IS_SUPPORTING_DOCS_RECEIVED,
  ST_ORDER.IS_CANCELLED,
  ST_ORDER.IS_APPROVED,
  ST_ORDER.CUSTOM_BOOL1,
  ST_ORDER.CUSTOM_BOOL2,
  ST_ORDER.CUSTOM_BOOL3,
  ST_ORDER.INTERNALNOTE,
  coalesce(ST_ORDER.IS_RFQ,0) as IS_RFQ,
  0 as selected,             
  st_order.warehouseno,
  stock_warehouse.NAME as warehouse_name,
  ST_ORDER.CREATED_DATE,
  c_projects.PROJECT_NAME,
  ST_ORDER.prodrunno,
  ST_ORDER.BRANCHNO,
  C_BRANCHES.BRANCH_NAME,
  ST_ORDER.SUPPLIERNO,                                     
  ST_ORDER.JOBCARDNO,
  supplierbalances.balance as supplier_balance,
  CRMASTER.creditlimit - coalesce(supplierbalances.balance,0) - st_order.TOTAL_INC as creditlimit_after
FROM
  ST_ORDER
  LEFT OUTER JOIN CRMASTER ON ST_ORDER.SUPPLIERNO = CRMASTER.CREDITORNO
  LEFT JOIN EMPLOYEES ON ST_ORDER.EMPNO = EMPLOYEES.EMPNO                        
  left join EMPLOYEES as EMPLOYEES_edit on ST_ORDER.EDIT_USER = EMPLOYEES_edit.empno
  left join stock_warehouse on stock_warehouse.warehouseno = st_order.warehouseno
  left join c_projects on c_projects.projectno = st_order.projectno
  left join C_BRANCHES on (ST_ORDER.BRANCHNO = C_BRANCHES.BRANCHNO)
  inner join supplierbalances on coalesce(ST_ORDER.SUPPLIERNO,0) = supplierbalances.creditorno
order by ST_ORDER.ORDERNO)]]></sql>.Value()
        End Get
    End Property

End Class
End Namespace
