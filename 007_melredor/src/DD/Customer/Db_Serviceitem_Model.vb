' Represents one row of DB_SERVICEITEM_MODEL as a DDbase entity with an integer key, a description
' capped at 255 characters and an optional makeno that refers to a DB_SERVICEITEM_MAKE row.
' Setters pass values through PropertyModify and raise PropertyHasChanged only on a real change,
' and the makeno setter can first confirm through the _ddx context that the make exists. The
' related make object is cached in _Make. loadMake fills it, and Make can fill it lazily when
' __AutoLoad is set. A makeno change clears it, and setMake sets the object and the key together.
' The dictionary and IDataReader routines write the backing fields directly for serialization and
' row loading.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

Namespace DD.Customer

<Serializable()> _
<DataContract()> _
Public Class Db_Serviceitem_Model
Inherits DDbase

#Region "Properties"

    Private _db_serviceitem_modelno As Integer
    Private _description As String
    ''' <summary>
    ''' Nothing means no make; the setter turns 0 into Nothing, while setMake and the direct-load
    ''' routines store keys without that step.
    ''' </summary>
    Private _makeno As System.Nullable(Of Integer)

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Cached related make, where Nothing means not loaded; the makeno setter clears it so the next
    ''' Make access reloads.
    ''' </summary>
    Private _Make As melredor.Customer.Db_Serviceitem_Make = Nothing

#End Region

