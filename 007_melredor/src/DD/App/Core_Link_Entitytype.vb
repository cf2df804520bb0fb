' Maps one CORE_LINK_ENTITYTYPE row, keyed by entitytypeno, to an object. The object also holds an
' optional number that links to a Core_Link_Main row, plus a name capped at 255 characters. Each
' setter passes the new value through PropertyModify, ignores a write that would leave the stored
' value the same, and reports a real change through PropertyHasChanged. The linked Core_Link_Main
' object is cached apart from its number and is filled only by loadLinkmain or setLinkmain. The
' data functions copy raw fields to and from dictionaries and readers without going through the
' setters.
Imports System.ComponentModel
Imports Newtonsoft.Json
Imports System.Linq.Expressions
Imports System.Runtime.Serialization

Namespace DD.App
<Serializable()> _
<DataContract()> _
Public Class Core_Link_Entitytype
    Inherits DDbase


    Private _entitytypeno As Integer
    ''' <summary>
    ''' _linkmainno is the stored foreign key. _Linkmain caches the object loaded for it and stays
    ''' Nothing until loadLinkmain or setLinkmain fills it.
    ''' </summary>
    Private _linkmainno As Nullable(Of Integer)
    Private _Linkmain As melredor.App.Core_Link_Main = Nothing
    Private _name As String


    Public Sub New()
        MyBase.New()
    End Sub


    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "CORE_LINK_ENTITYTYPE"
        End Get
    End Property


    ''' <summary>
    ''' Reads and writes go through the entitytypeno property, so setting the key runs
    ''' PropertyModify and raises a change event. A value that CType cannot turn into an Integer
    ''' throws.
    ''' </summary>
    <IgnoreDataMember()> _
        Public Overrides Property __primarykey() As Object
        Get
            Return entitytypeno
        End Get
        Set(value As Object)
            entitytypeno = CType(value, Integer)
        End Set
    End Property


    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "entitytypeno"
        End Get
    End Property


Public ReadOnly Property entitytypeno_NiceID() As String
        Get
            Return entitytypeno.ToString()
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property entitytypeno() As Integer
        Get
            Return _entitytypeno
        End Get
        Set(value As Integer)
            Dim notifyChange As Boolean = False

            ' The comparison below uses the value that PropertyModify returns, so an incoming
            ' change that it maps back to the current value raises no event.
            value = PropertyModify("entitytypeno", value)

            If _entitytypeno = value Then
                Exit Property
            Else
                notifyChange = True
            End If

            If notifyChange Then
                _entitytypeno = value
                PropertyHasChanged("entitytypeno")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()> _
            Public Overridable Property linkmainno() As Nullable(Of Integer)
        Get
            Return _linkmainno
        End Get
        Set(value As Nullable(Of Integer))
            Dim notifyChange As Boolean = False

            ' Zero is folded into Nothing, so 0 means no link. Comparing a Nothing value with 0
            ' gives Nothing, which If treats as false, so Nothing passes through unchanged.
            If value = 0 Then value = Nothing

            value = PropertyModify("linkmainno", value)


            If value Is Nothing Then
                If _linkmainno Is Nothing Then
                    Exit Property
                Else
                    notifyChange = True
                End If
            ElseIf Not _linkmainno Is Nothing AndAlso value.Equals(_linkmainno) Then
                Exit Property
            Else
                notifyChange = True
            End If

            If notifyChange Then
                ' A non-null key is checked against the database only when a context is attached,
                ' the context is not loading and __checkForeignExists is set. If the
                ' Core_Link_Main row is missing, the setter throws before any field changes.
                If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.App.Core_Link_Main)(value) Then Throw New DatabaseNotFoundException(String.Format("CORE_LINK_MAIN #{0} Does Not Exist In Database [Core_Link_Entitytype]", value))
                ' Clearing the cache keeps it from pointing at the old row, so the next Linkmain
                ' read loads the new one.
                _Linkmain = Nothing
                _linkmainno = value
                PropertyHasChanged("linkmainno")
            End If
        End Set
    End Property


    <System.Runtime.Serialization.IgnoreDataMember()> _
    <System.ComponentModel.Browsable(True), JsonIgnore()> Public Overridable ReadOnly Property Linkmain() As melredor.App.Core_Link_Main
        Get
            ' With a key but no cached object, the getter loads under __AutoLoad and throws
            ' otherwise. Under __AutoLoad with no context, loadLinkmain exits quietly, so the
            ' getter can still return Nothing.
            If _linkmainno Is Nothing Then Return Nothing
            If _Linkmain Is Nothing Then
                If __AutoLoad Then
                    loadLinkmain()
                Else
                    Throw New System.Exception("Attempted to access Linkmain before calling loadLinkmain [CORE_LINK_MAIN]")
                End If
            End If
            Return _Linkmain
        End Get
    End Property
    Public ReadOnly Property linkmainno_NiceID() As String
        Get
            If linkmainno Is Nothing Then Return Nothing
            Return linkmainno.ToString()
        End Get
    End Property

    Public Function isloadedLinkmain() As Boolean
        If _Linkmain Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Sub unloadLinkmain()
        _Linkmain = Nothing
    End Sub

    Public Sub loadLinkmain(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim lddx As MelreDorContext = _ddx
        If lddx Is Nothing Then
            If __AutoLoad Then Exit Sub
            Throw New System.Exception("_ddx DataContext not set - loadLinkmain")
        End If
        If _linkmainno Is Nothing Then
            _Linkmain = Nothing
            Exit Sub
        End If
        ' The fetch is skipped only when an object is cached, reload is False and the cached key
        ' still equals _linkmainno. A mismatched key or reload = True forces a new load.
        If Not _Linkmain Is Nothing AndAlso Not reload AndAlso Not (_Linkmain Is Nothing OrElse _Linkmain.__primarykey <> _linkmainno) Then Exit Sub
        If cached Then _Linkmain = lddx.LoadCached(Of melredor.App.Core_Link_Main)(_linkmainno)
        If cached = False Then _Linkmain = lddx.Load(Of melredor.App.Core_Link_Main)(_linkmainno)
    End Sub

    ''' <summary>
    ''' Sets the object and its number together without using the linkmainno setter, so neither
    ''' PropertyModify nor the existence check runs. Example: with _linkmainno = 5, an object keyed
    ''' 5 is stored with no event, while one keyed 7 sets the number to 7 and raises the event.
    ''' Passing Nothing always raises it.
    ''' </summary>
    Public Sub setLinkmain(ByVal ob As melredor.App.Core_Link_Main)
        Dim notifyChange As Boolean
        If isloadedLinkmain() Then
            If Not Linkmain Is ob Then
                notifyChange = True
            Else
                notifyChange = False
            End If
        Else
            notifyChange = True
        End If
        _Linkmain = ob
        If ob Is Nothing Then
            _linkmainno = Nothing
        Else
            If Not _linkmainno Is Nothing AndAlso _linkmainno = ob.__primarykey Then
                notifyChange = False
            Else
                _linkmainno = Convert.ToInt32(ob.__primarykey)
                notifyChange = True
            End If
        End If
        If notifyChange Then PropertyHasChanged("linkmainno")
    End Sub
    <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property name() As String
        Get
            Return _name
        End Get
        Set(value As String)
            Dim notifyChange As Boolean = False

            ' Longer strings are cut to their first 255 characters before PropertyModify sees
            ' them, so a 300-character name is stored as its first 255.
            If (Not value Is Nothing) AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                notifyChange = True
            End If

            value = PropertyModify("name", value)


            If value Is Nothing Then
                If _name Is Nothing Then
                    Exit Property
                Else
                    notifyChange = True
                End If
            ElseIf value.Equals(_name) Then
                Exit Property
            Else
                notifyChange = True
            End If

            If notifyChange Then
                _name = value
                PropertyHasChanged("name")
            End If
        End Set
    End Property
#Region "Data Functions"

    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim l As New Dictionary(Of String, Type)(3)
        l("entitytypeno") = GetType(Integer)
        l("linkmainno") = GetType(Nullable(Of Integer))
        l("Linkmain") = GetType(Nullable(Of Integer))
        l("name") = GetType(String)
        Return l
    End Function

    Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Writes the backing fields directly, so no truncation, check or event runs, and any cached
    ''' Linkmain is kept. A missing key leaves its field alone, and DBNull clears it, which sets the
    ''' Integer key to 0.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim o As Object = Nothing
        If dict.TryGetValue("entitytypeno", o) Then
            If o Is System.DBNull.Value Then
                _entitytypeno = Nothing
            Else
                _entitytypeno = CType(o, Integer)
            End If
        End If
        If dict.TryGetValue("linkmainno", o) Then
            If o Is System.DBNull.Value Then
                _linkmainno = Nothing
            Else
                _linkmainno = CType(o, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("name", o) Then
            If o Is System.DBNull.Value Then
                _name = Nothing
            Else
                _name = CType(o, String)
            End If
        End If
    End Sub
    ''' <summary>
    ''' A missing linkmainno becomes a null entry rather than DBNull, and the cached Linkmain object
    ''' is not included.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(3)
        dict("entitytypeno") = _entitytypeno
        dict("linkmainno") = _linkmainno
        dict("name") = _name
        Return dict
    End Function
    ''' <summary>
    ''' colidx maps column names to reader ordinals. A column absent from it is skipped, and its
    ''' field keeps its value.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As System.Collections.Generic.Dictionary(Of String, Integer))
        Dim i As Integer = 0
        If colidx.TryGetValue("entitytypeno", i) Then
            If reader.IsDBNull(i) Then
                _entitytypeno = Nothing
            Else
                _entitytypeno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("linkmainno", i) Then
            If reader.IsDBNull(i) Then
                _linkmainno = Nothing
            Else
                _linkmainno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("name", i) Then
            If reader.IsDBNull(i) Then
                _name = Nothing
            Else
                _name = reader.GetString(i)
            End If
        End If
    End Sub
#End Region

End Class

End Namespace
