' Maps one row of the QU_SALES_ORDER_LOT table to an object with an integer key, two optional
' links (to a sales order detail and to a stock lot), a text reference and four decimal
' quantities. Property setters pass each new value through PropertyModify and call
' PropertyHasChanged only when the stored value actually differs. The link setters can check
' through the context in _ddx that the referenced row exists, and the navigation properties load
' the related object lazily through the same context. Row data enters through _FromSQLReader or
' _FromDictionary, which write backing fields directly, and leaves through _ToDictionary. The
' context's _loading flag, shared by all setters, turns off both the existence checks and the
' decimal clamping.
Imports Newtonsoft.Json

Namespace DD.Quote
	'''<summary>
	''' Quote Sales Order Lot
	'''</summary>
	<Serializable()>
	<System.Runtime.Serialization.DataContract()>
	Public Class Qu_Sales_Order_Lot
		Inherits DDbase

		<System.Runtime.Serialization.IgnoreDataMember()>
		Public Overrides ReadOnly Property __table As String
			Get
				Return "QU_SALES_ORDER_LOT"
			End Get
		End Property

		''' <summary>
		''' Exposes salesorderlotno as Object so the base class can handle keys uniformly; assigning
		''' goes through CInt and then the full property setter, so a non-numeric value throws and a
		''' changed key raises notification.
		''' </summary>
		<System.Runtime.Serialization.IgnoreDataMember()>
		Public Overrides Property __primarykey As Object
			Get
				Return salesorderlotno
			End Get
			Set(value As Object)
				salesorderlotno = CInt(value)
			End Set
		End Property
		<System.Runtime.Serialization.IgnoreDataMember()>
		Public Overrides ReadOnly Property __pkcolname As String
			Get
				Return "salesorderlotno"
			End Get
		End Property

