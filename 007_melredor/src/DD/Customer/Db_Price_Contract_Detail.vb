' Maps one row of DB_PRICE_CONTRACT_DETAIL to an object derived from DDbase: an integer key, three
' decimal amounts, and four nullable integer columns that each reference another table. Every
' setter passes the incoming value through PropertyModify, stores it only when it differs, and
' then calls PropertyHasChanged with the column name. Each reference column is paired with a
' related object that is held lazily: its load method fills it through the _ddx context, a key
' change drops it, and its set method replaces object and key together. Rows come in through
' _FromSQLReader or _FromDictionary and go out through _ToDictionary, and all three work on the
' backing fields directly rather than through the setters.
Imports System.Collections.Generic
Imports System.Data
Imports System.Runtime.Serialization
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports Newtonsoft.Json
Imports ServiceStack.Text


Imports FirebirdSql.Data.FirebirdClient
Imports System.Data.OleDb

Namespace DD.Customer


''' <summary>
''' Represents record in table DB_PRICE_CONTRACT_DETAIL
''' </summary>
<Serializable>
<DataContract>
Public Class Db_Price_Contract_Detail
		Inherits DDbase









		#Region " Properties "

		''' <summary>
		''' Table name the base class works with; IgnoreDataMember keeps it out of the serialized
		''' record data.
		''' </summary>
		<IgnoreDataMember>
		Public Overrides ReadOnly Property __table() As String
		Get
			Return "DB_PRICE_CONTRACT_DETAIL"
		End Get
		End Property

		''' <summary>
		''' Untyped access to the key for code that works through DDbase. The setter converts with
		''' CType and then goes through the dbpricecontractdetailno setter, so change tracking
		''' applies. A value that cannot convert to Integer throws, and Nothing becomes 0.
		''' </summary>
		<IgnoreDataMember>
		Public Overrides Property __primarykey() As Object
		Get
			Return dbpricecontractdetailno
		End Get
		Set(value As Object)   
			dbpricecontractdetailno = CType(value, Integer)
		End Set
		End Property

		''' <summary>
		''' Column name of the key, the same name used by _ToDictionary, _FromDictionary and
		''' _FromSQLReader.
		''' </summary>
		<IgnoreDataMember>
		Public Overrides ReadOnly Property __pkcolname() As String
		Get
			Return "dbpricecontractdetailno"
		End Get
		End Property
		' ******************************** DB_PRICE_CONTRACT_DETAIL PrimaryKey ***************************** 
	Public ReadOnly Property dbpricecontractdetailno_NiceID() As String
		Get
			' Key as text; a record whose key was never set gives "0", the Integer default.
			Return dbpricecontractdetailno.ToString
		End Get
	End Property

''' <summary>
''' Internal property used to store  for dbpricecontractdetailno
''' </summary>
''' <value>Nullable value</value>
''' <returns>Stored value or NULL if Nullable</returns>
''' <remarks>Marks record as modified when changed</remarks>
	'System.Data.DbType:"Int32"
		Dim _dbpricecontractdetailno As Integer	

	'Represents property in table "DB_PRICE_CONTRACT_DETAIL"
	<DataMember>
	Public Overridable Property dbpricecontractdetailno() As Integer
		Get
           Return _dbpricecontractdetailno
		End Get
		Set(value As Integer)
			Dim modified As Boolean = False
            ' PropertyModify may replace the value, and both the comparison and the stored value
            ' use its result, so a value it rewrites to the current one raises no change.
            value = PropertyModify("dbpricecontractdetailno", value)
			If _dbpricecontractdetailno <> value Then modified = True
			If modified = True Then
				_dbpricecontractdetailno = value
				PropertyHasChanged("dbpricecontractdetailno")
			End If
		End Set
	End Property

