' Maps one row of DB_SERVICEITEM_PROPERTYVALUE onto a DDbase entity with an integer key, two
' nullable foreign keys and a text value. Rows arrive through _FromSQLReader or _FromDictionary,
' which fill the backing fields directly. The public setters instead pass each edit through
' PropertyModify and raise PropertyHasChanged only when the stored value differs. Each foreign key
' keeps a cached related object that is cleared whenever its key changes. That object is filled by
' its load method, either on first access when __AutoLoad is set or by an explicit call
' beforehand. The shared _ddx context supplies both the existence checks in the key setters and
' the loading of related rows.
Namespace DD.Customer
<Serializable()> <System.Runtime.Serialization.DataContract()> _
Public Class Db_Serviceitem_Propertyvalue
  Inherits DDbase
  
  <System.Runtime.Serialization.IgnoreDataMember()> _
  Public Overrides ReadOnly Property __table As String
    Get
      Return "DB_SERVICEITEM_PROPERTYVALUE"
    End Get
  End Property
  
  ''' <summary>
  ''' Exposes the key as Object for the base class. The setter casts to Integer and goes through the
  ''' db_serviceitem_propertyvalueno setter, so PropertyModify and change notification apply just as
  ''' for a direct assignment.
  ''' </summary>
  <System.Runtime.Serialization.IgnoreDataMember()> _
  Public Overrides Property __primarykey() As Object
    Get
      Return Me.db_serviceitem_propertyvalueno
    End Get
    Set(value As Object)
      Me.db_serviceitem_propertyvalueno = CType(value, Integer)
    End Set
  End Property
  <System.Runtime.Serialization.IgnoreDataMember()> _
  Public Overrides ReadOnly Property __pkcolname As String
    Get
      Return "db_serviceitem_propertyvalueno"
    End Get
  End Property
  Public ReadOnly Property db_serviceitem_propertyvalueno_NiceID As String
    Get
      Return db_serviceitem_propertyvalueno.ToString()
    End Get
  End Property
  Private _db_serviceitem_propertyvalueno As Integer
  
  <System.Runtime.Serialization.DataMember()> _
  Public Overridable Property db_serviceitem_propertyvalueno() As Integer
    Get
      Return _db_serviceitem_propertyvalueno
    End Get
    Set(value As Integer)
      Dim hc As Boolean = False
      ' The incoming value is replaced by PropertyModify's result before the comparison, so the
      ' event fires only if that result differs from the stored key.
      value = PropertyModify("db_serviceitem_propertyvalueno", value)
      If _db_serviceitem_propertyvalueno <> value Then hc = True
      If hc Then
        _db_serviceitem_propertyvalueno = value
 PropertyHasChanged("db_serviceitem_propertyvalueno") : 
      End If
    End Set
  End Property
  Private _propertyno As Integer?
  
  <System.Runtime.Serialization.DataMember()> _
  Public Overridable Property propertyno() As Integer?
    Get
      Return _propertyno
    End Get
    Set(value As Integer?)      
      Dim hc As Boolean = False      
      ' A zero key is turned into Nothing first, so assigning 0 clears the reference. For example,
      ' going from 5 to 0 stores Nothing, drops the cached Property_ and raises the change.
      If value = 0 Then value = Nothing
      value = PropertyModify("propertyno", value)
      If value Is Nothing Then
        If Not _propertyno Is Nothing Then hc = True
      Else
        If Not value.Equals(_propertyno) Then hc = True
      End If
      If hc Then
        ' The existence lookup runs only when the new key is non-null, a context is attached, the
        ' context is not loading and __checkForeignExists is on. A missing row throws before any
        ' field is written, so the old key and cached object stay in place.
        If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Customer.Db_Serviceitem_Property)(value) Then Throw New DatabaseNotFoundException(String.Format("DB_SERVICEITEM_PROPERTY #{0} Does Not Exist In Database [Db_Serviceitem_Propertyvalue]", value))
        ' Dropping the cached object makes the next Property_ access or loadProperty_ call fetch
        ' the row that matches the new key.
        _Property_ = Nothing
        _propertyno = value
 PropertyHasChanged("propertyno") : 
      End If
    End Set
  End Property
  Private _Property_ As Global.melredor.Customer.Db_Serviceitem_Property = Nothing
  
  <System.Runtime.Serialization.IgnoreDataMember()> _
  <Newtonsoft.Json.JsonIgnore()> _
  <System.ComponentModel.Browsable(True)> _
  Public Overridable ReadOnly Property Property_ As Global.melredor.Customer.Db_Serviceitem_Property
    Get
      ' With no key the getter returns Nothing without touching the context.
      If Not _propertyno.HasValue Then Return Nothing
      If _Property_ Is Nothing Then
        ' With __AutoLoad the getter loads on demand. Because loadProperty_ returns quietly when
        ' no context is attached, the result can still be Nothing here.
        If __AutoLoad Then
          loadProperty_()
        Else
          Throw New Exception("Attempted to access Property_ before calling loadProperty_ [DB_SERVICEITEM_PROPERTY]")
        End If
      End If
      Return _Property_
    End Get
  End Property
  Public ReadOnly Property propertyno_NiceID As String
    Get
      If Not propertyno.HasValue Then Return Nothing
      Return propertyno.ToString()
    End Get
  End Property
  Public Function isloadedProperty_() As Boolean
    If _Property_ Is Nothing Then Return False
    Return True
  End Function
  Public Sub unloadProperty_()
    _Property_ = Nothing
  End Sub
  ''' <summary>
  ''' Fetches the related row through the context, from its cache when cached is True. Without a
  ''' context it returns silently under __AutoLoad and throws otherwise, and a null key just clears
  ''' the cached object.
  ''' </summary>
  Public Sub loadProperty_(Optional Reload As Boolean = False, Optional cached As Boolean = False)
    Dim ddx As MelreDorContext = Me._ddx : 
    If ddx Is Nothing Then
      If __AutoLoad Then Return
      Throw New Exception("_ddx DataContext not set - loadProperty_")
    End If
    If Not _propertyno.HasValue Then
      _Property_ = Nothing
      Return
    End If
    If Not _Property_ Is Nothing Then
      If Not Reload Then
        If _Property_ Is Nothing OrElse Not _Property_.__primarykey <> _propertyno Then Return
      End If
    End If
    If cached Then
      _Property_ = ddx.LoadCached(Of Global.melredor.Customer.Db_Serviceitem_Property)(_propertyno)
    Else
      _Property_ = ddx.Load(Of Global.melredor.Customer.Db_Serviceitem_Property)(_propertyno)
    End If
  End Sub
  ''' <summary>
  ''' Assigns the related object and its key together, bypassing the zero check, PropertyModify and
  ''' the existence lookup of the propertyno setter. The final change decision rests on the key: an
  ''' object whose key equals the current propertyno (7 and 7) raises nothing even if another
  ''' instance was loaded.
  ''' </summary>
  Public Sub setProperty_(ByVal ob As Global.melredor.Customer.Db_Serviceitem_Property)
    Dim hc As Boolean
    If isloadedProperty_() Then
      If Property_ IsNot ob Then hc = True Else hc = False
    Else
      hc = True
    End If
    _Property_ = ob
    ' Passing Nothing clears the key. The event then fires if nothing was loaded before or if a
    ' different object was loaded.
    If ob Is Nothing Then
      _propertyno = Nothing
    Else
      If _propertyno.HasValue AndAlso _propertyno = ob.__primarykey Then
        hc = False
      Else
        ' The related object's key is converted with Convert.ToInt32 because __primarykey is typed
        ' Object.
        _propertyno = Convert.ToInt32(ob.__primarykey)
        hc = True
      End If
    End If
    If hc Then PropertyHasChanged("propertyno")
  End Sub
  Private _serviceitemno As Integer?
  
  <System.Runtime.Serialization.DataMember()> _
  Public Overridable Property serviceitemno() As Integer?
    Get
      Return _serviceitemno
    End Get
    Set(value As Integer?)      
      Dim hc As Boolean = False      
      ' Works like the propertyno setter: zero means no service item, and a changed key discards
      ' the cached Serviceitem after the same conditional existence check.
      If value = 0 Then value = Nothing
      value = PropertyModify("serviceitemno", value)
      If value Is Nothing Then
        If Not _serviceitemno Is Nothing Then hc = True
      Else
        If Not value.Equals(_serviceitemno) Then hc = True
      End If
      If hc Then
        If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Customer.Db_Serviceitems)(value) Then Throw New DatabaseNotFoundException(String.Format("DB_SERVICEITEMS #{0} Does Not Exist In Database [Db_Serviceitem_Propertyvalue]", value))
        _Serviceitem = Nothing
        _serviceitemno = value
 PropertyHasChanged("serviceitemno") : 
      End If
    End Set
  End Property
  Private _Serviceitem As Global.melredor.Customer.Db_Serviceitems = Nothing
  
  <System.Runtime.Serialization.IgnoreDataMember()> _
  <System.ComponentModel.Browsable(True)> _
  <Newtonsoft.Json.JsonIgnore()> _
  Public Overridable ReadOnly Property Serviceitem As Global.melredor.Customer.Db_Serviceitems
    Get
      ' Returns Nothing without a key. Otherwise it loads lazily under __AutoLoad or throws if
      ' loadServiceitem was not called first.
      If Not _serviceitemno.HasValue Then Return Nothing
      If _Serviceitem Is Nothing Then
        If __AutoLoad Then
          loadServiceitem()
        Else
          Throw New Exception("Attempted to access Serviceitem before calling loadServiceitem [DB_SERVICEITEMS]")
        End If
      End If
      Return _Serviceitem
    End Get
  End Property
  Public ReadOnly Property serviceitemno_NiceID As String
    Get
      If Not serviceitemno.HasValue Then Return Nothing
      Return serviceitemno.ToString()
    End Get
  End Property
  Public Function isloadedServiceitem() As Boolean
    If _Serviceitem Is Nothing Then Return False
    Return True
  End Function
  Public Sub unloadServiceitem()
    _Serviceitem = Nothing
  End Sub
  ''' <summary>
  ''' Same loading rules as loadProperty_, applied to the Db_Serviceitems row named by
  ''' serviceitemno.
  ''' </summary>
  Public Sub loadServiceitem(Optional Reload As Boolean = False, Optional cached As Boolean = False)
    Dim ddx As MelreDorContext = Me._ddx : 
    If ddx Is Nothing Then
      If __AutoLoad Then Return
      Throw New Exception("_ddx DataContext not set - loadServiceitem")
    End If
    If Not _serviceitemno.HasValue Then
      _Serviceitem = Nothing
      Return
    End If
    If Not _Serviceitem Is Nothing Then
      If Not Reload Then
        If _Serviceitem Is Nothing OrElse Not _Serviceitem.__primarykey <> _serviceitemno Then Return
      End If
    End If
    If cached Then
      _Serviceitem = ddx.LoadCached(Of Global.melredor.Customer.Db_Serviceitems)(_serviceitemno)
    Else
      _Serviceitem = ddx.Load(Of Global.melredor.Customer.Db_Serviceitems)(_serviceitemno)
    End If
  End Sub
  ''' <summary>
  ''' Sets the service item object and key together. Whether the change event fires follows the same
  ''' rules as setProperty_.
  ''' </summary>
  Public Sub setServiceitem(ByVal ob As Global.melredor.Customer.Db_Serviceitems)
    Dim hc As Boolean
    If isloadedServiceitem() Then
      If Serviceitem IsNot ob Then hc = True Else hc = False
    Else
      hc = True
    End If
    _Serviceitem = ob
    If ob Is Nothing Then
      _serviceitemno = Nothing
    Else
      If _serviceitemno.HasValue AndAlso _serviceitemno = ob.__primarykey Then
        hc = False
      Else
        _serviceitemno = Convert.ToInt32(ob.__primarykey)
        hc = True
      End If
    End If
    If hc Then PropertyHasChanged("serviceitemno")
  End Sub
  Private _propvalue As String
  
  <System.Runtime.Serialization.DataMember()> _
  Public Overridable Property propvalue() As String
    Get
      Return _propvalue
    End Get
    Set(value As String)
      Dim hc As Boolean = False
      ' Text longer than 255 characters is cut to its first 255 before PropertyModify sees it, so
      ' a 300-character value keeps characters 0 to 254. Truncating forces hc to True, so the
      ' event fires even when the cut text matches what is stored.
      If Not value Is Nothing AndAlso value.Length > 255 Then
        value = value.Substring(0, 255)
        hc = True
      End If
      value = PropertyModify("propvalue", value)
      If value Is Nothing Then
        If Not _propvalue Is Nothing Then hc = True
      Else
        If Not value.Equals(_propvalue) Then hc = True
      End If
      If hc Then
        _propvalue = value
 PropertyHasChanged("propvalue") : 
      End If
    End Set
  End Property
  
  ''' <summary>
  ''' Names and types handed to DDbase.SanitizeDictionary. The two navigation names are listed with
  ''' the nullable integer type of their foreign keys.
  ''' </summary>
  Private Shared Function _Fields() As Dictionary(Of String, System.Type)
    Dim schema As New Dictionary(Of String, System.Type)(4)
    schema("db_serviceitem_propertyvalueno") = GetType(Integer)
    schema("propertyno") = GetType(Integer?)
    schema("Property_") = GetType(Integer?)
    schema("serviceitemno") = GetType(Integer?)
    schema("Serviceitem") = GetType(Integer?)
    schema("propvalue") = GetType(String)
    Return schema
  End Function
  Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
    Return DDbase.SanitizeDictionary(_Fields(), dict)
  End Function
  ''' <summary>
  ''' Copies values straight into the backing fields, so no PropertyModify, truncation, existence
  ''' check or change event applies. Keys missing from dict leave their fields untouched. DBNull
  ''' becomes 0 for the primary key and Nothing for the others.
  ''' </summary>
  Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
    If sanitize Then dict = _SanitizeDictionary(dict) : 
    Dim o As Object = Nothing
    If dict.TryGetValue("db_serviceitem_propertyvalueno", o) Then
      If o Is DBNull.Value Then
        _db_serviceitem_propertyvalueno = 0
      Else
        _db_serviceitem_propertyvalueno = CType(o, Integer)
      End If
    End If
    If dict.TryGetValue("propertyno", o) Then
      If o Is DBNull.Value Then
        _propertyno = Nothing
      Else
        _propertyno = CType(o, Integer?)
      End If
    End If
    If dict.TryGetValue("serviceitemno", o) Then
      If o Is DBNull.Value Then
        _serviceitemno = Nothing
      Else
        _serviceitemno = CType(o, Integer?)
      End If
    End If
    If dict.TryGetValue("propvalue", o) Then
      If o Is DBNull.Value Then
        _propvalue = Nothing
      Else
        _propvalue = CType(o, String)
      End If
    End If
  End Sub
  ''' <summary>
  ''' Emits only the four column fields. Null foreign keys and text come out as Nothing rather than
  ''' DBNull.
  ''' </summary>
  Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
    Dim dict As New Dictionary(Of String, Object)(4)
    dict("db_serviceitem_propertyvalueno") = _db_serviceitem_propertyvalueno
    dict("propertyno") = _propertyno
    dict("serviceitemno") = _serviceitemno
    dict("propvalue") = _propvalue
    Return dict
  End Function
  ''' <summary>
  ''' Reads only columns present in colidx, which maps column names to reader ordinals. Like
  ''' _FromDictionary, it fills backing fields without events, and a NULL primary key becomes 0.
  ''' </summary>
  Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
    Dim i As Integer = 0
    If colidx.TryGetValue("db_serviceitem_propertyvalueno", i) Then
      If reader.IsDBNull(i) Then
        _db_serviceitem_propertyvalueno = 0
      Else
        _db_serviceitem_propertyvalueno = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("propertyno", i) Then
      If reader.IsDBNull(i) Then
        _propertyno = Nothing
      Else
        _propertyno = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("serviceitemno", i) Then
      If reader.IsDBNull(i) Then
        _serviceitemno = Nothing
      Else
        _serviceitemno = reader.GetInt32(i)
      End If
    End If
    If colidx.TryGetValue("propvalue", i) Then
      If reader.IsDBNull(i) Then
        _propvalue = Nothing
      Else
        _propvalue = reader.GetString(i)
      End If
    End If
  End Sub
  
End Class
End Namespace
