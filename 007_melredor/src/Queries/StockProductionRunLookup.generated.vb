' Holds one row of a production-run lookup query as an object whose typed properties call
' PropertyHasChanged only when the stored value really changes. Rows are loaded in two ways,
' _FromSQLReader through a column-name-to-ordinal map or _FromDictionary from a name-keyed
' dictionary, and both write the backing fields directly, so loading never raises change notices.
' _ToDictionary writes the same 24 names back out, which lets a dictionary taken from one instance
' fill another. The table and primary-key overrides return Nothing, so the type has no key of its
' own. The __SQL_Select_All and __SQL_Count_All overrides of this partial class supply the query
' text.
Namespace Queries
Partial Public Class stock_production_run_lookup
    Inherits DDBaseGeneric(Of stock_production_run_lookup)

    ''' <summary>
    ''' Returns a fixed literal that no other member here reads. IgnoreDataMember keeps it out of
    ''' data-contract serialization, so it never shows up next to the column properties.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember>
    Public ReadOnly Property __qhash As String
        Get
            Return "25df281d10bf162fd1dfda65d2885116a081dcda"
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing because the row comes from a multi-table query rather than a single table.
    ''' Base-class code that needs a table name gets none from this type.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember>
    Public Overrides ReadOnly Property __table As String
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' The getter always returns Nothing and the setter discards whatever it is given. Assigning a
    ''' key to an instance therefore has no effect, and reading it back still gives Nothing.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember>
    Public Overrides Property __primarykey As Object
        Get
            Return Nothing
        End Get
        Set(ByVal value As Object)
        End Set
    End Property

    <Runtime.Serialization.IgnoreDataMember>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return ""
        End Get
    End Property

#Region "Properties dbtype=integer"
    ''' <summary>
    ''' integer
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property prodrunno As Integer?
        Get
            Return _prodrunno
        End Get
        Set(ByVal Value As Integer?)
            ' The setter stores the value and calls PropertyHasChanged only on a real change.
            ' Setting 7 and then 7 again raises the notice once. Setting Nothing when the field
            ' already holds Nothing raises nothing. Going from 7 to Nothing, or from Nothing to 7,
            ' does raise it. The other nullable and string properties below follow the same rule.
            Dim prop_changed As Boolean = False
            If Value Is Nothing Then
                If _prodrunno IsNot Nothing Then
                    prop_changed = True
                End If
            Else
                ' Value has a value on this branch, so Equals compares the boxed old field. If
                ' _prodrunno is Nothing the comparison is False and the change is recorded, with
                ' no null dereference.
                If Not Value.Equals(_prodrunno) Then
                    prop_changed = True
                End If
            End If
            If prop_changed Then
                _prodrunno = Value
                PropertyHasChanged("prodrunno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Backing field. _FromDictionary and _FromSQLReader write it directly, so loaded values bypass
    ''' the change check above.
    ''' </summary>
    Private _prodrunno As Integer?

#End Region

#Region "Properties dbtype=integer"
    ''' <summary>
    ''' integer
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property bomno As Integer?
        Get
            Return _bomno
        End Get
        Set(ByVal Value As Integer?)
            ' Same change test as prodrunno. 12 to 12 is silent, and 12 to 13 or 12 to Nothing
            ' raises PropertyHasChanged("bomno").
            Dim prop_changed As Boolean = False
            If Value Is Nothing Then
                If _bomno IsNot Nothing Then
                    prop_changed = True
                End If
            Else
                If Not Value.Equals(_bomno) Then
                    prop_changed = True
                End If
            End If
            If prop_changed Then
                _bomno = Value
                PropertyHasChanged("bomno")
            End If
        End Set
    End Property
    Private _bomno As Integer?

#End Region

#Region "Properties dbtype=integer"
    ''' <summary>
    ''' integer
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property stockno As Integer?
        Get
            Return _stockno
        End Get
        Set(ByVal Value As Integer?)
            ' A change of stock number is reported only when the value actually differs, so
            ' re-binding the same stockno does not mark the row as changed.
            Dim prop_changed As Boolean = False
            If Value Is Nothing Then
                If _stockno IsNot Nothing Then
                    prop_changed = True
                End If
            Else
                If Not Value.Equals(_stockno) Then
                    prop_changed = True
                End If
            End If
            If prop_changed Then
                _stockno = Value
                PropertyHasChanged("stockno")
            End If
        End Set
    End Property
    Private _stockno As Integer?

#End Region

#Region "Properties dbtype=double (not in database) interpreted as type=decimal"
    ''' <summary>
    ''' double
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property quantity As Decimal
        Get
            Return _quantity
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal cannot be Nothing, so a plain inequality is enough here. The region header
            ' records that the source type is double, and the value is carried as Decimal so 1.1
            ' is kept exactly rather than as a binary fraction.
            Dim prop_changed As Boolean = False
            If _quantity <> Value Then
                prop_changed = True
            End If
            If prop_changed Then
                _quantity = Value
                PropertyHasChanged("quantity")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Defaults to 0 until a load or an assignment sets it. A database NULL also ends up as 0.
    ''' </summary>
    Private _quantity As Decimal