''' <summary>
''' Internal property used to store  for pricecontractno
''' </summary>
''' <value>Nullable value</value>
''' <returns>Stored value or NULL if Nullable</returns>
''' <remarks>Marks record as modified when changed</remarks>
	'System.Data.DbType:"Int32"
		Dim _pricecontractno As Nullable(Of Integer)

	'Represents property in table "DB_PRICE_CONTRACT_DETAIL"
	<DataMember>
	Public Overridable Property pricecontractno() As Nullable(Of Integer)
		Get
           Return _pricecontractno
		End Get
		Set(value As Nullable(Of Integer))
			' Zero is treated as no reference: assigning 0 stores Nothing, so going from 5 to 0
			' raises a change to Nothing, while going from Nothing to 0 changes nothing. Assigning
			' Nothing leaves value as Nothing, because the comparison with 0 is not true for an
			' empty nullable.
			If value = 0 Then value = Nothing
			Dim modified As Boolean = False
             value = PropertyModify("pricecontractno", value)
			' Change test for a nullable: going to Nothing counts only if a key was held;
			' otherwise Equals compares with the stored key, so 5 to 5 is no change, while Nothing
			' to 5 or 3 to 5 is a change.
			If Not value.HasValue Then
				If _pricecontractno.HasValue then modified = true
			Else If Not value.Equals(_pricecontractno) Then
				modified = True

			End If
			If modified = True Then
                ' The existence check runs only when a context is attached, the new value has a
                ' key, the context is not loading, and __checkForeignExists is true. On failure,
                ' DatabaseNotFoundException is thrown before any field changes, so the record
                ' keeps its old key.
                If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of melredor.Customer.Db_Price_Contract)(value) Then Throw New DatabaseNotFoundException("DB_PRICE_CONTRACT #" & value.ToString & " Does Not Exist In Database [Db_Price_Contract_Detail]")
                End If

				' The held contract belongs to the old key, so it is dropped; the next
				' Pricecontract access or loadPricecontract call fetches the one for the new key.
				_Pricecontract = Nothing
				_pricecontractno = value
				PropertyHasChanged("pricecontractno")
			End If
		End Set
	End Property

	' ******************************** DB_PRICE_CONTRACT_DETAIL ForeignKeyProperty ******************************** 

Dim _Pricecontract As melredor.Customer.Db_Price_Contract = Nothing

