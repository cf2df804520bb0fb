' Maps rows of the C_SCHED_RESOURCE table, keyed by resourceno, to an object holding a name and an
' optional employeeno link to an Employees record. Each property setter passes the value through
' PropertyModify and calls PropertyHasChanged only when the stored value actually differs. The
' employeeno setter can also confirm against the database that the employee exists. The linked
' Employees object is fetched lazily through the _ddx context by loadEmployee, either on first
' access of Employee when __AutoLoad is set or by an explicit call beforehand, and setEmployee
' keeps that object and the key in step. _FromDictionary, _ToDictionary and _FromSQLReader move
' raw column values straight in and out of the backing fields, bypassing the setter rules.
Imports System.Runtime.Serialization
Imports melredor.Employee
Imports nInt = System.Nullable(Of Integer)


Namespace DD.Common
<Serializable()> <DataContract()> Public Class C_Sched_Resource
    Inherits DDbase

    <IgnoreDataMember> Public Overrides ReadOnly Property __table() As String
        Get
            Return "C_SCHED_RESOURCE"
        End Get
    End Property
    ''' <summary>
    ''' Assigning the key goes through the typed resourceno setter, so it gets the same
    ''' PropertyModify call and change notification; the Object value is implicitly converted to
    ''' Integer.
    ''' </summary>
    <IgnoreDataMember> Public Overrides Property __primarykey() As Object
        Get
            Return resourceno
        End Get
        Set(ByVal value As Object)
            resourceno = value
        End Set
    End Property
    <IgnoreDataMember> Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "resourceno"
        End Get
    End Property


    Public Sub New()
    End Sub

    Public ReadOnly Property resourceno_NiceID() As String
        Get
            Return Me.resourceno.ToString()
        End Get
    End Property
    <DataMember> Public Overridable Property resourceno() As Integer
        Get
            Return _resourceno
        End Get
        Set(ByVal value As Integer)

            Dim changed As Boolean = False
            ' The value returned by PropertyModify, not the argument, is what gets compared and
            ' stored.
            value = PropertyModify("resourceno", value)

            If _resourceno <> value Then changed = True

            If changed Then
                _resourceno = value
                PropertyHasChanged("resourceno")
            End If
        End Set
    End Property
    Private _resourceno As Integer
    <DataMember> Public Overridable Property name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)

            Dim changed As Boolean = False
            ' Names longer than 255 characters are cut to their first 255 before PropertyModify
            ' sees them; for example, a 300-character name keeps characters 0 to 254.
            If value IsNot Nothing AndAlso value.Length > 255 Then value = value.Substring(0, 255) : changed = True

            value = PropertyModify("name", value)


            ' Nothing is tested separately because calling Equals on Nothing would throw; going
            ' from Nothing to Nothing raises no notification.
            If value Is Nothing Then
                If _name IsNot Nothing Then changed = True
            Else
                If Not value.Equals(_name) Then changed = True
            End If

            If changed Then
                _name = value
                PropertyHasChanged("name")
            End If
        End Set
    End Property
    Private _name As String
    <DataMember> Public Overridable Property employeeno() As nInt
        Get
            Return _employeeno
        End Get
        Set(ByVal value As nInt)
            ' Zero means no employee, so setting 0 stores Nothing; when value is already Nothing
            ' the comparison is not True and value stays as it is.
            If value = 0 Then value = Nothing

            Dim changed As Boolean = False


            value = PropertyModify("employeeno", value)


            If Not value.HasValue Then
                If _employeeno.HasValue Then changed = True
            Else
                If Not value.Equals(_employeeno) Then changed = True
            End If

            If changed Then
                ' The existence check runs only when a context is attached, a key is given, the
                ' context is not loading and __checkForeignExists is set. It throws before any
                ' field changes, so a rejected key leaves the old key and loaded Employee in
                ' place. Clearing _Employee afterwards makes the next Employee access fetch the
                ' new record.
                If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso (Not _ddx.Exists(Of Employees)(value)) Then Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [C_Sched_Resource]", value))
                Me._Employee = Nothing
                _employeeno = value
                PropertyHasChanged("employeeno")
            End If
        End Set
    End Property
    Private _employeeno As nInt

    Public ReadOnly Property employeeno_NiceID() As String
        Get
            ' Returns Nothing rather than an empty string when no employee is linked.
            If Not employeeno.HasValue Then Return Nothing
            Return Me.employeeno.ToString()
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when no key is set. An unloaded object is fetched on demand under
    ''' __AutoLoad; otherwise this throws, so callers without auto-load must call loadEmployee
    ''' first. With __AutoLoad but no context, loadEmployee returns silently and this property still
    ''' returns Nothing.
    ''' </summary>
    <IgnoreDataMember> <System.ComponentModel.Browsable(True)> <Newtonsoft.Json.JsonIgnore> Public Overridable ReadOnly Property Employee() As Employees
        Get
            If Not _employeeno.HasValue Then Return Nothing
            If Me._Employee Is Nothing Then
                If Me.__AutoLoad Then
                    loadEmployee(False, False)
                Else
                    Throw New System.Exception("Attempted to access Employee before calling loadEmployee [EMPLOYEES]")
                End If
            End If
            Return Me._Employee
        End Get

    End Property
    Private _Employee As Employees = Nothing

    Public Function isloadedEmployee() As Boolean
        If Me._Employee Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadEmployee()
        Me._Employee = Nothing
    End Sub

    ''' <summary>
    ''' Fetches only when reload is requested, nothing is loaded yet, or the loaded object's key no
    ''' longer matches _employeeno; cached picks LoadCached over Load. Without a context it throws,
    ''' unless __AutoLoad is set, in which case it returns without loading.
    ''' </summary>
    Public Sub loadEmployee(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = Me._ddx

        If ddx Is Nothing Then
            If Me.__AutoLoad Then Exit Sub
            Throw New System.Exception("_ddx DataContext not set - loadEmployee")
        End If

        If Not _employeeno.HasValue Then
            Me._Employee = Nothing
            Exit Sub
        End If

        If (reload OrElse Me._Employee Is Nothing OrElse Not Me._Employee.__primarykey = _employeeno) AndAlso _employeeno.HasValue Then
            If cached Then
                Me._Employee = ddx.LoadCached(Of Employees)(_employeeno)
            Else
                Me._Employee = ddx.Load(Of Employees)(_employeeno)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes _employeeno directly, so the setter's PropertyModify call and existence check are
    ''' skipped. Notification fires unless the key ends up unchanged: with key 5 stored and a
    ''' different object whose key is 5, changed starts True but is reset to False.
    ''' </summary>
    Public Sub setEmployee(ob As Employees)
        Dim changed As Boolean
        If isloadedEmployee() Then
            If Me.Employee IsNot ob Then
                changed = True
            Else
                changed = False
            End If
        Else
            changed = True
        End If

        Me._Employee = ob
        If ob Is Nothing Then
            ' Passing Nothing clears the key as well as the object.
            Me._employeeno = Nothing
        ElseIf _employeeno.HasValue AndAlso _employeeno = ob.__primarykey Then
            changed = False
        Else
            Me._employeeno = ob.__primarykey
            changed = True
        End If

        If changed Then PropertyHasChanged("employeeno")
    End Sub


    ''' <summary>
    ''' Column names and types that _SanitizeDictionary hands to DDbase.SanitizeDictionary.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, System.Type)
        Dim Fields As New Dictionary(Of String, System.Type)(3)
        Fields("resourceno") = GetType(System.Int32)
        Fields("name") = GetType(System.String)
        Fields("employeeno") = GetType(System.Nullable(Of System.Int32))
        Fields("Employee") = GetType(System.Nullable(Of System.Int32))
        Return Fields
    End Function
    Public Shared Shadows Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields, dict)
    End Function
    ''' <summary>
    ''' Writes backing fields directly, so no PropertyModify call, notification, truncation or
    ''' existence check applies. Keys absent from dict leave their field unchanged, and DBNull for
    ''' resourceno stores 0.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim o As Object = Nothing
        If dict.TryGetValue("resourceno", o) Then
            If o Is DBNull.Value Then
                Me._resourceno = Nothing
            Else
                Me._resourceno = CType(o, System.Int32)
            End If
        End If
        If dict.TryGetValue("name", o) Then
            If o Is DBNull.Value Then
                Me._name = Nothing
            Else
                Me._name = CType(o, System.String)
            End If
        End If
        If dict.TryGetValue("employeeno", o) Then
            If o Is DBNull.Value Then
                Me._employeeno = Nothing
            Else
                Me._employeeno = CType(o, System.Nullable(Of System.Int32))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Holds only the three stored columns; the loaded Employee object is not included.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(3)
        Dim o As Object
        o = _resourceno
        dict("resourceno") = o
        o = _name
        dict("name") = o
        o = _employeeno
        dict("employeeno") = o
        Return dict
    End Function

    ''' <summary>
    ''' Reads only the columns present in colidx, by ordinal, straight into the backing fields; a
    ''' NULL resourceno becomes 0 and a NULL employeeno becomes Nothing.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        Dim i As Integer = 0
        If colidx.TryGetValue("resourceno", i) Then
            If reader.IsDBNull(i) Then
                Me._resourceno = 0
            Else
                Me._resourceno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("name", i) Then
            If reader.IsDBNull(i) Then
                Me._name = Nothing
            Else
                Me._name = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("employeeno", i) Then
            If reader.IsDBNull(i) Then
                Me._employeeno = Nothing
            Else
                Me._employeeno = reader.GetInt32(i)
            End If
        End If

    End Sub

End Class
End Namespace
