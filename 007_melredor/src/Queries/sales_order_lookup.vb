' Holds one row of a sales order lookup list and moves it between a database reader, a name-keyed
' dictionary and change-reporting properties. __SQL_Select_All builds the row from the order and
' its joined and aggregated data. _FromSQLReader reads the row's columns by alias through a
' name-to-ordinal map, and _FromDictionary and _ToDictionary copy the same 62 fields in and out
' under the same lowercase names. Every computed column, such as balance, is_packed or
' over_creditlimit, is fixed when the row is read: no setter here recomputes one field from
' another. __SQL_Count_All returns the row count of the same select.
Imports System.Runtime.Serialization

Namespace Queries
''' <summary>
''' Read-only row for a sales order lookup list, filled from the select in __SQL_Select_All. Each
''' order gives one row because every CTE is grouped by the key it is joined on, and each address
''' subselect takes at most one row. The loaders write the backing fields directly, so loading
''' raises no PropertyHasChanged. Only the property setters report changes.
''' </summary>
Public Class sales_order_lookup
    Inherits DDBaseGeneric(Of sales_order_lookup)

    ''' <summary>
    ''' Key of QU_SALES_ORDER. Used to join LeftToInvoice, LeftToPack, ImageCount, Invoices and
    ''' soweights, each grouped by this column.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property salesorderno As Nullable(Of Integer)
        Get
            ' The getter does no lookup. The value is whatever the last loader or setter call left
            ' in _salesorderno.
            Return _salesorderno
        End Get
        Set(value As Nullable(Of Integer))
            ' A change is reported only when the stored value really differs. Setting no value
            ' over no value, or 5 over 5, raises nothing. Setting no value over 5, or 6 over 5,
            ' stores it and raises one notification.
            Dim hasChanged As Boolean = False
            ' An empty incoming value can only be a change when the field now holds a number, so
            ' this branch tests HasValue on the stored side alone.
            If Not value.HasValue Then
                If _salesorderno.HasValue Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_salesorderno) Then
                ' Here value holds a number. Nullable Equals boxes _salesorderno, and an empty
                ' field boxes to Nothing, which never equals a number. That is how 7 set over no
                ' value is caught as a change.
                hasChanged = True
            End If
            ' The field is written before PropertyHasChanged is called, so anything reached from
            ' that call that reads salesorderno already sees the new value.
            If hasChanged Then
                _salesorderno = value
                ' The literal must match the property name. After a rename it has to change too,
                ' or the notification names a property that no longer exists.
                PropertyHasChanged("salesorderno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Empty on a new instance. The loaders skip it when their input lacks the salesorderno key, so
    ''' a reused instance keeps its old key after a partial load.
    ''' </summary>
    Private _salesorderno As Nullable(Of Integer)

    ''' <summary>
    ''' Comes from DBMASTER.DBCODE cast to varchar(20). It is 'Cash' when the order has no matching
    ''' customer row, for example when customerno is NULL.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property dbcode As String
        Get
            ' A row from the full select never leaves this Nothing, because the coalesce ends in
            ' the 'Cash' literal. Nothing appears on a new instance, after a setter call, or from
            ' a dictionary entry holding DBNull.Value or Nothing.
            Return _dbcode
        End Get
        Set(value As String)
            ' The Is Nothing test comes first because calling Equals on a Nothing string would
            ' throw NullReferenceException. String.Equals is ordinal and case-sensitive, so "ABC"
            ' over "abc" counts as a change, and so does "" over Nothing.
            Dim hasChanged As Boolean = False
            If (value Is Nothing) Then
                If Not (_dbcode Is Nothing) Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_dbcode) Then
                hasChanged = True
            End If
            ' Every string property in this class follows the same steps: compare, store, then
            ' report. Only the field and the name passed to PropertyHasChanged differ.
            If hasChanged Then
                _dbcode = value
                PropertyHasChanged("dbcode")
            End If
        End Set
    End Property
    ''' <summary>
    ''' The select's varchar(20) cast limits codes read from it to 20 characters, but the setter
    ''' accepts a string of any length.
    ''' </summary>
    Private _dbcode As String

    ''' <summary>
    ''' Fallback order: DBMASTER.NAME, then the order's CONTACT_NAME, then 'Cash', each cast to
    ''' varchar(200). A cash order with contact "J" shows "J" here.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property name As String
        Get
            ' Filled once by the select. Setting contact_name or dbcode afterwards does not
            ' recompute it, so a cash order keeps the name it was loaded with.
            Return _name
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If (value Is Nothing) Then
                If Not (_name Is Nothing) Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_name) Then
                hasChanged = True
            End If
            If hasChanged Then
                _name = value
                PropertyHasChanged("name")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Even a customer row does not guarantee DBMASTER.NAME. A customer whose NAME is NULL but
    ''' whose order has CONTACT_NAME "J" loads "J" here, and only when both are NULL does 'Cash'
    ''' appear.
    ''' </summary>
    Private _name As String

    ''' <summary>
    ''' NULL whenever there is no DBMASTER row. Unlike name, it has no fallback.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property nameregistered As String
        Get
            ' Read straight from DBMASTER with no cast or coalesce. It is NULL for a cash order
            ' and also for a customer whose NAMEREGISTERED column is NULL.
            Return _nameregistered
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If (value Is Nothing) Then
                If Not (_nameregistered Is Nothing) Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_nameregistered) Then
                hasChanged = True
            End If
            If hasChanged Then
                _nameregistered = value
                PropertyHasChanged("nameregistered")
            End If
        End Set
    End Property
    Private _nameregistered As String

    ''' <summary>
    ''' EMPCODE of the employee whose EMPNO equals the order's REPNO. NULL when repno is NULL or
    ''' unmatched.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property rep_empcode As String
        Get
            ' Not kept in step with repno. Setting repno through its setter leaves rep_empcode as
            ' loaded until the row is read again.
            Return _rep_empcode
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If (value Is Nothing) Then
                If Not (_rep_empcode Is Nothing) Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_rep_empcode) Then
                hasChanged = True
            End If
            If hasChanged Then
                _rep_empcode = value
                PropertyHasChanged("rep_empcode")
            End If
        End Set
    End Property
    Private _rep_empcode As String

    ''' <summary>
    ''' EMPCODE looked up through the order's employeeno, which is a different column from REPNO.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property emp_empcode As String
        Get
            ' The employeeno column it is joined on is not a field of this record, so this code is
            ' the only trace of that employee here. It is NULL when employeeno is NULL or matches
            ' no EMPLOYEES row.
            Return _emp_empcode
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If (value Is Nothing) Then
                If Not (_emp_empcode Is Nothing) Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_emp_empcode) Then
                hasChanged = True
            End If
            If hasChanged Then
                _emp_empcode = value
                PropertyHasChanged("emp_empcode")
            End If
        End Set
    End Property
    Private _emp_empcode As String

    ''' <summary>
    ''' Boolean fields have no empty state: a NULL column loads as False.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property can_be_fulfilled As Boolean
        Get
            ' Copied from QU_SALES_ORDER.CAN_BE_FULFILLED as stored. The select does not compute
            ' it from stock or from the detail lines.
            Return _can_be_fulfilled
        End Get
        Set(value As Boolean)
            ' Plain value comparison; Booleans cannot be Nothing, so no null branch is needed.
            Dim hasChanged As Boolean = False
            ' Not binds more loosely than = in Visual Basic, so this reads Not (_can_be_fulfilled
            ' = value). There is a change only when the two differ, for example True set over
            ' False.
            If Not _can_be_fulfilled = value Then
                hasChanged = True
            End If
            If hasChanged Then
                _can_be_fulfilled = value
                PropertyHasChanged("can_be_fulfilled")
            End If
        End Set
    End Property
    ''' <summary>
    ''' False on a new instance, the same as a loaded NULL, so an unloaded record and a NULL column
    ''' look alike here.
    ''' </summary>
    Private _can_be_fulfilled As Boolean

    ''' <summary>
    ''' A value of 1 forces over_creditlimit to 0 for this order. It also keeps the order out of
    ''' customer_pending_so, which sums only orders with is_cancelled = 0 and is_complete = 0.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property is_complete As Boolean
        Get
            ' Changing it through the setter does not recompute over_creditlimit or the
            ' customer_pending_so amount behind it. Both were fixed when the row was read.
            Return _is_complete
        End Get
        Set(value As Boolean)
            Dim hasChanged As Boolean = False
            If Not _is_complete = value Then
                hasChanged = True
            End If
            If hasChanged Then
                _is_complete = value
                PropertyHasChanged("is_complete")
            End If
        End Set
    End Property
    Private _is_complete As Boolean

    ''' <summary>
    ''' Raw status number. The text is in status, joined on this value.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property salesorderstatusno As Nullable(Of Integer)
        Get
            ' Setting a new number here does not refresh status. The text stays as loaded until
            ' the next read.
            Return _salesorderstatusno
        End Get
        Set(value As Nullable(Of Integer))
            Dim hasChanged As Boolean = False
            If Not value.HasValue Then
                If _salesorderstatusno.HasValue Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_salesorderstatusno) Then
                hasChanged = True
            End If
            If hasChanged Then
                _salesorderstatusno = value
                PropertyHasChanged("salesorderstatusno")
            End If
        End Set
    End Property
    Private _salesorderstatusno As Nullable(Of Integer)

    ''' <summary>
    ''' DESCRIPTION from QU_SALES_ORDER_STATUS. NULL when salesorderstatusno is NULL or has no
    ''' matching row.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property status As String
        Get
            Return _status
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If (value Is Nothing) Then
                If Not (_status Is Nothing) Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_status) Then
                hasChanged = True
            End If
            If hasChanged Then
                _status = value
                PropertyHasChanged("status")
            End If
        End Set
    End Property
    Private _status As String

    ''' <summary>
    ''' DESCRIPTION from QU_SALES_ORDER_STATUS2, joined on the order's STATUS2NO. That column is not
    ''' itself part of this record.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property status2 As String
        Get
            ' Because STATUS2NO is not loaded, nothing in the record can re-derive this text. Only
            ' a reload or the setter changes it.
            Return _status2
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If (value Is Nothing) Then
                If Not (_status2 Is Nothing) Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_status2) Then
                hasChanged = True
            End If
            If hasChanged Then
                _status2 = value
                PropertyHasChanged("status2")
            End If
        End Set
    End Property
    Private _status2 As String

    ''' <summary>
    ''' NULL marks an order with no customer. dbcode and name then fall back to 'Cash', and
    ''' over_creditlimit is 0.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property customerno As Nullable(Of Integer)
        Get
            ' A setter call changes only this number. dbcode, name, the addresses, creditbalance
            ' and over_creditlimit still describe the customer the row was loaded with.
            Return _customerno
        End Get
        Set(value As Nullable(Of Integer))
            Dim hasChanged As Boolean = False
            If Not value.HasValue Then
                If _customerno.HasValue Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_customerno) Then
                hasChanged = True
            End If
            If hasChanged Then
                _customerno = value
                PropertyHasChanged("customerno")
            End If
        End Set
    End Property
    Private _customerno As Nullable(Of Integer)

    ''' <summary>
    ''' Order date as stored. A NULL column loads as no value.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property orderdate As Nullable(Of Date)
        Get
            Return _orderdate
        End Get
        Set(value As Nullable(Of Date))
            ' Date values compare by ticks only, so a Local and a Utc value with equal ticks count
            ' as unchanged.
            Dim hasChanged As Boolean = False
            If Not value.HasValue Then
                If _orderdate.HasValue Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_orderdate) Then
                hasChanged = True
            End If
            If hasChanged Then
                _orderdate = value
                PropertyHasChanged("orderdate")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Empty on a new instance and after a NULL is loaded. No default date is substituted anywhere
    ''' in this class.
    ''' </summary>
    Private _orderdate As Nullable(Of Date)

    ''' <summary>
    ''' Stored order total excluding tax. A NULL column loads as 0.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property total_exc As Decimal
        Get
            ' Stored total without tax. The select uses only TOTAL_INC in balance, percentage_paid
            ' and customer_pending_so, so this value feeds none of the computed fields.
            Return _total_exc
        End Get
        Set(value As Decimal)
            ' Decimal equality ignores scale: 1.0 set over 1.00 is equal, raises nothing, and
            ' keeps the old scale.
            Dim hasChanged As Boolean = False
            If Not _total_exc = value Then
                hasChanged = True
            End If
            If hasChanged Then
                _total_exc = value
                PropertyHasChanged("total_exc")
            End If
        End Set
    End Property
    Private _total_exc As Decimal

    ''' <summary>
    ''' Base of balance and percentage_paid in the select. When it is 0 or negative, percentage_paid
    ''' is 0.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property total_inc As Decimal
        Get
            ' Changing it here does not recompute balance or percentage_paid. Both keep the values
            ' the select produced from the stored TOTAL_INC.
            Return _total_inc
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If Not _total_inc = value Then
                hasChanged = True
            End If
            If hasChanged Then
                _total_inc = value
                PropertyHasChanged("total_inc")
            End If
        End Set
    End Property
    Private _total_inc As Decimal

    ''' <summary>
    ''' Also the second choice for name when the order has no customer.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property contact_name As String
        Get
            Return _contact_name
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If (value Is Nothing) Then
                If Not (_contact_name Is Nothing) Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_contact_name) Then
                hasChanged = True
            End If
            If hasChanged Then
                _contact_name = value
                PropertyHasChanged("contact_name")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Read from the same CONTACT_NAME column that name falls back to, but without the varchar(200)
    ''' cast the select applies there.
    ''' </summary>
    Private _contact_name As String

    ''' <summary>
    ''' Stored as text, so leading zeros and spacing are kept as entered.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property contact_number As String
        Get
            Return _contact_number
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If (value Is Nothing) Then
                If Not (_contact_number Is Nothing) Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_contact_number) Then
                hasChanged = True
            End If
            If hasChanged Then
                _contact_number = value
                PropertyHasChanged("contact_number")
            End If
        End Set
    End Property
    Private _contact_number As String

    ''' <summary>
    ''' Joined to EMPLOYEES as EMPREP to give rep_empcode.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property repno As Nullable(Of Integer)
        Get
            Return _repno
        End Get
        Set(value As Nullable(Of Integer))
            Dim hasChanged As Boolean = False
            If Not value.HasValue Then
                If _repno.HasValue Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_repno) Then
                hasChanged = True
            End If
            If hasChanged Then
                _repno = value
                PropertyHasChanged("repno")
            End If
        End Set
    End Property
    Private _repno As Nullable(Of Integer)

    ''' <summary>
    ''' A value of 1 forces over_creditlimit to 0 and keeps the order out of customer_pending_so.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property is_cancelled As Boolean
        Get
            ' The same column must equal 0 in customer_pending_so for an order to count. A NULL
            ' is_cancelled therefore leaves the order out of its customer's open amount, while
            ' this field still loads as False.
            Return _is_cancelled
        End Get
        Set(value As Boolean)
            Dim hasChanged As Boolean = False
            If Not _is_cancelled = value Then
                hasChanged = True
            End If
            If hasChanged Then
                _is_cancelled = value
                PropertyHasChanged("is_cancelled")
            End If
        End Set
    End Property
    Private _is_cancelled As Boolean

    ''' <summary>
    ''' NULL column loads as no value.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property followupdate As Nullable(Of Date)
        Get
            Return _followupdate
        End Get
        Set(value As Nullable(Of Date))
            Dim hasChanged As Boolean = False
            If Not value.HasValue Then
                If _followupdate.HasValue Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_followupdate) Then
                hasChanged = True
            End If
            If hasChanged Then
                _followupdate = value
                PropertyHasChanged("followupdate")
            End If
        End Set
    End Property
    Private _followupdate As Nullable(Of Date)

    ''' <summary>
    ''' NULL column loads as no value.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property estimated_time_arrival As Nullable(Of Date)
        Get
            Return _estimated_time_arrival
        End Get
        Set(value As Nullable(Of Date))
            Dim hasChanged As Boolean = False
            If Not value.HasValue Then
                If _estimated_time_arrival.HasValue Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_estimated_time_arrival) Then
                hasChanged = True
            End If
            If hasChanged Then
                _estimated_time_arrival = value
                PropertyHasChanged("estimated_time_arrival")
            End If
        End Set
    End Property
    Private _estimated_time_arrival As Nullable(Of Date)

    ''' <summary>
    ''' Stored flag on the order; it is not derived from detail lines.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property has_stock_allocated As Boolean
        Get
            Return _has_stock_allocated
        End Get
        Set(value As Boolean)
            Dim hasChanged As Boolean = False
            If Not _has_stock_allocated = value Then
                hasChanged = True
            End If
            If hasChanged Then
                _has_stock_allocated = value
                PropertyHasChanged("has_stock_allocated")
            End If
        End Set
    End Property
    Private _has_stock_allocated As Boolean

    ''' <summary>
    ''' Customer's own reference text, stored as entered.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property customer_orderno As String
        Get
            Return _customer_orderno
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If (value Is Nothing) Then
                If Not (_customer_orderno Is Nothing) Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_customer_orderno) Then
                hasChanged = True
            End If
            If hasChanged Then
                _customer_orderno = value
                PropertyHasChanged("customer_orderno")
            End If
        End Set
    End Property
    Private _customer_orderno As String

    ''' <summary>
    ''' Also the join key for c_branches, which gives branch_name.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property branchno As Nullable(Of Integer)
        Get
            ' Setting a different branch here leaves branch_name as loaded. The two agree only
            ' right after a read.
            Return _branchno
        End Get
        Set(value As Nullable(Of Integer))
            Dim hasChanged As Boolean = False
            If Not value.HasValue Then
                If _branchno.HasValue Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_branchno) Then
                hasChanged = True
            End If
            If hasChanged Then
                _branchno = value
                PropertyHasChanged("branchno")
            End If
        End Set
    End Property
    Private _branchno As Nullable(Of Integer)

    ''' <summary>
    ''' Always 0 from the select ("0 as selected"), so every loaded row starts unselected. Only a
    ''' setter call changes it.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property selected As Boolean
        Get
            Return _selected
        End Get
        Set(value As Boolean)
            Dim hasChanged As Boolean = False
            If Not _selected = value Then
                hasChanged = True
            End If
            If hasChanged Then
                _selected = value
                PropertyHasChanged("selected")
            End If
        End Set
    End Property
    Private _selected As Boolean

    ''' <summary>
    ''' Join key for C_PROJECTS. project_name is NULL when this is NULL or unmatched.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property projectno As Nullable(Of Integer)
        Get
            Return _projectno
        End Get
        Set(value As Nullable(Of Integer))
            Dim hasChanged As Boolean = False
            If Not value.HasValue Then
                If _projectno.HasValue Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_projectno) Then
                hasChanged = True
            End If
            If hasChanged Then
                _projectno = value
                PropertyHasChanged("projectno")
            End If
        End Set
    End Property
    Private _projectno As Nullable(Of Integer)

    ''' <summary>
    ''' Comes from C_PROJECTS.PROJECT_NAME through the order's PROJECTNO.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property project_name As String
        Get
            Return _project_name
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If (value Is Nothing) Then
                If Not (_project_name Is Nothing) Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_project_name) Then
                hasChanged = True
            End If
            If hasChanged Then
                _project_name = value
                PropertyHasChanged("project_name")
            End If
        End Set
    End Property
    Private _project_name As String

    ''' <summary>
    ''' Order note as stored; internal_note is a separate column.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property note As String
        Get
            Return _note
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If (value Is Nothing) Then
                If Not (_note Is Nothing) Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_note) Then
                hasChanged = True
            End If
            If hasChanged Then
                _note = value
                PropertyHasChanged("note")
            End If
        End Set
    End Property
    Private _note As String

    ''' <summary>
    ''' Stored flag on the order. It is not computed from deposit_amount_paid, so the two can
    ''' disagree.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property is_deposit_paid As Boolean
        Get
            Return _is_deposit_paid
        End Get
        Set(value As Boolean)
            Dim hasChanged As Boolean = False
            If Not _is_deposit_paid = value Then
                hasChanged = True
            End If
            If hasChanged Then
                _is_deposit_paid = value
                PropertyHasChanged("is_deposit_paid")
            End If
        End Set
    End Property
    Private _is_deposit_paid As Boolean

    ''' <summary>
    ''' Type of the billing address chosen in the select. That is the order's
    ''' customer_billing_addressno, otherwise the first customer address whose type description,
    ''' lowercased, is 'bill to' or 'billing'.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property addresstypeno As Nullable(Of Integer)
        Get
            ' Taken from whichever address was picked for billing, not from the address type
            ' lookup. If customer_billing_addressno points at an address of another type, this
            ' holds that other type.
            Return _addresstypeno
        End Get
        Set(value As Nullable(Of Integer))
            Dim hasChanged As Boolean = False
            If Not value.HasValue Then
                If _addresstypeno.HasValue Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_addresstypeno) Then
                hasChanged = True
            End If
            If hasChanged Then
                _addresstypeno = value
                PropertyHasChanged("addresstypeno")
            End If
        End Set
    End Property
    Private _addresstypeno As Nullable(Of Integer)

    ''' <summary>
    ''' Description of that billing address type.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property adresstype As String
        Get
            ' Joined from C_ADDRESSTYPE on the chosen address's ADDRESSTYPENO. It is NULL when
            ' addresstypeno is NULL or has no C_ADDRESSTYPE row.
            Return _adresstype
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If (value Is Nothing) Then
                If Not (_adresstype Is Nothing) Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_adresstype) Then
                hasChanged = True
            End If
            If hasChanged Then
                _adresstype = value
                PropertyHasChanged("adresstype")
            End If
        End Set
    End Property
    Private _adresstype As String

    ''' <summary>
    ''' Billing-address town. The delivery address has its own fields: delivery_city,
    ''' delivery_suburb and delivery_province.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property town As String
        Get
            ' The address stores a town number in its CITY column. This text is looked up from
            ' C_TOWN through that number.
            Return _town
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If (value Is Nothing) Then
                If Not (_town Is Nothing) Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_town) Then
                hasChanged = True
            End If
            If hasChanged Then
                _town = value
                PropertyHasChanged("town")
            End If
        End Set
    End Property
    Private _town As String

    ''' <summary>
    ''' Billing-address suburb, joined through DBMASTERADDRESS.SUBBURB.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property suburb As String
        Get
            Return _suburb
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If (value Is Nothing) Then
                If Not (_suburb Is Nothing) Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_suburb) Then
                hasChanged = True
            End If
            If hasChanged Then
                _suburb = value
                PropertyHasChanged("suburb")
            End If
        End Set
    End Property
    Private _suburb As String

    ''' <summary>
    ''' Billing-address province.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property province As String
        Get
            ' Looked up in C_PROVINCE through the billing address's PROVINCENO, with a separate
            ' join from town and suburb. Any one of the three can therefore be NULL while the
            ' others are set.
            Return _province
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If (value Is Nothing) Then
                If Not (_province Is Nothing) Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_province) Then
                hasChanged = True
            End If
            If hasChanged Then
                _province = value
                PropertyHasChanged("province")
            End If
        End Set
    End Property
    Private _province As String

    ''' <summary>
    ''' Billing-address country. The delivery address has no country field in this record.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property countryname As String
        Get
            Return _countryname
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If (value Is Nothing) Then
                If Not (_countryname Is Nothing) Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_countryname) Then
                hasChanged = True
            End If
            If hasChanged Then
                _countryname = value
                PropertyHasChanged("countryname")
            End If
        End Set
    End Property
    Private _countryname As String

    ''' <summary>
    ''' Currency of the order. It is joined to C_CURRENCY for currencyname and iso_currency_code.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property currencyno As Nullable(Of Integer)
        Get
            Return _currencyno
        End Get
        Set(value As Nullable(Of Integer))
            Dim hasChanged As Boolean = False
            If Not value.HasValue Then
                If _currencyno.HasValue Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_currencyno) Then
                hasChanged = True
            End If
            If hasChanged Then
                _currencyno = value
                PropertyHasChanged("currencyno")
            End If
        End Set
    End Property
    Private _currencyno As Nullable(Of Integer)

    ''' <summary>
    ''' C_CURRENCY.description for the order's currency.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property currencyname As String
        Get
            ' currencyname and iso_currency_code come from one C_CURRENCY row. Setting currencyno
            ' through its setter refreshes neither.
            Return _currencyname
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If (value Is Nothing) Then
                If Not (_currencyname Is Nothing) Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_currencyname) Then
                hasChanged = True
            End If
            If hasChanged Then
                _currencyname = value
                PropertyHasChanged("currencyname")
            End If
        End Set
    End Property
    Private _currencyname As String

    ''' <summary>
    ''' C_CURRENCY.ISO_CURRENCY_CODE for the order's currency. NULL when currencyno is NULL or
    ''' unmatched.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property iso_currency_code As String
        Get
            Return _iso_currency_code
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If (value Is Nothing) Then
                If Not (_iso_currency_code Is Nothing) Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_iso_currency_code) Then
                hasChanged = True
            End If
            If hasChanged Then
                _iso_currency_code = value
                PropertyHasChanged("iso_currency_code")
            End If
        End Set
    End Property
    Private _iso_currency_code As String

    ''' <summary>
    ''' Tracking reference text, stored as entered.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property customer_delivery_trackingno As String
        Get
            Return _customer_delivery_trackingno
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If (value Is Nothing) Then
                If Not (_customer_delivery_trackingno Is Nothing) Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_customer_delivery_trackingno) Then
                hasChanged = True
            End If
            If hasChanged Then
                _customer_delivery_trackingno = value
                PropertyHasChanged("customer_delivery_trackingno")
            End If
        End Set
    End Property
    Private _customer_delivery_trackingno As String

    ''' <summary>
    ''' Quote number the order refers to. NULL column loads as no value.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property quoteno As Nullable(Of Integer)
        Get
            ' Only the number is loaded. No quote table is joined, so nothing else about the quote
            ' reaches this record.
            Return _quoteno
        End Get
        Set(value As Nullable(Of Integer))
            Dim hasChanged As Boolean = False
            If Not value.HasValue Then
                If _quoteno.HasValue Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_quoteno) Then
                hasChanged = True
            End If
            If hasChanged Then
                _quoteno = value
                PropertyHasChanged("quoteno")
            End If
        End Set
    End Property
    Private _quoteno As Nullable(Of Integer)

    ''' <summary>
    ''' Separate from note.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property internal_note As String
        Get
            Return _internal_note
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If (value Is Nothing) Then
                If Not (_internal_note Is Nothing) Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_internal_note) Then
                hasChanged = True
            End If
            If hasChanged Then
                _internal_note = value
                PropertyHasChanged("internal_note")
            End If
        End Set
    End Property
    Private _internal_note As String

    ''' <summary>
    ''' NULL column loads as no value.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property created_datetime As Nullable(Of Date)
        Get
            Return _created_datetime
        End Get
        Set(value As Nullable(Of Date))
            Dim hasChanged As Boolean = False
            If Not value.HasValue Then
                If _created_datetime.HasValue Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_created_datetime) Then
                hasChanged = True
            End If
            If hasChanged Then
                _created_datetime = value
                PropertyHasChanged("created_datetime")
            End If
        End Set
    End Property
    Private _created_datetime As Nullable(Of Date)

    ''' <summary>
    ''' Stored flag on the order. It is not derived from total_incl_left_to_invoice.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property is_partial_invoiced As Boolean
        Get
            Return _is_partial_invoiced
        End Get
        Set(value As Boolean)
            Dim hasChanged As Boolean = False
            If Not _is_partial_invoiced = value Then
                hasChanged = True
            End If
            If hasChanged Then
                _is_partial_invoiced = value
                PropertyHasChanged("is_partial_invoiced")
            End If
        End Set
    End Property
    Private _is_partial_invoiced As Boolean

    ''' <summary>
    ''' Sum over detail lines of LINETOTAL_INC / QUANTITY * (QUANTITY - QUANTITY_CANCELLED -
    ''' QUANTITY_INVOICED). Example: a line of 300 for 3 units with 1 invoiced gives 300 / 3 * 2 =
    ''' 200. QUANTITY = 0 divides by 1 instead. An order with no lines gives NULL, which loads as 0.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property total_incl_left_to_invoice As Decimal
        Get
            ' Example with a cancelled unit: a line of 400 for 4 units, 1 cancelled and 1
            ' invoiced, gives 400 / 4 * 2 = 200. The unit price divides by the full QUANTITY,
            ' cancelled units included.
            Return _total_incl_left_to_invoice
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If Not _total_incl_left_to_invoice = value Then
                hasChanged = True
            End If
            If hasChanged Then
                _total_incl_left_to_invoice = value
                PropertyHasChanged("total_incl_left_to_invoice")
            End If
        End Set
    End Property
    Private _total_incl_left_to_invoice As Decimal

    ''' <summary>
    ''' True only when QUANTITY - QUANTITY_CANCELLED - QUANTITY_PACKED sums to exactly 0 across the
    ''' order's lines. An order with no detail lines has no LeftToPack row, the test on NULL is not
    ''' true, and the result is False.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property is_packed As Boolean
        Get
            ' Example: lines of 3 and 2 units with 3 and 1 packed leave 0 + 1 = 1, so the result
            ' is False. Once the last unit is packed the sum is 0 and it loads True.
            Return _is_packed
        End Get
        Set(value As Boolean)
            Dim hasChanged As Boolean = False
            If Not _is_packed = value Then
                hasChanged = True
            End If
            If hasChanged Then
                _is_packed = value
                PropertyHasChanged("is_packed")
            End If
        End Set
    End Property
    Private _is_packed As Boolean

    ''' <summary>
    ''' Town of the delivery address. That address is chosen as customer_delivery_addressno, else
    ''' customer_billing_addressno, else the first customer address of the type whose lowercased
    ''' description is 'delivery'.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property delivery_city As String
        Get
            ' The billing address number is tried before any typed lookup. With
            ' customer_billing_addressno set and no customer_delivery_addressno, this equals the
            ' billing town because both joins reach the same address row.
            Return _delivery_city
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If (value Is Nothing) Then
                If Not (_delivery_city Is Nothing) Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_delivery_city) Then
                hasChanged = True
            End If
            If hasChanged Then
                _delivery_city = value
                PropertyHasChanged("delivery_city")
            End If
        End Set
    End Property
    Private _delivery_city As String

    ''' <summary>
    ''' Suburb of the same delivery address.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property delivery_suburb As String
        Get
            Return _delivery_suburb
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If (value Is Nothing) Then
                If Not (_delivery_suburb Is Nothing) Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_delivery_suburb) Then
                hasChanged = True
            End If
            If hasChanged Then
                _delivery_suburb = value
                PropertyHasChanged("delivery_suburb")
            End If
        End Set
    End Property
    Private _delivery_suburb As String

    ''' <summary>
    ''' Province of the same delivery address.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property delivery_province As String
        Get
            Return _delivery_province
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If (value Is Nothing) Then
                If Not (_delivery_province Is Nothing) Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_delivery_province) Then
                hasChanged = True
            End If
            If hasChanged Then
                _delivery_province = value
                PropertyHasChanged("delivery_province")
            End If
        End Set
    End Property
    Private _delivery_province As String

    ''' <summary>
    ''' Taken from stock_warehouse, joined on the order's sending_warehouseno. It is NULL when that
    ''' number has no warehouse row, even if the order column is set.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property warehouseno As Nullable(Of Integer)
        Get
            ' The order's sending_warehouseno itself is not loaded. This field is the number read
            ' back from the matched stock_warehouse row.
            Return _warehouseno
        End Get
        Set(value As Nullable(Of Integer))
            Dim hasChanged As Boolean = False
            If Not value.HasValue Then
                If _warehouseno.HasValue Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_warehouseno) Then
                hasChanged = True
            End If
            If hasChanged Then
                _warehouseno = value
                PropertyHasChanged("warehouseno")
            End If
        End Set
    End Property
    Private _warehouseno As Nullable(Of Integer)

    ''' <summary>
    ''' Name of the warehouse joined through sending_warehouseno.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property warehouse_name As String
        Get
            ' Read from stock_warehouse.name under its own alias, so it stays apart from name,
            ' which holds the customer or contact.
            Return _warehouse_name
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If (value Is Nothing) Then
                If Not (_warehouse_name Is Nothing) Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_warehouse_name) Then
                hasChanged = True
            End If
            If hasChanged Then
                _warehouse_name = value
                PropertyHasChanged("warehouse_name")
            End If
        End Set
    End Property
    Private _warehouse_name As String

    ''' <summary>
    ''' Comes from c_branches through branchno.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property branch_name As String
        Get
            Return _branch_name
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If (value Is Nothing) Then
                If Not (_branch_name Is Nothing) Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_branch_name) Then
                hasChanged = True
            End If
            If hasChanged Then
                _branch_name = value
                PropertyHasChanged("branch_name")
            End If
        End Set
    End Property
    Private _branch_name As String

    ''' <summary>
    ''' Comes from DBMASTER.AKTIEF. A cash order has no customer row, reads NULL and so loads as
    ''' False.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property customer_active As Boolean
        Get
            ' Describes the customer, not the order. Every order of the same customer loads the
            ' same value.
            Return _customer_active
        End Get
        Set(value As Boolean)
            Dim hasChanged As Boolean = False
            If Not _customer_active = value Then
                hasChanged = True
            End If
            If hasChanged Then
                _customer_active = value
                PropertyHasChanged("customer_active")
            End If
        End Set
    End Property
    Private _customer_active As Boolean

    ''' <summary>
    ''' 1 when QU_SALES_ORDER_IMAGE holds at least one row for the order, else 0.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property has_docimg As Boolean
        Get
            ' Only presence is kept. The select reduces the ImageCount count to 1 or 0, and the
            ' count itself is not loaded.
            Return _has_docimg
        End Get
        Set(value As Boolean)
            Dim hasChanged As Boolean = False
            If Not _has_docimg = value Then
                hasChanged = True
            End If
            If hasChanged Then
                _has_docimg = value
                PropertyHasChanged("has_docimg")
            End If
        End Set
    End Property
    Private _has_docimg As Boolean

    ''' <summary>
    ''' Invoice numbers from inv_invoice joined by the Firebird LIST aggregate into one string. The
    ''' order within the string is not fixed by the query. NULL when the order has no invoices.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property invoicenos As String
        Get
            ' The select passes no delimiter to LIST, so Firebird's default comma separator joins
            ' the numbers. Two invoices give one comma-joined string.
            Return _invoicenos
        End Get
        Set(value As String)
            Dim hasChanged As Boolean = False
            If (value Is Nothing) Then
                If Not (_invoicenos Is Nothing) Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_invoicenos) Then
                hasChanged = True
            End If
            If hasChanged Then
                _invoicenos = value
                PropertyHasChanged("invoicenos")
            End If
        End Set
    End Property
    Private _invoicenos As String

    ''' <summary>
    ''' Stored deposit. It is added back in the credit-limit test and subtracted in balance.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property deposit_amount_paid As Decimal
        Get
            ' Used in three computed columns of the same row: subtracted in balance, divided in
            ' percentage_paid and added in the credit test. Changing it here updates none of them.
            Return _deposit_amount_paid
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If Not _deposit_amount_paid = value Then
                hasChanged = True
            End If
            If hasChanged Then
                _deposit_amount_paid = value
                PropertyHasChanged("deposit_amount_paid")
            End If
        End Set
    End Property
    Private _deposit_amount_paid As Decimal

    ''' <summary>
    ''' TOTAL_INC - DEPOSIT_AMOUNT_PAID for this order alone, for example 1150 - 300 = 850. If
    ''' either column is NULL the result is NULL, which loads as 0. It is not the customer's account
    ''' balance; that appears only inside the credit-limit test.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property balance As Decimal
        Get
            ' A deposit larger than the total gives a negative balance, for example 1000 - 1200 =
            ' -200. The select does not floor it at 0, unlike creditbalance.
            Return _balance
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If Not _balance = value Then
                hasChanged = True
            End If
            If hasChanged Then
                _balance = value
                PropertyHasChanged("balance")
            End If
        End Set
    End Property
    Private _balance As Decimal

    ''' <summary>
    ''' DEPOSIT_AMOUNT_PAID / TOTAL_INC * 100 when TOTAL_INC &gt; 0, else 0. Example: 300 / 1200 *
    ''' 100 = 25.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property percentage_paid As Decimal
        Get
            ' Not capped at 100. A deposit of 1500 on a total of 1200 gives 1500 / 1200 * 100 =
            ' 125.
            Return _percentage_paid
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If Not _percentage_paid = value Then
                hasChanged = True
            End If
            If hasChanged Then
                _percentage_paid = value
                PropertyHasChanged("percentage_paid")
            End If
        End Set
    End Property
    Private _percentage_paid As Decimal

    ''' <summary>
    ''' Customer's sum(credit - debit) over DBDETAIL when positive, else 0. Example: debit 500,
    ''' credit 700 gives 200. Cash orders and customers with no DBDETAIL rows give 0.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property creditbalance As Decimal
        Get
            ' Measured over the customer's DBDETAIL rows, not this order, so every order of one
            ' customer shows the same value. The opposite sign, debit minus credit, is the account
            ' balance used in the credit-limit test.
            Return _creditbalance
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If Not _creditbalance = value Then
                hasChanged = True
            End If
            If hasChanged Then
                _creditbalance = value
                PropertyHasChanged("creditbalance")
            End If
        End Set
    End Property
    Private _creditbalance As Decimal

    ''' <summary>
    ''' Sum of mass_kg * QUANTITY * UNIT_QUANTITY over the order's lines. Lines with no stock or
    ''' unit row give NULL and are skipped by SUM. If every line is NULL the result is NULL, which
    ''' loads as 0.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property weight_ext As Decimal
        Get
            ' Example: mass_kg 2.5, QUANTITY 4 and UNIT_QUANTITY 6 give 2.5 * 4 * 6 = 60.
            ' Cancelled quantities are not subtracted, so the weight covers the full ordered
            ' quantity.
            Return _weight_ext
        End Get
        Set(value As Decimal)
            Dim hasChanged As Boolean = False
            If Not _weight_ext = value Then
                hasChanged = True
            End If
            If hasChanged Then
                _weight_ext = value
                PropertyHasChanged("weight_ext")
            End If
        End Set
    End Property
    Private _weight_ext As Decimal

    ''' <summary>
    ''' Stored approval flag. The select does not use it when computing over_creditlimit.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property creditlimit_bypass_approved As Boolean
        Get
            ' Changing it through the setter has no effect on over_creditlimit, which the select
            ' fixed when the row was read.
            Return _creditlimit_bypass_approved
        End Get
        Set(value As Boolean)
            Dim hasChanged As Boolean = False
            If Not _creditlimit_bypass_approved = value Then
                hasChanged = True
            End If
            If hasChanged Then
                _creditlimit_bypass_approved = value
                PropertyHasChanged("creditlimit_bypass_approved")
            End If
        End Set
    End Property
    Private _creditlimit_bypass_approved As Boolean

    ''' <summary>
    ''' 0 for cash, complete or cancelled orders. Otherwise it is 0 only when creditlimit - account
    ''' balance - customer's open-order amount + this order's deposit is greater than 0. Example:
    ''' 10000 - 4000 - 5000 + 500 = 1500 gives 0; 10000 - 6000 - 5000 + 0 = -1000 gives 1. A result
    ''' of exactly 0 gives 1. A NULL creditlimit or deposit makes the test NULL, which also gives 1.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property over_creditlimit As Boolean
        Get
            ' When this order's is_complete and is_cancelled are both 0, customer_pending_so
            ' already includes this order's own remaining amount. The test therefore weighs it
            ' together with the customer's other open orders. Adding this order's
            ' DEPOSIT_AMOUNT_PAID back raises the margin by that amount.
            Return _over_creditlimit
        End Get
        Set(value As Boolean)
            Dim hasChanged As Boolean = False
            If Not _over_creditlimit = value Then
                hasChanged = True
            End If
            If hasChanged Then
                _over_creditlimit = value
                PropertyHasChanged("over_creditlimit")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Stays as loaded when the setters change is_complete, is_cancelled, customerno or
    ''' deposit_amount_paid. Only a reload applies the select's test again.
    ''' </summary>
    Private _over_creditlimit As Boolean

    ''' <summary>
    ''' Earliest invoicedate among the order's invoices. No value when there are none.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property first_invoice_date As Nullable(Of Date)
        Get
            ' MIN skips invoices whose invoicedate is NULL. If every invoice of the order has a
            ' NULL date, this stays empty even though invoicenos is set.
            Return _first_invoice_date
        End Get
        Set(value As Nullable(Of Date))
            Dim hasChanged As Boolean = False
            If Not value.HasValue Then
                If _first_invoice_date.HasValue Then
                    hasChanged = True
                End If
            ElseIf Not value.Equals(_first_invoice_date) Then
                hasChanged = True
            End If
            If hasChanged Then
                _first_invoice_date = value
                PropertyHasChanged("first_invoice_date")
            End If
        End Set
    End Property
    Private _first_invoice_date As Nullable(Of Date)

    ''' <summary>
    ''' Fields keep their defaults until a loader runs: Booleans False, Decimals 0, strings and
    ''' nullables Nothing.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Fixed literal, kept out of the serialized data by IgnoreDataMember.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember>
    Public ReadOnly Property __qhash As String
        Get
            ' Returns the same literal on every call. Nothing in this class derives it from the
            ' SQL text, so editing either select leaves it as it is.
            Return "96ab3c6230cc6b4e3588ca650d1705c1fa9e983f"
        End Get
    End Property

    ''' <summary>
    ''' No single table backs this record; rows come from the multi-table select below.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember>
    Public Overrides ReadOnly Property __table As String
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' No key is exposed: the getter returns Nothing and the setter discards what it is given.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember>
    Public Overrides Property __primarykey As Object
        Get
            Return Nothing
        End Get
        Set(value As Object)
        End Set
    End Property

    ''' <summary>
    ''' Reports an empty column name, in line with __primarykey exposing no key value.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return ""
        End Get
    End Property


    ''' <summary>
    ''' Maps each field name to its .NET type. The names match the property names, the dictionary
    ''' keys and the select's column aliases. Adding a column means adding it here, in both
    ''' dictionary methods, in the reader and in both SQL strings.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' Capacity 62 equals the number of entries below. More entries still work but force a
        ' resize.
        Dim fieldlist As New Dictionary(Of String, Type)(62)
        ' Entries follow the same order as the select's columns, the loaders and _ToDictionary.
        ' Keeping that order lets the lists be compared line by line.
        fieldlist("salesorderno") = GetType(Nullable(Of Integer))
        ' The dictionary uses the default comparer, so its keys are case-sensitive. A lookup of
        ' "DBCODE" finds nothing; only the lowercase names written here match.
        fieldlist("dbcode") = GetType(String)
        fieldlist("name") = GetType(String)
        fieldlist("nameregistered") = GetType(String)
        fieldlist("rep_empcode") = GetType(String)
        fieldlist("emp_empcode") = GetType(String)
        ' Flags map to Boolean, not Nullable(Of Boolean). This is the type-level reason an empty
        ' flag has no separate state and loads as False.
        fieldlist("can_be_fulfilled") = GetType(Boolean)
        fieldlist("is_complete") = GetType(Boolean)
        fieldlist("salesorderstatusno") = GetType(Nullable(Of Integer))
        fieldlist("status") = GetType(String)
        fieldlist("status2") = GetType(String)
        fieldlist("customerno") = GetType(Nullable(Of Integer))
        fieldlist("orderdate") = GetType(Nullable(Of Date))
        ' Amounts map to plain Decimal rather than Nullable(Of Decimal), which is why a NULL
        ' amount loads as 0 in both loaders.
        fieldlist("total_exc") = GetType(Decimal)
        fieldlist("total_inc") = GetType(Decimal)
        fieldlist("contact_name") = GetType(String)
        fieldlist("contact_number") = GetType(String)
        fieldlist("repno") = GetType(Nullable(Of Integer))
        fieldlist("is_cancelled") = GetType(Boolean)
        fieldlist("followupdate") = GetType(Nullable(Of Date))
        fieldlist("estimated_time_arrival") = GetType(Nullable(Of Date))
        fieldlist("has_stock_allocated") = GetType(Boolean)
        fieldlist("customer_orderno") = GetType(String)
        fieldlist("branchno") = GetType(Nullable(Of Integer))
        ' selected is listed like a real column, although the select produces it as the literal 0
        ' and no table stores it.
        fieldlist("selected") = GetType(Boolean)
        fieldlist("projectno") = GetType(Nullable(Of Integer))
        fieldlist("project_name") = GetType(String)
        fieldlist("note") = GetType(String)
        fieldlist("is_deposit_paid") = GetType(Boolean)
        fieldlist("addresstypeno") = GetType(Nullable(Of Integer))
        fieldlist("adresstype") = GetType(String)
        fieldlist("town") = GetType(String)
        fieldlist("suburb") = GetType(String)
        fieldlist("province") = GetType(String)
        fieldlist("countryname") = GetType(String)
        fieldlist("currencyno") = GetType(Nullable(Of Integer))
        fieldlist("currencyname") = GetType(String)
        fieldlist("iso_currency_code") = GetType(String)
        fieldlist("customer_delivery_trackingno") = GetType(String)
        fieldlist("quoteno") = GetType(Nullable(Of Integer))
        fieldlist("internal_note") = GetType(String)
        fieldlist("created_datetime") = GetType(Nullable(Of Date))
        fieldlist("is_partial_invoiced") = GetType(Boolean)
        fieldlist("total_incl_left_to_invoice") = GetType(Decimal)
        fieldlist("is_packed") = GetType(Boolean)
        fieldlist("delivery_city") = GetType(String)
        fieldlist("delivery_suburb") = GetType(String)
        fieldlist("delivery_province") = GetType(String)
        fieldlist("warehouseno") = GetType(Nullable(Of Integer))
        fieldlist("warehouse_name") = GetType(String)
        fieldlist("branch_name") = GetType(String)
        fieldlist("customer_active") = GetType(Boolean)
        fieldlist("has_docimg") = GetType(Boolean)
        fieldlist("invoicenos") = GetType(String)
        fieldlist("deposit_amount_paid") = GetType(Decimal)
        fieldlist("balance") = GetType(Decimal)
        fieldlist("percentage_paid") = GetType(Decimal)
        fieldlist("creditbalance") = GetType(Decimal)
        fieldlist("weight_ext") = GetType(Decimal)
        fieldlist("creditlimit_bypass_approved") = GetType(Boolean)
        fieldlist("over_creditlimit") = GetType(Boolean)
        fieldlist("first_invoice_date") = GetType(Nullable(Of Date))
        ' A new dictionary is built on every call, so editing a returned dictionary has no effect
        ' on later calls.
        Return fieldlist
    End Function

    ''' <summary>
    ''' Copies only the keys present in dict. A missing key leaves that field as it was, so a
    ''' partial dictionary updates part of the record. DBNull.Value and Nothing both end as the
    ''' type's default: Nothing for strings and nullables, False for Booleans, 0 for Decimals.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' Receives each found value from TryGetValue. A failed lookup resets it to Nothing, so a
        ' value from an earlier key never carries into a later field.
        Dim o As Object = Nothing

        ' Assigned from Object without CType, so this compiles only with Option Strict Off and is
        ' converted at run time.
        If dict.TryGetValue("salesorderno", o) Then
            ' Is compares references. DBNull.Value is a single shared instance, so this test
            ' catches every database NULL the dictionary carries.
            If o Is DBNull.Value Then
                _salesorderno = Nothing
            Else
                _salesorderno = o
            End If
        End If
        ' Lookups use dict's own comparer. With a dictionary built on the default comparer, the
        ' keys must be the lowercase names written here.
        If dict.TryGetValue("dbcode", o) Then
            If o Is DBNull.Value Then
                _dbcode = Nothing
            Else
                ' CType to String also converts non-string values, so an Integer 42 in the
                ' dictionary loads as the text "42" instead of failing.
                _dbcode = CType(o, String)
            End If
        End If
        ' Each key is handled on its own, so the order of entries in dict does not matter. A value
        ' that fails to convert throws at its own field and leaves every field above it already
        ' written.
        If dict.TryGetValue("name", o) Then
            If o Is DBNull.Value Then
                _name = Nothing
            Else
                _name = CType(o, String)
            End If
        End If
        If dict.TryGetValue("nameregistered", o) Then
            If o Is DBNull.Value Then
                _nameregistered = Nothing
            Else
                _nameregistered = CType(o, String)
            End If
        End If
        If dict.TryGetValue("rep_empcode", o) Then
            If o Is DBNull.Value Then
                _rep_empcode = Nothing
            Else
                _rep_empcode = CType(o, String)
            End If
        End If
        If dict.TryGetValue("emp_empcode", o) Then
            If o Is DBNull.Value Then
                _emp_empcode = Nothing
            Else
                _emp_empcode = CType(o, String)
            End If
        End If
        ' NULL becomes False, so a NULL flag and a stored 0 cannot be told apart after loading.
        If dict.TryGetValue("can_be_fulfilled", o) Then
            If o Is DBNull.Value Then
                _can_be_fulfilled = False
            Else
                ' CType to Boolean accepts numbers: 0 loads as False and any other number, such as
                ' 1, loads as True. Integer flags therefore pass through here.
                _can_be_fulfilled = CType(o, Boolean)
            End If
        End If
        If dict.TryGetValue("is_complete", o) Then
            If o Is DBNull.Value Then
                _is_complete = False
            Else
                _is_complete = CType(o, Boolean)
            End If
        End If
        If dict.TryGetValue("salesorderstatusno", o) Then
            If o Is DBNull.Value Then
                _salesorderstatusno = Nothing
            Else
                _salesorderstatusno = o
            End If
        End If
        If dict.TryGetValue("status", o) Then
            If o Is DBNull.Value Then
                _status = Nothing
            Else
                _status = CType(o, String)
            End If
        End If
        If dict.TryGetValue("status2", o) Then
            If o Is DBNull.Value Then
                _status2 = Nothing
            Else
                _status2 = CType(o, String)
            End If
        End If
        If dict.TryGetValue("customerno", o) Then
            If o Is DBNull.Value Then
                _customerno = Nothing
            Else
                _customerno = o
            End If
        End If
        If dict.TryGetValue("orderdate", o) Then
            If o Is DBNull.Value Then
                _orderdate = Nothing
            Else
                _orderdate = o
            End If
        End If
        ' Assigning Nothing to a Decimal gives 0. A NULL total therefore loads the same as a real
        ' 0.
        If dict.TryGetValue("total_exc", o) Then
            If o Is DBNull.Value Then
                _total_exc = Nothing
            Else
                ' A boxed Double converts here as well as a Decimal, for example 60.0 loads as the
                ' Decimal 60.
                _total_exc = CType(o, Decimal)
            End If
        End If
        If dict.TryGetValue("total_inc", o) Then
            If o Is DBNull.Value Then
                _total_inc = Nothing
            Else
                _total_inc = CType(o, Decimal)
            End If
        End If
        If dict.TryGetValue("contact_name", o) Then
            If o Is DBNull.Value Then
                _contact_name = Nothing
            Else
                _contact_name = CType(o, String)
            End If
        End If
        If dict.TryGetValue("contact_number", o) Then
            If o Is DBNull.Value Then
                _contact_number = Nothing
            Else
                _contact_number = CType(o, String)
            End If
        End If
        If dict.TryGetValue("repno", o) Then
            If o Is DBNull.Value Then
                _repno = Nothing
            Else
                _repno = o
            End If
        End If
        If dict.TryGetValue("is_cancelled", o) Then
            If o Is DBNull.Value Then
                _is_cancelled = False
            Else
                _is_cancelled = CType(o, Boolean)
            End If
        End If
        If dict.TryGetValue("followupdate", o) Then
            If o Is DBNull.Value Then
                _followupdate = Nothing
            Else
                _followupdate = o
            End If
        End If
        If dict.TryGetValue("estimated_time_arrival", o) Then
            If o Is DBNull.Value Then
                _estimated_time_arrival = Nothing
            Else
                _estimated_time_arrival = o
            End If
        End If
        If dict.TryGetValue("has_stock_allocated", o) Then
            If o Is DBNull.Value Then
                _has_stock_allocated = False
            Else
                _has_stock_allocated = CType(o, Boolean)
            End If
        End If
        If dict.TryGetValue("customer_orderno", o) Then
            If o Is DBNull.Value Then
                _customer_orderno = Nothing
            Else
                _customer_orderno = CType(o, String)
            End If
        End If
        If dict.TryGetValue("branchno", o) Then
            If o Is DBNull.Value Then
                _branchno = Nothing
            Else
                _branchno = o
            End If
        End If
        If dict.TryGetValue("selected", o) Then
            If o Is DBNull.Value Then
                _selected = False
            Else
                _selected = CType(o, Boolean)
            End If
        End If
        If dict.TryGetValue("projectno", o) Then
            If o Is DBNull.Value Then
                _projectno = Nothing
            Else
                _projectno = o
            End If
        End If
        If dict.TryGetValue("project_name", o) Then
            If o Is DBNull.Value Then
                _project_name = Nothing
            Else
                _project_name = CType(o, String)
            End If
        End If
        If dict.TryGetValue("note", o) Then
            If o Is DBNull.Value Then
                _note = Nothing
            Else
                _note = CType(o, String)
            End If
        End If
        If dict.TryGetValue("is_deposit_paid", o) Then
            If o Is DBNull.Value Then
                _is_deposit_paid = False
            Else
                _is_deposit_paid = CType(o, Boolean)
            End If
        End If
        If dict.TryGetValue("addresstypeno", o) Then
            If o Is DBNull.Value Then
                _addresstypeno = Nothing
            Else
                _addresstypeno = o
            End If
        End If
        If dict.TryGetValue("adresstype", o) Then
            If o Is DBNull.Value Then
                _adresstype = Nothing
            Else
                _adresstype = CType(o, String)
            End If
        End If
        If dict.TryGetValue("town", o) Then
            If o Is DBNull.Value Then
                _town = Nothing
            Else
                _town = CType(o, String)
            End If
        End If
        If dict.TryGetValue("suburb", o) Then
            If o Is DBNull.Value Then
                _suburb = Nothing
            Else
                _suburb = CType(o, String)
            End If
        End If
        If dict.TryGetValue("province", o) Then
            If o Is DBNull.Value Then
                _province = Nothing
            Else
                _province = CType(o, String)
            End If
        End If
        If dict.TryGetValue("countryname", o) Then
            If o Is DBNull.Value Then
                _countryname = Nothing
            Else
                _countryname = CType(o, String)
            End If
        End If
        If dict.TryGetValue("currencyno", o) Then
            If o Is DBNull.Value Then
                _currencyno = Nothing
            Else
                _currencyno = o
            End If
        End If
        If dict.TryGetValue("currencyname", o) Then
            If o Is DBNull.Value Then
                _currencyname = Nothing
            Else
                _currencyname = CType(o, String)
            End If
        End If
        If dict.TryGetValue("iso_currency_code", o) Then
            If o Is DBNull.Value Then
                _iso_currency_code = Nothing
            Else
                _iso_currency_code = CType(o, String)
            End If
        End If
        If dict.TryGetValue("customer_delivery_trackingno", o) Then
            If o Is DBNull.Value Then
                _customer_delivery_trackingno = Nothing
            Else
                _customer_delivery_trackingno = CType(o, String)
            End If
        End If
        If dict.TryGetValue("quoteno", o) Then
            If o Is DBNull.Value Then
                _quoteno = Nothing
            Else
                _quoteno = o
            End If
        End If
        If dict.TryGetValue("internal_note", o) Then
            If o Is DBNull.Value Then
                _internal_note = Nothing
            Else
                _internal_note = CType(o, String)
            End If
        End If
        If dict.TryGetValue("created_datetime", o) Then
            If o Is DBNull.Value Then
                _created_datetime = Nothing
            Else
                _created_datetime = o
            End If
        End If
        If dict.TryGetValue("is_partial_invoiced", o) Then
            If o Is DBNull.Value Then
                _is_partial_invoiced = False
            Else
                _is_partial_invoiced = CType(o, Boolean)
            End If
        End If
        If dict.TryGetValue("total_incl_left_to_invoice", o) Then
            If o Is DBNull.Value Then
                _total_incl_left_to_invoice = Nothing
            Else
                _total_incl_left_to_invoice = CType(o, Decimal)
            End If
        End If
        If dict.TryGetValue("is_packed", o) Then
            If o Is DBNull.Value Then
                _is_packed = False
            Else
                _is_packed = CType(o, Boolean)
            End If
        End If
        If dict.TryGetValue("delivery_city", o) Then
            If o Is DBNull.Value Then
                _delivery_city = Nothing
            Else
                _delivery_city = CType(o, String)
            End If
        End If
        If dict.TryGetValue("delivery_suburb", o) Then
            If o Is DBNull.Value Then
                _delivery_suburb = Nothing
            Else
                _delivery_suburb = CType(o, String)
            End If
        End If
        If dict.TryGetValue("delivery_province", o) Then
            If o Is DBNull.Value Then
                _delivery_province = Nothing
            Else
                _delivery_province = CType(o, String)
            End If
        End If
        If dict.TryGetValue("warehouseno", o) Then
            If o Is DBNull.Value Then
                _warehouseno = Nothing
            Else
                _warehouseno = o
            End If
        End If
        If dict.TryGetValue("warehouse_name", o) Then
            If o Is DBNull.Value Then
                _warehouse_name = Nothing
            Else
                _warehouse_name = CType(o, String)
            End If
        End If
        If dict.TryGetValue("branch_name", o) Then
            If o Is DBNull.Value Then
                _branch_name = Nothing
            Else
                _branch_name = CType(o, String)
            End If
        End If
        If dict.TryGetValue("customer_active", o) Then
            If o Is DBNull.Value Then
                _customer_active = False
            Else
                _customer_active = CType(o, Boolean)
            End If
        End If
        If dict.TryGetValue("has_docimg", o) Then
            If o Is DBNull.Value Then
                _has_docimg = False
            Else
                _has_docimg = CType(o, Boolean)
            End If
        End If
        If dict.TryGetValue("invoicenos", o) Then
            If o Is DBNull.Value Then
                _invoicenos = Nothing
            Else
                _invoicenos = CType(o, String)
            End If
        End If
        If dict.TryGetValue("deposit_amount_paid", o) Then
            If o Is DBNull.Value Then
                _deposit_amount_paid = Nothing
            Else
                _deposit_amount_paid = CType(o, Decimal)
            End If
        End If
        If dict.TryGetValue("balance", o) Then
            If o Is DBNull.Value Then
                _balance = Nothing
            Else
                _balance = CType(o, Decimal)
            End If
        End If
        If dict.TryGetValue("percentage_paid", o) Then
            If o Is DBNull.Value Then
                _percentage_paid = Nothing
            Else
                _percentage_paid = CType(o, Decimal)
            End If
        End If
        If dict.TryGetValue("creditbalance", o) Then
            If o Is DBNull.Value Then
                _creditbalance = Nothing
            Else
                _creditbalance = CType(o, Decimal)
            End If
        End If
        If dict.TryGetValue("weight_ext", o) Then
            If o Is DBNull.Value Then
                _weight_ext = Nothing
            Else
                _weight_ext = CType(o, Decimal)
            End If
        End If
        If dict.TryGetValue("creditlimit_bypass_approved", o) Then
            If o Is DBNull.Value Then
                _creditlimit_bypass_approved = False
            Else
                _creditlimit_bypass_approved = CType(o, Boolean)
            End If
        End If
        If dict.TryGetValue("over_creditlimit", o) Then
            If o Is DBNull.Value Then
                _over_creditlimit = False
            Else
                _over_creditlimit = CType(o, Boolean)
            End If
        End If
        If dict.TryGetValue("first_invoice_date", o) Then
            If o Is DBNull.Value Then
                _first_invoice_date = Nothing
            Else
                _first_invoice_date = o
            End If
        End If
    End Sub

    ''' <summary>
    ''' Holds every field under its column name. Empty values are stored as Nothing, not
    ''' DBNull.Value. Passing the result back to _FromDictionary restores the same values, because
    ''' Nothing converts to the same defaults.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' Capacity matches the 62 entries written below.
        Dim retdict As New Dictionary(Of String,Object)(62)
        ' Boxing a Nullable that has a value stores the plain Integer, so a key of 5 appears as a
        ' boxed Integer 5, not as a Nullable.
        retdict("salesorderno") = _salesorderno
        retdict("dbcode") = _dbcode
        retdict("name") = _name
        retdict("nameregistered") = _nameregistered
        retdict("rep_empcode") = _rep_empcode
        retdict("emp_empcode") = _emp_empcode
        ' Booleans and Decimals always produce an entry with a value. A flag or amount that was
        ' NULL in the database reads back here as False or 0.
        retdict("can_be_fulfilled") = _can_be_fulfilled
        retdict("is_complete") = _is_complete
        retdict("salesorderstatusno") = _salesorderstatusno
        retdict("status") = _status
        retdict("status2") = _status2
        retdict("customerno") = _customerno
        retdict("orderdate") = _orderdate
        retdict("total_exc") = _total_exc
        retdict("total_inc") = _total_inc
        retdict("contact_name") = _contact_name
        retdict("contact_number") = _contact_number
        retdict("repno") = _repno
        retdict("is_cancelled") = _is_cancelled
        retdict("followupdate") = _followupdate
        retdict("estimated_time_arrival") = _estimated_time_arrival
        retdict("has_stock_allocated") = _has_stock_allocated
        retdict("customer_orderno") = _customer_orderno
        retdict("branchno") = _branchno
        retdict("selected") = _selected
        retdict("projectno") = _projectno
        retdict("project_name") = _project_name
        retdict("note") = _note
        retdict("is_deposit_paid") = _is_deposit_paid
        retdict("addresstypeno") = _addresstypeno
        retdict("adresstype") = _adresstype
        retdict("town") = _town
        retdict("suburb") = _suburb
        retdict("province") = _province
        retdict("countryname") = _countryname
        retdict("currencyno") = _currencyno
        retdict("currencyname") = _currencyname
        retdict("iso_currency_code") = _iso_currency_code
        retdict("customer_delivery_trackingno") = _customer_delivery_trackingno
        retdict("quoteno") = _quoteno
        retdict("internal_note") = _internal_note
        retdict("created_datetime") = _created_datetime
        retdict("is_partial_invoiced") = _is_partial_invoiced
        retdict("total_incl_left_to_invoice") = _total_incl_left_to_invoice
        retdict("is_packed") = _is_packed
        retdict("delivery_city") = _delivery_city
        retdict("delivery_suburb") = _delivery_suburb
        retdict("delivery_province") = _delivery_province
        retdict("warehouseno") = _warehouseno
        retdict("warehouse_name") = _warehouse_name
        retdict("branch_name") = _branch_name
        retdict("customer_active") = _customer_active
        retdict("has_docimg") = _has_docimg
        retdict("invoicenos") = _invoicenos
        retdict("deposit_amount_paid") = _deposit_amount_paid
        retdict("balance") = _balance
        retdict("percentage_paid") = _percentage_paid
        retdict("creditbalance") = _creditbalance
        retdict("weight_ext") = _weight_ext
        retdict("creditlimit_bypass_approved") = _creditlimit_bypass_approved
        retdict("over_creditlimit") = _over_creditlimit
        retdict("first_invoice_date") = _first_invoice_date
        ' Each call builds a new dictionary, so editing the result does not change this record.
        ' Passing it to _FromDictionary writes the fields directly and again bypasses the setters.
        Return retdict
    End Function

    ''' <summary>
    ''' colidx maps column name to ordinal. Columns missing from it are skipped and keep their
    ''' current value, so a narrower select still loads.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        ' Reused for every lookup. It is only read after TryGetValue succeeds.
        Dim i As Integer = 0
        If colidx.TryGetValue("salesorderno", i) Then
            ' IsDBNull is checked before the typed read because typed getters such as GetInt32 are
            ' not meant for NULL values. The empty state is written explicitly instead.
            If reader.IsDBNull(i) Then
                _salesorderno = Nothing
            Else
                ' Requires a column readable as a 32-bit integer. A wider or non-numeric column
                ' makes the reader throw here.
                _salesorderno = reader.GetInt32(i)
            End If
        End If
        ' colidx is searched with its own comparer. A map built on the default comparer needs the
        ' lowercase names used here, whatever case the reader reports its columns in.
        If colidx.TryGetValue("dbcode", i) Then
            If reader.IsDBNull(i) Then
                _dbcode = Nothing
            Else
                ' dbcode is cast to varchar in the select, so GetString reads a string column. For
                ' rows of the full select the non-NULL branch is always taken, since the coalesce
                ' never yields NULL.
                _dbcode = reader.GetString(i)
            End If
        End If
        ' A read failure throws out of the method after the earlier blocks have already written
        ' their fields, so the record is left partly loaded.
        If colidx.TryGetValue("name", i) Then
            If reader.IsDBNull(i) Then
                _name = Nothing
            Else
                _name = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("nameregistered", i) Then
            If reader.IsDBNull(i) Then
                _nameregistered = Nothing
            Else
                _nameregistered = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("rep_empcode", i) Then
            If reader.IsDBNull(i) Then
                _rep_empcode = Nothing
            Else
                _rep_empcode = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("emp_empcode", i) Then
            If reader.IsDBNull(i) Then
                _emp_empcode = Nothing
            Else
                _emp_empcode = reader.GetString(i)
            End If
        End If
        ' Requires the reader to convert the column to Boolean.
        If colidx.TryGetValue("can_be_fulfilled", i) Then
            If reader.IsDBNull(i) Then
                _can_be_fulfilled = False
            Else
                _can_be_fulfilled = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("is_complete", i) Then
            If reader.IsDBNull(i) Then
                _is_complete = False
            Else
                _is_complete = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("salesorderstatusno", i) Then
            If reader.IsDBNull(i) Then
                _salesorderstatusno = Nothing
            Else
                ' Read from the same row as status, so right after a load the number and its
                ' description belong together.
                _salesorderstatusno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("status", i) Then
            If reader.IsDBNull(i) Then
                _status = Nothing
            Else
                _status = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("status2", i) Then
            If reader.IsDBNull(i) Then
                _status2 = Nothing
            Else
                _status2 = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("customerno", i) Then
            If reader.IsDBNull(i) Then
                _customerno = Nothing
            Else
                _customerno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("orderdate", i) Then
            If reader.IsDBNull(i) Then
                _orderdate = Nothing
            Else
                ' A NULL date column loads as no value.
                _orderdate = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("total_exc", i) Then
            If reader.IsDBNull(i) Then
                _total_exc = Nothing
            Else
                ' The column must be readable as Decimal.
                _total_exc = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("total_inc", i) Then
            If reader.IsDBNull(i) Then
                _total_inc = Nothing
            Else
                ' Read straight from the stored column. Unlike balance and percentage_paid, no
                ' arithmetic in the select touches it.
                _total_inc = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("contact_name", i) Then
            If reader.IsDBNull(i) Then
                _contact_name = Nothing
            Else
                _contact_name = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("contact_number", i) Then
            If reader.IsDBNull(i) Then
                _contact_number = Nothing
            Else
                _contact_number = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("repno", i) Then
            If reader.IsDBNull(i) Then
                _repno = Nothing
            Else
                ' REPNO is read as its own column. An unmatched REPNO still loads here while
                ' rep_empcode stays NULL.
                _repno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("is_cancelled", i) Then
            If reader.IsDBNull(i) Then
                _is_cancelled = False
            Else
                _is_cancelled = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("followupdate", i) Then
            If reader.IsDBNull(i) Then
                _followupdate = Nothing
            Else
                _followupdate = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("estimated_time_arrival", i) Then
            If reader.IsDBNull(i) Then
                _estimated_time_arrival = Nothing
            Else
                _estimated_time_arrival = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("has_stock_allocated", i) Then
            If reader.IsDBNull(i) Then
                _has_stock_allocated = False
            Else
                _has_stock_allocated = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("customer_orderno", i) Then
            If reader.IsDBNull(i) Then
                _customer_orderno = Nothing
            Else
                _customer_orderno = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("branchno", i) Then
            If reader.IsDBNull(i) Then
                _branchno = Nothing
            Else
                _branchno = reader.GetInt32(i)
            End If
        End If
        ' The select sends the integer literal 0 here, so GetBoolean has to convert an integer.
        If colidx.TryGetValue("selected", i) Then
            If reader.IsDBNull(i) Then
                _selected = False
            Else
                _selected = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("projectno", i) Then
            If reader.IsDBNull(i) Then
                _projectno = Nothing
            Else
                _projectno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("project_name", i) Then
            If reader.IsDBNull(i) Then
                _project_name = Nothing
            Else
                _project_name = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("note", i) Then
            If reader.IsDBNull(i) Then
                _note = Nothing
            Else
                _note = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("is_deposit_paid", i) Then
            If reader.IsDBNull(i) Then
                _is_deposit_paid = False
            Else
                _is_deposit_paid = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("addresstypeno", i) Then
            If reader.IsDBNull(i) Then
                _addresstypeno = Nothing
            Else
                _addresstypeno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("adresstype", i) Then
            If reader.IsDBNull(i) Then
                _adresstype = Nothing
            Else
                _adresstype = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("town", i) Then
            If reader.IsDBNull(i) Then
                _town = Nothing
            Else
                _town = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("suburb", i) Then
            If reader.IsDBNull(i) Then
                _suburb = Nothing
            Else
                _suburb = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("province", i) Then
            If reader.IsDBNull(i) Then
                _province = Nothing
            Else
                _province = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("countryname", i) Then
            If reader.IsDBNull(i) Then
                _countryname = Nothing
            Else
                _countryname = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("currencyno", i) Then
            If reader.IsDBNull(i) Then
                _currencyno = Nothing
            Else
                _currencyno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("currencyname", i) Then
            If reader.IsDBNull(i) Then
                _currencyname = Nothing
            Else
                _currencyname = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("iso_currency_code", i) Then
            If reader.IsDBNull(i) Then
                _iso_currency_code = Nothing
            Else
                _iso_currency_code = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("customer_delivery_trackingno", i) Then
            If reader.IsDBNull(i) Then
                _customer_delivery_trackingno = Nothing
            Else
                _customer_delivery_trackingno = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("quoteno", i) Then
            If reader.IsDBNull(i) Then
                _quoteno = Nothing
            Else
                _quoteno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("internal_note", i) Then
            If reader.IsDBNull(i) Then
                _internal_note = Nothing
            Else
                _internal_note = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("created_datetime", i) Then
            If reader.IsDBNull(i) Then
                _created_datetime = Nothing
            Else
                _created_datetime = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("is_partial_invoiced", i) Then
            If reader.IsDBNull(i) Then
                _is_partial_invoiced = False
            Else
                _is_partial_invoiced = reader.GetBoolean(i)
            End If
        End If
        ' The select computes this with double precision multiplication. GetDecimal converts it,
        ' so binary rounding from the query can show in the last places.
        If colidx.TryGetValue("total_incl_left_to_invoice", i) Then
            If reader.IsDBNull(i) Then
                _total_incl_left_to_invoice = Nothing
            Else
                _total_incl_left_to_invoice = reader.GetDecimal(i)
            End If
        End If
        ' Computed as integer 1 or 0 in the select, not read from a boolean column.
        If colidx.TryGetValue("is_packed", i) Then
            If reader.IsDBNull(i) Then
                _is_packed = False
            Else
                _is_packed = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("delivery_city", i) Then
            If reader.IsDBNull(i) Then
                _delivery_city = Nothing
            Else
                _delivery_city = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("delivery_suburb", i) Then
            If reader.IsDBNull(i) Then
                _delivery_suburb = Nothing
            Else
                _delivery_suburb = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("delivery_province", i) Then
            If reader.IsDBNull(i) Then
                _delivery_province = Nothing
            Else
                _delivery_province = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("warehouseno", i) Then
            If reader.IsDBNull(i) Then
                _warehouseno = Nothing
            Else
                _warehouseno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("warehouse_name", i) Then
            If reader.IsDBNull(i) Then
                _warehouse_name = Nothing
            Else
                _warehouse_name = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("branch_name", i) Then
            If reader.IsDBNull(i) Then
                _branch_name = Nothing
            Else
                _branch_name = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("customer_active", i) Then
            If reader.IsDBNull(i) Then
                _customer_active = False
            Else
                _customer_active = reader.GetBoolean(i)
            End If
        End If
        ' Computed as integer 1 or 0 from the image count.
        If colidx.TryGetValue("has_docimg", i) Then
            If reader.IsDBNull(i) Then
                _has_docimg = False
            Else
                _has_docimg = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("invoicenos", i) Then
            If reader.IsDBNull(i) Then
                _invoicenos = Nothing
            Else
                ' In Firebird, LIST yields text as a blob, so this relies on the provider
                ' returning that text through GetString.
                _invoicenos = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("deposit_amount_paid", i) Then
            If reader.IsDBNull(i) Then
                _deposit_amount_paid = Nothing
            Else
                _deposit_amount_paid = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("balance", i) Then
            If reader.IsDBNull(i) Then
                _balance = Nothing
            Else
                _balance = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("percentage_paid", i) Then
            If reader.IsDBNull(i) Then
                _percentage_paid = Nothing
            Else
                ' percentage_paid arrives NULL only when TOTAL_INC is positive and
                ' DEPOSIT_AMOUNT_PAID is NULL. A NULL TOTAL_INC makes the iif test unknown, and
                ' the select returns 0.
                _percentage_paid = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("creditbalance", i) Then
            If reader.IsDBNull(i) Then
                _creditbalance = Nothing
            Else
                ' The select wraps creditbalance in coalesce with 0, so the IsDBNull branch is not
                ' taken for its rows.
                _creditbalance = reader.GetDecimal(i)
            End If
        End If
        ' A double precision sum in the select, converted to Decimal here.
        If colidx.TryGetValue("weight_ext", i) Then
            If reader.IsDBNull(i) Then
                _weight_ext = Nothing
            Else
                _weight_ext = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("creditlimit_bypass_approved", i) Then
            If reader.IsDBNull(i) Then
                _creditlimit_bypass_approved = False
            Else
                _creditlimit_bypass_approved = reader.GetBoolean(i)
            End If
        End If
        ' Computed as integer 1 or 0 in the select.
        If colidx.TryGetValue("over_creditlimit", i) Then
            If reader.IsDBNull(i) Then
                _over_creditlimit = False
            Else
                ' The inner iif turns an unknown credit test into 1, and the outer iif returns
                ' either 0 or that result. The column is never NULL from the full select.
                _over_creditlimit = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("first_invoice_date", i) Then
            If reader.IsDBNull(i) Then
                _first_invoice_date = Nothing
            Else
                ' Only the reader's current row is read. Read is never called here, so the calling
                ' code must move the reader from row to row.
                _first_invoice_date = reader.GetDateTime(i)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Full lookup select. Every join is a LEFT JOIN, so orders with no customer, status, project,
    ''' address, warehouse, branch, lines, images or invoices still appear, with NULLs in those
    ''' columns. The column aliases must match the field names used by the reader, because the
    ''' loaders find columns by name.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Select_All As String
        Get
            ' The CTEs aggregate per order or per customer before joining: LeftToInvoice,
            ' LeftToPack, ImageCount, Invoices and soweights by SALESORDERNO, customerbalances by
            ' CUSTNO, and customer_pending_so by CUSTOMERNO. customer_pending_so counts only open
            ' orders with a customer and is floored at 0 by maxvalue. The billing and delivery
            ' address subselects use "rows 1" without an order by, so a customer with two matching
            ' addresses gets whichever one the database returns first.
            Return <sql><![CDATA[with LeftToInvoice as (
select sum(QUANTITY-QUANTITY_CANCELLED-QUANTITY_INVOICED) as quantity_left_to_invoice, sum( LINETOTAL_INC/iif(QUANTITY=0,1,QUANTITY)*cast((QUANTITY-QUANTITY_CANCELLED-QUANTITY_INVOICED) as double precision) ) as total_incl_left_to_invoice,SALESORDERNO from QU_SALES_ORDER_DETAIL group by SALESORDERNO
),
LeftToPack as (
select sum(QUANTITY-QUANTITY_CANCELLED-QUANTITY_PACKED) as quantity_left_to_pack,SALESORDERNO from QU_SALES_ORDER_DETAIL group by SALESORDERNO
),
ImageCount as (
select SALESORDERNO,count(*) as imgcount from QU_SALES_ORDER_IMAGE group by SALESORDERNO
),
Invoices as (
select salesorderno,list(invoiceno) as invoicenos,min(invoicedate) as first_invoice_date from inv_invoice where salesorderno is not null group by salesorderno
),
customerbalances as (
select custno,sum(DEBIT-credit) as balance,iif(sum(credit - debit) > 0,sum(credit - debit),0) as creditbalance from DBDETAIL group by CUSTNO
),
soweights as (
select sum(cast(STMASTER.mass_kg as double precision) * QU_SALES_ORDER_DETAIL.QUANTITY * STOCK_UNIT_PRICE.UNIT_QUANTITY) as weight_ext,SALESORDERNO 
from QU_SALES_ORDER_DETAIL 
LEFT JOIN STOCK_UNIT_PRICE ON QU_SALES_ORDER_DETAIL.STOCK_UNIT = STOCK_UNIT_PRICE.PRICENO
LEFT JOIN STMASTER ON QU_SALES_ORDER_DETAIL.STOCKNO = STMASTER.STOCKNO
group by SALESORDERNO
),
customer_pending_so as
( 
SELECT 
CUSTOMERNO,
maxvalue(
coalesce(sum(total_inc),0) -
coalesce(sum(
sodetail_invoiced.invoiced_total
),0)
,0)
 as left_toinvoice_total
from QU_SALES_ORDER
left join (select SALESORDERNO, sum(iif((quantity-QUANTITY_CANCELLED) = 0,0,LINETOTAL_INC/cast((quantity-QUANTITY_CANCELLED) as double precision) ) * QUANTITY_INVOICED) as invoiced_total from QU_SALES_ORDER_DETAIL group by SALESORDERNO) sodetail_invoiced on (sodetail_invoiced.SALESORDERNO = QU_SALES_ORDER.SALESORDERNO)
WHERE is_cancelled = 0 AND is_complete = 0 AND customerno is not null 
group by CUSTOMERNO 
)

SELECT
  QU_SALES_ORDER.SALESORDERNO,
  coalesce(cast(DBMASTER.DBCODE as varchar(20)),cast('Cash' as varchar(20))) as dbcode,
  coalesce(cast(DBMASTER.NAME as varchar(200)),cast(QU_SALES_ORDER.CONTACT_NAME as varchar(200)),cast('Cash' as varchar(200))) as name,
  DBMASTER.NAMEREGISTERED,
  EMPREP.EMPCODE as rep_empcode,
  EMPEMP.EMPCODE as emp_empcode,
  QU_SALES_ORDER.CAN_BE_FULFILLED,
  QU_SALES_ORDER.IS_COMPLETE,
  QU_SALES_ORDER.SALESORDERSTATUSNO,
  QU_SALES_ORDER_STATUS.DESCRIPTION AS status,       
  QU_SALES_ORDER_STATUS2.DESCRIPTION as status2,
  QU_SALES_ORDER.CUSTOMERNO,
  QU_SALES_ORDER.ORDERDATE,
  QU_SALES_ORDER.TOTAL_EXC,
  QU_SALES_ORDER.TOTAL_INC,
  QU_SALES_ORDER.CONTACT_NAME,
  QU_SALES_ORDER.CONTACT_NUMBER,
  QU_SALES_ORDER.REPNO,
  QU_SALES_ORDER.is_cancelled,
  QU_SALES_ORDER.FOLLOWUPDATE,
  QU_SALES_ORDER.ESTIMATED_TIME_ARRIVAL,
  QU_SALES_ORDER.HAS_STOCK_ALLOCATED,
  QU_SALES_ORDER.CUSTOMER_ORDERNO,     
  QU_SALES_ORDER.branchno,
  0 as selected,
  QU_SALES_ORDER.PROJECTNO,
  C_PROJECTS.PROJECT_NAME,
  QU_SALES_ORDER.NOTE,
  QU_SALES_ORDER.IS_DEPOSIT_PAID,
  DBMASTERADDRESS.ADDRESSTYPENO,
  C_ADDRESSTYPE.DESCRIPTION as adresstype,
  C_TOWN.TOWN,
  C_SUBURB.SUBURB,
  C_PROVINCE.PROVINCE,
  C_COUNTRY.COUNTRYNAME,
  QU_SALES_ORDER.currencyno,
  C_CURRENCy.description as currencyname,
  c_currency.ISO_CURRENCY_CODE,
  QU_SALES_ORDER.CUSTOMER_DELIVERY_TRACKINGNO,
  QU_SALES_ORDER.QUOTENO,
  QU_SALES_ORDER.INTERNAL_NOTE,
  QU_SALES_ORDER.CREATED_DATETIME,
  QU_SALES_ORDER.IS_PARTIAL_INVOICED,
  LeftToInvoice.total_incl_left_to_invoice,
  iif(LeftToPack.quantity_left_to_pack = 0,1,0) as is_packed,
  DELIVERY_TOWN.town as delivery_city,
  DELIVERY_SUBURB.suburb as delivery_suburb,      
  DELIVERY_PROVINCE.province as delivery_province,
  stock_warehouse.warehouseno,
  stock_warehouse.name as warehouse_name,
  c_branches.branch_name,
  DBMASTER.AKTIEF as customer_active,
  iif(coalesce(ImageCount.imgcount,0)=0,0,1) as has_docimg,
  Invoices.invoicenos as invoicenos,
  QU_SALES_ORDER.DEPOSIT_AMOUNT_PAID,
  QU_SALES_ORDER.TOTAL_INC - QU_SALES_ORDER.DEPOSIT_AMOUNT_PAID as balance,
  iif(QU_SALES_ORDER.TOTAL_INC > 0, ( QU_SALES_ORDER.DEPOSIT_AMOUNT_PAID/QU_SALES_ORDER.TOTAL_INC * 100) ,0) as percentage_paid,
  coalesce(customerbalances.creditbalance,0) as creditbalance,
  soweights.weight_ext,
  QU_SALES_ORDER.CREDITLIMIT_BYPASS_APPROVED,
  iif(QU_SALES_ORDER.CUSTOMERNO is null OR QU_SALES_ORDER.IS_COMPLETE = 1 OR QU_SALES_ORDER.IS_CANCELLED = 1,0,
      iif( (DBMASTER.creditlimit - coalesce(customerbalances.balance,0) - customer_pending_so.left_toinvoice_total + qu_sales_order.DEPOSIT_AMOUNT_PAID) > 0,0,1)
  )
    as over_creditlimit,
    invoices.first_invoice_date as first_invoice_date
FROM
  QU_SALES_ORDER
  LEFT JOIN DBMASTER ON QU_SALES_ORDER.CUSTOMERNO = DBMASTER.CUSTNO
  LEFT JOIN EMPLOYEES EMPREP ON QU_SALES_ORDER.REPNO = EMPREP.EMPNO
  LEFT JOIN EMPLOYEES EMPEMP ON QU_SALES_ORDER.employeeno = EMPEMP.empno
  LEFT JOIN QU_SALES_ORDER_STATUS ON QU_SALES_ORDER.SALESORDERSTATUSNO = QU_SALES_ORDER_STATUS.SALESORDERSTATUSNO
  LEFT JOIN QU_SALES_ORDER_STATUS2 on (QU_SALES_ORDER.STATUS2NO = QU_SALES_ORDER_STATUS2.STATUS2NO)
  LEFT JOIN C_PROJECTS ON QU_SALES_ORDER.PROJECTNO = C_PROJECTS.PROJECTNO
  LEFT JOIN DBMASTERADDRESS ON DBMASTERADDRESS.addressno = coalesce(QU_SALES_ORDER.customer_billing_addressno,(select addressno from DBMASTERADDRESS where DBMASTERADDRESS.CUSTNO = DBMASTER.CUSTNO AND ADDRESSTYPENO IN (select addresstypeno from C_ADDRESSTYPE where lower(DESCRIPTION) in ('bill to','billing')) rows 1))
  LEFT JOIN C_PROVINCE ON DBMASTERADDRESS.PROVINCENO = C_PROVINCE.PROVINCENO
  LEFT JOIN C_SUBURB ON DBMASTERADDRESS.SUBBURB = C_SUBURB.SUBURBNO
  LEFT JOIN C_TOWN ON DBMASTERADDRESS.CITY = C_TOWN.TOWNNO
  LEFT JOIN C_ADDRESSTYPE ON DBMASTERADDRESS.ADDRESSTYPENO = C_ADDRESSTYPE.ADDRESSTYPENO
  LEFT JOIN C_COUNTRY ON DBMASTERADDRESS.COUNTRYNO = C_COUNTRY.COUNTRYNO
  LEFT JOIN C_CURRENCY ON C_CURRENCY.currencyno = QU_SALES_ORDER.currencyno
  left join LeftToInvoice on LeftToInvoice.salesorderno = QU_SALES_ORDER.salesorderno
  left join LeftToPack on LeftToPack.salesorderno = QU_SALES_ORDER.salesorderno   
  LEFT JOIN DBMASTERADDRESS as DELIVERY_ADDRESS ON DELIVERY_ADDRESS.addressno = coalesce(QU_SALES_ORDER.customer_delivery_addressno,QU_SALES_ORDER.customer_billing_addressno,(select addressno from DBMASTERADDRESS where DBMASTERADDRESS.CUSTNO = DBMASTER.CUSTNO AND ADDRESSTYPENO = (select addresstypeno from C_ADDRESSTYPE where lower(DESCRIPTION) = 'delivery' rows 1) rows 1))
  LEFT JOIN C_TOWN as DELIVERY_TOWN ON DELIVERY_ADDRESS.CITY = DELIVERY_TOWN.TOWNNO  
  LEFT JOIN C_SUBURB as DELIVERY_SUBURB ON DELIVERY_ADDRESS.SUBBURB = DELIVERY_SUBURB.SUBURBNO
  LEFT JOIN C_PROVINCE as DELIVERY_PROVINCE  ON DELIVERY_ADDRESS.PROVINCENO = DELIVERY_PROVINCE.PROVINCENO    
  left join stock_warehouse on stock_warehouse.warehouseno = QU_SALES_ORDER.sending_warehouseno
  left join c_branches on c_branches.branchno = QU_SALES_ORDER.branchno
  left join ImageCount on ImageCount.salesorderno = QU_SALES_ORDER.salesorderno
  left join Invoices on Invoices.salesorderno = QU_SALES_ORDER.salesorderno
  left join soweights on soweights.salesorderno = QU_SALES_ORDER.salesorderno
  left join customerbalances on customerbalances.custno = dbmaster.custno
  left join customer_pending_so on customer_pending_so.customerno = dbmaster.custno ]]></sql>.Value
        End Get
    End Property

    ''' <summary>
    ''' Row count for the same lookup. It wraps the full select as a derived table, so filtering
    ''' there counts the same rows the list shows.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Count_All As String
        Get
            ' Must stay identical to the text of __SQL_Select_All inside the outer count. Any
            ' change to one that is not copied to the other makes the count disagree with the rows
            ' loaded.
            Return <sql><![CDATA[SELECT count(*) FROM (with LeftToInvoice as (
select sum(QUANTITY-QUANTITY_CANCELLED-QUANTITY_INVOICED) as quantity_left_to_invoice, sum( LINETOTAL_INC/iif(QUANTITY=0,1,QUANTITY)*cast((QUANTITY-QUANTITY_CANCELLED-QUANTITY_INVOICED) as double precision) ) as total_incl_left_to_invoice,SALESORDERNO from QU_SALES_ORDER_DETAIL group by SALESORDERNO
),
LeftToPack as (
select sum(QUANTITY-QUANTITY_CANCELLED-QUANTITY_PACKED) as quantity_left_to_pack,SALESORDERNO from QU_SALES_ORDER_DETAIL group by SALESORDERNO
),
ImageCount as (
select SALESORDERNO,count(*) as imgcount from QU_SALES_ORDER_IMAGE group by SALESORDERNO
),
Invoices as (
select salesorderno,list(invoiceno) as invoicenos,min(invoicedate) as first_invoice_date from inv_invoice where salesorderno is not null group by salesorderno
),
customerbalances as (
select custno,sum(DEBIT-credit) as balance,iif(sum(credit - debit) > 0,sum(credit - debit),0) as creditbalance from DBDETAIL group by CUSTNO
),
soweights as (
select sum(cast(STMASTER.mass_kg as double precision) * QU_SALES_ORDER_DETAIL.QUANTITY * STOCK_UNIT_PRICE.UNIT_QUANTITY) as weight_ext,SALESORDERNO 
from QU_SALES_ORDER_DETAIL 
LEFT JOIN STOCK_UNIT_PRICE ON QU_SALES_ORDER_DETAIL.STOCK_UNIT = STOCK_UNIT_PRICE.PRICENO
LEFT JOIN STMASTER ON QU_SALES_ORDER_DETAIL.STOCKNO = STMASTER.STOCKNO
group by SALESORDERNO
),
customer_pending_so as
( 
SELECT 
CUSTOMERNO,
maxvalue(
coalesce(sum(total_inc),0) -
coalesce(sum(
sodetail_invoiced.invoiced_total
),0)
,0)
 as left_toinvoice_total
from QU_SALES_ORDER
left join (select SALESORDERNO, sum(iif((quantity-QUANTITY_CANCELLED) = 0,0,LINETOTAL_INC/cast((quantity-QUANTITY_CANCELLED) as double precision) ) * QUANTITY_INVOICED) as invoiced_total from QU_SALES_ORDER_DETAIL group by SALESORDERNO) sodetail_invoiced on (sodetail_invoiced.SALESORDERNO = QU_SALES_ORDER.SALESORDERNO)
WHERE is_cancelled = 0 AND is_complete = 0 AND customerno is not null 
group by CUSTOMERNO 
)

SELECT
  QU_SALES_ORDER.SALESORDERNO,
  coalesce(cast(DBMASTER.DBCODE as varchar(20)),cast('Cash' as varchar(20))) as dbcode,
  coalesce(cast(DBMASTER.NAME as varchar(200)),cast(QU_SALES_ORDER.CONTACT_NAME as varchar(200)),cast('Cash' as varchar(200))) as name,
  DBMASTER.NAMEREGISTERED,
  EMPREP.EMPCODE as rep_empcode,
  EMPEMP.EMPCODE as emp_empcode,
  QU_SALES_ORDER.CAN_BE_FULFILLED,
  QU_SALES_ORDER.IS_COMPLETE,
  QU_SALES_ORDER.SALESORDERSTATUSNO,
  QU_SALES_ORDER_STATUS.DESCRIPTION AS status,       
  QU_SALES_ORDER_STATUS2.DESCRIPTION as status2,
  QU_SALES_ORDER.CUSTOMERNO,
  QU_SALES_ORDER.ORDERDATE,
  QU_SALES_ORDER.TOTAL_EXC,
  QU_SALES_ORDER.TOTAL_INC,
  QU_SALES_ORDER.CONTACT_NAME,
  QU_SALES_ORDER.CONTACT_NUMBER,
  QU_SALES_ORDER.REPNO,
  QU_SALES_ORDER.is_cancelled,
  QU_SALES_ORDER.FOLLOWUPDATE,
  QU_SALES_ORDER.ESTIMATED_TIME_ARRIVAL,
  QU_SALES_ORDER.HAS_STOCK_ALLOCATED,
  QU_SALES_ORDER.CUSTOMER_ORDERNO,     
  QU_SALES_ORDER.branchno,
  0 as selected,
  QU_SALES_ORDER.PROJECTNO,
  C_PROJECTS.PROJECT_NAME,
  QU_SALES_ORDER.NOTE,
  QU_SALES_ORDER.IS_DEPOSIT_PAID,
  DBMASTERADDRESS.ADDRESSTYPENO,
  C_ADDRESSTYPE.DESCRIPTION as adresstype,
  C_TOWN.TOWN,
  C_SUBURB.SUBURB,
  C_PROVINCE.PROVINCE,
  C_COUNTRY.COUNTRYNAME,
  QU_SALES_ORDER.currencyno,
  C_CURRENCy.description as currencyname,
  c_currency.ISO_CURRENCY_CODE,
  QU_SALES_ORDER.CUSTOMER_DELIVERY_TRACKINGNO,
  QU_SALES_ORDER.QUOTENO,
  QU_SALES_ORDER.INTERNAL_NOTE,
  QU_SALES_ORDER.CREATED_DATETIME,
  QU_SALES_ORDER.IS_PARTIAL_INVOICED,
  LeftToInvoice.total_incl_left_to_invoice,
  iif(LeftToPack.quantity_left_to_pack = 0,1,0) as is_packed,
  DELIVERY_TOWN.town as delivery_city,
  DELIVERY_SUBURB.suburb as delivery_suburb,      
  DELIVERY_PROVINCE.province as delivery_province,
  stock_warehouse.warehouseno,
  stock_warehouse.name as warehouse_name,
  c_branches.branch_name,
  DBMASTER.AKTIEF as customer_active,
  iif(coalesce(ImageCount.imgcount,0)=0,0,1) as has_docimg,
  Invoices.invoicenos as invoicenos,
  QU_SALES_ORDER.DEPOSIT_AMOUNT_PAID,
  QU_SALES_ORDER.TOTAL_INC - QU_SALES_ORDER.DEPOSIT_AMOUNT_PAID as balance,
  iif(QU_SALES_ORDER.TOTAL_INC > 0, ( QU_SALES_ORDER.DEPOSIT_AMOUNT_PAID/QU_SALES_ORDER.TOTAL_INC * 100) ,0) as percentage_paid,
  coalesce(customerbalances.creditbalance,0) as creditbalance,
  soweights.weight_ext,
  QU_SALES_ORDER.CREDITLIMIT_BYPASS_APPROVED,
  iif(QU_SALES_ORDER.CUSTOMERNO is null OR QU_SALES_ORDER.IS_COMPLETE = 1 OR QU_SALES_ORDER.IS_CANCELLED = 1,0,
      iif( (DBMASTER.creditlimit - coalesce(customerbalances.balance,0) - customer_pending_so.left_toinvoice_total + qu_sales_order.DEPOSIT_AMOUNT_PAID) > 0,0,1)
  )
    as over_creditlimit,
    invoices.first_invoice_date as first_invoice_date
FROM
  QU_SALES_ORDER
  LEFT JOIN DBMASTER ON QU_SALES_ORDER.CUSTOMERNO = DBMASTER.CUSTNO
  LEFT JOIN EMPLOYEES EMPREP ON QU_SALES_ORDER.REPNO = EMPREP.EMPNO
  LEFT JOIN EMPLOYEES EMPEMP ON QU_SALES_ORDER.employeeno = EMPEMP.empno
  LEFT JOIN QU_SALES_ORDER_STATUS ON QU_SALES_ORDER.SALESORDERSTATUSNO = QU_SALES_ORDER_STATUS.SALESORDERSTATUSNO
  LEFT JOIN QU_SALES_ORDER_STATUS2 on (QU_SALES_ORDER.STATUS2NO = QU_SALES_ORDER_STATUS2.STATUS2NO)
  LEFT JOIN C_PROJECTS ON QU_SALES_ORDER.PROJECTNO = C_PROJECTS.PROJECTNO
  LEFT JOIN DBMASTERADDRESS ON DBMASTERADDRESS.addressno = coalesce(QU_SALES_ORDER.customer_billing_addressno,(select addressno from DBMASTERADDRESS where DBMASTERADDRESS.CUSTNO = DBMASTER.CUSTNO AND ADDRESSTYPENO IN (select addresstypeno from C_ADDRESSTYPE where lower(DESCRIPTION) in ('bill to','billing')) rows 1))
  LEFT JOIN C_PROVINCE ON DBMASTERADDRESS.PROVINCENO = C_PROVINCE.PROVINCENO
  LEFT JOIN C_SUBURB ON DBMASTERADDRESS.SUBBURB = C_SUBURB.SUBURBNO
  LEFT JOIN C_TOWN ON DBMASTERADDRESS.CITY = C_TOWN.TOWNNO
  LEFT JOIN C_ADDRESSTYPE ON DBMASTERADDRESS.ADDRESSTYPENO = C_ADDRESSTYPE.ADDRESSTYPENO
  LEFT JOIN C_COUNTRY ON DBMASTERADDRESS.COUNTRYNO = C_COUNTRY.COUNTRYNO
  LEFT JOIN C_CURRENCY ON C_CURRENCY.currencyno = QU_SALES_ORDER.currencyno
  left join LeftToInvoice on LeftToInvoice.salesorderno = QU_SALES_ORDER.salesorderno
  left join LeftToPack on LeftToPack.salesorderno = QU_SALES_ORDER.salesorderno   
  LEFT JOIN DBMASTERADDRESS as DELIVERY_ADDRESS ON DELIVERY_ADDRESS.addressno = coalesce(QU_SALES_ORDER.customer_delivery_addressno,QU_SALES_ORDER.customer_billing_addressno,(select addressno from DBMASTERADDRESS where DBMASTERADDRESS.CUSTNO = DBMASTER.CUSTNO AND ADDRESSTYPENO = (select addresstypeno from C_ADDRESSTYPE where lower(DESCRIPTION) = 'delivery' rows 1) rows 1))
  LEFT JOIN C_TOWN as DELIVERY_TOWN ON DELIVERY_ADDRESS.CITY = DELIVERY_TOWN.TOWNNO  
  LEFT JOIN C_SUBURB as DELIVERY_SUBURB ON DELIVERY_ADDRESS.SUBBURB = DELIVERY_SUBURB.SUBURBNO
  LEFT JOIN C_PROVINCE as DELIVERY_PROVINCE  ON DELIVERY_ADDRESS.PROVINCENO = DELIVERY_PROVINCE.PROVINCENO    
  left join stock_warehouse on stock_warehouse.warehouseno = QU_SALES_ORDER.sending_warehouseno
  left join c_branches on c_branches.branchno = QU_SALES_ORDER.branchno
  left join ImageCount on ImageCount.salesorderno = QU_SALES_ORDER.salesorderno
  left join Invoices on Invoices.salesorderno = QU_SALES_ORDER.salesorderno
  left join soweights on soweights.salesorderno = QU_SALES_ORDER.salesorderno
  left join customerbalances on customerbalances.custno = dbmaster.custno
  left join customer_pending_so on customer_pending_so.customerno = dbmaster.custno )]]></sql>.Value
        End Get
    End Property


End Class

End Namespace