''' <summary>
''' Foreign property for pricecontractno referencing DB_PRICE_CONTRACT
''' </summary>
	'Key field is "pricecontractno"

	<Browsable(True)>
	<IgnoreDataMember>
	<JsonIgnore()>
	Public Overridable ReadOnly Property Pricecontract() As melredor.Customer.Db_Price_Contract
		Get
            ' No key means no related record, so this returns Nothing without touching the
            ' context.
            If Not _pricecontractno.HasValue Then Return Nothing
			If _Pricecontract Is Nothing Then
				' When nothing is held, __AutoLoad decides between loading now and throwing, so
				' callers on records without __AutoLoad must call loadPricecontract first. Under
				' __AutoLoad with no context, loadPricecontract returns quietly and this returns
				' Nothing even though a key is set.
				If Me.__AutoLoad Then                    
					loadPricecontract()					
				Else
					Throw New Exception("Attempted to access Pricecontract before calling loadPricecontract [DB_PRICE_CONTRACT]")
				End If
			End If
			Return _Pricecontract  
		End Get
	End Property

	Public ReadOnly Property pricecontractno_NiceID() As String
		Get
            ' Reads through the property and returns Nothing, not an empty string, when there is
            ' no key.
            If Not pricecontractno.HasValue Then Return Nothing
            Return pricecontractno.ToString
		End Get
	End Property

	''' <summary>
	''' True once loadPricecontract or setPricecontract has stored an object; false after
	''' unloadPricecontract or after a key change through the pricecontractno setter.
	''' </summary>
	Public Function isloadedPricecontract() As Boolean
		If _Pricecontract Is Nothing Then Return False Else Return True
	End Function
	''' <summary>
	''' Drops only the held object and keeps the key, so the next access loads again or throws,
	''' depending on __AutoLoad.
	''' </summary>
	Public Sub unloadPricecontract()
		_Pricecontract = Nothing
	End Sub

	''' <summary>
	''' Fills _Pricecontract from the context for the current key. reload forces a fetch even when
	''' an object with the same key is already held, and cached picks LoadCached over Load.
	''' </summary>
	Public Sub loadPricecontract(Optional reload As Boolean = False, Optional cached As Boolean = False)
		' MelreDorContext associates - get the right _ddx 
		Dim helper As MelreDorContext = _ddx
		' Without a context, auto-loading records give up silently so the getter can return
		' Nothing, while other records get an exception.
		If helper Is Nothing Then
			If __AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadPricecontract")
		End If

        ' A missing key clears any held object instead of querying.
        If Not _pricecontractno.HasValue Then
            _Pricecontract = Nothing
            Return
        End If

		' Skips the fetch when not reloading and the held object's key equals the current one. For
		' example, a held key of 7 with _pricecontractno 7 returns at once, but a held key of 7
		' with _pricecontractno 9 fetches again.
		If _Pricecontract IsNot Nothing
			If reload = False Then
                If _Pricecontract IsNot Nothing AndAlso DirectCast(_Pricecontract, ddbase).__primarykey = _pricecontractno Then Return
			End If
		End If

		If cached Then
			_Pricecontract = helper.LoadCached(Of melredor.Customer.Db_Price_Contract)(_pricecontractno)
		Else
			_Pricecontract = helper.Load(Of melredor.Customer.Db_Price_Contract)(_pricecontractno)
		End If
	End Sub

	' Code for setPricecontract for melredor.Customer.Db_Price_Contract
	Public Sub setPricecontract(ob As melredor.Customer.Db_Price_Contract)
		' Attaches a contract object, takes the key from it, and decides whether to report a
		' change to pricecontractno.
		Dim modified As Boolean
		' First guess at modified: with an object already held, a different instance counts as a
		' change; with none held, it counts as one until the key comparison below says otherwise.
		If isloadedPricecontract() = True Then
            If Pricecontract IsNot ob Then
				modified = True
			Else
				modified = False
			End If
		Else
			modified = True
		End If

		' The object is stored before the key check, and PropertyModify and the existence check
		' used by the pricecontractno setter are not applied.
		_Pricecontract = ob

		' Passing Nothing clears the key; modified then stays as decided above, so clearing while
		' nothing is held still reports a change.
		If ob Is Nothing Then
			_pricecontractno = Nothing
		Else
			' The key has the final say. The same key gives no change even for a different
			' instance, e.g. key 7 and an object whose key is 7. Otherwise the object's key is
			' converted with CInt and stored, e.g. key 7 and an object with key 9 stores 9 and
			' reports a change.
			If _pricecontractno.HasValue AndAlso _pricecontractno = DirectCast(ob, ddbase).__primarykey Then
				modified = False
			Else
				_pricecontractno = CInt(DirectCast(ob, ddbase).__primarykey)
				modified = True
			End If
		End If

		' The change is reported under the column name pricecontractno, not under Pricecontract.
		If modified = True Then
			PropertyHasChanged("pricecontractno")			
		End If

	End Sub

	' ******************************** DB_PRICE_CONTRACT_DETAIL ForeignKey ******************************** 

''' <summary>
''' Internal property used to store  for unitno
''' </summary>
''' <value>Nullable value</value>
''' <returns>Stored value or NULL if Nullable</returns>
''' <remarks>Marks record as modified when changed</remarks>
	'System.Data.DbType:"Int32"
		Dim _unitno As Nullable(Of Integer)

	'Represents property in table "DB_PRICE_CONTRACT_DETAIL"
	<DataMember>
	Public Overridable Property unitno() As Nullable(Of Integer)
		Get
           Return _unitno
		End Get
		Set(value As Nullable(Of Integer))
			' Same rules as pricecontractno: 0 becomes Nothing, PropertyModify runs, and the
			' change test handles Nothing on either side.
			If value = 0 Then value = Nothing
			Dim modified As Boolean = False
             value = PropertyModify("unitno", value)
			If Not value.HasValue Then
				If _unitno.HasValue then modified = true
			Else If Not value.Equals(_unitno) Then
				modified = True

			End If
			If modified = True Then
                ' Checks the key against Stock_Unit_Price under the same conditions as the
                ' contract check, throwing before any field changes.
                If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of melredor.Stock.Stock_Unit_Price)(value) Then Throw New DatabaseNotFoundException("STOCK_UNIT_PRICE #" & value.ToString & " Does Not Exist In Database [Db_Price_Contract_Detail]")
                End If

				' Clears the held Unit so it cannot stay paired with the new key.
				_Unit = Nothing
				_unitno = value
				PropertyHasChanged("unitno")
			End If
		End Set
	End Property

	' ******************************** DB_PRICE_CONTRACT_DETAIL ForeignKeyProperty ******************************** 

Dim _Unit As melredor.Stock.Stock_Unit_Price = Nothing

''' <summary>
''' Foreign property for unitno referencing STOCK_UNIT_PRICE
''' </summary>
	'Key field is "unitno"

	<JsonIgnore()>
	<IgnoreDataMember>
	<Browsable(True)>
	Public Overridable ReadOnly Property Unit() As melredor.Stock.Stock_Unit_Price
		Get
            ' Same lazy pattern as Pricecontract: Nothing without a key, and when nothing is held,
            ' either auto-load or throw.
            If Not _unitno.HasValue Then Return Nothing
			If _Unit Is Nothing Then
				If Me.__AutoLoad Then                    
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
            If Not unitno.HasValue Then Return Nothing
            Return unitno.ToString
		End Get
	End Property

	Public Function isloadedUnit() As Boolean
		If _Unit Is Nothing Then Return False Else Return True
	End Function
	Public Sub unloadUnit()
		_Unit = Nothing
	End Sub

	''' <summary>
	''' Loads the Stock_Unit_Price for unitno; reload and cached act as in loadPricecontract,
	''' including the silent return for auto-loading records without a context.
	''' </summary>
	Public Sub loadUnit(Optional reload As Boolean = False, Optional cached As Boolean = False)
		' MelreDorContext associates - get the right _ddx 
		Dim helper As MelreDorContext = _ddx
		If helper Is Nothing Then
			If __AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadUnit")
		End If

        If Not _unitno.HasValue Then
            _Unit = Nothing
            Return
        End If

		If _Unit IsNot Nothing
			If reload = False Then
                ' Returns early only when the held unit already carries the key in unitno.
                If _Unit IsNot Nothing AndAlso DirectCast(_Unit, ddbase).__primarykey = _unitno Then Return
			End If
		End If

		If cached Then
			_Unit = helper.LoadCached(Of melredor.Stock.Stock_Unit_Price)(_unitno)
		Else
			_Unit = helper.Load(Of melredor.Stock.Stock_Unit_Price)(_unitno)
		End If
	End Sub

	' Code for setUnit for melredor.Stock.Stock_Unit_Price
	Public Sub setUnit(ob As melredor.Stock.Stock_Unit_Price)
		' Same decision as setPricecontract, reported as a change to unitno.
		Dim modified As Boolean
		If isloadedUnit() = True Then
            If Unit IsNot ob Then
				modified = True
			Else
				modified = False
			End If
		Else
			modified = True
		End If

		_Unit = ob

		If ob Is Nothing Then
			_unitno = Nothing
		Else
			' The key decides: a held unitno equal to the object's key means no change; otherwise
			' the object's key is stored and a change is reported.
			If _unitno.HasValue AndAlso _unitno = DirectCast(ob, ddbase).__primarykey Then
				modified = False
			Else
				_unitno = CInt(DirectCast(ob, ddbase).__primarykey)
				modified = True
			End If
		End If

		If modified = True Then
			PropertyHasChanged("unitno")			
		End If

	End Sub

	' ******************************** DB_PRICE_CONTRACT_DETAIL ForeignKey ******************************** 

