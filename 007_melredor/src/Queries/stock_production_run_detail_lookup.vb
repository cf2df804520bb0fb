' Defines a read-only query row that joins each production-run component line to its run, to the
' stock records of the built item and of the component, and to optional unit, warehouse,
' warehouse-level and supplier data. A row can be filled in two ways: _FromSQLReader reads columns
' through the property setters, and _FromDictionary writes the backing fields directly.
' _ToDictionary reverses the dictionary path. Each setter raises PropertyHasChanged only when the
' incoming value differs from the stored one. Shortfall and QCM are derived on read from quantity
' and component_quantity_available and are never stored.
Imports melredor.Entity
Imports System.Runtime.Serialization
Namespace Queries

    ''' <summary>
    ''' One instance holds one result row of __SQL_Select_All, so one row per component line of a
    ''' production run. The run and built-item columns repeat on every component row of the same
    ''' run.
    ''' </summary>
    Public Class stock_production_run_detail_lookup
        Inherits DDBaseGeneric(Of stock_production_run_detail_lookup)

        ''' <summary>
        ''' Backing fields, one per selected column. The dictionary loader writes them directly, and
        ''' the reader loader writes them through the setters. Nullable integers and dates keep a
        ''' missing value as Nothing, while Boolean and Decimal fields fall back to False or 0.
        ''' </summary>
        Private _bomno As Integer?
        Private _prodrunno As Integer?
        Private _is_complete As Boolean
        Private _production_date As DateTime?
        Private _is_approved As Boolean
        Private _start_date As DateTime?
        Private _stmaster_bom_stcode As String
        Private _stmaster_bom_description1 As String
        ''' <summary>
        ''' Holds the QUANTITY column of the run itself, aliased run_qty. It is kept apart from
        ''' _quantity, which is the component line's own QUANTITY column.
        ''' </summary>
        Private _run_qty As Decimal
        Private _stmaster_component_stcode As String
        Private _stmaster_component_description1 As String
        Private _unit_component_name As String
        ''' <summary>
        ''' The four fields from _quantity_raw to _quantity_allocated come straight from the
        ''' matching ST_BOM_PRODUCTION_RUN_COMPONENT columns without any calculation here.
        ''' </summary>
        Private _quantity_raw As Decimal
        Private _quantity_final As Decimal
        Private _quantity As Decimal
        Private _quantity_allocated As Decimal
        ''' <summary>
        ''' The stock numbers of the built item and of the component come from the two STMASTER
        ''' joins, so they can differ on the same row.
        ''' </summary>
        Private _stmaster_bom_stockno As Integer?
        Private _stmaster_component_stockno As Integer?
        Private _component_warehouse_name As String
        ''' <summary>
        ''' Taken from the warehouse-level row that matches both the component's stock number and
        ''' the component line's warehouse. When no such level row exists, the left join yields NULL
        ''' and the reader stores 0.
        ''' </summary>
        Private _component_quantity_on_hand As Decimal
        Private _component_quantity_available As Decimal
        Private _component_primary_supplier_name As String

        'Client side only properties
        Public ReadOnly Property Shortfall As Decimal
            Get
                ' Reports how much of the line's quantity the warehouse cannot cover, clamped so
                ' that it never goes below zero. For example, with quantity 10 and 4 available the
                ' result is 6, and with 12 available it is 0 rather than -2.
                Return Math.Max(quantity - component_quantity_available, 0)
            End Get
        End Property

        ''' <summary>
        ''' Gives how many whole multiples of the line quantity the available stock covers. It is
        ''' worked out on demand, so it always reflects the current field values.
        ''' </summary>
        Public ReadOnly Property QCM As Decimal
            Get
                ' Returns 0 when quantity is zero, which avoids dividing by zero. It also returns
                ' 0 when nothing is available, where the division would give the same result
                ' anyway.
                If quantity = 0 Or component_quantity_available = 0 Then
                    Return 0
                Else
                    ' Floor drops any partial multiple. For example, 25 available with a quantity
                    ' of 4 gives 25 / 4 = 6.25, which floors to 6.
                    Return Math.Floor(component_quantity_available / quantity)
                End If

            End Get
        End Property

        ''' <summary>
        ''' Carries a fixed identifying string for this query. IgnoreDataMember keeps it out of the
        ''' data-contract serialized form, like the other double-underscore members.
        ''' </summary>
        <IgnoreDataMember>
        Public ReadOnly Property __qhash As String
            Get
                Return "48a85a5d91ebfd5595170d1f9915821af0d380af"
            End Get
        End Property

        ''' <summary>
        ''' The row is a join across several tables rather than one table, so no table name is
        ''' reported.
        ''' </summary>
        <IgnoreDataMember>
        Public Overrides ReadOnly Property __table As String
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' The row has no single key of its own. The getter reports Nothing and the setter discards
        ''' whatever is assigned, so the key can never be set.
        ''' </summary>
        <IgnoreDataMember>
        Public Overrides Property __primarykey As Object
            Get
                Return Nothing
            End Get
            Set(value As Object)
            End Set
        End Property

        ''' <summary>
        ''' Returns an empty column name, which matches the absence of a primary key above.
        ''' </summary>
        <IgnoreDataMember>
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return ""
            End Get
        End Property

        ''' <summary>
        ''' DataMember includes this value when the row is serialized. The setter pattern below is
        ''' shared by every nullable integer and date property in the class.
        ''' </summary>
        <DataMember>
        Public Overridable Property bomno As Integer?
            Get
                Return _bomno
            End Get
            Set(value As Integer?)
                ' A change is detected in two cases: going from a value to Nothing, or getting a
                ' non-null value that differs from the stored one. Assigning Nothing over Nothing
                ' counts as no change.
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _bomno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_bomno) Then
                    changed = True
                End If
                ' The field is updated and the notification raised only on a real change, so
                ' assigning the same value again sends no notification.
                If changed Then
                    _bomno = value
                    PropertyHasChanged("bomno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Works the same way as bomno. The query fills it from the run's PRODRUNNO, which is also
        ''' the column the component line joins on.
        ''' </summary>
        <DataMember>
        Public Overridable Property prodrunno As Integer?
            Get
                Return _prodrunno
            End Get
            Set(value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _prodrunno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_prodrunno) Then
                    changed = True
                End If
                If changed Then
                    _prodrunno = value
                    PropertyHasChanged("prodrunno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Boolean properties use a plain inequality test, because a Boolean can never be Nothing.
        ''' </summary>
        <DataMember>
        Public Overridable Property is_complete As Boolean
            Get
                Return _is_complete
            End Get
            Set(value As Boolean)
                Dim changed As Boolean = False
                ' For example, setting False over False makes no change and raises nothing, while
                ' setting True over False raises "is_complete".
                If _is_complete <> value Then
                    changed = True
                End If
                If changed Then
                    _is_complete = value
                    PropertyHasChanged("is_complete")
                End If
            End Set
        End Property

        ''' <summary>
        ''' DateTime equality compares the tick values. So two instants that are equal but stored
        ''' with a different Kind still count as unchanged.
        ''' </summary>
        <DataMember>
        Public Overridable Property production_date As DateTime?
            Get
                Return _production_date
            End Get
            Set(value As DateTime?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _production_date.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_production_date) Then
                    changed = True
                End If
                If changed Then
                    _production_date = value
                    PropertyHasChanged("production_date")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Uses the same Boolean change test as is_complete.
        ''' </summary>
        <DataMember>
        Public Overridable Property is_approved As Boolean
            Get
                Return _is_approved
            End Get
            Set(value As Boolean)
                Dim changed As Boolean = False
                If _is_approved <> value Then
                    changed = True
                End If
                If changed Then
                    _is_approved = value
                    PropertyHasChanged("is_approved")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Uses the same nullable change test as production_date.
        ''' </summary>
        <DataMember>
        Public Overridable Property start_date As DateTime?
            Get
                Return _start_date
            End Get
            Set(value As DateTime?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _start_date.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_start_date) Then
                    changed = True
                End If
                If changed Then
                    _start_date = value
                    PropertyHasChanged("start_date")
                End If
            End Set
        End Property

        ''' <summary>
        ''' String setters treat Nothing separately, because calling Equals on a null value would
        ''' fail. Any non-null value is compared against the stored string.
        ''' </summary>
        <DataMember>
        Public Overridable Property stmaster_bom_stcode As String
            Get
                Return _stmaster_bom_stcode
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _stmaster_bom_stcode IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_stmaster_bom_stcode) Then
                    changed = True
                End If
                If changed Then
                    _stmaster_bom_stcode = value
                    PropertyHasChanged("stmaster_bom_stcode")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Uses the same string change test as stmaster_bom_stcode.
        ''' </summary>
        <DataMember>
        Public Overridable Property stmaster_bom_description1 As String
            Get
                Return _stmaster_bom_description1
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _stmaster_bom_description1 IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_stmaster_bom_description1) Then
                    changed = True
                End If
                If changed Then
                    _stmaster_bom_description1 = value
                    PropertyHasChanged("stmaster_bom_description1")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Decimal inequality compares numeric value, not scale. So setting 1.00 over 1.0 is not a
        ''' change and raises no notification.
        ''' </summary>
        <DataMember>
        Public Overridable Property run_qty As Decimal
            Get
                Return _run_qty
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _run_qty <> value Then
                    changed = True
                End If
                If changed Then
                    _run_qty = value
                    PropertyHasChanged("run_qty")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Holds the code of the component, not of the built item. Both come from STMASTER through
        ''' different join aliases.
        ''' </summary>
        <DataMember>
        Public Overridable Property stmaster_component_stcode As String
            Get
                Return _stmaster_component_stcode
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _stmaster_component_stcode IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_stmaster_component_stcode) Then
                    changed = True
                End If
                If changed Then
                    _stmaster_component_stcode = value
                    PropertyHasChanged("stmaster_component_stcode")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Uses the same string change test. The value comes from the component's DESCRIPTION1
        ''' column.
        ''' </summary>
        <DataMember>
        Public Overridable Property stmaster_component_description1 As String
            Get
                Return _stmaster_component_description1
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _stmaster_component_description1 IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_stmaster_component_description1) Then
                    changed = True
                End If
                If changed Then
                    _stmaster_component_description1 = value
                    PropertyHasChanged("stmaster_component_description1")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Comes from a left join on the unit table, so it stays Nothing when the component line's
        ''' unit number has no match.
        ''' </summary>
        <DataMember>
        Public Overridable Property unit_component_name As String
            Get
                Return _unit_component_name
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _unit_component_name IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_unit_component_name) Then
                    changed = True
                End If
                If changed Then
                    _unit_component_name = value
                    PropertyHasChanged("unit_component_name")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Uses the same Decimal change test as run_qty.
        ''' </summary>
        <DataMember>
        Public Overridable Property quantity_raw As Decimal
            Get
                Return _quantity_raw
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _quantity_raw <> value Then
                    changed = True
                End If
                If changed Then
                    _quantity_raw = value
                    PropertyHasChanged("quantity_raw")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Uses the same Decimal change test as run_qty.
        ''' </summary>
        <DataMember>
        Public Overridable Property quantity_final As Decimal
            Get
                Return _quantity_final
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _quantity_final <> value Then
                    changed = True
                End If
                If changed Then
                    _quantity_final = value
                    PropertyHasChanged("quantity_final")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Holds the component line's quantity. Both Shortfall and QCM read this value.
        ''' </summary>
        <DataMember>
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
        ''' Uses the same Decimal change test as run_qty.
        ''' </summary>
        <DataMember>
        Public Overridable Property quantity_allocated As Decimal
            Get
                Return _quantity_allocated
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _quantity_allocated <> value Then
                    changed = True
                End If
                If changed Then
                    _quantity_allocated = value
                    PropertyHasChanged("quantity_allocated")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Uses the same nullable integer change test as bomno.
        ''' </summary>
        <DataMember>
        Public Overridable Property stmaster_bom_stockno As Integer?
            Get
                Return _stmaster_bom_stockno
            End Get
            Set(value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _stmaster_bom_stockno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_stmaster_bom_stockno) Then
                    changed = True
                End If
                If changed Then
                    _stmaster_bom_stockno = value
                    PropertyHasChanged("stmaster_bom_stockno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Uses the same nullable integer change test as bomno.
        ''' </summary>
        <DataMember>
        Public Overridable Property stmaster_component_stockno As Integer?
            Get
                Return _stmaster_component_stockno
            End Get
            Set(value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _stmaster_component_stockno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_stmaster_component_stockno) Then
                    changed = True
                End If
                If changed Then
                    _stmaster_component_stockno = value
                    PropertyHasChanged("stmaster_component_stockno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Comes from a left join on the warehouse table, so it is Nothing when the line's
        ''' warehouse number has no match.
        ''' </summary>
        <DataMember>
        Public Overridable Property component_warehouse_name As String
            Get
                Return _component_warehouse_name
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _component_warehouse_name IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_component_warehouse_name) Then
                    changed = True
                End If
                If changed Then
                    _component_warehouse_name = value
                    PropertyHasChanged("component_warehouse_name")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Uses the same Decimal change test as run_qty. A missing warehouse-level row reaches this
        ''' property as 0.
        ''' </summary>
        <DataMember>
        Public Overridable Property component_quantity_on_hand As Decimal
            Get
                Return _component_quantity_on_hand
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _component_quantity_on_hand <> value Then
                    changed = True
                End If
                If changed Then
                    _component_quantity_on_hand = value
                    PropertyHasChanged("component_quantity_on_hand")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Uses the same Decimal change test. Shortfall and QCM both depend on this value.
        ''' </summary>
        <DataMember>
        Public Overridable Property component_quantity_available As Decimal
            Get
                Return _component_quantity_available
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _component_quantity_available <> value Then
                    changed = True
                End If
                If changed Then
                    _component_quantity_available = value
                    PropertyHasChanged("component_quantity_available")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Holds the trading name of the creditor linked through the component's SUPPLIERNO. It
        ''' stays Nothing when there is no such creditor.
        ''' </summary>
        <DataMember>
        Public Overridable Property component_primary_supplier_name As String
            Get
                Return _component_primary_supplier_name
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _component_primary_supplier_name IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_component_primary_supplier_name) Then
                    changed = True
                End If
                If changed Then
                    _component_primary_supplier_name = value
                    PropertyHasChanged("component_primary_supplier_name")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Maps each column key to its CLR type, using the same 22 keys and types as the fields. A
        ''' new column needs an entry here as well as in both loaders and in _ToDictionary.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            ' The capacity is presized to the 22 entries added below.
            Dim result As New Dictionary(Of String, Type)(22)
            result("bomno") = GetType(Integer?)
            result("prodrunno") = GetType(Integer?)
            result("is_complete") = GetType(Boolean)
            result("production_date") = GetType(DateTime?)
            result("is_approved") = GetType(Boolean)
            result("start_date") = GetType(DateTime?)
            result("stmaster_bom_stcode") = GetType(String)
            result("stmaster_bom_description1") = GetType(String)
            result("run_qty") = GetType(Decimal)
            result("stmaster_component_stcode") = GetType(String)
            result("stmaster_component_description1") = GetType(String)
            result("unit_component_name") = GetType(String)
            result("quantity_raw") = GetType(Decimal)
            result("quantity_final") = GetType(Decimal)
            result("quantity") = GetType(Decimal)
            result("quantity_allocated") = GetType(Decimal)
            result("stmaster_bom_stockno") = GetType(Integer?)
            result("stmaster_component_stockno") = GetType(Integer?)
            result("component_warehouse_name") = GetType(String)
            result("component_quantity_on_hand") = GetType(Decimal)
            result("component_quantity_available") = GetType(Decimal)
            result("component_primary_supplier_name") = GetType(String)
            Return result
        End Function

        ''' <summary>
        ''' Fills the row from a name-to-value dictionary by writing the backing fields directly.
        ''' Because it skips the setters, no PropertyHasChanged notifications are raised.
        ''' </summary>
        Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            Dim tmpval As Object = Nothing
            ' A key that is absent leaves the current field value as it is. So a partial
            ' dictionary updates only the columns it contains.
            If dict.TryGetValue("bomno", tmpval) Then
                ' DBNull from a data source is turned into Nothing for nullable and reference
                ' fields.
                If tmpval Is DBNull.Value Then
                    _bomno = Nothing
                Else
                    ' A value that cannot be converted to Integer? makes CType throw, and any
                    ' fields after this one are then left unassigned.
                    _bomno = CType(tmpval, Integer?)
                End If
            End If
            If dict.TryGetValue("prodrunno", tmpval) Then
                If tmpval Is DBNull.Value Then
                    _prodrunno = Nothing
                Else
                    _prodrunno = CType(tmpval, Integer?)
                End If
            End If
            If dict.TryGetValue("is_complete", tmpval) Then
                If tmpval Is DBNull.Value Then
                    ' A Boolean field cannot hold Nothing, so a database NULL becomes False.
                    _is_complete = False
                Else
                    _is_complete = CType(tmpval, Boolean)
                End If
            End If
            If dict.TryGetValue("production_date", tmpval) Then
                If tmpval Is DBNull.Value Then
                    _production_date = Nothing
                Else
                    _production_date = CType(tmpval, DateTime?)
                End If
            End If
            If dict.TryGetValue("is_approved", tmpval) Then
                If tmpval Is DBNull.Value Then
                    _is_approved = False
                Else
                    _is_approved = CType(tmpval, Boolean)
                End If
            End If
            If dict.TryGetValue("start_date", tmpval) Then
                If tmpval Is DBNull.Value Then
                    _start_date = Nothing
                Else
                    _start_date = CType(tmpval, DateTime?)
                End If
            End If
            If dict.TryGetValue("stmaster_bom_stcode", tmpval) Then
                If tmpval Is DBNull.Value Then
                    _stmaster_bom_stcode = Nothing
                Else
                    _stmaster_bom_stcode = CType(tmpval, String)
                End If
            End If
            If dict.TryGetValue("stmaster_bom_description1", tmpval) Then
                If tmpval Is DBNull.Value Then
                    _stmaster_bom_description1 = Nothing
                Else
                    _stmaster_bom_description1 = CType(tmpval, String)
                End If
            End If
            If dict.TryGetValue("run_qty", tmpval) Then
                If tmpval Is DBNull.Value Then
                    ' Assigning Nothing to a Decimal gives its default, so a NULL run quantity is
                    ' stored as 0.
                    _run_qty = Nothing
                Else
                    _run_qty = CType(tmpval, Decimal)
                End If
            End If
            If dict.TryGetValue("stmaster_component_stcode", tmpval) Then
                If tmpval Is DBNull.Value Then
                    _stmaster_component_stcode = Nothing
                Else
                    _stmaster_component_stcode = CType(tmpval, String)
                End If
            End If
            If dict.TryGetValue("stmaster_component_description1", tmpval) Then
                If tmpval Is DBNull.Value Then
                    _stmaster_component_description1 = Nothing
                Else
                    _stmaster_component_description1 = CType(tmpval, String)
                End If
            End If
            If dict.TryGetValue("unit_component_name", tmpval) Then
                If tmpval Is DBNull.Value Then
                    _unit_component_name = Nothing
                Else
                    _unit_component_name = CType(tmpval, String)
                End If
            End If
            If dict.TryGetValue("quantity_raw", tmpval) Then
                If tmpval Is DBNull.Value Then
                    ' NULL becomes 0 here too, the same as for the other Decimal fields.
                    _quantity_raw = Nothing
                Else
                    _quantity_raw = CType(tmpval, Decimal)
                End If
            End If
            If dict.TryGetValue("quantity_final", tmpval) Then
                If tmpval Is DBNull.Value Then
                    _quantity_final = Nothing
                Else
                    _quantity_final = CType(tmpval, Decimal)
                End If
            End If
            If dict.TryGetValue("quantity", tmpval) Then
                If tmpval Is DBNull.Value Then
                    ' NULL becomes 0 here too. That makes QCM return 0 and makes Shortfall equal
                    ' to the clamped negative available amount.
                    _quantity = Nothing
                Else
                    _quantity = CType(tmpval, Decimal)
                End If
            End If
            If dict.TryGetValue("quantity_allocated", tmpval) Then
                If tmpval Is DBNull.Value Then
                    _quantity_allocated = Nothing
                Else
                    _quantity_allocated = CType(tmpval, Decimal)
                End If
            End If
            If dict.TryGetValue("stmaster_bom_stockno", tmpval) Then
                If tmpval Is DBNull.Value Then
                    ' DBNull becomes Nothing, the same as for the other nullable integer fields.
                    _stmaster_bom_stockno = Nothing
                Else
                    _stmaster_bom_stockno = CType(tmpval, Integer?)
                End If
            End If
            If dict.TryGetValue("stmaster_component_stockno", tmpval) Then
                If tmpval Is DBNull.Value Then
                    _stmaster_component_stockno = Nothing
                Else
                    _stmaster_component_stockno = CType(tmpval, Integer?)
                End If
            End If
            If dict.TryGetValue("component_warehouse_name", tmpval) Then
                If tmpval Is DBNull.Value Then
                    ' DBNull becomes Nothing, the same as for the other string fields.
                    _component_warehouse_name = Nothing
                Else
                    _component_warehouse_name = CType(tmpval, String)
                End If
            End If
            If dict.TryGetValue("component_quantity_on_hand", tmpval) Then
                If tmpval Is DBNull.Value Then
                    _component_quantity_on_hand = Nothing
                Else
                    _component_quantity_on_hand = CType(tmpval, Decimal)
                End If
            End If
            If dict.TryGetValue("component_quantity_available", tmpval) Then
                If tmpval Is DBNull.Value Then
                    ' A NULL available quantity becomes 0, so Shortfall then equals the full line
                    ' quantity.
                    _component_quantity_available = Nothing
                Else
                    _component_quantity_available = CType(tmpval, Decimal)
                End If
            End If
            If dict.TryGetValue("component_primary_supplier_name", tmpval) Then
                If tmpval Is DBNull.Value Then
                    _component_primary_supplier_name = Nothing
                Else
                    ' This is the last key. Its string value is cast without any trimming or other
                    ' change.
                    _component_primary_supplier_name = CType(tmpval, String)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Builds a dictionary of all 22 columns under the same keys that _FromDictionary reads, so
        ''' the output can be loaded back into another row.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim result As New Dictionary(Of String, Object)(22)
            ' Null fields are stored as Nothing, not DBNull. On a round trip through
            ' _FromDictionary, the CType conversions turn them back into Nothing.
            result("bomno") = _bomno
            result("prodrunno") = _prodrunno
            result("is_complete") = _is_complete
            result("production_date") = _production_date
            result("is_approved") = _is_approved
            result("start_date") = _start_date
            result("stmaster_bom_stcode") = _stmaster_bom_stcode
            result("stmaster_bom_description1") = _stmaster_bom_description1
            ' Decimal and Boolean fields are boxed, so a value that was NULL at load time is
            ' written out as 0 or False.
            result("run_qty") = _run_qty
            result("stmaster_component_stcode") = _stmaster_component_stcode
            result("stmaster_component_description1") = _stmaster_component_description1
            result("unit_component_name") = _unit_component_name
            result("quantity_raw") = _quantity_raw
            result("quantity_final") = _quantity_final
            result("quantity") = _quantity
            result("quantity_allocated") = _quantity_allocated
            result("stmaster_bom_stockno") = _stmaster_bom_stockno
            result("stmaster_component_stockno") = _stmaster_component_stockno
            result("component_warehouse_name") = _component_warehouse_name
            result("component_quantity_on_hand") = _component_quantity_on_hand
            result("component_quantity_available") = _component_quantity_available
            result("component_primary_supplier_name") = _component_primary_supplier_name
            Return result
        End Function

        ''' <summary>
        ''' Fills the row from an open data reader, using colidx to map column names to ordinals.
        ''' Every value goes through the property setter, so each changed column raises its
        ''' notification.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
            Dim i As Integer = 0
            ' Columns missing from colidx are skipped, so the reader can carry only some of the
            ' query's columns.
            If colidx.TryGetValue("bomno", i) Then
                If reader.IsDBNull(i) Then
                    ' The setter is used here rather than the field, so clearing a value that was
                    ' set raises a change notification.
                    bomno = Nothing
                Else
                    ' GetInt32 expects the column to be a 32-bit integer. A column of another type
                    ' makes the reader throw.
                    bomno = CType(reader.GetInt32(i), Integer?)
                End If
            End If
            If colidx.TryGetValue("prodrunno", i) Then
                If reader.IsDBNull(i) Then
                    prodrunno = Nothing
                Else
                    prodrunno = CType(reader.GetInt32(i), Integer?)
                End If
            End If
            If colidx.TryGetValue("is_complete", i) Then
                If reader.IsDBNull(i) Then
                    ' A NULL flag becomes False, the same as in the dictionary loader.
                    is_complete = False
                Else
                    is_complete = reader.GetBoolean(i)
                End If
            End If
            If colidx.TryGetValue("production_date", i) Then
                If reader.IsDBNull(i) Then
                    production_date = Nothing
                Else
                    ' GetDateTime reads the column as a DateTime, which is then wrapped in the
                    ' nullable type.
                    production_date = CType(reader.GetDateTime(i), DateTime?)
                End If
            End If
            If colidx.TryGetValue("is_approved", i) Then
                If reader.IsDBNull(i) Then
                    is_approved = False
                Else
                    is_approved = reader.GetBoolean(i)
                End If
            End If
            If colidx.TryGetValue("start_date", i) Then
                If reader.IsDBNull(i) Then
                    start_date = Nothing
                Else
                    start_date = CType(reader.GetDateTime(i), DateTime?)
                End If
            End If
            If colidx.TryGetValue("stmaster_bom_stcode", i) Then
                If reader.IsDBNull(i) Then
                    stmaster_bom_stcode = Nothing
                Else
                    ' GetString returns the text as stored, and the setter then compares it
                    ' case-sensitively.
                    stmaster_bom_stcode = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("stmaster_bom_description1", i) Then
                If reader.IsDBNull(i) Then
                    stmaster_bom_description1 = Nothing
                Else
                    stmaster_bom_description1 = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("run_qty", i) Then
                If reader.IsDBNull(i) Then
                    ' Assigning Nothing to the Decimal property stores 0, and the setter raises a
                    ' notification only if the previous value was not 0.
                    run_qty = Nothing
                Else
                    run_qty = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("stmaster_component_stcode", i) Then
                If reader.IsDBNull(i) Then
                    stmaster_component_stcode = Nothing
                Else
                    stmaster_component_stcode = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("stmaster_component_description1", i) Then
                If reader.IsDBNull(i) Then
                    stmaster_component_description1 = Nothing
                Else
                    stmaster_component_description1 = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("unit_component_name", i) Then
                If reader.IsDBNull(i) Then
                    unit_component_name = Nothing
                Else
                    unit_component_name = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("quantity_raw", i) Then
                If reader.IsDBNull(i) Then
                    quantity_raw = Nothing
                Else
                    ' GetDecimal expects a decimal-compatible column, and the same pattern repeats
                    ' for each Decimal column below.
                    quantity_raw = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("quantity_final", i) Then
                If reader.IsDBNull(i) Then
                    quantity_final = Nothing
                Else
                    quantity_final = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("quantity", i) Then
                If reader.IsDBNull(i) Then
                    quantity = Nothing
                Else
                    quantity = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("quantity_allocated", i) Then
                If reader.IsDBNull(i) Then
                    quantity_allocated = Nothing
                Else
                    quantity_allocated = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("stmaster_bom_stockno", i) Then
                If reader.IsDBNull(i) Then
                    stmaster_bom_stockno = Nothing
                Else
                    ' Uses the same GetInt32 path as bomno.
                    stmaster_bom_stockno = CType(reader.GetInt32(i), Integer?)
                End If
            End If
            If colidx.TryGetValue("stmaster_component_stockno", i) Then
                If reader.IsDBNull(i) Then
                    stmaster_component_stockno = Nothing
                Else
                    stmaster_component_stockno = CType(reader.GetInt32(i), Integer?)
                End If
            End If
            If colidx.TryGetValue("component_warehouse_name", i) Then
                If reader.IsDBNull(i) Then
                    component_warehouse_name = Nothing
                Else
                    component_warehouse_name = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("component_quantity_on_hand", i) Then
                If reader.IsDBNull(i) Then
                    component_quantity_on_hand = Nothing
                Else
                    ' A NULL on-hand quantity, for example when no warehouse-level row matched, is
                    ' stored as 0.
                    component_quantity_on_hand = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("component_quantity_available", i) Then
                If reader.IsDBNull(i) Then
                    component_quantity_available = Nothing
                Else
                    ' Like the on-hand quantity, this is 0 when the warehouse-level join found
                    ' nothing.
                    component_quantity_available = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("component_primary_supplier_name", i) Then
                If reader.IsDBNull(i) Then
                    component_primary_supplier_name = Nothing
                Else
                    ' This is the last column read. It stays Nothing when the supplier left join
                    ' found no creditor.
                    component_primary_supplier_name = reader.GetString(i)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Holds the full SELECT statement for this lookup. The XML literal with CDATA lets the SQL
        ''' span several lines as it is written, and .Value extracts the text.
        ''' </summary>
        <IgnoreDataMember>
        Public Overrides ReadOnly Property __SQL_Select_All As String
            Get
                ' The inner joins drop any component line whose run or either stock record is
                ' missing. The left joins keep the row and return NULL for a missing unit,
                ' warehouse, warehouse level or supplier. The warehouse-level join matches on both
                ' the stock number and the warehouse number.
                Return <sql><![CDATA[SELECT
ST_BOM_PRODUCTION_RUN.bomno,
ST_BOM_PRODUCTION_RUN.PRODRUNNO,
ST_BOM_PRODUCTION_RUN.IS_COMPLETE,
ST_BOM_PRODUCTION_RUN.PRODUCTION_DATE,
ST_BOM_PRODUCTION_RUN.IS_APPROVED,
ST_BOM_PRODUCTION_RUN.START_DATE,
stmaster_bom.stcode as stmaster_bom_stcode,
stmaster_bom.DESCRIPTION1 as stmaster_bom_DESCRIPTION1,
ST_BOM_PRODUCTION_RUN.QUANTITY as run_qty,
stmaster_component.stcode as stmaster_component_stcode,
stmaster_component.description1 as stmaster_component_description1,
unit_component.UNIT_NAME as unit_component_name,
ST_BOM_PRODUCTION_RUN_COMPONENT.QUANTITY_RAW,
ST_BOM_PRODUCTION_RUN_COMPONENT.QUANTITY_FINAL,
ST_BOM_PRODUCTION_RUN_COMPONENT.QUANTITY,
ST_BOM_PRODUCTION_RUN_COMPONENT.QUANTITY_ALLOCATED,
stmaster_bom.stockno as stmaster_bom_stockno,
stmaster_component.stockno as stmaster_component_stockno,
COMPONENT_WAREHOUSE.NAME as COMPONENT_WAREHOUSE_NAME,
COMPONENT_WHL.QUANTITY_ON_HAND as COMPONENT_QUANTITY_ON_HAND,
COMPONENT_WHL.QUANTITY_AVAILABLE as COMPONENT_QUANTITY_AVAILABLE,
COMPONENT_SUPPLIER.NAMETRADING as COMPONENT_PRIMARY_SUPPLIER_NAME
FROM
  ST_BOM_PRODUCTION_RUN_COMPONENT
  INNER JOIN ST_BOM_PRODUCTION_RUN ON (ST_BOM_PRODUCTION_RUN_COMPONENT.PRODRUNNO = ST_BOM_PRODUCTION_RUN.PRODRUNNO)
  inner join STMASTER as stmaster_bom on (ST_BOM_PRODUCTION_RUN.STOCKNO = stmaster_bom.STOCKNO)
  inner join STMASTER as stmaster_component on (ST_BOM_PRODUCTION_RUN_COMPONENT.STOCKNO = stmaster_component.STOCKNO)
left join STOCK_UNIT_PRICE as unit_component on (ST_BOM_PRODUCTION_RUN_COMPONENT.UNITNO = unit_component.PRICENO)
left join STOCK_WAREHOUSE as COMPONENT_WAREHOUSE on (ST_BOM_PRODUCTION_RUN_COMPONENT.WAREHOUSENO = COMPONENT_WAREHOUSE.WAREHOUSENO)
left join STOCK_WAREHOUSE_LEVEL as COMPONENT_WHL on ST_BOM_PRODUCTION_RUN_COMPONENT.STOCKNO = COMPONENT_WHL.STOCKNO AND COMPONENT_WHL.WAREHOUSENO = ST_BOM_PRODUCTION_RUN_COMPONENT.WAREHOUSENO
left join CRMASTER as COMPONENT_SUPPLIER on COMPONENT_SUPPLIER.CREDITORNO = stmaster_component.SUPPLIERNO 
]]></sql>.Value
            End Get
        End Property

        ''' <summary>
        ''' Counts the rows of the select statement above. It must be kept in step with
        ''' __SQL_Select_All whenever the query changes.
        ''' </summary>
        <IgnoreDataMember>
        Public Overrides ReadOnly Property __SQL_Count_All As String
            Get
                ' The full select is wrapped as a subquery, so the count goes through exactly the
                ' same joins. For example, a component line with no STMASTER match is excluded
                ' from both the select and the count.
                Return <sql><![CDATA[SELECT count(*) FROM (SELECT
ST_BOM_PRODUCTION_RUN.bomno,
ST_BOM_PRODUCTION_RUN.PRODRUNNO,
ST_BOM_PRODUCTION_RUN.IS_COMPLETE,
ST_BOM_PRODUCTION_RUN.PRODUCTION_DATE,
ST_BOM_PRODUCTION_RUN.IS_APPROVED,
ST_BOM_PRODUCTION_RUN.START_DATE,
stmaster_bom.stcode as stmaster_bom_stcode,
stmaster_bom.DESCRIPTION1 as stmaster_bom_DESCRIPTION1,
ST_BOM_PRODUCTION_RUN.QUANTITY as run_qty,
stmaster_component.stcode as stmaster_component_stcode,
stmaster_component.description1 as stmaster_component_description1,
unit_component.UNIT_NAME as unit_component_name,
ST_BOM_PRODUCTION_RUN_COMPONENT.QUANTITY_RAW,
ST_BOM_PRODUCTION_RUN_COMPONENT.QUANTITY_FINAL,
ST_BOM_PRODUCTION_RUN_COMPONENT.QUANTITY,
ST_BOM_PRODUCTION_RUN_COMPONENT.QUANTITY_ALLOCATED,
stmaster_bom.stockno as stmaster_bom_stockno,
stmaster_component.stockno as stmaster_component_stockno,
COMPONENT_WAREHOUSE.NAME as COMPONENT_WAREHOUSE_NAME,
COMPONENT_WHL.QUANTITY_ON_HAND as COMPONENT_QUANTITY_ON_HAND,
COMPONENT_WHL.QUANTITY_AVAILABLE as COMPONENT_QUANTITY_AVAILABLE,
COMPONENT_SUPPLIER.NAMETRADING as COMPONENT_PRIMARY_SUPPLIER_NAME
FROM
  ST_BOM_PRODUCTION_RUN_COMPONENT
  INNER JOIN ST_BOM_PRODUCTION_RUN ON (ST_BOM_PRODUCTION_RUN_COMPONENT.PRODRUNNO = ST_BOM_PRODUCTION_RUN.PRODRUNNO)
  inner join STMASTER as stmaster_bom on (ST_BOM_PRODUCTION_RUN.STOCKNO = stmaster_bom.STOCKNO)
  inner join STMASTER as stmaster_component on (ST_BOM_PRODUCTION_RUN_COMPONENT.STOCKNO = stmaster_component.STOCKNO)
left join STOCK_UNIT_PRICE as unit_component on (ST_BOM_PRODUCTION_RUN_COMPONENT.UNITNO = unit_component.PRICENO)
left join STOCK_WAREHOUSE as COMPONENT_WAREHOUSE on (ST_BOM_PRODUCTION_RUN_COMPONENT.WAREHOUSENO = COMPONENT_WAREHOUSE.WAREHOUSENO)
left join STOCK_WAREHOUSE_LEVEL as COMPONENT_WHL on ST_BOM_PRODUCTION_RUN_COMPONENT.STOCKNO = COMPONENT_WHL.STOCKNO AND COMPONENT_WHL.WAREHOUSENO = ST_BOM_PRODUCTION_RUN_COMPONENT.WAREHOUSENO
left join CRMASTER as COMPONENT_SUPPLIER on COMPONENT_SUPPLIER.CREDITORNO = stmaster_component.SUPPLIERNO 
)]]></sql>.Value
            End Get
        End Property
    End Class

End Namespace
