' Maps one row of the STOCK_FEATURE_VALUE table to a DDbase object. The row has an integer key
' valueno, nullable links to a Stmaster and a Stock_Feature row, a text value of at most 512
' characters and an integer orderer. Each setter passes the new value through PropertyModify and
' compares the result with the stored field; only when they differ does it store the value and
' call PropertyHasChanged. The linked objects are cached in private fields. They are fetched
' through the _ddx context on demand, dropped when their key changes, or attached directly with
' setStock and setFeature. _FromDictionary, _ToDictionary and _FromSQLReader read and write the
' private fields directly, so they skip PropertyModify, change notifications and foreign-key
' existence checks.
Imports melredor.Stock
Imports FirebirdSql.Data.FirebirdClient
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

Namespace DD.Stock

<Serializable()>
<DataContract()>
Public Class Stock_Feature_Value
    Inherits DDbase
	
	<IgnoreDataMember()>
	Public Overrides ReadOnly Property __table As String
	Get
		Return "STOCK_FEATURE_VALUE"
	End Get
	End Property
	
	''' <summary>
	''' Writes go through the valueno setter, so they are notified like any other edit; CInt throws
	''' if the object cannot be converted to an integer.
	''' </summary>
	<IgnoreDataMember()>
	Public Overrides Property __primarykey As Object
	Get
		Return valueno
	End Get
	Set(value As Object)
		valueno = CInt(value)
	End Set
	End Property
	
	<IgnoreDataMember()>
	Public Overrides ReadOnly Property __pkcolname As String
	Get
		Return "valueno"
	End Get
	End Property
	Public ReadOnly Property valueno_NiceID As String
	Get
		Return valueno.ToString()
	End Get
	End Property
	Private _valueno As Integer
	<DataMember()>
	Public Overridable Property valueno() As Integer
		Get
			Return _valueno
		End Get
		Set(value As Integer)
			Dim blnChanged As Boolean = False
			' PropertyModify may replace the incoming value, and the comparison below uses the
			' replaced value, so a modified value equal to the stored one records no change.
			value = PropertyModify("valueno", value)
			If _valueno <> value Then
				blnChanged = True
			End If
			If blnChanged Then
				_valueno = value
				PropertyHasChanged("valueno")
			End If
		End Set
    End Property
		
	Private _stockno As Nullable(Of Integer)
	<DataMember()>
	Public Overridable Property stockno() As Nullable(Of Integer)
		Get
			Return _stockno
		End Get
		Set(value As Nullable(Of Integer))
			' A key of 0 is treated as no link, so assigning 0 stores Nothing. Assigning Nothing
			' skips this branch because the comparison yields Nothing rather than True.
			If value = 0 Then
				value = Nothing
			End If
			Dim blnChanged As Boolean = False
			value = PropertyModify("stockno", value)
			If Not value.HasValue Then
				If _stockno IsNot Nothing Then
					blnChanged = True
				End If
			Else
				' When _stockno has no value, Equals returns False, so going from no key to any
				' key always counts as a change.
				If Not value.Equals(_stockno)	Then blnChanged = True
			End If
			If blnChanged Then
				' The existence lookup runs only when a context is attached, the key has a value,
				' the context is not loading and __checkForeignExists is set. The exception is
				' thrown before any field is written, so a rejected key leaves the old key and
				' cached Stock in place.
				If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Stock.Stmaster)(value) Then Throw New DatabaseNotFoundException(String.Format("STMASTER #{0} Does Not Exist In Database [Stock_Feature_Value]", value))
				' Drops the cached Stmaster so the next access loads the row matching the new key.
				_Stock = Nothing 
				_stockno = value
				PropertyHasChanged("stockno")
			End If
		End Set
    End Property

	Private _Stock As Global.melredor.Stock.Stmaster = Nothing
	''' <summary>
	'''   Foreign Table [STMASTER] 
	''' </summary>
	<System.ComponentModel.Browsable(True)>
    <JsonIgnore>
	<IgnoreDataMember()>
	Public Overridable ReadOnly Property Stock() As Global.melredor.Stock.Stmaster
		Get
			' With no key, returns Nothing without touching the database. With AutoLoad on but no
			' context, loadStock returns quietly and this getter still returns Nothing.
			If Not _stockno.HasValue Then Return Nothing
			If _Stock Is Nothing Then
				If Me.__AutoLoad Then
					loadStock()
				Else
					Throw New Exception("Attempted to access Stock before calling loadStock [STMASTER]")
				End If
			End If
			Return _Stock
		End Get
	End Property
	

	Public ReadOnly Property stockno_NiceID As String
	Get
		If Not stockno.HasValue Then Return Nothing
		Return stockno.ToString()
	End Get
	End Property
	
	''' <summary>
	'''    Load Foreign Key
	''' </summary>
	''' <returns> True if loaded, false if not found </returns>
	Public Function isloadedStock() As Boolean
		' Only checks whether an object is cached; it does not confirm that the object's key still
		' matches _stockno.
		If _Stock Is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadStock()
		_Stock = Nothing
	End Sub
	''' <summary>
	'''    Load Foreign Element
	''' </summary>
	''' <param name="reload"> Reload from database, discarding any previous loaded values </param>
	Public Sub loadStock(optional reload As Boolean = False,optional cached As Boolean = False)
		Dim ddx = _ddx
		' Without a context, AutoLoad mode treats the load as a silent no-op, while explicit
		' callers get an exception.
		If ddx Is Nothing Then 
			If __AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadStock")
		End If
		If Not _stockno.HasValue Then
			_Stock = Nothing
			Exit Sub
		End If
		' A cached object is kept unless reload is requested or its primary key no longer equals
		' _stockno; for example, a cached Stmaster 7 with _stockno 9 triggers a fresh load.
		If _Stock IsNot Nothing Then
			If Not reload AndAlso ((_Stock Is Nothing) OrElse (CType(_Stock, Stmaster).__primarykey = _stockno)) Then Exit Sub
		End If
		' cached selects the context's LoadCached path instead of a direct Load; either result
		' replaces the field, including a Nothing result.
		If cached Then
			_Stock = ddx.LoadCached(Of Global.melredor.Stock.Stmaster)(_stockno)
		Else
			_Stock = ddx.Load(Of Global.melredor.Stock.Stmaster)(_stockno)
		End If
	End Sub
	
	''' <summary>
	'''    Set Foreign Key values, will not load variable.  
	'''    If setting a variable to Nothing it must be type casted
	'''    Example: .setStock(ob,CType(Nothing,Stmaster))
	''' </summary>
	''' <param name="ob"></param>
	Public Sub setStock(ob As Global.melredor.Stock.Stmaster)
		' Neither PropertyModify nor the existence check runs here. The change flag starts from
		' whether a different instance is attached, and a matching key then overrides it: with
		' _stockno 5 and ob keyed 5, no notification fires even for a new instance.
		Dim blnChanged As Boolean
		If isloadedStock() Then
			blnChanged = (Not (Me.Stock Is ob))
		Else
			blnChanged = True
		End If
		_Stock = ob
		' Passing Nothing clears the key and still notifies when nothing was loaded, even if
		' _stockno was already empty.
		If ob Is Nothing Then
			_stockno = Nothing
		Else
			If _stockno.HasValue AndAlso _stockno = ob.__primarykey Then
				blnChanged = False
			Else
				_stockno = Convert.ToInt32(ob.__primarykey)
				blnChanged = True
			End If
		End If
		If blnChanged Then PropertyHasChanged("stockno")
	End Sub	
	
		
	Private _featureno As Nullable(Of Integer)
	<DataMember()>
	Public Overridable Property featureno() As Nullable(Of Integer)
		Get
			Return _featureno
		End Get
		Set(value As Nullable(Of Integer))
			' Same rules as stockno: 0 becomes Nothing, and a change is checked against
			' Stock_Feature and clears the cached Feature.
			If value = 0 Then
				value = Nothing
			End If
			Dim blnChanged As Boolean = False
			value = PropertyModify("featureno", value)
			If Not value.HasValue Then
				If _featureno IsNot Nothing Then
					blnChanged = True
				End If
			Else
				If Not value.Equals(_featureno)	Then blnChanged = True
			End If
			If blnChanged Then
				If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Stock.Stock_Feature)(value) Then Throw New DatabaseNotFoundException(String.Format("STOCK_FEATURE #{0} Does Not Exist In Database [Stock_Feature_Value]", value))
				_Feature = Nothing 
				_featureno = value
				PropertyHasChanged("featureno")
			End If
		End Set
    End Property

	Private _Feature As Global.melredor.Stock.Stock_Feature = Nothing
	''' <summary>
	'''   Foreign Table [STOCK_FEATURE] 
	''' </summary>
	<System.ComponentModel.Browsable(True)>
	<JsonIgnore>
	<IgnoreDataMember()>
	Public Overridable ReadOnly Property Feature() As Global.melredor.Stock.Stock_Feature
		Get
			' Same lazy-load rules as Stock, using loadFeature and the STOCK_FEATURE table.
			If Not _featureno.HasValue Then Return Nothing
			If _Feature Is Nothing Then
				If Me.__AutoLoad Then
					loadFeature()
				Else
					Throw New Exception("Attempted to access Feature before calling loadFeature [STOCK_FEATURE]")
				End If
			End If
			Return _Feature
		End Get
	End Property
	

	Public ReadOnly Property featureno_NiceID As String
	Get
		If Not featureno.HasValue Then Return Nothing
		Return featureno.ToString()
	End Get
	End Property
	
	''' <summary>
	'''    Load Foreign Key
	''' </summary>
	''' <returns> True if loaded, false if not found </returns>
	Public Function isloadedFeature() As Boolean
		If _Feature Is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadFeature()
		_Feature = Nothing
	End Sub
	''' <summary>
	'''    Load Foreign Element
	''' </summary>
	''' <param name="reload"> Reload from database, discarding any previous loaded values </param>
	Public Sub loadFeature(optional reload As Boolean = False,optional cached As Boolean = False)
		Dim ddx = _ddx
		If ddx Is Nothing Then 
			If __AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadFeature")
		End If
		If Not _featureno.HasValue Then
			_Feature = Nothing
			Exit Sub
		End If
		' Keeps the cached Stock_Feature unless reload is set or its key differs from _featureno.
		If _Feature IsNot Nothing Then
			If Not reload AndAlso ((_Feature Is Nothing) OrElse (CType(_Feature, Stock_Feature).__primarykey = _featureno)) Then Exit Sub
		End If
		If cached Then
			_Feature = ddx.LoadCached(Of Global.melredor.Stock.Stock_Feature)(_featureno)
		Else
			_Feature = ddx.Load(Of Global.melredor.Stock.Stock_Feature)(_featureno)
		End If
	End Sub
	
	''' <summary>
	'''    Set Foreign Key values, will not load variable.  
	'''    If setting a variable to Nothing it must be type casted
	'''    Example: .setFeature(ob,CType(Nothing,Stock_Feature))
	''' </summary>
	''' <param name="ob"></param>
	Public Sub setFeature(ob As Global.melredor.Stock.Stock_Feature)
		' Same flag logic as setStock: a matching featureno suppresses the notification, and a
		' different key forces it.
		Dim blnChanged As Boolean
		If isloadedFeature() Then
			blnChanged = (Not (Me.Feature Is ob))
		Else
			blnChanged = True
		End If
		_Feature = ob
		If ob Is Nothing Then
			_featureno = Nothing
		Else
			If _featureno.HasValue AndAlso _featureno = ob.__primarykey Then
				blnChanged = False
			Else
				_featureno = Convert.ToInt32(ob.__primarykey)
				blnChanged = True
			End If
		End If
		If blnChanged Then PropertyHasChanged("featureno")
	End Sub	
	
		
	Private _feature_value As String
	<DataMember()>
	Public Overridable Property feature_value() As String
		Get
			Return _feature_value
		End Get
		Set(value As String)
			Dim blnChanged As Boolean = False
			' Text longer than 512 characters is cut to its first 512, for example 600 characters
			' become 512. Truncation marks the property as changed even if the result equals the
			' stored text.
			If value isNot Nothing AndAlso value.Length > 512 Then
				value = value.Substring(0,512)
				blnChanged = True
			End If
			value = PropertyModify("feature_value", value)
			If value is Nothing Then
				If _feature_value IsNot Nothing Then
					blnChanged = True
				End If
			Else
				' String.Equals is an ordinal, case-sensitive comparison, so a change in letter
				' case alone counts as a change.
				If Not value.Equals(_feature_value)	Then blnChanged = True
			End If
			If blnChanged Then
				_feature_value = value
				PropertyHasChanged("feature_value")
			End If
		End Set
    End Property
		
	Private _orderer As Integer
	<DataMember()>
	Public Overridable Property orderer() As Integer
		Get
			Return _orderer
		End Get
		Set(value As Integer)
			Dim blnChanged As Boolean = False
			value = PropertyModify("orderer", value)
			If _orderer <> value Then
				blnChanged = True
			End If
			If blnChanged Then
				_orderer = value
				PropertyHasChanged("orderer")
			End If
		End Set
    End Property
		
	''' <summary>
	''' SanitizeDictionary uses this name-to-type map; the navigation names Stock and Feature are
	''' mapped to their nullable integer key type.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String,Type)
		Dim _nameMap = new Dictionary(Of String,Type)(5)
		_nameMap.Add("valueno", GetType(integer))
		_nameMap.Add("stockno", GetType(Nullable(Of integer)))
		_nameMap.Add("Stock", GetType(Nullable(Of integer)))
		_nameMap.Add("featureno", GetType(Nullable(Of integer)))
		_nameMap.Add("Feature", GetType(Nullable(Of integer)))
		_nameMap.Add("feature_value", GetType(string))
		_nameMap.Add("orderer", GetType(integer))
		Return _nameMap
	End Function

	Public Overloads Shared Function _SanitizeDictionary(ByVal dict as Dictionary(Of String,Object)) As Dictionary(Of String,Object)
		Return SanitizeDictionary(_Fields(),dict)
	End Function
	
	''' <summary>
	''' Keys absent from the dictionary leave their fields untouched, and DBNull becomes 0 or
	''' Nothing. Other values are assigned with Visual Basic's implicit conversion, so a value of an
	''' unconvertible type throws at runtime.
	''' </summary>
	Public Overrides Sub		_FromDictionary(dict As Dictionary(Of String,Object), Optional ByVal sanitize As Boolean = false)
		If sanitize Then dict = _SanitizeDictionary(dict)
		Dim obVal As Object = Nothing
		If dict.TryGetValue("valueno", obVal) Then
			If obVal Is DBNull.Value Then
				_valueno = 0
			Else
				_valueno = obVal
			End If
		End If
		If dict.TryGetValue("stockno", obVal) Then
			If obVal Is DBNull.Value Then
				_stockno =  Nothing
			Else
				_stockno = obVal
			End If
		End If
		If dict.TryGetValue("featureno", obVal) Then
			If obVal Is DBNull.Value Then
				_featureno =  Nothing
			Else
				_featureno = obVal
			End If
		End If
		If dict.TryGetValue("feature_value", obVal) Then
			If obVal Is DBNull.Value Then
				_feature_value = Nothing
			Else
				_feature_value = obVal
			End If
		End If
		If dict.TryGetValue("orderer", obVal) Then
			If obVal Is DBNull.Value Then
				_orderer = 0
			Else
				_orderer = obVal
			End If
		End If
	End Sub
	
	''' <summary>
	''' Holds only the five column values, not the cached Stock or Feature. Empty nullable keys
	''' appear as Nothing.
	''' </summary>
	Public Overrides Function		_ToDictionary() As Dictionary(Of String,Object)
		Dim dict = new Dictionary(Of String,Object)(5)
		dict.Add("valueno", _valueno)
		dict.Add("stockno", _stockno)
		dict.Add("featureno", _featureno)
		dict.Add("feature_value", _feature_value)
		dict.Add("orderer", _orderer)
		Return dict
	End Function
	
	''' <summary>
	''' colidx maps column names to reader ordinals, and columns missing from it keep their current
	''' field values. GetInt32 and GetString need the column types to match, or the reader throws.
	''' </summary>
	Public Overrides Sub		_FromSQLReader(reader As idatareader,colidx As Dictionary(Of String,Integer))
		Dim ind As Integer = 0
		If colidx.TryGetValue("valueno", ind) Then
			If reader.IsDBNull(ind) Then
				_valueno = 0
			Else
				_valueno = reader.GetInt32(ind)
			End If
		End If
		If colidx.TryGetValue("stockno", ind) Then
			If reader.IsDBNull(ind) Then
				_stockno =  Nothing
			Else
				_stockno = CType(reader.GetInt32(ind), nullable(Of Integer))
			End If
		End If
		If colidx.TryGetValue("featureno", ind) Then
			If reader.IsDBNull(ind) Then
				_featureno =  Nothing
			Else
				_featureno = CType(reader.GetInt32(ind), nullable(Of Integer))
			End If
		End If
		If colidx.TryGetValue("feature_value", ind) Then
			If reader.IsDBNull(ind) Then
				_feature_value = Nothing
			Else
				_feature_value = reader.GetString(ind)
			End If
		End If
		If colidx.TryGetValue("orderer", ind) Then
			If reader.IsDBNull(ind) Then
				_orderer = 0
			Else
				_orderer = reader.GetInt32(ind)
			End If
		End If
    End Sub
	
End Class
End Namespace