''' <summary>
''' Internal property used to store  for stockno
''' </summary>
''' <value>Nullable value</value>
''' <returns>Stored value or NULL if Nullable</returns>
''' <remarks>Marks record as modified when changed</remarks>
	'System.Data.DbType:"Int32"
		Dim _stockno As Nullable(Of Integer)

	'Represents property in table "DB_PRICE_CONTRACT_DETAIL"
	<DataMember>
	Public Overridable Property stockno() As Nullable(Of Integer)
		Get
           Return _stockno
		End Get
		Set(value As Nullable(Of Integer))
			' Same zero-to-Nothing rule and change test as the other reference columns.
			If value = 0 Then value = Nothing
			Dim modified As Boolean = False
             value = PropertyModify("stockno", value)
			If Not value.HasValue Then
				If _stockno.HasValue then modified = true
			Else If Not value.Equals(_stockno) Then
				modified = True

			End If
			If modified = True Then
                ' Verifies the key against Stmaster under the same conditions as the other
                ' reference checks.
                If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of melredor.Stock.Stmaster)(value) Then Throw New DatabaseNotFoundException("STMASTER #" & value.ToString & " Does Not Exist In Database [Db_Price_Contract_Detail]")
                End If

				' Drops the held Stock so it is fetched again for the new key.
				_Stock = Nothing
				_stockno = value
				PropertyHasChanged("stockno")
			End If
		End Set
	End Property

	' ******************************** DB_PRICE_CONTRACT_DETAIL ForeignKeyProperty ******************************** 

Dim _Stock As melredor.Stock.Stmaster = Nothing

