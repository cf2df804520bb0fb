' Maps a DB_SERVICEITEM_IMAGE row, which links one DB_SERVICEITEMS row to one C_DOCUMENT_IMAGE row
' through two nullable integer keys. Each key has a cached related object: the no-suffix property
' reads it, load* fetches it through the _ddx MelreDorContext, unload* drops it, and set* assigns
' object and key together. The key setters treat 0 as no value, can check that the target row
' exists before storing, and clear the cached object so it is fetched again for the new key. The
' dictionary and reader loaders write keys straight into the fields and leave the cached objects
' untouched.
Imports System.Runtime.Serialization
Imports Newtonsoft.Json
Imports System.ComponentModel
Imports melredor.DD.Common
Imports melredor.DD.Util

Namespace DD.Customer

    <Serializable(), DataContract()> Public Class Db_Serviceitem_Image
        Inherits DDbase

#Region " Properties "

        ''' <summary>
        ''' Key of this row; it is 0 when unset or when a DBNull is loaded.
        ''' </summary>
        Private _serviceitemimageno As Integer
        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __table As String
            Get
                Return "DB_SERVICEITEM_IMAGE"
            End Get
        End Property
        ''' <summary>
        ''' The Object setter goes through serviceitemno-image's typed property, so PropertyModify
        ''' and change notification apply after a run-time conversion to Integer.
        ''' </summary>
        <IgnoreDataMember()> _
        Public Overrides Property __primarykey As Object
            Get
                Return serviceitemimageno
            End Get
            Set(value As Object)
                serviceitemimageno = value
            End Set
        End Property
        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return "serviceitemimageno"
            End Get
        End Property
        Public ReadOnly Property serviceitemimageno_NiceID As String
            Get
                Return serviceitemimageno.ToString()
            End Get
        End Property
        <DataMember()> _
        Public Overridable Property serviceitemimageno As Integer
            Get
                Return _serviceitemimageno
            End Get
            Set(ByVal value As Integer)
                Dim haschanged As Boolean = False
                value = PropertyModify("serviceitemimageno", value)
                If _serviceitemimageno <> value Then
                    haschanged = True
                End If
                If haschanged Then
                    _serviceitemimageno = value
                    Me.PropertyHasChanged("serviceitemimageno")
                End If
            End Set
        End Property


        Private _serviceitemno As Nullable(Of Integer)
        <DataMember()> _
        Public Overridable Property serviceitemno As Nullable(Of Integer)
            Get
                Return _serviceitemno
            End Get
            Set(ByVal value As Nullable(Of Integer))
                ' A key of 0 is stored as no value. For an empty input, the lifted comparison
                ' yields Nothing, which If treats as false, so the value stays empty.
                If value = 0 Then value = Nothing
                Dim haschanged As Boolean = False
                value = PropertyModify("serviceitemno", value)
                ' The first branch catches clearing a set key. Otherwise Nullable.Equals decides,
                ' and two empty values compare equal, so they are no change.
                If Not value.HasValue AndAlso _serviceitemno.HasValue Then
                    haschanged = True
                ElseIf Not value.Equals(_serviceitemno) Then
                    haschanged = True
                End If
                If haschanged Then
                    ' The existence check runs only with a context present, a non-empty value, the
                    ' context not loading, and __checkForeignExists set. It runs before anything
                    ' is stored, so a throw leaves both the key and the cached object unchanged.
                    If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                        If Not _ddx.Exists(Of Global.melredor.Customer.Db_Serviceitems)(value) Then Throw New DatabaseNotFoundException(String.Format("DB_SERVICEITEMS #{0} Does Not Exist In Database [Db_Serviceitem_Image]", value))
                    End If
                    ' Drops the cached object so the next read fetches the row for the new key.
                    _Serviceitem = Nothing
                    _serviceitemno = value
                    Me.PropertyHasChanged("serviceitemno")
                End If
            End Set
        End Property


        Private _Serviceitem As Global.melredor.Customer.Db_Serviceitems = Nothing
        <JsonIgnore()> <IgnoreDataMember()> <Browsable(True)> _
        Public Overridable ReadOnly Property Serviceitem As Global.melredor.Customer.Db_Serviceitems
            Get
                ' With no key the result is Nothing and nothing is fetched. Without a cached
                ' object, __AutoLoad decides between loading and throwing. The load can return
                ' without fetching when there is no context, so this can still yield Nothing while
                ' a key is set.
                If Not _serviceitemno.HasValue Then Return Nothing
                If _Serviceitem Is Nothing Then
                    If __AutoLoad Then
                        loadServiceitem()
                    Else
                        Throw New System.Exception("Attempted to access Serviceitem before calling loadServiceitem [DB_SERVICEITEMS]")
                    End If
                End If
                Return _Serviceitem
            End Get
        End Property
        Public ReadOnly Property serviceitemno_NiceID As String
            Get
                ' Yields Nothing rather than empty text when no key is set.
                If Not serviceitemno.HasValue Then Return Nothing
                Return serviceitemno.ToString
            End Get
        End Property
        Public Function isloadedServiceitem() As Boolean
            If _Serviceitem Is Nothing Then Return False
            Return True
        End Function
        Public Sub unloadServiceitem()
            _Serviceitem = Nothing
        End Sub
        ''' <summary>
        ''' With no context, __AutoLoad makes this a silent no-op; otherwise it throws. A fetch
        ''' happens only when nothing is cached, when reload is requested, or when the cached
        ''' object's primary key no longer matches serviceitemno. cached chooses LoadCached over
        ''' Load.
        ''' </summary>
        Public Sub loadServiceitem(Optional reload As Boolean = False, Optional cached As Boolean = False)
            Dim ddx As MelreDorContext = _ddx
            If ddx Is Nothing Then
                If __AutoLoad Then
                    Exit Sub
                Else
                    Throw New System.Exception("_ddx DataContext not set - loadServiceitem")
                End If
            End If
            If Not _serviceitemno.HasValue Then
                _Serviceitem = Nothing
            Else
                If _Serviceitem Is Nothing OrElse reload OrElse _Serviceitem.__primarykey <> _serviceitemno Then
                    If cached Then
                        _Serviceitem = ddx.LoadCached(Of Global.melredor.Customer.Db_Serviceitems)(_serviceitemno)
                    Else
                        _Serviceitem = ddx.Load(Of Global.melredor.Customer.Db_Serviceitems)(_serviceitemno)
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' Assigns the object and keeps serviceitemno in step with its primary key, bypassing
        ''' PropertyModify and the existence check. The comparison against the loaded object decides
        ''' only the Nothing case; for a non-null object the key comparison overrides it. Example:
        ''' with key 12, an object keyed 12 raises no notification, while one keyed 15 sets the key
        ''' to 15 and notifies. Passing Nothing clears the key and notifies whenever an object was
        ''' loaded or none was loaded.
        ''' </summary>
        Public Sub setServiceitem(ByVal ob As Global.melredor.Customer.Db_Serviceitems)
            Dim haschanged As Boolean
            If isloadedServiceitem() Then
                If Me.Serviceitem Is ob Then
                    haschanged = False
                Else
                    haschanged = True
                End If
            Else
                haschanged = True
            End If
            _Serviceitem = ob
            If ob Is Nothing Then
                _serviceitemno = Nothing
            Else
                If _serviceitemno.HasValue AndAlso _serviceitemno = ob.__primarykey Then
                    haschanged = False
                Else
                    _serviceitemno = ob.__primarykey
                    haschanged = True
                End If
            End If
            If haschanged Then
                Me.PropertyHasChanged("serviceitemno")
            End If
        End Sub


        Private _docimgno As Nullable(Of Integer)
        <DataMember()> _
        Public Overridable Property docimgno As Nullable(Of Integer)
            Get
                Return _docimgno
            End Get
            Set(ByVal value As Nullable(Of Integer))
                ' As with serviceitemno, 0 becomes no value before PropertyModify sees it.
                If value = 0 Then value = Nothing
                Dim haschanged As Boolean = False
                value = PropertyModify("docimgno", value)
                ' Clearing a set key counts as a change; otherwise Nullable.Equals compares the
                ' two values, with empty equal to empty.
                If Not value.HasValue AndAlso _docimgno.HasValue Then
                    haschanged = True
                ElseIf Not value.Equals(_docimgno) Then
                    haschanged = True
                End If
                If haschanged Then
                    ' The C_DOCUMENT_IMAGE existence check has the same four conditions and runs
                    ' before the field is touched, so a missing row throws
                    ' DatabaseNotFoundException and leaves the old key in place.
                    If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                        If Not _ddx.Exists(Of Global.melredor.Common.C_Document_Image)(value) Then Throw New DatabaseNotFoundException(String.Format("C_DOCUMENT_IMAGE #{0} Does Not Exist In Database [Db_Serviceitem_Image]", value))
                    End If
                    ' Clearing the cached image forces Docimg to fetch the row for the new key.
                    _Docimg = Nothing
                    _docimgno = value
                    Me.PropertyHasChanged("docimgno")
                End If
            End Set
        End Property


        Private _Docimg As Global.melredor.Common.C_Document_Image = Nothing
        <JsonIgnore()> <IgnoreDataMember()> <Browsable(True)> _
        Public Overridable ReadOnly Property Docimg As Global.melredor.Common.C_Document_Image
            Get
                ' Returns Nothing when docimgno is empty. Otherwise it loads on demand under
                ' __AutoLoad or throws if the image was never loaded.
                If Not _docimgno.HasValue Then Return Nothing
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
                If Not docimgno.HasValue Then Return Nothing
                Return docimgno.ToString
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
        ''' The same rules as loadServiceitem apply: no context means exit or throw depending on
        ''' __AutoLoad. The image is refetched only when missing, when reload is requested, or when
        ''' it is keyed differently from docimgno.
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
            Else
                If _Docimg Is Nothing OrElse reload OrElse _Docimg.__primarykey <> _docimgno Then
                    If cached Then
                        _Docimg = ddx.LoadCached(Of Global.melredor.Common.C_Document_Image)(_docimgno)
                    Else
                        _Docimg = ddx.Load(Of Global.melredor.Common.C_Document_Image)(_docimgno)
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' Sets the cached image and docimgno together without PropertyModify or the existence
        ''' check. A notification is raised unless the object's primary key already equals docimgno,
        ''' or the same object was already loaded and Nothing is passed.
        ''' </summary>
        Public Sub setDocimg(ByVal ob As Global.melredor.Common.C_Document_Image)
            Dim haschanged As Boolean
            If isloadedDocimg() Then
                If Me.Docimg Is ob Then
                    haschanged = False
                Else
                    haschanged = True
                End If
            Else
                haschanged = True
            End If
            _Docimg = ob
            If ob Is Nothing Then
                _docimgno = Nothing
            Else
                If _docimgno.HasValue AndAlso _docimgno = ob.__primarykey Then
                    haschanged = False
                Else
                    _docimgno = ob.__primarykey
                    haschanged = True
                End If
            End If
            If haschanged Then
                Me.PropertyHasChanged("docimgno")
            End If
        End Sub
#End Region

#Region " Constructors "

        Public Sub New()
            MyBase.New()
        End Sub


#End Region

#Region " Public Methods "

        ''' <summary>
        ''' Type map for SanitizeDictionary. Besides the three columns it lists the Serviceitem and
        ''' Docimg names, typed as nullable integers.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim fd As New Dictionary(Of String, Type)(3)
            fd.Add("serviceitemimageno", GetType(Integer))
            fd.Add("serviceitemno", GetType(Nullable(Of Integer)))
            fd.Add("Serviceitem", GetType(Nullable(Of Integer)))
            fd.Add("docimgno", GetType(Nullable(Of Integer)))
            fd.Add("Docimg", GetType(Nullable(Of Integer)))
            Return fd
        End Function
        Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return SanitizeDictionary(_Fields(), dict)
        End Function
        ''' <summary>
        ''' Present keys overwrite fields, and DBNull clears them. serviceitemimageno becomes 0 and
        ''' the links become empty. Values are not passed through the setters, so 0 is not turned
        ''' into an empty key and no existence check or notification occurs.
        ''' </summary>
        Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            If sanitize Then dict = _SanitizeDictionary(dict)
            Dim val As Object = Nothing
            If dict.TryGetValue("serviceitemimageno", val) Then
                If val Is DBNull.Value Then
                    _serviceitemimageno = Nothing
                Else
                    _serviceitemimageno = val
                End If
            End If
            If dict.TryGetValue("serviceitemno", val) Then
                If val Is DBNull.Value Then
                    _serviceitemno = Nothing
                Else
                    _serviceitemno = val
                End If
            End If
            If dict.TryGetValue("docimgno", val) Then
                If val Is DBNull.Value Then
                    _docimgno = Nothing
                Else
                    _docimgno = val
                End If
            End If
        End Sub
        ''' <summary>
        ''' Exports the three stored keys; an empty link boxes to Nothing.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim dict As New Dictionary(Of String, Object)(3)
            dict.Add("serviceitemimageno", _serviceitemimageno)
            dict.Add("serviceitemno", _serviceitemno)
            dict.Add("docimgno", _docimgno)
            Return dict
        End Function
        ''' <summary>
        ''' Reads only columns found in colidx. A non-null link column is read as Int32 and wrapped
        ''' in the nullable field, and DBNull leaves it empty.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
            Dim iOrd As Integer = Nothing
            If colidx.TryGetValue("serviceitemimageno", iOrd) Then
                If reader.IsDBNull(iOrd) Then
                    _serviceitemimageno = Nothing
                Else
                    _serviceitemimageno = reader.GetInt32(iOrd)
                End If
            End If
            If colidx.TryGetValue("serviceitemno", iOrd) Then
                If reader.IsDBNull(iOrd) Then
                    _serviceitemno = Nothing
                Else
                    _serviceitemno = reader.GetInt32(iOrd)
                End If
            End If
            If colidx.TryGetValue("docimgno", iOrd) Then
                If reader.IsDBNull(iOrd) Then
                    _docimgno = Nothing
                Else
                    _docimgno = reader.GetInt32(iOrd)
                End If
            End If
        End Sub

#End Region

    End Class

End Namespace
