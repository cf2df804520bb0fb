' Defines three database record classes built on DDbase, each naming its table and primary-key
' column and exposing one property per column. Every setter trims strings to a column length,
' passes the value through PropertyModify, and stores it and calls PropertyHasChanged only when
' the result differs or was trimmed. C_Config and C_Country also hold a nullable foreign-key
' number beside a lazily loaded referenced object. Setting the number can verify the row exists
' through the data context and always clears the cached object; loadX fills that cache and setX
' assigns object and number together. _FromDictionary and _FromSQLReader fill backing fields
' directly, while _ToDictionary emits the stored columns without the referenced object.
Imports melredor.DD.GL
Imports melredor.DD.Common
Imports System.Runtime.Serialization
Imports System.ComponentModel

Namespace DD.Common

''' <summary>
''' Record for the C_CONFIG table, keyed by a string ckey, holding a text value and an optional link
''' to a GL account number.
''' </summary>
<Serializable>
<DataContract()>
Public Class C_Config
   Inherits DDbase

   ''' <summary>
   ''' Backing fields are written directly by the loaders, so only the property setters raise change
   ''' notifications or apply length and zero rules.
   ''' </summary>
   Private _ckey As String
   Private _cvalue As String
   Private _glaccno As Nullable(Of Integer)
   ''' <summary>
   ''' Cached referenced account; Nothing means either no link or not yet loaded, and it is reset
   ''' whenever glaccno changes so it never outlives its number.
   ''' </summary>
   Private _Glacc As melredor.GL.Glaccount = Nothing

   Public Sub New()
   End Sub

   <IgnoreDataMember>
   Public Overrides ReadOnly Property __table As String
      Get
         Return "C_CONFIG"
      End Get
   End Property

   ''' <summary>
   ''' Setting the key goes through the ckey setter, so generic code assigning a primary key still
   ''' gets truncation and change notification.
   ''' </summary>
   <IgnoreDataMember>
   Public Overrides Property __primarykey() As Object
      Get
         Return ckey
      End Get
      Set(ByVal Value As Object)
         ckey = Value
      End Set
   End Property

   <IgnoreDataMember>
   Public Overrides ReadOnly Property __pkcolname() As String
      Get
         Return "ckey"
      End Get
   End Property

   Public ReadOnly Property ckey_NiceID() As String
      Get
         Return ckey.ToString
      End Get
   End Property

   <DataMember>
   Public Overridable Property ckey() As String
      Get
         Return _ckey
      End Get
      Set(ByVal Value As String)
         Dim rValue = False
         ' Trimming forces a change even if the cut value equals the stored one, e.g. a
         ' 300-character key is stored as its first 255 characters and always notifies.
         If Not Value Is Nothing AndAlso Value.Length > 255 Then Value = Value.Substring(0, 255) : rValue = True
         ' The value returned by PropertyModify, not the caller's value, is what gets compared and
         ' stored.
         Value = CStr(Me.PropertyModify("ckey", Value))
         ' Nothing replacing a non-Nothing value counts as a change; otherwise an ordinal string
         ' Equals decides, so "A" to "a" is a change but "A" to "A" is not.
         If Value Is Nothing Then
            If Not _ckey Is Nothing Then rValue = True
         ElseIf Not Value.Equals(_ckey) Then
            rValue = True
         End If
         If rValue Then
            _ckey = Value
            PropertyHasChanged("ckey")
         End If
      End Set
   End Property

   <DataMember>
   Public Overridable Property cvalue() As String
      Get
         Return _cvalue
      End Get
      Set(ByVal Value As String)
         Dim rValue = False
         ' Same pattern as ckey but with a 4000-character limit.
         If Not Value Is Nothing AndAlso Value.Length > 4000 Then Value = Value.Substring(0, 4000) : rValue = True
         Value = CStr(Me.PropertyModify("cvalue", Value))
         If Value Is Nothing Then
            If Not _cvalue Is Nothing Then rValue = True
         ElseIf Not Value.Equals(_cvalue) Then
            rValue = True
         End If
         If rValue Then
            _cvalue = Value
            PropertyHasChanged("cvalue")
         End If
      End Set
   End Property

   <DataMember>
   Public Overridable Property glaccno() As Nullable(Of Integer)
      Get
         Return _glaccno
      End Get
      Set(ByVal Value As Nullable(Of Integer))
         ' Zero is treated as "no account", so setting 0 clears the link exactly like setting
         ' Nothing.
         If Value.HasValue AndAlso Value = 0 Then Value = Nothing
         Dim rValue = False
         Value = DirectCast(Me.PropertyModify("glaccno", Value), Nullable(Of Integer))
         If Not Value.HasValue Then
            If _glaccno.HasValue Then rValue = True
         ElseIf Not Value.Equals(_glaccno) Then
            rValue = True
         End If
         If rValue Then
            ' The existence query runs only when a context is attached, a number is given, the
            ' context is not loading and foreign checks are on; clearing the link never queries.
            If Not _ddx Is Nothing AndAlso Value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.GL.Glaccount)(Value) Then
               Throw New DatabaseNotFoundException($"GLACCOUNT #{Value} Does Not Exist In Database [C_Config]")
            End If
            ' Dropping the cached account before storing the new number keeps Glacc from returning
            ' an object for the old number.
            _Glacc = Nothing
            _glaccno = Value
            PropertyHasChanged("glaccno")
         End If
      End Set
   End Property

   <IgnoreDataMember>
   <Newtonsoft.Json.JsonIgnore>
   <Browsable(True)>
   Public Overridable ReadOnly Property Glacc() As melredor.GL.Glaccount
      Get
         ' With a number but no cached object, the getter either auto-loads or throws, so callers
         ' without auto-load must call loadGlacc first.
         If Not _glaccno.HasValue Then Return Nothing
         If _Glacc Is Nothing Then
            ' loadGlacc silently does nothing when no context is attached under auto-load, so this
            ' getter can return Nothing even though glaccno has a value.
            If __AutoLoad Then
               Call loadGlacc()
            Else
               Throw New Exception("Attempted to access Glacc before calling loadGlacc [GLACCOUNT]")
            End If
         End If
         Return _Glacc
      End Get
   End Property

   Public ReadOnly Property glaccno_NiceID() As String
      Get
         If Not glaccno.HasValue Then Return Nothing
         Return glaccno.ToString
      End Get
   End Property

   Public Function isloadedGlacc() As Boolean
      If _Glacc Is Nothing Then Return False Else Return True
   End Function

   Public Sub unloadGlacc()
      _Glacc = Nothing
   End Sub
   ''' <summary>
   ''' Loads the referenced account into the cache from the attached context; reload forces a fresh
   ''' fetch and cached selects the context's LoadCached path instead of Load.
   ''' </summary>
   Public Sub loadGlacc(Optional reload As Boolean = False, Optional cached As Boolean = False)
      Dim loadsource As MelreDorContext = _ddx
      If loadsource Is Nothing Then
         ' Without a context, auto-load mode leaves the cache untouched instead of failing;
         ' otherwise the missing context is an error.
         If __AutoLoad Then Exit Sub Else Throw New Exception("_ddx DataContext not set - loadGlacc")
      ElseIf Not _glaccno.HasValue Then
         _Glacc = Nothing
      ElseIf _Glacc Is Nothing OrElse reload OrElse _Glacc.__primarykey <> _glaccno Then
         If cached Then
            _Glacc = loadsource.LoadCached(Of melredor.GL.Glaccount)(_glaccno)
         Else
            _Glacc = loadsource.Load(Of melredor.GL.Glaccount)(_glaccno)
         End If
      End If
   End Sub
   ''' <summary>
   ''' Assigns the account object and its number together, bypassing PropertyModify and the
   ''' existence check; notification fires when the link actually changes.
   ''' </summary>
   Public Sub setGlacc(ob As melredor.GL.Glaccount)
      Dim updateregardless As Boolean
      ' A different object than the one already loaded is treated as a change, while reassigning
      ' the same instance is not.
      If isloadedGlacc() Then
         If Not Glacc Is ob Then updateregardless = True Else updateregardless = False
      Else
         updateregardless = True
      End If
      _Glacc = ob
      ' Passing Nothing clears the number, notifying if nothing was loaded before or a different
      ' object was.
      If ob Is Nothing Then
         _glaccno = Nothing
      ElseIf _glaccno.HasValue AndAlso _glaccno = ob.__primarykey Then
         updateregardless = False
      Else
         ' The object's key is converted to Integer here, so the account's primary key must be
         ' convertible to an Int32.
         _glaccno = Convert.ToInt32(ob.__primarykey)
         updateregardless = True
      End If
      If updateregardless Then PropertyHasChanged("glaccno")
   End Sub

   ''' <summary>
   ''' Name-to-type map handed to DDbase.SanitizeDictionary to clean incoming dictionaries before
   ''' _FromDictionary reads them.
   ''' </summary>
   Private Shared Function _Fields() As System.Collections.Generic.Dictionary(Of String, System.Type)
      Dim flds As System.Collections.Generic.Dictionary(Of String, System.Type) = New System.Collections.Generic.Dictionary(Of String, System.Type)(3)
      flds("ckey") = GetType(String)
      flds("cvalue") = GetType(String)
      flds("glaccno") = GetType(Nullable(Of Integer))
      ' The navigation name Glacc is also listed, with the same type as the foreign-key number.
      flds("Glacc") = GetType(Nullable(Of Integer))
      Return flds
   End Function
   Public Shared Function _SanitizeDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object)) As System.Collections.Generic.Dictionary(Of String, Object)
      Return DDbase.SanitizeDictionary(_Fields(), dict)
   End Function

   ''' <summary>
   ''' Fills fields straight from a dictionary with no trimming, zero mapping, existence check or
   ''' change notification; keys that are absent leave their field unchanged and DBNull becomes
   ''' Nothing.
   ''' </summary>
   Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
      If sanitize Then dict = _SanitizeDictionary(dict)
      Dim o As Object = Nothing
      If dict.TryGetValue("ckey", o) Then
         If o Is System.DBNull.Value Then
            _ckey = Nothing
         Else
            _ckey = CStr(o)
         End If
      End If
      If dict.TryGetValue("cvalue", o) Then
         If o Is System.DBNull.Value Then
            _cvalue = Nothing
         Else
            _cvalue = CStr(o)
         End If
      End If
      ' Unlike the glaccno setter, this path neither clears a cached account nor turns 0 into
      ' Nothing.
      If dict.TryGetValue("glaccno", o) Then
         If o Is System.DBNull.Value Then
            _glaccno = Nothing
         Else
            ' DirectCast needs a boxed Integer or Nothing here; a boxed value of another numeric
            ' type raises an InvalidCastException.
            _glaccno = DirectCast(o, Nullable(Of Integer))
         End If
      End If
   End Sub
   ''' <summary>
   ''' Emits only the three stored columns; missing values are stored as Nothing rather than DBNull,
   ''' which _FromDictionary reads back as Nothing too.
   ''' </summary>
   Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
      Dim dict As System.Collections.Generic.Dictionary(Of String, Object) = New System.Collections.Generic.Dictionary(Of String, Object)(3)
      dict("ckey") = _ckey
      dict("cvalue") = _cvalue
      dict("glaccno") = _glaccno
      Return dict
   End Function

   ''' <summary>
   ''' colidx maps column names to reader ordinals; columns missing from it are skipped, and present
   ''' ones must be string and Int32 columns for GetString and GetInt32.
   ''' </summary>
   Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
      Dim i As Integer = 0
      If colidx.TryGetValue("ckey", i) Then
         If reader.IsDBNull(i) Then
            _ckey = Nothing
         Else
            _ckey = reader.GetString(i)
         End If
      End If
      If colidx.TryGetValue("cvalue", i) Then
         If reader.IsDBNull(i) Then
            _cvalue = Nothing
         Else
            _cvalue = reader.GetString(i)
         End If
      End If
      If colidx.TryGetValue("glaccno", i) Then
         If reader.IsDBNull(i) Then
            _glaccno = Nothing
         Else
            _glaccno = CType(reader.GetInt32(i), Nullable(Of Integer))
         End If
      End If
   End Sub
End Class

''' <summary>
''' Record for the C_CONFIG_LIST table, keyed by a string id, with tag, name and payload text and no
''' foreign keys.
''' </summary>
<Serializable>
<DataContract()>
Public Class C_Config_List
   Inherits DDbase

   Private _id As String
   Private _tag As String
   Private _name As String
   Private _payload As String

   <IgnoreDataMember>
   Public Overrides ReadOnly Property __table As String
      Get
         Return "C_CONFIG_LIST"
      End Get
   End Property

   ''' <summary>
   ''' Key assignment routes through the id setter, so a key over 255 characters is trimmed before
   ''' storage.
   ''' </summary>
   <IgnoreDataMember>
   Public Overrides Property __primarykey() As Object
      Get
         Return id
      End Get
      Set(ByVal Value As Object)
         id = Value
      End Set
   End Property

   <IgnoreDataMember>
   Public Overrides ReadOnly Property __pkcolname() As String
      Get
         Return "id"
      End Get
   End Property

   Public ReadOnly Property id_NiceID() As String
      Get
         Return id.ToString
      End Get
   End Property

   <DataMember>
   Public Overridable Property id() As String
      Get
         Return _id
      End Get
      Set(ByVal Value As String)
         Dim rValue = False
         If Not Value Is Nothing AndAlso Value.Length > 255 Then Value = Value.Substring(0, 255) : rValue = True
         Value = CStr(Me.PropertyModify("id", Value))
         If Value Is Nothing Then
            If Not _id Is Nothing Then rValue = True
         ElseIf Not Value.Equals(_id) Then
            rValue = True
         End If
         If rValue Then
            _id = Value
            PropertyHasChanged("id")
         End If
      End Set
   End Property

   <DataMember>
   Public Overridable Property tag() As String
      Get
         Return _tag
      End Get
      Set(ByVal Value As String)
         Dim rValue = False
         If Not Value Is Nothing AndAlso Value.Length > 255 Then Value = Value.Substring(0, 255) : rValue = True
         Value = CStr(Me.PropertyModify("tag", Value))
         If Value Is Nothing Then
            If Not _tag Is Nothing Then rValue = True
         ElseIf Not Value.Equals(_tag) Then
            rValue = True
         End If
         If rValue Then
            _tag = Value
            PropertyHasChanged("tag")
         End If
      End Set
   End Property

   <DataMember>
   Public Overridable Property name() As String
      Get
         Return _name
      End Get
      Set(ByVal Value As String)
         Dim rValue = False
         If Not Value Is Nothing AndAlso Value.Length > 255 Then Value = Value.Substring(0, 255) : rValue = True
         Value = CStr(Me.PropertyModify("name", Value))
         If Value Is Nothing Then
            If Not _name Is Nothing Then rValue = True
         ElseIf Not Value.Equals(_name) Then
            rValue = True
         End If
         If rValue Then
            _name = Value
            PropertyHasChanged("name")
         End If
      End Set
   End Property

   <DataMember>
   Public Overridable Property payload() As String
      Get
         Return _payload
      End Get
      Set(ByVal Value As String)
         Dim rValue = False
         ' The payload setter has no length limit, so values of any size pass straight to
         ' PropertyModify.
         Value = CStr(Me.PropertyModify("payload", Value))
         If Value Is Nothing Then
            If Not _payload Is Nothing Then rValue = True
         ElseIf Not Value.Equals(_payload) Then
            rValue = True
         End If
         If rValue Then
            _payload = Value
            PropertyHasChanged("payload")
         End If
      End Set
   End Property

   ''' <summary>
   ''' Type map for SanitizeDictionary; every column of this record is a string.
   ''' </summary>
   Private Shared Function _Fields() As System.Collections.Generic.Dictionary(Of String, System.Type)
      Dim flds As System.Collections.Generic.Dictionary(Of String, System.Type) = New System.Collections.Generic.Dictionary(Of String, System.Type)(4)
      flds("id") = GetType(String)
      flds("tag") = GetType(String)
      flds("name") = GetType(String)
      flds("payload") = GetType(String)
      Return flds
   End Function
   Public Shared Function _SanitizeDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object)) As System.Collections.Generic.Dictionary(Of String, Object)
      Return DDbase.SanitizeDictionary(_Fields(), dict)
   End Function

   ''' <summary>
   ''' Same direct-field loading as C_Config: absent keys keep current values, DBNull becomes
   ''' Nothing and no notifications fire.
   ''' </summary>
   Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
      If sanitize Then dict = _SanitizeDictionary(dict)
      Dim o As Object = Nothing
      If dict.TryGetValue("id", o) Then
         If o Is System.DBNull.Value Then
            _id = Nothing
         Else
            _id = CStr(o)
         End If
      End If
      If dict.TryGetValue("tag", o) Then
         If o Is System.DBNull.Value Then
            _tag = Nothing
         Else
            _tag = CStr(o)
         End If
      End If
      If dict.TryGetValue("name", o) Then
         If o Is System.DBNull.Value Then
            _name = Nothing
         Else
            _name = CStr(o)
         End If
      End If
      If dict.TryGetValue("payload", o) Then
         If o Is System.DBNull.Value Then
            _payload = Nothing
         Else
            _payload = CStr(o)
         End If
      End If
   End Sub
   ''' <summary>
   ''' Returns all four columns under their column names, ready to be read back by _FromDictionary.
   ''' </summary>
   Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
      Dim dict As System.Collections.Generic.Dictionary(Of String, Object) = New System.Collections.Generic.Dictionary(Of String, Object)(4)
      dict("id") = _id
      dict("tag") = _tag
      dict("name") = _name
      dict("payload") = _payload
      Return dict
   End Function

   ''' <summary>
   ''' Each column is read only if colidx lists it, so partial result sets update only those fields.
   ''' </summary>
   Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
      Dim i As Integer = 0
      If colidx.TryGetValue("id", i) Then
         If reader.IsDBNull(i) Then
            _id = Nothing
         Else
            _id = reader.GetString(i)
         End If
      End If
      If colidx.TryGetValue("tag", i) Then
         If reader.IsDBNull(i) Then
            _tag = Nothing
         Else
            _tag = reader.GetString(i)
         End If
      End If
      If colidx.TryGetValue("name", i) Then
         If reader.IsDBNull(i) Then
            _name = Nothing
         Else
            _name = reader.GetString(i)
         End If
      End If
      If colidx.TryGetValue("payload", i) Then
         If reader.IsDBNull(i) Then
            _payload = Nothing
         Else
            _payload = reader.GetString(i)
         End If
      End If
   End Sub
