' Maps one row of the STOCK_FEATURE_LINK table to a DDbase entity: an integer key, three nullable
' links (to Stmaster, Stock_Feature and Stock_Feature_Value) and a text value. Each link has a
' number property and an object property. The number's setter normalises the value, may check that
' the target row exists through the shared _ddx context, clears the cached object and reports the
' change. The object property is filled lazily by its load method, and reading it before loading
' throws unless __AutoLoad is set. _FromSQLReader and _FromDictionary fill the backing fields
' directly, and _ToDictionary writes the five columns back out.
Imports melredor.utils.stringhelpers
Imports melredor.Stock
Imports System.ComponentModel

Namespace DD.Stock

''' <summary>
''' DataContract serialization is opt-in, so only the five DataMember properties travel; the object
''' properties, NiceID strings and table metadata are left out.
''' </summary>
<System.Serializable()> <System.Runtime.Serialization.DataContractAttribute()> _
Public Class Stock_Feature_Link
Inherits DDbase
#Region "Table Control"
<System.Runtime.Serialization.IgnoreDataMember()> Public Overrides ReadOnly Property __table() As String
get
	Return "STOCK_FEATURE_LINK"
end get
End Property
#End Region

#Region "Primary Key"
''' <summary>
''' Assigning the key goes through the stockfeaturelinkno setter, so PropertyModify and change
''' reporting apply to it as well.
''' </summary>
<System.Runtime.Serialization.IgnoreDataMember()> Public Overrides Property __primarykey() As Object
	get 
		Return stockfeaturelinkno
	End get
	set(value As object)
		stockfeaturelinkno = value
	End set
End Property
''' <summary>
''' This name must match the "stockfeaturelinkno" key used in _Fields, _FromDictionary,
''' _ToDictionary and the reader column lookup.
''' </summary>
<System.Runtime.Serialization.IgnoreDataMember()> Public Overrides ReadOnly Property __pkcolname() As String
	get
		Return "stockfeaturelinkno"
	end get
End Property
#End Region

#Region "Columns"
	Private _stockfeaturelinkno As Integer
	Public ReadOnly Property stockfeaturelinkno_NiceID() As String
		get
			Return stockfeaturelinkno.ToString
		end get
    End Property
    <System.Runtime.Serialization.DataMemberAttribute()> Public Overridable Property stockfeaturelinkno() As Integer
        Get
            Return _stockfeaturelinkno
        End Get
Set(value As Integer)
' The key is compared after PropertyModify has run, and PropertyHasChanged fires only on a real
' difference. Unlike the link numbers, 0 is kept as is here.
Dim changed As Boolean = False
value = PropertyModify("stockfeaturelinkno",value)
If _stockfeaturelinkno <> value Then changed = true
If changed Then
_stockfeaturelinkno = value
PropertyHasChanged("stockfeaturelinkno")
End If 
End Set
End Property	
	''' <summary>
	''' _Stock caches the loaded Stmaster for _stockno. Every path that changes the number through
	''' the setter resets it, so a cached object never pairs with a different number.
	''' </summary>
	Private _stockno As System.Nullable(Of Integer)
	Private _Stock As Global.melredor.Stock.Stmaster = Nothing
	Public ReadOnly Property stockno_NiceID() As String
	get
	' Null gives Nothing rather than an empty string; 42 gives "42".
	if stockno is Nothing then Return Nothing
	Dim x1 As System.Nullable(Of Integer) = stockno
	Return x1.ToString
	end get
	End Property
    <System.Runtime.Serialization.DataMemberAttribute()> Public Overridable Property stockno() As System.Nullable(Of Integer)
        Get
            Return _stockno
        End Get
