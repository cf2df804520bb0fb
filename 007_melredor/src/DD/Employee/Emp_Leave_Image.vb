' Represents one row of the EMP_LEAVE_IMAGE table, which links a leave record to a document image
' through two nullable foreign keys. Each key setter turns 0 into Nothing and passes the value
' through PropertyModify. When the key really changes, the setter checks that the target exists,
' drops the cached related object and raises PropertyHasChanged. The related objects are fetched
' lazily by loadLeave and loadDocimg, either explicitly or from the Leave and Docimg getters when
' __AutoLoad is set. _FromSQLReader and _FromDictionary write the backing fields directly, so they
' skip change notification and existence checks.
Imports melredor.Employee
Imports melredor.Common

Namespace DD.Employee
<Serializable(), Runtime.Serialization.DataContract()> _
Public Class Emp_Leave_Image
    Inherits DDbase

    ''' <summary>
    ''' Backing field for the primary key. Readers and dictionaries write it directly, and a null
    ''' value becomes 0.
    ''' </summary>
    Private _leaveimageno As Integer
    ''' <summary>
    ''' A Nothing value means no leave is linked. _Leave is only meaningful while it matches this
    ''' id.
    ''' </summary>
    Private _leaveno As Nullable(Of Integer)
    ''' <summary>
    ''' Cached Emp_Leave for _leaveno. Nothing means not loaded yet, and the leaveno setter resets
    ''' it whenever the id changes.
    ''' </summary>
    Private _Leave As Global.melredor.Employee.Emp_Leave = Nothing
    Private _docimgno As Nullable(Of Integer)
    Private _Docimg As C_Document_Image = Nothing

    ''' <summary>
    ''' Returns name of the database table that stores this information
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table As String
        Get
            Return "EMP_LEAVE_IMAGE"
        End Get
    End Property

    ''' <summary>
    ''' The setter routes through the leaveimageno property, so PropertyModify and change
    ''' notification apply to generic key writes too.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides Property __primarykey As Object
        Get
            Return leaveimageno
        End Get
        Set(value As Object)
            leaveimageno = value
        End Set
    End Property
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "leaveimageno"
        End Get
    End Property

    Public ReadOnly Property leaveimageno_NiceID As String
        Get
            Return leaveimageno.ToString
        End Get
    End Property

    <Runtime.Serialization.DataMember()> _
    Public Overridable Property leaveimageno As Integer
        Get
            Return _leaveimageno
        End Get
        Set(value As Integer)
            Dim haschanged As Boolean = False
            ' PropertyModify may replace the incoming value. Comparison and notification use the
            ' replaced value, so a value it maps back to the current one raises nothing.
            value = PropertyModify("leaveimageno", value)
            If value <> _leaveimageno Then
                haschanged = True
            End If
            If haschanged Then
                _leaveimageno = value
                PropertyHasChanged("leaveimageno")
            End If
        End Set
    End Property

    <Runtime.Serialization.DataMember()> _
    Public Overridable Property leaveno As Nullable(Of Integer)
        Get
            Return _leaveno
        End Get
        Set(value As Nullable(Of Integer))
            ' Zero counts as no link; for example, setting 0 stores Nothing. A Nothing value makes
            ' the comparison yield Nothing, which If treats as False.
            If value = 0 Then value = Nothing
            Dim haschanged As Boolean = False
            value = Me.PropertyModify("leaveno", value)
            ' Nothing to Nothing is no change, Nothing to 5 or 5 to Nothing is a change, and 5 to
            ' 5 is no change, because Equals compares the values.
            If (Not value.HasValue) Then
                If (_leaveno Is Nothing) Then
                Else
                    haschanged = True
                End If
            ElseIf (Not value.Equals(_leaveno)) Then
                haschanged = True
            End If
            If haschanged Then
                ' Existence is checked only with an attached context, a non-empty id, no load in
                ' progress and __checkForeignExists on; otherwise any id is accepted.
                If _ddx IsNot Nothing AndAlso value.HasValue AndAlso ((Not _ddx._loading) And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Employee.Emp_Leave)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("EMP_LEAVE #{0} Does Not Exist In Database [Emp_Leave_Image]", value))
                End If
                ' Drops the cached object so the next Leave access fetches the new id instead of
                ' returning the old record.
                _Leave = Nothing
                _leaveno = value
                PropertyHasChanged("leaveno")
            End If
        End Set
    End Property

    <Newtonsoft.Json.JsonIgnore()> _
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Leave As Global.melredor.Employee.Emp_Leave
        Get
            ' With no key the getter returns Nothing without touching the context. With __AutoLoad
            ' but no context, loadLeave exits quietly and Nothing is returned.
            If (Not _leaveno.HasValue) Then Return Nothing
            If _Leave Is Nothing Then
                If __AutoLoad Then
                    loadLeave()
                Else
                    Throw New System.Exception("Attempted to access Leave before calling loadLeave [EMP_LEAVE]")
                End If
            End If
            Return _Leave
        End Get
    End Property

    Public ReadOnly Property leaveno_NiceID As String
        Get
            If (Not leaveno.HasValue) Then Return Nothing
            Dim t = leaveno
            Return t.ToString
        End Get
    End Property

    Public Function isloadedLeave() As Boolean
        If _Leave Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadLeave()
        _Leave = Nothing
    End Sub

    ''' <summary>
    ''' reload forces a fetch even when a matching object is held, and cached picks ddx.LoadCached
    ''' over ddx.Load.
    ''' </summary>
    Public Sub loadLeave(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New System.Exception("_ddx DataContext not set - loadLeave")
            End If
        End If
        If Not _leaveno.HasValue Then
            _Leave = Nothing
            Exit Sub
        End If
        ' The fetch is skipped only when the held object's key still equals _leaveno and reload is
        ' False.
        If _Leave IsNot Nothing AndAlso Not reload AndAlso _Leave.__primarykey = _leaveno Then
            ' Don't reload
        Else
            If cached Then
                _Leave = ddx.LoadCached(Of Global.melredor.Employee.Emp_Leave)(_leaveno)
            Else
                _Leave = ddx.Load(Of Global.melredor.Employee.Emp_Leave)(_leaveno)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the object and its key together without PropertyModify or an existence check. For
    ''' example, with _leaveno 5 and ob keyed 7, _leaveno becomes 7 and leaveno is notified.
    ''' </summary>
    Public Sub setLeave(ob As Global.melredor.Employee.Emp_Leave)
        Dim haschanged As Boolean
        If isloadedLeave() Then
            ' isloadedLeave is True here, so the Leave getter just returns _Leave and cannot
            ' trigger a load or throw.
            haschanged = (Not Leave Is ob)
        Else
            haschanged = True
        End If

        _Leave = ob
        If ob Is Nothing Then
            _leaveno = Nothing
        Else
            ' A different instance with the same id as the current key raises no notification,
            ' though the new instance is still stored.
            If _leaveno IsNot Nothing AndAlso _leaveno = ob.__primarykey Then
                haschanged = False
            Else
                _leaveno = Convert.ToInt32(ob.__primarykey)
                haschanged = True
            End If
        End If

        If haschanged Then
            PropertyHasChanged("leaveno")
        End If
    End Sub

    <Runtime.Serialization.DataMember()> _
    Public Overridable Property docimgno As Nullable(Of Integer)
        Get
            Return _docimgno
        End Get
        Set(value As Nullable(Of Integer))
            ' Same rules as leaveno: 0 becomes Nothing, the value passes through PropertyModify,
            ' and existence is checked against C_Document_Image.
            If value = 0 Then value = Nothing
            Dim haschanged As Boolean = False
            value = Me.PropertyModify("docimgno", value)
            If (Not value.HasValue) Then
                If (_docimgno Is Nothing) Then
                Else
                    haschanged = True
                End If
            ElseIf (Not value.Equals(_docimgno)) Then
                haschanged = True
            End If
            If haschanged Then
                If _ddx IsNot Nothing AndAlso value.HasValue AndAlso ((Not _ddx._loading) And __checkForeignExists) AndAlso Not _ddx.Exists(Of C_Document_Image)(value) Then
                    Throw New DatabaseNotFoundException(String.Format("C_DOCUMENT_IMAGE #{0} Does Not Exist In Database [Emp_Leave_Image]", value))
                End If
                ' Clears the cached image so Docimg reloads for the new id.
                _Docimg = Nothing
                _docimgno = value
                PropertyHasChanged("docimgno")
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <Newtonsoft.Json.JsonIgnore()> _
    Public Overridable ReadOnly Property Docimg As C_Document_Image
        Get
            ' Works like Leave: no key returns Nothing; otherwise it loads lazily under __AutoLoad
            ' or throws if the image was never loaded.
            If (Not _docimgno.HasValue) Then Return Nothing
            If _Docimg Is Nothing Then
                If __AutoLoad Then
                    loadDocimg()
                Else
                    Throw New System.Exception("Attempted to access Docimg before calling loadDocimg [C_DOCUMENT_IMAGE]")
                End If
            End If
            Return _Docimg
        End Get
    End Property

    Public ReadOnly Property docimgno_NiceID As String
        Get
            If (Not docimgno.HasValue) Then Return Nothing
            Dim t = docimgno
            Return t.ToString
        End Get
    End Property

    Public Function isloadedDocimg() As Boolean
        If _Docimg Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadDocimg()
        _Docimg = Nothing
    End Sub

    ''' <summary>
    ''' Mirrors loadLeave for the document image, including the quiet exit when __AutoLoad is set
    ''' and no context is attached.
    ''' </summary>
    Public Sub loadDocimg(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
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
        If _Docimg IsNot Nothing AndAlso Not reload AndAlso _Docimg.__primarykey = _docimgno Then
            ' Don't reload
        Else
            If cached Then
                _Docimg = ddx.LoadCached(Of C_Document_Image)(_docimgno)
            Else
                _Docimg = ddx.Load(Of C_Document_Image)(_docimgno)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors setLeave: a matching id suppresses notification, and a Nothing object clears the
    ''' key.
    ''' </summary>
    Public Sub setDocimg(ob As C_Document_Image)
        Dim haschanged As Boolean
        If isloadedDocimg() Then
            haschanged = (Not Docimg Is ob)
        Else
            haschanged = True
        End If

        _Docimg = ob
        If ob Is Nothing Then
            _docimgno = Nothing
        Else
            If _docimgno IsNot Nothing AndAlso _docimgno = ob.__primarykey Then
                haschanged = False
            Else
                _docimgno = Convert.ToInt32(ob.__primarykey)
                haschanged = True
            End If
        End If

        If haschanged Then
            PropertyHasChanged("docimgno")
        End If
    End Sub

    ''' <summary>
    ''' Maps each field name to its expected type for DDbase.SanitizeDictionary. A new map is built
    ''' on every call.
    ''' </summary>
    Private Shared Function _Fields() As Generic.Dictionary(Of String, Type)
        Return New Dictionary(Of String, Type) From { _
        {"leaveimageno", GetType(Integer)}, _
        {"leaveno", GetType(Nullable(Of Integer))}, _
        {"Leave", GetType(Nullable(Of Integer))}, _
        {"docimgno", GetType(Nullable(Of Integer))}, _
        {"Docimg", GetType(Nullable(Of Integer))} _
        }
    End Function
    ''' <summary>
    ''' Delegates to the shared sanitizer with this class's field map before values are applied.
    ''' </summary>
    Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields, dict)
    End Function
    ''' <summary>
    ''' Only keys present in dict are applied, and missing keys leave fields unchanged. DBNull
    ''' clears a field.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then
            dict = _SanitizeDictionary(dict)
        End If
        Dim newval As Object = Nothing
        If dict.TryGetValue("leaveimageno", newval) Then
            If newval Is DBNull.Value Then
                ' Assigning Nothing to an Integer stores 0.
                _leaveimageno = Nothing
            Else
                _leaveimageno = CType(newval, Integer)
            End If
        End If
        If dict.TryGetValue("leaveno", newval) Then
            If newval Is DBNull.Value Then
                _leaveno = Nothing
            Else
                ' A boxed Integer such as 12 converts to a Nullable holding 12.
                _leaveno = CType(newval, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("docimgno", newval) Then
            If newval Is DBNull.Value Then
                _docimgno = Nothing
            Else
                _docimgno = CType(newval, Nullable(Of Integer))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Emits only the three key fields, not the related objects, with Nothing for links that are
    ''' not set.
    ''' </summary>
    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)
        dict("leaveimageno") = _leaveimageno
        dict("leaveno") = _leaveno
        dict("docimgno") = _docimgno
        Return dict
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals, so columns missing from the result set leave
    ''' their fields untouched. GetInt32 expects integer columns.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As System.Collections.Generic.Dictionary(Of String, Integer))
        Dim i As Integer = 0
        If colidx.TryGetValue("leaveimageno", i) Then
            If reader.IsDBNull(i) Then
                ' A null primary key column is stored as 0.
                _leaveimageno = Nothing
            Else
                _leaveimageno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("leaveno", i) Then
            If reader.IsDBNull(i) Then
                _leaveno = Nothing
            Else
                _leaveno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("docimgno", i) Then
            If reader.IsDBNull(i) Then
                _docimgno = Nothing
            Else
                _docimgno = reader.GetInt32(i)
            End If
        End If
    End Sub

End Class

End Namespace
