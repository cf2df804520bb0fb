' Holds one row of the C_GRIDREPORT_DEFAULT table: an integer key, a form name and three optional
' keys that point at employee, security group and report rows. Each of those keys is paired with
' an object that is loaded only when needed. Setters pass values through PropertyModify, store
' them only when they really differ, and report them with PropertyHasChanged, while the reference
' setters can also check through _ddx that the target row exists. Each reference follows one
' cycle: the key setter drops the held object, loadX fetches it by key, and setX writes object and
' key together.
Namespace DD.Common

<Serializable()>
<System.Runtime.Serialization.DataContract()>
Public Class C_Gridreport_Default
Inherits DDbase

    '** AUTO GENERATED CODE - DO NOT ALTER **

    'PRIMARY KEY NAME
    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "C_GRIDREPORT_DEFAULT"
        End Get
    End Property
    ''' <summary>
    ''' Reads and writes go through the gridreportdefaultno property, so a key assigned here is
    ''' converted implicitly from Object to Integer and still passes PropertyModify and change
    ''' notification.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides Property __primarykey As Object
        Get
            Return gridreportdefaultno
        End Get
        Set(value As Object)
            gridreportdefaultno = value
        End Set
    End Property
    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "gridreportdefaultno"
        End Get
    End Property
    ''' <summary>
    ''' Because the field is a plain Integer, an unset key shows here as "0" rather than Nothing.
    ''' </summary>
    Public ReadOnly Property gridreportdefaultno_NiceID() As String
        Get
            Return gridreportdefaultno.ToString
        End Get
    End Property

    'GRIDREPORTDEFAULTNO
    Private _gridreportdefaultno As Integer
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property gridreportdefaultno() As Integer
        Get
            Return Me._gridreportdefaultno
        End Get
        Set(value As Integer)
            Dim hasChanges As Boolean = False

            ' Whatever PropertyModify returns replaces the incoming value, so the comparison and
            ' the stored value both use its result.
            value = PropertyModify("gridreportdefaultno", value)

            ' Notification fires only when the stored number actually differs, so assigning the
            ' same key twice raises at most one change.
            If Me._gridreportdefaultno <> value Then hasChanges = True
            If hasChanges Then
                Me._gridreportdefaultno = value
                PropertyHasChanged("gridreportdefaultno")
            End If
        End Set
    End Property

    'FORMNAME
    Private _formname As String
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property formname() As String
        Get
            Return Me._formname
        End Get
        Set(value As String)
            Dim hasChanges As Boolean = False
            ' Text longer than 300 characters is cut to its first 300 and the change flag is
            ' forced on, so a 350-character value whose first 300 characters equal the stored text
            ' still raises PropertyHasChanged.
            If Not IsNothing(value) AndAlso value.Length > 300 Then value = value.Substring(0, 300) : hasChanges = True

            value = PropertyModify("formname", value)

            ' A Nothing value is tested by reference because calling Equals on it would throw; a
            ' non-null value compared with a stored Nothing makes Equals return False and so
            ' counts as a change.
            If value Is Nothing Then
                If Not Me._formname Is Nothing Then hasChanges = True
            Else
                If Not value.Equals(Me._formname) Then hasChanges = True
            End If
            If hasChanges Then
                Me._formname = value
                PropertyHasChanged("formname")
            End If
        End Set
    End Property

    'EMPNO
    Private _empno As Integer?
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property empno() As Integer?
        Get
            Return Me._empno
        End Get
        Set(value As Integer?)
            Dim hasChanges As Boolean = False
            ' Zero means no employee. Assigning 0 while 5 is stored becomes Nothing and counts as
            ' a change. When value is already Nothing, the comparison yields Nothing, which If
            ' treats as False, so the value stays Nothing.
            If value = 0 Then value = Nothing

            value = PropertyModify("empno", value)

            If value Is Nothing Then
                If Me._empno IsNot Nothing Then hasChanges = True
            Else
                If Not value.Equals(Me._empno) Then hasChanges = True
            End If
            If hasChanges Then
                ' The existence check runs only when a context is attached, the new key is not
                ' Nothing, the context is not loading and __checkForeignExists is set. It runs
                ' before any field is written, so a thrown DatabaseNotFoundException leaves the
                ' old key and object in place.
                If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                    If Not _ddx.Exists(Of melredor.Employee.Employees)(value) Then Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [C_Gridreport_Default]", value))
                End If
                ' The held employee belongs to the old key, so it is dropped and the next Emp
                ' access loads the row for the new key.
                _Emp = Nothing
                Me._empno = value
                PropertyHasChanged("empno")
            End If
        End Set
    End Property
    'EMP

    Private _Emp As melredor.Employee.Employees = Nothing
    <Newtonsoft.Json.JsonIgnore()>
    <System.Runtime.Serialization.IgnoreDataMember()>
    <System.ComponentModel.Browsable(True)>
    Public Overridable ReadOnly Property Emp() As melredor.Employee.Employees
        Get
            ' With no key the reference is empty and no load is attempted.
            If Not _empno.HasValue Then Return Nothing
            ' When nothing is held, __AutoLoad decides between loading on demand and throwing.
            ' With autoload on but no context attached, loadEmp returns without loading, so this
            ' getter then yields Nothing.
            If _Emp Is Nothing Then If __AutoLoad Then loadEmp() Else Throw New System.Exception("Attempted to access Emp before calling loadEmp [EMPLOYEES]")
            Return Me._Emp
        End Get
    End Property
    Public ReadOnly Property empno_NiceID() As String
        Get
            ' Returns Nothing instead of an empty string when no employee key is set.
            If Not empno.HasValue Then Return Nothing
            Return empno.ToString
        End Get
    End Property
    Public Function isloadedEmp() As Boolean
        If _Emp Is Nothing Then Return False Else Return True
    End Function
    Public Sub unloadEmp()
        _Emp = Nothing
    End Sub
    ''' <summary>
    ''' Fetches the employee for _empno from _ddx, using LoadCached when cached is True and Load
    ''' otherwise; reload forces a new fetch even when an object is already held.
    ''' </summary>
    Public Sub loadEmp(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            ' Without a context, autoload mode leaves the reference as it is, while an explicit
            ' load call throws instead.
            If __AutoLoad Then Exit Sub ' do nothing. already matches database, so it doesn't need to be reloaded
            Throw New System.Exception("_ddx DataContext not set - loadEmp")
        Else '"Load method called"
            ' A missing key clears any held object so that the object cannot outlive its key.
            If Not _empno.HasValue Then
                _Emp = Nothing
                Exit Sub
            End If
            ' The fetch is skipped only when an object is held, reload is False and the held
            ' object's primary key equals _empno. For example, an object held for key 4 while
            ' _empno is 6 is replaced by the row for 6.
            If Not _Emp Is Nothing AndAlso Not reload AndAlso (_Emp Is Nothing OrElse _Emp.__primarykey = _empno) Then
                '_Emp is already loaded and doesn't need to be reloaded, or it cannot be reloaded because of the lack of a with statement inside the datacontext
            Else
                If cached Then
                    _Emp = ddx.LoadCached(Of melredor.Employee.Employees)(_empno)
                Else
                    _Emp = ddx.Load(Of melredor.Employee.Employees)(_empno)
                End If
            End If
            'end of Load method
        End If
    End Sub
    ''' <summary>
    ''' Attaches an employee object and copies its key straight into _empno, so PropertyModify and
    ''' the existence check of the empno setter do not run here.
    ''' </summary>
    Public Sub setEmp(ByVal ob As melredor.Employee.Employees)
        Dim changed As Boolean
        ' The first guess compares by reference with the loaded object, and when nothing is loaded
        ' yet it always counts as a change.
        If isloadedEmp() Then
            If Not ob Is Emp Then
                changed = True
            Else
                changed = False
            End If
        Else
            changed = True
        End If
        _Emp = ob
        ' With _empno 7 and an object whose key is 7, changed ends False and no notification is
        ' raised, though the object is still stored. With key 9, _empno becomes 9 through
        ' Convert.ToInt32 and a change is raised. With Nothing, the key is cleared and changed
        ' keeps its earlier value.
        If ob Is Nothing Then _empno = Nothing Else If _empno.HasValue AndAlso _empno = ob.__primarykey Then changed = False Else _empno = Convert.ToInt32(ob.__primarykey) : changed = True

        If changed Then
            PropertyHasChanged("empno")
        End If
    End Sub
    'SECGROUPNO
    Private _secgroupno As Integer?
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property secgroupno() As Integer?
        Get
            Return Me._secgroupno
        End Get
        Set(value As Integer?)
            Dim hasChanges As Boolean = False
            ' Uses the same zero-to-Nothing rule as empno, so 0 clears the security group
            ' reference.
            If value = 0 Then value = Nothing

            value = PropertyModify("secgroupno", value)

            If value Is Nothing Then
                If Me._secgroupno IsNot Nothing Then hasChanges = True
            Else
                If Not value.Equals(Me._secgroupno) Then hasChanges = True
            End If
            If hasChanges Then
                If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                    ' The check runs under the same conditions as for empno, here against security
                    ' group rows; the message names the missing key and this table.
                    If Not _ddx.Exists(Of melredor.Common.C_Security_Group)(value) Then Throw New DatabaseNotFoundException(String.Format("C_SECURITY_GROUP #{0} Does Not Exist In Database [C_Gridreport_Default]", value))
                End If
                ' Drops the object held for the old security group so that Secgroup reloads for
                ' the new key.
                _Secgroup = Nothing
                Me._secgroupno = value
                PropertyHasChanged("secgroupno")
            End If
        End Set
    End Property
    'SECGROUP

    Private _Secgroup As melredor.Common.C_Security_Group = Nothing
    <System.Runtime.Serialization.IgnoreDataMember()>
    <System.ComponentModel.Browsable(True)>
    <Newtonsoft.Json.JsonIgnore()>
    Public Overridable ReadOnly Property Secgroup() As melredor.Common.C_Security_Group
        Get
            If Not _secgroupno.HasValue Then Return Nothing
            ' Follows the same load-or-throw rule as Emp, driven by __AutoLoad.
            If _Secgroup Is Nothing Then If __AutoLoad Then loadSecgroup() Else Throw New System.Exception("Attempted to access Secgroup before calling loadSecgroup [C_SECURITY_GROUP]")
            Return Me._Secgroup
        End Get
    End Property
    Public ReadOnly Property secgroupno_NiceID() As String
        Get
            If Not secgroupno.HasValue Then Return Nothing
            Return secgroupno.ToString
        End Get
    End Property
    Public Function isloadedSecgroup() As Boolean
        If _Secgroup Is Nothing Then Return False Else Return True
    End Function
    Public Sub unloadSecgroup()
        _Secgroup = Nothing
    End Sub
    Public Sub loadSecgroup(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then Exit Sub ' do nothing. already matches database, so it doesn't need to be reloaded
            Throw New System.Exception("_ddx DataContext not set - loadSecgroup")
        Else '"Load method called"
            If Not _secgroupno.HasValue Then
                _Secgroup = Nothing
                Exit Sub
            End If
            ' The held security group is kept only when reload is False and its primary key still
            ' equals _secgroupno; otherwise it is fetched again, cached or not.
            If Not _Secgroup Is Nothing AndAlso Not reload AndAlso (_Secgroup Is Nothing OrElse _Secgroup.__primarykey = _secgroupno) Then
                '_Secgroup is already loaded and doesn't need to be reloaded, or it cannot be reloaded because of the lack of a with statement inside the datacontext
            Else
                If cached Then
                    _Secgroup = ddx.LoadCached(Of melredor.Common.C_Security_Group)(_secgroupno)
                Else
                    _Secgroup = ddx.Load(Of melredor.Common.C_Security_Group)(_secgroupno)
                End If
            End If
            'end of Load method
        End If
    End Sub
    Public Sub setSecgroup(ByVal ob As melredor.Common.C_Security_Group)
        Dim changed As Boolean
        If isloadedSecgroup() Then
            If Not ob Is Secgroup Then
                changed = True
            Else
                changed = False
            End If
        Else
            changed = True
        End If
        _Secgroup = ob
        ' The object's key is converted with Convert.ToInt32 and stored directly. A matching key
        ' suppresses the notification even when a different object instance was passed.
        If ob Is Nothing Then _secgroupno = Nothing Else If _secgroupno.HasValue AndAlso _secgroupno = ob.__primarykey Then changed = False Else _secgroupno = Convert.ToInt32(ob.__primarykey) : changed = True

        If changed Then
            PropertyHasChanged("secgroupno")
        End If
    End Sub
    'REPORTNO
    Private _reportno As Integer?
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property reportno() As Integer?
        Get
            Return Me._reportno
        End Get
        Set(value As Integer?)
            Dim hasChanges As Boolean = False
            ' A report number of 0 is stored as Nothing, as with the other references.
            If value = 0 Then value = Nothing

            value = PropertyModify("reportno", value)

            If value Is Nothing Then
                If Me._reportno IsNot Nothing Then hasChanges = True
            Else
                If Not value.Equals(Me._reportno) Then hasChanges = True
            End If
            If hasChanges Then
                If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                    ' The report row must exist when checking applies; otherwise the key and held
                    ' report stay as they were.
                    If Not _ddx.Exists(Of melredor.Common.C_Reportstoprint)(value) Then Throw New DatabaseNotFoundException(String.Format("C_REPORTSTOPRINT #{0} Does Not Exist In Database [C_Gridreport_Default]", value))
                End If
                _Report = Nothing
                Me._reportno = value
                PropertyHasChanged("reportno")
            End If
        End Set
    End Property
    'REPORT

    Private _Report As melredor.Common.C_Reportstoprint = Nothing
    <System.ComponentModel.Browsable(True)>
    <Newtonsoft.Json.JsonIgnore()>
    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overridable ReadOnly Property Report() As melredor.Common.C_Reportstoprint
        Get
            If Not _reportno.HasValue Then Return Nothing
            ' The getter loads on demand under __AutoLoad and otherwise requires loadReport to
            ' have been called first.
            If _Report Is Nothing Then If __AutoLoad Then loadReport() Else Throw New System.Exception("Attempted to access Report before calling loadReport [C_REPORTSTOPRINT]")
            Return Me._Report
        End Get
    End Property
    Public ReadOnly Property reportno_NiceID() As String
        Get
            If Not reportno.HasValue Then Return Nothing
            Return reportno.ToString
        End Get
    End Property
    Public Function isloadedReport() As Boolean
        If _Report Is Nothing Then Return False Else Return True
    End Function
    Public Sub unloadReport()
        _Report = Nothing
    End Sub
    ''' <summary>
    ''' Follows the same rules as loadEmp: there is no fetch without a key, and a held report with a
    ''' matching key is reused unless reload is set.
    ''' </summary>
    Public Sub loadReport(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then Exit Sub ' do nothing. already matches database, so it doesn't need to be reloaded
            Throw New System.Exception("_ddx DataContext not set - loadReport")
        Else '"Load method called"
            If Not _reportno.HasValue Then
                _Report = Nothing
                Exit Sub
            End If
            If Not _Report Is Nothing AndAlso Not reload AndAlso (_Report Is Nothing OrElse _Report.__primarykey = _reportno) Then
                '_Report is already loaded and doesn't need to be reloaded, or it cannot be reloaded because of the lack of a with statement inside the datacontext
            Else
                If cached Then
                    _Report = ddx.LoadCached(Of melredor.Common.C_Reportstoprint)(_reportno)
                Else
                    _Report = ddx.Load(Of melredor.Common.C_Reportstoprint)(_reportno)
                End If
            End If
            'end of Load method
        End If
    End Sub
    Public Sub setReport(ByVal ob As melredor.Common.C_Reportstoprint)
        Dim changed As Boolean
        If isloadedReport() Then
            If Not ob Is Report Then
                changed = True
            Else
                changed = False
            End If
        Else
            changed = True
        End If
        _Report = ob
        ' setReport writes _reportno without the report setter, so a report attached here skips
        ' PropertyModify and the existence check.
        If ob Is Nothing Then _reportno = Nothing Else If _reportno.HasValue AndAlso _reportno = ob.__primarykey Then changed = False Else _reportno = Convert.ToInt32(ob.__primarykey) : changed = True

        If changed Then
            PropertyHasChanged("reportno")
        End If
    End Sub
    ''' <summary>
    ''' Maps each field name to its .NET type for SanitizeDictionary. The names Emp, Secgroup and
    ''' Report are listed with the same Integer? type as their key columns. A capacity of 5 is only
    ''' an initial size, and the eight entries simply grow the dictionary.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim dict As New Dictionary(Of String, Type)(5)
        dict("gridreportdefaultno") = GetType(Integer)
        dict("formname") = GetType(String)
        dict("empno") = GetType(Integer?)
        dict("Emp") = GetType(Integer?)
        dict("secgroupno") = GetType(Integer?)
        dict("Secgroup") = GetType(Integer?)
        dict("reportno") = GetType(Integer?)
        dict("Report") = GetType(Integer?)
        Return dict
    End Function

    ''' <summary>
    ''' Shadows the base member so that this type's field map is used; _FromDictionary runs incoming
    ''' dictionaries through it when sanitize is True.
    ''' </summary>
    Public Shared Shadows Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields, dict)
    End Function

    ''' <summary>
    ''' Assigns the backing fields directly, so these values skip truncation, zero-to-Nothing,
    ''' existence checks and PropertyHasChanged. Keys absent from dict leave their fields unchanged.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim o As Object = Nothing
        ' DBNull becomes Nothing, which for this Integer field means 0; other values are converted
        ' implicitly.
        If dict.TryGetValue("gridreportdefaultno", o) Then If o Is DBNull.Value Then _gridreportdefaultno = Nothing Else _gridreportdefaultno = o
        If dict.TryGetValue("formname", o) Then If o Is DBNull.Value Then _formname = Nothing Else _formname = o
        ' DirectCast needs the boxed value to be an Integer or Nothing, and a boxed Long or
        ' Decimal raises InvalidCastException.
        If dict.TryGetValue("empno", o) Then If o Is DBNull.Value Then _empno = Nothing Else _empno = DirectCast(o, Integer?)
        If dict.TryGetValue("secgroupno", o) Then If o Is DBNull.Value Then _secgroupno = Nothing Else _secgroupno = DirectCast(o, Integer?)
        If dict.TryGetValue("reportno", o) Then If o Is DBNull.Value Then _reportno = Nothing Else _reportno = DirectCast(o, Integer?)
    End Sub
    ''' <summary>
    ''' Emits only the five column values and none of the loaded objects; unset nullable keys appear
    ''' as Nothing rather than DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(5)
        dict("gridreportdefaultno") = _gridreportdefaultno
        dict("formname") = _formname
        dict("empno") = _empno
        dict("secgroupno") = _secgroupno
        dict("reportno") = _reportno
        Return dict
    End Function
    ''' <summary>
    ''' colidx maps column names to reader ordinals, so columns missing from the result keep their
    ''' current values and the column order in the query does not matter.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim i As Integer = 0
        If colidx.TryGetValue("gridreportdefaultno", i) Then If reader.IsDBNull(i) Then _gridreportdefaultno = Nothing Else _gridreportdefaultno = reader.GetInt32(i)
        If colidx.TryGetValue("formname", i) Then If reader.IsDBNull(i) Then _formname = Nothing Else _formname = reader.GetString(i)
        ' GetInt32 expects an integer column at this ordinal; a NULL becomes Nothing without the
        ' zero rule being applied.
        If colidx.TryGetValue("empno", i) Then If reader.IsDBNull(i) Then _empno = Nothing Else _empno = reader.GetInt32(i)
        If colidx.TryGetValue("secgroupno", i) Then If reader.IsDBNull(i) Then _secgroupno = Nothing Else _secgroupno = reader.GetInt32(i)
        If colidx.TryGetValue("reportno", i) Then If reader.IsDBNull(i) Then _reportno = Nothing Else _reportno = reader.GetInt32(i)
    End Sub
    'end of class 
End Class
'Namespace
End Namespace
