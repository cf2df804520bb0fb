' Maps one row of the EMP_LEAVE_SICK_IMAGE table to an entity with an integer key and two nullable
' foreign keys: one to a sick-leave record and one to a document image. Each foreign-key setter
' turns 0 into Nothing and passes the value through PropertyModify. It can then check that the
' referenced row exists, drops the cached related object and raises PropertyHasChanged. Related
' objects load lazily through the context in _ddx, either automatically when __AutoLoad is set or
' by calling the load method before reading the property. _FromSQLReader and _FromDictionary fill
' the backing fields directly, and _ToDictionary writes the three columns back out.
Imports melredor.Utility
Imports System.Runtime.Serialization
Imports Newtonsoft.Json
Imports System.ComponentModel
Imports melredor.DD.Employee
Imports melredor.Employee
Imports melredor.Common

Namespace DD.Employee


<Serializable> <DataContract> Public Class Emp_Leave_Sick_Image
    Inherits DDbase

#Region "Database Info"

    <IgnoreDataMember>
    Public Overrides ReadOnly Property __table As String
        Get
            Return "EMP_LEAVE_SICK_IMAGE"
        End Get
    End Property

    <IgnoreDataMember>
    Public Overrides Property __primarykey As Object
        Get
            Return sickleaveimageno
        End Get
        Set(ByVal value As Object)
            ' Assigns through the sickleaveimageno property rather than the field, so the Object
            ' value is converted to Integer and goes through the same change detection and
            ' notification.
            sickleaveimageno = value
        End Set
    End Property

    <IgnoreDataMember>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "sickleaveimageno"
        End Get
    End Property

    Public ReadOnly Property sickleaveimageno_NiceID As String
        Get
            ' Plain decimal text of the key, for example 42 gives "42".
            Return sickleaveimageno.ToString()
        End Get
    End Property

#End Region

