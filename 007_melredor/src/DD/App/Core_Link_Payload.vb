' Maps one CORE_LINK_PAYLOAD row, keyed by payloadno, to an object. Its optional assocno links the
' row to a Core_Link_Assoc record, and it carries two unbounded texts, payload_sent and
' payload_received. Setters normalise the incoming value, pass it through PropertyModify and raise
' PropertyHasChanged only when the stored value changes. The Core_Link_Assoc object is cached next
' to its number: the assocno setter empties the cache, loadAssoc fills it from the context, and
' setAssoc sets object and number in one step. Dictionary and reader loading write the fields
' directly and leave the cached Assoc object as it is.
Imports System.ComponentModel
Imports Newtonsoft.Json
Imports System.Linq.Expressions
Imports System.Runtime.Serialization

Namespace DD.App
<Serializable()> _
<DataContract()> _
Public Class Core_Link_Payload
    Inherits DDbase


    ''' <summary>
    ''' _assocno is the link number. _Assoc is the object loaded for it, and nothing keeps the two
    ''' in step except the members below.
    ''' </summary>
    Private _payloadno As Integer
    Private _assocno As Nullable(Of Integer)
    Private _Assoc As melredor.App.Core_Link_Assoc = Nothing
    Private _payload_sent As String
    Private _payload_received As String


    Public Sub New()
        MyBase.New()
    End Sub


    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "CORE_LINK_PAYLOAD"
        End Get
    End Property


    ''' <summary>
    ''' Forwards to payloadno, so assigning the generic key runs PropertyModify and raises a
    ''' payloadno change like a direct assignment does.
    ''' </summary>
    <IgnoreDataMember()> _
        Public Overrides Property __primarykey() As Object
        Get
            Return payloadno
        End Get
        Set(value As Object)
            payloadno = CType(value, Integer)
        End Set
    End Property


    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "payloadno"
        End Get
    End Property


