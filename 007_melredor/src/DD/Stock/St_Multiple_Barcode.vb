' Maps one row of the ST_MULTIPLE_BARCODE table to typed properties, keyed by the integer stmbno,
' with optional links to a stock record, a unit-price record and a lot record. Each setter first
' normalises its input (truncating strings, turning 0 ids into Nothing, clamping quantity), then
' passes it through PropertyModify, and calls PropertyHasChanged only when the stored value really
' differs. Each linked id is paired with a cached object that is loaded through the _ddx context,
' either by an explicit load call or on first access when __AutoLoad is on. Changing an id clears
' its cached object. Rows come in through _FromSQLReader or _FromDictionary, which write the
' backing fields directly and skip all setter logic; _ToDictionary writes the seven columns back
' out.
#If 1 Then
Imports melredor.Stock
Imports System.ComponentModel
Imports System.Runtime.Serialization

Namespace DD.Stock


	''' <summary>
	''' The St_Multiple_Barcode object represents a record in the ST_MULTIPLE_BARCODE table.
	''' </summary>
	<Serializable, DataContract()> _
	Public Class St_Multiple_Barcode
		Inherits DDbase

#Region " DBMS metadata "

		''' <summary>
		''' IgnoreDataMember keeps this table-name metadata out of the serialized data contract.
		''' </summary>
		<IgnoreDataMember()> _
		Public Overrides ReadOnly Property __table() As String
			Get
				Return "ST_MULTIPLE_BARCODE"
			End Get
		End Property


		''' <summary>
		''' Setting the primary key goes through the stmbno setter, so it runs PropertyModify and
		''' change notification; CType throws if the value cannot convert to Integer.
		''' </summary>
		<IgnoreDataMember()> _
		Public Overrides Property __primarykey() As Object
			Get
				Return stmbno
			End Get
			Set(ByVal value As Object)
				stmbno = CType(value, Integer) ' Auto
			End Set
		End Property

		<IgnoreDataMember()> _
		Public Overrides ReadOnly Property __pkcolname() As String
			Get
				Return "stmbno"
			End Get
		End Property

		''' <summary>
		''' Plain string form of the key, e.g. 42 gives "42".
		''' </summary>
		Public ReadOnly Property stmbno_NiceID() As String
			Get
				Return stmbno.ToString
			End Get
		End Property

#End Region

		''' <summary>
		''' Holds 0 until a row is loaded or a value is assigned.
		''' </summary>
		Dim _stmbno As Integer
		<DataMember()> _
		Public Overridable Property stmbno() As Integer
			Get
				Return _stmbno
			End Get
			Set(ByVal value As Integer)

				Dim changed As Boolean = False

				' The value PropertyModify returns, not the caller's argument, is what gets
				' compared and stored.
				value = PropertyModify("stmbno", value) ' Auto

				' Assigning the value already held raises no change notification.
				If Me._stmbno <> value Then
					changed = True
				End If

				If changed Then
					Me._stmbno = value
					PropertyHasChanged("stmbno")
				End If


			End Set
		End Property

		Dim _barcode As String
		<DataMember()> _
		Public Overridable Property barcode() As String
			Get
				Return _barcode
			End Get
			Set(ByVal value As String)

				Dim changed As Boolean = False

				' Cuts input to 25 characters, so a 30-character code keeps its first 25.
				' Truncation alone marks the property changed, so the notification fires even when
				' the cut result equals the stored value.
				If Not value Is Nothing AndAlso value.Length > 25 Then
					value = Left(value, 25)
					changed = True
				End If

				value = PropertyModify("barcode", value) ' Auto

				' Nothing is handled separately because Equals cannot be called on a null string.
				' Nothing over Nothing counts as no change, and non-null strings are compared
				' case-sensitively.
				If value Is Nothing Then
					If Me._barcode IsNot Nothing Then
						changed = True
					End If
				ElseIf value.Equals(Me._barcode) = False Then
					changed = True
				End If

				If changed Then
					Me._barcode = value
					PropertyHasChanged("barcode")
				End If


			End Set
		End Property

		Dim _stockno As Integer?
		<DataMember()> _
		Public Overridable Property stockno() As Integer?
			Get
				Return _stockno
			End Get
			Set(ByVal value As Integer?)

				' A 0 id is treated like no link and stored as Nothing, so 0 can never be kept as
				' a stock number.
				If value Is Nothing OrElse (value = 0) Then
					value = Nothing
				End If

				Dim changed As Boolean = False

				value = PropertyModify("stockno", value) ' Auto

				If value Is Nothing Then
					If Me._stockno IsNot Nothing Then
						changed = True
					End If
				ElseIf value.Equals(Me._stockno) = False Then
					changed = True
				End If

				If changed Then
					' The STMASTER existence check runs only when a context is attached, the new
					' id is non-null, the context is not loading, and __checkForeignExists is on.
					' Throwing here leaves the old id and cached object untouched, because the
					' assignment comes after.
					If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And Me.__checkForeignExists) AndAlso Not (_ddx.Exists(Of Global.melredor.Stock.Stmaster)(value)) Then
						Throw New DatabaseNotFoundException(String.Format("STMASTER #{0} Does Not Exist In Database [St_Multiple_Barcode]", value))
					End If

					' Drops the cached stock object so the next Stock access fetches the record
					' for the new id instead of returning the old one.
					Me._Stock = Nothing
					Me._stockno = value
					PropertyHasChanged("stockno")
				End If


			End Set
		End Property


		''' <summary>
		''' The cached STMASTER record is excluded from both the data contract and JSON, so
		''' serialized output carries only stockno.
		''' </summary>
		Dim _Stock As Stmaster = Nothing
		<Browsable(True), IgnoreDataMember(), Newtonsoft.Json.JsonIgnore()> _
		Public Overridable ReadOnly Property Stock() As Global.melredor.Stock.Stmaster
			Get
				' With no id, returns Nothing without touching the context or the __AutoLoad
				' setting.
				If _stockno Is Nothing Then
					Return Nothing
				End If

				If _Stock Is Nothing Then
					' If _ddx is Nothing, loadStock returns quietly in auto-load mode, so this
					' getter can return Nothing even though stockno is set.
					If __AutoLoad Then
						loadStock()
					Else
						Throw New Exception("Attempted to access Stock before calling loadStock [STMASTER]")
					End If
				End If

				Return Me._Stock
			End Get
		End Property

		Public ReadOnly Property stockno_NiceID() As String
			Get
				If stockno Is Nothing Then
					Return Nothing
				End If

				Return stockno.ToString
			End Get
		End Property

		''' <summary>
		''' Reports only whether an object is cached, not whether stockno is set.
		''' </summary>
		Public Function isloadedStock() As Boolean

			If _Stock Is Nothing Then
				Return False
			End If

			Return True
		End Function

		Public Sub unloadStock()

			_Stock = Nothing
		End Sub

		''' <summary>
		''' reload forces a fetch even when an object is cached; cached chooses LoadCached over
		''' Load.
		''' </summary>
		Public Sub loadStock(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)

			Dim loadctx As MelreDorContext = _ddx
			' Without a context, auto-load mode gives up silently, while explicit loading throws.
			If loadctx Is Nothing Then
				If __AutoLoad Then
					Exit Sub
				Else
					Throw New Exception("_ddx DataContext not set - loadStock")
				End If
			End If

			If Me._stockno Is Nothing Then
				Me._Stock = Nothing
			ElseIf Me._Stock Is Nothing OrElse reload OrElse (Me._Stock IsNot Nothing AndAlso Me._Stock.__primarykey <> Me._stockno) Then ' foreign load
				If cached Then
					Me._Stock = loadctx.LoadCached(Of Global.melredor.Stock.Stmaster)(Me._stockno)
				Else
					Me._Stock = loadctx.Load(Of Global.melredor.Stock.Stmaster)(Me._stockno)
				End If
			End If

		End Sub

		''' <summary>
		''' Sets the object and the id together, with no existence check and no PropertyModify. A
		''' reference change first marks the property changed, but an id that matches the stored one
		''' overrides that. For example, passing a different Stmaster instance whose key is 5 while
		''' stockno is already 5 raises no notification. Passing Nothing clears both fields and
		''' always notifies.
		''' </summary>
		Public Sub setStock(ByVal ob As Global.melredor.Stock.Stmaster)
			Dim changed As Boolean

			If isloadedStock() Then
				' Stock is already loaded on this branch, so the getter returns the cache without
				' triggering a load.
				If Not (Me.Stock Is ob) Then
					changed = True
				Else
					changed = False
				End If
			Else
				changed = True
			End If

			Me._Stock = ob
			If ob Is Nothing Then
				Me._stockno = Nothing
			ElseIf Me._stockno IsNot Nothing AndAlso Me._stockno = CType(ob, Stmaster).__primarykey Then
				changed = False
			Else
				' The new object's key becomes the stored id; Convert.ToInt32 throws if the key is
				' not numeric.
				Me._stockno = Convert.ToInt32(CType(ob, Stmaster).__primarykey)
				changed = True
			End If

			If changed Then
				PropertyHasChanged("stockno")
			End If
		End Sub

		''' <summary>
		''' Follows the same zero-to-Nothing, existence-check and cache-clearing rules as stockno,
		''' but against STOCK_UNIT_PRICE.
		''' </summary>
		Dim _unitno As Integer?
		<DataMember()> _
		Public Overridable Property unitno() As Integer?
			Get
				Return _unitno
			End Get
			Set(ByVal value As Integer?)

				If value Is Nothing OrElse (value = 0) Then
					value = Nothing
				End If

				Dim changed As Boolean = False

				value = PropertyModify("unitno", value) ' Auto

				If value Is Nothing Then
					If Me._unitno IsNot Nothing Then
						changed = True
					End If
				ElseIf value.Equals(Me._unitno) = False Then
					changed = True
				End If

				If changed Then
					If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And Me.__checkForeignExists) AndAlso Not (_ddx.Exists(Of Global.melredor.Stock.Stock_Unit_Price)(value)) Then
						Throw New DatabaseNotFoundException(String.Format("STOCK_UNIT_PRICE #{0} Does Not Exist In Database [St_Multiple_Barcode]", value))
					End If

					' Clearing the cache here makes the next Unit access reload for the new id.
					Me._Unit = Nothing
					Me._unitno = value
					PropertyHasChanged("unitno")
				End If


			End Set
		End Property


		Dim _Unit As Stock_Unit_Price = Nothing
		<Browsable(True), IgnoreDataMember(), Newtonsoft.Json.JsonIgnore()> _
		Public Overridable ReadOnly Property Unit() As Global.melredor.Stock.Stock_Unit_Price
			Get
				If _unitno Is Nothing Then
					Return Nothing
				End If

				' Same rule as Stock: load on demand only in auto-load mode; otherwise the caller
				' must call loadUnit first.
				If _Unit Is Nothing Then
					If __AutoLoad Then
						loadUnit()
					Else
						Throw New Exception("Attempted to access Unit before calling loadUnit [STOCK_UNIT_PRICE]")
					End If
				End If

				Return Me._Unit
			End Get
		End Property

		Public ReadOnly Property unitno_NiceID() As String
			Get
				If unitno Is Nothing Then
					Return Nothing
				End If

				Return unitno.ToString
			End Get
		End Property

		Public Function isloadedUnit() As Boolean

			If _Unit Is Nothing Then
				Return False
			End If

			Return True
		End Function

		Public Sub unloadUnit()

			_Unit = Nothing
		End Sub

		Public Sub loadUnit(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)

			Dim loadctx As MelreDorContext = _ddx
			If loadctx Is Nothing Then
				If __AutoLoad Then
					Exit Sub
				Else
					Throw New Exception("_ddx DataContext not set - loadUnit")
				End If
			End If

			If Me._unitno Is Nothing Then
				Me._Unit = Nothing
			ElseIf Me._Unit Is Nothing OrElse reload OrElse (Me._Unit IsNot Nothing AndAlso Me._Unit.__primarykey <> Me._unitno) Then ' foreign load
				If cached Then
					Me._Unit = loadctx.LoadCached(Of Global.melredor.Stock.Stock_Unit_Price)(Me._unitno)
				Else
					Me._Unit = loadctx.Load(Of Global.melredor.Stock.Stock_Unit_Price)(Me._unitno)
				End If
			End If

		End Sub

		''' <summary>
		''' Uses the same change rules as setStock: a matching id suppresses the notification even
		''' when the object reference differs.
		''' </summary>
		Public Sub setUnit(ByVal ob As Global.melredor.Stock.Stock_Unit_Price)
			Dim changed As Boolean

			If isloadedUnit() Then
				If Not (Me.Unit Is ob) Then
					changed = True
				Else
					changed = False
				End If
			Else
				changed = True
			End If

			Me._Unit = ob
			If ob Is Nothing Then
				Me._unitno = Nothing
			ElseIf Me._unitno IsNot Nothing AndAlso Me._unitno = CType(ob, Stock_Unit_Price).__primarykey Then
				changed = False
			Else
				Me._unitno = Convert.ToInt32(CType(ob, Stock_Unit_Price).__primarykey)
				changed = True
			End If

			If changed Then
				PropertyHasChanged("unitno")
			End If
		End Sub

		Dim _quantity As Decimal
		<DataMember()> _
		Public Overridable Property quantity() As Decimal
			Get
				Return _quantity
			End Get
			Set(ByVal value As Decimal)

				Dim changed As Boolean = False

				' Values above the largest number that fits precision 18, scale 6 are clamped.
				' Clamping is skipped while the context is loading, but it always applies when no
				' context is attached.
				If value > Main.MaxValuePrecisionScale(18, 6) Then
					If _ddx Is Nothing OrElse Not _ddx._loading Then
						value = Main.MaxValuePrecisionScale(18, 6)
					End If
				End If

				' The lower bound is handled the same way, using the matching minimum.
				If value < Main.MinValuePrecisionScale(18, 6) Then
					If _ddx Is Nothing OrElse Not _ddx._loading Then
						value = Main.MinValuePrecisionScale(18, 6)
					End If
				End If

				value = PropertyModify("quantity", value) ' Auto

				' Decimal comparison is numeric, so replacing 1.0 with 1.00 is not treated as a
				' change.
				If Me._quantity <> value Then
					changed = True
				End If

				If changed Then
					Me._quantity = value
					PropertyHasChanged("quantity")
				End If


			End Set
		End Property

		''' <summary>
		''' Follows the same link rules as stockno, checked against STOCK_LOT.
		''' </summary>
		Dim _lotno As Integer?
		<DataMember()> _
		Public Overridable Property lotno() As Integer?
			Get
				Return _lotno
			End Get
			Set(ByVal value As Integer?)

				If value Is Nothing OrElse (value = 0) Then
					value = Nothing
				End If

				Dim changed As Boolean = False

				value = PropertyModify("lotno", value) ' Auto

				If value Is Nothing Then
					If Me._lotno IsNot Nothing Then
						changed = True
					End If
				ElseIf value.Equals(Me._lotno) = False Then
					changed = True
				End If

				If changed Then
					If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And Me.__checkForeignExists) AndAlso Not (_ddx.Exists(Of Global.melredor.Stock.Stock_Lot)(value)) Then
						Throw New DatabaseNotFoundException(String.Format("STOCK_LOT #{0} Does Not Exist In Database [St_Multiple_Barcode]", value))
					End If

					' Dropping the cached lot keeps Lot from returning the record of the previous
					' lotno.
					Me._Lot = Nothing
					Me._lotno = value
					PropertyHasChanged("lotno")
				End If


			End Set
		End Property


		Dim _Lot As Stock_Lot = Nothing
		<Browsable(True), IgnoreDataMember(), Newtonsoft.Json.JsonIgnore()> _
		Public Overridable ReadOnly Property Lot() As Global.melredor.Stock.Stock_Lot
			Get
				If _lotno Is Nothing Then
					Return Nothing
				End If

				If _Lot Is Nothing Then
					If __AutoLoad Then
						loadLot()
					Else
						Throw New Exception("Attempted to access Lot before calling loadLot [STOCK_LOT]")
					End If
				End If

				Return Me._Lot
			End Get
		End Property

		Public ReadOnly Property lotno_NiceID() As String
			Get
				If lotno Is Nothing Then
					Return Nothing
				End If

				Return lotno.ToString
			End Get
		End Property

		Public Function isloadedLot() As Boolean

			If _Lot Is Nothing Then
				Return False
			End If

			Return True
		End Function

		Public Sub unloadLot()

			_Lot = Nothing
		End Sub

		Public Sub loadLot(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)

			Dim loadctx As MelreDorContext = _ddx
			If loadctx Is Nothing Then
				If __AutoLoad Then
					Exit Sub
				Else
					Throw New Exception("_ddx DataContext not set - loadLot")
				End If
			End If

			If Me._lotno Is Nothing Then
				Me._Lot = Nothing
			ElseIf Me._Lot Is Nothing OrElse reload OrElse (Me._Lot IsNot Nothing AndAlso Me._Lot.__primarykey <> Me._lotno) Then ' foreign load
				If cached Then
					Me._Lot = loadctx.LoadCached(Of Global.melredor.Stock.Stock_Lot)(Me._lotno)
				Else
					Me._Lot = loadctx.Load(Of Global.melredor.Stock.Stock_Lot)(Me._lotno)
				End If
			End If

		End Sub

		''' <summary>
		''' A matching id suppresses notification; passing Nothing clears both lotno and the cached
		''' lot.
		''' </summary>
		Public Sub setLot(ByVal ob As Global.melredor.Stock.Stock_Lot)
			Dim changed As Boolean

			If isloadedLot() Then
				If Not (Me.Lot Is ob) Then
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
			ElseIf Me._lotno IsNot Nothing AndAlso Me._lotno = CType(ob, Stock_Lot).__primarykey Then
				changed = False
			Else
				Me._lotno = Convert.ToInt32(CType(ob, Stock_Lot).__primarykey)
				changed = True
			End If

			If changed Then
				PropertyHasChanged("lotno")
			End If
		End Sub

		Dim _note As String
		<DataMember()> _
		Public Overridable Property note() As String
			Get
				Return _note
			End Get
			Set(ByVal value As String)

				Dim changed As Boolean = False

				' Truncates to 50 characters, and truncation by itself counts as a change, as with
				' barcode.
				If Not value Is Nothing AndAlso value.Length > 50 Then
					value = Left(value, 50)
					changed = True
				End If

				value = PropertyModify("note", value) ' Auto

				If value Is Nothing Then
					If Me._note IsNot Nothing Then
						changed = True
					End If
				ElseIf value.Equals(Me._note) = False Then
					changed = True
				End If

				If changed Then
					Me._note = value
					PropertyHasChanged("note")
				End If


			End Set
		End Property


#Region " Data Dictionary "

		''' <summary>
		''' Maps each field name to its type for SanitizeDictionary. The link names Stock, Unit and
		''' Lot are listed with the Integer? type of their ids rather than their object types.
		''' </summary>
		Private Shared Function _Fields() As Dictionary(Of String, Type)
			Dim dict As New Dictionary(Of String, Type)(7)

			dict("stmbno") = GetType(Integer)
			dict("barcode") = GetType(String)
			dict("stockno") = GetType(Integer?)
			dict("Stock") = GetType(Integer?)
			dict("unitno") = GetType(Integer?)
			dict("Unit") = GetType(Integer?)
			dict("quantity") = GetType(Decimal)
			dict("lotno") = GetType(Integer?)
			dict("Lot") = GetType(Integer?)
			dict("note") = GetType(String)

			Return dict
		End Function
		''' <summary>
		''' In _FromDictionary, the sanitized result replaces the caller's dictionary before any
		''' field is read.
		''' </summary>
		Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
			Return SanitizeDictionary(_Fields, dict)
		End Function

		''' <summary>
		''' Writes backing fields directly, with no truncation, clamping, zero-to-Nothing, existence
		''' checks, PropertyModify or notifications. Keys missing from the dictionary leave their
		''' fields as they were, and DBNull clears a field.
		''' </summary>
		Public Overloads Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
			If sanitize Then dict = _SanitizeDictionary(dict)
			Dim oval As Object = Nothing

			If dict.TryGetValue("stmbno", oval) Then
				If oval Is DBNull.Value Then
					' For the non-nullable Integer and Decimal fields, Nothing stores 0.
					Me._stmbno = Nothing
				Else
					' CType throws InvalidCastException when the value cannot convert to the
					' field's type.
					Me._stmbno = CType(oval, Integer)
				End If
			End If

			If dict.TryGetValue("barcode", oval) Then
				If oval Is DBNull.Value Then
					Me._barcode = Nothing
				Else
					Me._barcode = CType(oval, String)
				End If
			End If

			If dict.TryGetValue("stockno", oval) Then
				If oval Is DBNull.Value Then
					Me._stockno = Nothing
				Else
					' A 0 here is stored as 0, unlike the setter, which would turn it into
					' Nothing.
					Me._stockno = CType(oval, Integer?)
				End If
			End If

			If dict.TryGetValue("unitno", oval) Then
				If oval Is DBNull.Value Then
					Me._unitno = Nothing
				Else
					Me._unitno = CType(oval, Integer?)
				End If
			End If

			If dict.TryGetValue("quantity", oval) Then
				If oval Is DBNull.Value Then
					Me._quantity = Nothing
				Else
					Me._quantity = CType(oval, Decimal)
				End If
			End If

			If dict.TryGetValue("lotno", oval) Then
				If oval Is DBNull.Value Then
					Me._lotno = Nothing
				Else
					Me._lotno = CType(oval, Integer?)
				End If
			End If

			If dict.TryGetValue("note", oval) Then
				If oval Is DBNull.Value Then
					Me._note = Nothing
				Else
					Me._note = CType(oval, String)
				End If
			End If

		End Sub

		''' <summary>
		''' Emits only the seven column fields, with no entries for the linked objects; absent ids
		''' appear as Nothing rather than DBNull.
		''' </summary>
		Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
			Dim dict As New Dictionary(Of String, Object)(7)

			dict("stmbno") = Me._stmbno
			dict("barcode") = Me._barcode
			dict("stockno") = Me._stockno
			dict("unitno") = Me._unitno
			dict("quantity") = Me._quantity
			dict("lotno") = Me._lotno
			dict("note") = Me._note

			Return dict
		End Function