Set(value As System.Nullable(Of Integer))
Dim zerotonothing as System.Nullable(Of Boolean)
' On a Nullable, Nothing = 0 yields Nothing, which If treats as False. So only an actual 0 is
' turned into Nothing, and 0 and Nothing both mean "no stock".
zerotonothing = (value = 0)
If  zerotonothing then
value = Nothing
End If
Dim changed As Boolean = False
value = PropertyModify("stockno",value)
If value Is Nothing Then
If _stockno IsNot Nothing Then changed = True
Else
' Nullable.Equals compares the wrapped values, so setting 5 when 5 is already stored counts as no
' change.
If Not value.Equals(_stockno) Then changed = True
End If
If changed Then
' The existence lookup runs only with a context, a non-null value, not while loading, and
' __checkForeignExists on. Throwing here happens before any field is touched, so the old number
' and cached object survive.
If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso _ddx.Exists(Of Global.melredor.Stock.Stmaster)(value) = False then Throw new DatabaseNotFoundException(String.Format("STMASTER #{0} Does Not Exist In Database [Stock_Feature_Link]",value))
_Stock  = Nothing 
_stockno = value
PropertyHasChanged("stockno")
End If 
End Set
End Property
	<System.ComponentModel.Browsable(true)> <System.Runtime.Serialization.IgnoreDataMemberAttribute()> <Newtonsoft.Json.JsonIgnore()> Public Overridable ReadOnly Property Stock() as Global.melredor.Stock.Stmaster
	Get
		' With __AutoLoad on but no _ddx, loadStock returns silently, so this getter then returns
		' Nothing instead of throwing.
		If _stockno is Nothing Then Return Nothing
		If _Stock Is Nothing then		
			If __AutoLoad then	
				loadStock
			Else
				Throw New System.Exception("Attempted to access Stock before calling loadStock [STMASTER]")
			End If
		End If
		Return _Stock
    End Get
End Property
''' <summary>
''' Only reports whether an object is cached. It does not check that the object's key still matches
''' _stockno.
''' </summary>
Public Function isloadedStock() As Boolean
if _Stock is Nothing then Return false
Return True
End Function
Public Sub unloadStock()
	_Stock = Nothing
End Sub
''' <summary>
''' The reload argument forces a fresh fetch. The cached argument chooses context.LoadCached over
''' context.Load.
''' </summary>
Public Sub loadStock(Optional reload as Boolean = False, Optional cached as Boolean = false)
	Dim context = _ddx
	If context Is Nothing then
		' Without a context, auto-load mode quietly skips loading. Explicit callers get an
		' exception instead.
		If  __AutoLoad = True then Return
		Throw new System.Exception("_ddx DataContext not set - loadStock")
	End If
	
	if _stockno is nothing then _Stock = Nothing  : Exit Sub
	' The fetch is skipped only when reload is False and the cached object's key equals _stockno.
	' For example, with _stockno 7 and a cached key of 7 nothing happens; with a cached key of 9,
	' or with reload True, it fetches 7.
	If Not (Not reload AndAlso _Stock  IsNot Nothing  AndAlso Not (_Stock Is Nothing) AndAlso Not (CType(_Stock, Stmaster).__primarykey <> _stockno) ) Then
		if cached then
			_Stock = context.LoadCached(Of Global.melredor.Stock.Stmaster)(_stockno)
		else
			_Stock = context.Load(Of Global.melredor.Stock.Stmaster)(_stockno)
		end if
		Exit Sub
	End If
End Sub
''' <summary>
''' Sets the object and the number together, bypassing the stockno setter. There is no zero
''' conversion, no PropertyModify and no existence check.
''' </summary>
Public Sub setStock(ob as Global.melredor.Stock.Stmaster)
Dim changed As Boolean
If isloadedStock then
	' The getter is reached only when already loaded, so it cannot trigger an auto-load here.
	If not(Stock Is ob) then
		changed = True
	Else
		changed = false
	End if
Else
	changed = true
End if
_Stock  = ob
if ob Is Nothing then 
	_stockno = Nothing
Else
	' A matching key cancels the notification even when a different instance was passed. For
	' example, with _stockno 7, an object keyed 7 raises nothing, while one keyed 9 stores 9 and
	' raises "stockno".
	if not(_stockno is nothing) AndAlso _stockno = CType(ob,Stmaster).__primarykey then
		changed = false
	else
		_stockno = Convert.ToInt32(CType(ob,Stmaster).__primarykey)
		changed = true
	end if
End if
If changed Then
	PropertyHasChanged("stockno")
End if
End Sub
	''' <summary>
	''' The Stock_Feature link follows the same pattern as stockno and Stock: the cache is cleared
	''' on number change, and loading is lazy.
	''' </summary>
	Private _stockfeatureno As System.Nullable(Of Integer)
	Private _Stockfeature As Global.melredor.Stock.Stock_Feature = Nothing
	Public ReadOnly Property stockfeatureno_NiceID() As String
	get
	if stockfeatureno is Nothing then Return Nothing
	Dim x1 As System.Nullable(Of Integer) = stockfeatureno
	Return x1.ToString
	end get
	End Property
    <System.Runtime.Serialization.DataMemberAttribute()> Public Overridable Property stockfeatureno() As System.Nullable(Of Integer)
        Get
            Return _stockfeatureno
        End Get