Public ReadOnly Property payloadno_NiceID() As String
        Get
            Return payloadno.ToString()
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property payloadno() As Integer
        Get
            Return _payloadno
        End Get
        Set(value As Integer)
            Dim notifyChange As Boolean = False

            value = PropertyModify("payloadno", value)

            If _payloadno = value Then
                Exit Property
            Else
                notifyChange = True
            End If

            If notifyChange Then
                _payloadno = value
                PropertyHasChanged("payloadno")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()> _
            Public Overridable Property assocno() As Nullable(Of Integer)
        Get
            Return _assocno
        End Get
        Set(value As Nullable(Of Integer))
            Dim notifyChange As Boolean = False

            ' An assocno of 0 is treated as no link and stored as Nothing. Assigning 0 when
            ' assocno is already Nothing therefore exits without an event, and assigning 0 when it
            ' is 12 clears it and raises one.
            If value = 0 Then value = Nothing

            value = PropertyModify("assocno", value)


            If value Is Nothing Then
                If _assocno Is Nothing Then
                    Exit Property
                Else
                    notifyChange = True
                End If
            ElseIf Not _assocno Is Nothing AndAlso value.Equals(_assocno) Then
                Exit Property
            Else
                notifyChange = True
            End If

            If notifyChange Then
                ' The existence check needs an attached context that is not loading,
                ' __checkForeignExists set, and a non-null value. Clearing the link to Nothing is
                ' never checked, and a missing Core_Link_Assoc row throws before the field or
                ' cache changes.
                If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.App.Core_Link_Assoc)(value) Then Throw New DatabaseNotFoundException(String.Format("CORE_LINK_ASSOC #{0} Does Not Exist In Database [Core_Link_Payload]", value))
                ' Emptying the cache here means a later Assoc read fetches the record for the new
                ' number instead of returning the old one.
                _Assoc = Nothing
                _assocno = value
                PropertyHasChanged("assocno")
            End If
        End Set
    End Property


    <JsonIgnore()> <System.Runtime.Serialization.IgnoreDataMember()> <System.ComponentModel.Browsable(True)> Public Overridable ReadOnly Property Assoc() As melredor.App.Core_Link_Assoc
        Get
            ' The lookup runs only once per cached object. A null assocno returns Nothing, and an
            ' unloaded link loads on demand under __AutoLoad and throws otherwise. With no context
            ' under __AutoLoad, loadAssoc does nothing, so Nothing can come back even when assocno
            ' is set.
            If _assocno Is Nothing Then Return Nothing
            If _Assoc Is Nothing Then
                If __AutoLoad Then
                    loadAssoc()
                Else
                    Throw New System.Exception("Attempted to access Assoc before calling loadAssoc [CORE_LINK_ASSOC]")
                End If
            End If
            Return _Assoc
        End Get
    End Property
    Public ReadOnly Property assocno_NiceID() As String
        Get
            If assocno Is Nothing Then Return Nothing
            Return assocno.ToString()
        End Get
    End Property

    ''' <summary>
    ''' Reports only whether an object is cached, without comparing its key with _assocno.
    ''' </summary>
    Public Function isloadedAssoc() As Boolean
        If _Assoc Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Sub unloadAssoc()
        _Assoc = Nothing
    End Sub

    Public Sub loadAssoc(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim lddx As MelreDorContext = _ddx
        ' Missing context is silent in auto-load mode, so the Assoc getter does not fail, and
        ' raises an exception on an explicit call otherwise.
        If lddx Is Nothing Then
            If __AutoLoad Then Exit Sub
            Throw New System.Exception("_ddx DataContext not set - loadAssoc")
        End If
        If _assocno Is Nothing Then
            _Assoc = Nothing
            Exit Sub
        End If
        ' Returns early when a cached object still has the key stored in _assocno and reload is
        ' False. Any key mismatch, or reload = True, leads to a fresh fetch.
        If Not _Assoc Is Nothing AndAlso Not reload AndAlso Not (_Assoc Is Nothing OrElse _Assoc.__primarykey <> _assocno) Then Exit Sub
        ' When cached is True, LoadCached is used. Otherwise Load is used, and only one of the two
        ' assignments runs.
        If cached Then _Assoc = lddx.LoadCached(Of melredor.App.Core_Link_Assoc)(_assocno)
        If cached = False Then _Assoc = lddx.Load(Of melredor.App.Core_Link_Assoc)(_assocno)
    End Sub

    ''' <summary>
    ''' Skips the assocno setter, so PropertyModify, the zero rule and the existence check do not
    ''' apply. Example: with _assocno = 8 and nothing cached, an object keyed 8 is stored and no
    ''' event fires, because the key test resets the flag. An object keyed 9 sets _assocno to 9 with
    ''' an event, and Nothing clears both and always raises one.
    ''' </summary>
    Public Sub setAssoc(ByVal ob As melredor.App.Core_Link_Assoc)
        Dim notifyChange As Boolean
        If isloadedAssoc() Then
            If Not Assoc Is ob Then
                notifyChange = True
            Else
                notifyChange = False
            End If
        Else
            notifyChange = True
        End If
        _Assoc = ob
        If ob Is Nothing Then
            _assocno = Nothing
        Else
            If Not _assocno Is Nothing AndAlso _assocno = ob.__primarykey Then
                notifyChange = False
            Else
                _assocno = Convert.ToInt32(ob.__primarykey)
                notifyChange = True
            End If
        End If
        If notifyChange Then PropertyHasChanged("assocno")
    End Sub
    <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property payload_sent() As String
        Get
            Return _payload_sent
        End Get
        Set(value As String)
            Dim notifyChange As Boolean = False

            ' Neither payload text is truncated, so the full string goes to PropertyModify, and
            ' any length is accepted here.
            value = PropertyModify("payload_sent", value)


            If value Is Nothing Then
                If _payload_sent Is Nothing Then
                    Exit Property
                Else
                    notifyChange = True
                End If
            ElseIf value.Equals(_payload_sent) Then
                Exit Property
            Else
                notifyChange = True
            End If

            If notifyChange Then
                _payload_sent = value
                PropertyHasChanged("payload_sent")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property payload_received() As String
        Get
            Return _payload_received
        End Get
        Set(value As String)
            Dim notifyChange As Boolean = False

            value = PropertyModify("payload_received", value)


            If value Is Nothing Then
                If _payload_received Is Nothing Then
                    Exit Property
                Else
                    notifyChange = True
                End If
            ElseIf value.Equals(_payload_received) Then
                Exit Property
            Else
                notifyChange = True
            End If

            If notifyChange Then
                _payload_received = value
                PropertyHasChanged("payload_received")
            End If
        End Set
    End Property
#Region "Data Functions"

    ''' <summary>
    ''' The name-to-type list given to SanitizeDictionary. It includes an Assoc entry next to the
    ''' four columns.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim l As New Dictionary(Of String, Type)(4)
        l("payloadno") = GetType(Integer)
        l("assocno") = GetType(Nullable(Of Integer))
        l("Assoc") = GetType(Nullable(Of Integer))
        l("payload_sent") = GetType(String)
        l("payload_received") = GetType(String)
        Return l
    End Function

    Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Fields are assigned directly, so a dictionary holding assocno 0 stores 0 rather than
    ''' Nothing, and no existence check or event runs. Absent keys keep their current values, and
    ''' DBNull clears them.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim o As Object = Nothing
        If dict.TryGetValue("payloadno", o) Then
            If o Is System.DBNull.Value Then
                _payloadno = Nothing
            Else
                _payloadno = CType(o, Integer)
            End If
        End If
        If dict.TryGetValue("assocno", o) Then
            If o Is System.DBNull.Value Then
                _assocno = Nothing
            Else
                _assocno = CType(o, Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("payload_sent", o) Then
            If o Is System.DBNull.Value Then
                _payload_sent = Nothing
            Else
                _payload_sent = CType(o, String)
            End If
        End If
        If dict.TryGetValue("payload_received", o) Then
            If o Is System.DBNull.Value Then
                _payload_received = Nothing
            Else
                _payload_received = CType(o, String)
            End If
        End If
    End Sub
    ''' <summary>
    ''' The cached Assoc object is left out, and a null assocno is stored as a null entry, not as
    ''' DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(4)
        dict("payloadno") = _payloadno
        dict("assocno") = _assocno
        dict("payload_sent") = _payload_sent
        dict("payload_received") = _payload_received
        Return dict
    End Function
    ''' <summary>
    ''' Reads only the columns that colidx lists, by ordinal. A NULL assocno becomes Nothing, and a
    ''' NULL payloadno becomes 0.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As System.Collections.Generic.Dictionary(Of String, Integer))
        Dim i As Integer = 0
        If colidx.TryGetValue("payloadno", i) Then
            If reader.IsDBNull(i) Then
                _payloadno = Nothing
            Else
                _payloadno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("assocno", i) Then
            If reader.IsDBNull(i) Then
                _assocno = Nothing
            Else
                _assocno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("payload_sent", i) Then
            If reader.IsDBNull(i) Then
                _payload_sent = Nothing
            Else
                _payload_sent = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("payload_received", i) Then
            If reader.IsDBNull(i) Then
                _payload_received = Nothing
            Else
                _payload_received = reader.GetString(i)
            End If
        End If
    End Sub
#End Region

End Class

End Namespace