#End Region

#Region "Properties dbtype=date"
    ''' <summary>
    ''' date
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property production_date As Date?
        Get
            Return _production_date
        End Get
        Set(ByVal Value As Date?)
            ' Date values compare by their tick count. Two dates holding the same instant but a
            ' different Kind count as equal, so no notice is raised.
            Dim prop_changed As Boolean = False
            If Value Is Nothing Then
                If _production_date IsNot Nothing Then
                    prop_changed = True
                End If
            Else
                If Not Value.Equals(_production_date) Then
                    prop_changed = True
                End If
            End If
            If prop_changed Then
                _production_date = Value
                PropertyHasChanged("production_date")
            End If
        End Set
    End Property
    Private _production_date As Date?

#End Region

#Region "Properties dbtype=string (not in database) interpreted as type=string"
    ''' <summary>
    ''' string
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property description1 As String
        Get
            Return _description1
        End Get
        Set(ByVal Value As String)
            ' String.Equals is ordinal and case-sensitive. Changing "abc" to "ABC" counts as a
            ' change and raises the notice, while assigning an identical string does not.
            Dim prop_changed As Boolean = False
            If Value Is Nothing Then
                If _description1 IsNot Nothing Then
                    prop_changed = True
                End If
            Else
                If Not Value.Equals(_description1) Then
                    prop_changed = True
                End If
            End If
            If prop_changed Then
                _description1 = Value
                PropertyHasChanged("description1")
            End If
        End Set
    End Property
    Private _description1 As String

#End Region

#Region "Properties dbtype=string (not in database) interpreted as type=string"
    ''' <summary>
    ''' string
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property stcode As String
        Get
            Return _stcode
        End Get
        Set(ByVal Value As String)
            Dim prop_changed As Boolean = False
            If Value Is Nothing Then
                If _stcode IsNot Nothing Then
                    prop_changed = True
                End If
            Else
                If Not Value.Equals(_stcode) Then
                    prop_changed = True
                End If
            End If
            If prop_changed Then
                _stcode = Value
                PropertyHasChanged("stcode")
            End If
        End Set
    End Property
    Private _stcode As String

#End Region

#Region "Properties dbtype=boolean (not in database) interpreted as type=boolean"
    ''' <summary>
    ''' boolean
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property is_complete As Boolean
        Get
            Return _is_complete
        End Get
        Set(ByVal Value As Boolean)
            ' Booleans use a plain inequality. Only a flip from False to True or back calls
            ' PropertyHasChanged("is_complete").
            Dim prop_changed As Boolean = False
            If _is_complete <> Value Then
                prop_changed = True
            End If
            If prop_changed Then
                _is_complete = Value
                PropertyHasChanged("is_complete")
            End If
        End Set
    End Property
    Private _is_complete As Boolean

#End Region

#Region "Properties dbtype=integer"
    ''' <summary>
    ''' integer
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property auditno As Integer?
        Get
            Return _auditno
        End Get
        Set(ByVal Value As Integer?)
            Dim prop_changed As Boolean = False
            If Value Is Nothing Then
                If _auditno IsNot Nothing Then
                    prop_changed = True
                End If
            Else
                ' Same nullable test as the other integer columns. A new audit number is stored
                ' only when it differs from the current one.
                If Not Value.Equals(_auditno) Then
                    prop_changed = True
                End If
            End If
            If prop_changed Then
                _auditno = Value
                PropertyHasChanged("auditno")
            End If
        End Set
    End Property
    Private _auditno As Integer?

#End Region

