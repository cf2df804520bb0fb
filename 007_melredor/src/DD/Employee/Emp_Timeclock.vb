' Maps one row of the EMP_TIMECLOCK table to an object with change-tracked properties, two lazily
' loaded Employees references, and conversion to and from dictionaries and data readers. Each
' setter passes the incoming value through PropertyModify and compares the result with the backing
' field. It stores the value and calls PropertyHasChanged only when the value differs, after
' clamping decimals or cutting the note to 200 characters. The employeeno and approvedbyno ids
' each pair with a cached Employees object that the setter, load, unload and set methods keep
' consistent, with loading done through the _ddx context. _FromDictionary and _FromSQLReader write
' backing fields directly and skip the setters, while _ToDictionary reads the same fields back
' out; Option Strict Off is what lets _FromDictionary assign Object values to typed fields.
Option Strict Off
Option Explicit On
Imports System.Runtime.Serialization
Imports BackendServiceClient
Namespace DD.Employee
''' <summary>
''' Contains Employee Timeclock Entries
''' </summary>
<DataContract(), Serializable()> Public Class Emp_Timeclock
    Inherits melredor.DDbase
    ''' <summary>
    ''' Table name reported to the base class; IgnoreDataMember keeps it, like the other
    ''' double-underscore members, out of the serialized row.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __table As String
        Get
            Return "EMP_TIMECLOCK"
        End Get
    End Property
    ''' <summary>
    ''' Generic view of timeclockno. The setter assigns through the timeclockno property, so
    ''' PropertyModify and change notification still apply. Under Option Strict Off, an Object that
    ''' can't convert to Integer fails at runtime.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides Property __primarykey As Object
        Get
            Return timeclockno
        End Get
        Set(value As Object)
            timeclockno = value
        End Set
    End Property
    ''' <summary>
    ''' Must match the key that _FromDictionary, _ToDictionary and _FromSQLReader use for the
    ''' primary key column.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "timeclockno"
        End Get
    End Property
    ''' <summary>
    ''' Display text for the id, the plain integer text, e.g. 42 gives "42".
    ''' </summary>
    Public ReadOnly Property timeclockno_NiceID As String
        Get
            Return timeclockno.ToString()
        End Get
    End Property
    Private _timeclockno As Integer
    <DataMember>
    Public Overridable Property timeclockno As Integer
        Get
            Return _timeclockno
        End Get
        Set(value As Integer)
        Dim ischanged As Boolean = False
        ' PropertyModify runs before the comparison, so both the change check and the stored value
        ' use whatever it returns rather than the caller's raw value.
        value = PropertyModify("timeclockno", value)
        If (_timeclockno <> value) Then ischanged = True
        If ischanged Then
            _timeclockno = value
            PropertyHasChanged("timeclockno")
        End If
        End Set
    End Property
    Private _employeeno As Integer?
    <DataMember>
    Public Overridable Property employeeno As Integer?
        Get
            Return _employeeno
        End Get
        Set(value As Integer?)
        ' Zero counts as no employee: setting 0 stores Nothing, so an id of 0 never reaches the
        ' existence check or a database lookup.
        if Not value Is Nothing andalso value = 0 then value = nothing
        Dim ischanged As Boolean = False
        value = PropertyModify("employeeno", value)
            ' Nothing against Nothing is no change, and Nothing against a value is a change. A
            ' value is compared with Equals against the old field, which is False when the old
            ' field is Nothing.
            If (value Is Nothing) Then
                If (Not _employeeno Is Nothing) Then ischanged = True
            Else If (Not value.Equals(_employeeno)) Then
                ischanged = True
            End If
            If ischanged Then
                ' The existence check runs only when there is a context, the id is non-null, the
                ' context is not loading and __checkForeignExists is set; otherwise any id is
                ' accepted. Throwing here leaves both the id and the cached object as they were.
                If Not _ddx Is Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Employee.Employees)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Emp_Timeclock]", value))
                End If
                ' The cached object is dropped before the id changes, so the next read of Employee
                ' loads the row for the new id instead of returning the old one.
                _Employee = Nothing
                _employeeno = value
                PropertyHasChanged("employeeno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Cache for the referenced employee. Nothing means not loaded, which both isloadedEmployee and
    ''' the Employee getter rely on.
    ''' </summary>
    Private _Employee As melredor.Employee.Employees = Nothing
    <Newtonsoft.Json.JsonIgnore()>
    <System.ComponentModel.Browsable(True)>
    <IgnoreDataMember()>
    Public Overridable ReadOnly Property Employee As melredor.Employee.Employees
        Get
            ' With no id the result is Nothing and the context isn't touched. With an id but no
            ' cached object, it loads on demand only when __AutoLoad is set and throws otherwise,
            ' so callers without autoload must call loadEmployee first. With autoload but no
            ' context, loadEmployee returns quietly and this getter returns Nothing.
            If _employeeno Is Nothing Then Return Nothing
            If _Employee Is Nothing Then
                If __AutoLoad Then
                    loadEmployee(False)
                Else
                    Throw New Exception("Attempted to access Employee before calling loadEmployee [EMPLOYEES]")
                End If
            End If
            Return _Employee
        End Get
    End Property
    Public ReadOnly Property employeeno_NiceID As String
        Get
            ' Reads through the employeeno property; a null id gives Nothing rather than an empty
            ' string.
            If (employeeno Is Nothing) Then Return Nothing
            Return employeeno.ToString()
        End Get
    End Property
    Public Function isloadedEmployee() As Boolean
        If (_Employee Is Nothing) Then Return False
        Return True
    End Function
    Public Sub unloadEmployee()
        _Employee = Nothing
    End Sub
    ''' <summary>
    ''' reload forces a fresh fetch even when an object is cached, and cached chooses the context's
    ''' LoadCached over Load. A missing context is an error unless __AutoLoad is set, in which case
    ''' the call does nothing.
    ''' </summary>
    Public Sub loadEmployee(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ctx As MelreDorContext = _ddx
        If (ctx Is Nothing) Then
			If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadEmployee")
        End If
        ' A null id also clears the cache, so a stale reference can't outlive its id.
        If (_employeeno Is Nothing) Then
            _Employee = Nothing
        Else
            ' Fetches when nothing is cached, when reload is requested, or when the cached
            ' object's key no longer equals the id. For example, a cached key of 5 with employeeno
            ' 7 loads employee 7.
            If _Employee Is Nothing OrElse (reload OrElse _Employee Is Nothing OrElse (_Employee).__primarykey <> _employeeno) Then
                If cached Then
                    _Employee = ctx.LoadCached(Of melredor.Employee.Employees)(_employeeno)
                Else
                    _Employee = ctx.Load(Of melredor.Employee.Employees)(_employeeno)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the reference and the id together, without the employeeno setter's zero-to-Nothing rule
    ''' or existence check. For a non-null object, the notification depends only on whether its
    ''' primary key differs from the current id: current id 7 and a new object with key 7 raise
    ''' nothing, even if it is a different instance.
    ''' </summary>
    Public Sub setEmployee(ob As melredor.Employee.Employees)
        Dim ischanged As Boolean
        If isloadedEmployee() Then
            If Not Employee Is ob Then
                ischanged = True
            Else
                ischanged = False
            End If
        Else
            ischanged = True
        End If
        ' The cache is replaced before the id is updated, so both describe the same employee by
        ' the time PropertyHasChanged runs.
        _Employee = ob
        If (ob Is Nothing) Then
            _employeeno = Nothing
        Else
            ' Compares the Integer? id with the Object key through late binding under Option
            ' Strict Off. Convert.ToInt32 turns the key into the stored Integer.
            If Not _employeeno Is Nothing AndAlso _employeeno = (ob).__primarykey Then
                ischanged = False
            Else
                _employeeno = Convert.ToInt32((ob).__primarykey)
                ischanged = True
            End If
        End If
        If ischanged Then
            PropertyHasChanged("employeeno")
        End If
    End Sub
    ''' <summary>
    ''' Clock times are stored as given; nothing here checks that clock_out follows clock_in or
    ''' derives hours_worked from them.
    ''' </summary>
    Private _clock_in As DateTime?
    <DataMember>
    Public Overridable Property clock_in As DateTime?
        Get
            Return _clock_in
        End Get
        Set(value As DateTime?)
        Dim ischanged As Boolean = False
        value = PropertyModify("clock_in", value)
            If (value Is Nothing) Then
                If (Not _clock_in Is Nothing) Then ischanged = True
            Else If (Not value.Equals(_clock_in)) Then
                ischanged = True
            End If
            If ischanged Then
                _clock_in = value
                PropertyHasChanged("clock_in")
            End If
        End Set
    End Property
    Private _clock_out As DateTime?
    <DataMember>
    Public Overridable Property clock_out As DateTime?
        Get
            Return _clock_out
        End Get
        Set(value As DateTime?)
        Dim ischanged As Boolean = False
        value = PropertyModify("clock_out", value)
            If (value Is Nothing) Then
                If (Not _clock_out Is Nothing) Then ischanged = True
            Else If (Not value.Equals(_clock_out)) Then
                ischanged = True
            End If
            If ischanged Then
                _clock_out = value
                PropertyHasChanged("clock_out")
            End If
        End Set
    End Property
    Private _hours_worked As Decimal
    <DataMember>
    Public Overridable Property hours_worked As Decimal
        Get
            Return _hours_worked
        End Get
        Set(value As Decimal)
        Dim ischanged As Boolean = False
		' Values outside the bounds for precision 5, scale 2 are clamped before PropertyModify.
		' This happens only when there is no context or the context is not loading, so values set
		' during a load pass through unclamped.
		If value > Main.MaxValuePrecisionScale(5,2) Then If _ddx Is Nothing OrElse not _ddx._loading Then value = Main.MaxValuePrecisionScale(5,2)
		If value < Main.MinValuePrecisionScale(5,2) Then If _ddx Is Nothing OrElse not _ddx._loading Then value = Main.MinValuePrecisionScale(5,2)
        value = PropertyModify("hours_worked", value)
        If (_hours_worked <> value) Then ischanged = True
        If ischanged Then
            _hours_worked = value
            PropertyHasChanged("hours_worked")
        End If
        End Set
    End Property
    Private _overtime_worked As Decimal
    <DataMember>
    Public Overridable Property overtime_worked As Decimal
        Get
            Return _overtime_worked
        End Get
        Set(value As Decimal)
        Dim ischanged As Boolean = False
		' Same 5,2 clamp and loading rule as hours_worked.
		If value > Main.MaxValuePrecisionScale(5,2) Then If _ddx Is Nothing OrElse not _ddx._loading Then value = Main.MaxValuePrecisionScale(5,2)
		If value < Main.MinValuePrecisionScale(5,2) Then If _ddx Is Nothing OrElse not _ddx._loading Then value = Main.MinValuePrecisionScale(5,2)
        value = PropertyModify("overtime_worked", value)
        If (_overtime_worked <> value) Then ischanged = True
        If ischanged Then
            _overtime_worked = value
            PropertyHasChanged("overtime_worked")
        End If
        End Set
    End Property
    Private _nighthours_worked As Decimal
    <DataMember>
    Public Overridable Property nighthours_worked As Decimal
        Get
            Return _nighthours_worked
        End Get
        Set(value As Decimal)
        Dim ischanged As Boolean = False
		' Same 5,2 clamp and loading rule as hours_worked.
		If value > Main.MaxValuePrecisionScale(5,2) Then If _ddx Is Nothing OrElse not _ddx._loading Then value = Main.MaxValuePrecisionScale(5,2)
		If value < Main.MinValuePrecisionScale(5,2) Then If _ddx Is Nothing OrElse not _ddx._loading Then value = Main.MinValuePrecisionScale(5,2)
        value = PropertyModify("nighthours_worked", value)
        If (_nighthours_worked <> value) Then ischanged = True
        If ischanged Then
            _nighthours_worked = value
            PropertyHasChanged("nighthours_worked")
        End If
        End Set
    End Property
    Private _is_publicholiday As Boolean
    <DataMember>
    Public Overridable Property is_publicholiday As Boolean
        Get
            Return _is_publicholiday
        End Get
        Set(value As Boolean)
        ' Flags can't be null, so plain inequality decides the change; setting the current value
        ' raises no notification.
        Dim ischanged As Boolean = False
        value = PropertyModify("is_publicholiday", value)
        If (_is_publicholiday <> value) Then ischanged = True
        If ischanged Then
            _is_publicholiday = value
            PropertyHasChanged("is_publicholiday")
        End If
        End Set
    End Property
    Private _is_complete As Boolean
    <DataMember>
    Public Overridable Property is_complete As Boolean
        Get
            Return _is_complete
        End Get
        Set(value As Boolean)
        Dim ischanged As Boolean = False
        value = PropertyModify("is_complete", value)
        If (_is_complete <> value) Then ischanged = True
        If ischanged Then
            _is_complete = value
            PropertyHasChanged("is_complete")
        End If
        End Set
    End Property
    Private _approved As Boolean
    <DataMember>
    Public Overridable Property approved As Boolean
        Get
            Return _approved
        End Get
        Set(value As Boolean)
        Dim ischanged As Boolean = False
        value = PropertyModify("approved", value)
        If (_approved <> value) Then ischanged = True
        If ischanged Then
            _approved = value
            PropertyHasChanged("approved")
        End If
        End Set
    End Property
    Private _approvedbyno As Integer?
    <DataMember>
    Public Overridable Property approvedbyno As Integer?
        Get
            Return _approvedbyno
        End Get
        Set(value As Integer?)
        ' Same zero-to-Nothing rule and existence check against Employees as employeeno. The
        ' approver is validated against the same table, which is why the message also names
        ' EMPLOYEES.
        if Not value Is Nothing andalso value = 0 then value = nothing
        Dim ischanged As Boolean = False
        value = PropertyModify("approvedbyno", value)
            If (value Is Nothing) Then
                If (Not _approvedbyno Is Nothing) Then ischanged = True
            Else If (Not value.Equals(_approvedbyno)) Then
                ischanged = True
            End If
            If ischanged Then
                If Not _ddx Is Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Employee.Employees)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Emp_Timeclock]", value))
                End If
                ' Clearing the cached approver makes the Approvedby getter load the row for the
                ' new id.
                _Approvedby = Nothing
                _approvedbyno = value
                PropertyHasChanged("approvedbyno")
            End If
        End Set
    End Property
    Private _Approvedby As melredor.Employee.Employees = Nothing
    <System.ComponentModel.Browsable(True)>
    <Newtonsoft.Json.JsonIgnore()>
    <IgnoreDataMember()>
    Public Overridable ReadOnly Property Approvedby As melredor.Employee.Employees
        Get
            ' Same lazy rules as Employee: Nothing for no id, load on demand with __AutoLoad,
            ' otherwise an exception that asks for loadApprovedby.
            If _approvedbyno Is Nothing Then Return Nothing
            If _Approvedby Is Nothing Then
                If __AutoLoad Then
                    loadApprovedby(False)
                Else
                    Throw New Exception("Attempted to access Approvedby before calling loadApprovedby [EMPLOYEES]")
                End If
            End If
            Return _Approvedby
        End Get
    End Property
    Public ReadOnly Property approvedbyno_NiceID As String
        Get
            If (approvedbyno Is Nothing) Then Return Nothing
            Return approvedbyno.ToString()
        End Get
    End Property
    Public Function isloadedApprovedby() As Boolean
        If (_Approvedby Is Nothing) Then Return False
        Return True
    End Function
    Public Sub unloadApprovedby()
        _Approvedby = Nothing
    End Sub
    ''' <summary>
    ''' Same contract as loadEmployee, applied to the approver id and cache.
    ''' </summary>
    Public Sub loadApprovedby(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ctx As MelreDorContext = _ddx
        If (ctx Is Nothing) Then
			If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadApprovedby")
        End If
        If (_approvedbyno Is Nothing) Then
            _Approvedby = Nothing
        Else
            ' Loads when nothing is cached, on reload, or when the cached key differs from
            ' approvedbyno; a cached key of 3 with approvedbyno 8 fetches employee 8.
            If _Approvedby Is Nothing OrElse (reload OrElse _Approvedby Is Nothing OrElse (_Approvedby).__primarykey <> _approvedbyno) Then
                If cached Then
                    _Approvedby = ctx.LoadCached(Of melredor.Employee.Employees)(_approvedbyno)
                Else
                    _Approvedby = ctx.Load(Of melredor.Employee.Employees)(_approvedbyno)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Mirrors setEmployee for the approver pair. The notification uses the approvedbyno name,
    ''' since the object has no separate notification name.
    ''' </summary>
    Public Sub setApprovedby(ob As melredor.Employee.Employees)
        Dim ischanged As Boolean
        If isloadedApprovedby() Then
            If Not Approvedby Is ob Then
                ischanged = True
            Else
                ischanged = False
            End If
        Else
            ischanged = True
        End If
        _Approvedby = ob
        If (ob Is Nothing) Then
            _approvedbyno = Nothing
        Else
            If Not _approvedbyno Is Nothing AndAlso _approvedbyno = (ob).__primarykey Then
                ischanged = False
            Else
                _approvedbyno = Convert.ToInt32((ob).__primarykey)
                ischanged = True
            End If
        End If
        If ischanged Then
            PropertyHasChanged("approvedbyno")
        End If
    End Sub
    Private _note As String
    <DataMember>
    Public Overridable Property note As String
        Get
            Return _note
        End Get
        Set(value As String)
        Dim ischanged As Boolean = False
		' Text longer than 200 characters is cut to its first 200 before PropertyModify; a
		' 250-character note keeps characters 0 to 199. The cut alone sets ischanged.
		If value IsNot Nothing AndAlso value.Length > 200 Then value = value.Substring(0, 200) : ischanged = true
        value = PropertyModify("note", value)
            ' String.Equals compares ordinally, so a change in letter case alone counts as a
            ' change.
            If (value Is Nothing) Then
                If (Not _note Is Nothing) Then ischanged = True
            Else If (Not value.Equals(_note)) Then
                ischanged = True
            End If
            If ischanged Then
                _note = value
                PropertyHasChanged("note")
            End If
        End Set
    End Property
    Private _payamount As Decimal
    <DataMember>
    Public Overridable Property payamount As Decimal
        Get
            Return _payamount
        End Get
        Set(value As Decimal)
        Dim ischanged As Boolean = False
		' Clamped to the bounds for precision 12, scale 2, under the same loading rule as the hour
		' fields.
		If value > Main.MaxValuePrecisionScale(12,2) Then If _ddx Is Nothing OrElse not _ddx._loading Then value = Main.MaxValuePrecisionScale(12,2)
		If value < Main.MinValuePrecisionScale(12,2) Then If _ddx Is Nothing OrElse not _ddx._loading Then value = Main.MinValuePrecisionScale(12,2)
        value = PropertyModify("payamount", value)
        If (_payamount <> value) Then ischanged = True
        If ischanged Then
            _payamount = value
            PropertyHasChanged("payamount")
        End If
        End Set
    End Property
    ''' <summary>
    ''' Builds a new name-to-type map on every call. sanitizeDictionary receives it as the list of
    ''' names and types for this entity, including the Employee and Approvedby entries next to the
    ''' column names.
    ''' </summary>
    Private Shared Shadows Function _Fields() As Dictionary(Of String, Type)
        _Fields = New Dictionary(Of String, Type)(13)
        _Fields.Add("timeclockno", GetType(Integer))
        _Fields.Add("employeeno", GetType(Integer?))
        _Fields.Add("Employee", GetType(Integer?))
        _Fields.Add("clock_in", GetType(DateTime?))
        _Fields.Add("clock_out", GetType(DateTime?))
        _Fields.Add("hours_worked", GetType(Decimal))
        _Fields.Add("overtime_worked", GetType(Decimal))
        _Fields.Add("nighthours_worked", GetType(Decimal))
        _Fields.Add("is_publicholiday", GetType(Boolean))
        _Fields.Add("is_complete", GetType(Boolean))
        _Fields.Add("approved", GetType(Boolean))
        _Fields.Add("approvedbyno", GetType(Integer?))
        _Fields.Add("Approvedby", GetType(Integer?))
        _Fields.Add("note", GetType(String))
        _Fields.Add("payamount", GetType(Decimal))
    End Function
    ''' <summary>
    ''' Shadows the base member so the shared call binds to this type's field map. _FromDictionary
    ''' uses the result in place of its input when sanitize is True.
    ''' </summary>
    Public Shared Shadows Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return sanitizeDictionary(_Fields, dict)
    End Function
    ''' <summary>
    ''' Keys missing from the dictionary leave their fields unchanged, so a partial dictionary
    ''' updates only the columns it names. DBNull becomes Nothing for nullable fields, 0 for numbers
    ''' and False for flags. Values go straight into backing fields, so there is no clamping,
    ''' truncation, zero-to-Nothing rule, existence check or notification. Cached Employee and
    ''' Approvedby objects are not cleared either, even if the ids change.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then
            dict = _SanitizeDictionary(dict)
        End If
        Dim dictvalue As Object = Nothing
        If (dict.TryGetValue("timeclockno", dictvalue)) Then
            If dictvalue Is DBNull.Value Then
                _timeclockno = 0
            Else
               ' Implicit runtime conversion: a value of an incompatible type throws here, part
               ' way through, with the fields handled before it already overwritten.
               _timeclockno = dictvalue
            End If
        End If
        If (dict.TryGetValue("employeeno", dictvalue)) Then
            If dictvalue Is DBNull.Value Then
                _employeeno = Nothing
            Else
               ' A plain Nothing, as opposed to DBNull, also ends up as Nothing here, so output
               ' from _ToDictionary reads back cleanly.
               _employeeno = dictvalue
            End If
        End If
        If (dict.TryGetValue("clock_in", dictvalue)) Then
            If dictvalue Is DBNull.Value Then
                _clock_in = Nothing
            Else
               _clock_in = dictvalue
            End If
        End If
        If (dict.TryGetValue("clock_out", dictvalue)) Then
            If dictvalue Is DBNull.Value Then
                _clock_out = Nothing
            Else
               _clock_out = dictvalue
            End If
        End If
        If (dict.TryGetValue("hours_worked", dictvalue)) Then
            If dictvalue Is DBNull.Value Then
                _hours_worked = 0
            Else
               _hours_worked = dictvalue
            End If
        End If
        If (dict.TryGetValue("overtime_worked", dictvalue)) Then
            If dictvalue Is DBNull.Value Then
                _overtime_worked = 0
            Else
               _overtime_worked = dictvalue
            End If
        End If
        If (dict.TryGetValue("nighthours_worked", dictvalue)) Then
            If dictvalue Is DBNull.Value Then
                _nighthours_worked = 0
            Else
               _nighthours_worked = dictvalue
            End If
        End If
        If (dict.TryGetValue("is_publicholiday", dictvalue)) Then
            If dictvalue Is DBNull.Value Then
                _is_publicholiday = False
            Else
               _is_publicholiday = dictvalue
            End If
        End If
        If (dict.TryGetValue("is_complete", dictvalue)) Then
            If dictvalue Is DBNull.Value Then
                _is_complete = False
            Else
               _is_complete = dictvalue
            End If
        End If
        If (dict.TryGetValue("approved", dictvalue)) Then
            If dictvalue Is DBNull.Value Then
                _approved = False
            Else
               _approved = dictvalue
            End If
        End If
        If (dict.TryGetValue("approvedbyno", dictvalue)) Then
            If dictvalue Is DBNull.Value Then
                _approvedbyno = Nothing
            Else
               _approvedbyno = dictvalue
            End If
        End If
        If (dict.TryGetValue("note", dictvalue)) Then
            If dictvalue Is DBNull.Value Then
                _note = Nothing
            Else
               _note = dictvalue
            End If
        End If
        If (dict.TryGetValue("payamount", dictvalue)) Then
            If dictvalue Is DBNull.Value Then
                _payamount = 0
            Else
               _payamount = dictvalue
            End If
        End If
    End Sub
    ''' <summary>
    ''' Emits the thirteen column fields but not the navigation objects. Null ids, times and note go
    ''' in as Nothing rather than DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        _ToDictionary = New Dictionary(Of String, Object)(13)
        _ToDictionary.Add("timeclockno", _timeclockno)
        _ToDictionary.Add("employeeno", _employeeno)
        _ToDictionary.Add("clock_in", _clock_in)
        _ToDictionary.Add("clock_out", _clock_out)
        _ToDictionary.Add("hours_worked", _hours_worked)
        _ToDictionary.Add("overtime_worked", _overtime_worked)
        _ToDictionary.Add("nighthours_worked", _nighthours_worked)
        _ToDictionary.Add("is_publicholiday", _is_publicholiday)
        _ToDictionary.Add("is_complete", _is_complete)
        _ToDictionary.Add("approved", _approved)
        _ToDictionary.Add("approvedbyno", _approvedbyno)
        _ToDictionary.Add("note", _note)
        _ToDictionary.Add("payamount", _payamount)
    End Function
    ''' <summary>
    ''' colidx maps column names to reader ordinals, so only columns present in the result set are
    ''' read and the rest keep their current values. Each typed getter needs the column type to
    ''' match, or the read throws. Like _FromDictionary, it fills backing fields without
    ''' notifications and leaves cached employee objects in place.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim ordinal As Integer = 0
        If colidx.TryGetValue("timeclockno", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _timeclockno = 0
            Else
               _timeclockno = reader.GetInt32(ordinal)
            End If
        End If
        If colidx.TryGetValue("employeeno", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _employeeno = Nothing
            Else
               _employeeno = reader.GetInt32(ordinal)
            End If
        End If
        If colidx.TryGetValue("clock_in", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _clock_in = Nothing
            Else
               _clock_in = reader.GetDateTime(ordinal)
            End If
        End If
        If colidx.TryGetValue("clock_out", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _clock_out = Nothing
            Else
               _clock_out = reader.GetDateTime(ordinal)
            End If
        End If
        If colidx.TryGetValue("hours_worked", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _hours_worked = 0
            Else
               ' Math.Min caps the value at the 5,2 upper bound whatever the context's loading
               ' state. No lower bound is applied here.
               _hours_worked = Math.Min(reader.GetDecimal(ordinal), Main.MaxValuePrecisionScale(5,2))
            End If
        End If
        If colidx.TryGetValue("overtime_worked", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _overtime_worked = 0
            Else
               ' Same upper cap as hours_worked.
               _overtime_worked = Math.Min(reader.GetDecimal(ordinal), Main.MaxValuePrecisionScale(5,2))
            End If
        End If
        If colidx.TryGetValue("nighthours_worked", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _nighthours_worked = 0
            Else
               ' Same upper cap as hours_worked.
               _nighthours_worked = Math.Min(reader.GetDecimal(ordinal), Main.MaxValuePrecisionScale(5,2))
            End If
        End If
        If colidx.TryGetValue("is_publicholiday", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _is_publicholiday = False
            Else
               _is_publicholiday = reader.GetBoolean(ordinal)
            End If
        End If
        If colidx.TryGetValue("is_complete", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _is_complete = False
            Else
               _is_complete = reader.GetBoolean(ordinal)
            End If
        End If
        If colidx.TryGetValue("approved", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _approved = False
            Else
               _approved = reader.GetBoolean(ordinal)
            End If
        End If
        If colidx.TryGetValue("approvedbyno", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _approvedbyno = Nothing
            Else
               _approvedbyno = reader.GetInt32(ordinal)
            End If
        End If
        If colidx.TryGetValue("note", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _note = Nothing
            Else
               ' The note is read at full length; the 200-character cut happens only in the
               ' setter.
               _note = reader.GetString(ordinal)
            End If
        End If
        If colidx.TryGetValue("payamount", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _payamount = 0
            Else
               ' Capped at the 12,2 upper bound only, the same way the hour columns are read.
               _payamount = Math.Min(reader.GetDecimal(ordinal), Main.MaxValuePrecisionScale(12,2))
            End If
        End If
    End Sub
End Class
End Namespace