End Class

''' <summary>
''' Record for the C_COUNTRY table, keyed by an integer countryno, with name, ISO, phone and UN
''' codes and an optional link to a currency record.
''' </summary>
<Serializable>
<DataContract()>
Public Class C_Country
   Inherits DDbase

   Private _countryno As Integer
   Private _countryname As String
   Private _isocode2 As String
   Private _isocode3 As String
   Private _phonecode As String
   Private _uncode As String
   Private _currencyno As Nullable(Of Integer)
   ''' <summary>
   ''' Cached currency object for currencyno; reset whenever that number changes through its setter.
   ''' </summary>
   Private _Currency As melredor.Common.C_Currency = Nothing

   Public Sub New()
   End Sub

   <IgnoreDataMember>
   Public Overrides ReadOnly Property __table As String
      Get
         Return "C_COUNTRY"
      End Get
   End Property

   <IgnoreDataMember>
   Public Overrides Property __primarykey() As Object
      Get
         Return countryno
      End Get
      Set(ByVal Value As Object)
         ' The Object value is converted implicitly to Integer on its way into the countryno
         ' setter, so a key that cannot be converted throws.
         countryno = Value
      End Set
   End Property

   <IgnoreDataMember>
   Public Overrides ReadOnly Property __pkcolname() As String
      Get
         Return "countryno"
      End Get
   End Property

   Public ReadOnly Property countryno_NiceID() As String
      Get
         Return countryno.ToString
      End Get
   End Property

   <DataMember>
   Public Overridable Property countryno() As Integer
      Get
         Return _countryno
      End Get
      Set(ByVal Value As Integer)
         Dim rValue = False
         ' The integer key has no trimming or zero rule; only a value differing from the stored
         ' one after PropertyModify notifies.
         Value = CInt(Me.PropertyModify("countryno", Value))
         If _countryno <> Value Then rValue = True
         If rValue Then
            _countryno = Value
            PropertyHasChanged("countryno")
         End If
      End Set
   End Property

   <DataMember>
   Public Overridable Property countryname() As String
      Get
         Return _countryname
      End Get
      Set(ByVal Value As String)
         Dim rValue = False
         If Not Value Is Nothing AndAlso Value.Length > 255 Then Value = Value.Substring(0, 255) : rValue = True
         Value = CStr(Me.PropertyModify("countryname", Value))
         If Value Is Nothing Then
            If Not _countryname Is Nothing Then rValue = True
         ElseIf Not Value.Equals(_countryname) Then
            rValue = True
         End If
         If rValue Then
            _countryname = Value
            PropertyHasChanged("countryname")
         End If
      End Set
   End Property

   <DataMember>
   Public Overridable Property isocode2() As String
      Get
         Return _isocode2
      End Get
      Set(ByVal Value As String)
         Dim rValue = False
         If Not Value Is Nothing AndAlso Value.Length > 255 Then Value = Value.Substring(0, 255) : rValue = True
         Value = CStr(Me.PropertyModify("isocode2", Value))
         If Value Is Nothing Then
            If Not _isocode2 Is Nothing Then rValue = True
         ElseIf Not Value.Equals(_isocode2) Then
            rValue = True
         End If
         If rValue Then
            _isocode2 = Value
            PropertyHasChanged("isocode2")
         End If
      End Set
   End Property

   <DataMember>
   Public Overridable Property isocode3() As String
      Get
         Return _isocode3
      End Get
      Set(ByVal Value As String)
         Dim rValue = False
         If Not Value Is Nothing AndAlso Value.Length > 255 Then Value = Value.Substring(0, 255) : rValue = True
         Value = CStr(Me.PropertyModify("isocode3", Value))
         If Value Is Nothing Then
            If Not _isocode3 Is Nothing Then rValue = True
         ElseIf Not Value.Equals(_isocode3) Then
            rValue = True
         End If
         If rValue Then
            _isocode3 = Value
            PropertyHasChanged("isocode3")
         End If
      End Set
   End Property

   <DataMember>
   Public Overridable Property phonecode() As String
      Get
         Return _phonecode
      End Get
      Set(ByVal Value As String)
         Dim rValue = False
         ' Phone codes are capped at 10 characters, unlike the 255 used by the other text columns.
         If Not Value Is Nothing AndAlso Value.Length > 10 Then Value = Value.Substring(0, 10) : rValue = True
         Value = CStr(Me.PropertyModify("phonecode", Value))
         If Value Is Nothing Then
            If Not _phonecode Is Nothing Then rValue = True
         ElseIf Not Value.Equals(_phonecode) Then
            rValue = True
         End If
         If rValue Then
            _phonecode = Value
            PropertyHasChanged("phonecode")
         End If
      End Set
   End Property

   <DataMember>
   Public Overridable Property uncode() As String
      Get
         Return _uncode
      End Get
      Set(ByVal Value As String)
         Dim rValue = False
         If Not Value Is Nothing AndAlso Value.Length > 255 Then Value = Value.Substring(0, 255) : rValue = True
         Value = CStr(Me.PropertyModify("uncode", Value))
         If Value Is Nothing Then
            If Not _uncode Is Nothing Then rValue = True
         ElseIf Not Value.Equals(_uncode) Then
            rValue = True
         End If
         If rValue Then
            _uncode = Value
            PropertyHasChanged("uncode")
         End If
      End Set
   End Property

   <DataMember>
   Public Overridable Property currencyno() As Nullable(Of Integer)
      Get
         Return _currencyno
      End Get
      Set(ByVal Value As Nullable(Of Integer))
         ' As with glaccno, a currency number of 0 means no currency and is stored as Nothing.
         If Value.HasValue AndAlso Value = 0 Then Value = Nothing
         Dim rValue = False
         Value = DirectCast(Me.PropertyModify("currencyno", Value), Nullable(Of Integer))
         If Not Value.HasValue Then
            If _currencyno.HasValue Then rValue = True
         ElseIf Not Value.Equals(_currencyno) Then
            rValue = True
         End If
         If rValue Then
            ' Existence of the currency row is checked only with a context attached, a number
            ' present, not loading and foreign checks enabled.
            If Not _ddx Is Nothing AndAlso Value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Common.C_Currency)(Value) Then
               Throw New DatabaseNotFoundException($"C_CURRENCY #{Value} Does Not Exist In Database [C_Country]")
            End If
            _Currency = Nothing
            _currencyno = Value
            PropertyHasChanged("currencyno")
         End If
      End Set
   End Property

   <Browsable(True)>
   <Newtonsoft.Json.JsonIgnore>
   <IgnoreDataMember>
   Public Overridable ReadOnly Property Currency() As melredor.Common.C_Currency
      Get
         ' Returns Nothing without a number; otherwise auto-loads or throws if loadCurrency has
         ' not filled the cache.
         If Not _currencyno.HasValue Then Return Nothing
         If _Currency Is Nothing Then
            If __AutoLoad Then
               Call loadCurrency()
            Else
               Throw New Exception("Attempted to access Currency before calling loadCurrency [C_CURRENCY]")
            End If
         End If
         Return _Currency
      End Get
   End Property

   Public ReadOnly Property currencyno_NiceID() As String
      Get
         If Not currencyno.HasValue Then Return Nothing
         Return currencyno.ToString
      End Get
   End Property

   Public Function isloadedCurrency() As Boolean
      If _Currency Is Nothing Then Return False Else Return True
   End Function

   Public Sub unloadCurrency()
      _Currency = Nothing
   End Sub
   ''' <summary>
   ''' Same load rules as loadGlacc: no context means skip under auto-load or throw, and a fetch
   ''' happens only when the cache is empty, stale or reload is set.
   ''' </summary>
   Public Sub loadCurrency(Optional reload As Boolean = False, Optional cached As Boolean = False)
      Dim loadsource As MelreDorContext = _ddx
      If loadsource Is Nothing Then
         If __AutoLoad Then Exit Sub Else Throw New Exception("_ddx DataContext not set - loadCurrency")
      ElseIf Not _currencyno.HasValue Then
         _Currency = Nothing
      ElseIf _Currency Is Nothing OrElse reload OrElse _Currency.__primarykey <> _currencyno Then
         If cached Then
            _Currency = loadsource.LoadCached(Of melredor.Common.C_Currency)(_currencyno)
         Else
            _Currency = loadsource.Load(Of melredor.Common.C_Currency)(_currencyno)
         End If
      End If
   End Sub
   ''' <summary>
   ''' Keeps currency object and currencyno in step; reassigning an object whose key already equals
   ''' currencyno does not notify.
   ''' </summary>
   Public Sub setCurrency(ob As melredor.Common.C_Currency)
      Dim updateregardless As Boolean
      If isloadedCurrency() Then
         If Not Currency Is ob Then updateregardless = True Else updateregardless = False
      Else
         updateregardless = True
      End If
      _Currency = ob
      If ob Is Nothing Then
         _currencyno = Nothing
      ElseIf _currencyno.HasValue AndAlso _currencyno = ob.__primarykey Then
         updateregardless = False
      Else
         ' The currency's key is converted with Convert.ToInt32 before being stored as the number.
         _currencyno = Convert.ToInt32(ob.__primarykey)
         updateregardless = True
      End If
      If updateregardless Then PropertyHasChanged("currencyno")
   End Sub

   Private Shared Function _Fields() As System.Collections.Generic.Dictionary(Of String, System.Type)
      Dim flds As System.Collections.Generic.Dictionary(Of String, System.Type) = New System.Collections.Generic.Dictionary(Of String, System.Type)(7)
      flds("countryno") = GetType(Integer)
      flds("countryname") = GetType(String)
      flds("isocode2") = GetType(String)
      flds("isocode3") = GetType(String)
      flds("phonecode") = GetType(String)
      flds("uncode") = GetType(String)
      flds("currencyno") = GetType(Nullable(Of Integer))
      ' The navigation name Currency is listed too, typed like the currency number.
      flds("Currency") = GetType(Nullable(Of Integer))
      Return flds
   End Function
   Public Shared Function _SanitizeDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object)) As System.Collections.Generic.Dictionary(Of String, Object)
      Return DDbase.SanitizeDictionary(_Fields(), dict)
   End Function

   Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
      If sanitize Then dict = _SanitizeDictionary(dict)
      Dim o As Object = Nothing
      If dict.TryGetValue("countryno", o) Then
         If o Is System.DBNull.Value Then
            ' Assigning Nothing to an Integer field stores 0, so a DBNull countryno loads as key
            ' 0.
            _countryno = Nothing
         Else
            _countryno = CInt(o)
         End If
      End If
      If dict.TryGetValue("countryname", o) Then
         If o Is System.DBNull.Value Then
            _countryname = Nothing
         Else
            _countryname = CStr(o)
         End If
      End If
      If dict.TryGetValue("isocode2", o) Then
         If o Is System.DBNull.Value Then
            _isocode2 = Nothing
         Else
            _isocode2 = CStr(o)
         End If
      End If
      If dict.TryGetValue("isocode3", o) Then
         If o Is System.DBNull.Value Then
            _isocode3 = Nothing
         Else
            _isocode3 = CStr(o)
         End If
      End If
      If dict.TryGetValue("phonecode", o) Then
         If o Is System.DBNull.Value Then
            _phonecode = Nothing
         Else
            _phonecode = CStr(o)
         End If
      End If
      If dict.TryGetValue("uncode", o) Then
         If o Is System.DBNull.Value Then
            _uncode = Nothing
         Else
            _uncode = CStr(o)
         End If
      End If
      If dict.TryGetValue("currencyno", o) Then
         If o Is System.DBNull.Value Then
            _currencyno = Nothing
         Else
            ' A currency number here must be a boxed Integer or Nothing for DirectCast to succeed;
            ' no existence check runs.
            _currencyno = DirectCast(o, Nullable(Of Integer))
         End If
      End If
   End Sub
   ''' <summary>
   ''' Emits the seven stored columns; countryno is always an integer and currencyno is Nothing when
   ''' unset.
   ''' </summary>
   Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
      Dim dict As System.Collections.Generic.Dictionary(Of String, Object) = New System.Collections.Generic.Dictionary(Of String, Object)(7)
      dict("countryno") = _countryno
      dict("countryname") = _countryname
      dict("isocode2") = _isocode2
      dict("isocode3") = _isocode3
      dict("phonecode") = _phonecode
      dict("uncode") = _uncode
      dict("currencyno") = _currencyno
      Return dict
   End Function

   Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
      Dim i As Integer = 0
      If colidx.TryGetValue("countryno", i) Then
         If reader.IsDBNull(i) Then
            ' As in the dictionary path, a NULL key column leaves countryno at 0.
            _countryno = Nothing
         Else
            _countryno = reader.GetInt32(i)
         End If
      End If
      If colidx.TryGetValue("countryname", i) Then
         If reader.IsDBNull(i) Then
            _countryname = Nothing
         Else
            _countryname = reader.GetString(i)
         End If
      End If
      If colidx.TryGetValue("isocode2", i) Then
         If reader.IsDBNull(i) Then
            _isocode2 = Nothing
         Else
            _isocode2 = reader.GetString(i)
         End If
      End If
      If colidx.TryGetValue("isocode3", i) Then
         If reader.IsDBNull(i) Then
            _isocode3 = Nothing
         Else
            _isocode3 = reader.GetString(i)
         End If
      End If
      If colidx.TryGetValue("phonecode", i) Then
         If reader.IsDBNull(i) Then
            _phonecode = Nothing
         Else
            _phonecode = reader.GetString(i)
         End If
      End If
      If colidx.TryGetValue("uncode", i) Then
         If reader.IsDBNull(i) Then
            _uncode = Nothing
         Else
            _uncode = reader.GetString(i)
         End If
      End If
      If colidx.TryGetValue("currencyno", i) Then
         If reader.IsDBNull(i) Then
            _currencyno = Nothing
         Else
            ' The Int32 read is wrapped in a nullable, so a present value is stored even when it
            ' is 0.
            _currencyno = CType(reader.GetInt32(i), Nullable(Of Integer))
         End If
      End If
   End Sub
End Class

End Namespace
