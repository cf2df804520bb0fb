' Maps one row of CORE_BRISAVEX_PUBLISH, keyed by pubno, with a nullable entityno, local_id and
' sent_datetime. The entityno setter turns 0 into Nothing and clears the cached Entity. When a
' context is attached, it can also check that the referenced entity-type row exists before
' accepting the value. Entity, loadEntity, setEntity and unloadEntity keep the _Entity object and
' the _entityno key in step. The Entity getter either loads on demand when __AutoLoad is set or
' requires loadEntity to be called first. Dictionary and reader loading fill the fields directly.
Imports System.Runtime.Serialization
Imports System.ComponentModel
Imports Newtonsoft.Json


Namespace DD.App
''' <summary>
''' Maps CORE_BRISAVEX_PUBLISH. entityno is an optional foreign key to CORE_BRISAVEX_ENTITYTYPE, and
''' Entity holds the related row once it is loaded.
''' </summary>
<Serializable, DataContract>
Public Class Core_Brisavex_Publish : Inherits DDbase


<IgnoreDataMember>
Public Overrides ReadOnly Property __table() As String
Get
__table = "CORE_BRISAVEX_PUBLISH"
End Get
End Property
<IgnoreDataMember>
Public Overrides Property __primarykey As Object
Get
__primarykey = pubno
End Get
Set(value As Object)
' CInt converts the key and routes it through the pubno setter, so change tracking applies.
pubno = CInt(value)
End Set
End Property
<IgnoreDataMember>
Public Overrides ReadOnly Property __pkcolname() As String
Get
__pkcolname = "pubno"
End Get
End Property
Public ReadOnly Property pubno_NiceID() As String
Get
pubno_NiceID = pubno.ToString
End Get
End Property
Private _pubno As Integer
<DataMember>
Public Overridable Property pubno() As Integer
Get
pubno = _pubno
End Get
Set(value As Integer)
Dim flagchanged As Boolean = False
value = Me.PropertyModify("pubno", value)
If Me._pubno <> value Then flagchanged = True
If flagchanged Then Me._pubno = value : PropertyHasChanged("pubno")
End Set
End Property
Private _entityno As Integer?
<DataMember>
Public Overridable Property entityno() As Integer?
Get
entityno = _entityno
End Get
Set(value As Integer?)
' Comparing Nothing with 0 yields Nothing, which If treats as false, so only an explicit 0 is
' changed. Setting entityno = 0 therefore stores Nothing and clears the foreign key.
If value = 0 Then value = Nothing
Dim flagchanged As Boolean = False
value = Me.PropertyModify("entityno", value)
If value Is Nothing Then
If Not Me._entityno Is Nothing Then flagchanged = True
ElseIf Not value.Equals(Me._entityno) Then
flagchanged = True
End If
If flagchanged Then
' The existence check runs only when a context is attached, the value is not Nothing, the context
' is not loading and __checkForeignExists is set. Otherwise any number is accepted unchecked.
If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.App.Core_Brisavex_Entitytype)(value) Then Throw New DatabaseNotFoundException(String.Format("CORE_BRISAVEX_ENTITYTYPE #{0} Does Not Exist In Database [Core_Brisavex_Publish]", value))
' Dropping the cached object makes the next Entity access or loadEntity fetch the row for the new
' key.
_Entity = Nothing
Me._entityno = value
PropertyHasChanged("entityno")
End If
End Set
End Property

