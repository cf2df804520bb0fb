' Holds one row of the ST_BILL_OF_MATERIAL table, keyed by the integer bomno, with a stock item, a
' unit price row, a receiving warehouse, a quantity and a boolean flag. Each of the three
' references is kept twice: as a nullable id field, and as a related object fetched on demand
' through the _ddx context by the matching load method. Property setters run the incoming value
' through PropertyModify and, for ids, may check that the target row exists. They call
' PropertyHasChanged only when the stored value really changes. _FromSQLReader and _FromDictionary
' fill the backing fields directly and skip all of that, while _ToDictionary writes the six column
' values back out.
Imports FirebirdSql.Data.FirebirdClient

Namespace DD.Stock
<Serializable()> _
<System.Runtime.Serialization.DataContractAttribute()> _
Public Class St_Bill_Of_Material
	Inherits DDbase

#Region " Constructors "

	Public Sub New()
	End Sub

#End Region


#Region " Fields "

	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public Overrides ReadOnly Property __table() As String
		Get
			Return "ST_BILL_OF_MATERIAL"
		End Get
	End Property

	''' <summary>
	''' Maps the generic key onto bomno through its setter, so change notification still fires. CInt
	''' rounds to even, so a value of 12.5 is stored as 12.
	''' </summary>
	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public Overrides Property __primarykey() As Object
		Get
			Return bomno
		End Get
		Set(ByVal value As object)
			bomno = CInt(value)
		End Set
	End Property

	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public Overrides ReadOnly Property __pkcolname() As String
		Get
			Return "bomno"
		End Get
	End Property

	Public ReadOnly Property bomno_NiceID() As String
		Get
			Return bomno.ToString()
		End Get
	End Property

	Private _bomno As Integer
	<System.Runtime.Serialization.DataMemberAttribute()> _
	Public overridable Property bomno() As Integer
		Get
			Return _bomno
		End Get
		Set(ByVal value As Integer)
			Dim savenow As Boolean = false
			' The value returned by PropertyModify, not the caller's value, is what gets compared
			' and stored.
			value = PropertyModify("bomno", value)
			If _bomno <> value Then savenow = True
			If savenow Then
			_bomno = value
				PropertyHasChanged("bomno")
			End If
		End Set
	End Property
	Private _stockno As Nullable(Of Integer)
	<System.Runtime.Serialization.DataMemberAttribute()> _
	Public overridable Property stockno() As Nullable(Of Integer)
		Get
			Return _stockno
		End Get
		Set(ByVal value As Nullable(Of Integer))
			' An id of 0 is taken to mean no reference, so 0 is never stored. Assigning 0 when the
			' field is already Nothing raises no change.
			If value = 0 Then value = Nothing
			Dim savenow As Boolean = false
			value = PropertyModify("stockno", value)
			' Nothing against Nothing counts as unchanged. Otherwise Equals compares the nullable
			' values, so 5 against 5 is also unchanged.
			If value Is Nothing Then
				If _stockno IsNot Nothing Then savenow = True
			ElseIf Not value.Equals(_stockno) Then
				savenow = True
			End If
			If savenow Then
				' The existence check is skipped when there is no context, when the id is being
				' cleared, while the context is loading, or when __checkForeignExists is off. It
				' throws before any field is touched, so a rejected id leaves the old id and
				' cached object in place.
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of melredor.Stock.Stmaster)(value) Then
					Throw New DatabaseNotFoundException(String.Format("STMASTER #{0} Does Not Exist In Database [St_Bill_Of_Material]", value))
				End If
			' Drops the cached object so the next Stock access loads the row for the new id
			' instead of returning the old one.
			_Stock = Nothing
			_stockno = value
				PropertyHasChanged("stockno")
			End If
		End Set
	End Property
	Private _Stock As melredor.Stock.Stmaster = Nothing
	<Newtonsoft.Json.JsonIgnore()> _
	<System.Runtime.Serialization.IgnoreDataMember()> _
	<System.ComponentModel.Browsable(true)> _
	Public overridable ReadOnly Property Stock() As melredor.Stock.Stmaster
		Get
			' Without an id this returns Nothing and never loads. With __AutoLoad on but no
			' context, loadStock exits quietly and this still returns Nothing.
			If _stockno Is Nothing Then Return Nothing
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
			If stockno Is Nothing Then Return Nothing
			Return stockno.ToString()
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
	''' Reuses the cached object unless reload is True. The cached flag chooses between the
	''' context's LoadCached and Load calls.
	''' </summary>
	Public Sub loadStock(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
		Dim ddx As MelreDorContext = _ddx
		If ddx Is Nothing Then
			If __AutoLoad Then Exit Sub
			Throw New Exception("_ddx DataContext not set - loadStock")
		End If
		' Clearing the object here keeps it in step with a missing id.
		If _stockno Is Nothing Then _Stock = Nothing : Exit Sub
		If _Stock IsNot Nothing Then
			If Not reload Then
				' The key comparison catches a stale object left behind when _FromSQLReader or
				' _FromDictionary changed _stockno without clearing _Stock. A mismatch falls
				' through to a fresh load.
				If _Stock IsNot Nothing AndAlso _Stock.__primarykey = _stockno Then Exit Sub
			End If
		End If
		If cached Then
			_Stock = ddx.LoadCached(Of melredor.Stock.Stmaster)(_stockno)
		Else
			_Stock = ddx.Load(Of melredor.Stock.Stmaster)(_stockno)
		End If
	End Sub
	''' <summary>
	''' Sets the object and takes the id from its key, without PropertyModify or an existence check.
	''' Passing Nothing always clears the id and raises the change notice.
	''' </summary>
	Public Sub setStock(ByVal ob As melredor.Stock.Stmaster)
		dim savenow as boolean
		if isloadedStock then
		' The getter runs here only after isloadedStock is True, so it cannot trigger a load or
		' throw.
		if Stock IsNot ob then
			savenow = true
		else
			savenow = False
		End if
		else
			savenow = true
		end if
		_Stock = ob
		If ob Is Nothing Then
			_stockno = Nothing
		ElseIf _stockno IsNot Nothing AndAlso _stockno = ob.__primarykey Then
			savenow = false
		Else
			' Convert.ToInt32 turns the object's key into the stored id. A key that cannot be
			' converted throws after _Stock has already been replaced.
			_stockno = Convert.ToInt32(ob.__primarykey)
		savenow = true
		End If
		If savenow Then
			PropertyHasChanged("stockno")
		End If
	End Sub

	Private _unitno As Nullable(Of Integer)
	<System.Runtime.Serialization.DataMemberAttribute()> _
	Public overridable Property unitno() As Nullable(Of Integer)
		Get
			Return _unitno
		End Get
		Set(ByVal value As Nullable(Of Integer))
			' Same rules as stockno: 0 becomes Nothing, and a changed id is checked against
			' STOCK_UNIT_PRICE unless the context is loading.
			If value = 0 Then value = Nothing
			Dim savenow As Boolean = false
			value = PropertyModify("unitno", value)
			If value Is Nothing Then
				If _unitno IsNot Nothing Then savenow = True
			ElseIf Not value.Equals(_unitno) Then
				savenow = True
			End If
			If savenow Then
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of melredor.Stock.Stock_Unit_Price)(value) Then
					Throw New DatabaseNotFoundException(String.Format("STOCK_UNIT_PRICE #{0} Does Not Exist In Database [St_Bill_Of_Material]", value))
				End If
			' Clears the cached unit row so Unit reloads for the new id.
			_Unit = Nothing
			_unitno = value
				PropertyHasChanged("unitno")
			End If
		End Set
	End Property
	Private _Unit As melredor.Stock.Stock_Unit_Price = Nothing
	<Newtonsoft.Json.JsonIgnore()> _
	<System.Runtime.Serialization.IgnoreDataMember()> _
	<System.ComponentModel.Browsable(true)> _
	Public overridable ReadOnly Property Unit() As melredor.Stock.Stock_Unit_Price
		Get
			' Returns Nothing without an id. Otherwise it loads on demand under __AutoLoad, or
			' throws if loadUnit has not been called.
			If _unitno Is Nothing Then Return Nothing
			If _Unit Is Nothing Then
				If __AutoLoad Then
					loadUnit()
				Else
					Throw New Exception("Attempted to access Unit before calling loadUnit [STOCK_UNIT_PRICE]")
				End If
			End If
			Return _Unit
		End Get
	End Property
	Public ReadOnly Property unitno_NiceID() As String
		Get
			If unitno Is Nothing Then Return Nothing
			Return unitno.ToString()
		End Get
	End Property

	Public Function isloadedUnit() As Boolean
		If _Unit Is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadUnit()
		_Unit = Nothing
	End Sub
	''' <summary>
	''' Skips the query when the cached unit's key already matches _unitno and reload is False.
	''' </summary>
	Public Sub loadUnit(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
		Dim ddx As MelreDorContext = _ddx
		If ddx Is Nothing Then
			If __AutoLoad Then Exit Sub
			Throw New Exception("_ddx DataContext not set - loadUnit")
		End If
		If _unitno Is Nothing Then _Unit = Nothing : Exit Sub
		If _Unit IsNot Nothing Then
			If Not reload Then
				If _Unit IsNot Nothing AndAlso _Unit.__primarykey = _unitno Then Exit Sub
			End If
		End If
		If cached Then
			_Unit = ddx.LoadCached(Of melredor.Stock.Stock_Unit_Price)(_unitno)
		Else
			_Unit = ddx.Load(Of melredor.Stock.Stock_Unit_Price)(_unitno)
		End If
	End Sub
	''' <summary>
	''' Keeps _unitno in step with the object's key. A notice is raised only when the key changes or
	''' the unit is cleared.
	''' </summary>
	Public Sub setUnit(ByVal ob As melredor.Stock.Stock_Unit_Price)
		dim savenow as boolean
		if isloadedUnit then
		if Unit IsNot ob then
			savenow = true
		else
			savenow = False
		End if
		else
			savenow = true
		end if
		_Unit = ob
		If ob Is Nothing Then
			_unitno = Nothing
		ElseIf _unitno IsNot Nothing AndAlso _unitno = ob.__primarykey Then
			savenow = false
		Else
			_unitno = Convert.ToInt32(ob.__primarykey)
		savenow = true
		End If
		If savenow Then
			PropertyHasChanged("unitno")
		End If
	End Sub

	Private _quantity As Decimal
	<System.Runtime.Serialization.DataMemberAttribute()> _
	Public overridable Property quantity() As Decimal
		Get
			Return _quantity
		End Get
		Set(ByVal value As Decimal)
			Dim savenow As Boolean = false
			' Clamps to the bounds returned by MaxValuePrecisionScale and MinValuePrecisionScale
			' for (12, 2) before PropertyModify runs. While the context is loading, out-of-range
			' values pass through unchanged.
			If value > melredor.Main.MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = melredor.Main.MaxValuePrecisionScale(12, 2)
			If value < melredor.Main.MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = melredor.Main.MinValuePrecisionScale(12, 2)
			value = PropertyModify("quantity", value)
			If _quantity <> value Then savenow = True
			If savenow Then
			_quantity = value
				PropertyHasChanged("quantity")
			End If
		End Set
	End Property
	Private _breakup_use_comp_costprice As Boolean
	<System.Runtime.Serialization.DataMemberAttribute()> _
	Public overridable Property breakup_use_comp_costprice() As Boolean
		Get
			Return _breakup_use_comp_costprice
		End Get
		Set(ByVal value As Boolean)
			Dim savenow As Boolean = false
			' Nothing changes in place, and PropertyHasChanged fires only on a real True/False
			' flip.
			value = PropertyModify("breakup_use_comp_costprice", value)
			If _breakup_use_comp_costprice <> value Then savenow = True
			If savenow Then
			_breakup_use_comp_costprice = value
				PropertyHasChanged("breakup_use_comp_costprice")
			End If
		End Set
	End Property
	Private _receiving_warehouseno As Nullable(Of Integer)
	<System.Runtime.Serialization.DataMemberAttribute()> _
	Public overridable Property receiving_warehouseno() As Nullable(Of Integer)
		Get
			Return _receiving_warehouseno
		End Get
		Set(ByVal value As Nullable(Of Integer))
			' A warehouse id of 0 means none. A nonzero id is checked against STOCK_WAREHOUSE
			' under the same conditions as the other references.
			If value = 0 Then value = Nothing
			Dim savenow As Boolean = false
			value = PropertyModify("receiving_warehouseno", value)
			If value Is Nothing Then
				If _receiving_warehouseno IsNot Nothing Then savenow = True
			ElseIf Not value.Equals(_receiving_warehouseno) Then
				savenow = True
			End If
			If savenow Then
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of melredor.Stock.Stock_Warehouse)(value) Then
					Throw New DatabaseNotFoundException(String.Format("STOCK_WAREHOUSE #{0} Does Not Exist In Database [St_Bill_Of_Material]", value))
				End If
			' Drops the cached warehouse so the next access loads the row for the new id.
			_Receiving_Warehouse = Nothing
			_receiving_warehouseno = value
				PropertyHasChanged("receiving_warehouseno")
			End If
		End Set
	End Property
	Private _Receiving_Warehouse As melredor.Stock.Stock_Warehouse = Nothing
	<System.ComponentModel.Browsable(true)> _
	<Newtonsoft.Json.JsonIgnore()> _
	<System.Runtime.Serialization.IgnoreDataMember()> _
	Public overridable ReadOnly Property Receiving_Warehouse() As melredor.Stock.Stock_Warehouse
		Get
			' Same access rule as Stock: Nothing without an id, lazy load under __AutoLoad, and an
			' exception otherwise.
			If _receiving_warehouseno Is Nothing Then Return Nothing
			If _Receiving_Warehouse Is Nothing Then
				If __AutoLoad Then
					loadReceiving_Warehouse()
				Else
					Throw New Exception("Attempted to access Receiving_Warehouse before calling loadReceiving_Warehouse [STOCK_WAREHOUSE]")
				End If
			End If
			Return _Receiving_Warehouse
		End Get
	End Property
	Public ReadOnly Property receiving_warehouseno_NiceID() As String
		Get
			If receiving_warehouseno Is Nothing Then Return Nothing
			Return receiving_warehouseno.ToString()
		End Get
	End Property

	Public Function isloadedReceiving_Warehouse() As Boolean
		If _Receiving_Warehouse Is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadReceiving_Warehouse()
		_Receiving_Warehouse = Nothing
	End Sub
	''' <summary>
	''' A cached warehouse is reused only while its key still equals _receiving_warehouseno, unless
	''' reload is True.
	''' </summary>
	Public Sub loadReceiving_Warehouse(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
		Dim ddx As MelreDorContext = _ddx
		If ddx Is Nothing Then
			If __AutoLoad Then Exit Sub
			Throw New Exception("_ddx DataContext not set - loadReceiving_Warehouse")
		End If
		If _receiving_warehouseno Is Nothing Then _Receiving_Warehouse = Nothing : Exit Sub
		If _Receiving_Warehouse IsNot Nothing Then
			If Not reload Then
				If _Receiving_Warehouse IsNot Nothing AndAlso _Receiving_Warehouse.__primarykey = _receiving_warehouseno Then Exit Sub
			End If
		End If
		If cached Then
			_Receiving_Warehouse = ddx.LoadCached(Of melredor.Stock.Stock_Warehouse)(_receiving_warehouseno)
		Else
			_Receiving_Warehouse = ddx.Load(Of melredor.Stock.Stock_Warehouse)(_receiving_warehouseno)
		End If
	End Sub
	''' <summary>
	''' Passing Nothing clears the id. Passing an object whose key equals the current id swaps the
	''' instance without notification.
	''' </summary>
	Public Sub setReceiving_Warehouse(ByVal ob As melredor.Stock.Stock_Warehouse)
		dim savenow as boolean
		if isloadedReceiving_Warehouse then
		if Receiving_Warehouse IsNot ob then
			savenow = true
		else
			savenow = False
		End if
		else
			savenow = true
		end if
		_Receiving_Warehouse = ob
		If ob Is Nothing Then
			_receiving_warehouseno = Nothing
		ElseIf _receiving_warehouseno IsNot Nothing AndAlso _receiving_warehouseno = ob.__primarykey Then
			savenow = false
		Else
			_receiving_warehouseno = Convert.ToInt32(ob.__primarykey)
		savenow = true
		End If
		If savenow Then
			PropertyHasChanged("receiving_warehouseno")
		End If
	End Sub

	''' <summary>
	''' Lists the column names with their types, plus the navigation names Stock, Unit and
	''' Receiving_Warehouse, each typed like its id. The capacity of 6 is only an initial size, and
	''' the dictionary grows to hold all nine entries.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String,Type)
		dim [structure] As new Dictionary(Of String,Type)(6)
		[structure]("bomno") = GetType(Integer)
		[structure]("stockno") = GetType(Nullable(Of Integer))
		[structure]("Stock") = GetType(Nullable(Of Integer))
		[structure]("unitno") = GetType(Nullable(Of Integer))
		[structure]("Unit") = GetType(Nullable(Of Integer))
		[structure]("quantity") = GetType(Decimal)
		[structure]("breakup_use_comp_costprice") = GetType(Boolean)
		[structure]("receiving_warehouseno") = GetType(Nullable(Of Integer))
		[structure]("Receiving_Warehouse") = GetType(Nullable(Of Integer))
		Return [structure]
	End Function

	Public Shared Function _SanitizeDictionary(byVal dict As Dictionary(Of String,Object)) As Dictionary(Of String,Object)
		Return SanitizeDictionary(_Fields(), dict)
	End Function

	''' <summary>
	''' Keys missing from dict leave their fields unchanged. Values bypass PropertyModify, the
	''' zero-to-Nothing rule, clamping, existence checks and change notification. Cached related
	''' objects are not cleared, and the load methods catch the key mismatch later.
	''' </summary>
	Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String,Object), Optional ByVal sanitize As Boolean = False)
		If sanitize Then dict = _SanitizeDictionary(dict)
		Dim reservedincrement As Object = Nothing

		If dict.TryGetValue("bomno",reservedincrement) then
			' DBNull stores Nothing, which for the non-nullable fields means the type default:
			' bomno 0, quantity 0 and the flag False.
			If reservedincrement Is System.DBNull.Value Then
				_bomno = Nothing
			Else
				_bomno = CType(reservedincrement, Integer)
			End If
		End If

		If dict.TryGetValue("stockno",reservedincrement) then
			If reservedincrement Is System.DBNull.Value Then
				_stockno = Nothing
			Else
				' CType applies Visual Basic's conversion rules to the boxed value, so a
				' non-numeric value throws here.
				_stockno = CType(reservedincrement, Nullable(Of Integer))
			End If
		End If

		If dict.TryGetValue("unitno",reservedincrement) then
			If reservedincrement Is System.DBNull.Value Then
				_unitno = Nothing
			Else
				_unitno = CType(reservedincrement, Nullable(Of Integer))
			End If
		End If

		If dict.TryGetValue("quantity",reservedincrement) then
			If reservedincrement Is System.DBNull.Value Then
				_quantity = Nothing
			Else
				_quantity = CType(reservedincrement, Decimal)
			End If
		End If

		If dict.TryGetValue("breakup_use_comp_costprice",reservedincrement) then
			If reservedincrement Is System.DBNull.Value Then
				_breakup_use_comp_costprice = Nothing
			Else
				_breakup_use_comp_costprice = CType(reservedincrement, Boolean)
			End If
		End If

		If dict.TryGetValue("receiving_warehouseno",reservedincrement) then
			If reservedincrement Is System.DBNull.Value Then
				_receiving_warehouseno = Nothing
			Else
				_receiving_warehouseno = CType(reservedincrement, Nullable(Of Integer))
			End If
		End If

	End Sub

	''' <summary>
	''' Writes only the six column values, under the same keys _FromDictionary reads. An empty
	''' nullable id boxes to Nothing, not DBNull.
	''' </summary>
	Public Overrides Function _ToDictionary() As Dictionary(Of String,Object)
		Dim dict as new Dictionary(Of String,Object)(6)

		dict("bomno") = _bomno

		dict("stockno") = _stockno

		dict("unitno") = _unitno

		dict("quantity") = _quantity

		dict("breakup_use_comp_costprice") = _breakup_use_comp_costprice

		dict("receiving_warehouseno") = _receiving_warehouseno

		Return dict
	End Function

	''' <summary>
	''' Reads only the columns present in colidx and leaves the other fields as they were. The id
	''' columns must be readable with GetInt32.
	''' </summary>
	Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String,Integer))
		Dim idx as integer = 0
		If colidx.TryGetValue("bomno",idx) then
			If reader.IsDBNull(idx) then
				_bomno = nothing
			Else
				_bomno = reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("stockno",idx) then
			If reader.IsDBNull(idx) then
				_stockno = nothing
			Else
				_stockno = reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("unitno",idx) then
			If reader.IsDBNull(idx) then
				_unitno = nothing
			Else
				_unitno = reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("quantity",idx) then
			If reader.IsDBNull(idx) then
				_quantity = nothing
			Else
				' Only the upper bound is applied on read. For example, a stored value above
				' MaxValuePrecisionScale(12, 2) is capped to it, while the lower bound is not
				' applied.
				_quantity = Math.Min(reader.GetDecimal(idx),melredor.Main.MaxValuePrecisionScale(12, 2))
			End If
		End If
		If colidx.TryGetValue("breakup_use_comp_costprice",idx) then
			If reader.IsDBNull(idx) then
				_breakup_use_comp_costprice = nothing
			Else
				' A NULL flag column becomes False, since Nothing is the Boolean default.
				_breakup_use_comp_costprice = reader.GetBoolean(idx)
			End If
		End If
		If colidx.TryGetValue("receiving_warehouseno",idx) then
			If reader.IsDBNull(idx) then
				_receiving_warehouseno = nothing
			Else
				_receiving_warehouseno = reader.GetInt32(idx)
			End If
		End If
	End Sub

#End Region

End Class
End Namespace
