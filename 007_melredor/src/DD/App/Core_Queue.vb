' Maps one row of CORE_QUEUE, keyed by integer core_queueno. Each row holds a queue_name, an
' added_datetime and a qkey and qvalue string pair. Property setters cap the strings at 255
' characters, pass each value through PropertyModify and call PropertyHasChanged only when the
' stored value changes or truncation occurred. _FromDictionary and _FromSQLReader fill the backing
' fields directly, with no notifications. _ToDictionary returns the current field values under the
' same column names for the DDbase machinery to persist.
Imports System.Runtime.Serialization


Namespace DD.App
<Serializable, DataContract>
Public Class Core_Queue : Inherits DDbase


<IgnoreDataMember>
Public Overrides ReadOnly Property __table() As String
Get
__table = "CORE_QUEUE"
End Get
End Property
<IgnoreDataMember>
Public Overrides Property __primarykey As Object
Get
__primarykey = core_queueno
End Get
Set(value As Object)
' CInt converts the key and assigns it through the core_queueno setter, so PropertyModify and
' change tracking apply.
core_queueno = CInt(value)
End Set
End Property
<IgnoreDataMember>
Public Overrides ReadOnly Property __pkcolname() As String
Get
__pkcolname = "core_queueno"
End Get
End Property
Public ReadOnly Property core_queueno_NiceID() As String
Get
core_queueno_NiceID = core_queueno.ToString
End Get
End Property
Private _core_queueno As Integer
<DataMember>
Public Overridable Property core_queueno() As Integer
Get
core_queueno = _core_queueno
End Get
Set(value As Integer)
Dim flagchanged As Boolean = False
value = Me.PropertyModify("core_queueno", value)
If Me._core_queueno <> value Then flagchanged = True
If flagchanged Then Me._core_queueno = value : PropertyHasChanged("core_queueno")
End Set
End Property
Private _queue_name As String
<DataMember>
Public Overridable Property queue_name() As String
Get
queue_name = _queue_name
End Get
Set(value As String)
Dim flagchanged As Boolean = False
' Truncation sets the flag itself, so a 300-character queue name is stored as its first 255
' characters and always reports a change.
If Not value Is Nothing AndAlso value.Length > 255 Then value = value.Substring(0, 255) : flagchanged = True
value = Me.PropertyModify("queue_name", value)
If value Is Nothing Then
If Not Me._queue_name Is Nothing Then flagchanged = True
ElseIf Not value.Equals(Me._queue_name) Then
flagchanged = True
End If
If flagchanged Then Me._queue_name = value : PropertyHasChanged("queue_name")
End Set
End Property
Private _added_datetime As DateTime
<DataMember>
Public Overridable Property added_datetime() As DateTime
Get
added_datetime = _added_datetime
End Get
Set(value As DateTime)
Dim flagchanged As Boolean = False
value = Me.PropertyModify("added_datetime", value)
' DateTime is a value type, so the plain <> comparison decides the change, and a default value
' equals DateTime.MinValue.
If Me._added_datetime <> value Then flagchanged = True
If flagchanged Then Me._added_datetime = value : PropertyHasChanged("added_datetime")
End Set
End Property
Private _qkey As String
<DataMember>
Public Overridable Property qkey() As String
Get
qkey = _qkey
End Get
Set(value As String)
Dim flagchanged As Boolean = False
' qkey follows the same 255-character cap, where truncation alone counts as a change.
If Not value Is Nothing AndAlso value.Length > 255 Then value = value.Substring(0, 255) : flagchanged = True
value = Me.PropertyModify("qkey", value)
If value Is Nothing Then
If Not Me._qkey Is Nothing Then flagchanged = True
ElseIf Not value.Equals(Me._qkey) Then
flagchanged = True
End If
If flagchanged Then Me._qkey = value : PropertyHasChanged("qkey")
End Set
End Property
Private _qvalue As String
<DataMember>
Public Overridable Property qvalue() As String
Get
qvalue = _qvalue
End Get
Set(value As String)
Dim flagchanged As Boolean = False
If Not value Is Nothing AndAlso value.Length > 255 Then value = value.Substring(0, 255) : flagchanged = True
value = Me.PropertyModify("qvalue", value)
If value Is Nothing Then
If Not Me._qvalue Is Nothing Then flagchanged = True
ElseIf Not value.Equals(Me._qvalue) Then
flagchanged = True
End If
If flagchanged Then Me._qvalue = value : PropertyHasChanged("qvalue")
End Set
End Property