#Region "Properties dbtype=string (not in database) interpreted as type=string"
    ''' <summary>
    ''' string
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property empcode As String
        Get
            Return _empcode
        End Get
        Set(ByVal Value As String)
            Dim prop_changed As Boolean = False
            If Value Is Nothing Then
                If _empcode IsNot Nothing Then
                    prop_changed = True
                End If
            Else
                If Not Value.Equals(_empcode) Then
                    prop_changed = True
                End If
            End If
            If prop_changed Then
                _empcode = Value
                PropertyHasChanged("empcode")
            End If
        End Set
    End Property
    Private _empcode As String

#End Region

#Region "Properties dbtype=date"
    ''' <summary>
    ''' date
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property start_date As Date?
        Get
            Return _start_date
        End Get
        Set(ByVal Value As Date?)
            ' start_date uses the same nullable date comparison as production_date, so clearing a
            ' set date to Nothing is reported and re-clearing it is not.
            Dim prop_changed As Boolean = False
            If Value Is Nothing Then
                If _start_date IsNot Nothing Then
                    prop_changed = True
                End If
            Else
                If Not Value.Equals(_start_date) Then
                    prop_changed = True
                End If
            End If
            If prop_changed Then
                _start_date = Value
                PropertyHasChanged("start_date")
            End If
        End Set
    End Property
    Private _start_date As Date?

#End Region

#Region "Properties dbtype=boolean (not in database) interpreted as type=boolean"
    ''' <summary>
    ''' boolean
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property stock_needed As Boolean
        Get
            Return _stock_needed
        End Get
        Set(ByVal Value As Boolean)
            ' This flag and the three after it are computed columns that the query always selects
            ' as 0. Setting them in code is what makes them True, and each flip is reported
            ' through PropertyHasChanged.
            Dim prop_changed As Boolean = False
            If _stock_needed <> Value Then
                prop_changed = True
            End If
            If prop_changed Then
                _stock_needed = Value
                PropertyHasChanged("stock_needed")
            End If
        End Set
    End Property
    Private _stock_needed As Boolean

#End Region

#Region "Properties dbtype=boolean (not in database) interpreted as type=boolean"
    ''' <summary>
    ''' boolean
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property transfer_needed As Boolean
        Get
            Return _transfer_needed
        End Get
        Set(ByVal Value As Boolean)
            Dim prop_changed As Boolean = False
            If _transfer_needed <> Value Then
                prop_changed = True
            End If
            If prop_changed Then
                _transfer_needed = Value
                PropertyHasChanged("transfer_needed")
            End If
        End Set
    End Property
    Private _transfer_needed As Boolean

#End Region

#Region "Properties dbtype=boolean (not in database) interpreted as type=boolean"
    ''' <summary>
    ''' boolean
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property allocation_needed As Boolean
        Get
            Return _allocation_needed
        End Get
        Set(ByVal Value As Boolean)
            Dim prop_changed As Boolean = False
            If _allocation_needed <> Value Then
                prop_changed = True
            End If
            If prop_changed Then
                _allocation_needed = Value
                PropertyHasChanged("allocation_needed")
            End If
        End Set
    End Property
    Private _allocation_needed As Boolean

#End Region

#Region "Properties dbtype=boolean (not in database) interpreted as type=boolean"
    ''' <summary>
    ''' boolean
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property production_ready As Boolean
        Get
            Return _production_ready
        End Get
        Set(ByVal Value As Boolean)
            Dim prop_changed As Boolean = False
            If _production_ready <> Value Then
                prop_changed = True
            End If
            If prop_changed Then
                _production_ready = Value
                PropertyHasChanged("production_ready")
            End If
        End Set
    End Property
    Private _production_ready As Boolean

#End Region

#Region "Properties dbtype=boolean"
    ''' <summary>
    ''' boolean
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property is_approved As Boolean
        Get
            Return _is_approved
        End Get
        Set(ByVal Value As Boolean)
            Dim prop_changed As Boolean = False
            ' Boolean inequality check. An approval toggled on and then back off raises two
            ' notices, one for each change.
            If _is_approved <> Value Then
                prop_changed = True
            End If
            If prop_changed Then
                _is_approved = Value
                PropertyHasChanged("is_approved")
            End If
        End Set
    End Property
    Private _is_approved As Boolean

#End Region