<Browsable(True) _
, IgnoreDataMember _
, JsonIgnore _
>
Public Overridable ReadOnly Property Entity() As Global.melredor.App.Core_Brisavex_Entitytype
Get
' With no key the relation is empty, so Nothing is returned without loading or throwing.
If Not _entityno.HasValue Then Return Nothing
If _Entity Is Nothing Then
' When __AutoLoad is set but no context is attached, loadEntity returns quietly and Nothing comes
' back.
If __AutoLoad Then loadEntity() Else Throw New Exception("Attempted to access Entity before calling loadEntity [CORE_BRISAVEX_ENTITYTYPE]")
End If
Return _Entity
End Get
End Property
Private _Entity As Global.melredor.App.Core_Brisavex_Entitytype = Nothing
Public ReadOnly Property entityno_NiceID() As String
Get
If Not entityno.HasValue Then Return Nothing
Dim v As Integer? = entityno
entityno_NiceID = v.ToString
End Get
End Property
Public Function isloadedEntity() As Boolean
If _Entity Is Nothing Then Return False
Return True
End Function
Public Sub unloadEntity()
_Entity = Nothing
End Sub
Public Sub loadEntity(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
Dim myddx As MelreDorContext = _ddx
' A missing context is tolerated only when __AutoLoad is set, so the Entity getter can fall
' through and return Nothing.
If myddx Is Nothing Then If __AutoLoad Then Exit Sub Else Throw New Exception("_ddx DataContext not set - loadEntity")
If Not _entityno.HasValue Then _Entity = Nothing : Exit Sub
' An already loaded object is kept unless reload is requested or its primary key no longer matches
' _entityno.
If Not _Entity Is Nothing AndAlso Not reload AndAlso _Entity.__primarykey = _entityno Then Exit Sub
' cached chooses LoadCached over Load on the context, both keyed by _entityno.
If cached Then
_Entity = myddx.LoadCached(Of Global.melredor.App.Core_Brisavex_Entitytype)(_entityno)
Else
_Entity = myddx.Load(Of Global.melredor.App.Core_Brisavex_Entitytype)(_entityno)
End If
End Sub
Public Sub setEntity(ByVal ob As Global.melredor.App.Core_Brisavex_Entitytype)
Dim flagchanged As Boolean
If isloadedEntity() Then
' A change counts only if a different instance replaces a loaded one. Passing the same instance
' again is not a change.
If Not Entity Is ob Then flagchanged = True Else flagchanged = False
Else
flagchanged = True
End If
_Entity = ob
' Passing Nothing clears the key. Otherwise the key is copied from ob and counted as changed only
' if it differs: a loaded entity 5 replaced by a new object with key 5 raises no notification.
' Unlike the entityno setter, this runs no existence check and no PropertyModify.
If ob Is Nothing Then _entityno = Nothing Else If _entityno.HasValue AndAlso _entityno = ob.__primarykey Then flagchanged = False Else _entityno = ob.__primarykey : flagchanged = True
If flagchanged Then
PropertyHasChanged ("entityno")
End If
End Sub
Private _local_id As Integer
<DataMember>
Public Overridable Property local_id() As Integer
Get
local_id = _local_id
End Get
Set(value As Integer)
Dim flagchanged As Boolean = False
value = Me.PropertyModify("local_id", value)
If Me._local_id <> value Then flagchanged = True
If flagchanged Then Me._local_id = value : PropertyHasChanged("local_id")
End Set
End Property
Private _sent_datetime As DateTime?
<DataMember>
Public Overridable Property sent_datetime() As DateTime?
Get
sent_datetime = _sent_datetime
End Get
Set(value As DateTime?)
Dim flagchanged As Boolean = False
value = Me.PropertyModify("sent_datetime", value)
If value Is Nothing Then
If Not Me._sent_datetime Is Nothing Then flagchanged = True
ElseIf Not value.Equals(Me._sent_datetime) Then
flagchanged = True
End If
If flagchanged Then Me._sent_datetime = value : PropertyHasChanged("sent_datetime")
End Set
End Property

#Region "Public Functions"

Private Shared Function _Fields() As Dictionary(Of String, Type)
Dim d As New Dictionary(Of String, Type)(4)

d("pubno") = GetType(Integer)
d("entityno") = GetType(Integer?)
d("Entity") = GetType(Integer?)
d("local_id") = GetType(Integer)
d("sent_datetime") = GetType(DateTime?)

Return d

End Function
Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
Return SanitizeDictionary(_Fields, dict)
End Function
Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
' Fields are set without the setters, so _Entity is not cleared here even when entityno changes.
If sanitize Then dict = _SanitizeDictionary(dict)
Dim d As Object = Nothing
If dict.TryGetValue("pubno", d) Then
If d Is DBNull.Value Then
_pubno = 0
Else
_pubno = d
End If
End If

If dict.TryGetValue("entityno", d) Then
If d Is DBNull.Value Then
_entityno = Nothing
Else
_entityno = d
End If
End If

If dict.TryGetValue("local_id", d) Then
If d Is DBNull.Value Then
_local_id = 0
Else
_local_id = d
End If
End If

If dict.TryGetValue("sent_datetime", d) Then
If d Is DBNull.Value Then
_sent_datetime = Nothing
Else
_sent_datetime = d
End If
End If

End Sub
Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
Dim d As New Dictionary(Of String, Object)(4)
d("pubno") = _pubno
d("entityno") = _entityno
d("local_id") = _local_id
d("sent_datetime") = _sent_datetime

Return d
End Function
Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
Dim i As Integer = -1
If colidx.TryGetValue("pubno", i) Then
If reader.IsDBNull(i) Then
_pubno = 0
Else
_pubno = reader.GetInt32(i)
End If
End If

' A NULL entityno column gives Nothing rather than 0.
If colidx.TryGetValue("entityno", i) Then
If reader.IsDBNull(i) Then
_entityno = Nothing
Else
_entityno = reader.GetInt32(i)
End If
End If

If colidx.TryGetValue("local_id", i) Then
If reader.IsDBNull(i) Then
_local_id = 0
Else
_local_id = reader.GetInt32(i)
End If
End If

If colidx.TryGetValue("sent_datetime", i) Then
If reader.IsDBNull(i) Then
_sent_datetime = Nothing
Else
_sent_datetime = reader.GetDateTime(i)
End If
End If

End Sub
#End Region

End Class
End Namespace