#Region "Public Functions"

''' <summary>
''' Lists each column with its type. _SanitizeDictionary passes this map to SanitizeDictionary.
''' </summary>
Private Shared Function _Fields() As Dictionary(Of String, Type)
Dim d As New Dictionary(Of String, Type)(5)

d("core_queueno") = GetType(Integer)
d("queue_name") = GetType(String)
d("added_datetime") = GetType(DateTime)
d("qkey") = GetType(String)
d("qvalue") = GetType(String)

Return d

End Function
Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
Return SanitizeDictionary(_Fields, dict)
End Function
''' <summary>
''' Fields are written without truncation, PropertyModify or notification. A key missing from dict
''' leaves its field unchanged.
''' </summary>
Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
If sanitize Then dict = _SanitizeDictionary(dict)
Dim d As Object = Nothing
If dict.TryGetValue("core_queueno", d) Then
If d Is DBNull.Value Then
_core_queueno = 0
Else
_core_queueno = d
End If
End If

If dict.TryGetValue("queue_name", d) Then
If d Is DBNull.Value Then
_queue_name = Nothing
Else
_queue_name = d
End If
End If

If dict.TryGetValue("added_datetime", d) Then
If d Is DBNull.Value Then
' added_datetime cannot hold null, so a DBNull becomes Nothing, which for DateTime is
' DateTime.MinValue.
_added_datetime = Nothing
Else
_added_datetime = d
End If
End If

If dict.TryGetValue("qkey", d) Then
If d Is DBNull.Value Then
_qkey = Nothing
Else
_qkey = d
End If
End If

If dict.TryGetValue("qvalue", d) Then
If d Is DBNull.Value Then
_qvalue = Nothing
Else
_qvalue = d
End If
End If

End Sub
''' <summary>
''' Returns the raw field values, so a null string comes back as Nothing rather than DBNull.
''' </summary>
Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
Dim d As New Dictionary(Of String, Object)(5)
d("core_queueno") = _core_queueno
d("queue_name") = _queue_name
d("added_datetime") = _added_datetime
d("qkey") = _qkey
d("qvalue") = _qvalue

Return d
End Function
''' <summary>
''' Only columns listed in colidx are read. Each ordinal comes from colidx, and a NULL column gives
''' 0, Nothing or DateTime.MinValue.
''' </summary>
Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
Dim i As Integer = -1
If colidx.TryGetValue("core_queueno", i) Then
If reader.IsDBNull(i) Then
_core_queueno = 0
Else
_core_queueno = reader.GetInt32(i)
End If
End If

If colidx.TryGetValue("queue_name", i) Then
If reader.IsDBNull(i) Then
_queue_name = Nothing
Else
_queue_name = reader.GetString(i)
End If
End If

If colidx.TryGetValue("added_datetime", i) Then
If reader.IsDBNull(i) Then
_added_datetime = Nothing
Else
_added_datetime = reader.GetDateTime(i)
End If
End If

If colidx.TryGetValue("qkey", i) Then
If reader.IsDBNull(i) Then
_qkey = Nothing
Else
_qkey = reader.GetString(i)
End If
End If

If colidx.TryGetValue("qvalue", i) Then
If reader.IsDBNull(i) Then
_qvalue = Nothing
Else
_qvalue = reader.GetString(i)
End If
End If

End Sub
#End Region

End Class
End Namespace