#Region "Fields"

    Private _sickleaveimageno As Integer

    <DataMember> Public Overridable Property sickleaveimageno() As Integer
        Get
            Return _sickleaveimageno
        End Get
        Set(ByVal value As Integer)
            Dim __changed As Boolean = False
            ' The value returned by PropertyModify replaces the incoming one, so both the
            ' comparison and the stored value use it.
            value = PropertyModify("sickleaveimageno", value)
            ' Assigning the number already held marks nothing as changed, so no notification is
            ' raised.
            If _sickleaveimageno <> value Then : __changed = True : End If
            If __changed Then
                _sickleaveimageno = value
                PropertyHasChanged("sickleaveimageno")
            End If
        End Set
    End Property

    Private _sickleaveno As Nullable(Of Integer)

    <DataMember> Public Overridable Property sickleaveno() As Nullable(Of Integer)
        Get
            Return _sickleaveno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' Zero means no reference: setting 0 stores Nothing. A Nothing value passes unchanged,
            ' because comparing Nothing with 0 does not yield True.
            If value = 0 Then : value = Nothing : End If
            Dim __changed As Boolean = False
            value = PropertyModify("sickleaveno", value)
            ' A change is detected when going from a value to Nothing, or when Equals fails. Old 5
            ' and new 5 gives no change. Old Nothing and new 7 gives a change, because Equals
            ' against an empty nullable is False.
            If Not value.HasValue Then
                If _sickleaveno.HasValue Then : __changed = True : End If
            Else
                If Not value.Equals(_sickleaveno) Then : __changed = True : End If
            End If
            If __changed Then
                ' The existence check runs only with a context attached, a non-null value, the
                ' context not loading and __checkForeignExists set. If it throws
                ' DatabaseNotFoundException, nothing is stored and the old key stays.
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of Global.melredor.Employee.Emp_Leave_Sick)(value) Then Throw New DatabaseNotFoundException(String.Format("EMP_LEAVE_SICK #{0} Does Not Exist In Database [Emp_Leave_Sick_Image]", value))
                End If
                ' Clears the cached sick-leave object so the next read of Sickleave fetches the
                ' row for the new key instead of returning the old one.
                _Sickleave = Nothing
                _sickleaveno = value
                PropertyHasChanged("sickleaveno")
            End If
        End Set
    End Property

    <JsonIgnore, Browsable(True), IgnoreDataMember>
    Public Overridable ReadOnly Property Sickleave() As Global.melredor.Employee.Emp_Leave_Sick
        Get
            ' With no key it returns Nothing without touching the context.
            If Not _sickleaveno.HasValue Then : Return Nothing : End If
            If _Sickleave Is Nothing Then
                ' With __AutoLoad set but no context, loadSickleave exits quietly, so this getter
                ' can return Nothing even when sickleaveno has a value.
                If __AutoLoad Then loadSickleave() Else Throw New System.Exception("Attempted to access Sickleave before calling loadSickleave [EMP_LEAVE_SICK]")
            End If
            Return _Sickleave
        End Get
    End Property

    Public ReadOnly Property sickleaveno_NiceID() As String
        Get
            If Not sickleaveno.HasValue Then : Return Nothing : End If
            Dim ob As Nullable(Of Integer) = sickleaveno
            Return ob.ToString
        End Get
    End Property

    Private _Sickleave As Global.melredor.Employee.Emp_Leave_Sick = Nothing
    Public Function isloadedSickleave() As Boolean
        If _Sickleave Is Nothing Then : Return False : Else : Return True : End If
    End Function
    Public Sub unloadSickleave()
        _Sickleave = Nothing
    End Sub
    ''' <summary>
    ''' reload forces a fetch even when an object is already held; cached picks LoadCached over
    ''' Load.
    ''' </summary>
    Public Sub loadSickleave(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
        Dim __ddx As MelreDorContext = _ddx
        ' A missing context is silently ignored under __AutoLoad and raises an exception
        ' otherwise.
        If __ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New System.Exception("_ddx DataContext not set - loadSickleave")
            End If
        End If
        If Not _sickleaveno.HasValue Then
            _Sickleave = Nothing
            Exit Sub
        End If
        ' Skips the fetch only when an object is held, reload is False, and the held object's
        ' primary key equals the current sickleaveno. A key change therefore always leads to a
        ' fresh load.
        If Not _Sickleave Is Nothing AndAlso Not reload AndAlso (Not _Sickleave Is Nothing AndAlso Not (_Sickleave.__primarykey <> _sickleaveno)) Then : Exit Sub : End If
        If cached Then
            _Sickleave = __ddx.LoadCached(Of Global.melredor.Employee.Emp_Leave_Sick)(_sickleaveno)
        Else
            _Sickleave = __ddx.Load(Of Global.melredor.Employee.Emp_Leave_Sick)(_sickleaveno)
        End If
    End Sub
    ''' <summary>
    ''' Stores the given object and syncs sickleaveno to its primary key by writing the field
    ''' directly. This skips PropertyModify, the zero rule and the existence check. "sickleaveno" is
    ''' raised only when the key may have changed.
    ''' </summary>
    Public Sub setSickleave(ByVal ob As Global.melredor.Employee.Emp_Leave_Sick)
        Dim loadnew As Boolean
        If isloadedSickleave() Then
            ' Reading through the getter here triggers no load, because isloadedSickleave has just
            ' confirmed an object is held.
            If Not (Sickleave Is ob) Then
                loadnew = True
            Else
                loadnew = False
            End If
        Else
            loadnew = True
        End If
        _Sickleave = ob
        ' Passing Nothing clears the key. A notification follows unless the same
        ' Nothing-equivalent state was already loaded, that is, when nothing was loaded or a
        ' different object was.
        If ob Is Nothing Then
            _sickleaveno = Nothing
        ElseIf _sickleaveno = (ob).__primarykey Then
            loadnew = False
        Else
            _sickleaveno = ob.__primarykey
            loadnew = True
        End If
        If loadnew Then : PropertyHasChanged("sickleaveno") : End If
    End Sub

    Private _docimgno As Nullable(Of Integer)

    <DataMember> Public Overridable Property docimgno() As Nullable(Of Integer)
        Get
            Return _docimgno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' Same rules as sickleaveno: 0 becomes Nothing, PropertyModify may replace the value,
            ' and the existence check runs against C_Document_Image.
            If value = 0 Then : value = Nothing : End If
            Dim __changed As Boolean = False
            value = PropertyModify("docimgno", value)
            If Not value.HasValue Then
                If _docimgno.HasValue Then : __changed = True : End If
            Else
                If Not value.Equals(_docimgno) Then : __changed = True : End If
            End If
            If __changed Then
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of C_Document_Image)(value) Then Throw New DatabaseNotFoundException(String.Format("C_DOCUMENT_IMAGE #{0} Does Not Exist In Database [Emp_Leave_Sick_Image]", value))
                End If
                ' Drops the cached image object so Docimg reloads for the new key.
                _Docimg = Nothing
                _docimgno = value
                PropertyHasChanged("docimgno")
            End If
        End Set
    End Property

    <Browsable(True), JsonIgnore, IgnoreDataMember>
    Public Overridable ReadOnly Property Docimg() As C_Document_Image
        Get
            If Not _docimgno.HasValue Then : Return Nothing : End If
            If _Docimg Is Nothing Then
                ' Loads on demand under __AutoLoad, otherwise the caller must call loadDocimg
                ' first or this throws.
                If __AutoLoad Then loadDocimg() Else Throw New System.Exception("Attempted to access Docimg before calling loadDocimg [C_DOCUMENT_IMAGE]")
            End If
            Return _Docimg
        End Get
    End Property

    Public ReadOnly Property docimgno_NiceID() As String
        Get
            If Not docimgno.HasValue Then : Return Nothing : End If
            Dim ob As Nullable(Of Integer) = docimgno
            Return ob.ToString
        End Get
    End Property

    Private _Docimg As C_Document_Image = Nothing
    Public Function isloadedDocimg() As Boolean
        If _Docimg Is Nothing Then : Return False : Else : Return True : End If
    End Function
    Public Sub unloadDocimg()
        _Docimg = Nothing
    End Sub
    Public Sub loadDocimg(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
        Dim __ddx As MelreDorContext = _ddx
        If __ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New System.Exception("_ddx DataContext not set - loadDocimg")
            End If
        End If
        If Not _docimgno.HasValue Then
            _Docimg = Nothing
            Exit Sub
        End If
        ' Reuses the held image only when reload is False and its primary key still matches
        ' docimgno.
        If Not _Docimg Is Nothing AndAlso Not reload AndAlso (Not _Docimg Is Nothing AndAlso Not (_Docimg.__primarykey <> _docimgno)) Then : Exit Sub : End If
        If cached Then
            _Docimg = __ddx.LoadCached(Of C_Document_Image)(_docimgno)
        Else
            _Docimg = __ddx.Load(Of C_Document_Image)(_docimgno)
        End If
    End Sub
    ''' <summary>
    ''' Mirrors setSickleave: stores the object, copies its primary key into docimgno without the
    ''' setter's checks, and raises "docimgno" only when the key may have changed.
    ''' </summary>
    Public Sub setDocimg(ByVal ob As C_Document_Image)
        Dim loadnew As Boolean
        If isloadedDocimg() Then
            If Not (Docimg Is ob) Then
                loadnew = True
            Else
                loadnew = False
            End If
        Else
            loadnew = True
        End If
        _Docimg = ob
        If ob Is Nothing Then
            _docimgno = Nothing
        ElseIf _docimgno = (ob).__primarykey Then
            loadnew = False
        Else
            _docimgno = ob.__primarykey
            loadnew = True
        End If
        If loadnew Then : PropertyHasChanged("docimgno") : End If
    End Sub

#End Region

#Region "Constructor"

    ''' <summary>
    ''' A collection of {fieldname,fieldtype} for all fields in this entity
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, System.Type)
        ' The field map lists the column names plus the Sickleave and Docimg names, all with their
        ' declared types. SanitizeDictionary receives it as its field description.
        Dim dict As New Dictionary(Of String, System.Type)(3)
        dict("sickleaveimageno") = GetType(Integer)
        dict("sickleaveno") = GetType(Nullable(Of Integer))
        dict("Sickleave") = GetType(Nullable(Of Integer))
        dict("docimgno") = GetType(Nullable(Of Integer))
        dict("Docimg") = GetType(Nullable(Of Integer))
        Return dict
    End Function

    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields, dict)
    End Function

    ''' <summary>
    ''' Initialize from dictionary
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' With sanitize set, the dictionary first goes through SanitizeDictionary using this
        ' entity's field map.
        If sanitize Then : dict = _SanitizeDictionary(dict) : End If
        Dim value As Object = Nothing
        ' Only keys present in the dictionary are applied; absent keys leave their fields
        ' untouched. Values go straight into the backing fields, so no PropertyModify, zero rule,
        ' existence check or notification runs. Cached related objects are left as they are.
        If dict.TryGetValue("sickleaveimageno", value) Then
            If value Is DBNull.Value Then
                ' DBNull stores Nothing, which for the Integer key means 0.
                _sickleaveimageno = Nothing
            Else
                ' The Object value is converted implicitly to Integer, so a value that cannot
                ' convert raises an exception.
                _sickleaveimageno = value
            End If
        End If
        If dict.TryGetValue("sickleaveno", value) Then
            If value Is DBNull.Value Then
                _sickleaveno = Nothing
            Else
                _sickleaveno = value
            End If
        End If
        If dict.TryGetValue("docimgno", value) Then
            If value Is DBNull.Value Then
                _docimgno = Nothing
            Else
                _docimgno = value
            End If
        End If
    End Sub

    ''' <summary>
    ''' Convert to dictionary
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' Reads the backing fields, so an empty nullable key is stored as Nothing rather than
        ' DBNull.
        Dim dict As New Dictionary(Of String, Object)(3)
        dict("sickleaveimageno") = _sickleaveimageno
        dict("sickleaveno") = _sickleaveno
        dict("docimgno") = _docimgno
        Return dict
    End Function

    ''' <summary>
    ''' Initialize from SQL
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        ' Columns are found by name through colidx. A column missing from the result set leaves
        ' its field unchanged, and a NULL column stores Nothing. GetInt32 expects a 32-bit integer
        ' column.
        Dim ordinal As Integer = 0
        If colidx.TryGetValue("sickleaveimageno", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _sickleaveimageno = Nothing
            Else
                _sickleaveimageno = reader.GetInt32(ordinal)
            End If
        End If
        If colidx.TryGetValue("sickleaveno", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _sickleaveno = Nothing
            Else
                _sickleaveno = reader.GetInt32(ordinal)
            End If
        End If
        If colidx.TryGetValue("docimgno", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _docimgno = Nothing
            Else
                _docimgno = reader.GetInt32(ordinal)
            End If
        End If
    End Sub

#End Region

End Class

End Namespace
