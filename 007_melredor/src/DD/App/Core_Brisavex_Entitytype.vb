' Maps one row of CORE_BRISAVEX_ENTITYTYPE, an integer entityno key and a name, onto an object
' that the DDbase machinery handles through __table, __primarykey and __pkcolname. Property
' setters pass each value through PropertyModify and call PropertyHasChanged only when the stored
' value changes. _FromDictionary and _FromSQLReader write the backing fields directly, and
' _ToDictionary returns them, so filling an object from stored data raises no change
' notifications.
Imports System.Runtime.Serialization


Namespace DD.App
''' <summary>
''' Maps CORE_BRISAVEX_ENTITYTYPE. Core_Brisavex_Publish.entityno refers to rows of this table by
''' entityno.
''' </summary>
<Serializable, DataContract>
Public Class Core_Brisavex_Entitytype : Inherits DDbase


<IgnoreDataMember>
Public Overrides ReadOnly Property __table() As String
Get
__table = "CORE_BRISAVEX_ENTITYTYPE"
End Get
End Property
<IgnoreDataMember>
Public Overrides Property __primarykey As Object
Get
__primarykey = entityno
End Get
Set(value As Object)
' CInt converts the incoming key and assigns it through the entityno setter, so PropertyModify and
' change tracking apply as for a direct assignment.
entityno = CInt(value)
End Set
End Property
<IgnoreDataMember>
Public Overrides ReadOnly Property __pkcolname() As String
Get
__pkcolname = "entityno"
End Get
End Property
Public ReadOnly Property entityno_NiceID() As String
Get
entityno_NiceID = entityno.ToString
End Get
End Property
Private _entityno As Integer
<DataMember>
Public Overridable Property entityno() As Integer
Get
entityno = _entityno
End Get
Set(value As Integer)
Dim flagchanged As Boolean = False
' PropertyModify may replace the value before it is compared, and the flag is set only if the
' result differs from the stored field.
value = Me.PropertyModify("entityno", value)
If Me._entityno <> value Then flagchanged = True
If flagchanged Then Me._entityno = value : PropertyHasChanged("entityno")
End Set
End Property
Private _name As String
<DataMember>
Public Overridable Property name() As String
Get
name = _name
End Get
Set(value As String)
Dim flagchanged As Boolean = False
' Truncation sets the flag by itself: a 300-character name is stored as its first 255 characters,
' and PropertyHasChanged fires even if that prefix equals the current name.
If Not value Is Nothing AndAlso value.Length > 255 Then value = value.Substring(0, 255) : flagchanged = True
value = Me.PropertyModify("name", value)
If value Is Nothing Then
If Not Me._name Is Nothing Then flagchanged = True
ElseIf Not value.Equals(Me._name) Then
flagchanged = True
End If
If flagchanged Then Me._name = value : PropertyHasChanged("name")
End Set
End Property

#Region "Public Functions"

Private Shared Function _Fields() As Dictionary(Of String, Type)
Dim d As New Dictionary(Of String, Type)(2)

d("entityno") = GetType(Integer)
d("name") = GetType(String)

Return d

End Function
Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
' _Fields pairs each column name with its type, and that map is what SanitizeDictionary receives.
Return SanitizeDictionary(_Fields, dict)
End Function
''' <summary>
''' Assigns backing fields without going through the setters, so no truncation, PropertyModify or
''' notification happens. A DBNull becomes 0 or Nothing, and a missing key leaves its field
''' unchanged.
''' </summary>
Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
If sanitize Then dict = _SanitizeDictionary(dict)
Dim d As Object = Nothing
If dict.TryGetValue("entityno", d) Then
If d Is DBNull.Value Then
_entityno = 0
Else
_entityno = d
End If
End If

If dict.TryGetValue("name", d) Then
If d Is DBNull.Value Then
_name = Nothing
Else
_name = d
End If
End If

End Sub
Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
Dim d As New Dictionary(Of String, Object)(2)
d("entityno") = _entityno
d("name") = _name

Return d
End Function
''' <summary>
''' colidx maps column names to reader ordinals. Columns absent from it leave their fields
''' untouched, and a NULL column gives 0 or Nothing.
''' </summary>
Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
Dim i As Integer = -1
If colidx.TryGetValue("entityno", i) Then
If reader.IsDBNull(i) Then
_entityno = 0
Else
_entityno = reader.GetInt32(i)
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