#Region "Properties dbtype=string (not in database) interpreted as type=string"
    ''' <summary>
    ''' string
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property warehouse_name As String
        Get
            Return _warehouse_name
        End Get
        Set(ByVal Value As String)
            Dim prop_changed As Boolean = False
            If Value Is Nothing Then
                If _warehouse_name IsNot Nothing Then
                    prop_changed = True
                End If
            Else
                If Not Value.Equals(_warehouse_name) Then
                    prop_changed = True
                End If
            End If
            If prop_changed Then
                _warehouse_name = Value
                PropertyHasChanged("warehouse_name")
            End If
        End Set
    End Property
    Private _warehouse_name As String

#End Region

#Region "Properties dbtype=string (not in database) interpreted as type=string"
    ''' <summary>
    ''' string
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property description_note As String
        Get
            Return _description_note
        End Get
        Set(ByVal Value As String)
            Dim prop_changed As Boolean = False
            If Value Is Nothing Then
                If _description_note IsNot Nothing Then
                    prop_changed = True
                End If
            Else
                If Not Value.Equals(_description_note) Then
                    prop_changed = True
                End If
            End If
            If prop_changed Then
                _description_note = Value
                PropertyHasChanged("description_note")
            End If
        End Set
    End Property
    Private _description_note As String

#End Region

#Region "Properties dbtype=string (not in database) interpreted as type=string"
    ''' <summary>
    ''' string
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property project_name As String
        Get
            Return _project_name
        End Get
        Set(ByVal Value As String)
            Dim prop_changed As Boolean = False
            If Value Is Nothing Then
                If _project_name IsNot Nothing Then
                    prop_changed = True
                End If
            Else
                If Not Value.Equals(_project_name) Then
                    prop_changed = True
                End If
            End If
            If prop_changed Then
                _project_name = Value
                PropertyHasChanged("project_name")
            End If
        End Set
    End Property
    Private _project_name As String

#End Region

#Region "Properties dbtype=boolean (not in database) interpreted as type=boolean"
    ''' <summary>
    ''' boolean
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property selected As Boolean
        Get
            Return _selected
        End Get
        Set(ByVal Value As Boolean)
            Dim prop_changed As Boolean = False
            ' selected is not backed by stored data, because the query always returns 0 for it.
            ' Toggling it still goes through the same change notification as real columns.
            If _selected <> Value Then
                prop_changed = True
            End If
            If prop_changed Then
                _selected = Value
                PropertyHasChanged("selected")
            End If
        End Set
    End Property
    Private _selected As Boolean

#End Region

#Region "Properties dbtype=string (not in database) interpreted as type=string"
    ''' <summary>
    ''' string
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property approver_empcode As String
        Get
            Return _approver_empcode
        End Get
        Set(ByVal Value As String)
            Dim prop_changed As Boolean = False
            If Value Is Nothing Then
                If _approver_empcode IsNot Nothing Then
                    prop_changed = True
                End If
            Else
                If Not Value.Equals(_approver_empcode) Then
                    prop_changed = True
                End If
            End If
            If prop_changed Then
                _approver_empcode = Value
                PropertyHasChanged("approver_empcode")
            End If
        End Set
    End Property
    Private _approver_empcode As String

#End Region

#Region "Properties dbtype=date"
    ''' <summary>
    ''' date
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property approved_date As Date?
        Get
            Return _approved_date
        End Get
        Set(ByVal Value As Date?)
            Dim prop_changed As Boolean = False
            If Value Is Nothing Then
                If _approved_date IsNot Nothing Then
                    prop_changed = True
                End If
            Else
                ' approved_date is Nothing whenever the run has no approval date. Setting a date
                ' on such a row is always reported as a change.
                If Not Value.Equals(_approved_date) Then
                    prop_changed = True
                End If
            End If
            If prop_changed Then
                _approved_date = Value
                PropertyHasChanged("approved_date")
            End If
        End Set
    End Property
    Private _approved_date As Date?

#End Region

#Region "Properties dbtype=boolean (not in database) interpreted as type=boolean"
    ''' <summary>
    ''' boolean
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property is_breakup As Boolean
        Get
            Return _is_breakup
        End Get
        Set(ByVal Value As Boolean)
            Dim prop_changed As Boolean = False
            ' is_breakup comes from the query as 0 or 1 and is held as a Boolean. Changing it here
            ' raises the notice like the other flags.
            If _is_breakup <> Value Then
                prop_changed = True
            End If
            If prop_changed Then
                _is_breakup = Value
                PropertyHasChanged("is_breakup")
            End If
        End Set
    End Property
    Private _is_breakup As Boolean