Set(value As System.Nullable(Of Integer))
Dim zerotonothing as System.Nullable(Of Boolean)
' Same 0-to-Nothing rule as stockno; a null value leaves zerotonothing as Nothing and is
' untouched.
zerotonothing = (value = 0)
If  zerotonothing then
value = Nothing
End If
Dim changed As Boolean = False
value = PropertyModify("stockfeatureno",value)
If value Is Nothing Then
If _stockfeatureno IsNot Nothing Then changed = True
Else
If Not value.Equals(_stockfeatureno) Then changed = True
End If
If changed Then
' The existence check runs against Stock_Feature under the same four conditions; a miss throws
' before any state changes.
If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso _ddx.Exists(Of Global.melredor.Stock.Stock_Feature)(value) = False then Throw new DatabaseNotFoundException(String.Format("STOCK_FEATURE #{0} Does Not Exist In Database [Stock_Feature_Link]",value))
_Stockfeature  = Nothing 
_stockfeatureno = value
PropertyHasChanged("stockfeatureno")
End If 
End Set
End Property
	<System.ComponentModel.Browsable(true)> <System.Runtime.Serialization.IgnoreDataMemberAttribute()> <Newtonsoft.Json.JsonIgnore()> Public Overridable ReadOnly Property Stockfeature() as Global.melredor.Stock.Stock_Feature
	Get
		If _stockfeatureno is Nothing Then Return Nothing
		If _Stockfeature Is Nothing then		
			If __AutoLoad then	
				loadStockfeature
			Else
				Throw New System.Exception("Attempted to access Stockfeature before calling loadStockfeature [STOCK_FEATURE]")
			End If
		End If
		Return _Stockfeature
    End Get
End Property
Public Function isloadedStockfeature() As Boolean
if _Stockfeature is Nothing then Return false
Return True
End Function
Public Sub unloadStockfeature()
	_Stockfeature = Nothing
End Sub
''' <summary>
''' Same skip rule as loadStock: a cached Stock_Feature is reused only when reload is False and its
''' key equals _stockfeatureno.
''' </summary>
Public Sub loadStockfeature(Optional reload as Boolean = False, Optional cached as Boolean = false)
	Dim context = _ddx
	If context Is Nothing then
		If  __AutoLoad = True then Return
		Throw new System.Exception("_ddx DataContext not set - loadStockfeature")
	End If
	
	if _stockfeatureno is nothing then _Stockfeature = Nothing  : Exit Sub
	If Not (Not reload AndAlso _Stockfeature  IsNot Nothing  AndAlso Not (_Stockfeature Is Nothing) AndAlso Not (CType(_Stockfeature, Stock_Feature).__primarykey <> _stockfeatureno) ) Then
		if cached then
			_Stockfeature = context.LoadCached(Of Global.melredor.Stock.Stock_Feature)(_stockfeatureno)
		else
			_Stockfeature = context.Load(Of Global.melredor.Stock.Stock_Feature)(_stockfeatureno)
		end if
		Exit Sub
	End If
End Sub
''' <summary>
''' Passing Nothing clears both the object and the number, and reports a change if nothing was
''' cached before, even when the number was already null.
''' </summary>
Public Sub setStockfeature(ob as Global.melredor.Stock.Stock_Feature)
Dim changed As Boolean
If isloadedStockfeature then
	If not(Stockfeature Is ob) then
		changed = True
	Else
		changed = false
	End if
Else
	changed = true
End if
_Stockfeature  = ob
if ob Is Nothing then 
	_stockfeatureno = Nothing
Else
	if not(_stockfeatureno is nothing) AndAlso _stockfeatureno = CType(ob,Stock_Feature).__primarykey then
		changed = false
	else
		_stockfeatureno = Convert.ToInt32(CType(ob,Stock_Feature).__primarykey)
		changed = true
	end if
End if
If changed Then
	PropertyHasChanged("stockfeatureno")
End if
End Sub
	''' <summary>
	''' The Stock_Feature_Value link again uses the setter, lazy-load and set-method pattern, keyed
	''' by valueno.
	''' </summary>
	Private _valueno As System.Nullable(Of Integer)
	Private _Value As Global.melredor.Stock.Stock_Feature_Value = Nothing
	Public ReadOnly Property valueno_NiceID() As String
	get
	if valueno is Nothing then Return Nothing
	Dim x1 As System.Nullable(Of Integer) = valueno
	Return x1.ToString
	end get
	End Property
    <System.Runtime.Serialization.DataMemberAttribute()> Public Overridable Property valueno() As System.Nullable(Of Integer)
        Get
            Return _valueno
        End Get