#Region " System "


    ' Note cannot have static methods in subclasses so they have to be here.
    <IgnoreDataMember()> Public Overrides ReadOnly Property __table() As String
        Get
            Return "DB_SERVICEITEM_MODEL"
        End Get
    End Property

    <IgnoreDataMember()> Public Overrides Property __primarykey() As Object
        Get
            Return db_serviceitem_modelno
        End Get
        Set(ByVal value As Object)
            ' Assigning through the typed property converts the object to Integer and goes through
            ' the same PropertyModify and notification path as a direct set.
            db_serviceitem_modelno = value
        End Set
    End Property
    <IgnoreDataMember()> Public Overrides ReadOnly Property __pkcolname() As String
        Get
            return "db_serviceitem_modelno"
        End Get
    End Property
    Public ReadOnly Property db_serviceitem_modelno_NiceID() As String
        Get
            Return db_serviceitem_modelno.ToString
        End Get
    End Property

    ''' <summary>
    ''' primary key
    ''' </summary>
    <DataMember()> _
    Public Overridable Property db_serviceitem_modelno() As Integer
        Get
            Return _db_serviceitem_modelno
        End Get
        Set(ByVal value As Integer)
            Dim propertyHasChangedFlag As Boolean = False
            ' The value PropertyModify returns replaces the input before comparison, so any change
            ' it makes is what gets stored.
            value = PropertyModify("db_serviceitem_modelno", value)
            If _db_serviceitem_modelno <> value Then
                propertyHasChangedFlag = True
            End If
            If propertyHasChangedFlag = True Then
                _db_serviceitem_modelno = value
                PropertyHasChanged("db_serviceitem_modelno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' .common_desc is varchar(255)
    ''' a common description of the model.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property description() As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            Dim propertyHasChangedFlag As Boolean = False
            ' Truncating to the 255-character column width also forces the change flag, so a
            ' 300-character input raises PropertyHasChanged even when its first 255 characters
            ' equal the stored text.
            If Not value Is Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                propertyHasChangedFlag = True
            End If
            value = PropertyModify("description", value)
            ' Nothing assigned over Nothing is no change; otherwise strings are compared with
            ' Equals.
            If value Is Nothing Then
                If _description Is Nothing Then
                Else
                    propertyHasChangedFlag = True
                End If
            ElseIf Not value.Equals(_description) Then
                propertyHasChangedFlag = True
            End If
            If propertyHasChangedFlag = True Then
                _description = value
                PropertyHasChanged("description")
            End If
        End Set
    End Property
    ''' <summary>
    ''' .makeno corresponds to DB_SERVICEITEM_MAKE table
    ''' </summary>
    <DataMember()> _
    Public Overridable Property makeno() As System.Nullable(Of Integer)
        Get
            Return _makeno
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            If Not value Is Nothing AndAlso value = 0 Then value = Nothing 'sanitize 0 to Nothing
            Dim propertyHasChangedFlag As Boolean = False
            value = PropertyModify("makeno", value)
            If value Is Nothing Then
                If _makeno Is Nothing Then
                Else
                    propertyHasChangedFlag = True
                End If
            ElseIf Not value.Equals(_makeno) Then
                propertyHasChangedFlag = True
            End If
            If propertyHasChangedFlag = True Then
                ' The existence check runs only when a context is attached, the key is not
                ' Nothing, the context is not loading and __checkForeignExists is set; a missing
                ' make throws before any field changes.
                If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of melredor.Customer.Db_Serviceitem_Make)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("DB_SERVICEITEM_MAKE #{0} Does Not Exist In Database [Db_Serviceitem_Model]", value))
                    End If
                End If
                _Make = Nothing
                _makeno = value
                PropertyHasChanged("makeno")
            End If
        End Set
    End Property

#End Region

#Region " Foreign Methods "


#Region "Parent loadMake/isloadedMake/unloadMake"

    ''' <summary>
    ''' corresponds to DB_SERVICEITEM_MAKE table
    ''' </summary>
    <IgnoreDataMember(), JsonIgnore(), Browsable(True)> _
    Public Overridable ReadOnly Property Make() As melredor.Customer.Db_Serviceitem_Make
        Get
            ' With no makeno this returns Nothing. Otherwise an unloaded make is either loaded
            ' now, under __AutoLoad, or reported by exception. The result can still be Nothing,
            ' because loadMake returns silently when no context is attached.
            If Not _makeno.HasValue Then Return Nothing
            If _Make Is Nothing Then
                If __AutoLoad Then
                    loadMake()
                Else
                    Throw New Exception("Attempted to access Make before calling loadMake [DB_SERVICEITEM_MAKE]")
                End If
            End If
            Return _Make
        End Get
    End Property

    ''' <summary>
    ''' corresponds to DB_SERVICEITEM_MAKE table
    ''' </summary>
    Public ReadOnly Property makeno_NiceID() As String
        Get
            If Not Me.makeno.HasValue Then Return Nothing
            Return Me.makeno.ToString
        End Get
    End Property

    ''' <summary>
    ''' corresponds to DB_SERVICEITEM_MAKE table
    ''' </summary>
    Public Function isloadedMake() As Boolean
        If _Make Is Nothing Then Return False
        Return True
    End Function

    ''' <summary>
    ''' corresponds to DB_SERVICEITEM_MAKE table
    ''' </summary>
    Public Sub unloadMake()
        _Make = Nothing
    End Sub
#End Region

#Region "Parent loadMake/detached/classname"
    ''' <summary>
    ''' corresponds to DB_SERVICEITEM_MAKE table
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub loadMake(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim _ddx As MelreDorContext = Me._ddx
        If _ddx Is Nothing Then
            ' Under auto-load a missing context is not an error, and the make just stays unloaded.
            If __AutoLoad = True Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadMake")
        End If

        If Not _makeno.HasValue Then
            _Make = Nothing
            Exit Sub
        End If
        ' A loaded make is kept unless reload is requested or its primary key no longer matches
        ' makeno, which can happen after the direct-load routines change makeno without clearing
        ' the cache.
        If Not _Make Is Nothing AndAlso Not reload Then
            If _Make Is Nothing OrElse CType(_Make, IDDbase).__primarykey <> _makeno Then
            Else
                Exit Sub
            End If
        End If
        ' cached selects the context's LoadCached path instead of Load.
        If cached Then
            _Make = _ddx.LoadCached(Of melredor.Customer.Db_Serviceitem_Make)(_makeno)
        Else
            _Make = _ddx.Load(Of melredor.Customer.Db_Serviceitem_Make)(_makeno)
        End If

    End Sub

    ''' <summary>
    ''' corresponds to DB_SERVICEITEM_MAKE table
    ''' </summary>
    ''' <param name="ob"></param>
    Public Sub setMake(ByVal ob As melredor.Customer.Db_Serviceitem_Make)
        Dim propertyHasChangedFlag As Boolean
        ' The first check sets the flag from whether a different object is being attached. For a
        ' non-null object, the key comparison below then decides alone: a new object with the same
        ' key raises nothing, and a different key raises a makeno change.
        If isloadedMake() Then
            If Not ReferenceEquals(Me.Make, ob) Then
                propertyHasChangedFlag = True
            Else
                propertyHasChangedFlag = False
            End If
        Else
            propertyHasChangedFlag = True
        End If
        ' The object is attached before the keys are compared, and without the existence check the
        ' makeno setter performs.
        _Make = ob
        If ob Is Nothing Then
            _makeno = Nothing
        Else
            If _makeno IsNot Nothing AndAlso _makeno = CType(ob, IDDbase).__primarykey Then
                propertyHasChangedFlag = False
            Else
                _makeno = ob.__primarykey
                propertyHasChangedFlag = True
            End If
        End If
        If propertyHasChangedFlag Then PropertyHasChanged("makeno")
    End Sub

#End Region


#End Region

#Region " Serialization Support "

    Private Shared Function _Fields() as Dictionary(Of String,Type)
        ' Maps each serialized name to its expected type, which _SanitizeDictionary passes to the
        ' base SanitizeDictionary.
        Dim d As New Dictionary(Of String,Type)(3)
            d("db_serviceitem_modelno") = GetType(Integer)
            d("description") = GetType(String)
            d("makeno") = GetType(System.Nullable(Of Integer))
            d("Make") = GetType(System.Nullable(Of Integer))
        Return d
    End Function

    Public Overloads Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String,Object)
        Return SanitizeDictionary(_Fields(),dict)
    End Function

    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim d As Object = Nothing
        ' Absent keys leave their field untouched, and DBNull becomes Nothing, which stores 0 in
        ' the Integer key. Fields are written directly, so no truncation, foreign-key check or
        ' notification happens here.
        If dict.TryGetValue("db_serviceitem_modelno",d) Then
            If d Is DBNull.Value Then _db_serviceitem_modelno = Nothing Else _db_serviceitem_modelno = CType(d,System.Int32)
        End If
        If dict.TryGetValue("description",d) Then
            If d Is DBNull.Value Then _description = Nothing Else _description = CType(d,System.String)
        End If
        If dict.TryGetValue("makeno",d) Then
            If d Is DBNull.Value Then _makeno = Nothing Else _makeno = d
        End If
    End Sub

    Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim d As New Dictionary(Of String, Object)(3)
            d("db_serviceitem_modelno") = _db_serviceitem_modelno
            d("description") = _description
            ' A missing make is boxed as Nothing rather than DBNull.
            d("makeno") = _makeno
        Return d
    End Function

    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim i As Integer = 0
        ' Columns are found by name through colidx, so a result set without a column leaves that
        ' field unchanged; NULL maps to Nothing.
        If colidx.TryGetValue("db_serviceitem_modelno",i) Then
            If reader.IsDBNull(i) Then _db_serviceitem_modelno = Nothing Else _db_serviceitem_modelno = reader.GetInt32(i)
        End If
        If colidx.TryGetValue("description",i) Then
            If reader.IsDBNull(i) Then _description = Nothing Else _description = reader.GetString(i)
        End If
        If colidx.TryGetValue("makeno",i) Then
            If reader.IsDBNull(i) Then _makeno = Nothing Else _makeno = reader.GetInt32(i)
        End If
    End Sub

#End Region


End Class
End Namespace
