' Maps one row of CORE_SEQ_START, keyed by the tblname string, with an integer next_value and a
' description. Setters cap the strings at 255 characters, pass values through PropertyModify and
' report changes through PropertyHasChanged. Dictionary and reader loading assign the backing
' fields directly, and _ToDictionary hands the current values back to DDbase.
Imports System.Runtime.Serialization


Namespace DD.App
<Serializable, DataContract>
Public Class Core_Seq_Start : Inherits DDbase


<IgnoreDataMember>
Public Overrides ReadOnly Property __table() As String
Get
__table = "CORE_SEQ_START"
End Get
End Property
<IgnoreDataMember>
Public Overrides Property __primarykey As Object
Get
__primarykey = tblname
End Get
Set(value As Object)
' CStr converts the key, and assigning tblname applies the setter's 255-character cap and change
' tracking.
tblname = CStr(value)
End Set
End Property
<IgnoreDataMember>
Public Overrides ReadOnly Property __pkcolname() As String
Get
__pkcolname = "tblname"
End Get
End Property
Public ReadOnly Property tblname_NiceID() As String
Get
tblname_NiceID = tblname.ToString
End Get
End Property
Private _tblname As String
<DataMember>
Public Overridable Property tblname() As String
Get
tblname = _tblname
End Get
Set(value As String)
Dim flagchanged As Boolean = False
' Because tblname is the primary key, truncating a longer name keeps only its first 255 characters
' as the stored key, and the flag is set even if they match the current value.
If Not value Is Nothing AndAlso value.Length > 255 Then value = value.Substring(0, 255) : flagchanged = True
value = Me.PropertyModify("tblname", value)
If value Is Nothing Then
If Not Me._tblname Is Nothing Then flagchanged = True
ElseIf Not value.Equals(Me._tblname) Then
flagchanged = True
End If
If flagchanged Then Me._tblname = value : PropertyHasChanged("tblname")
End Set
End Property
Private _next_value As Integer
<DataMember>
Public Overridable Property next_value() As Integer
Get
next_value = _next_value
End Get
Set(value As Integer)
Dim flagchanged As Boolean = False
value = Me.PropertyModify("next_value", value)
' An integer counter, so a plain <> decides whether PropertyHasChanged fires.
If Me._next_value <> value Then flagchanged = True
If flagchanged Then Me._next_value = value : PropertyHasChanged("next_value")
End Set
End Property
Private _description As String
<DataMember>
Public Overridable Property description() As String
Get
description = _description
End Get
Set(value As String)
Dim flagchanged As Boolean = False
If Not value Is Nothing AndAlso value.Length > 255 Then value = value.Substring(0, 255) : flagchanged = True
value = Me.PropertyModify("description", value)
If value Is Nothing Then
If Not Me._description Is Nothing Then flagchanged = True
ElseIf Not value.Equals(Me._description) Then
flagchanged = True
End If
If flagchanged Then Me._description = value : PropertyHasChanged("description")
End Set
End Property

#Region "Public Functions"

Private Shared Function _Fields() As Dictionary(Of String, Type)
Dim d As New Dictionary(Of String, Type)(3)

d("tblname") = GetType(String)
d("next_value") = GetType(Integer)
d("description") = GetType(String)

Return d

End Function
Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
Return SanitizeDictionary(_Fields, dict)
End Function
''' <summary>
''' Fields are assigned without truncation, PropertyModify or notification. DBNull gives Nothing for
''' strings and 0 for next_value.
''' </summary>
Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
If sanitize Then dict = _SanitizeDictionary(dict)
Dim d As Object = Nothing
If dict.TryGetValue("tblname", d) Then
If d Is DBNull.Value Then
_tblname = Nothing
Else
_tblname = d
End If
End If

If dict.TryGetValue("next_value", d) Then
If d Is DBNull.Value Then
_next_value = 0
Else
_next_value = d
End If
End If

If dict.TryGetValue("description", d) Then
If d Is DBNull.Value Then
_description = Nothing
Else
_description = d
End If
End If

End Sub
Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
Dim d As New Dictionary(Of String, Object)(3)
d("tblname") = _tblname
d("next_value") = _next_value
d("description") = _description

Return d
End Function
''' <summary>
''' Only columns present in colidx are read, and a NULL column yields Nothing or 0.
''' </summary>
Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
Dim i As Integer = -1
If colidx.TryGetValue("tblname", i) Then
If reader.IsDBNull(i) Then
_tblname = Nothing
Else
_tblname = reader.GetString(i)
End If
End If

If colidx.TryGetValue("next_value", i) Then
If reader.IsDBNull(i) Then
_next_value = 0
Else
_next_value = reader.GetInt32(i)
End If
End If

If colidx.TryGetValue("description", i) Then
If reader.IsDBNull(i) Then
_description = Nothing
Else
_description = reader.GetString(i)
End If
End If

End Sub
#End Region

End Class
End Namespace