Set(value As System.Nullable(Of Integer))
Dim zerotonothing as System.Nullable(Of Boolean)
zerotonothing = (value = 0)
If  zerotonothing then
value = Nothing
End If
Dim changed As Boolean = False
value = PropertyModify("valueno",value)
If value Is Nothing Then
If _valueno IsNot Nothing Then changed = True
Else
If Not value.Equals(_valueno) Then changed = True
End If
If changed Then
' A failed lookup names STOCK_FEATURE_VALUE and the value in the DatabaseNotFoundException
' message.
If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso _ddx.Exists(Of Global.melredor.Stock.Stock_Feature_Value)(value) = False then Throw new DatabaseNotFoundException(String.Format("STOCK_FEATURE_VALUE #{0} Does Not Exist In Database [Stock_Feature_Link]",value))
_Value  = Nothing 
_valueno = value
PropertyHasChanged("valueno")
End If 
End Set
End Property
	<System.ComponentModel.Browsable(true)> <System.Runtime.Serialization.IgnoreDataMemberAttribute()> <Newtonsoft.Json.JsonIgnore()> Public Overridable ReadOnly Property Value() as Global.melredor.Stock.Stock_Feature_Value
	Get
		If _valueno is Nothing Then Return Nothing
		If _Value Is Nothing then		
			If __AutoLoad then	
				loadValue
			Else
				Throw New System.Exception("Attempted to access Value before calling loadValue [STOCK_FEATURE_VALUE]")
			End If
		End If
		Return _Value
    End Get
End Property
Public Function isloadedValue() As Boolean
if _Value is Nothing then Return false
Return True
End Function
Public Sub unloadValue()
	_Value = Nothing
End Sub
Public Sub loadValue(Optional reload as Boolean = False, Optional cached as Boolean = false)
	Dim context = _ddx
	If context Is Nothing then
		If  __AutoLoad = True then Return
		Throw new System.Exception("_ddx DataContext not set - loadValue")
	End If
	
	if _valueno is nothing then _Value = Nothing  : Exit Sub
	' The Value object is refetched when its cached key differs from _valueno or reload is
	' requested.
	If Not (Not reload AndAlso _Value  IsNot Nothing  AndAlso Not (_Value Is Nothing) AndAlso Not (CType(_Value, Stock_Feature_Value).__primarykey <> _valueno) ) Then
		if cached then
			_Value = context.LoadCached(Of Global.melredor.Stock.Stock_Feature_Value)(_valueno)
		else
			_Value = context.Load(Of Global.melredor.Stock.Stock_Feature_Value)(_valueno)
		end if
		Exit Sub
	End If
End Sub
Public Sub setValue(ob as Global.melredor.Stock.Stock_Feature_Value)
Dim changed As Boolean
If isloadedValue then
	If not(Value Is ob) then
		changed = True
	Else
		changed = false
	End if
Else
	changed = true
End if
_Value  = ob
if ob Is Nothing then 
	_valueno = Nothing
Else
	' Keys are compared after the object is stored in _Value, so _Value is replaced even when no
	' notification follows.
	if not(_valueno is nothing) AndAlso _valueno = CType(ob,Stock_Feature_Value).__primarykey then
		changed = false
	else
		_valueno = Convert.ToInt32(CType(ob,Stock_Feature_Value).__primarykey)
		changed = true
	end if
End if
If changed Then
	PropertyHasChanged("valueno")
End if
End Sub
	Private _feature_value As String
	<System.Runtime.Serialization.DataMemberAttribute()> Public Overridable Property feature_value() As String
        Get
            Return _feature_value
        End Get
Set(value As String)
Dim changed As Boolean = False
' Strings longer than 512 characters are cut to their first 512, and the truncation alone marks
' the property changed. Storing a 600-character text therefore always reports a change.
if value IsNot Nothing AndAlso value.Length > 512 then
	value = value.Substring(0, 512)
	changed = true
end if
value = PropertyModify("feature_value",value)
If _feature_value Is Nothing Then
If Not value Is Nothing Then changed = True
Else
' String.Equals is ordinal and case-sensitive, so "Red" to "red" counts as a change. Clearing a
' stored string also counts, because Equals(Nothing) is False.
If Not _feature_value.Equals(value) Then changed = True
End If
If changed Then
_feature_value = value
PropertyHasChanged("feature_value")
End If 
End Set
End Property	
#End Region

