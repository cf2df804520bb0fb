' Maps rows of the DB_SERVICE_CONTRACT table to an object with an integer key and two text
' columns, and moves those values between property setters, dictionaries and data readers. Public
' setters pass each value through the base class's PropertyModify and call PropertyHasChanged only
' when the stored value differs. The loaders and _ToDictionary read and write the backing fields
' directly, so loading raises no change notice and applies no truncation. A DBNull from either
' source becomes Nothing, which for the integer key means 0. __primarykey reads and writes the
' same field as service_contractno.
Imports System.Runtime.Serialization

Namespace DD.Customer
<Serializable()>
<DataContract()>
Public Class Db_Service_Contract
Inherits DDbase

''' <summary>
''' IgnoreDataMember keeps these mapping properties out of the serialized data contract.
''' </summary>
<IgnoreDataMember()>
Public Overrides ReadOnly Property __table() As String
    Get
        Return "DB_SERVICE_CONTRACT"
    End Get
End Property

<IgnoreDataMember()>
Public Overrides Property __primarykey() As Object
    Get
        Return service_contractno
    End Get
    Set(ByVal value As Object)
        service_contractno = value
    End Set
End Property

<IgnoreDataMember()>
Public Overrides ReadOnly Property __pkcolname() As String
    Get
        Return "service_contractno"
    End Get
End Property

''' <summary>
''' Plain decimal text of the key, so a key of 42 gives "42".
''' </summary>
Public ReadOnly Property service_contractno_NiceID As String
    Get
        Return service_contractno.ToString()
    End Get
End Property

Private _service_contractno As Integer
<DataMember()>
Public Overridable Property service_contractno As Integer
    Get
        Return Me._service_contractno
    End Get
    Set(ByVal Value As Integer)
        Dim hasChanged As Boolean = False
        ' The comparison uses the value PropertyModify returns, so a modified value equal to the
        ' current one records no change.
        Value = PropertyModify("service_contractno", Value)
        If Me._service_contractno <> Value Then
            hasChanged = True
        End If
        If hasChanged Then
            Me._service_contractno = Value
            Me.PropertyHasChanged("service_contractno")
        End If
    End Set
End Property

Private _name As String
<DataMember()>
Public Overridable Property name As String
    Get
        Return Me._name
    End Get
    Set(ByVal Value As String)
        Dim hasChanged As Boolean = False
        ' A 300-character name is cut to its first 255 characters before PropertyModify sees it.
        If (Not (Value) Is Nothing) _
                    AndAlso (Value.Length > 255) Then
            Value = Value.Substring(0, 255)
            ' After truncation the change notice fires even if the result equals the stored name.
            hasChanged = True
        End If
        Value = PropertyModify("name", Value)
        ' Null-aware comparison: Nothing to Nothing is no change, and Nothing to text or text to
        ' Nothing is a change. Equals compares strings ordinally and case-sensitively.
        If (Value Is Nothing) AndAlso (Not (Me._name) Is Nothing) OrElse
                     Not (Value Is Nothing) AndAlso Not Value.Equals(Me._name) Then
            hasChanged = True
        End If
        If hasChanged Then
            Me._name = Value
            Me.PropertyHasChanged("name")
        End If
    End Set
End Property

Private _description As String
<DataMember()>
Public Overridable Property description As String
    Get
        Return Me._description
    End Get
    Set(ByVal Value As String)
        Dim hasChanged As Boolean = False
        Value = PropertyModify("description", Value)
        If (Value Is Nothing) AndAlso (Not (Me._description) Is Nothing) OrElse
                     Not (Value Is Nothing) AndAlso Not Value.Equals(Me._description) Then
            hasChanged = True
        End If
        If hasChanged Then
            Me._description = Value
            Me.PropertyHasChanged("description")
        End If
    End Set
End Property

''' <summary>
''' Column names and types handed to SanitizeDictionary; the keys match those read by
''' _FromDictionary.
''' </summary>
Private Shared Function _Fields() As Dictionary(Of String, Type)
Dim fields As New Dictionary(Of String, Type)(3)
    fields("service_contractno") = GetType(Integer)
    fields("name") = GetType(String)
    fields("description") = GetType(String)
    Return fields

End Function

Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
    Return DDbase.SanitizeDictionary(_Fields(), dict)
End Function

''' <summary>
''' Writes the backing fields directly, skipping the setters' truncation, PropertyModify and change
''' notification.
''' </summary>
Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
    If sanitize Then
        dict = _SanitizeDictionary(dict)
    End If

    Dim tmpvar As Object = Nothing
    ' A missing key leaves the field as it was.
    If dict.TryGetValue("service_contractno", tmpvar) Then
        If tmpvar Is DBNull.Value Then
            ' Nothing assigned to an Integer stores 0.
            Me._service_contractno = Nothing
        Else
            Me._service_contractno = CType(tmpvar, Integer)
        End If
    End If
    If dict.TryGetValue("name", tmpvar) Then
        If tmpvar Is DBNull.Value Then
            Me._name = Nothing
        Else
            Me._name = CType(tmpvar, String)
        End If
    End If
    If dict.TryGetValue("description", tmpvar) Then
        If tmpvar Is DBNull.Value Then
            Me._description = Nothing
        Else
            Me._description = CType(tmpvar, String)
        End If
    End If
End Sub


Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
    Dim dict As New System.Collections.Generic.Dictionary(Of String, Object)(3)
    ' Raw field values go in, so an unset name or description appears as Nothing rather than
    ' DBNull.
    dict("service_contractno") = Me._service_contractno
    dict("name") = Me._name
    dict("description") = Me._description
    Return dict
End Function
    
Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
    Dim ordinal As Integer = 0

    ' colidx maps column names to reader ordinals; a column absent from it leaves its field
    ' unchanged.
    If colidx.TryGetValue("service_contractno", ordinal) Then
        If reader.IsDBNull(ordinal) Then
            Me._service_contractno = Nothing
        Else
            Me._service_contractno = reader.GetInt32(ordinal)
        End If
    End If
    If colidx.TryGetValue("name", ordinal) Then
        If reader.IsDBNull(ordinal) Then
            Me._name = Nothing
        Else
            Me._name = reader.GetString(ordinal)
        End If
    End If
    If colidx.TryGetValue("description", ordinal) Then
        If reader.IsDBNull(ordinal) Then
            Me._description = Nothing
        Else
            Me._description = reader.GetString(ordinal)
        End If
    End If
End Sub

End Class
End Namespace
