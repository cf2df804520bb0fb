' Represents one row of the ST_GOODS_RECEIVING_COST table as a change-tracked entity built on
' DDbase, with money columns, two text columns and four nullable foreign keys to goods receiving,
' supplier, VAT and currency records. Setters normalise input where the column needs it (zero keys
' become Nothing, decimals are clamped, strings are cut to 255 characters), pass it through
' PropertyModify, and call PropertyHasChanged when the stored value changes or a string was cut.
' Each foreign key has a cached related object. The cache is cleared when the key setter changes
' the key and is filled lazily by the matching load method through the MelreDorContext in _ddx, or
' directly by the matching set method. The dictionary and data-reader methods write the backing
' fields directly, skipping the setters, so filling an object raises no change notifications and
' runs no existence checks.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

Namespace DD.Stock
''' <summary>
'''              TABLE: ST_GOODS_RECEIVING_COST
''' </summary>
<Serializable>
<DataContract>
Public Class St_Goods_Receiving_Cost
	Inherits DDbase

	<IgnoreDataMember>	Public Overrides ReadOnly Property __table As String
		Get
			Return "ST_GOODS_RECEIVING_COST"
		End Get
	End Property
	''' <summary>
	''' __primarykey maps to grvcostno, so writing it goes through the grvcostno setter with its
	''' PropertyModify hook and change notification; __pkcolname names the same column.
	''' </summary>
	<IgnoreDataMember>	Public Overrides Property __primarykey As Object
		Get
			Return grvcostno
		End Get
		Set(ByVal value As Object)
  			grvcostno = value
		End Set
	End Property

	<IgnoreDataMember>	Public Overrides ReadOnly Property __pkcolname As String
		Get
			Return "grvcostno"
		End Get
	End Property
    Public ReadOnly Property grvcostno_NiceID As String
        Get
            Return grvcostno.ToString
        End Get
    End Property
	<DataMember>	Public Overridable Property grvcostno As Integer
		Get
			Return _grvcostno
		End Get
		Set(ByVal value As Integer)
			Dim __changed As Boolean = False
			' PropertyModify runs before the comparison, so the change check and the notification
			' see whatever value it returns rather than the caller's value.
			value = PropertyModify("grvcostno", value)

			If _grvcostno <> value Then
				__changed = True
			End If

			If __changed Then
				_grvcostno = value
				PropertyHasChanged("grvcostno")
			End If
		End Set
	End Property
	''' <summary>
	''' Caches the goods receiving record for grvno; the grvno setter clears it, and loadGrv or
	''' setGrv fills it.
	''' </summary>
	Private _Grv As Global.melredor.Stock.St_Goods_Receiving = Nothing
	<DataMember>	Public Overridable Property grvno As Integer?
		Get
			Return _grvno
		End Get
		Set(ByVal value As Integer?)
			' A key of 0 is stored as Nothing, so grvno = 0 and grvno = Nothing end in the same
			' state; when value is already Nothing the comparison yields Nothing and the branch is
			' skipped.
			If value = 0 Then
				value = Nothing
			End If
			Dim __changed As Boolean = False
			value = PropertyModify("grvno", value)

			If value Is Nothing Then
				If _grvno IsNot Nothing Then
					__changed = True
				End If
			Else
				' Equals on Integer? compares values, so setting 12 when 12 is already stored
				' raises nothing.
				If Not value.Equals(_grvno) Then
					__changed = True
				End If
			End If

			If __changed Then
				' The existence check only runs when a context is attached, the new key is not
				' Nothing, the context is not loading and __checkForeignExists is set; otherwise
				' any key is accepted. A failed check throws before either the key or the cached
				' Grv is touched.
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Stock.St_Goods_Receiving)(value) Then
					Throw New DatabaseNotFoundException(String.Format("ST_GOODS_RECEIVING #{0} Does Not Exist In Database [St_Goods_Receiving_Cost]", value))
				End If
				' Dropping the cached record makes the next Grv read load the record for the new
				' key instead of returning the one for the old key.
				_Grv = Nothing
				_grvno = value
				PropertyHasChanged("grvno")
			End If
		End Set
	End Property
	''' <summary>
	''' Returns Nothing when no key is set. With __AutoLoad it loads on first read, but loadGrv
	''' returns quietly when no context is attached, so it can still return Nothing for a set key.
	''' Without __AutoLoad, callers must call loadGrv first or this throws. It returns the cached
	''' object without comparing its key to _grvno.
	''' </summary>
	<Browsable(True)> <JsonIgnore> <IgnoreDataMember> Public Overridable ReadOnly Property Grv As Global.melredor.Stock.St_Goods_Receiving
		Get
			If _grvno Is Nothing Then
				Return Nothing
			End If
			If _Grv Is Nothing Then
				If __AutoLoad Then
					loadGrv()
				Else
					Throw New Exception("Attempted to access Grv before calling loadGrv [ST_GOODS_RECEIVING]")
				End If
			End If
			Return _Grv
		End Get
	End Property
	Public ReadOnly Property grvno_NiceID As String
		Get
			If grvno Is Nothing Then
				Return Nothing
			End If
			Return grvno.ToString
		End Get
	End Property
	Public Function isloadedGrv() As Boolean
		If _Grv Is Nothing Then
			Return False
		Else
			Return True
		End If
	End Function

	''' <summary>
	''' Only drops the cache; grvno keeps its value and no change is raised.
	''' </summary>
	Public Sub unloadGrv()
		_Grv = Nothing
	End Sub

	''' <summary>
	''' Returns early only when a record is already cached, reload is False and that record's
	''' primary key still equals _grvno; otherwise it fetches through LoadCached when cached is True
	''' or Load when not. Example: a record with key 7 is cached and _FromDictionary then set _grvno
	''' to 9, so the keys differ and it reloads for 9.
	''' </summary>
	Public Sub loadGrv(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
		Dim ddx As MelreDorContext = _ddx
		' Without a context, auto-load mode returns with nothing loaded, while an explicit call
		' throws.
		If ddx Is Nothing Then
			If __AutoLoad Then
				Return
			End If
			Throw New Exception("_ddx DataContext not set - loadGrv")
		End If
		If _grvno Is Nothing Then
			_Grv = Nothing
			Return
		End If
		If _Grv IsNot Nothing Then
			If Not reload Then
				If _Grv Is Nothing OrElse _Grv.__primarykey <> _grvno Then
				Else
					Return
				End If
			End If
		End If
		If cached Then
			_Grv = ddx.LoadCached(Of Global.melredor.Stock.St_Goods_Receiving)(_grvno)
		Else
			_Grv = ddx.Load(Of Global.melredor.Stock.St_Goods_Receiving)(_grvno)
		End If
		Return
	End Sub

	''' <summary>
	''' Stores the object and copies its primary key into _grvno directly, skipping PropertyModify
	''' and the existence check. With _grvno 5 and an object whose key is 5, nothing is raised even
	''' though the cached object is replaced; with key 8, _grvno becomes 8 and grvno is reported.
	''' Passing Nothing clears both and normally reports a change.
	''' </summary>
	Public Sub setGrv(ByVal ob As Global.melredor.Stock.St_Goods_Receiving)

        Dim changed As Boolean
        If isloadedGrv() Then
            If Not (Grv Is ob) Then
                'they are different - changed=true
                changed = True
            End If
        Else
            'always changed if not loaded
            changed = True
        End If

        _Grv = ob
        If ob Is Nothing Then
            _grvno = Nothing
        Else
            If Not _grvno Is Nothing AndAlso _grvno = ob.__primarykey Then
                changed = False
            Else
                ' Convert.ToInt32 turns the Object key into the Integer held in _grvno.
                _grvno = Convert.ToInt32(ob.__primarykey)
                changed = True
            End If
        End If
        If changed Then
            PropertyHasChanged("grvno")
        End If
    End Sub
	''' <summary>
	''' Caches the CRMASTER record for supplierno on the same terms as _Grv: cleared when the key
	''' changes, filled by loadSupplier or setSupplier.
	''' </summary>
	Private _Supplier As Global.melredor.Supplier.Crmaster = Nothing
	<DataMember>	Public Overridable Property supplierno As Integer?
		Get
			Return _supplierno
		End Get
		Set(ByVal value As Integer?)
			' As with grvno, 0 becomes Nothing before PropertyModify sees it.
			If value = 0 Then
				value = Nothing
			End If
			Dim __changed As Boolean = False
			value = PropertyModify("supplierno", value)

			If value Is Nothing Then
				If _supplierno IsNot Nothing Then
					__changed = True
				End If
			Else
				If Not value.Equals(_supplierno) Then
					__changed = True
				End If
			End If

			If __changed Then
				' The key is checked against CRMASTER only under the same context, loading and
				' __checkForeignExists conditions as grvno.
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Supplier.Crmaster)(value) Then
					Throw New DatabaseNotFoundException(String.Format("CRMASTER #{0} Does Not Exist In Database [St_Goods_Receiving_Cost]", value))
				End If
				_Supplier = Nothing
				_supplierno = value
				PropertyHasChanged("supplierno")
			End If
		End Set
	End Property
	''' <summary>
	''' Throws when __AutoLoad is off and loadSupplier has not filled the cache; it does not compare
	''' the cached supplier's key with supplierno.
	''' </summary>
	<Browsable(True)> <JsonIgnore> <IgnoreDataMember> Public Overridable ReadOnly Property Supplier As Global.melredor.Supplier.Crmaster
		Get
			If _supplierno Is Nothing Then
				Return Nothing
			End If
			If _Supplier Is Nothing Then
				If __AutoLoad Then
					loadSupplier()
				Else
					Throw New Exception("Attempted to access Supplier before calling loadSupplier [CRMASTER]")
				End If
			End If
			Return _Supplier
		End Get
	End Property
	Public ReadOnly Property supplierno_NiceID As String
		Get
			If supplierno Is Nothing Then
				Return Nothing
			End If
			Return supplierno.ToString
		End Get
	End Property
	Public Function isloadedSupplier() As Boolean
		If _Supplier Is Nothing Then
			Return False
		Else
			Return True
		End If
	End Function

	Public Sub unloadSupplier()
		_Supplier = Nothing
	End Sub

	''' <summary>
	''' Skips the fetch only when the cached supplier's primary key still equals _supplierno and
	''' reload is False.
	''' </summary>
	Public Sub loadSupplier(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
		Dim ddx As MelreDorContext = _ddx
		If ddx Is Nothing Then
			If __AutoLoad Then
				Return
			End If
			Throw New Exception("_ddx DataContext not set - loadSupplier")
		End If
		If _supplierno Is Nothing Then
			_Supplier = Nothing
			Return
		End If
		If _Supplier IsNot Nothing Then
			If Not reload Then
				If _Supplier Is Nothing OrElse _Supplier.__primarykey <> _supplierno Then
				Else
					Return
				End If
			End If
		End If
		If cached Then
			_Supplier = ddx.LoadCached(Of Global.melredor.Supplier.Crmaster)(_supplierno)
		Else
			_Supplier = ddx.Load(Of Global.melredor.Supplier.Crmaster)(_supplierno)
		End If
		Return
	End Sub

	''' <summary>
	''' Bypasses PropertyModify and the CRMASTER existence check, and reports supplierno only when
	''' the new object's key differs from the one held.
	''' </summary>
	Public Sub setSupplier(ByVal ob As Global.melredor.Supplier.Crmaster)

        Dim changed As Boolean
        If isloadedSupplier() Then
            If Not (Supplier Is ob) Then
                'they are different - changed=true
                changed = True
            End If
        Else
            'always changed if not loaded
            changed = True
        End If

        _Supplier = ob
        If ob Is Nothing Then
            _supplierno = Nothing
        Else
            If Not _supplierno Is Nothing AndAlso _supplierno = ob.__primarykey Then
                changed = False
            Else
                _supplierno = Convert.ToInt32(ob.__primarykey)
                changed = True
            End If
        End If
        If changed Then
            PropertyHasChanged("supplierno")
        End If
    End Sub
	''' <summary>
	''' Values outside the limits Main returns for precision 12, scale 2 are replaced by the nearest
	''' limit unless the context is loading, so an over-limit value set during loading is kept as
	''' given. Two different over-limit inputs both store the limit, so only the first one raises a
	''' change.
	''' </summary>
	<DataMember>	Public Overridable Property amount_inc As Decimal
		Get
			Return _amount_inc
		End Get
		Set(ByVal value As Decimal)
			Dim __changed As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then
				 If _ddx Is Nothing OrElse Not _ddx._loading Then
			   		value = Main.MaxValuePrecisionScale(12, 2)
				 End If
			End If
			If value < Main.MinValuePrecisionScale(12, 2) Then
				 If _ddx Is Nothing OrElse Not _ddx._loading Then
			   		value = Main.MinValuePrecisionScale(12, 2)
				 End If
			End If
			value = PropertyModify("amount_inc", value)

			' Decimal equality ignores scale, so 1.5 and 1.50 count as the same value and raise
			' nothing.
			If _amount_inc <> value Then
				__changed = True
			End If

			If __changed Then
				_amount_inc = value
				PropertyHasChanged("amount_inc")
			End If
		End Set
	End Property
	''' <summary>
	''' Same clamping as amount_inc; PropertyModify receives the clamped value.
	''' </summary>
	<DataMember>	Public Overridable Property amount_exc As Decimal
		Get
			Return _amount_exc
		End Get
		Set(ByVal value As Decimal)
			Dim __changed As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then
				 If _ddx Is Nothing OrElse Not _ddx._loading Then
			   		value = Main.MaxValuePrecisionScale(12, 2)
				 End If
			End If
			If value < Main.MinValuePrecisionScale(12, 2) Then
				 If _ddx Is Nothing OrElse Not _ddx._loading Then
			   		value = Main.MinValuePrecisionScale(12, 2)
				 End If
			End If
			value = PropertyModify("amount_exc", value)

			If _amount_exc <> value Then
				__changed = True
			End If

			If __changed Then
				_amount_exc = value
				PropertyHasChanged("amount_exc")
			End If
		End Set
	End Property
	''' <summary>
	''' Caches the C_VATTABLE record for vatno, cleared and filled on the same terms as the other
	''' cached records.
	''' </summary>
	Private _Vat As Global.melredor.Common.C_Vattable = Nothing
	<DataMember>	Public Overridable Property vatno As Integer?
		Get
			Return _vatno
		End Get
		Set(ByVal value As Integer?)
			' Zero means no VAT record and is stored as Nothing.
			If value = 0 Then
				value = Nothing
			End If
			Dim __changed As Boolean = False
			value = PropertyModify("vatno", value)

			If value Is Nothing Then
				If _vatno IsNot Nothing Then
					__changed = True
				End If
			Else
				If Not value.Equals(_vatno) Then
					__changed = True
				End If
			End If

			If __changed Then
				' The key is checked against C_VATTABLE only under the same conditions as the
				' other keys.
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Common.C_Vattable)(value) Then
					Throw New DatabaseNotFoundException(String.Format("C_VATTABLE #{0} Does Not Exist In Database [St_Goods_Receiving_Cost]", value))
				End If
				_Vat = Nothing
				_vatno = value
				PropertyHasChanged("vatno")
			End If
		End Set
	End Property
	''' <summary>
	''' Lazy access follows the same rules as Grv; without __AutoLoad, loadVat must run first.
	''' </summary>
	<Browsable(True)> <JsonIgnore> <IgnoreDataMember> Public Overridable ReadOnly Property Vat As Global.melredor.Common.C_Vattable
		Get
			If _vatno Is Nothing Then
				Return Nothing
			End If
			If _Vat Is Nothing Then
				If __AutoLoad Then
					loadVat()
				Else
					Throw New Exception("Attempted to access Vat before calling loadVat [C_VATTABLE]")
				End If
			End If
			Return _Vat
		End Get
	End Property
	Public ReadOnly Property vatno_NiceID As String
		Get
			If vatno Is Nothing Then
				Return Nothing
			End If
			Return vatno.ToString
		End Get
	End Property
	Public Function isloadedVat() As Boolean
		If _Vat Is Nothing Then
			Return False
		Else
			Return True
		End If
	End Function

	Public Sub unloadVat()
		_Vat = Nothing
	End Sub

	''' <summary>
	''' Reuses the cached VAT record only while its primary key matches _vatno and reload is False.
	''' </summary>
	Public Sub loadVat(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
		Dim ddx As MelreDorContext = _ddx
		If ddx Is Nothing Then
			If __AutoLoad Then
				Return
			End If
			Throw New Exception("_ddx DataContext not set - loadVat")
		End If
		If _vatno Is Nothing Then
			_Vat = Nothing
			Return
		End If
		If _Vat IsNot Nothing Then
			If Not reload Then
				If _Vat Is Nothing OrElse _Vat.__primarykey <> _vatno Then
				Else
					Return
				End If
			End If
		End If
		If cached Then
			_Vat = ddx.LoadCached(Of Global.melredor.Common.C_Vattable)(_vatno)
		Else
			_Vat = ddx.Load(Of Global.melredor.Common.C_Vattable)(_vatno)
		End If
		Return
	End Sub

	''' <summary>
	''' Writes _vatno straight from the object's key, without PropertyModify or the existence check,
	''' and raises vatno only when that key differs.
	''' </summary>
	Public Sub setVat(ByVal ob As Global.melredor.Common.C_Vattable)

        Dim changed As Boolean
        If isloadedVat() Then
            If Not (Vat Is ob) Then
                'they are different - changed=true
                changed = True
            End If
        Else
            'always changed if not loaded
            changed = True
        End If

        _Vat = ob
        If ob Is Nothing Then
            _vatno = Nothing
        Else
            If Not _vatno Is Nothing AndAlso _vatno = ob.__primarykey Then
                changed = False
            Else
                _vatno = Convert.ToInt32(ob.__primarykey)
                changed = True
            End If
        End If
        If changed Then
            PropertyHasChanged("vatno")
        End If
    End Sub
	''' <summary>
	''' Stored as given after clamping; no code here computes it from amount_exc or the VAT record.
	''' </summary>
	<DataMember>	Public Overridable Property vat_amount As Decimal
		Get
			Return _vat_amount
		End Get
		Set(ByVal value As Decimal)
			Dim __changed As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then
				 If _ddx Is Nothing OrElse Not _ddx._loading Then
			   		value = Main.MaxValuePrecisionScale(12, 2)
				 End If
			End If
			If value < Main.MinValuePrecisionScale(12, 2) Then
				 If _ddx Is Nothing OrElse Not _ddx._loading Then
			   		value = Main.MinValuePrecisionScale(12, 2)
				 End If
			End If
			value = PropertyModify("vat_amount", value)

			If _vat_amount <> value Then
				__changed = True
			End If

			If __changed Then
				_vat_amount = value
				PropertyHasChanged("vat_amount")
			End If
		End Set
	End Property
	<DataMember>	Public Overridable Property reference As String
		Get
			Return _reference
		End Get
		Set(ByVal value As String)
			Dim __changed As Boolean = False
			' Strings longer than 255 characters are cut to their first 255 and the change is
			' forced, so a 300-character input whose first 255 characters match the stored value
			' still raises a change.
			If value IsNot Nothing AndAlso value.Length > 255 Then
				 value = value.Substring(0,255)
				 __changed = True
			End If
			value = PropertyModify("reference", value)

			If value Is Nothing Then
				If _reference IsNot Nothing Then
					__changed = True
				End If
			Else
				' String.Equals compares ordinally, so a difference only in letter case counts as
				' a change.
				If Not value.Equals(_reference) Then
					__changed = True
				End If
			End If

			If __changed Then
				_reference = value
				PropertyHasChanged("reference")
			End If
		End Set
	End Property
	''' <summary>
	''' Same 255-character cut and forced change as reference.
	''' </summary>
	<DataMember>	Public Overridable Property description As String
		Get
			Return _description
		End Get
		Set(ByVal value As String)
			Dim __changed As Boolean = False
			If value IsNot Nothing AndAlso value.Length > 255 Then
				 value = value.Substring(0,255)
				 __changed = True
			End If
			value = PropertyModify("description", value)

			If value Is Nothing Then
				If _description IsNot Nothing Then
					__changed = True
				End If
			Else
				If Not value.Equals(_description) Then
					__changed = True
				End If
			End If

			If __changed Then
				_description = value
				PropertyHasChanged("description")
			End If
		End Set
	End Property
	''' <summary>
	''' Caches the C_CURRENCY record for currencyno, cleared when the key changes and filled by
	''' loadCurrency or setCurrency.
	''' </summary>
	Private _Currency As Global.melredor.Common.C_Currency = Nothing
	<DataMember>	Public Overridable Property currencyno As Integer?
		Get
			Return _currencyno
		End Get
		Set(ByVal value As Integer?)
			If value = 0 Then
				value = Nothing
			End If
			Dim __changed As Boolean = False
			value = PropertyModify("currencyno", value)

			If value Is Nothing Then
				If _currencyno IsNot Nothing Then
					__changed = True
				End If
			Else
				If Not value.Equals(_currencyno) Then
					__changed = True
				End If
			End If

			If __changed Then
				' The key is checked against C_CURRENCY only when a context is attached, the
				' context is not loading and __checkForeignExists is set.
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Common.C_Currency)(value) Then
					Throw New DatabaseNotFoundException(String.Format("C_CURRENCY #{0} Does Not Exist In Database [St_Goods_Receiving_Cost]", value))
				End If
				_Currency = Nothing
				_currencyno = value
				PropertyHasChanged("currencyno")
			End If
		End Set
	End Property
	''' <summary>
	''' Throws without __AutoLoad unless loadCurrency has run; returns Nothing when currencyno is
	''' Nothing.
	''' </summary>
	<Browsable(True)> <JsonIgnore> <IgnoreDataMember> Public Overridable ReadOnly Property Currency As Global.melredor.Common.C_Currency
		Get
			If _currencyno Is Nothing Then
				Return Nothing
			End If
			If _Currency Is Nothing Then
				If __AutoLoad Then
					loadCurrency()
				Else
					Throw New Exception("Attempted to access Currency before calling loadCurrency [C_CURRENCY]")
				End If
			End If
			Return _Currency
		End Get
	End Property
	Public ReadOnly Property currencyno_NiceID As String
		Get
			If currencyno Is Nothing Then
				Return Nothing
			End If
			Return currencyno.ToString
		End Get
	End Property
	Public Function isloadedCurrency() As Boolean
		If _Currency Is Nothing Then
			Return False
		Else
			Return True
		End If
	End Function

	Public Sub unloadCurrency()
		_Currency = Nothing
	End Sub

	''' <summary>
	''' The cached currency is reused only while its key equals _currencyno and reload is False;
	''' cached chooses LoadCached over Load.
	''' </summary>
	Public Sub loadCurrency(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
		Dim ddx As MelreDorContext = _ddx
		If ddx Is Nothing Then
			If __AutoLoad Then
				Return
			End If
			Throw New Exception("_ddx DataContext not set - loadCurrency")
		End If
		If _currencyno Is Nothing Then
			_Currency = Nothing
			Return
		End If
		If _Currency IsNot Nothing Then
			If Not reload Then
				If _Currency Is Nothing OrElse _Currency.__primarykey <> _currencyno Then
				Else
					Return
				End If
			End If
		End If
		If cached Then
			_Currency = ddx.LoadCached(Of Global.melredor.Common.C_Currency)(_currencyno)
		Else
			_Currency = ddx.Load(Of Global.melredor.Common.C_Currency)(_currencyno)
		End If
		Return
	End Sub

	''' <summary>
	''' Notifies currencyno only when the object's key differs from the stored key; the existence
	''' check and PropertyModify are not applied.
	''' </summary>
	Public Sub setCurrency(ByVal ob As Global.melredor.Common.C_Currency)

        Dim changed As Boolean
        If isloadedCurrency() Then
            If Not (Currency Is ob) Then
                'they are different - changed=true
                changed = True
            End If
        Else
            'always changed if not loaded
            changed = True
        End If

        _Currency = ob
        If ob Is Nothing Then
            _currencyno = Nothing
        Else
            If Not _currencyno Is Nothing AndAlso _currencyno = ob.__primarykey Then
                changed = False
            Else
                _currencyno = Convert.ToInt32(ob.__primarykey)
                changed = True
            End If
        End If
        If changed Then
            PropertyHasChanged("currencyno")
        End If
    End Sub
	''' <summary>
	''' Held to the same precision-12, scale-2 range as the money columns; only the range is limited
	''' here, and no rounding is done.
	''' </summary>
	<DataMember>	Public Overridable Property currency_rate_of_exchange As Decimal
		Get
			Return _currency_rate_of_exchange
		End Get
		Set(ByVal value As Decimal)
			Dim __changed As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then
				 If _ddx Is Nothing OrElse Not _ddx._loading Then
			   		value = Main.MaxValuePrecisionScale(12, 2)
				 End If
			End If
			If value < Main.MinValuePrecisionScale(12, 2) Then
				 If _ddx Is Nothing OrElse Not _ddx._loading Then
			   		value = Main.MinValuePrecisionScale(12, 2)
				 End If
			End If
			value = PropertyModify("currency_rate_of_exchange", value)

			If _currency_rate_of_exchange <> value Then
				__changed = True
			End If

			If __changed Then
				_currency_rate_of_exchange = value
				PropertyHasChanged("currency_rate_of_exchange")
			End If
		End Set
	End Property
	''' <summary>
	''' Stored independently of amount_exc and the rate; nothing in this class multiplies or divides
	''' them.
	''' </summary>
	<DataMember>	Public Overridable Property currency_amount_exc As Decimal
		Get
			Return _currency_amount_exc
		End Get
		Set(ByVal value As Decimal)
			Dim __changed As Boolean = False
			If value > Main.MaxValuePrecisionScale(12, 2) Then
				 If _ddx Is Nothing OrElse Not _ddx._loading Then
			   		value = Main.MaxValuePrecisionScale(12, 2)
				 End If
			End If
			If value < Main.MinValuePrecisionScale(12, 2) Then
				 If _ddx Is Nothing OrElse Not _ddx._loading Then
			   		value = Main.MinValuePrecisionScale(12, 2)
				 End If
			End If
			value = PropertyModify("currency_amount_exc", value)

			If _currency_amount_exc <> value Then
				__changed = True
			End If

			If __changed Then
				_currency_amount_exc = value
				PropertyHasChanged("currency_amount_exc")
			End If
		End Set
	End Property
	''' <summary>
	''' Backing fields; the setters guard them, but _FromDictionary and _FromSQLReader write them
	''' directly.
	''' </summary>
	Private _grvcostno As Integer 
	Private _grvno As Integer? 
	Private _supplierno As Integer? 
	Private _amount_inc As Decimal 
	Private _amount_exc As Decimal 
	Private _vatno As Integer? 
	Private _vat_amount As Decimal 
	Private _reference As String 
	Private _description As String 
	Private _currencyno As Integer? 
	Private _currency_rate_of_exchange As Decimal 
	Private _currency_amount_exc As Decimal 

  
	''' <summary>
	''' Builds a fresh map of accepted dictionary keys to types on each call, for
	''' SanitizeDictionary. The navigation names Grv, Supplier, Vat and Currency are listed with
	''' type Integer?, the same as their key columns, while _FromDictionary reads only the key
	''' names.
	''' </summary>
	Private Shared Function _Fields() As Generic.Dictionary(Of String,Type)
		Dim Fields = New Generic.Dictionary(Of String, Type)(12)
		Fields.Add("grvcostno",GetType(Integer))
		Fields.Add("grvno",GetType(Integer?))
		Fields.Add("Grv",GetType(Integer?))
		Fields.Add("supplierno",GetType(Integer?))
		Fields.Add("Supplier",GetType(Integer?))
		Fields.Add("amount_inc",GetType(Decimal))
		Fields.Add("amount_exc",GetType(Decimal))
		Fields.Add("vatno",GetType(Integer?))
		Fields.Add("Vat",GetType(Integer?))
		Fields.Add("vat_amount",GetType(Decimal))
		Fields.Add("reference",GetType(String))
		Fields.Add("description",GetType(String))
		Fields.Add("currencyno",GetType(Integer?))
		Fields.Add("Currency",GetType(Integer?))
		Fields.Add("currency_rate_of_exchange",GetType(Decimal))
		Fields.Add("currency_amount_exc",GetType(Decimal))
		Return Fields
	End Function
	''' <summary>
	''' Hands the _Fields map and the raw dictionary to the shared SanitizeDictionary and returns
	''' its result; _FromDictionary uses it when sanitize is True.
	''' </summary>
	Public Shared Function _SanitizeDictionary(ByVal dict As Generic.Dictionary(Of String,Object)) As Generic.Dictionary(Of String,Object)
		Return SanitizeDictionary(_Fields(), dict)
	End Function

#Region "Dictionary Functions"
	''' <summary>
	''' Copies values straight into the backing fields, so there is no clamping, truncation,
	''' zero-to-Nothing mapping, PropertyModify call, existence check or change notification, and
	''' cached related objects stay in place. A missing key leaves the field as it was; DBNull gives
	''' 0 for non-nullable columns and Nothing for nullable ones.
	''' </summary>
	Public Overrides sub _FromDictionary(ByVal dict As Generic.Dictionary(Of String,Object), Optional ByVal sanitize As Boolean=False)
		If sanitize Then
			dict = _SanitizeDictionary(dict)
		End If
		Dim obj As Object = Nothing
		If dict.TryGetValue("grvcostno", obj ) Then
			If obj Is DBNull.Value Then
				_grvcostno = 0
			Else
				' CInt and CDec throw InvalidCastException for values that cannot convert; a plain
				' Nothing, unlike DBNull, converts to 0.
				_grvcostno = CInt(obj)
			End If
		End If
		If dict.TryGetValue("grvno", obj ) Then
			If obj Is DBNull.Value Then
				_grvno = Nothing
			Else
				' CType to Integer? keeps Nothing as Nothing and unboxes an Integer; a key of 0 is
				' kept as 0 here, unlike in the setter.
				_grvno = CType(obj, Integer?)
			End If
		End If
		If dict.TryGetValue("supplierno", obj ) Then
			If obj Is DBNull.Value Then
				_supplierno = Nothing
			Else
				_supplierno = CType(obj, Integer?)
			End If
		End If
		If dict.TryGetValue("amount_inc", obj ) Then
			If obj Is DBNull.Value Then
				_amount_inc = 0
			Else
				_amount_inc = CDec(obj)
			End If
		End If
		If dict.TryGetValue("amount_exc", obj ) Then
			If obj Is DBNull.Value Then
				_amount_exc = 0
			Else
				_amount_exc = CDec(obj)
			End If
		End If
		If dict.TryGetValue("vatno", obj ) Then
			If obj Is DBNull.Value Then
				_vatno = Nothing
			Else
				_vatno = CType(obj, Integer?)
			End If
		End If
		If dict.TryGetValue("vat_amount", obj ) Then
			If obj Is DBNull.Value Then
				_vat_amount = 0
			Else
				_vat_amount = CDec(obj)
			End If
		End If
		If dict.TryGetValue("reference", obj ) Then
			If obj Is DBNull.Value Then
				_reference = Nothing
			Else
				_reference = CStr(obj)
			End If
		End If
		If dict.TryGetValue("description", obj ) Then
			If obj Is DBNull.Value Then
				_description = Nothing
			Else
				_description = CStr(obj)
			End If
		End If
		If dict.TryGetValue("currencyno", obj ) Then
			If obj Is DBNull.Value Then
				_currencyno = Nothing
			Else
				_currencyno = CType(obj, Integer?)
			End If
		End If
		If dict.TryGetValue("currency_rate_of_exchange", obj ) Then
			If obj Is DBNull.Value Then
				_currency_rate_of_exchange = 0
			Else
				_currency_rate_of_exchange = CDec(obj)
			End If
		End If
		If dict.TryGetValue("currency_amount_exc", obj ) Then
			If obj Is DBNull.Value Then
				_currency_amount_exc = 0
			Else
				_currency_amount_exc = CDec(obj)
			End If
		End If
	End sub

	''' <summary>
	''' Writes the twelve backing fields under their column names, using Nothing rather than DBNull
	''' for empty nullable keys and strings; cached related objects are not included. Passing the
	''' result back to _FromDictionary restores the same field values.
	''' </summary>
	Public Overrides Function _ToDictionary() As Generic.Dictionary(Of String,Object)
		Dim dict = New Generic.Dictionary(Of String, Object)(12)
		dict.Add("grvcostno", _grvcostno)
		dict.Add("grvno", _grvno)
		dict.Add("supplierno", _supplierno)
		dict.Add("amount_inc", _amount_inc)
		dict.Add("amount_exc", _amount_exc)
		dict.Add("vatno", _vatno)
		dict.Add("vat_amount", _vat_amount)
		dict.Add("reference", _reference)
		dict.Add("description", _description)
		dict.Add("currencyno", _currencyno)
		dict.Add("currency_rate_of_exchange", _currency_rate_of_exchange)
		dict.Add("currency_amount_exc", _currency_amount_exc)
		Return dict
	End Function

	''' <summary>
	''' colidx maps column names to reader ordinals; a column missing from the map is skipped and
	''' its field keeps its value. Like _FromDictionary, this writes backing fields directly with no
	''' notifications.
	''' </summary>
	Public Overrides sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Generic.Dictionary(Of String,Integer))
		Dim __idx = 0
		If colidx.TryGetValue ("grvcostno", __idx ) Then
			If reader.IsDBNull( __idx) Then
				_grvcostno = 0
			Else
				_grvcostno = reader.GetInt32( __idx)
			End If
		End If
		If colidx.TryGetValue ("grvno", __idx ) Then
			If reader.IsDBNull( __idx) Then
				_grvno = Nothing
			Else
				' GetInt32 expects the provider to return a 32-bit integer for this column.
				_grvno = reader.GetInt32( __idx)
			End If
		End If
		If colidx.TryGetValue ("supplierno", __idx ) Then
			If reader.IsDBNull( __idx) Then
				_supplierno = Nothing
			Else
				_supplierno = reader.GetInt32( __idx)
			End If
		End If
		If colidx.TryGetValue ("amount_inc", __idx ) Then
			If reader.IsDBNull( __idx) Then
				_amount_inc = 0
			Else
				' Only the upper limit is applied on read: a stored value above the precision-12,
				' scale-2 maximum is cut to it, while a value below the minimum is kept as read.
				_amount_inc = Math.Min(reader.GetDecimal( __idx), Main.MaxValuePrecisionScale(12, 2))
			End If
		End If
		If colidx.TryGetValue ("amount_exc", __idx ) Then
			If reader.IsDBNull( __idx) Then
				_amount_exc = 0
			Else
				_amount_exc = Math.Min(reader.GetDecimal( __idx), Main.MaxValuePrecisionScale(12, 2))
			End If
		End If
		If colidx.TryGetValue ("vatno", __idx ) Then
			If reader.IsDBNull( __idx) Then
				_vatno = Nothing
			Else
				_vatno = reader.GetInt32( __idx)
			End If
		End If
		If colidx.TryGetValue ("vat_amount", __idx ) Then
			If reader.IsDBNull( __idx) Then
				_vat_amount = 0
			Else
				_vat_amount = Math.Min(reader.GetDecimal( __idx), Main.MaxValuePrecisionScale(12, 2))
			End If
		End If
		If colidx.TryGetValue ("reference", __idx ) Then
			If reader.IsDBNull( __idx) Then
				_reference = Nothing
			Else
				' Strings are read whole, without the 255-character cut that the setter applies.
				_reference = reader.GetString( __idx)
			End If
		End If
		If colidx.TryGetValue ("description", __idx ) Then
			If reader.IsDBNull( __idx) Then
				_description = Nothing
			Else
				_description = reader.GetString( __idx)
			End If
		End If
		If colidx.TryGetValue ("currencyno", __idx ) Then
			If reader.IsDBNull( __idx) Then
				_currencyno = Nothing
			Else
				_currencyno = reader.GetInt32( __idx)
			End If
		End If
		If colidx.TryGetValue ("currency_rate_of_exchange", __idx ) Then
			If reader.IsDBNull( __idx) Then
				_currency_rate_of_exchange = 0
			Else
				_currency_rate_of_exchange = Math.Min(reader.GetDecimal( __idx), Main.MaxValuePrecisionScale(12, 2))
			End If
		End If
		If colidx.TryGetValue ("currency_amount_exc", __idx ) Then
			If reader.IsDBNull( __idx) Then
				_currency_amount_exc = 0
			Else
				_currency_amount_exc = Math.Min(reader.GetDecimal( __idx), Main.MaxValuePrecisionScale(12, 2))
			End If
		End If
	End sub
#end region


End Class

   
End Namespace
