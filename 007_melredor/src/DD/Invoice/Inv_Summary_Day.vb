' Holds one row of the INV_SUMMARY_DAY table: a date split into year, month and day, plus
' quantity, turnover and profit, optionally tied to a stock item and a warehouse. Each setter
' passes its value through PropertyModify, stores it only when it differs, then calls
' PropertyHasChanged. The decimal setters first clamp to precision/scale bounds unless the data
' context is loading. Each of the two foreign keys pairs a nullable number with a lazily loaded
' object, kept in step by the setters, the load/unload/set methods and the Stock and Warehouse
' getters. Rows come in through _FromDictionary or _FromSQLReader, which write fields directly,
' and go out through _ToDictionary.
Imports System.Runtime.Serialization
Imports melredor.Stock

Namespace DD.Invoice
<DataContract()> <Serializable()> _
Public Class Inv_Summary_Day
	Inherits DDbase

	<IgnoreDataMember()> _
	Public Overrides ReadOnly Property __table() As String
		Get
			Return "INV_SUMMARY_DAY"
		End Get
	End Property

	<IgnoreDataMember()> _
	Public Overrides Property __primarykey() As Object
		Get
			Return invsummaryday_no
		End Get
		Set(value As Object)
			' Assigns through the property setter rather than the field, so key changes also go
			' through PropertyModify and change notification.
			invsummaryday_no = value
		End Set
	End Property
	<IgnoreDataMember()> _
	Public Overrides ReadOnly Property __pkcolname() As String
		Get
			Return "invsummaryday_no"
		End Get
	End Property

