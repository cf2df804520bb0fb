' Maps one row of DB_SERVICEITEM_SERIENO onto a DDbase entity: an integer key and a description
' capped at 255 characters. Loading from a reader or dictionary writes the backing fields without
' notification. Edits through the public setters go through PropertyModify and raise
' PropertyHasChanged when the stored value changes.
Namespace DD.Customer
<Serializable()> <System.Runtime.Serialization.DataContract()> _
Public Class Db_Serviceitem_Serieno
  Inherits DDbase
  
  <System.Runtime.Serialization.IgnoreDataMember()> _
  Public Overrides ReadOnly Property __table As String
    Get
      Return "DB_SERVICEITEM_SERIENO"
    End Get
  End Property
  
  ''' <summary>
  ''' Converts the Object argument with CType to Integer and assigns through the
  ''' db_serviceitem_serienoid setter, so PropertyModify and change notification still run.
  ''' </summary>
  <System.Runtime.Serialization.IgnoreDataMember()> _
  Public Overrides Property __primarykey() As Object
    Get
      Return Me.db_serviceitem_serienoid
    End Get
    Set(value As Object)
      Me.db_serviceitem_serienoid = CType(value, Integer)
    End Set
  End Property
  <System.Runtime.Serialization.IgnoreDataMember()> _
  Public Overrides ReadOnly Property __pkcolname As String
    Get
      Return "db_serviceitem_serienoid"
    End Get
  End Property
  Public ReadOnly Property db_serviceitem_serienoid_NiceID As String
    Get
      Return db_serviceitem_serienoid.ToString()
    End Get
  End Property
  Private _db_serviceitem_serienoid As Integer
  
  <System.Runtime.Serialization.DataMember()> _
  Public Overridable Property db_serviceitem_serienoid() As Integer
    Get
      Return _db_serviceitem_serienoid
    End Get
    Set(value As Integer)
      Dim hc As Boolean = False
      ' The value is first replaced by PropertyModify's result, and only a difference from the
      ' stored key raises the event.
      value = PropertyModify("db_serviceitem_serienoid", value)
      If _db_serviceitem_serienoid <> value Then hc = True
      If hc Then
        _db_serviceitem_serienoid = value
 PropertyHasChanged("db_serviceitem_serienoid") : 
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
      ' A 300-character description is stored as its first 255 characters. Any truncation sets hc,
      ' so the event fires even if the shortened text is unchanged.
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
  ''' Field names and types used by DDbase.SanitizeDictionary for this table.
  ''' </summary>
  Private Shared Function _Fields() As Dictionary(Of String, System.Type)
    Dim schema As New Dictionary(Of String, System.Type)(2)
    schema("db_serviceitem_serienoid") = GetType(Integer)
    schema("description") = GetType(String)
    Return schema
  End Function
  Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
    Return DDbase.SanitizeDictionary(_Fields(), dict)
  End Function
  ''' <summary>
  ''' Bypasses the setters entirely, so values are not truncated or modified and no event fires.
  ''' Missing keys keep their current values, and DBNull maps to 0 or Nothing.
  ''' </summary>
  Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
    If sanitize Then dict = _SanitizeDictionary(dict) : 
    Dim o As Object = Nothing
    If dict.TryGetValue("db_serviceitem_serienoid", o) Then
      If o Is DBNull.Value Then
        _db_serviceitem_serienoid = 0
      Else
        _db_serviceitem_serienoid = CType(o, Integer)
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
  ''' Produces exactly the two column names that _FromDictionary accepts, allowing a round trip.
  ''' </summary>
  Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
    Dim dict As New Dictionary(Of String, Object)(2)
    dict("db_serviceitem_serienoid") = _db_serviceitem_serienoid
    dict("description") = _description
    Return dict
  End Function
  ''' <summary>
  ''' Reads only columns listed in colidx, using their ordinals. NULL maps to 0 for the key and
  ''' Nothing for the description.
  ''' </summary>
  Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
    Dim i As Integer = 0
    If colidx.TryGetValue("db_serviceitem_serienoid", i) Then
      If reader.IsDBNull(i) Then
        _db_serviceitem_serienoid = 0
      Else
        _db_serviceitem_serienoid = reader.GetInt32(i)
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