#Region " Properties "
		Private _salesorderlotno As Integer
		''' <summary>
		''' For an unsaved row the Integer default gives "0" here, not Nothing.
		''' </summary>
		Public ReadOnly Property salesorderlotno_NiceID As String
			Get
				Return Me.salesorderlotno.ToString
			End Get
		End Property
		<System.Runtime.Serialization.DataMember()> _
		Public Overridable Property salesorderlotno() As Integer
			Get
				Return Me._salesorderlotno
			End Get
			Set(value As Integer)
				Dim IsChanged As Boolean = False
				' PropertyModify may replace the value before the comparison, so the change test
				' is made against what will actually be stored.
				value = PropertyModify("salesorderlotno", value)
				If Not Me._salesorderlotno.Equals(value) Then IsChanged = True
				If IsChanged = True Then
					Me._salesorderlotno = value
					PropertyHasChanged("salesorderlotno")
				End If
			End Set
		End Property

		Private _salesorderdetailno As Nullable(Of Integer)
		<System.Runtime.Serialization.DataMember()> _
		Public Overridable Property salesorderdetailno() As Nullable(Of Integer)
			Get
				Return Me._salesorderdetailno
			End Get
			Set(value As Nullable(Of Integer))
				' A zero key is treated as no link, so assigning 0 or Nothing both end up clearing
				' the reference.
				If value = 0 Then value = Nothing
				Dim IsChanged As Boolean = False
				value = PropertyModify("salesorderdetailno", value)
				' Nullable values are compared by hand: Nothing against Nothing is no change, and
				' value.Equals against an empty field counts as a change.
				If value Is Nothing Then
					If Me._salesorderdetailno IsNot Nothing Then IsChanged = True
				Else
					If Not value.Equals(Me._salesorderdetailno) Then IsChanged = True
				End If
				If IsChanged = True Then
					' The existence query runs only when a context is attached, the new key is not
					' Nothing, the context is not loading and __checkForeignExists is set; e.g.
					' assigning 42 with checks on throws DatabaseNotFoundException if detail 42 is
					' absent, leaving the old key and cache untouched.
					If Not Me._ddx Is Nothing AndAlso
					   Not value Is Nothing AndAlso
					   (Not Me._ddx._loading And Me.__checkForeignExists) AndAlso
					   Not Me._ddx.Exists(Of melredor.Quote.Qu_Sales_Order_Detail)(value) Then
						Throw New DatabaseNotFoundException(String.Format("QU_SALES_ORDER_DETAIL #{0} Does Not Exist In Database [Qu_Sales_Order_Lot]", value))
					End If
					' Dropping the cached object makes the next Salesorderdetail access reload it
					' for the new key instead of returning the old row.
					Me._Salesorderdetail = Nothing
					Me._salesorderdetailno = value
					PropertyHasChanged("salesorderdetailno")
				End If
			End Set
		End Property

		''' <summary>
		''' Holds the related detail once loaded; filled by loadSalesorderdetail or
		''' setSalesorderdetail and cleared whenever the key changes.
		''' </summary>
		Private _Salesorderdetail As melredor.Quote.Qu_Sales_Order_Detail = Nothing
		''' <summary>
		''' Returns Nothing when there is no key; otherwise loads on first access if __AutoLoad is
		''' set and throws if not. With AutoLoad on but no context, loading exits quietly, so this
		''' can still return Nothing while a key is set.
		''' </summary>
		<Newtonsoft.Json.JsonIgnore()> _
	   <System.ComponentModel.Browsable(True)> _
	   <System.Runtime.Serialization.IgnoreDataMember()> _
		Public Overridable ReadOnly Property Salesorderdetail() As melredor.Quote.Qu_Sales_Order_Detail
			Get
				If Not Me._salesorderdetailno.HasValue Then Return Nothing
				If Me._Salesorderdetail Is Nothing Then
					If Me.__AutoLoad Then
						Me.loadSalesorderdetail()
					Else
						Throw New Exception("Attempted to access Salesorderdetail before calling loadSalesorderdetail [QU_SALES_ORDER_DETAIL]")
					End If
				End If
				Return Me._Salesorderdetail
			End Get
		End Property
		Public ReadOnly Property salesorderdetailno_NiceID As String
			Get
				If Not Me.salesorderdetailno.HasValue Then Return Nothing
				Return Me.salesorderdetailno.Value.ToString
			End Get
		End Property
		''' <summary>
		''' Reports only whether an object is cached, not whether it matches the current key.
		''' </summary>
		Public Function isloadedSalesorderdetail() As Boolean
			If Me._Salesorderdetail Is Nothing Then
				Return False
			Else
				Return True
			End If
		End Function
		''' <summary>
		''' Clears only the cache; the key is kept, so the next access to Salesorderdetail loads it
		''' again.
		''' </summary>
		Public Sub unloadSalesorderdetail()
			Me._Salesorderdetail = Nothing
		End Sub
		''' <summary>
		''' Steps in order: no context exits quietly under AutoLoad and throws otherwise; no key
		''' clears the cache; a cached object whose key equals the current key is kept unless reload
		''' is True; otherwise the row is fetched, through LoadCached when cached is True and Load
		''' otherwise.
		''' </summary>
		Public Sub loadSalesorderdetail(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
			Dim ddx As MelreDorContext = Me._ddx
			If ddx Is Nothing Then
				If Me.__AutoLoad = True Then
					Exit Sub
				Else
					Throw New Exception("_ddx DataContext not set - loadSalesorderdetail")
				End If
			End If
			If Not Me._salesorderdetailno.HasValue Then
				Me._Salesorderdetail = Nothing
				Exit Sub
			End If
			If Me._Salesorderdetail IsNot Nothing Then
				If reload = False AndAlso Not Me._Salesorderdetail Is Nothing AndAlso Me._Salesorderdetail.__primarykey = Me._salesorderdetailno Then
					Exit Sub
				End If
			End If
			If cached = True Then
				Me._Salesorderdetail = ddx.LoadCached(Of melredor.Quote.Qu_Sales_Order_Detail)(Me._salesorderdetailno)
			Else
				Me._Salesorderdetail = ddx.Load(Of melredor.Quote.Qu_Sales_Order_Detail)(Me._salesorderdetailno)
			End If
		End Sub
		''' <summary>
		''' Stores the given object and copies its key into the backing field directly, without
		''' PropertyModify or an existence check, raising notification only when the key ends up
		''' different. E.g. key 5 with an object of key 7 sets the key to 7 and notifies; an object
		''' with key 5 notifies nothing even if it is a different instance.
		''' </summary>
		Public Sub setSalesorderdetail(ByVal ob As melredor.Quote.Qu_Sales_Order_Detail)
			Dim changed As Boolean
			If Me.isloadedSalesorderdetail Then
				If Not Me.Salesorderdetail Is ob Then
					changed = True
				Else
					changed = False
				End If
			Else
				changed = True
			End If
			Me._Salesorderdetail = ob
			' Passing Nothing clears both the cache and the key.
			If ob Is Nothing Then
				Me._salesorderdetailno = Nothing
			Else
				If Me._salesorderdetailno.HasValue AndAlso Me._salesorderdetailno = ob.__primarykey Then
					changed = False
				Else
					Me._salesorderdetailno = Convert.ToInt32(ob.__primarykey)
					changed = True
				End If
			End If
			If changed = True Then
				PropertyHasChanged("salesorderdetailno")
			End If
		End Sub

		Private _lot_reference As String
		<System.Runtime.Serialization.DataMember()> _
		Public Overridable Property lot_reference() As String
			Get
				Return Me._lot_reference
			End Get
			Set(value As String)
				Dim IsChanged As Boolean = False
				' Text is cut to 255 characters, and a cut value is always stored and reported as
				' changed, even when the first 255 characters equal the current value.
				If value IsNot Nothing AndAlso value.Length > 255 Then
					value = value.Substring(0, 255)
					IsChanged = True
				End If
				value = PropertyModify("lot_reference", value)
				If value Is Nothing Then
					If Me._lot_reference IsNot Nothing Then IsChanged = True
				Else
					If Not value.Equals(Me._lot_reference) Then IsChanged = True
				End If
				If IsChanged = True Then
					Me._lot_reference = value
					PropertyHasChanged("lot_reference")
				End If
			End Set
		End Property

		Private _lotno As Nullable(Of Integer)
		<System.Runtime.Serialization.DataMember()> _
		Public Overridable Property lotno() As Nullable(Of Integer)
			Get
				Return Me._lotno
			End Get
			Set(value As Nullable(Of Integer))
				' Same zero-means-no-link rule as salesorderdetailno.
				If value = 0 Then value = Nothing
				Dim IsChanged As Boolean = False
				value = PropertyModify("lotno", value)
				If value Is Nothing Then
					If Me._lotno IsNot Nothing Then IsChanged = True
				Else
					If Not value.Equals(Me._lotno) Then IsChanged = True
				End If
				If IsChanged = True Then
					' Same existence check as salesorderdetailno, run against STOCK_LOT.
					If Not Me._ddx Is Nothing AndAlso
					   Not value Is Nothing AndAlso
					   (Not Me._ddx._loading And Me.__checkForeignExists) AndAlso
					   Not Me._ddx.Exists(Of melredor.Stock.Stock_Lot)(value) Then
						Throw New DatabaseNotFoundException(String.Format("STOCK_LOT #{0} Does Not Exist In Database [Qu_Sales_Order_Lot]", value))
					End If
					' Clears the cached lot so Lot reloads for the new key.
					Me._Lot = Nothing
					Me._lotno = value
					PropertyHasChanged("lotno")
				End If
			End Set
		End Property

		Private _Lot As melredor.Stock.Stock_Lot = Nothing
		''' <summary>
		''' Works like Salesorderdetail: Nothing without a key, lazy load under __AutoLoad, an
		''' exception otherwise; kept out of JSON and data-contract output.
		''' </summary>
		<System.Runtime.Serialization.IgnoreDataMember()> _
	   <System.ComponentModel.Browsable(True)> _
	   <Newtonsoft.Json.JsonIgnore()> _
		Public Overridable ReadOnly Property Lot() As melredor.Stock.Stock_Lot
			Get
				If Not Me._lotno.HasValue Then Return Nothing
				If Me._Lot Is Nothing Then
					If Me.__AutoLoad Then
						Me.loadLot()
					Else
						Throw New Exception("Attempted to access Lot before calling loadLot [STOCK_LOT]")
					End If
				End If
				Return Me._Lot
			End Get
		End Property
		Public ReadOnly Property lotno_NiceID As String
			Get
				If Not Me.lotno.HasValue Then Return Nothing
				Return Me.lotno.Value.ToString
			End Get
		End Property
		''' <summary>
		''' True whenever a lot object is cached, whatever its key.
		''' </summary>
		Public Function isloadedLot() As Boolean
			If Me._Lot Is Nothing Then
				Return False
			Else
				Return True
			End If
		End Function
		Public Sub unloadLot()
			Me._Lot = Nothing
		End Sub
		''' <summary>
		''' Follows the same steps as loadSalesorderdetail, fetching a Stock_Lot for lotno.
		''' </summary>
		Public Sub loadLot(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
			Dim ddx As MelreDorContext = Me._ddx
			If ddx Is Nothing Then
				If Me.__AutoLoad = True Then
					Exit Sub
				Else
					Throw New Exception("_ddx DataContext not set - loadLot")
				End If
			End If
			If Not Me._lotno.HasValue Then
				Me._Lot = Nothing
				Exit Sub
			End If
			If Me._Lot IsNot Nothing Then
				If reload = False AndAlso Not Me._Lot Is Nothing AndAlso Me._Lot.__primarykey = Me._lotno Then
					Exit Sub
				End If
			End If
			If cached = True Then
				Me._Lot = ddx.LoadCached(Of melredor.Stock.Stock_Lot)(Me._lotno)
			Else
				Me._Lot = ddx.Load(Of melredor.Stock.Stock_Lot)(Me._lotno)
			End If
		End Sub
		''' <summary>
		''' Like setSalesorderdetail: stores the object, copies its key without checks, and notifies
		''' only when lotno ends up different.
		''' </summary>
		Public Sub setLot(ByVal ob As melredor.Stock.Stock_Lot)
			Dim changed As Boolean
			If Me.isloadedLot Then
				If Not Me.Lot Is ob Then
					changed = True
				Else
					changed = False
				End If
			Else
				changed = True
			End If
			Me._Lot = ob
			If ob Is Nothing Then
				Me._lotno = Nothing
			Else
				If Me._lotno.HasValue AndAlso Me._lotno = ob.__primarykey Then
					changed = False
				Else
					Me._lotno = Convert.ToInt32(ob.__primarykey)
					changed = True
				End If
			End If
			If changed = True Then
				PropertyHasChanged("lotno")
			End If
		End Sub

		Private _quantity As Decimal
		<System.Runtime.Serialization.DataMember()> _
		Public Overridable Property quantity() As Decimal
			Get
				Return Me._quantity
			End Get
			Set(value As Decimal)
				Dim IsChanged As Boolean = False
				' Values outside the bounds returned for precision 18 and scale 6 are pulled back
				' to the nearest bound, except while the context is loading; the clamp runs before
				' PropertyModify, so that call's result is not clamped.
				If value > Main.MaxValuePrecisionScale(18, 6) Then
					If Me._ddx Is Nothing OrElse Not Me._ddx._loading Then
						value = Main.MaxValuePrecisionScale(18, 6)
					End If
				End If
				If value < Main.MinValuePrecisionScale(18, 6) Then
					If Me._ddx Is Nothing OrElse Not Me._ddx._loading Then
						value = Main.MinValuePrecisionScale(18, 6)
					End If
				End If
				value = PropertyModify("quantity", value)
				If Not Me._quantity.Equals(value) Then IsChanged = True
				If IsChanged = True Then
					Me._quantity = value
					PropertyHasChanged("quantity")
				End If
			End Set
		End Property

		Private _quantity_invoiced As Decimal
		<System.Runtime.Serialization.DataMember()> _
		Public Overridable Property quantity_invoiced() As Decimal
			Get
				Return Me._quantity_invoiced
			End Get
			Set(value As Decimal)
				Dim IsChanged As Boolean = False
				' Same bounds and loading exception as quantity.
				If value > Main.MaxValuePrecisionScale(18, 6) Then
					If Me._ddx Is Nothing OrElse Not Me._ddx._loading Then
						value = Main.MaxValuePrecisionScale(18, 6)
					End If
				End If
				If value < Main.MinValuePrecisionScale(18, 6) Then
					If Me._ddx Is Nothing OrElse Not Me._ddx._loading Then
						value = Main.MinValuePrecisionScale(18, 6)
					End If
				End If
				value = PropertyModify("quantity_invoiced", value)
				If Not Me._quantity_invoiced.Equals(value) Then IsChanged = True
				If IsChanged = True Then
					Me._quantity_invoiced = value
					PropertyHasChanged("quantity_invoiced")
				End If
			End Set
		End Property

		Private _quantity_allocated As Decimal
		<System.Runtime.Serialization.DataMember()> _
		Public Overridable Property quantity_allocated() As Decimal
			Get
				Return Me._quantity_allocated
			End Get
			Set(value As Decimal)
				Dim IsChanged As Boolean = False
				' Same bounds and loading exception as quantity.
				If value > Main.MaxValuePrecisionScale(18, 6) Then
					If Me._ddx Is Nothing OrElse Not Me._ddx._loading Then
						value = Main.MaxValuePrecisionScale(18, 6)
					End If
				End If
				If value < Main.MinValuePrecisionScale(18, 6) Then
					If Me._ddx Is Nothing OrElse Not Me._ddx._loading Then
						value = Main.MinValuePrecisionScale(18, 6)
					End If
				End If
				value = PropertyModify("quantity_allocated", value)
				If Not Me._quantity_allocated.Equals(value) Then IsChanged = True
				If IsChanged = True Then
					Me._quantity_allocated = value
					PropertyHasChanged("quantity_allocated")
				End If
			End Set
		End Property

		Private _quantity_packed As Decimal
		<System.Runtime.Serialization.DataMember()> _
		Public Overridable Property quantity_packed() As Decimal
			Get
				Return Me._quantity_packed
			End Get
			Set(value As Decimal)
				Dim IsChanged As Boolean = False
				' Same bounds and loading exception as quantity.
				If value > Main.MaxValuePrecisionScale(18, 6) Then
					If Me._ddx Is Nothing OrElse Not Me._ddx._loading Then
						value = Main.MaxValuePrecisionScale(18, 6)
					End If
				End If
				If value < Main.MinValuePrecisionScale(18, 6) Then
					If Me._ddx Is Nothing OrElse Not Me._ddx._loading Then
						value = Main.MinValuePrecisionScale(18, 6)
					End If
				End If
				value = PropertyModify("quantity_packed", value)
				If Not Me._quantity_packed.Equals(value) Then IsChanged = True
				If IsChanged = True Then
					Me._quantity_packed = value
					PropertyHasChanged("quantity_packed")
				End If
			End Set
		End Property

		''' <summary>
		''' Name-to-type map handed to SanitizeDictionary; the navigation names Salesorderdetail and
		''' Lot are listed with the Nullable(Of Integer) type of their keys. The map holds ten
		''' entries; the 8 is only an initial capacity.
		''' </summary>
		Private Shared Function _Fields() As Dictionary(Of String, Type)
			Dim ret As New Dictionary(Of String, Type)(8)
			ret.Add("salesorderlotno", GetType(Integer))
			ret.Add("salesorderdetailno", GetType(Nullable(Of Integer)))
			ret.Add("Salesorderdetail", GetType(Nullable(Of Integer)))
			ret.Add("lot_reference", GetType(String))
			ret.Add("lotno", GetType(Nullable(Of Integer)))
			ret.Add("Lot", GetType(Nullable(Of Integer)))
			ret.Add("quantity", GetType(Decimal))
			ret.Add("quantity_invoiced", GetType(Decimal))
			ret.Add("quantity_allocated", GetType(Decimal))
			ret.Add("quantity_packed", GetType(Decimal))
			Return ret
		End Function

		''' <summary>
		''' Uses this class's field map with the shared DDbase sanitizer.
		''' </summary>
		Public Shared Overloads Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
			Return DDbase.SanitizeDictionary(_Fields, dict)
		End Function
		''' <summary>
		''' Writes backing fields directly, so there is no PropertyModify, existence check, clamping
		''' or change notification, and cached Salesorderdetail and Lot objects are left as they
		''' are. Keys absent from dict leave their fields unchanged; DBNull becomes Nothing, which
		''' for the Integer and Decimal fields means 0. Values are converted implicitly from Object,
		''' so a value of the wrong type throws.
		''' </summary>
		Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
			If sanitize = True Then dict = _SanitizeDictionary(dict)
			Dim o As Object = Nothing
			If dict.TryGetValue("salesorderlotno", o) Then
				If o Is System.DBNull.Value Then
					Me._salesorderlotno = Nothing
				Else
					Me._salesorderlotno = o
				End If
			End If
			If dict.TryGetValue("salesorderdetailno", o) Then
				If o Is System.DBNull.Value Then
					Me._salesorderdetailno = Nothing
				Else
					Me._salesorderdetailno = o
				End If
			End If
			If dict.TryGetValue("lot_reference", o) Then
				If o Is System.DBNull.Value Then
					Me._lot_reference = Nothing
				Else
					Me._lot_reference = o
				End If
			End If
			If dict.TryGetValue("lotno", o) Then
				If o Is System.DBNull.Value Then
					Me._lotno = Nothing
				Else
					Me._lotno = o
				End If
			End If
			If dict.TryGetValue("quantity", o) Then
				If o Is System.DBNull.Value Then
					Me._quantity = Nothing
				Else
					Me._quantity = o
				End If
			End If
			If dict.TryGetValue("quantity_invoiced", o) Then
				If o Is System.DBNull.Value Then
					Me._quantity_invoiced = Nothing
				Else
					Me._quantity_invoiced = o
				End If
			End If
			If dict.TryGetValue("quantity_allocated", o) Then
				If o Is System.DBNull.Value Then
					Me._quantity_allocated = Nothing
				Else
					Me._quantity_allocated = o
				End If
			End If
			If dict.TryGetValue("quantity_packed", o) Then
				If o Is System.DBNull.Value Then
					Me._quantity_packed = Nothing
				Else
					Me._quantity_packed = o
				End If
			End If
		End Sub
		''' <summary>
		''' Emits the eight stored columns and no navigation objects; an empty Nullable field
		''' appears as Nothing, not DBNull.
		''' </summary>
		Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
			Dim ret As New Dictionary(Of String, Object)(8)
			ret.Add("salesorderlotno", Me._salesorderlotno)
			ret.Add("salesorderdetailno", Me._salesorderdetailno)
			ret.Add("lot_reference", Me._lot_reference)
			ret.Add("lotno", Me._lotno)
			ret.Add("quantity", Me._quantity)
			ret.Add("quantity_invoiced", Me._quantity_invoiced)
			ret.Add("quantity_allocated", Me._quantity_allocated)
			ret.Add("quantity_packed", Me._quantity_packed)
			Return ret
		End Function
		''' <summary>
		''' colidx maps column names to reader ordinals, and a column missing from it leaves its
		''' field unchanged. Typed getters are used, so each column must hold an integer, string or
		''' decimal as read here; NULL becomes Nothing, which is 0 for the Integer and Decimal
		''' fields.
		''' </summary>
		Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As System.Collections.Generic.Dictionary(Of String, Integer))
			Dim i As Integer = 0
			If colidx.TryGetValue("salesorderlotno", i) Then
				If reader.IsDBNull(i) Then
					Me._salesorderlotno = Nothing
				Else
					Me._salesorderlotno = reader.GetInt32(i)
				End If
			End If
			If colidx.TryGetValue("salesorderdetailno", i) Then
				If reader.IsDBNull(i) Then
					Me._salesorderdetailno = Nothing
				Else
					Me._salesorderdetailno = reader.GetInt32(i)
				End If
			End If
			If colidx.TryGetValue("lot_reference", i) Then
				If reader.IsDBNull(i) Then
					Me._lot_reference = Nothing
				Else
					Me._lot_reference = reader.GetString(i)
				End If
			End If
			If colidx.TryGetValue("lotno", i) Then
				If reader.IsDBNull(i) Then
					Me._lotno = Nothing
				Else
					Me._lotno = reader.GetInt32(i)
				End If
			End If
			If colidx.TryGetValue("quantity", i) Then
				If reader.IsDBNull(i) Then
					Me._quantity = Nothing
				Else
					' Stored decimals above the maximum are capped through Math.Min, but nothing
					' raises values below the minimum, and no notification is raised.
					Me._quantity = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(18, 6))
				End If
			End If
			If colidx.TryGetValue("quantity_invoiced", i) Then
				If reader.IsDBNull(i) Then
					Me._quantity_invoiced = Nothing
				Else
					Me._quantity_invoiced = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(18, 6))
				End If
			End If
			If colidx.TryGetValue("quantity_allocated", i) Then
				If reader.IsDBNull(i) Then
					Me._quantity_allocated = Nothing
				Else
					Me._quantity_allocated = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(18, 6))
				End If
			End If
			If colidx.TryGetValue("quantity_packed", i) Then
				If reader.IsDBNull(i) Then
					Me._quantity_packed = Nothing
				Else
					Me._quantity_packed = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(18, 6))
				End If
			End If
		End Sub

#End Region

	End Class
End Namespace