#Region "Fields"
	''' <summary>
	''' The field map includes the object property names, which are typed as their Nullable(Of
	''' Integer) numbers. The capacity of 5 is only an initial size, and the dictionary grows to
	''' hold all eight entries.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, System.Type)
		Dim o As New dictionary(Of String, System.Type)( 5 ) 
		o("stockfeaturelinkno") = GetType(Integer)
		o("stockno") = GetType(System.Nullable(Of Integer))
		o("Stock") = GetType(System.Nullable(Of Integer))
		o("stockfeatureno") = GetType(System.Nullable(Of Integer))
		o("Stockfeature") = GetType(System.Nullable(Of Integer))
		o("valueno") = GetType(System.Nullable(Of Integer))
		o("Value") = GetType(System.Nullable(Of Integer))
		o("feature_value") = GetType(String)
		Return o
	End Function
#End Region

#Region "DictionaryStuff"
	''' <summary>
	''' Shared and Shadows, so it hides any base member of this name and checks input against this
	''' class's own field map.
	''' </summary>
	Public Shared Shadows Function _SanitizeDictionary(dict as dictionary(Of String, Object)) As dictionary(of String, Object)
		Return SanitizeDictionary(_Fields, dict)
	End Function
	''' <summary>
	''' Values go straight into backing fields. There is no notification, no 0-to-Nothing rule, no
	''' existence check and no cache reset, so a previously loaded object may no longer match its
	''' number. Keys missing from dict leave fields unchanged.
	''' </summary>
	Public Overrides Sub _FromDictionary(dict As dictionary(Of String, Object), Optional sanitize as Boolean = false)
		If sanitize then dict = _SanitizeDictionary(dict)
		Dim fieldvalue as Object = nothing 
		If dict.TryGetValue("stockfeaturelinkno", fieldvalue) then
			If fieldvalue Is DBNull.Value Then
				' Nothing assigned to an Integer becomes 0.
				_stockfeaturelinkno = Nothing
			Else
				_stockfeaturelinkno = CType(fieldvalue,Integer)
			End If
		End If
		If dict.TryGetValue("stockno", fieldvalue) then
			If fieldvalue Is DBNull.Value Then
				_stockno = nothing
			Else
		  		_stockno = CType(fieldvalue, System.Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("stockfeatureno", fieldvalue) then
			If fieldvalue Is DBNull.Value Then
				_stockfeatureno = nothing
			Else
		  		_stockfeatureno = CType(fieldvalue, System.Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("valueno", fieldvalue) then
			If fieldvalue Is DBNull.Value Then
				_valueno = nothing
			Else
		  		_valueno = CType(fieldvalue, System.Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("feature_value", fieldvalue) then
			If fieldvalue Is DBNull.Value Then
				_feature_value = Nothing
			Else
				_feature_value = CType(fieldvalue,String)
			End If
		End If
	End Sub
	''' <summary>
	''' Null link numbers are written as Nothing, not DBNull.Value. The object properties are not
	''' included.
	''' </summary>
	Public Overrides Function _ToDictionary() As dictionary(Of String, Object)
		Dim dict as New dictionary(Of String, Object)( 5 ) 
		dict("stockfeaturelinkno") = _stockfeaturelinkno
		dict("stockno") = _stockno
		dict("stockfeatureno") = _stockfeatureno
		dict("valueno") = _valueno
		dict("feature_value") = _feature_value
		Return dict
	End Function
#End Region

#Region "OverrideLoader"
''' <summary>
''' colidx maps column names to reader ordinals, and columns absent from it are skipped. As with
''' _FromDictionary, setters and cached objects are bypassed. GetInt32 and GetString need the column
''' to hold exactly that type.
''' </summary>
Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer) )
	Dim idx as Integer = 0
	If colidx.TryGetValue("stockfeaturelinkno", idx) then
		If reader.IsDBNull(idx) then
			' A NULL key column yields 0.
			_stockfeaturelinkno = Nothing
		Else
			_stockfeaturelinkno = reader.GetInt32(idx)
		End If
	End If
	If colidx.TryGetValue("stockno", idx) then
		If reader.IsDBNull(idx) then
			_stockno = Nothing
		Else
			_stockno = reader.GetInt32(idx)
		End If
	End If
	If colidx.TryGetValue("stockfeatureno", idx) then
		If reader.IsDBNull(idx) then
			_stockfeatureno = Nothing
		Else
			_stockfeatureno = reader.GetInt32(idx)
		End If
	End If
	If colidx.TryGetValue("valueno", idx) then
		If reader.IsDBNull(idx) then
			_valueno = Nothing
		Else
			_valueno = reader.GetInt32(idx)
		End If
	End If
	If colidx.TryGetValue("feature_value", idx) then
		If reader.IsDBNull(idx) then
			_feature_value = Nothing
		Else
			_feature_value = reader.GetString(idx)
		End If
	End If
End Sub
#End Region

#Region "AdditionalCode"

#End Region

End Class
End Namespace
