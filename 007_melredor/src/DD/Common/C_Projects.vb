' Maps one row of the C_PROJECTS table onto an object whose property setters adjust incoming
' values. They truncate strings to the column length, clamp budget_amt, and turn a key of 0 into
' Nothing. Each result then passes through PropertyModify, and PropertyHasChanged is raised only
' when the stored value really differs. The two nullable foreign keys, custno and empno, each back
' a cached related object (Cust, Emp) that is fetched through the _ddx context by loadCust/loadEmp
' or assigned with setCust/setEmp. Rows arrive through _FromSQLReader or _FromDictionary, which
' write the backing fields directly and so skip every setter rule, and leave through
' _ToDictionary.
Imports System.Text
Imports melredor.DD.Common
Imports System.Data
Imports FirebirdSql.Data.FirebirdClient
Imports System.Globalization.CultureInfo

Namespace DD.Common
''' <summary>
''' The class is marked both Serializable and DataContract. Only members tagged DataMember are in
''' the data contract, so the table metadata and the cached Cust and Emp objects stay out of it,
''' while the plain key values custno and empno are carried.
''' </summary>
<Serializable(), System.Runtime.Serialization.DataContract()> _
Public Class C_Projects
Inherits DDbase

#Region "properties"

    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table As String
        Get
            Return "C_PROJECTS"
        End Get
    End Property

    ''' <summary>
    ''' Generic key access for code that handles the entity as DDbase. Reads and writes go through
    ''' projectno, so setting it runs the full projectno setter, and a value CType cannot turn into
    ''' an Integer throws.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides Property __primarykey As Object
        Get
            Return projectno
        End Get
        Set(ByVal value As Object)
            projectno = CType(value, Integer)
        End Set
    End Property

    ''' <summary>
    ''' Column name of the key. It matches the "projectno" entry used by the dictionary and reader
    ''' mapping methods below.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "projectno"
        End Get
    End Property


    ''' <summary>
    ''' The key as plain text, e.g. 42 gives "42". It has no setter or DataMember, so it is
    ''' recomputed on every read.
    ''' </summary>
    Public ReadOnly Property projectno_NiceID As String
        Get
            Return projectno.ToString()
        End Get
    End Property
    Private _projectno As Integer
    'PRIMARY KEY and type INTEGER
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property projectno() As Integer
        Get
            Return _projectno
        End Get
        Set(value As Integer)
            Dim haschanged As Boolean = False

            ' Whatever PropertyModify returns replaces the incoming value, so its result, not the
            ' caller's value, is what gets compared and stored.
            value = CType(PropertyModify("projectno", value), Integer)

            ' Assigning the value already held is a no-op: no field write and no
            ' PropertyHasChanged call.
            If _projectno <> value Then
                haschanged = True
            End If
            If haschanged Then
                _projectno = value
                PropertyHasChanged("projectno")
            End If
        End Set
    End Property

    Private _budget_amt As Decimal
    'type NUMERIC(12,2) and NOT NULL
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property budget_amt() As Decimal
        Get
            Return _budget_amt
        End Get
        Set(value As Decimal)
            Dim haschanged As Boolean = False
            ' The upper clamp is skipped while the context is loading, so bulk loads keep what
            ' they receive. With no context attached (_ddx Nothing) the clamp always applies. It
            ' runs before PropertyModify, so a value that call returns is not clamped again.
            If value > MaxValuePrecisionScale(12, 2) AndAlso (_ddx Is Nothing OrElse NOT _ddx._loading) Then
                value = MaxValuePrecisionScale(12, 2)
            End If
            ' Same rule for the lower bound: a value below MinValuePrecisionScale(12, 2) is raised
            ' to it unless the context is loading.
            If value < MinValuePrecisionScale(12, 2) AndAlso (_ddx Is Nothing OrElse NOT _ddx._loading) Then
                value = MinValuePrecisionScale(12, 2)
            End If
            value = CType(PropertyModify("budget_amt", value), Decimal)

            If _budget_amt <> value Then
                haschanged = True
            End If
            If haschanged Then
                _budget_amt = value
                PropertyHasChanged("budget_amt")
            End If
        End Set
    End Property

    Private _budget_days As Integer
    'type INTEGER and NOT NULL
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property budget_days() As Integer
        Get
            Return _budget_days
        End Get
        Set(value As Integer)
            Dim haschanged As Boolean = False

            ' Plain Integer columns get no range check and no zero handling: 0 is stored like any
            ' other number, unlike the nullable foreign keys below.
            value = CType(PropertyModify("budget_days", value), Integer)

            If _budget_days <> value Then
                haschanged = True
            End If
            If haschanged Then
                _budget_days = value
                PropertyHasChanged("budget_days")
            End If
        End Set
    End Property

    Private _categoryno As Integer
    'type INTEGER and NOT NULL
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property categoryno() As Integer
        Get
            Return _categoryno
        End Get
        Set(value As Integer)
            Dim haschanged As Boolean = False

            value = CType(PropertyModify("categoryno", value), Integer)

            If _categoryno <> value Then
                haschanged = True
            End If
            If haschanged Then
                _categoryno = value
                PropertyHasChanged("categoryno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Key of the related DBMASTER row; Nothing means no customer. The custno setter keeps it in
    ''' step with _Cust by dropping the cached object whenever the key changes.
    ''' </summary>
    Private _custno As Nullable(Of Integer)
    'NULLABLE FOREIGN KEY:DBMASTER
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property custno() As Nullable(Of Integer)
        Get
            Return _custno
        End Get
        Set(value As Nullable(Of Integer))
            Dim haschanged As Boolean = False
            ' A key of 0 is treated as no customer, so setting 0 stores Nothing. When value is
            ' already Nothing the comparison yields Nothing, which If treats as False, so Nothing
            ' passes through untouched.
            If value = 0 Then
                value = Nothing
            End If

            value = CType(PropertyModify("custno", value), Nullable(Of Integer))
            ' Nothing to Nothing is no change; otherwise the boxed nullables are compared by
            ' Equals, so 5 against Nothing or 5 against 7 both count as a change.
            If value Is Nothing Then
                If _custno IsNot Nothing Then
                    haschanged = True
                End If
            ElseIf NOT value.Equals(_custno) Then
                haschanged = True
            End If
            If haschanged Then
                ' The existence check runs only when a context is attached, the new value is a
                ' key, the context is not loading and __checkForeignExists is on. The exception is
                ' thrown before any field is written, so a rejected key leaves custno and the
                ' cached Cust as they were.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (NOT _ddx._loading And Me.__checkForeignExists) AndAlso (NOT _ddx.Exists(Of Global.melredor.Customer.Dbmaster)(CType(value, Object))) Then
                    Throw New DatabaseNotFoundException(String.Format("DBMASTER #{0} Does Not Exist In Database [C_Projects]", value))
                End If
                ' Dropping the cached customer makes the next Cust read or loadCust call fetch the
                ' row for the new key rather than return the old one.
                _Cust = Nothing
                _custno = value
                PropertyHasChanged("custno")
            End If
        End Set
    End Property

    Private _Cust As Global.melredor.Customer.Dbmaster = Nothing
    <ComponentModel.Browsable(True)> _
    <Newtonsoft.Json.JsonIgnore()> _
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overridable ReadOnly Property Cust As Global.melredor.Customer.Dbmaster
        Get
            ' With no key the getter returns Nothing without touching the context. Otherwise a
            ' missing object is either loaded now or reported by an exception, as __AutoLoad
            ' decides. In autoload mode with no context, loadCust returns quietly and the result
            ' is still Nothing.
            If Not _custno.HasValue Then Return Nothing
            If _Cust Is Nothing Then
                If __AutoLoad Then
                    loadCust()
                Else
                    Throw New Exception("Attempted to access Cust before calling loadCust [DBMASTER]")
                End If
            End If
            Return _Cust
        End Get
    End Property
    Public ReadOnly Property custno_NiceID As String
        Get
            ' Nothing when there is no key, otherwise the key as text, e.g. 17 gives "17".
            If NOT custno.HasValue Then Return Nothing
            Return custno.ToString()
        End Get
    End Property
    Public Function isloadedCust() As Boolean
        ' Reports only whether an object is cached; it does not check that the object's key
        ' matches custno.
        If _Cust Is Nothing Then Return False
        Return True
    End Function
    Public Overloads Sub unloadCust()
        ' Only the cached object is dropped; custno keeps its value, so the next Cust read loads
        ' again or throws, depending on __AutoLoad.
        _Cust = Nothing
    End Sub

    ''' <summary>
    ''' reload forces a fetch even when an object is cached. cached picks the context's LoadCached
    ''' over Load.
    ''' </summary>
    Public Overloads Sub loadCust(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim _dbc As MelreDorContext = _ddx
        ' Without a context, autoload mode skips silently, leaving _Cust as it is, while explicit
        ' mode throws.
        If _dbc Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadCust")
            End If
        End If
        If NOT _custno.HasValue Then
            _Cust = Nothing
        Else
            ' A fetch happens when nothing is cached, when reload is set, or when the cached
            ' object's key differs from custno, for example after _FromDictionary changed custno
            ' under a cached Cust. Otherwise the cached object is kept.
            If ((_Cust Is Nothing) OrElse (reload = True OrElse _Cust Is Nothing OrElse _Cust.__primarykey <> _custno)) Then
                If cached Then
                    _Cust = _dbc.LoadCached(Of Global.melredor.Customer.Dbmaster)(_custno)
                Else
                    _Cust = _dbc.Load(Of Global.melredor.Customer.Dbmaster)(_custno)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the related object and its key together. It bypasses PropertyModify and the existence
    ''' check done by the custno setter.
    ''' </summary>
    Public Overloads Sub setCust(ob As Global.melredor.Customer.Dbmaster)
        Dim haschanged As Boolean
        ' First guess at a change: a different instance from the loaded one, or nothing loaded
        ' yet, counts as a change.
        If isloadedCust() Then
            If Cust IsNot ob Then
                haschanged = True
            Else
                haschanged = False
            End If
        Else
            haschanged = True
        End If
        _Cust = ob
        ' The key then has the final say. Nothing clears custno and keeps the first guess, so
        ' setCust(Nothing) with nothing loaded notifies even if custno was already Nothing. An
        ' equal key means no change even for a different instance. Example: custno 5 and an object
        ' with key 5 gives no notification; an object with key 8 sets custno to 8 and notifies.
        If ob Is Nothing Then
            _custno = Nothing
        ElseIf _custno IsNot Nothing AndAlso _custno = ob.__primarykey Then
            haschanged = False
        Else
            ' The object's key goes through Convert.ToInt32. A key that does not convert throws
            ' after _Cust has already been replaced.
            _custno = Convert.ToInt32(ob.__primarykey)
            haschanged = True
        End If
        If haschanged Then
            PropertyHasChanged("custno")
        End If
    End Sub

    Private _datebegin As Nullable(Of DateTime)
    'type DATE and NOT NULL
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property datebegin() As Nullable(Of DateTime)
        Get
            Return _datebegin
        End Get
        Set(value As Nullable(Of DateTime))
            Dim haschanged As Boolean = False
            ' Nothing to Nothing is no change; otherwise the values are compared by DateTime
            ' equality, which compares ticks, so the same day with a different time of day counts
            ' as a change.
            value = CType(PropertyModify("datebegin", value), Nullable(Of DateTime))

            If value Is Nothing Then
                If _datebegin IsNot Nothing Then
                    haschanged = True
                End If
            ElseIf NOT value.Equals(_datebegin) Then
                haschanged = True
            End If
            If haschanged Then
                _datebegin = value
                PropertyHasChanged("datebegin")
            End If
        End Set
    End Property

    Private _dateend As Nullable(Of DateTime)
    'type DATE and NOT NULL
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property dateend() As Nullable(Of DateTime)
        Get
            Return _dateend
        End Get
        Set(value As Nullable(Of DateTime))
            Dim haschanged As Boolean = False
            ' Same change rules as datebegin. No ordering between datebegin and dateend is
            ' enforced here.
            value = CType(PropertyModify("dateend", value), Nullable(Of DateTime))

            If value Is Nothing Then
                If _dateend IsNot Nothing Then
                    haschanged = True
                End If
            ElseIf NOT value.Equals(_dateend) Then
                haschanged = True
            End If
            If haschanged Then
                _dateend = value
                PropertyHasChanged("dateend")
            End If
        End Set
    End Property

    Private _description As String
    'type VARCHAR(255) and NOT NULL
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property description() As String
        Get
            Return _description
        End Get
        Set(value As String)
            Dim haschanged As Boolean = False
            ' Truncation to the VARCHAR(255) length runs before PropertyModify and marks a change
            ' on its own. A 300-character string is cut to its first 255 characters, and
            ' PropertyHasChanged fires even if those equal the stored text.
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                haschanged = True
            End If

            value = CType(PropertyModify("description", value), String)
            If value Is Nothing Then
                If _description IsNot Nothing Then
                    haschanged = True
                End If
            ElseIf NOT value.Equals(_description) Then
                haschanged = True
            End If
            If haschanged Then
                _description = value
                PropertyHasChanged("description")
            End If
        End Set
    End Property

    Private _empno As Nullable(Of Integer)
    'NULLABLE FOREIGN KEY:EMPLOYEES
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property empno() As Nullable(Of Integer)
        Get
            Return _empno
        End Get
        Set(value As Nullable(Of Integer))
            Dim haschanged As Boolean = False
            ' Same rules as the custno setter, checked against EMPLOYEES: 0 becomes Nothing, the
            ' existence check needs a context, no loading and __checkForeignExists, and a change
            ' drops the cached Emp.
            If value = 0 Then
                value = Nothing
            End If

            value = CType(PropertyModify("empno", value), Nullable(Of Integer))
            If value Is Nothing Then
                If _empno IsNot Nothing Then
                    haschanged = True
                End If
            ElseIf NOT value.Equals(_empno) Then
                haschanged = True
            End If
            If haschanged Then
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (NOT _ddx._loading And Me.__checkForeignExists) AndAlso (NOT _ddx.Exists(Of Global.melredor.Employee.Employees)(CType(value, Object))) Then
                    Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [C_Projects]", value))
                End If
                _Emp = Nothing
                _empno = value
                PropertyHasChanged("empno")
            End If
        End Set
    End Property

    Private _Emp As Global.melredor.Employee.Employees = Nothing
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <ComponentModel.Browsable(True)> _
    <Newtonsoft.Json.JsonIgnore()> _
    Public Overridable ReadOnly Property Emp As Global.melredor.Employee.Employees
        Get
            ' Mirrors Cust. No empno gives Nothing, and a missing object is loaded or reported
            ' according to __AutoLoad.
            If Not _empno.HasValue Then Return Nothing
            If _Emp Is Nothing Then
                If __AutoLoad Then
                    loadEmp()
                Else
                    Throw New Exception("Attempted to access Emp before calling loadEmp [EMPLOYEES]")
                End If
            End If
            Return _Emp
        End Get
    End Property
    Public ReadOnly Property empno_NiceID As String
        Get
            If NOT empno.HasValue Then Return Nothing
            Return empno.ToString()
        End Get
    End Property
    Public Function isloadedEmp() As Boolean
        ' True whenever an object is cached, whether or not its key still equals empno.
        If _Emp Is Nothing Then Return False
        Return True
    End Function
    Public Overloads Sub unloadEmp()
        _Emp = Nothing
    End Sub

    Public Overloads Sub loadEmp(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim _dbc As MelreDorContext = _ddx
        ' No context: autoload mode returns quietly, explicit mode throws.
        If _dbc Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadEmp")
            End If
        End If
        If NOT _empno.HasValue Then
            _Emp = Nothing
        Else
            ' Refetch when nothing is cached, when reload is set, or when the cached key differs
            ' from empno. cached picks LoadCached over Load.
            If ((_Emp Is Nothing) OrElse (reload = True OrElse _Emp Is Nothing OrElse _Emp.__primarykey <> _empno)) Then
                If cached Then
                    _Emp = _dbc.LoadCached(Of Global.melredor.Employee.Employees)(_empno)
                Else
                    _Emp = _dbc.Load(Of Global.melredor.Employee.Employees)(_empno)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same key-driven change logic as setCust. The key decides the final result, and the empno
    ''' setter's PropertyModify and existence check are not applied.
    ''' </summary>
    Public Overloads Sub setEmp(ob As Global.melredor.Employee.Employees)
        Dim haschanged As Boolean
        If isloadedEmp() Then
            If Emp IsNot ob Then
                haschanged = True
            Else
                haschanged = False
            End If
        Else
            haschanged = True
        End If
        _Emp = ob
        If ob Is Nothing Then
            _empno = Nothing
        ElseIf _empno IsNot Nothing AndAlso _empno = ob.__primarykey Then
            haschanged = False
        Else
            ' A key that Convert.ToInt32 cannot convert throws after _Emp has already been
            ' replaced.
            _empno = Convert.ToInt32(ob.__primarykey)
            haschanged = True
        End If
        If haschanged Then
            PropertyHasChanged("empno")
        End If
    End Sub

    Private _priorityno As Integer
    'type INTEGER and NOT NULL
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property priorityno() As Integer
        Get
            Return _priorityno
        End Get
        Set(value As Integer)
            Dim haschanged As Boolean = False

            ' No range check; any Integer, including 0, is stored, and a notification is raised
            ' only on a real difference.
            value = CType(PropertyModify("priorityno", value), Integer)

            If _priorityno <> value Then
                haschanged = True
            End If
            If haschanged Then
                _priorityno = value
                PropertyHasChanged("priorityno")
            End If
        End Set
    End Property

    Private _project_name As String
    'type VARCHAR(150) and NOT NULL
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property project_name() As String
        Get
            Return _project_name
        End Get
        Set(value As String)
            Dim haschanged As Boolean = False
            ' Cut to the VARCHAR(150) length before PropertyModify. For example, 160 characters
            ' become the first 150, and a change is raised regardless of the stored value.
            If value IsNot Nothing AndAlso value.Length > 150 Then
                value = value.Substring(0, 150)
                haschanged = True
            End If

            value = CType(PropertyModify("project_name", value), String)
            If value Is Nothing Then
                If _project_name IsNot Nothing Then
                    haschanged = True
                End If
            ElseIf NOT value.Equals(_project_name) Then
                haschanged = True
            End If
            If haschanged Then
                _project_name = value
                PropertyHasChanged("project_name")
            End If
        End Set
    End Property

    Private _projectstatusno As Integer
    'type INTEGER and NOT NULL
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property projectstatusno() As Integer
        Get
            Return _projectstatusno
        End Get
        Set(value As Integer)
            Dim haschanged As Boolean = False

            value = CType(PropertyModify("projectstatusno", value), Integer)

            If _projectstatusno <> value Then
                haschanged = True
            End If
            If haschanged Then
                _projectstatusno = value
                PropertyHasChanged("projectstatusno")
            End If
        End Set
    End Property

    Private _serviceno As Integer
    'type INTEGER and NOT NULL
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property serviceno() As Integer
        Get
            Return _serviceno
        End Get
        Set(value As Integer)
            Dim haschanged As Boolean = False

            value = CType(PropertyModify("serviceno", value), Integer)

            If _serviceno <> value Then
                haschanged = True
            End If
            If haschanged Then
                _serviceno = value
                PropertyHasChanged("serviceno")
            End If
        End Set
    End Property

    Private _servicesdate As Nullable(Of DateTime)
    'type DATE and NOT NULL
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property servicesdate() As Nullable(Of DateTime)
        Get
            Return _servicesdate
        End Get
        Set(value As Nullable(Of DateTime))
            Dim haschanged As Boolean = False
            ' Same nullable change rules as the other date properties.
            value = CType(PropertyModify("servicesdate", value), Nullable(Of DateTime))

            If value Is Nothing Then
                If _servicesdate IsNot Nothing Then
                    haschanged = True
                End If
            ElseIf NOT value.Equals(_servicesdate) Then
                haschanged = True
            End If
            If haschanged Then
                _servicesdate = value
                PropertyHasChanged("servicesdate")
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Name-to-type map handed to the inherited SanitizeDictionary; a new dictionary is built on
    ''' every call. It holds 16 entries against a capacity hint of 14, which only sets the initial
    ''' size. Besides the 14 columns it lists Cust and Emp with the key type Nullable(Of Integer).
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, System.Type)
        Dim _h As New Dictionary(Of String, System.Type)(14)
        _h("projectno") = GetType(Integer)
        _h("budget_amt") = GetType(Decimal)
        _h("budget_days") = GetType(Integer)
        _h("categoryno") = GetType(Integer)
        _h("custno") = GetType(Nullable(Of Integer))
        _h("Cust") = GetType(Nullable(Of Integer))
        _h("datebegin") = GetType(Nullable(Of DateTime))
        _h("dateend") = GetType(Nullable(Of DateTime))
        _h("description") = GetType(String)
        _h("empno") = GetType(Nullable(Of Integer))
        _h("Emp") = GetType(Nullable(Of Integer))
        _h("priorityno") = GetType(Integer)
        _h("project_name") = GetType(String)
        _h("projectstatusno") = GetType(Integer)
        _h("serviceno") = GetType(Integer)
        _h("servicesdate") = GetType(Nullable(Of DateTime))
        Return _h
    End Function

    ''' <summary>
    ''' _FromDictionary calls this when sanitize is True. What happens to each entry is decided by
    ''' SanitizeDictionary, using the types from _Fields.
    ''' </summary>
    Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Writes the backing fields directly, so no setter rule applies: no truncation, clamping,
    ''' 0-to-Nothing mapping, existence check, PropertyModify or change notification. Keys missing
    ''' from dict leave their fields unchanged, so a partial dictionary updates only the named
    ''' columns.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then
            dict = _SanitizeDictionary(dict)
        End If
        Dim ob As Object = Nothing
        If dict.TryGetValue("projectno", ob) Then
            ' DBNull clears a field. For Integer and Decimal fields Nothing means 0; for strings
            ' and nullables it means no value. A value CType cannot convert throws, and fields
            ' already assigned keep their new values.
            If (ob Is DBNull.Value) Then
                _projectno = Nothing
            Else
                _projectno = CType(ob, Integer)
            End If
        End If
        If dict.TryGetValue("budget_amt", ob) Then
            If (ob Is DBNull.Value) Then
                _budget_amt = Nothing
            Else
                _budget_amt = CType(ob, Decimal)
            End If
        End If
        If dict.TryGetValue("budget_days", ob) Then
            If (ob Is DBNull.Value) Then
                _budget_days = Nothing
            Else
                _budget_days = CType(ob, Integer)
            End If
        End If
        If dict.TryGetValue("categoryno", ob) Then
            If (ob Is DBNull.Value) Then
                _categoryno = Nothing
            Else
                _categoryno = CType(ob, Integer)
            End If
        End If
        ' The cached _Cust is left as it is. loadCust compares its key with custno and refetches
        ' on a mismatch.
        If dict.TryGetValue("custno", ob) Then
            If (ob Is DBNull.Value) Then
                _custno = Nothing
            Else
                _custno = CType(ob, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("datebegin", ob) Then
            If (ob Is DBNull.Value) Then
                _datebegin = Nothing
            Else
                _datebegin = CType(ob, Nullable(Of DateTime))
            End If
        End If
        If dict.TryGetValue("dateend", ob) Then
            If (ob Is DBNull.Value) Then
                _dateend = Nothing
            Else
                _dateend = CType(ob, Nullable(Of DateTime))
            End If
        End If
        If dict.TryGetValue("description", ob) Then
            If (ob Is DBNull.Value) Then
                _description = Nothing
            Else
                _description = CType(ob, String)
            End If
        End If
        ' As with custno, the cached _Emp is left as it is, and a stored 0 stays 0 rather than
        ' becoming Nothing.
        If dict.TryGetValue("empno", ob) Then
            If (ob Is DBNull.Value) Then
                _empno = Nothing
            Else
                _empno = CType(ob, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("priorityno", ob) Then
            If (ob Is DBNull.Value) Then
                _priorityno = Nothing
            Else
                _priorityno = CType(ob, Integer)
            End If
        End If
        If dict.TryGetValue("project_name", ob) Then
            If (ob Is DBNull.Value) Then
                _project_name = Nothing
            Else
                _project_name = CType(ob, String)
            End If
        End If
        If dict.TryGetValue("projectstatusno", ob) Then
            If (ob Is DBNull.Value) Then
                _projectstatusno = Nothing
            Else
                _projectstatusno = CType(ob, Integer)
            End If
        End If
        If dict.TryGetValue("serviceno", ob) Then
            If (ob Is DBNull.Value) Then
                _serviceno = Nothing
            Else
                _serviceno = CType(ob, Integer)
            End If
        End If
        If dict.TryGetValue("servicesdate", ob) Then
            If (ob Is DBNull.Value) Then
                _servicesdate = Nothing
            Else
                _servicesdate = CType(ob, Nullable(Of DateTime))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Emits the 14 column values under the names _FromDictionary reads, so passing the result back
    ''' restores them. Empty nullables and a Nothing string are stored as Nothing, not DBNull, and
    ''' the Cust and Emp objects are not included.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim _h As New Dictionary(Of String, Object)(14)
        _h("projectno") = _projectno
        _h("budget_amt") = _budget_amt
        _h("budget_days") = _budget_days
        _h("categoryno") = _categoryno
        _h("custno") = _custno
        _h("datebegin") = _datebegin
        _h("dateend") = _dateend
        _h("description") = _description
        _h("empno") = _empno
        _h("priorityno") = _priorityno
        _h("project_name") = _project_name
        _h("projectstatusno") = _projectstatusno
        _h("serviceno") = _serviceno
        _h("servicesdate") = _servicesdate
        Return _h
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals. Names not in the map are skipped, so a query
    ''' that selects only some columns fills only those fields and leaves the rest unchanged. Like
    ''' _FromDictionary, it bypasses the setters and leaves the cached related objects alone.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        ' Nothing for an Integer is 0. TryGetValue overwrites it for each column that is found.
        Dim idx As Integer = Nothing
        If colidx.TryGetValue("projectno", idx) Then
            If reader.IsDBNull(idx) Then
                _projectno = Nothing
            Else
                ' The typed getters expect the column's provider type to match; a mismatch throws
                ' and stops the fill partway.
                _projectno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("budget_amt", idx) Then
            If reader.IsDBNull(idx) Then
                _budget_amt = Nothing
            Else
                ' Values above MaxValuePrecisionScale(12, 2) are lowered to it. Nothing else is
                ' adjusted on read, so a value below MinValuePrecisionScale(12, 2) is kept as
                ' read.
                _budget_amt = CType(Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2)), Decimal)
            End If
        End If
        If colidx.TryGetValue("budget_days", idx) Then
            If reader.IsDBNull(idx) Then
                _budget_days = Nothing
            Else
                _budget_days = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("categoryno", idx) Then
            If reader.IsDBNull(idx) Then
                _categoryno = Nothing
            Else
                _categoryno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("custno", idx) Then
            If reader.IsDBNull(idx) Then
                _custno = Nothing
            Else
                ' A NULL column is handled by the IsDBNull branch, so here the value is always a
                ' number. A stored 0 stays 0, whereas the custno setter would map 0 to Nothing.
                _custno = CType(reader.GetInt32(idx), Nullable(Of Integer))
            End If
        End If
        If colidx.TryGetValue("datebegin", idx) Then
            If reader.IsDBNull(idx) Then
                _datebegin = Nothing
            Else
                _datebegin = CType(reader.GetDateTime(idx), Nullable(Of DateTime))
            End If
        End If
        If colidx.TryGetValue("dateend", idx) Then
            If reader.IsDBNull(idx) Then
                _dateend = Nothing
            Else
                _dateend = CType(reader.GetDateTime(idx), Nullable(Of DateTime))
            End If
        End If
        If colidx.TryGetValue("description", idx) Then
            If reader.IsDBNull(idx) Then
                _description = Nothing
            Else
                ' Read as stored, without the 255-character cut the description setter applies.
                _description = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("empno", idx) Then
            If reader.IsDBNull(idx) Then
                _empno = Nothing
            Else
                _empno = CType(reader.GetInt32(idx), Nullable(Of Integer))
            End If
        End If
        If colidx.TryGetValue("priorityno", idx) Then
            If reader.IsDBNull(idx) Then
                _priorityno = Nothing
            Else
                _priorityno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("project_name", idx) Then
            If reader.IsDBNull(idx) Then
                _project_name = Nothing
            Else
                ' Read as stored, without the 150-character cut the project_name setter applies.
                _project_name = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("projectstatusno", idx) Then
            If reader.IsDBNull(idx) Then
                _projectstatusno = Nothing
            Else
                _projectstatusno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("serviceno", idx) Then
            If reader.IsDBNull(idx) Then
                _serviceno = Nothing
            Else
                _serviceno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("servicesdate", idx) Then
            If reader.IsDBNull(idx) Then
                _servicesdate = Nothing
            Else
                ' Assigned as returned by GetDateTime, bypassing the servicesdate setter.
                _servicesdate = CType(reader.GetDateTime(idx), Nullable(Of DateTime))
            End If
        End If
    End Sub

End Class
End Namespace