''' <summary>
''' Foreign property for stockno referencing STMASTER
''' </summary>
	'Key field is "stockno"

	<IgnoreDataMember>
	<JsonIgnore()>
	<Browsable(True)>
	Public Overridable ReadOnly Property Stock() As melredor.Stock.Stmaster
		Get
            ' No key gives Nothing; an unloaded Stock is auto-loaded or causes a throw, as with
            ' Pricecontract.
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

	Public ReadOnly Property stockno_NiceID() As String
		Get
            If Not stockno.HasValue Then Return Nothing
            Return stockno.ToString
		End Get
	End Property

	Public Function isloadedStock() As Boolean
		If _Stock Is Nothing Then Return False Else Return True
	End Function
	Public Sub unloadStock()
		_Stock = Nothing
	End Sub

	''' <summary>
	''' Loads the Stmaster for stockno with the same reload and cached handling as the other load
	''' methods.
	''' </summary>
	Public Sub loadStock(Optional reload As Boolean = False, Optional cached As Boolean = False)
		' MelreDorContext associates - get the right _ddx 
		Dim helper As MelreDorContext = _ddx
		If helper Is Nothing Then
			If __AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadStock")
		End If

        If Not _stockno.HasValue Then
            _Stock = Nothing
            Return
        End If

		If _Stock IsNot Nothing
			If reload = False Then
                ' Early return only when the held Stock's key matches stockno and reload is false.
                If _Stock IsNot Nothing AndAlso DirectCast(_Stock, ddbase).__primarykey = _stockno Then Return
			End If
		End If

		If cached Then
			_Stock = helper.LoadCached(Of melredor.Stock.Stmaster)(_stockno)
		Else
			_Stock = helper.Load(Of melredor.Stock.Stmaster)(_stockno)
		End If
	End Sub

	' Code for setStock for melredor.Stock.Stmaster
	Public Sub setStock(ob As melredor.Stock.Stmaster)
		' Same decision as setPricecontract; reads Me.Stock only when something is held, so no
		' load is triggered here.
		Dim modified As Boolean
		If isloadedStock() = True Then
            If Me.Stock IsNot ob Then
				modified = True
			Else
				modified = False
			End If
		Else
			modified = True
		End If

		_Stock = ob

		If ob Is Nothing Then
			_stockno = Nothing
		Else
			' Equal keys cancel the change even when ob is a different instance; otherwise stockno
			' takes ob's key.
			If _stockno.HasValue AndAlso _stockno = DirectCast(ob, ddbase).__primarykey Then
				modified = False
			Else
				_stockno = CInt(DirectCast(ob, ddbase).__primarykey)
				modified = True
			End If
		End If

		If modified = True Then
			PropertyHasChanged("stockno")			
		End If

	End Sub

	' ******************************** DB_PRICE_CONTRACT_DETAIL ForeignKey ******************************** 

''' <summary>
''' Internal property used to store  for unitprice_exc
''' </summary>
''' <value>Nullable value</value>
''' <returns>Stored value or NULL if Nullable</returns>
''' <remarks>Marks record as modified when changed</remarks>
	'System.Data.DbType:"Decimal"
		Dim _unitprice_exc As Decimal	

	'Represents property in table "DB_PRICE_CONTRACT_DETAIL"
	<DataMember>
	Public Overridable Property unitprice_exc() As Decimal
		Get
           Return _unitprice_exc
		End Get
		Set(value As Decimal)
			Dim modified As Boolean = False
			' Outside the bounds from MaxValuePrecisionScale and MinValuePrecisionScale, the value
			' is clamped to the nearer bound, but only when there is no context or the context is
			' not loading; during loading it passes unchanged. Clamping comes before
			' PropertyModify, so PropertyModify sees the clamped value.
			If (value > Main.MaxValuePrecisionScale(12, 2)) Then if _ddx Is Nothing OrElse (_ddx IsNot Nothing AndAlso _ddx._loading = False) Then value = MaxValuePrecisionScale(12, 2)
			If (value < Main.MinValuePrecisionScale(12, 2)) Then if _ddx Is nothing OrElse (_ddx IsNot Nothing AndAlso _ddx._loading = False) Then value = MinValuePrecisionScale(12, 2)
            value = PropertyModify("unitprice_exc", value)
			If _unitprice_exc <> value Then modified = True
			If modified = True Then
				_unitprice_exc = value
				PropertyHasChanged("unitprice_exc")
			End If
		End Set
	End Property

''' <summary>
''' Internal property used to store  for vatno
''' </summary>
''' <value>Nullable value</value>
''' <returns>Stored value or NULL if Nullable</returns>
''' <remarks>Marks record as modified when changed</remarks>
	'System.Data.DbType:"Int32"
		Dim _vatno As Nullable(Of Integer)

	'Represents property in table "DB_PRICE_CONTRACT_DETAIL"
	<DataMember>
	Public Overridable Property vatno() As Nullable(Of Integer)
		Get
           Return _vatno
		End Get
		Set(value As Nullable(Of Integer))
			' vatno follows the same zero-to-Nothing rule and change test as the other reference
			' columns.
			If value = 0 Then value = Nothing
			Dim modified As Boolean = False
             value = PropertyModify("vatno", value)
			If Not value.HasValue Then
				If _vatno.HasValue then modified = true
			Else If Not value.Equals(_vatno) Then
				modified = True

			End If
			If modified = True Then
                ' Checks the key against C_Vattable under the same conditions as the other
                ' reference checks.
                If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                    If Not _ddx.Exists(Of melredor.Common.C_Vattable)(value) Then Throw New DatabaseNotFoundException("C_VATTABLE #" & value.ToString & " Does Not Exist In Database [Db_Price_Contract_Detail]")
                End If

				' Drops the held Vat so it is fetched again for the new key.
				_Vat = Nothing
				_vatno = value
				PropertyHasChanged("vatno")
			End If
		End Set
	End Property

	' ******************************** DB_PRICE_CONTRACT_DETAIL ForeignKeyProperty ******************************** 

Dim _Vat As melredor.Common.C_Vattable = Nothing

''' <summary>
''' Foreign property for vatno referencing C_VATTABLE
''' </summary>
	'Key field is "vatno"

	<JsonIgnore()>
	<IgnoreDataMember>
	<Browsable(True)>
	Public Overridable ReadOnly Property Vat() As melredor.Common.C_Vattable
		Get
            ' No key gives Nothing; an unloaded Vat is auto-loaded or causes a throw, as with
            ' Pricecontract.
            If Not _vatno.HasValue Then Return Nothing
			If _Vat Is Nothing Then
				If Me.__AutoLoad Then                    
					loadVat()					
				Else
					Throw New Exception("Attempted to access Vat before calling loadVat [C_VATTABLE]")
				End If
			End If
			Return _Vat  
		End Get
	End Property

	Public ReadOnly Property vatno_NiceID() As String
		Get
            If Not vatno.HasValue Then Return Nothing
            Return vatno.ToString
		End Get
	End Property

	Public Function isloadedVat() As Boolean
		If _Vat Is Nothing Then Return False Else Return True
	End Function
	Public Sub unloadVat()
		_Vat = Nothing
	End Sub

	''' <summary>
	''' Loads the C_Vattable for vatno; reload and cached act as in loadPricecontract.
	''' </summary>
	Public Sub loadVat(Optional reload As Boolean = False, Optional cached As Boolean = False)
		' MelreDorContext associates - get the right _ddx 
		Dim helper As MelreDorContext = _ddx
		If helper Is Nothing Then
			If __AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadVat")
		End If

        If Not _vatno.HasValue Then
            _Vat = Nothing
            Return
        End If

		If _Vat IsNot Nothing
			If reload = False Then
                If _Vat IsNot Nothing AndAlso DirectCast(_Vat, ddbase).__primarykey = _vatno Then Return
			End If
		End If

		If cached Then
			_Vat = helper.LoadCached(Of melredor.Common.C_Vattable)(_vatno)
		Else
			_Vat = helper.Load(Of melredor.Common.C_Vattable)(_vatno)
		End If
	End Sub

	' Code for setVat for melredor.Common.C_Vattable
	Public Sub setVat(ob As melredor.Common.C_Vattable)
		' Same decision as setPricecontract, reported as a change to vatno.
		Dim modified As Boolean
		If isloadedVat() = True Then
            If Me.Vat IsNot ob Then
				modified = True
			Else
				modified = False
			End If
		Else
			modified = True
		End If

		_Vat = ob

		If ob Is Nothing Then
			_vatno = Nothing
		Else
			' Equal keys cancel the change; otherwise vatno takes the key of the VAT object.
			If _vatno.HasValue AndAlso _vatno = DirectCast(ob, ddbase).__primarykey Then
				modified = False
			Else
				_vatno = CInt(DirectCast(ob, ddbase).__primarykey)
				modified = True
			End If
		End If

		If modified = True Then
			PropertyHasChanged("vatno")			
		End If

	End Sub

	' ******************************** DB_PRICE_CONTRACT_DETAIL ForeignKey ******************************** 

''' <summary>
''' Internal property used to store  for unitprice_inc
''' </summary>
''' <value>Nullable value</value>
''' <returns>Stored value or NULL if Nullable</returns>
''' <remarks>Marks record as modified when changed</remarks>
	'System.Data.DbType:"Decimal"
		Dim _unitprice_inc As Decimal	

	'Represents property in table "DB_PRICE_CONTRACT_DETAIL"
	<DataMember>
	Public Overridable Property unitprice_inc() As Decimal
		Get
           Return _unitprice_inc
		End Get
		Set(value As Decimal)
			Dim modified As Boolean = False
			' Same clamping as unitprice_exc; nothing in this class derives this amount from
			' unitprice_exc, vatno or discount_perc.
			If (value > Main.MaxValuePrecisionScale(12, 2)) Then if _ddx Is Nothing OrElse (_ddx IsNot Nothing AndAlso _ddx._loading = False) Then value = MaxValuePrecisionScale(12, 2)
			If (value < Main.MinValuePrecisionScale(12, 2)) Then if _ddx Is nothing OrElse (_ddx IsNot Nothing AndAlso _ddx._loading = False) Then value = MinValuePrecisionScale(12, 2)
            value = PropertyModify("unitprice_inc", value)
			If _unitprice_inc <> value Then modified = True
			If modified = True Then
				_unitprice_inc = value
				PropertyHasChanged("unitprice_inc")
			End If
		End Set
	End Property

''' <summary>
''' Internal property used to store  for discount_perc
''' </summary>
''' <value>Nullable value</value>
''' <returns>Stored value or NULL if Nullable</returns>
''' <remarks>Marks record as modified when changed</remarks>
	'System.Data.DbType:"Decimal"
		Dim _discount_perc As Decimal	

	'Represents property in table "DB_PRICE_CONTRACT_DETAIL"
	<DataMember>
	Public Overridable Property discount_perc() As Decimal
		Get
           Return _discount_perc
		End Get
		Set(value As Decimal)
			Dim modified As Boolean = False
			' discount_perc uses the same bounds as the two prices; no separate range is applied
			' here.
			If (value > Main.MaxValuePrecisionScale(12, 2)) Then if _ddx Is Nothing OrElse (_ddx IsNot Nothing AndAlso _ddx._loading = False) Then value = MaxValuePrecisionScale(12, 2)
			If (value < Main.MinValuePrecisionScale(12, 2)) Then if _ddx Is nothing OrElse (_ddx IsNot Nothing AndAlso _ddx._loading = False) Then value = MinValuePrecisionScale(12, 2)
            value = PropertyModify("discount_perc", value)
			If _discount_perc <> value Then modified = True
			If modified = True Then
				_discount_perc = value
				PropertyHasChanged("discount_perc")
			End If
		End Set
	End Property

        


	#End Region

	#Region "Metadata"
    ''' <summary>
    ''' Names and types handed to SanitizeDictionary. Besides the columns, it lists the navigation
    ''' names Pricecontract, Unit, Stock and Vat, and it is built anew on each call.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim results As New Dictionary(Of String, Type)(8)
        results("dbpricecontractdetailno") = GetType(Integer)
        results("pricecontractno") = GetType(Nullable(Of Integer))
        results("Pricecontract") = GetType(Nullable(Of Integer))
        results("unitno") = GetType(Nullable(Of Integer))
        results("Unit") = GetType(Nullable(Of Integer))
        results("stockno") = GetType(Nullable(Of Integer))
        results("Stock") = GetType(Nullable(Of Integer))
        results("unitprice_exc") = GetType(Decimal)
        results("vatno") = GetType(Nullable(Of Integer))
        results("Vat") = GetType(Nullable(Of Integer))
        results("unitprice_inc") = GetType(Decimal)
        results("discount_perc") = GetType(Decimal)
        Return results
    End Function
    ''' <summary>
    ''' Passes dict with the field list to SanitizeDictionary; _FromDictionary uses the result in
    ''' place of dict when asked to sanitize.
    ''' </summary>
    Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields(), dict)
    End Function
    ''' <summary>
    ''' Writes backing fields directly, so no setter logic runs: no PropertyModify, zero-to-Nothing
    ''' mapping, clamping, existence check or PropertyHasChanged, and held related objects are left
    ''' as they are. A name missing from dict leaves its field unchanged.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = false)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim tval As Object = Nothing

        If dict.TryGetValue("dbpricecontractdetailno", tval) Then
            ' Nothing or DBNull clears the field; for the Integer key and the Decimal fields,
            ' assigning Nothing stores 0.
            If tval Is Nothing OrElse tval Is System.DBNull.Value Then
                _dbpricecontractdetailno = Nothing
            Else
                _dbpricecontractdetailno = CType(tval, Integer)
            End If
        End If

        If dict.TryGetValue("pricecontractno", tval) Then
            If tval Is Nothing OrElse tval Is System.DBNull.Value Then
                _pricecontractno = Nothing
            Else
                ' The value must convert to Integer, or CType throws.
                _pricecontractno = CType(tval, Nullable(Of Integer))
            End If
        End If

        If dict.TryGetValue("unitno", tval) Then
            If tval Is Nothing OrElse tval Is System.DBNull.Value Then
                _unitno = Nothing
            Else
                _unitno = CType(tval, Nullable(Of Integer))
            End If
        End If

        If dict.TryGetValue("stockno", tval) Then
            If tval Is Nothing OrElse tval Is System.DBNull.Value Then
                _stockno = Nothing
            Else
                _stockno = CType(tval, Nullable(Of Integer))
            End If
        End If

        If dict.TryGetValue("unitprice_exc", tval) Then
            If tval Is Nothing OrElse tval Is System.DBNull.Value Then
                ' Assigning Nothing to a Decimal stores 0, so a null amount reads back as 0 rather
                ' than as missing.
                _unitprice_exc = Nothing
            Else
                _unitprice_exc = CType(tval, Decimal)
            End If
        End If

        If dict.TryGetValue("vatno", tval) Then
            If tval Is Nothing OrElse tval Is System.DBNull.Value Then
                _vatno = Nothing
            Else
                _vatno = CType(tval, Nullable(Of Integer))
            End If
        End If

        If dict.TryGetValue("unitprice_inc", tval) Then
            If tval Is Nothing OrElse tval Is System.DBNull.Value Then
                _unitprice_inc = Nothing
            Else
                _unitprice_inc = CType(tval, Decimal)
            End If
        End If

        If dict.TryGetValue("discount_perc", tval) Then
            If tval Is Nothing OrElse tval Is System.DBNull.Value Then
                _discount_perc = Nothing
            Else
                _discount_perc = CType(tval, Decimal)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns only the column values, under the names _FromDictionary reads, so feeding the result
    ''' back restores the same fields; held related objects are left out, and reference columns
    ''' without a value come out as Nothing.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim results As New Dictionary(Of String, Object)(8)
        results("dbpricecontractdetailno") = _dbpricecontractdetailno
        results("pricecontractno") = _pricecontractno
        results("unitno") = _unitno
        results("stockno") = _stockno
        results("unitprice_exc") = _unitprice_exc
        results("vatno") = _vatno
        results("unitprice_inc") = _unitprice_inc
        results("discount_perc") = _discount_perc
        Return results
    End Function

    ''' <summary>
    ''' Reads one row by column name through colidx, which maps names to ordinals; columns missing
    ''' from colidx keep their current values. Fields are written directly, as in _FromDictionary.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Int32))

        Dim ord As Int32 = 0

        If colidx.TryGetValue("dbpricecontractdetailno", ord) Then
            ' A null key column stores 0.
            If reader.IsDBNull(ord) Then _dbpricecontractdetailno = Nothing Else _dbpricecontractdetailno = reader.GetInt32(ord)
        End If

        If colidx.TryGetValue("pricecontractno", ord) Then
            ' A stored 0 stays 0 here, since the setter's zero-to-Nothing mapping is not used; a
            ' null column gives Nothing.
            If reader.IsDBNull(ord) Then _pricecontractno = Nothing Else _pricecontractno = reader.GetInt32(ord)
        End If

        If colidx.TryGetValue("unitno", ord) Then
            If reader.IsDBNull(ord) Then _unitno = Nothing Else _unitno = reader.GetInt32(ord)
        End If

        If colidx.TryGetValue("stockno", ord) Then
            If reader.IsDBNull(ord) Then _stockno = Nothing Else _stockno = reader.GetInt32(ord)
        End If

        If colidx.TryGetValue("unitprice_exc", ord) Then
            ' Amounts are capped at the MaxValuePrecisionScale bound with Math.Min, and a null
            ' amount stores 0.
            If reader.IsDBNull(ord) Then _unitprice_exc = Nothing Else _unitprice_exc = Math.Min(reader.GetDecimal(ord), MaxValuePrecisionScale(12, 2))
        End If

        If colidx.TryGetValue("vatno", ord) Then
            If reader.IsDBNull(ord) Then _vatno = Nothing Else _vatno = reader.GetInt32(ord)
        End If

        If colidx.TryGetValue("unitprice_inc", ord) Then
            If reader.IsDBNull(ord) Then _unitprice_inc = Nothing Else _unitprice_inc = Math.Min(reader.GetDecimal(ord), MaxValuePrecisionScale(12, 2))
        End If

        If colidx.TryGetValue("discount_perc", ord) Then
            ' discount_perc is read and capped the same way as the prices.
            If reader.IsDBNull(ord) Then _discount_perc = Nothing Else _discount_perc = Math.Min(reader.GetDecimal(ord), MaxValuePrecisionScale(12, 2))
        End If


    End Sub

	#End Region

        


End Class
End Namespace
