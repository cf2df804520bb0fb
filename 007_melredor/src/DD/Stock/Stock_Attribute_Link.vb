' Maps one row of the STOCK_ATTRIBUTE_LINK table to an object that ties a stock record to an
' attribute and, optionally, to an attribute value, along with two flags and a free-text value.
' Property setters pass each new value through the base PropertyModify hook, write the backing
' field only when the value differs, and then raise PropertyHasChanged. Each of the three foreign
' keys has a related object that is fetched lazily through the _ddx context with Load or
' LoadCached and dropped whenever its key changes. Bulk loading and export go through
' _FromDictionary, _ToDictionary and _FromSQLReader, which write backing fields directly and
' bypass the setters.
Imports melredor.Utilities
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

Namespace DD.Stock
<DataContract()> _
<Serializable()> _
Public Class Stock_Attribute_Link
	Inherits DDbase
    ''' <summary>
    ''' Table and key metadata for the base class; all three are excluded from data-contract
    ''' serialization so they never appear in payloads.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table As String
        Get
            Return "STOCK_ATTRIBUTE_LINK"
        End Get
    End Property
    ''' <summary>
    ''' Writing the key goes through the stock_attribute_link_no setter, so it raises change
    ''' notification; a value that cannot convert to Int32 throws here.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides Property __primarykey As Object
        Get
            Return stock_attribute_link_no
        End Get
        Set(value As Object)
            stock_attribute_link_no = CType(value, Int32)
        End Set
    End Property
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "stock_attribute_link_no"
        End Get
    End Property
	Dim _stock_attribute_link_no As Int32
	
	''' <summary>
	''' Plain string form of the key, e.g. 42 gives "42".
	''' </summary>
	Public ReadOnly Property stock_attribute_link_no_NiceID As String
		Get
			Return stock_attribute_link_no.ToString()
		End Get
	End Property

	<DataMember()> _
	Public Overridable Property stock_attribute_link_no() As Int32
		Get
			Return _stock_attribute_link_no
		End Get
		Set(value As Int32)
            ' hc ("has changed") gates both the field write and the notification, so assigning the
            ' current value is a no-op.
            Dim hc As Boolean = False
			' PropertyModify can replace the incoming value, and the comparison below uses that
			' returned value, not the caller's original.
			value = PropertyModify("stock_attribute_link_no", value)
			If _stock_attribute_link_no <> value Then
				hc = True
			End If
			If hc Then
				_stock_attribute_link_no = value
                PropertyHasChanged("stock_attribute_link_no")
			End If
		End Set
	End Property
	''' <summary>
	''' Key and related object are paired: the object is a cache for the key and is reset to Nothing
	''' whenever the key changes.
	''' </summary>
	Dim _stockno As Nullable(Of Int32)
	Dim _Stock As melredor.Stock.Stmaster = Nothing
	<DataMember()> _
	Public Overridable Property stockno() As Nullable(Of Int32)
		Get
			Return _stockno
		End Get
		Set(value As Nullable(Of Int32))
            Dim hc As Boolean = False
            Dim shadowprop As Object
			' A zero key is treated as "no stock", so assigning 0 stores an empty Nullable rather
			' than 0.
			If value = 0 Then
				value = CType(Nothing,Nullable(Of int32))
			End If
			shadowprop = PropertyModify("stockno", value)
			value = CType(shadowprop, Nullable(Of Int32))
			' With a null new value, a change is recorded only if a key was stored before;
			' otherwise Equals covers the null-to-value and value-to-value cases.
			If Not value.HasValue Then
				If _stockno.HasValue Then
					hc = True
				End If
			ElseIf Not value.Equals(_stockno) Then
				hc = True
			End If
			If hc Then
				' The existence query runs only with a context present, a non-null key, the
				' context not mid-load and __checkForeignExists set; if any of these fails, an
				' unknown key is accepted without a database check.
				If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
					If Not _ddx.Exists(Of melredor.Stock.Stmaster)(value) Then
						Throw New DatabaseNotFoundException(String.Format("STMASTER #{0} Does Not Exist In Database [Stock_Attribute_Link]", value))
					End If
				End If
				' Dropping the cached Stock forces the next access to reload the row matching the
				' new key.
				_Stock = Nothing
				_stockno = value
                PropertyHasChanged("stockno")
			End If
		End Set
	End Property
	<System.Runtime.Serialization.IgnoreDataMember()> _
	<System.ComponentModel.Browsable(True)> _
	<JsonIgnore()> _
	Public Overridable ReadOnly Property Stock As melredor.Stock.Stmaster
		Get
			' A null key short-circuits to Nothing before any load is tried.
			If Not _stockno.HasValue Then Return Nothing
			If _Stock is nothing then
				' With auto-load on but no context, loadStock returns without loading, so this
				' getter then returns Nothing instead of throwing.
				If __AutoLoad
					loadStock(false)
				Else
					Throw New Exception("Attempted to access Stock before calling loadStock [STMASTER]")
				End If
			End If
			Return _Stock
		End Get
	End Property
	
	''' <summary>
	''' Returns Nothing rather than an empty string when no stock is linked.
	''' </summary>
	Public ReadOnly Property stockno_NiceID As String
		Get
			If Not stockno.HasValue Then Return Nothing
			Return stockno.ToString()
		End Get
	End Property

	''' <summary>
	''' Reports only whether an object is cached; it never triggers a load.
	''' </summary>
	public function isloadedStock() As Boolean
        If _Stock Is Nothing Then Return False
        Return True
	End function
	
    Public Sub unloadStock()
        _Stock = Nothing
    End Sub
	
	''' <summary>
	''' Pass reload True to refetch even when a matching object is cached; cached True asks the
	''' context's LoadCached instead of Load.
	''' </summary>
	Sub loadStock(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim ddxlocal As MelreDorContext = _ddx
		' A missing context is silent under auto-load and an error otherwise, matching the Stock
		' getter's behaviour.
		If ddxlocal Is Nothing Then
			If __AutoLoad
				Return
			Else
				Throw New Exception("_ddx DataContext not set - loadStock")	
			End If
			
		End If
		If Not _stockno.HasValue then
			_Stock = Nothing
			Return
		End If
		' A cached object is reused only when its primary key still matches _stockno; a mismatch
		' falls through to a fresh load.
		If Not _Stock Is Nothing AndAlso Not reload then
			If _Stock is Nothing OrElse _Stock.__primarykey <> _stockno Then
				' If _Stock is Nothing, you now need to reload.
			Else
				Return
			End If
		End If
		If cached then
			_Stock = ddxlocal.LoadCached(Of melredor.Stock.Stmaster)(_stockno)
		Else
			_Stock = ddxlocal.Load(Of melredor.Stock.Stmaster)(_stockno)
		End If
		
	End Sub
	''' <summary>
	''' Sets the related object and keeps stockno in step with it; unlike the stockno setter, it
	''' skips PropertyModify, the zero rule and the existence check.
	''' </summary>
	Sub setStock(ob As melredor.Stock.Stmaster)
		Dim hc As Boolean
		' Reading Stock here may auto-load or throw, but only when an object is already cached, so
		' normally the cached reference is compared as is.
		If isloadedStock() Then
			If Not Stock Is ob Then hc = True
		Else
			hc = True
		End If
		_Stock = ob
		' Clearing the object also clears the key; notification is skipped only when hc stayed
		' False.
		If ob Is Nothing Then
			_stockno = New Nullable(Of Int32)
			If Not hc then Return
		Else
			' When the key already equals the new object's key, the reference is swapped without
			' notification, e.g. key 7 and a freshly loaded row 7.
			If _stockno.HasValue AndAlso _stockno = ob.__primarykey Then
				Return
			Else
				_stockno = Convert.ToInt32(ob.__primarykey)
				hc = True
			End If
		End If
        PropertyHasChanged("stockno")
	End Sub
	''' <summary>
	''' Attribute link, handled in the same way as stockno: 0 means none, PropertyModify is applied,
	''' existence is checked, and the cached object is reset on change.
	''' </summary>
	Dim _stock_attribute_no As Nullable(Of Int32)
	Dim _Stock_Attribute_ As melredor.Stock.Stock_Attribute = Nothing
	<DataMember()> _
	Public Overridable Property stock_attribute_no() As Nullable(Of Int32)
		Get
			Return _stock_attribute_no
		End Get
		Set(value As Nullable(Of Int32))
            Dim hc As Boolean = False
            Dim shadowprop As Object
			If value = 0 Then
				value = CType(Nothing,Nullable(Of int32))
			End If
			shadowprop = PropertyModify("stock_attribute_no", value)
			value = CType(shadowprop, Nullable(Of Int32))
			If Not value.HasValue Then
				If _stock_attribute_no.HasValue Then
					hc = True
				End If
			ElseIf Not value.Equals(_stock_attribute_no) Then
				hc = True
			End If
			If hc Then
				' Same existence-check gate as for stockno, here against STOCK_ATTRIBUTE.
				If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
					If Not _ddx.Exists(Of melredor.Stock.Stock_Attribute)(value) Then
						Throw New DatabaseNotFoundException(String.Format("STOCK_ATTRIBUTE #{0} Does Not Exist In Database [Stock_Attribute_Link]", value))
					End If
				End If
				_Stock_Attribute_ = Nothing
				_stock_attribute_no = value
                PropertyHasChanged("stock_attribute_no")
			End If
		End Set
	End Property
	<JsonIgnore()> _
	<System.Runtime.Serialization.IgnoreDataMember()> _
	<System.ComponentModel.Browsable(True)> _
	Public Overridable ReadOnly Property Stock_Attribute_ As melredor.Stock.Stock_Attribute
		Get
			' Same lazy-load contract as Stock: null key gives Nothing, otherwise auto-load or
			' throw.
			If Not _stock_attribute_no.HasValue Then Return Nothing
			If _Stock_Attribute_ is nothing then
				If __AutoLoad
					loadStock_Attribute_(false)
				Else
					Throw New Exception("Attempted to access Stock_Attribute_ before calling loadStock_Attribute_ [STOCK_ATTRIBUTE]")
				End If
			End If
			Return _Stock_Attribute_
		End Get
	End Property
	
	Public ReadOnly Property stock_attribute_no_NiceID As String
		Get
			If Not stock_attribute_no.HasValue Then Return Nothing
			Return stock_attribute_no.ToString()
		End Get
	End Property

	public function isloadedStock_Attribute_() As Boolean
        If _Stock_Attribute_ Is Nothing Then Return False
        Return True
	End function
	
    Public Sub unloadStock_Attribute_()
        _Stock_Attribute_ = Nothing
    End Sub
	
	''' <summary>
	''' Same load rules as loadStock, applied to the attribute key and its cached object.
	''' </summary>
	Sub loadStock_Attribute_(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim ddxlocal As MelreDorContext = _ddx
		If ddxlocal Is Nothing Then
			If __AutoLoad
				Return
			Else
				Throw New Exception("_ddx DataContext not set - loadStock_Attribute_")	
			End If
			
		End If
		If Not _stock_attribute_no.HasValue then
			_Stock_Attribute_ = Nothing
			Return
		End If
		If Not _Stock_Attribute_ Is Nothing AndAlso Not reload then
			If _Stock_Attribute_ is Nothing OrElse _Stock_Attribute_.__primarykey <> _stock_attribute_no Then
				' If _Stock_Attribute_ is Nothing, you now need to reload.
			Else
				Return
			End If
		End If
		If cached then
			_Stock_Attribute_ = ddxlocal.LoadCached(Of melredor.Stock.Stock_Attribute)(_stock_attribute_no)
		Else
			_Stock_Attribute_ = ddxlocal.Load(Of melredor.Stock.Stock_Attribute)(_stock_attribute_no)
		End If
		
	End Sub
	''' <summary>
	''' Same sync rules as setStock: the key follows the object's primary key with no hook or
	''' existence check.
	''' </summary>
	Sub setStock_Attribute_(ob As melredor.Stock.Stock_Attribute)
		Dim hc As Boolean
		If isloadedStock_Attribute_() Then
			If Not Stock_Attribute_ Is ob Then hc = True
		Else
			hc = True
		End If
		_Stock_Attribute_ = ob
		If ob Is Nothing Then
			_stock_attribute_no = New Nullable(Of Int32)
			If Not hc then Return
		Else
			If _stock_attribute_no.HasValue AndAlso _stock_attribute_no = ob.__primarykey Then
				Return
			Else
				_stock_attribute_no = Convert.ToInt32(ob.__primarykey)
				hc = True
			End If
		End If
        PropertyHasChanged("stock_attribute_no")
	End Sub
	''' <summary>
	''' Plain flag with no foreign key; only the PropertyModify and change-gate logic applies.
	''' </summary>
	Dim _is_attribute As Boolean
	
	<DataMember()> _
	Public Overridable Property is_attribute() As Boolean
		Get
			Return _is_attribute
		End Get
		Set(value As Boolean)
            Dim hc As Boolean = False
			' PropertyModify returns Object, which is converted back to Boolean on assignment.
			value = PropertyModify("is_attribute", value)
			If _is_attribute <> value Then
				hc = True
			End If
			If hc Then
				_is_attribute = value
                PropertyHasChanged("is_attribute")
			End If
		End Set
	End Property
	Dim _is_feature As Boolean
	
	<DataMember()> _
	Public Overridable Property is_feature() As Boolean
		Get
			Return _is_feature
		End Get
		Set(value As Boolean)
            Dim hc As Boolean = False
			value = PropertyModify("is_feature", value)
			If _is_feature <> value Then
				hc = True
			End If
			If hc Then
				_is_feature = value
                PropertyHasChanged("is_feature")
			End If
		End Set
	End Property
	Dim _atr_value As String
	
	<DataMember()> _
	Public Overridable Property atr_value() As String
		Get
			Return _atr_value
		End Get
		Set(value As String)
            Dim hc As Boolean = False
			' Values longer than 255 characters are cut to the first 255, e.g. a 300-character
			' string keeps its first 255.
			If Not value is Nothing andalso value.Length > 255  then
				value = value.Substring(0,255)
				' Truncation forces hc True, so notification fires even if the truncated text
				' equals the stored value.
				hc = True
			End If
			value = PropertyModify("atr_value", value)
			' Null and non-null are compared separately because Equals cannot be called on
			' Nothing.
			If value Is Nothing Then
				If _atr_value IsNot Nothing Then
					hc = True
				End If
			Else
				If Not value.Equals(_atr_value) Then
					hc = True
				End If
			End If
			If hc Then
				_atr_value = value
                PropertyHasChanged("atr_value")
			End If
		End Set
	End Property
	''' <summary>
	''' Optional link to a specific attribute value; 0 is stored as none, and the key follows the
	''' same change, check and cache rules as the other keys.
	''' </summary>
	Dim _stock_attribute_value_no As Nullable(Of Int32)
	Dim _Stock_Attribute_Value_ As melredor.Stock.Stock_Attribute_Value = Nothing
	<DataMember()> _
	Public Overridable Property stock_attribute_value_no() As Nullable(Of Int32)
		Get
			Return _stock_attribute_value_no
		End Get
		Set(value As Nullable(Of Int32))
            Dim hc As Boolean = False
            Dim shadowprop As Object
			If value = 0 Then
				value = CType(Nothing,Nullable(Of int32))
			End If
			shadowprop = PropertyModify("stock_attribute_value_no", value)
			value = CType(shadowprop, Nullable(Of Int32))
			If Not value.HasValue Then
				If _stock_attribute_value_no.HasValue Then
					hc = True
				End If
			ElseIf Not value.Equals(_stock_attribute_value_no) Then
				hc = True
			End If
			If hc Then
				' Existence check against STOCK_ATTRIBUTE_VALUE, under the same four conditions as
				' the other keys.
				If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
					If Not _ddx.Exists(Of melredor.Stock.Stock_Attribute_Value)(value) Then
						Throw New DatabaseNotFoundException(String.Format("STOCK_ATTRIBUTE_VALUE #{0} Does Not Exist In Database [Stock_Attribute_Link]", value))
					End If
				End If
				_Stock_Attribute_Value_ = Nothing
				_stock_attribute_value_no = value
                PropertyHasChanged("stock_attribute_value_no")
			End If
		End Set
	End Property
	<JsonIgnore()> _
	<System.ComponentModel.Browsable(True)> _
	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public Overridable ReadOnly Property Stock_Attribute_Value_ As melredor.Stock.Stock_Attribute_Value
		Get
			' Null key gives Nothing; otherwise auto-load or throw, as with the other related
			' objects.
			If Not _stock_attribute_value_no.HasValue Then Return Nothing
			If _Stock_Attribute_Value_ is nothing then
				If __AutoLoad
					loadStock_Attribute_Value_(false)
				Else
					Throw New Exception("Attempted to access Stock_Attribute_Value_ before calling loadStock_Attribute_Value_ [STOCK_ATTRIBUTE_VALUE]")
				End If
			End If
			Return _Stock_Attribute_Value_
		End Get
	End Property
	
	Public ReadOnly Property stock_attribute_value_no_NiceID As String
		Get
			If Not stock_attribute_value_no.HasValue Then Return Nothing
			Return stock_attribute_value_no.ToString()
		End Get
	End Property

	public function isloadedStock_Attribute_Value_() As Boolean
        If _Stock_Attribute_Value_ Is Nothing Then Return False
        Return True
	End function
	
    Public Sub unloadStock_Attribute_Value_()
        _Stock_Attribute_Value_ = Nothing
    End Sub
	
	''' <summary>
	''' Same load rules as the other load methods, for the attribute-value key.
	''' </summary>
	Sub loadStock_Attribute_Value_(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim ddxlocal As MelreDorContext = _ddx
		If ddxlocal Is Nothing Then
			If __AutoLoad
				Return
			Else
				Throw New Exception("_ddx DataContext not set - loadStock_Attribute_Value_")	
			End If
			
		End If
		If Not _stock_attribute_value_no.HasValue then
			_Stock_Attribute_Value_ = Nothing
			Return
		End If
		If Not _Stock_Attribute_Value_ Is Nothing AndAlso Not reload then
			If _Stock_Attribute_Value_ is Nothing OrElse _Stock_Attribute_Value_.__primarykey <> _stock_attribute_value_no Then
				' If _Stock_Attribute_Value_ is Nothing, you now need to reload.
			Else
				Return
			End If
		End If
		If cached then
			_Stock_Attribute_Value_ = ddxlocal.LoadCached(Of melredor.Stock.Stock_Attribute_Value)(_stock_attribute_value_no)
		Else
			_Stock_Attribute_Value_ = ddxlocal.Load(Of melredor.Stock.Stock_Attribute_Value)(_stock_attribute_value_no)
		End If
		
	End Sub
	''' <summary>
	''' Keeps stock_attribute_value_no in step with the assigned object, bypassing PropertyModify
	''' and the existence check.
	''' </summary>
	Sub setStock_Attribute_Value_(ob As melredor.Stock.Stock_Attribute_Value)
		Dim hc As Boolean
		If isloadedStock_Attribute_Value_() Then
			If Not Stock_Attribute_Value_ Is ob Then hc = True
		Else
			hc = True
		End If
		_Stock_Attribute_Value_ = ob
		If ob Is Nothing Then
			_stock_attribute_value_no = New Nullable(Of Int32)
			If Not hc then Return
		Else
			If _stock_attribute_value_no.HasValue AndAlso _stock_attribute_value_no = ob.__primarykey Then
				Return
			Else
				_stock_attribute_value_no = Convert.ToInt32(ob.__primarykey)
				hc = True
			End If
		End If
        PropertyHasChanged("stock_attribute_value_no")
	End Sub
''' <summary>
''' Filters an incoming dictionary against the name-to-type map from _Fields before it is applied.
''' </summary>
Public Overloads Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
    Return DDbase.SanitizeDictionary(_Fields(), dict)
End Function
''' <summary>
''' The map lists every column plus the three related-object names, each typed as the nullable key
''' it stands for.
''' </summary>
Private Overloads Shared Function _Fields() As Dictionary(Of String, Type)
    Dim d as New Dictionary(Of String, Type)(7)
	d("stock_attribute_link_no") = GetType(Int32)
	d("stockno") = GetType(Nullable(Of Int32))
	d("Stock") = GetType(Nullable(Of Int32))
	d("stock_attribute_no") = GetType(Nullable(Of Int32))
	d("Stock_Attribute_") = GetType(Nullable(Of Int32))
	d("is_attribute") = GetType(Boolean)
	d("is_feature") = GetType(Boolean)
	d("atr_value") = GetType(String)
	d("stock_attribute_value_no") = GetType(Nullable(Of Int32))
	d("Stock_Attribute_Value_") = GetType(Nullable(Of Int32))
return d
End Function
''' <summary>
''' Writes backing fields straight from the dictionary, so no PropertyModify, notification,
''' truncation or existence check runs, and cached related objects are left untouched.
''' </summary>
Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
    If sanitize Then dict = _SanitizeDictionary(dict)
    Dim obTemp As Object = Nothing
    ' A missing key leaves the field unchanged; DBNull resets it to 0, False or Nothing according
    ' to its type.
    If dict.TryGetValue("stock_attribute_link_no", obTemp) Then
        If obTemp Is DBNull.Value Then
            _stock_attribute_link_no = 0
        Else
            _stock_attribute_link_no = CType(obTemp, Int32)
        End If
    End If
    ' Unlike the setter, a 0 here is kept as 0, not turned into an empty key.
    If dict.TryGetValue("stockno", obTemp) Then
		Dim shadowprop As Object
        If obTemp Is DBNull.Value Then
            _stockno = CType(Nothing,Nullable(Of int32))
        Else
		shadowprop = obTemp
			_stockno = CType(shadowprop, Nullable(Of Int32))
		End If
    End If
    If dict.TryGetValue("stock_attribute_no", obTemp) Then
		Dim shadowprop As Object
        If obTemp Is DBNull.Value Then
            _stock_attribute_no = CType(Nothing,Nullable(Of int32))
        Else
		shadowprop = obTemp
			_stock_attribute_no = CType(shadowprop, Nullable(Of Int32))
		End If
    End If
    If dict.TryGetValue("is_attribute", obTemp) Then
        If obTemp Is DBNull.Value Then
            _is_attribute = False
        Else
        Dim shadowprop As Object
        shadowprop = obTemp
			_is_attribute = CType(shadowprop, Boolean)
		End If
    End If
    If dict.TryGetValue("is_feature", obTemp) Then
        If obTemp Is DBNull.Value Then
            _is_feature = False
        Else
        Dim shadowprop As Object
        shadowprop = obTemp
			_is_feature = CType(shadowprop, Boolean)
		End If
    End If
    ' No 255-character truncation is applied on this path.
    If dict.TryGetValue("atr_value", obTemp) Then
        If obTemp Is DBNull.Value Then
            _atr_value = Nothing
        Else
        Dim shadowprop As Object
        shadowprop = obTemp
			_atr_value = CType(shadowprop, String)
		End If
    End If
    If dict.TryGetValue("stock_attribute_value_no", obTemp) Then
		Dim shadowprop As Object
        If obTemp Is DBNull.Value Then
            _stock_attribute_value_no = CType(Nothing,Nullable(Of int32))
        Else
		shadowprop = obTemp
			_stock_attribute_value_no = CType(shadowprop, Nullable(Of Int32))
		End If
    End If
End Sub
''' <summary>
''' Only the seven column fields are exported; related objects are left out.
''' </summary>
Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
    Dim dict As New Dictionary(Of String, Object)(7)
        dict("stock_attribute_link_no") = _stock_attribute_link_no
        ' An empty Nullable boxes to Nothing, so unset keys appear as Nothing entries.
        dict("stockno") = _stockno
        dict("stock_attribute_no") = _stock_attribute_no
        dict("is_attribute") = _is_attribute
        dict("is_feature") = _is_feature
        dict("atr_value") = _atr_value
        dict("stock_attribute_value_no") = _stock_attribute_value_no
    Return dict
End Function
''' <summary>
''' colidx maps column names to reader ordinals; columns missing from the map are skipped and their
''' fields keep their current values.
''' </summary>
Public Overrides Sub _FromSQLReader(reader as IDataReader, colidx As Dictionary(Of String, Integer))
    Dim i as Integer = 0
    If colidx.TryGetValue("stock_attribute_link_no", i) Then
        If reader.IsDBNull(i) Then 
            ' Assigning Nothing to an Int32 field stores 0.
            _stock_attribute_link_no = Nothing
        Else
            _stock_attribute_link_no = reader.GetInt32(i)
        End If
    End If
    If colidx.TryGetValue("stockno", i) Then
        If reader.IsDBNull(i) Then
            _stockno = Nothing
        Else
            _stockno = reader.GetInt32(i)
        End If
    End If
    If colidx.TryGetValue("stock_attribute_no", i) Then
        If reader.IsDBNull(i) Then
            _stock_attribute_no = Nothing
        Else
            _stock_attribute_no = reader.GetInt32(i)
        End If
    End If
    If colidx.TryGetValue("is_attribute", i) Then
        If reader.IsDBNull(i) Then 
            ' Nothing assigned to a Boolean field stores False, so a NULL flag reads as False.
            _is_attribute = Nothing
        Else
            _is_attribute = reader.GetBoolean(i)
        End If
    End If
    If colidx.TryGetValue("is_feature", i) Then
        If reader.IsDBNull(i) Then 
            _is_feature = Nothing
        Else
            _is_feature = reader.GetBoolean(i)
        End If
    End If
    If colidx.TryGetValue("atr_value", i) Then
        If reader.IsDBNull(i) Then
            _atr_value = Nothing
        Else
            _atr_value = reader.GetString(i)
        End If
    End If
    If colidx.TryGetValue("stock_attribute_value_no", i) Then
        If reader.IsDBNull(i) Then
            _stock_attribute_value_no = Nothing
        Else
            _stock_attribute_value_no = reader.GetInt32(i)
        End If
    End If
End Sub
End Class
End Namespace
