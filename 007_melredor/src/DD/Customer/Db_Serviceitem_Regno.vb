' Maps one row of DB_SERVICEITEM_REGNO onto a DDbase entity: an integer key and a description of
' at most 255 characters. Rows and dictionaries fill the backing fields directly through
' _FromSQLReader and _FromDictionary. The public setters pass values through PropertyModify and
' raise PropertyHasChanged only on a real change.
Namespace DD.Customer
<Serializable()> <System.Runtime.Serialization.DataContract()> _
Public Class Db_Serviceitem_Regno
  Inherits DDbase
  
  <System.Runtime.Serialization.IgnoreDataMember()> _
  Public Overrides ReadOnly Property __table As String
    Get
      Return "DB_SERVICEITEM_REGNO"
    End Get
  End Property
  
  ''' <summary>
  ''' The setter casts the Object to Integer and goes through the db_serviceitem_regnoid setter, so
  ''' modification and notification still apply.
  ''' </summary>
  <System.Runtime.Serialization.IgnoreDataMember()> _
  Public Overrides Property __primarykey() As Object
    Get
      Return Me.db_serviceitem_regnoid
    End Get
    Set(value As Object)
      Me.db_serviceitem_regnoid = CType(value, Integer)
    End Set
  End Property
  <System.Runtime.Serialization.IgnoreDataMember()> _
  Public Overrides ReadOnly Property __pkcolname As String
    Get
      Return "db_serviceitem_regnoid"
    End Get
  End Property
  Public ReadOnly Property db_serviceitem_regnoid_NiceID As String
    Get
      Return db_serviceitem_regnoid.ToString()
    End Get
  End Property
  Private _db_serviceitem_regnoid As Integer
  
  <System.Runtime.Serialization.DataMember()> _
  Public Overridable Property db_serviceitem_regnoid() As Integer
    Get
      Return _db_serviceitem_regnoid
    End Get
    Set(value As Integer)
      Dim hc As Boolean = False
      ' PropertyModify's result, not the raw argument, is compared with the stored key and kept.
      value = PropertyModify("db_serviceitem_regnoid", value)
      If _db_serviceitem_regnoid <> value Then hc = True
      If hc Then
        _db_serviceitem_regnoid = value
 PropertyHasChanged("db_serviceitem_regnoid") : 
      End If
    End Set
  End Property
  Private _description As String
  
  <System.Runtime.Serialization.DataMember()> _
  Public Overridable Property description() As String
    Get
      Return _description
    End Get
    Set(value As String)
      Dim hc As Boolean = False
      ' Descriptions over 255 characters keep their first 255. Cutting one always counts as a
      ' change, even if the result equals the stored text.
      If Not value Is Nothing AndAlso value.Length > 255 Then
        value = value.Substring(0, 255)
        hc = True
      End If
      value = PropertyModify("description", value)
      If value Is Nothing Then
        If Not _description Is Nothing Then hc = True
      Else
        If Not value.Equals(_description) Then hc = True
      End If
      If hc Then
        _description = value
 PropertyHasChanged("description") : 
      End If
    End Set
  End Property
  
  ''' <summary>
  ''' Schema handed to DDbase.SanitizeDictionary when _FromDictionary is asked to sanitize.
  ''' </summary>
  Private Shared Function _Fields() As Dictionary(Of String, System.Type)
    Dim schema As New Dictionary(Of String, System.Type)(2)
    schema("db_serviceitem_regnoid") = GetType(Integer)
    schema("description") = GetType(String)
    Return schema
  End Function
  Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
    Return DDbase.SanitizeDictionary(_Fields(), dict)
  End Function
  ''' <summary>
  ''' Writes backing fields directly, skipping PropertyModify, truncation and events. Absent keys
  ''' are left alone, and DBNull gives 0 for the key and Nothing for the description.
  ''' </summary>
  Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
    If sanitize Then dict = _SanitizeDictionary(dict) : 
    Dim o As Object = Nothing
    If dict.TryGetValue("db_serviceitem_regnoid", o) Then
      If o Is DBNull.Value Then
        _db_serviceitem_regnoid = 0
      Else
        _db_serviceitem_regnoid = CType(o, Integer)
      End If
    End If
    If dict.TryGetValue("description", o) Then
      If o Is DBNull.Value Then
        _description = Nothing
      Else
        _description = CType(o, String)
      End If
    End If
  End Sub
  ''' <summary>
  ''' Uses the same two column names that _FromDictionary reads, so its output can be fed back in.
  ''' </summary>
  Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
    Dim dict As New Dictionary(Of String, Object)(2)
    dict("db_serviceitem_regnoid") = _db_serviceitem_regnoid
    dict("description") = _description
    Return dict
  End Function
  ''' <summary>
  ''' Only columns found in colidx are read, by ordinal. A NULL key becomes 0 and a NULL description
  ''' becomes Nothing.
  ''' </summary>
  Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
    Dim i As Integer = 0
    If colidx.TryGetValue("db_serviceitem_regnoid", i) Then
      If reader.IsDBNull(i) Then
        _db_serviceitem_regnoid = 0
      Else
        _db_serviceitem_regnoid = reader.GetInt32(i)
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
  
End Class
End Namespace