#Region "Properties"
	Public ReadOnly Property invsummaryday_no_NiceID() As String
		Get
			Return invsummaryday_no.ToString
		End Get
	End Property
    Private _invsummaryday_no As Integer
	<DataMember()> Public Overridable Property invsummaryday_no() As Integer
		Get
			Return _invsummaryday_no
		End Get
		Set(value As Integer)
			Dim ischange As Boolean = False
			' PropertyModify's result replaces the incoming value before the comparison, so both
			' the check and the stored value use what it returns.
			value = PropertyModify("invsummaryday_no", value)
			' An equal value stores nothing and raises no PropertyHasChanged.
			If _invsummaryday_no <> value Then ischange = True
			If ischange Then

				_invsummaryday_no = value
				PropertyHasChanged("invsummaryday_no")
			End If
		End Set
	End Property

    Private _year_ As Integer
	<DataMember()> Public Overridable Property year_() As Integer
		Get
			Return _year_
		End Get
		Set(value As Integer)
			Dim ischange As Boolean = False
			value = PropertyModify("year_", value)
			If _year_ <> value Then ischange = True
			If ischange Then

				_year_ = value
				PropertyHasChanged("year_")
			End If
		End Set
	End Property

    Private _month_ As Integer
	<DataMember()> Public Overridable Property month_() As Integer
		Get
			Return _month_
		End Get
		Set(value As Integer)
			Dim ischange As Boolean = False
			value = PropertyModify("month_", value)
			If _month_ <> value Then ischange = True
			If ischange Then

				_month_ = value
				PropertyHasChanged("month_")
			End If
		End Set
	End Property

    Private _day_ As Integer
	<DataMember()> Public Overridable Property day_() As Integer
		Get
			Return _day_
		End Get
		Set(value As Integer)
			Dim ischange As Boolean = False
			value = PropertyModify("day_", value)
			If _day_ <> value Then ischange = True
			If ischange Then

				_day_ = value
				PropertyHasChanged("day_")
			End If
		End Set
	End Property

    Private _datum As System.Nullable(Of DateTime)
	<DataMember()> Public Overridable Property datum() As System.Nullable(Of DateTime)
		Get
			Return _datum
		End Get
		Set(value As System.Nullable(Of DateTime))
			Dim ischange As Boolean = False
			value = PropertyModify("datum", value)
			' The nullable comparison is split. Clearing counts as a change only if a date was
			' set. Setting a date compares with Equals, so an empty old value counts as different.
			If Not value.HasValue Then
				If _datum.HasValue Then ischange = True
			ElseIf Not value.Equals(_datum) Then
				ischange = True
			End If
			If ischange Then

				_datum = value
				PropertyHasChanged("datum")
			End If
		End Set
	End Property

    Private _quantity As Decimal
	<DataMember()> Public Overridable Property quantity() As Decimal
		Get
			Return _quantity
		End Get
		Set(value As Decimal)
			Dim ischange As Boolean = False
			' Out-of-range values are clamped to the (18,4) bounds on ordinary assignment. While
			' _ddx is loading, the value passes through unclamped.
			If value > MaxValuePrecisionScale(18, 4) AndAlso
			Not (_ddx IsNot Nothing AndAlso _ddx._loading) Then
                value = MaxValuePrecisionScale(18, 4)
            End If
			If value < MinValuePrecisionScale(18, 4) AndAlso
			Not (_ddx IsNot Nothing AndAlso _ddx._loading) Then
                value = MinValuePrecisionScale(18, 4)
            End If

			value = PropertyModify("quantity", value)
			If _quantity <> value Then ischange = True
			If ischange Then

				_quantity = value
				PropertyHasChanged("quantity")
			End If
		End Set
	End Property

    Private _turnover As Decimal
	<DataMember()> Public Overridable Property turnover() As Decimal
		Get
			Return _turnover
		End Get
		Set(value As Decimal)
			Dim ischange As Boolean = False
			' Same clamping as quantity but with the (12,2) bounds; profit below repeats it.
			If value > MaxValuePrecisionScale(12, 2) AndAlso
			Not (_ddx IsNot Nothing AndAlso _ddx._loading) Then
                value = MaxValuePrecisionScale(12, 2)
            End If
			If value < MinValuePrecisionScale(12, 2) AndAlso
			Not (_ddx IsNot Nothing AndAlso _ddx._loading) Then
                value = MinValuePrecisionScale(12, 2)
            End If

			value = PropertyModify("turnover", value)
			If _turnover <> value Then ischange = True
			If ischange Then

				_turnover = value
				PropertyHasChanged("turnover")
			End If
		End Set
	End Property

    Private _profit As Decimal
	<DataMember()> Public Overridable Property profit() As Decimal
		Get
			Return _profit
		End Get
		Set(value As Decimal)
			Dim ischange As Boolean = False
			If value > MaxValuePrecisionScale(12, 2) AndAlso
			Not (_ddx IsNot Nothing AndAlso _ddx._loading) Then
                value = MaxValuePrecisionScale(12, 2)
            End If
			If value < MinValuePrecisionScale(12, 2) AndAlso
			Not (_ddx IsNot Nothing AndAlso _ddx._loading) Then
                value = MinValuePrecisionScale(12, 2)
            End If

			value = PropertyModify("profit", value)
			If _profit <> value Then ischange = True
			If ischange Then

				_profit = value
				PropertyHasChanged("profit")
			End If
		End Set
	End Property

    Private _stockno As System.Nullable(Of Integer)
	<DataMember()> Public Overridable Property stockno() As System.Nullable(Of Integer)
		Get
			Return _stockno
		End Get
		Set(value As System.Nullable(Of Integer))
            ' Zero means no reference. With a current key of 5, assigning 0 stores Nothing, counts
            ' as a change, drops the cached Stock and reports stockno changed.
            If value Is Nothing OrElse value = 0 Then
                value = Nothing
            End If
			Dim ischange As Boolean = False
			value = PropertyModify("stockno", value)
			If Not value.HasValue Then
				If _stockno.HasValue Then ischange = True
			ElseIf Not value.Equals(_stockno) Then
				ischange = True
			End If
			If ischange Then
				' The existence check runs only with a data context, a non-empty key, no load in
				' progress and __checkForeignExists on. A missing STMASTER row throws before any
				' field changes, leaving the old key and cached object intact.
				If (_ddx IsNot Nothing AndAlso value.HasValue AndAlso
					(Not _ddx._loading And __checkForeignExists) AndAlso
					Not _ddx.Exists(Of Stmaster)(value)) Then
					Throw New DatabaseNotFoundException(String.Format("STMASTER #{0} Does Not Exist In Database [Inv_Summary_Day]", value))
				End If
				' Dropping the cached object makes the next Stock access or loadStock fetch the
				' row for the new key.
				_Stock = Nothing
				_stockno = value

				PropertyHasChanged("stockno")
			End If
		End Set
	End Property

    ''' <summary>
    ''' Caches the Stmaster for _stockno; Nothing here means not loaded, not necessarily absent.
    ''' </summary>
    Private _Stock As Stmaster = Nothing
	<Newtonsoft.Json.JsonIgnore()> <System.ComponentModel.Browsable(True)> _
	<IgnoreDataMember()> Public Overridable ReadOnly Property Stock() As Stmaster
		Get
			' With no key the getter returns Nothing without loading or throwing. An unloaded
			' object is fetched via loadStock when __AutoLoad is on; otherwise access throws. With
			' autoload on but no data context, loadStock returns silently and the getter yields
			' Nothing.
			If Not _stockno.HasValue Then Return Nothing
			If _Stock Is Nothing Then
				If __AutoLoad Then
					loadStock()
				Else
					Throw New Exception("Attempted to access Stock before calling loadStock [STMASTER]")
				End If
			End If
			Return _Stock
		End Get
	End Property
	Public ReadOnly Property stockno_NiceID() As String
		Get
			If Not stockno.HasValue Then Return Nothing
			Return stockno.ToString
		End Get
	End Property
	Public Function isloadedStock() As Boolean
		If _Stock Is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadStock()
		_Stock = Nothing
	End Sub
	''' <summary>
	''' reload forces a fresh fetch; cached chooses _ddx.LoadCached over _ddx.Load.
	''' </summary>
	Public Sub loadStock(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim ddx = _ddx
		If ddx Is Nothing Then
			' Without a data context, autoload mode quietly skips loading, while an explicit call
			' throws.
			If __AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadStock")
		End If
		If Not _stockno.HasValue Then
			_Stock = Nothing
			Return
		End If
		' The fetch is skipped only when an object is loaded, reload is False and its __primarykey
		' equals the current key; otherwise it fetches again.
		If Not (_Stock Is Nothing OrElse reload) AndAlso (_Stock IsNot Nothing AndAlso _Stock.__primarykey = _stockno) Then Return

		If cached Then
			_Stock = ddx.LoadCached(Of Stmaster)(_stockno)
		Else
			_Stock = ddx.Load(Of Stmaster)(_stockno)
		End If

	End Sub
	''' <summary>
	''' Sets the object and key together by writing the fields directly, so neither PropertyModify
	''' nor the existence check in the stockno setter runs.
	''' </summary>
	Public Sub setStock(ByVal ob As Stmaster)
		Dim isdif As Boolean
		If isloadedStock() Then
			If Stock IsNot ob Then
				isdif = True
			Else
				isdif = False
			End If
		Else
			isdif = True
		End If
		_Stock = ob

		' Nothing clears the key; otherwise the key is taken from ob.__primarykey. If the existing
		' key already matches, no notification is raised even when a different instance replaces
		' the cached one, so swapping in another object with key 7 for key 7 stays silent.
		If ob Is Nothing Then
			_stockno = Nothing
		Else
			If _stockno.HasValue AndAlso _stockno = ob.__primarykey Then
				isdif = False
			Else
				' Convert.ToInt32 turns the object's key into the integer column value and throws
				' if it cannot be converted.
				_stockno = Convert.ToInt32(ob.__primarykey)
				isdif = True
			End If
		End If

		If isdif Then
			PropertyHasChanged("stockno")
		End If
	End Sub


    ''' <summary>
    ''' warehouseno and Warehouse follow the same rules as stockno and Stock: 0 becomes Nothing,
    ''' STOCK_WAREHOUSE existence is checked outside loading, and a key change drops the cached
    ''' object.
    ''' </summary>
    Private _warehouseno As System.Nullable(Of Integer)
	<DataMember()> Public Overridable Property warehouseno() As System.Nullable(Of Integer)
		Get
			Return _warehouseno
		End Get
		Set(value As System.Nullable(Of Integer))
            If value Is Nothing OrElse value = 0 Then
                value = Nothing
            End If
			Dim ischange As Boolean = False
			value = PropertyModify("warehouseno", value)
			If Not value.HasValue Then
				If _warehouseno.HasValue Then ischange = True
			ElseIf Not value.Equals(_warehouseno) Then
				ischange = True
			End If
			If ischange Then
				If (_ddx IsNot Nothing AndAlso value.HasValue AndAlso
					(Not _ddx._loading And __checkForeignExists) AndAlso
					Not _ddx.Exists(Of Stock_Warehouse)(value)) Then
					Throw New DatabaseNotFoundException(String.Format("STOCK_WAREHOUSE #{0} Does Not Exist In Database [Inv_Summary_Day]", value))
				End If
				_Warehouse = Nothing
				_warehouseno = value

				PropertyHasChanged("warehouseno")
			End If
		End Set
	End Property

    Private _Warehouse As Stock_Warehouse = Nothing
	<IgnoreDataMember()> <Newtonsoft.Json.JsonIgnore()> <System.ComponentModel.Browsable(True)> _
	Public Overridable ReadOnly Property Warehouse() As Stock_Warehouse
		Get
			If Not _warehouseno.HasValue Then Return Nothing
			If _Warehouse Is Nothing Then
				If __AutoLoad Then
					loadWarehouse()
				Else
					Throw New Exception("Attempted to access Warehouse before calling loadWarehouse [STOCK_WAREHOUSE]")
				End If
			End If
			Return _Warehouse
		End Get
	End Property
	Public ReadOnly Property warehouseno_NiceID() As String
		Get
			If Not warehouseno.HasValue Then Return Nothing
			Return warehouseno.ToString
		End Get
	End Property
	Public Function isloadedWarehouse() As Boolean
		If _Warehouse Is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadWarehouse()
		_Warehouse = Nothing
	End Sub
	''' <summary>
	''' Same early-return and fetch rules as loadStock, applied to the warehouse pair.
	''' </summary>
	Public Sub loadWarehouse(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim ddx = _ddx
		If ddx Is Nothing Then
			If __AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadWarehouse")
		End If
		If Not _warehouseno.HasValue Then
			_Warehouse = Nothing
			Return
		End If
		If Not (_Warehouse Is Nothing OrElse reload) AndAlso (_Warehouse IsNot Nothing AndAlso _Warehouse.__primarykey = _warehouseno) Then Return

		If cached Then
			_Warehouse = ddx.LoadCached(Of Stock_Warehouse)(_warehouseno)
		Else
			_Warehouse = ddx.Load(Of Stock_Warehouse)(_warehouseno)
		End If

	End Sub
	''' <summary>
	''' Mirrors setStock: writes the object and key directly and notifies only when the key actually
	''' changes or the object is cleared.
	''' </summary>
	Public Sub setWarehouse(ByVal ob As Stock_Warehouse)
		Dim isdif As Boolean
		If isloadedWarehouse() Then
			If Warehouse IsNot ob Then
				isdif = True
			Else
				isdif = False
			End If
		Else
			isdif = True
		End If
		_Warehouse = ob

		If ob Is Nothing Then
			_warehouseno = Nothing
		Else
			If _warehouseno.HasValue AndAlso _warehouseno = ob.__primarykey Then
				isdif = False
			Else
				_warehouseno = Convert.ToInt32(ob.__primarykey)
				isdif = True
			End If
		End If

		If isdif Then
			PropertyHasChanged("warehouseno")
		End If
	End Sub

#End Region

#Region "Database"

	''' <summary>
	''' Column name-to-type map passed to SanitizeDictionary. It has twelve entries, the ten stored
	''' columns plus the Stock and Warehouse names.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
		Dim ret As New Dictionary(Of String, Type)(10)

		ret("invsummaryday_no") = GetType(Integer)
		ret("year_") = GetType(Integer)
		ret("month_") = GetType(Integer)
		ret("day_") = GetType(Integer)
		ret("datum") = GetType(System.Nullable(Of DateTime))
		ret("quantity") = GetType(Decimal)
		ret("turnover") = GetType(Decimal)
		ret("profit") = GetType(Decimal)
		ret("stockno") = GetType(System.Nullable(Of Integer))
		ret("Stock") = GetType(System.Nullable(Of Integer))
		ret("warehouseno") = GetType(System.Nullable(Of Integer))
		ret("Warehouse") = GetType(System.Nullable(Of Integer))
		Return ret
	End Function
	Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		Return SanitizeDictionary(_Fields, dict)
	End Function
	''' <summary>
	''' Copies matching keys straight into the backing fields, bypassing the setters. No clamping,
	''' foreign-key check or change notification happens, and keys absent from dict leave their
	''' field untouched. DBNull gives the type default: 0 for integers and decimals, an empty
	''' Nullable for datum and the two keys. CType throws if a value cannot be converted.
	''' </summary>
	Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
		' When sanitize is set, the dictionary is first filtered through SanitizeDictionary with
		' this class's field map.
		If sanitize Then dict = _SanitizeDictionary(dict)
		Dim val As Object = Nothing

		If dict.TryGetValue("invsummaryday_no", val) Then
			If val Is DBNull.Value Then
				_invsummaryday_no = Nothing
			Else
				_invsummaryday_no = CType(val, Integer)
			End If
		End If
		If dict.TryGetValue("year_", val) Then
			If val Is DBNull.Value Then
				_year_ = Nothing
			Else
				_year_ = CType(val, Integer)
			End If
		End If
		If dict.TryGetValue("month_", val) Then
			If val Is DBNull.Value Then
				_month_ = Nothing
			Else
				_month_ = CType(val, Integer)
			End If
		End If
		If dict.TryGetValue("day_", val) Then
			If val Is DBNull.Value Then
				_day_ = Nothing
			Else
				_day_ = CType(val, Integer)
			End If
		End If
		If dict.TryGetValue("datum", val) Then
			If val Is DBNull.Value Then
				_datum = New System.Nullable(Of DateTime)
			Else
				_datum = CType(val, System.Nullable(Of DateTime))
			End If
		End If
		If dict.TryGetValue("quantity", val) Then
			If val Is DBNull.Value Then
				_quantity = Nothing
			Else
				_quantity = CType(val, Decimal)
			End If
		End If
		If dict.TryGetValue("turnover", val) Then
			If val Is DBNull.Value Then
				_turnover = Nothing
			Else
				_turnover = CType(val, Decimal)
			End If
		End If
		If dict.TryGetValue("profit", val) Then
			If val Is DBNull.Value Then
				_profit = Nothing
			Else
				_profit = CType(val, Decimal)
			End If
		End If
		If dict.TryGetValue("stockno", val) Then
			If val Is DBNull.Value Then
				_stockno = New System.Nullable(Of Integer)
			Else
				_stockno = CType(val, System.Nullable(Of Integer))
			End If
		End If
		If dict.TryGetValue("warehouseno", val) Then
			If val Is DBNull.Value Then
				_warehouseno = New System.Nullable(Of Integer)
			Else
				_warehouseno = CType(val, System.Nullable(Of Integer))
			End If
		End If

	End Sub
	''' <summary>
	''' Emits only the ten stored columns, never the loaded Stock or Warehouse objects. Empty
	''' Nullable fields box to Nothing.
	''' </summary>
	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		Dim ret As Dictionary(Of String, Object) = New Dictionary(Of String, Object)(10)

		ret("invsummaryday_no") = _invsummaryday_no
		ret("year_") = _year_
		ret("month_") = _month_
		ret("day_") = _day_
		ret("datum") = _datum
		ret("quantity") = _quantity
		ret("turnover") = _turnover
		ret("profit") = _profit
		ret("stockno") = _stockno
		ret("warehouseno") = _warehouseno
		Return ret
	End Function

	''' <summary>
	''' colidx maps column names to reader ordinals, and columns absent from it are skipped, so a
	''' partial result set fills only what it has. Fields are written directly, as in
	''' _FromDictionary.
	''' </summary>
	Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
		Dim idx As Integer = 0
		If colidx.TryGetValue("invsummaryday_no", idx) Then
			If reader.IsDBNull(idx) Then
				_invsummaryday_no = Nothing
			Else
				_invsummaryday_no = reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("year_", idx) Then
			If reader.IsDBNull(idx) Then
				_year_ = Nothing
			Else
				_year_ = reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("month_", idx) Then
			If reader.IsDBNull(idx) Then
				_month_ = Nothing
			Else
				_month_ = reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("day_", idx) Then
			If reader.IsDBNull(idx) Then
				_day_ = Nothing
			Else
				_day_ = reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("datum", idx) Then
			If reader.IsDBNull(idx) Then
				_datum = New System.Nullable(Of DateTime)
			Else
				_datum = reader.GetDateTime(idx)
			End If
		End If
		If colidx.TryGetValue("quantity", idx) Then
			If reader.IsDBNull(idx) Then
				_quantity = Nothing
			Else
				' Math.Min caps a larger stored value at the same upper bound the setter uses;
				' only the upper bound is applied here. turnover and profit below do the same with
				' (12,2).
				_quantity = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(18, 4))
			End If
		End If
		If colidx.TryGetValue("turnover", idx) Then
			If reader.IsDBNull(idx) Then
				_turnover = Nothing
			Else
				_turnover = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
			End If
		End If
		If colidx.TryGetValue("profit", idx) Then
			If reader.IsDBNull(idx) Then
				_profit = Nothing
			Else
				_profit = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
			End If
		End If
		If colidx.TryGetValue("stockno", idx) Then
			If reader.IsDBNull(idx) Then
				_stockno = New System.Nullable(Of Integer)
			Else
				_stockno = reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("warehouseno", idx) Then
			If reader.IsDBNull(idx) Then
				_warehouseno = New System.Nullable(Of Integer)
			Else
				_warehouseno = reader.GetInt32(idx)
			End If
		End If
	End Sub
#End Region

End Class

End Namespace