#End Region

#Region " Data Reader "

		''' <summary>
		''' Reads only the columns present in colidx, a map from column name to reader ordinal. As
		''' with _FromDictionary, setters and notifications are bypassed.
		''' </summary>
		Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))

			' -- integer
			Dim sqlOrdinal As Integer = 0

			If colidx.TryGetValue("stmbno", sqlOrdinal) Then
				If reader.IsDBNull(sqlOrdinal) Then
					Me._stmbno = Nothing
				Else
					' GetInt32 requires the column to be a 32-bit integer and throws otherwise.
					Me._stmbno = reader.GetInt32(sqlOrdinal)
				End If
			End If

			' -- varchar
			If colidx.TryGetValue("barcode", sqlOrdinal) Then
				If reader.IsDBNull(sqlOrdinal) Then
					Me._barcode = Nothing
				Else
					Me._barcode = reader.GetString(sqlOrdinal)
				End If
			End If

			' -- int
			If colidx.TryGetValue("stockno", sqlOrdinal) Then
				If reader.IsDBNull(sqlOrdinal) Then
					Me._stockno = Nothing
				Else
					Me._stockno = reader.GetInt32(sqlOrdinal)
				End If
			End If

			' -- int
			If colidx.TryGetValue("unitno", sqlOrdinal) Then
				If reader.IsDBNull(sqlOrdinal) Then
					Me._unitno = Nothing
				Else
					Me._unitno = reader.GetInt32(sqlOrdinal)
				End If
			End If

			' -- numeric
			If colidx.TryGetValue("quantity", sqlOrdinal) Then
				If reader.IsDBNull(sqlOrdinal) Then
					Me._quantity = Nothing
				Else
					' Only the upper precision limit is applied on read; the lower clamp used by
					' the setter is not.
					Me._quantity = Math.Min(reader.GetDecimal(sqlOrdinal), Main.MaxValuePrecisionScale(18, 6)) ' precision
				End If
			End If

			' -- int
			If colidx.TryGetValue("lotno", sqlOrdinal) Then
				If reader.IsDBNull(sqlOrdinal) Then
					Me._lotno = Nothing
				Else
					Me._lotno = reader.GetInt32(sqlOrdinal)
				End If
			End If

			' -- varchar
			If colidx.TryGetValue("note", sqlOrdinal) Then
				If reader.IsDBNull(sqlOrdinal) Then
					Me._note = Nothing
				Else
					Me._note = reader.GetString(sqlOrdinal)
				End If
			End If
		End Sub

#End Region

	End Class

End Namespace
#End If
