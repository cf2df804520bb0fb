' Maps rows of the CORE_EVENT_LOG and CORE_EVENT_SUBSCRIBER tables onto typed properties on top of
' DDbase. Each public setter passes the new value through PropertyModify, compares the result with
' the stored field and calls PropertyHasChanged only on a difference; string setters first cut the
' value to the column width. Rows come in through _FromDictionary or _FromSQLReader, which write
' backing fields directly, and go out through _ToDictionary keyed by column name. A log row points
' at a subscriber through sub_idno (column "sub_id"), and the subscriber object is fetched lazily
' by loadSub_Id through the _ddx context.
Imports System.Runtime.Serialization


Namespace DD.App

'**** DD_TABLE_wREPLICATE """CORE_EVENT_LOG""" ****

<Serializable()> _
<DataContract()> _
Public Class Core_Event_Log
    Inherits global.melredor.DDbase

    
    ''' <summary>
    ''' Backing field for the key; the loaders write it directly, and the log_id setter writes it
    ''' only when the value differs.
    ''' </summary>
    Private _log_id As Integer
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "CORE_EVENT_LOG"
        End Get
    End Property

    <IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            ' The base-typed key delegates to log_id, so setting __primarykey goes through the
            ' log_id setter and its change tracking, with the Object converted implicitly to
            ' Integer.
            Return log_id
        End Get
        Set(ByVal value As Object)
            log_id = value
        End Set
    End Property

    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            ' Matches the "log_id" key used by the dictionary and reader loaders.
            Return "log_id"
        End Get
    End Property

    Public ReadOnly Property log_id_NiceID() As String
        Get
            Return log_id.ToString()
        End Get
    End Property

    <DataMember()> _
    Public Overridable Property log_id() As Integer
        Get
            Return _log_id
        End Get
        Set(ByVal value As Integer)
            Dim dohaschange As Boolean = False
            ' PropertyModify runs before the comparison, so whatever it returns is what gets
            ' compared and stored.
            value = PropertyModify("log_id", value)
            ' Assigning the value already held raises no PropertyHasChanged.
            If _log_id <> value Then dohaschange = True
            If dohaschange Then
                _log_id = value
                PropertyHasChanged("log_id")
            End If
        End Set
    End Property

    Private _sub_idno As Nullable(Of Integer)
    <DataMember()> _
    Public Overridable Property sub_idno() As Nullable(Of Integer)
        Get
            Return _sub_idno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' Zero means no subscriber: 0 becomes Nothing before any other step, so this setter
            ' never stores 0. When value is already Nothing, the comparison yields Nothing and the
            ' If is skipped.
            If value = 0 Then value = Nothing
            Dim dohaschange As Boolean = False
            value = PropertyModify("sub_idno", value)
            ' Nothing to Nothing is no change, Nothing to 5 or 5 to Nothing is a change, and 5 to
            ' 5 compares equal through Equals.
            If Not value.HasValue Then
                If _sub_idno.HasValue Then dohaschange = True
            Else
                If Not value.Equals(_sub_idno) Then dohaschange = True
            End If
            If dohaschange Then
                'has changed and is not nothing - check db
                If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.App.Core_Event_Subscriber)(value) Then
                    Throw New DatabaseNotFoundException($"CORE_EVENT_SUBSCRIBER #{value} Does Not Exist In Database [Core_Event_Log]")
                End If
                ' Drops the cached subscriber so the next Sub_Id access loads the one matching the
                ' new id.
                _Sub_Id = Nothing
                _sub_idno = value
                PropertyHasChanged("sub_idno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cached subscriber object; Nothing means not yet loaded or no id.
    ''' </summary>
    Private _Sub_Id As Global.melredor.App.Core_Event_Subscriber = Nothing
    <Newtonsoft.Json.JsonIgnore(), IgnoreDataMember(), System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Sub_Id() As Global.melredor.App.Core_Event_Subscriber
        Get
            ' With no id this returns Nothing without touching the context; with an id and nothing
            ' cached it either autoloads or throws.
            If Not _sub_idno.HasValue Then Return Nothing
            If _Sub_Id Is Nothing Then
                If __AutoLoad Then
                    ' If __AutoLoad is on but _ddx is Nothing, loadSub_Id returns quietly, so this
                    ' getter can return Nothing even though sub_idno has a value.
                    loadSub_Id()
                Else
                    Throw New Exception("Attempted to access Sub_Id before calling loadSub_Id [CORE_EVENT_SUBSCRIBER]")
                End If
            End If
            Return _Sub_Id
        End Get
    End Property

    Public ReadOnly Property sub_idno_NiceID() As String
        Get
            ' For example 7 gives "7", and no id gives Nothing rather than an empty string.
            If Not sub_idno.HasValue Then Return Nothing
            Return sub_idno.ToString()
        End Get
    End Property

    Public Function isloadedSub_Id() As Boolean
        ' Reports only whether an object is cached, not whether its key still matches sub_idno.
        If _Sub_Id Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadSub_Id()
        _Sub_Id = Nothing
    End Sub

    ''' <summary>
    ''' reload forces a fetch even when an object is cached; cached chooses LoadCached over Load.
    ''' </summary>
    Public Sub loadSub_Id(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim d = _ddx
        If d Is Nothing Then
            ' Without a context, autoload mode leaves _Sub_Id as it is, while explicit loading
            ' throws.
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadSub_Id")
        End If
        If _sub_idno Is Nothing Then
            _Sub_Id = Nothing
            Exit Sub
        End If
        ' A cached object is kept only when reload is False and its key equals _sub_idno; for
        ' example, subscriber 3 cached while sub_idno is 5 falls through and fetches 5.
        If Not _Sub_Id Is Nothing Then
            If Not reload Then
                If Not _Sub_Id Is Nothing AndAlso _Sub_Id.__primarykey <> _sub_idno Then
                Else
                    Exit Sub
                End If
            End If
        End If
        If cached Then
            _Sub_Id = d.LoadCached(Of Global.melredor.App.Core_Event_Subscriber)(_sub_idno)
        Else
            _Sub_Id = d.Load(Of Global.melredor.App.Core_Event_Subscriber)(_sub_idno)
        End If
    End Sub

    ''' <summary>
    ''' Sets the object and derives sub_idno from its key, bypassing PropertyModify, the zero rule
    ''' and the foreign-key check. For a non-null object the change flag depends only on the ids:
    ''' key 5 over sub_idno 5 raises no event even for a different instance. For Nothing it comes
    ''' from the identity check below.
    ''' </summary>
    Public Sub setSub_Id(ByVal ob As Global.melredor.App.Core_Event_Subscriber)
        Dim dohaschange As Boolean
        If isloadedSub_Id() Then
            If Not Sub_Id Is ob Then
                dohaschange = True
            Else
                dohaschange = False
            End If
        Else
            dohaschange = True
        End If
        _Sub_Id = ob
        If ob Is Nothing Then
            _sub_idno = Nothing
        Else
            If Not _sub_idno Is Nothing AndAlso _sub_idno = ob.__primarykey Then
                dohaschange = False
            Else
                ' Convert.ToInt32 accepts any key convertible to Integer and throws on one that is
                ' not.
                _sub_idno = Convert.ToInt32(ob.__primarykey)
                dohaschange = True
            End If
        End If
        If dohaschange Then PropertyHasChanged("sub_idno")
    End Sub

    Private _pk As Integer
    <DataMember()> _
    Public Overridable Property pk() As Integer
        Get
            Return _pk
        End Get
        Set(ByVal value As Integer)
            Dim dohaschange As Boolean = False
            value = PropertyModify("pk", value)
            If _pk <> value Then dohaschange = True
            If dohaschange Then
                _pk = value
                PropertyHasChanged("pk")
            End If
        End Set
    End Property

    Private _work_update As Nullable(Of Date)
    <DataMember()> _
    Public Overridable Property work_update() As Nullable(Of Date)
        Get
            Return _work_update
        End Get
        Set(ByVal value As Nullable(Of Date))
            Dim dohaschange As Boolean = False
            value = PropertyModify("work_update", value)
            If Not value.HasValue Then
                If _work_update.HasValue Then dohaschange = True
            Else
                If Not value.Equals(_work_update) Then dohaschange = True
            End If
            If dohaschange Then
                _work_update = value
                PropertyHasChanged("work_update")
            End If
        End Set
    End Property

    Private _table_action As String
    <DataMember()> _
    Public Overridable Property table_action() As String
        Get
            Return _table_action
        End Get
        Set(ByVal value As String)
            Dim dohaschange As Boolean = False
            ' Cutting the text to 2 characters sets the change flag by itself, and later steps
            ' never clear it: "INS" becomes "IN" and raises PropertyHasChanged even when "IN" is
            ' already stored.
            If Not value Is Nothing Then
                If value.Length > 2 Then
                    value = value.Substring(0, 2)
                    dohaschange = True
                End If
            End If
            value = PropertyModify("table_action", value)
            If value Is Nothing Then
                If Not _table_action Is Nothing Then dohaschange = True
            Else
                If Not value.Equals(_table_action) Then dohaschange = True
            End If
            If dohaschange Then
                _table_action = value
                PropertyHasChanged("table_action")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Column-to-type map handed to SanitizeDictionary. The default comparer is case-sensitive, so
    ''' "sub_id" and "Sub_Id" are two entries; the capacity of 5 is only an initial size.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim fields As New Dictionary(Of String, Type)(5)
        fields("log_id") = GetType(Integer)
        fields("sub_id") = GetType(Nullable(Of Integer))
        fields("Sub_Id") = GetType(Nullable(Of Integer))
        fields("pk") = GetType(Integer)
        fields("work_update") = GetType(Nullable(Of Date))
        fields("table_action") = GetType(String)
        Return fields
    End Function

    Public Overloads Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields, dict)
    End Function

    ''' <summary>
    ''' Writes backing fields directly, with no PropertyModify, truncation, zero-to-Nothing rule,
    ''' foreign-key check or PropertyHasChanged. Keys that are absent leave their fields untouched,
    ''' DBNull gives 0 or Nothing, and _Sub_Id is not cleared when sub_id changes.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim value As Object = Nothing
        If dict.TryGetValue("log_id", value) Then
            If value Is DBNull.Value Then
                _log_id = CType(Nothing, Integer)
            Else
                _log_id = CType(value, Integer)
            End If
        End If
        If dict.TryGetValue("sub_id", value) Then
            If value Is DBNull.Value Then
                _sub_idno = Nothing
            Else
                ' The "sub_id" column feeds sub_idno; a boxed Integer unboxes directly into the
                ' Nullable.
                _sub_idno = CType(value, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("pk", value) Then
            If value Is DBNull.Value Then
                _pk = CType(Nothing, Integer)
            Else
                _pk = CType(value, Integer)
            End If
        End If
        If dict.TryGetValue("work_update", value) Then
            If value Is DBNull.Value Then
                _work_update = Nothing
            Else
                _work_update = CType(value, Nullable(Of Date))
            End If
        End If
        If dict.TryGetValue("table_action", value) Then
            If value Is DBNull.Value Then
                _table_action = Nothing
            Else
                _table_action = CType(value, String)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keys are column names, with sub_idno emitted as "sub_id"; empty nullables are stored as
    ''' Nothing, not DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict = New Dictionary(Of String, Object)(5)
        dict("log_id") = _log_id
        dict("sub_id") = _sub_idno
        dict("pk") = _pk
        dict("work_update") = _work_update
        dict("table_action") = _table_action
        Return dict
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals, so columns missing from the result set are
    ''' skipped. GetInt32, GetDateTime and GetString throw if the provider's column type does not
    ''' match.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim i As Integer = 0
        If colidx.TryGetValue("log_id", i) Then
            If reader.IsDBNull(i) Then
                _log_id = CType(Nothing, Integer)
            Else
                _log_id = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("sub_id", i) Then
            If reader.IsDBNull(i) Then
                _sub_idno = Nothing
            Else
                _sub_idno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("pk", i) Then
            If reader.IsDBNull(i) Then
                _pk = CType(Nothing, Integer)
            Else
                _pk = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("work_update", i) Then
            If reader.IsDBNull(i) Then
                _work_update = Nothing
            Else
                _work_update = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("table_action", i) Then
            If reader.IsDBNull(i) Then
                _table_action = Nothing
            Else
                _table_action = reader.GetString(i)
            End If
        End If
    End Sub

End Class
'**** DD_TABLE_wREPLICATE """CORE_EVENT_LOG""" ****

'**** DD_TABLE_wREPLICATE """CORE_EVENT_SUBSCRIBER""" ****

<Serializable()> _
<DataContract()> _
Public Class Core_Event_Subscriber
    Inherits global.melredor.DDbase

    ''' <summary>
    ''' Key field; filled directly by the loaders, or through the sub_id setter.
    ''' </summary>
    Private _sub_id As Integer
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "CORE_EVENT_SUBSCRIBER"
        End Get
    End Property

    <IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            ' As in the log class, setting the key through the Object property runs the sub_id
            ' setter.
            Return sub_id
        End Get
        Set(ByVal value As Object)
            sub_id = value
        End Set
    End Property

    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            ' A log row's "sub_id" column holds this key, which is why Core_Event_Log's Exists and
            ' Load calls take sub_idno.
            Return "sub_id"
        End Get
    End Property

    Public ReadOnly Property sub_id_NiceID() As String
        Get
            Return sub_id.ToString()
        End Get
    End Property

    <DataMember()> _
    Public Overridable Property sub_id() As Integer
        Get
            Return _sub_id
        End Get
        Set(ByVal value As Integer)
            Dim dohaschange As Boolean = False
            value = PropertyModify("sub_id", value)
            ' Same pattern as log_id: PropertyHasChanged fires only when the modified value
            ' differs.
            If _sub_id <> value Then dohaschange = True
            If dohaschange Then
                _sub_id = value
                PropertyHasChanged("sub_id")
            End If
        End Set
    End Property

    Private _target_table As String
    <DataMember()> _
    Public Overridable Property target_table() As String
        Get
            Return _target_table
        End Get
        Set(ByVal value As String)
            Dim dohaschange As Boolean = False
            If Not value Is Nothing Then
                ' A 150-character name is stored as its first 100 characters, and the change flag
                ' is set even if that prefix is already stored.
                If value.Length > 100 Then
                    value = value.Substring(0, 100)
                    dohaschange = True
                End If
            End If
            value = PropertyModify("target_table", value)
            If value Is Nothing Then
                If Not _target_table Is Nothing Then dohaschange = True
            Else
                If Not value.Equals(_target_table) Then dohaschange = True
            End If
            If dohaschange Then
                _target_table = value
                PropertyHasChanged("target_table")
            End If
        End Set
    End Property

    Private _tag As String
    <DataMember()> _
    Public Overridable Property tag() As String
        Get
            Return _tag
        End Get
        Set(ByVal value As String)
            Dim dohaschange As Boolean = False
            If Not value Is Nothing Then
                ' A 25-character tag keeps its first 20 characters, with the same forced change
                ' flag.
                If value.Length > 20 Then
                    value = value.Substring(0, 20)
                    dohaschange = True
                End If
            End If
            value = PropertyModify("tag", value)
            If value Is Nothing Then
                If Not _tag Is Nothing Then dohaschange = True
            Else
                If Not value.Equals(_tag) Then dohaschange = True
            End If
            If dohaschange Then
                _tag = value
                PropertyHasChanged("tag")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Three entries, one per column, in the same spelling as the loader keys.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim fields As New Dictionary(Of String, Type)(3)
        fields("sub_id") = GetType(Integer)
        fields("target_table") = GetType(String)
        fields("tag") = GetType(String)
        Return fields
    End Function

    Public Overloads Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields, dict)
    End Function

    ''' <summary>
    ''' As in the log class, fields are set without change tracking, and DBNull gives 0 for sub_id
    ''' or Nothing for the strings.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim value As Object = Nothing
        ' A key missing from the dictionary leaves the current field value in place.
        If dict.TryGetValue("sub_id", value) Then
            If value Is DBNull.Value Then
                _sub_id = CType(Nothing, Integer)
            Else
                _sub_id = CType(value, Integer)
            End If
        End If
        If dict.TryGetValue("target_table", value) Then
            If value Is DBNull.Value Then
                _target_table = Nothing
            Else
                _target_table = CType(value, String)
            End If
        End If
        If dict.TryGetValue("tag", value) Then
            If value Is DBNull.Value Then
                _tag = Nothing
            Else
                _tag = CType(value, String)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Produces the same three column keys that _FromDictionary reads, so the two round-trip.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict = New Dictionary(Of String, Object)(3)
        dict("sub_id") = _sub_id
        dict("target_table") = _target_table
        dict("tag") = _tag
        Return dict
    End Function

    ''' <summary>
    ''' GetString throws on a non-string column; DBNull is checked first so null columns never reach
    ''' it.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim i As Integer = 0
        If colidx.TryGetValue("sub_id", i) Then
            If reader.IsDBNull(i) Then
                _sub_id = CType(Nothing, Integer)
            Else
                _sub_id = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("target_table", i) Then
            If reader.IsDBNull(i) Then
                _target_table = Nothing
            Else
                _target_table = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("tag", i) Then
            If reader.IsDBNull(i) Then
                _tag = Nothing
            Else
                _tag = reader.GetString(i)
            End If
        End If
    End Sub

End Class
'**** DD_TABLE_wREPLICATE """CORE_EVENT_SUBSCRIBER""" ****


End Namespace