#End Region

#Region "Properties dbtype=string (not in database) interpreted as type=string"
    ''' <summary>
    ''' string
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property associated_salesorders As String
        Get
            Return _associated_salesorders
        End Get
        Set(ByVal Value As String)
            Dim prop_changed As Boolean = False
            If Value Is Nothing Then
                If _associated_salesorders IsNot Nothing Then
                    prop_changed = True
                End If
            Else
                ' Holds the joined list of sales order numbers as one string. Any textual
                ' difference, including a different order, counts as a change.
                If Not Value.Equals(_associated_salesorders) Then
                    prop_changed = True
                End If
            End If
            If prop_changed Then
                _associated_salesorders = Value
                PropertyHasChanged("associated_salesorders")
            End If
        End Set
    End Property
    Private _associated_salesorders As String

#End Region


    ' Return a dictionary with name of fields and their type
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' The initial capacity of 24 matches the number of entries added, so the dictionary never
        ' has to grow while it is filled.
        Dim pDict = New Dictionary(Of String, Type)(24)
        pDict("prodrunno") = GetType(Integer?)
        pDict("bomno") = GetType(Integer?)
        pDict("stockno") = GetType(Integer?)
        pDict("quantity") = GetType(Decimal)
        pDict("production_date") = GetType(Date?)
        pDict("description1") = GetType(String)
        pDict("stcode") = GetType(String)
        pDict("is_complete") = GetType(Boolean)
        pDict("auditno") = GetType(Integer?)
        pDict("empcode") = GetType(String)
        pDict("start_date") = GetType(Date?)
        pDict("stock_needed") = GetType(Boolean)
        pDict("transfer_needed") = GetType(Boolean)
        pDict("allocation_needed") = GetType(Boolean)
        pDict("production_ready") = GetType(Boolean)
        pDict("is_approved") = GetType(Boolean)
        pDict("warehouse_name") = GetType(String)
        pDict("description_note") = GetType(String)
        pDict("project_name") = GetType(String)
        pDict("selected") = GetType(Boolean)
        pDict("approver_empcode") = GetType(String)
        pDict("approved_date") = GetType(Date?)
        pDict("is_breakup") = GetType(Boolean)
        pDict("associated_salesorders") = GetType(String)
        Return pDict
    End Function


    ''' <summary>
    ''' Fills backing fields from a name-keyed dictionary without going through the setters, so no
    ''' PropertyHasChanged calls are made. A key that is absent leaves its field as it was, which
    ''' means a partial dictionary updates only the named columns. DBNull.Value and Nothing both
    ''' clear nullable fields.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' Shared out-parameter for every TryGetValue below. Each lookup overwrites it, so a value
        ' left over from one key never leaks into the next.
        Dim val As Object = Nothing
        ' These typed Nothing locals make both branches of each If(...) below an Integer? or
        ' Date?. A Nothing entry therefore leaves the field empty instead of turning into 0 or a
        ' default date.
        Dim NullInt As Integer? = Nothing
        Dim NullDateTime As Date? = Nothing

        ' A key that holds DBNull.Value clears the field. A key that holds a value must already be
        ' a boxed Integer.
        If dict.TryGetValue("prodrunno", val) Then
            If val Is DBNull.Value Then
                _prodrunno = Nothing
            Else
                ' DirectCast unboxes, so the value must be a boxed Integer. A boxed Long or a
                ' string such as "5" throws InvalidCastException instead of being converted.
                _prodrunno = If(val Is Nothing, NullInt, DirectCast(val, Integer?))
            End If
        End If

        If dict.TryGetValue("bomno", val) Then
            If val Is DBNull.Value Then
                _bomno = Nothing
            Else
                _bomno = If(val Is Nothing, NullInt, DirectCast(val, Integer?))
            End If
        End If

        If dict.TryGetValue("stockno", val) Then
            If val Is DBNull.Value Then
                _stockno = Nothing
            Else
                _stockno = If(val Is Nothing, NullInt, DirectCast(val, Integer?))
            End If
        End If

        If dict.TryGetValue("quantity", val) Then
            If val Is DBNull.Value Then
                ' Assigning Nothing to a Decimal stores 0, so a DBNull quantity loads as 0 and
                ' cannot be told apart from a real zero.
                _quantity = Nothing
            Else
                ' CDec converts rather than unboxes. A Double 2.5, an Integer 3 or a numeric
                ' string are all accepted, with strings parsed using the current culture.
                _quantity = CDec(val)
            End If
        End If

        If dict.TryGetValue("production_date", val) Then
            If val Is DBNull.Value Then
                _production_date = Nothing
            Else
                ' Like the integer columns, this needs a boxed Date. A date held as text throws
                ' instead of being parsed.
                _production_date = If(val Is Nothing, NullDateTime, DirectCast(val, Date?))
            End If
        End If

        If dict.TryGetValue("description1", val) Then
            If val Is DBNull.Value Then
                _description1 = Nothing
            Else
                ' CStr accepts any convertible value. A number stored under this key becomes its
                ' string form, for example 42 becomes "42".
                _description1 = CStr(val)
            End If
        End If

        If dict.TryGetValue("stcode", val) Then
            If val Is DBNull.Value Then
                _stcode = Nothing
            Else
                _stcode = CStr(val)
            End If
        End If

        If dict.TryGetValue("is_complete", val) Then
            If val Is DBNull.Value Then
                ' Nothing assigned to a Boolean is False. A DBNull flag therefore loads as False.
                _is_complete = Nothing
            Else
                ' CBool converts numbers and strings. 0 gives False, any other number gives True,
                ' and "True" or "False" are parsed, so the 0/1 values the query returns load
                ' correctly.
                _is_complete = CBool(val)
            End If
        End If

        If dict.TryGetValue("auditno", val) Then
            If val Is DBNull.Value Then
                _auditno = Nothing
            Else
                _auditno = If(val Is Nothing, NullInt, DirectCast(val, Integer?))
            End If
        End If

        If dict.TryGetValue("empcode", val) Then
            If val Is DBNull.Value Then
                _empcode = Nothing
            Else
                _empcode = CStr(val)
            End If
        End If

        If dict.TryGetValue("start_date", val) Then
            If val Is DBNull.Value Then
                _start_date = Nothing
            Else
                _start_date = If(val Is Nothing, NullDateTime, DirectCast(val, Date?))
            End If
        End If

        If dict.TryGetValue("stock_needed", val) Then
            If val Is DBNull.Value Then
                _stock_needed = Nothing
            Else
                _stock_needed = CBool(val)
            End If
        End If

        If dict.TryGetValue("transfer_needed", val) Then
            If val Is DBNull.Value Then
                _transfer_needed = Nothing
            Else
                _transfer_needed = CBool(val)
            End If
        End If

        If dict.TryGetValue("allocation_needed", val) Then
            If val Is DBNull.Value Then
                _allocation_needed = Nothing
            Else
                _allocation_needed = CBool(val)
            End If
        End If

        If dict.TryGetValue("production_ready", val) Then
            If val Is DBNull.Value Then
                _production_ready = Nothing
            Else
                _production_ready = CBool(val)
            End If
        End If

        If dict.TryGetValue("is_approved", val) Then
            If val Is DBNull.Value Then
                _is_approved = Nothing
            Else
                _is_approved = CBool(val)
            End If
        End If

        If dict.TryGetValue("warehouse_name", val) Then
            If val Is DBNull.Value Then
                _warehouse_name = Nothing
            Else
                _warehouse_name = CStr(val)
            End If
        End If

        If dict.TryGetValue("description_note", val) Then
            If val Is DBNull.Value Then
                _description_note = Nothing
            Else
                _description_note = CStr(val)
            End If
        End If

        If dict.TryGetValue("project_name", val) Then
            If val Is DBNull.Value Then
                _project_name = Nothing
            Else
                _project_name = CStr(val)
            End If
        End If

        If dict.TryGetValue("selected", val) Then
            If val Is DBNull.Value Then
                _selected = Nothing
            Else
                _selected = CBool(val)
            End If
        End If

        If dict.TryGetValue("approver_empcode", val) Then
            If val Is DBNull.Value Then
                _approver_empcode = Nothing
            Else
                _approver_empcode = CStr(val)
            End If
        End If

        If dict.TryGetValue("approved_date", val) Then
            If val Is DBNull.Value Then
                _approved_date = Nothing
            Else
                ' approved_date follows the same nullable Date path, so unapproved rows keep
                ' Nothing.
                _approved_date = If(val Is Nothing, NullDateTime, DirectCast(val, Date?))
            End If
        End If

        If dict.TryGetValue("is_breakup", val) Then
            If val Is DBNull.Value Then
                _is_breakup = Nothing
            Else
                _is_breakup = CBool(val)
            End If
        End If

        If dict.TryGetValue("associated_salesorders", val) Then
            If val Is DBNull.Value Then
                ' The last column. After it the object holds every value the dictionary provided,
                ' and untouched fields keep their earlier contents.
                _associated_salesorders = Nothing
            Else
                _associated_salesorders = CStr(val)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Copies every backing field into a new dictionary under the same 24 keys that _FromDictionary
    ''' reads. Nullable fields without a value are boxed as Nothing, and values with one are boxed
    ''' as their underlying type. Passing the result straight to _FromDictionary on another instance
    ''' therefore restores each field, for example prodrunno 12 stays 12 and a missing start_date
    ''' stays Nothing.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim pdict = New Dictionary(Of String, Object)(24)
        ' Boxing an Integer? that has no value produces Nothing, not an empty nullable. The
        ' reverse path in _FromDictionary handles exactly that case.
        pdict("prodrunno") = _prodrunno
        pdict("bomno") = _bomno
        pdict("stockno") = _stockno
        pdict("quantity") = _quantity
        pdict("production_date") = _production_date
        pdict("description1") = _description1
        pdict("stcode") = _stcode
        pdict("is_complete") = _is_complete
        pdict("auditno") = _auditno
        pdict("empcode") = _empcode
        pdict("start_date") = _start_date
        pdict("stock_needed") = _stock_needed
        pdict("transfer_needed") = _transfer_needed
        pdict("allocation_needed") = _allocation_needed
        pdict("production_ready") = _production_ready
        pdict("is_approved") = _is_approved
        pdict("warehouse_name") = _warehouse_name
        pdict("description_note") = _description_note
        pdict("project_name") = _project_name
        pdict("selected") = _selected
        pdict("approver_empcode") = _approver_empcode
        pdict("approved_date") = _approved_date
        pdict("is_breakup") = _is_breakup
        pdict("associated_salesorders") = _associated_salesorders
        Return pdict
    End Function

    ''' <summary>
    ''' Reads the current row of a data reader. colidx maps lower-case property names to column
    ''' ordinals, so any name it lacks is skipped and that field keeps its earlier value. The reader
    ''' must already be positioned on a row. Fields are written directly, so loading raises no
    ''' change notices.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        ' Reused to hold the ordinal found for each column in turn. Every TryGetValue overwrites
        ' it before use.
        Dim i_ As Integer = 0
        If colidx.TryGetValue("prodrunno", i_) Then
            ' IsDBNull is checked first because the typed getters cannot return a null value. NULL
            ' prodrunno stays as Nothing rather than becoming 0.
            If reader.IsDBNull(i_) Then
                _prodrunno = Nothing
            Else
                ' GetInt32 expects the column to already be a 32-bit integer at the provider
                ' level. It performs no string or wider-type conversion.
                _prodrunno = reader.GetInt32(i_)
            End If
        End If
        If colidx.TryGetValue("bomno", i_) Then
            If reader.IsDBNull(i_) Then
                _bomno = Nothing
            Else
                _bomno = reader.GetInt32(i_)
            End If
        End If
        If colidx.TryGetValue("stockno", i_) Then
            If reader.IsDBNull(i_) Then
                _stockno = Nothing
            Else
                _stockno = reader.GetInt32(i_)
            End If
        End If
        If colidx.TryGetValue("quantity", i_) Then
            If reader.IsDBNull(i_) Then
                ' A NULL quantity becomes Decimal 0, because Nothing assigned to a non-nullable
                ' Decimal is its default value.
                _quantity = Nothing
            Else
                _quantity = reader.GetDecimal(i_)
            End If
        End If
        If colidx.TryGetValue("production_date", i_) Then
            If reader.IsDBNull(i_) Then
                _production_date = Nothing
            Else
                ' The date is read as a DateTime and wrapped into Date?. A NULL column leaves the
                ' field as Nothing via the branch above.
                _production_date = reader.GetDateTime(i_)
            End If
        End If
        If colidx.TryGetValue("description1", i_) Then
            If reader.IsDBNull(i_) Then
                _description1 = Nothing
            Else
                _description1 = reader.GetString(i_)
            End If
        End If
        If colidx.TryGetValue("stcode", i_) Then
            If reader.IsDBNull(i_) Then
                _stcode = Nothing
            Else
                _stcode = reader.GetString(i_)
            End If
        End If
        If colidx.TryGetValue("is_complete", i_) Then
            If reader.IsDBNull(i_) Then
                ' Nothing assigned to a Boolean gives False, so a NULL flag reads as not complete.
                _is_complete = Nothing
            Else
                _is_complete = reader.GetBoolean(i_)
            End If
        End If
        If colidx.TryGetValue("auditno", i_) Then
            If reader.IsDBNull(i_) Then
                _auditno = Nothing
            Else
                _auditno = reader.GetInt32(i_)
            End If
        End If
        If colidx.TryGetValue("empcode", i_) Then
            If reader.IsDBNull(i_) Then
                _empcode = Nothing
            Else
                _empcode = reader.GetString(i_)
            End If
        End If
        If colidx.TryGetValue("start_date", i_) Then
            If reader.IsDBNull(i_) Then
                _start_date = Nothing
            Else
                _start_date = reader.GetDateTime(i_)
            End If
        End If
        If colidx.TryGetValue("stock_needed", i_) Then
            If reader.IsDBNull(i_) Then
                ' The query always selects 0 here, so after a load this flag starts as False until
                ' code sets it.
                _stock_needed = Nothing
            Else
                _stock_needed = reader.GetBoolean(i_)
            End If
        End If
        If colidx.TryGetValue("transfer_needed", i_) Then
            If reader.IsDBNull(i_) Then
                _transfer_needed = Nothing
            Else
                _transfer_needed = reader.GetBoolean(i_)
            End If
        End If
        If colidx.TryGetValue("allocation_needed", i_) Then
            If reader.IsDBNull(i_) Then
                _allocation_needed = Nothing
            Else
                _allocation_needed = reader.GetBoolean(i_)
            End If
        End If
        If colidx.TryGetValue("production_ready", i_) Then
            If reader.IsDBNull(i_) Then
                _production_ready = Nothing
            Else
                _production_ready = reader.GetBoolean(i_)
            End If
        End If
        If colidx.TryGetValue("is_approved", i_) Then
            If reader.IsDBNull(i_) Then
                _is_approved = Nothing
            Else
                _is_approved = reader.GetBoolean(i_)
            End If
        End If
        If colidx.TryGetValue("warehouse_name", i_) Then
            If reader.IsDBNull(i_) Then
                _warehouse_name = Nothing
            Else
                _warehouse_name = reader.GetString(i_)
            End If
        End If
        If colidx.TryGetValue("description_note", i_) Then
            If reader.IsDBNull(i_) Then
                _description_note = Nothing
            Else
                _description_note = reader.GetString(i_)
            End If
        End If
        If colidx.TryGetValue("project_name", i_) Then
            If reader.IsDBNull(i_) Then
                _project_name = Nothing
            Else
                _project_name = reader.GetString(i_)
            End If
        End If
        If colidx.TryGetValue("selected", i_) Then
            If reader.IsDBNull(i_) Then
                _selected = Nothing
            Else
                _selected = reader.GetBoolean(i_)
            End If
        End If
        If colidx.TryGetValue("approver_empcode", i_) Then
            If reader.IsDBNull(i_) Then
                _approver_empcode = Nothing
            Else
                _approver_empcode = reader.GetString(i_)
            End If
        End If
        If colidx.TryGetValue("approved_date", i_) Then
            If reader.IsDBNull(i_) Then
                _approved_date = Nothing
            Else
                _approved_date = reader.GetDateTime(i_)
            End If
        End If
        If colidx.TryGetValue("is_breakup", i_) Then
            If reader.IsDBNull(i_) Then
                ' NULL is not expected here, because the query always yields 0 or 1 for this
                ' column, but it would still read as False.
                _is_breakup = Nothing
            Else
                _is_breakup = reader.GetBoolean(i_)
            End If
        End If
        If colidx.TryGetValue("associated_salesorders", i_) Then
            If reader.IsDBNull(i_) Then
                _associated_salesorders = Nothing
            Else
                ' The aggregated sales order list. A run with no linked orders gives NULL, and the
                ' field stays Nothing.
                _associated_salesorders = reader.GetString(i_)
            End If
        End If
    End Sub

End Class
End Namespace
