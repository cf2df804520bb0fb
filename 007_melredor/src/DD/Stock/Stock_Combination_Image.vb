' Maps one row of the STOCK_COMBINATION_IMAGE table to an object with an integer key and two
' nullable foreign keys, one to a Stock_Combination row and one to a Stock_Image row. Each key
' setter passes the value through PropertyModify and raises PropertyHasChanged only on a real
' change. A foreign-key setter also clears the cached related object, so the next read fetches the
' row for the new key. The related objects are read through a property that auto-loads or throws
' depending on __AutoLoad, and they are managed with load, set, unload and isloaded methods.
' _FromDictionary and _FromSQLReader fill the key fields directly and skip the setters, and
' _ToDictionary reads those fields back out.
Imports System.Runtime.Serialization

Namespace DD.Stock
<DataContract(), Serializable()> _
Public Class Stock_Combination_Image
	Inherits DDbase

	Public Sub New()

	End Sub

	<IgnoreDataMember> _
	Public Overrides ReadOnly Property __table() As String
		Get
			Return "STOCK_COMBINATION_IMAGE"
		End Get
	End Property

	<IgnoreDataMember> _
	Public Overrides Property __primarykey() As Object
		Get
			Return Me.stockcomboimageno
		End Get
		Set(ByVal value As Object)
			' Assigning through __primarykey goes through the stockcomboimageno setter, so
			' PropertyModify and change notification still apply; CInt throws if the object cannot
			' convert to Integer.
			Me.stockcomboimageno = CInt(value)
		End Set
	End Property

	<IgnoreDataMember> _
	Public Overrides ReadOnly Property __pkcolname() As String
		Get
			Return "stockcomboimageno"
		End Get
	End Property

	Public ReadOnly Property stockcomboimageno_NiceID() As String
		Get
			Return Me.stockcomboimageno.ToString()
		End Get
	End Property

	Private _stockcomboimageno As Integer
	<DataMember(Name:="stockcomboimageno")> _
	Public Overridable Property stockcomboimageno() As Integer
		Get
			Return _stockcomboimageno
		End Get
		Set(ByVal value As Integer)
			Dim _xvalue As Boolean = False
			' PropertyModify may replace the value before the comparison, and only a returned
			' value that differs from the stored one is recorded, so assigning the current number
			' again raises no notification.
			value = CInt(PropertyModify("stockcomboimageno", value))
			If _stockcomboimageno <> value Then
				_xvalue = True
			End If
			If _xvalue Then
				_stockcomboimageno = value
				PropertyHasChanged("stockcomboimageno")
			End If
		End Set
	End Property
	Private _stockcombinationno As System.Nullable(Of Integer)
	<DataMember(Name:="stockcombinationno")> _
	Public Overridable Property stockcombinationno() As System.Nullable(Of Integer)
		Get
			Return _stockcombinationno
		End Get
		Set(ByVal value As System.Nullable(Of Integer))
			' A zero key means no reference and is stored as Nothing. When value is already
			' Nothing, the comparison yields Nothing and If treats it as False. Assigning 0 to an
			' empty field therefore changes nothing.
			If (value = 0) Then value = Nothing
			Dim _xvalue As Boolean = False
			value = CType(PropertyModify("stockcombinationno", value), System.Nullable(Of Integer))
			If Not (value Is Nothing) Then
				' Null to number, number to a different number, and number to null each count as a
				' change. Null to null and equal numbers do not.
				If _stockcombinationno Is Nothing OrElse Not value.Equals(_stockcombinationno) Then
					_xvalue = True
				End If
			Else
				If Not _stockcombinationno Is Nothing Then
					_xvalue = True
				End If
			End If
			If _xvalue Then
				' The existence lookup runs only when a context is attached, the new value is not
				' null, the context is not loading, and __checkForeignExists is set. Because it
				' throws before any field is written, a rejected key leaves both the old key and
				' the cached object in place.
				If Not _ddx Is Nothing AndAlso Not (value Is Nothing) AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of melredor.Stock.Stock_Combination)(value) Then
					Throw New DatabaseNotFoundException(String.Format("STOCK_COMBINATION #{0} Does Not Exist In Database [Stock_Combination_Image]", value))
				End If
				' Dropping the cached object keeps Stockcombination from returning the row that
				' belongs to the previous key.
				_Stockcombination = Nothing
				_stockcombinationno = value
				PropertyHasChanged("stockcombinationno")
			End If
		End Set
	End Property

	Private _Stockcombination As melredor.Stock.Stock_Combination = Nothing
	<Newtonsoft.Json.JsonIgnore()> _
	<IgnoreDataMember> _
	<System.ComponentModel.Browsable(True)> _
	Public Overridable ReadOnly Property Stockcombination() As melredor.Stock.Stock_Combination
		Get
			' With no key, this returns Nothing without touching the context. If nothing is
			' cached, __AutoLoad decides between loading and throwing. It can still return Nothing
			' when loadStockcombination exits early because no context is attached.
			If Not _stockcombinationno.HasValue Then Return Nothing
			If _Stockcombination Is Nothing Then
				If __AutoLoad Then
					loadStockcombination()
				Else
					Throw New Exception("Attempted to access Stockcombination before calling loadStockcombination [STOCK_COMBINATION]")
				End If
			End If
			Return _Stockcombination
		End Get
	End Property

	Public ReadOnly Property stockcombinationno_NiceID() As String
		Get
			' A missing key gives Nothing, not an empty string.
			If stockcombinationno Is Nothing Then Return Nothing
			Return CType(Me.stockcombinationno, Object).ToString
		End Get
	End Property

	''' <summary>
	''' Reports only whether an object is cached, not whether that object matches the current key.
	''' </summary>
	Public Function isloadedStockcombination() As Boolean
		If Me._Stockcombination Is Nothing Then
			Return False
		End If
		Return True
	End Function

	Public Sub unloadStockcombination()
		_Stockcombination = Nothing
	End Sub

	''' <summary>
	''' Without a context, this returns silently under __AutoLoad and throws otherwise. A missing
	''' key clears the cache. A cached object whose primary key equals the stored key is kept unless
	''' reload is True. The cached flag chooses LoadCached over Load.
	''' </summary>
	Public Sub loadStockcombination(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
		Dim ctx As MelreDorContext = _ddx
		If ctx Is Nothing Then
			If __AutoLoad Then
				Exit Sub
			End If
			Throw New Exception("_ddx DataContext not set - loadStockcombination")
		End If
		If Not _stockcombinationno.HasValue Then
			_Stockcombination = Nothing
			Exit Sub
		End If
		If Not (_Stockcombination Is Nothing) Then
			If Not reload AndAlso Not _Stockcombination Is Nothing AndAlso DirectCast(_Stockcombination, Stock_Combination).__primarykey = _stockcombinationno Then
				Exit Sub
			End If
		End If
		If cached Then
			_Stockcombination = ctx.LoadCached(Of melredor.Stock.Stock_Combination)(_stockcombinationno)
		Else
			_Stockcombination = ctx.Load(Of melredor.Stock.Stock_Combination)(_stockcombinationno)
		End If
	End Sub

	''' <summary>
	''' Stores the object and its key together, without PropertyModify or the existence check.
	''' Nothing clears the key. Notification follows the key: if the object's key equals the stored
	''' key, nothing is raised even when a different instance is passed.
	''' </summary>
	Public Sub setStockcombination(ByVal ob As melredor.Stock.Stock_Combination)
		Dim _xchanged As Boolean
		If Me.isloadedStockcombination Then
			If Not Me.Stockcombination Is ob Then
				_xchanged = True
			Else
				_xchanged = False
			End If
		Else
			_xchanged = True
		End If
		_Stockcombination = ob
		If ob Is Nothing Then
			_stockcombinationno = Nothing
		Else
			' Example: if the stored key is 5, an object with key 5 raises no notification, while
			' an object with key 7 sets the key to 7 and raises stockcombinationno.
			If Not _stockcombinationno Is Nothing AndAlso _stockcombinationno = CType(ob, Stock_Combination).__primarykey Then
				_xchanged = False
			Else
				_stockcombinationno = Convert.ToInt32(CType(ob, Stock_Combination).__primarykey)
				_xchanged = True
			End If
		End If
		If _xchanged Then
			PropertyHasChanged("stockcombinationno")
		End If
	End Sub
	Private _stockimageno As System.Nullable(Of Integer)
	<DataMember(Name:="stockimageno")> _
	Public Overridable Property stockimageno() As System.Nullable(Of Integer)
		Get
			Return _stockimageno
		End Get
		Set(ByVal value As System.Nullable(Of Integer))
			' Follows the same rules as stockcombinationno: 0 becomes Nothing, PropertyModify runs
			' first, and change is detected across null and non-null values.
			If (value = 0) Then value = Nothing
			Dim _xvalue As Boolean = False
			value = CType(PropertyModify("stockimageno", value), System.Nullable(Of Integer))
			If Not (value Is Nothing) Then
				If _stockimageno Is Nothing OrElse Not value.Equals(_stockimageno) Then
					_xvalue = True
				End If
			Else
				If Not _stockimageno Is Nothing Then
					_xvalue = True
				End If
			End If
			If _xvalue Then
				' Runs the same guarded existence check against Stock_Image rows, and it throws
				' before any state changes.
				If Not _ddx Is Nothing AndAlso Not (value Is Nothing) AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of melredor.Stock.Stock_Image)(value) Then
					Throw New DatabaseNotFoundException(String.Format("STOCK_IMAGE #{0} Does Not Exist In Database [Stock_Combination_Image]", value))
				End If
				_Stockimage = Nothing
				_stockimageno = value
				PropertyHasChanged("stockimageno")
			End If
		End Set
	End Property

	Private _Stockimage As melredor.Stock.Stock_Image = Nothing
	<Newtonsoft.Json.JsonIgnore()> _
	<IgnoreDataMember> _
	<System.ComponentModel.Browsable(True)> _
	Public Overridable ReadOnly Property Stockimage() As melredor.Stock.Stock_Image
		Get
			' Returns Nothing when there is no key. Otherwise, it loads on demand under __AutoLoad
			' or throws if the image was never loaded.
			If Not _stockimageno.HasValue Then Return Nothing
			If _Stockimage Is Nothing Then
				If __AutoLoad Then
					loadStockimage()
				Else
					Throw New Exception("Attempted to access Stockimage before calling loadStockimage [STOCK_IMAGE]")
				End If
			End If
			Return _Stockimage
		End Get
	End Property

	Public ReadOnly Property stockimageno_NiceID() As String
		Get
			If stockimageno Is Nothing Then Return Nothing
			Return CType(Me.stockimageno, Object).ToString
		End Get
	End Property

	Public Function isloadedStockimage() As Boolean
		If Me._Stockimage Is Nothing Then
			Return False
		End If
		Return True
	End Function

	Public Sub unloadStockimage()
		_Stockimage = Nothing
	End Sub

	''' <summary>
	''' Same flow as loadStockcombination: a missing context exits or throws, a missing key clears
	''' the cache, a matching cached key skips the fetch unless reload is True, and cached selects
	''' LoadCached.
	''' </summary>
	Public Sub loadStockimage(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
		Dim ctx As MelreDorContext = _ddx
		If ctx Is Nothing Then
			If __AutoLoad Then
				Exit Sub
			End If
			Throw New Exception("_ddx DataContext not set - loadStockimage")
		End If
		If Not _stockimageno.HasValue Then
			_Stockimage = Nothing
			Exit Sub
		End If
		If Not (_Stockimage Is Nothing) Then
			If Not reload AndAlso Not _Stockimage Is Nothing AndAlso DirectCast(_Stockimage, Stock_Image).__primarykey = _stockimageno Then
				Exit Sub
			End If
		End If
		If cached Then
			_Stockimage = ctx.LoadCached(Of melredor.Stock.Stock_Image)(_stockimageno)
		Else
			_Stockimage = ctx.Load(Of melredor.Stock.Stock_Image)(_stockimageno)
		End If
	End Sub

	''' <summary>
	''' Keeps _Stockimage and _stockimageno in step. A notification for stockimageno is raised only
	''' when the stored key actually differs from ob's key, or when ob is Nothing and an object was
	''' cached or none was loaded.
	''' </summary>
	Public Sub setStockimage(ByVal ob As melredor.Stock.Stock_Image)
		Dim _xchanged As Boolean
		If Me.isloadedStockimage Then
			If Not Me.Stockimage Is ob Then
				_xchanged = True
			Else
				_xchanged = False
			End If
		Else
			_xchanged = True
		End If
		_Stockimage = ob
		If ob Is Nothing Then
			_stockimageno = Nothing
		Else
			If Not _stockimageno Is Nothing AndAlso _stockimageno = CType(ob, Stock_Image).__primarykey Then
				_xchanged = False
			Else
				_stockimageno = Convert.ToInt32(CType(ob, Stock_Image).__primarykey)
				_xchanged = True
			End If
		End If
		If _xchanged Then
			PropertyHasChanged("stockimageno")
		End If
	End Sub

	''' <summary>
	''' The type map passed to SanitizeDictionary holds five names, including the navigation names
	''' Stockcombination and Stockimage, which are typed as nullable Integer like the key columns.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
		Dim _t As New Dictionary(Of String, Type)(3)
		_t("stockcomboimageno") = GetType(Integer)
		_t("stockcombinationno") = GetType(System.Nullable(Of Integer))
		_t("Stockcombination") = GetType(System.Nullable(Of Integer))
		_t("stockimageno") = GetType(System.Nullable(Of Integer))
		_t("Stockimage") = GetType(System.Nullable(Of Integer))
		Return _t
	End Function
	Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		Return DDbase.SanitizeDictionary(_Fields(), dict)
	End Function
	''' <summary>
	''' Writes the fields directly, so PropertyModify, notification, the existence check and cache
	''' clearing are all skipped, and 0 is not turned into Nothing. Absent keys leave fields
	''' unchanged. DBNull maps to 0 for the main key and to Nothing for the foreign keys. CType
	''' throws on a value that cannot convert.
	''' </summary>
	Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
		If sanitize Then
			dict = _SanitizeDictionary(dict)
		End If
		Dim _oval As Object = Nothing
		If dict.TryGetValue("stockcomboimageno", _oval) Then
			If _oval Is DBNull.Value Then
				_stockcomboimageno = CType(0, Integer)
			Else
				_stockcomboimageno = CType(_oval, Integer)
			End If
		End If
		If dict.TryGetValue("stockcombinationno", _oval) Then
			If _oval Is DBNull.Value Then
				_stockcombinationno = CType(Nothing, System.Nullable(Of Integer))
			Else
				_stockcombinationno = CType(_oval, System.Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("stockimageno", _oval) Then
			If _oval Is DBNull.Value Then
				_stockimageno = CType(Nothing, System.Nullable(Of Integer))
			Else
				_stockimageno = CType(_oval, System.Nullable(Of Integer))
			End If
		End If
	End Sub
	''' <summary>
	''' Only the three stored columns are written. An empty foreign key boxes to Nothing, not
	''' DBNull.
	''' </summary>
	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		Dim _t As New Dictionary(Of String, Object)(3)
		_t("stockcomboimageno") = _stockcomboimageno
		_t("stockcombinationno") = _stockcombinationno
		_t("stockimageno") = _stockimageno
		Return _t
	End Function
	''' <summary>
	''' colidx maps column names to reader ordinals, and columns missing from it are skipped.
	''' GetInt32 expects an integer column, and DBNull maps as in _FromDictionary.
	''' </summary>
	Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
		Dim idx As Integer = 0
		If colidx.TryGetValue("stockcomboimageno", idx) Then
			If reader.IsDBNull(idx) Then
				_stockcomboimageno = CType(0, Integer)
			Else
				_stockcomboimageno = reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("stockcombinationno", idx) Then
			If reader.IsDBNull(idx) Then
				_stockcombinationno = Nothing
			Else
				_stockcombinationno = reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("stockimageno", idx) Then
			If reader.IsDBNull(idx) Then
				_stockimageno = Nothing
			Else
				_stockimageno = reader.GetInt32(idx)
			End If
		End If
	End Sub
End Class
End Namespace
