' Maps one row of table EMP_PAYSLIP_FRINGEBENEFIT to an object with an integer key pkno, four
' optional integer foreign keys, two text fields and a decimal amount. Each property setter
' normalizes the incoming value and passes it through PropertyModify. It then stores the value and
' calls PropertyHasChanged only when the stored value actually differs. Each foreign key has a
' cached related object that is filled by its load method, read through a getter that autoloads or
' throws, and replaced together with the key by its set method. Rows come in through
' _FromSQLReader or _FromDictionary, which write the backing fields directly, and go out through
' _ToDictionary.
Imports System
Imports System.Data
Imports System.Runtime.Serialization

Namespace DD.Employee
<Serializable()>
<DataContract()>
Public Class Emp_Payslip_Fringebenefit
	Inherits DDbase

	''' <summary>
	''' Table name and key column name used by the base class to address this row.
	''' </summary>
	<IgnoreDataMember>
	Public Overrides ReadOnly Property __table As String
		Get
			Return "EMP_PAYSLIP_FRINGEBENEFIT"
		End Get
	End Property
	<IgnoreDataMember>
	Public Overrides Property __primarykey As Object
		Get
			Return pkno
		End Get
		Set(value As Object)
			pkno=value
		End Set
	End Property
	<IgnoreDataMember>
	Public Overrides ReadOnly Property __pkcolname As String
		Get
			Return "pkno"
		End Get
	End Property
	Public ReadOnly Property pkno_NiceID As String
		Get
			' pkno is a non-nullable Integer, so this always yields digits, "0" for an unsaved
			' row.
			Return pkno.ToString
		End Get
	End Property
	Private _pkno As Integer
	<DataMember>
	Public Overridable Property pkno As Integer
		Get
			Return _pkno
		End Get
		Set(ByVal value As Integer)
			' A change is flagged only when the value returned by PropertyModify differs from the
			' stored key, so assigning the same pkno raises no notification.
			Dim origvalue As Boolean=False
			value=PropertyModify("pkno", value)
			If _pkno <> value Then
				origvalue=True
			End If
			If origvalue Then
				_pkno = value
				PropertyHasChanged("pkno")
			End If
		End Set
	End Property
	Private _payslipno As Integer?
	<DataMember>
	Public Overridable Property payslipno As Integer?
		Get
			Return _payslipno
		End Get
		Set(ByVal value As Integer?)
			' Zero is treated as "no reference": setting payslipno to 0 stores Nothing, and the
			' change check below then compares against Nothing.
			If value=0 Then value=Nothing
			Dim origvalue As Boolean=False
			value=PropertyModify("payslipno", value)
			If Not value.HasValue Then
				If _payslipno.HasValue Then
					origvalue = True
				End If
			Else If Not value.Equals(_payslipno) Then
				origvalue = True
			End If
			If origvalue Then
				' The existence check runs only when a context is attached, the new value is
				' non-null, the context is not loading, and __checkForeignExists is set. Otherwise
				' any integer is accepted unchecked.
				If Not _ddx Is Nothing AndAlso value.HasValue Then
					If Not _ddx._loading And __checkForeignExists Then
						If Not _ddx.Exists(Of melredor.Employee.Emp_Payslip)(value) Then
							Throw New DatabaseNotFoundException(String.Format("EMP_PAYSLIP #{0} Does Not Exist In Database [Emp_Payslip_Fringebenefit]", value))
						End If
					End If
				End If
				' The cached Payslip is cleared so the next access reloads it for the new key
				' instead of returning the object for the old one.
				_Payslip = Nothing
				_payslipno = value
				PropertyHasChanged("payslipno")
			End If
		End Set
	End Property
	Private _Payslip As melredor.Employee.Emp_Payslip = Nothing
	<IgnoreDataMember>
	<Newtonsoft.Json.JsonIgnore>
	<System.ComponentModel.Browsable(True)>
	Public Overridable ReadOnly Property Payslip As melredor.Employee.Emp_Payslip
		Get
			' A null key yields Nothing before any load is attempted, so an unset reference never
			' throws here.
			If Not _payslipno.HasValue Then Return Nothing
			If _Payslip Is Nothing Then
				' With __AutoLoad on and no context, loadPayslip returns silently, so this getter
				' then returns Nothing rather than throwing.
				If __AutoLoad Then
					loadPayslip(,)
				Else
					Throw New Exception("Attempted to access Payslip before calling loadPayslip [EMP_PAYSLIP]")
				End If
			End If
			Return _Payslip
		End Get
	End Property
	Public ReadOnly Property payslipno_NiceID As String
		Get
			If Not payslipno.HasValue Then Return Nothing
			Return payslipno.ToString
		End Get
	End Property
	Public Function isloadedPayslip() As Boolean
		If _Payslip Is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadPayslip()
		_Payslip = Nothing
	End Sub
	''' <summary>
	''' Fetches the Payslip whose key is _payslipno through the context, using LoadCached when
	''' cached is True and Load otherwise.
	''' </summary>
	Public Sub loadPayslip(Optional reload As Boolean = False,Optional cached As Boolean = False)
		Dim ctx = _ddx
		If ctx Is Nothing Then
			If __AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadPayslip")
		End If
		If Not _payslipno.HasValue Then
			_Payslip = Nothing
			Exit Sub
		End If
		' An already loaded object is kept only when reload is False and its primary key still
		' equals _payslipno. Otherwise it is fetched again.
		If Not _Payslip Is Nothing Then
			If reload Then
			'pass
			ElseIf _Payslip Is Nothing Then
			'pass
			ElseIf _Payslip.__primarykey <> _payslipno Then
			'pass
			Else
				Return
			End If
		End If
		If cached Then
			_Payslip = ctx.LoadCached(Of melredor.Employee.Emp_Payslip)(_payslipno)
		Else
			_Payslip = ctx.Load(Of melredor.Employee.Emp_Payslip)(_payslipno)
		End If
	End Sub
	''' <summary>
	''' Replaces the Payslip object and its key together, bypassing PropertyModify and the existence
	''' check that the payslipno setter applies.
	''' </summary>
	Public Sub setPayslip(ob As melredor.Employee.Emp_Payslip)
		Dim origvalue As Boolean
		' Starts by assuming a change unless the very same instance is already loaded. The key
		' comparison below can still cancel it.
		If isloadedPayslip() Then
			If Not Payslip Is ob Then
				origvalue=True
			Else
				origvalue=False
			End If
		Else
			origvalue=True
		End If
		_Payslip = ob
		If ob Is Nothing Then
			_payslipno = Nothing
		Else If _payslipno.HasValue AndAlso _payslipno = ob.__primarykey Then
			origvalue = False
		Else
			' The new key is taken from the object's primary key, which must convert to Int32.
			_payslipno = Convert.ToInt32(ob.__primarykey)
			origvalue = True
		End If
		' Passing Nothing clears the key and, because an unloaded reference counts as a change,
		' notifies "payslipno" even if the key was already null.
		If origvalue Then PropertyHasChanged("payslipno")
	End Sub
	''' <summary>
	''' Tax code reference. It follows the same zero-to-Nothing, existence-check and cache-reset
	''' rules as payslipno, against Emp_Taxincomecodes.
	''' </summary>
	Private _taxcodeno As Integer?
	<DataMember>
	Public Overridable Property taxcodeno As Integer?
		Get
			Return _taxcodeno
		End Get
		Set(ByVal value As Integer?)
			If value=0 Then value=Nothing
			Dim origvalue As Boolean=False
			value=PropertyModify("taxcodeno", value)
			If Not value.HasValue Then
				If _taxcodeno.HasValue Then
					origvalue = True
				End If
			Else If Not value.Equals(_taxcodeno) Then
				origvalue = True
			End If
			If origvalue Then
				If Not _ddx Is Nothing AndAlso value.HasValue Then
					If Not _ddx._loading And __checkForeignExists Then
						If Not _ddx.Exists(Of melredor.Employee.Emp_Taxincomecodes)(value) Then
							Throw New DatabaseNotFoundException(String.Format("EMP_TAXINCOMECODES #{0} Does Not Exist In Database [Emp_Payslip_Fringebenefit]", value))
						End If
					End If
				End If
				_Taxcode = Nothing
				_taxcodeno = value
				PropertyHasChanged("taxcodeno")
			End If
		End Set
	End Property
	''' <summary>
	''' Cached Emp_Taxincomecodes object for _taxcodeno. The taxcodeno setter and setTaxcode replace
	''' or clear it.
	''' </summary>
	Private _Taxcode As melredor.Employee.Emp_Taxincomecodes = Nothing
	<IgnoreDataMember>
	<Newtonsoft.Json.JsonIgnore>
	<System.ComponentModel.Browsable(True)>
	Public Overridable ReadOnly Property Taxcode As melredor.Employee.Emp_Taxincomecodes
		Get
			If Not _taxcodeno.HasValue Then Return Nothing
			If _Taxcode Is Nothing Then
				If __AutoLoad Then
					loadTaxcode(,)
				Else
					Throw New Exception("Attempted to access Taxcode before calling loadTaxcode [EMP_TAXINCOMECODES]")
				End If
			End If
			Return _Taxcode
		End Get
	End Property
	Public ReadOnly Property taxcodeno_NiceID As String
		Get
			If Not taxcodeno.HasValue Then Return Nothing
			Return taxcodeno.ToString
		End Get
	End Property
	Public Function isloadedTaxcode() As Boolean
		If _Taxcode Is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadTaxcode()
		_Taxcode = Nothing
	End Sub
	''' <summary>
	''' Same skip, reload and cached rules as loadPayslip, keyed by _taxcodeno.
	''' </summary>
	Public Sub loadTaxcode(Optional reload As Boolean = False,Optional cached As Boolean = False)
		Dim ctx = _ddx
		If ctx Is Nothing Then
			If __AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadTaxcode")
		End If
		If Not _taxcodeno.HasValue Then
			_Taxcode = Nothing
			Exit Sub
		End If
		If Not _Taxcode Is Nothing Then
			If reload Then
			'pass
			ElseIf _Taxcode Is Nothing Then
			'pass
			ElseIf _Taxcode.__primarykey <> _taxcodeno Then
			'pass
			Else
				Return
			End If
		End If
		If cached Then
			_Taxcode = ctx.LoadCached(Of melredor.Employee.Emp_Taxincomecodes)(_taxcodeno)
		Else
			_Taxcode = ctx.Load(Of melredor.Employee.Emp_Taxincomecodes)(_taxcodeno)
		End If
	End Sub
	''' <summary>
	''' Same change rules as setPayslip, notifying "taxcodeno" when the key or loaded instance
	''' differs.
	''' </summary>
	Public Sub setTaxcode(ob As melredor.Employee.Emp_Taxincomecodes)
		Dim origvalue As Boolean
		If isloadedTaxcode() Then
			If Not Taxcode Is ob Then
				origvalue=True
			Else
				origvalue=False
			End If
		Else
			origvalue=True
		End If
		_Taxcode = ob
		If ob Is Nothing Then
			_taxcodeno = Nothing
		Else If _taxcodeno.HasValue AndAlso _taxcodeno = ob.__primarykey Then
			origvalue = False
		Else
			_taxcodeno = Convert.ToInt32(ob.__primarykey)
			origvalue = True
		End If
		If origvalue Then PropertyHasChanged("taxcodeno")
	End Sub
	''' <summary>
	''' GL account reference checked against Glaccount. payment_glaccno points to the same table
	''' through its own key and cached object.
	''' </summary>
	Private _glaccno As Integer?
	<DataMember>
	Public Overridable Property glaccno As Integer?
		Get
			Return _glaccno
		End Get
		Set(ByVal value As Integer?)
			If value=0 Then value=Nothing
			Dim origvalue As Boolean=False
			value=PropertyModify("glaccno", value)
			If Not value.HasValue Then
				If _glaccno.HasValue Then
					origvalue = True
				End If
			Else If Not value.Equals(_glaccno) Then
				origvalue = True
			End If
			If origvalue Then
				If Not _ddx Is Nothing AndAlso value.HasValue Then
					If Not _ddx._loading And __checkForeignExists Then
						If Not _ddx.Exists(Of melredor.GL.Glaccount)(value) Then
							Throw New DatabaseNotFoundException(String.Format("GLACCOUNT #{0} Does Not Exist In Database [Emp_Payslip_Fringebenefit]", value))
						End If
					End If
				End If
				_Glacc = Nothing
				_glaccno = value
				PropertyHasChanged("glaccno")
			End If
		End Set
	End Property
	Private _Glacc As melredor.GL.Glaccount = Nothing
	<IgnoreDataMember>
	<Newtonsoft.Json.JsonIgnore>
	<System.ComponentModel.Browsable(True)>
	Public Overridable ReadOnly Property Glacc As melredor.GL.Glaccount
		Get
			If Not _glaccno.HasValue Then Return Nothing
			If _Glacc Is Nothing Then
				If __AutoLoad Then
					loadGlacc(,)
				Else
					Throw New Exception("Attempted to access Glacc before calling loadGlacc [GLACCOUNT]")
				End If
			End If
			Return _Glacc
		End Get
	End Property
	Public ReadOnly Property glaccno_NiceID As String
		Get
			If Not glaccno.HasValue Then Return Nothing
			Return glaccno.ToString
		End Get
	End Property
	Public Function isloadedGlacc() As Boolean
		If _Glacc Is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadGlacc()
		_Glacc = Nothing
	End Sub
	''' <summary>
	''' Same skip, reload and cached rules as loadPayslip, keyed by _glaccno.
	''' </summary>
	Public Sub loadGlacc(Optional reload As Boolean = False,Optional cached As Boolean = False)
		Dim ctx = _ddx
		If ctx Is Nothing Then
			If __AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadGlacc")
		End If
		If Not _glaccno.HasValue Then
			_Glacc = Nothing
			Exit Sub
		End If
		If Not _Glacc Is Nothing Then
			If reload Then
			'pass
			ElseIf _Glacc Is Nothing Then
			'pass
			ElseIf _Glacc.__primarykey <> _glaccno Then
			'pass
			Else
				Return
			End If
		End If
		If cached Then
			_Glacc = ctx.LoadCached(Of melredor.GL.Glaccount)(_glaccno)
		Else
			_Glacc = ctx.Load(Of melredor.GL.Glaccount)(_glaccno)
		End If
	End Sub
	''' <summary>
	''' Same change rules as setPayslip, notifying "glaccno".
	''' </summary>
	Public Sub setGlacc(ob As melredor.GL.Glaccount)
		Dim origvalue As Boolean
		If isloadedGlacc() Then
			If Not Glacc Is ob Then
				origvalue=True
			Else
				origvalue=False
			End If
		Else
			origvalue=True
		End If
		_Glacc = ob
		If ob Is Nothing Then
			_glaccno = Nothing
		Else If _glaccno.HasValue AndAlso _glaccno = ob.__primarykey Then
			origvalue = False
		Else
			_glaccno = Convert.ToInt32(ob.__primarykey)
			origvalue = True
		End If
		If origvalue Then PropertyHasChanged("glaccno")
	End Sub
	''' <summary>
	''' Second GL account reference. Its existence check and error text are the same as glaccno's,
	''' but it keeps a separate cache.
	''' </summary>
	Private _payment_glaccno As Integer?
	<DataMember>
	Public Overridable Property payment_glaccno As Integer?
		Get
			Return _payment_glaccno
		End Get
		Set(ByVal value As Integer?)
			If value=0 Then value=Nothing
			Dim origvalue As Boolean=False
			value=PropertyModify("payment_glaccno", value)
			If Not value.HasValue Then
				If _payment_glaccno.HasValue Then
					origvalue = True
				End If
			Else If Not value.Equals(_payment_glaccno) Then
				origvalue = True
			End If
			If origvalue Then
				If Not _ddx Is Nothing AndAlso value.HasValue Then
					If Not _ddx._loading And __checkForeignExists Then
						If Not _ddx.Exists(Of melredor.GL.Glaccount)(value) Then
							Throw New DatabaseNotFoundException(String.Format("GLACCOUNT #{0} Does Not Exist In Database [Emp_Payslip_Fringebenefit]", value))
						End If
					End If
				End If
				_Payment_Glacc = Nothing
				_payment_glaccno = value
				PropertyHasChanged("payment_glaccno")
			End If
		End Set
	End Property
	Private _Payment_Glacc As melredor.GL.Glaccount = Nothing
	<IgnoreDataMember>
	<Newtonsoft.Json.JsonIgnore>
	<System.ComponentModel.Browsable(True)>
	Public Overridable ReadOnly Property Payment_Glacc As melredor.GL.Glaccount
		Get
			If Not _payment_glaccno.HasValue Then Return Nothing
			If _Payment_Glacc Is Nothing Then
				If __AutoLoad Then
					loadPayment_Glacc(,)
				Else
					Throw New Exception("Attempted to access Payment_Glacc before calling loadPayment_Glacc [GLACCOUNT]")
				End If
			End If
			Return _Payment_Glacc
		End Get
	End Property
	Public ReadOnly Property payment_glaccno_NiceID As String
		Get
			If Not payment_glaccno.HasValue Then Return Nothing
			Return payment_glaccno.ToString
		End Get
	End Property
	Public Function isloadedPayment_Glacc() As Boolean
		If _Payment_Glacc Is Nothing Then Return False
		Return True
	End Function
	Public Sub unloadPayment_Glacc()
		_Payment_Glacc = Nothing
	End Sub
	''' <summary>
	''' Same skip, reload and cached rules as loadPayslip, keyed by _payment_glaccno.
	''' </summary>
	Public Sub loadPayment_Glacc(Optional reload As Boolean = False,Optional cached As Boolean = False)
		Dim ctx = _ddx
		If ctx Is Nothing Then
			If __AutoLoad Then Return
			Throw New Exception("_ddx DataContext not set - loadPayment_Glacc")
		End If
		If Not _payment_glaccno.HasValue Then
			_Payment_Glacc = Nothing
			Exit Sub
		End If
		If Not _Payment_Glacc Is Nothing Then
			If reload Then
			'pass
			ElseIf _Payment_Glacc Is Nothing Then
			'pass
			ElseIf _Payment_Glacc.__primarykey <> _payment_glaccno Then
			'pass
			Else
				Return
			End If
		End If
		If cached Then
			_Payment_Glacc = ctx.LoadCached(Of melredor.GL.Glaccount)(_payment_glaccno)
		Else
			_Payment_Glacc = ctx.Load(Of melredor.GL.Glaccount)(_payment_glaccno)
		End If
	End Sub
	''' <summary>
	''' Same change rules as setPayslip, notifying "payment_glaccno".
	''' </summary>
	Public Sub setPayment_Glacc(ob As melredor.GL.Glaccount)
		Dim origvalue As Boolean
		If isloadedPayment_Glacc() Then
			If Not Payment_Glacc Is ob Then
				origvalue=True
			Else
				origvalue=False
			End If
		Else
			origvalue=True
		End If
		_Payment_Glacc = ob
		If ob Is Nothing Then
			_payment_glaccno = Nothing
		Else If _payment_glaccno.HasValue AndAlso _payment_glaccno = ob.__primarykey Then
			origvalue = False
		Else
			_payment_glaccno = Convert.ToInt32(ob.__primarykey)
			origvalue = True
		End If
		If origvalue Then PropertyHasChanged("payment_glaccno")
	End Sub
	Private _tag As String
	<DataMember>
	Public Overridable Property tag As String
		Get
			Return _tag
		End Get
		Set(ByVal value As String)
			Dim origvalue As Boolean=False
			If Not value Is Nothing Then
				' Strings longer than 255 characters are cut to their first 255. Truncation alone
				' marks a change, so a 300-character input always notifies, even if the truncated
				' text matches the stored value.
				If value.Length>255 Then value=value.Substring(0,255) : origvalue=True
			End If
			value=PropertyModify("tag", value)
			' Nothing and a non-null string are compared by value with Equals, so assigning an
			' identical string leaves the property unchanged.
			If value Is Nothing Then
				If _tag IsNot Nothing Then
					origvalue = True
				End If
			Else If Not value.Equals(_tag) Then
				origvalue = True
			End If
			If origvalue Then
				_tag = value
				PropertyHasChanged("tag")
			End If
		End Set
	End Property
	Private _description As String
	<DataMember>
	Public Overridable Property description As String
		Get
			Return _description
		End Get
		Set(ByVal value As String)
			Dim origvalue As Boolean=False
			If Not value Is Nothing Then
				' Same 255-character truncation and change rule as tag.
				If value.Length>255 Then value=value.Substring(0,255) : origvalue=True
			End If
			value=PropertyModify("description", value)
			If value Is Nothing Then
				If _description IsNot Nothing Then
					origvalue = True
				End If
			Else If Not value.Equals(_description) Then
				origvalue = True
			End If
			If origvalue Then
				_description = value
				PropertyHasChanged("description")
			End If
		End Set
	End Property
	Private _amount As Decimal
	<DataMember>
	Public Overridable Property amount As Decimal
		Get
			Return _amount
		End Get
		Set(ByVal value As Decimal)
			Dim origvalue As Boolean=False
			' The amount is clamped to the range given by MaxValuePrecisionScale and
			' MinValuePrecisionScale for (12,2), except while an attached context is loading, when
			' out-of-range values pass through unchanged.
			If value>MaxValuePrecisionScale(12,2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value=MaxValuePrecisionScale(12,2)
			If value<MinValuePrecisionScale(12,2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value=MinValuePrecisionScale(12,2)
			value=PropertyModify("amount", value)
			' Comparison happens after clamping and PropertyModify, so assigning an over-range
			' value when the maximum is already stored raises no notification.
			If Not _amount = value Then origvalue = True
			If origvalue Then
				_amount = value
				PropertyHasChanged("amount")
			End If
		End Set
	End Property


	''' <summary>
	''' Field-name-to-type map handed to SanitizeDictionary. It also lists the navigation names such
	''' as Payslip with the key's type Integer?.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
		Dim output = new Dictionary(Of String, Type)(8)
		output("pkno")= GetType(Integer)
		output("payslipno")= GetType(Integer?)
		output("Payslip")= GetType(Integer?)
		output("taxcodeno")= GetType(Integer?)
		output("Taxcode")= GetType(Integer?)
		output("glaccno")= GetType(Integer?)
		output("Glacc")= GetType(Integer?)
		output("payment_glaccno")= GetType(Integer?)
		output("Payment_Glacc")= GetType(Integer?)
		output("tag")= GetType(String)
		output("description")= GetType(String)
		output("amount")= GetType(Decimal)
		Return output
	End Function

	Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String,Object)
		Return SanitizeDictionary(_Fields, dict)
	End Function

	''' <summary>
	''' Writes backing fields directly, so no PropertyModify, change notification, zero-to-Nothing
	''' step, truncation, clamping or existence check is applied. Keys absent from dict leave their
	''' fields untouched.
	''' </summary>
	Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
		If sanitize Then dict=_SanitizeDictionary(dict)
		Dim ob As Object=Nothing
		If dict.TryGetValue("pkno", ob) Then
			' For pkno, DBNull maps to 0 because the key is a non-nullable Integer.
			If ob Is DBNull.Value Then
				_pkno = 0
			Else
				_pkno = CType(ob,Integer)
			End If
		End If
		If dict.TryGetValue("payslipno", ob) Then
			If ob Is DBNull.Value Then
				_payslipno = Nothing
			Else
				' CType must succeed on the stored object. A value that cannot convert to Integer?
				' throws here.
				_payslipno = CType(ob,Integer?)
			End If
		End If
		If dict.TryGetValue("taxcodeno", ob) Then
			If ob Is DBNull.Value Then
				_taxcodeno = Nothing
			Else
				_taxcodeno = CType(ob,Integer?)
			End If
		End If
		If dict.TryGetValue("glaccno", ob) Then
			If ob Is DBNull.Value Then
				_glaccno = Nothing
			Else
				_glaccno = CType(ob,Integer?)
			End If
		End If
		If dict.TryGetValue("payment_glaccno", ob) Then
			If ob Is DBNull.Value Then
				_payment_glaccno = Nothing
			Else
				_payment_glaccno = CType(ob,Integer?)
			End If
		End If
		If dict.TryGetValue("tag", ob) Then
			If ob Is DBNull.Value Then
				_tag = Nothing
			Else
				_tag = CType(ob,String)
			End If
		End If
		If dict.TryGetValue("description", ob) Then
			If ob Is DBNull.Value Then
				_description = Nothing
			Else
				_description = CType(ob,String)
			End If
		End If
		If dict.TryGetValue("amount", ob) Then
			If ob Is DBNull.Value Then
				' Assigning Nothing to a Decimal stores 0, so a DBNull amount reads back as 0.
				_amount = Nothing
			Else
				_amount = CType(ob,Decimal)
			End If
		End If
	End Sub
	''' <summary>
	''' Emits only the eight column values, leaving nullable keys as Nothing, and omits the cached
	''' related objects.
	''' </summary>
	Public overrides Function _ToDictionary() As Dictionary(Of String, Object)
		Dim output = new Dictionary(Of String, Object)(8)
		output("pkno")=_pkno
		output("payslipno")=_payslipno
		output("taxcodeno")=_taxcodeno
		output("glaccno")=_glaccno
		output("payment_glaccno")=_payment_glaccno
		output("tag")=_tag
		output("description")=_description
		output("amount")=_amount
		Return output
	End Function
	''' <summary>
	''' colidx maps column names to reader ordinals. Columns missing from it are skipped and keep
	''' their current field values.
	''' </summary>
	Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
		Dim i As Integer =0
		If colidx.TryGetValue("pkno", i) Then
			If reader.IsDBNull(i) Then
				_pkno = 0
			Else
				' GetInt32 requires the column to hold a 32-bit integer. Other column types make
				' the reader throw.
				_pkno = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("payslipno", i) Then
			If reader.IsDBNull(i) Then
				_payslipno = Nothing
			Else
				_payslipno = CType(reader.GetInt32(i),Integer?)
			End If
		End If
		If colidx.TryGetValue("taxcodeno", i) Then
			If reader.IsDBNull(i) Then
				_taxcodeno = Nothing
			Else
				_taxcodeno = CType(reader.GetInt32(i),Integer?)
			End If
		End If
		If colidx.TryGetValue("glaccno", i) Then
			If reader.IsDBNull(i) Then
				_glaccno = Nothing
			Else
				_glaccno = CType(reader.GetInt32(i),Integer?)
			End If
		End If
		If colidx.TryGetValue("payment_glaccno", i) Then
			If reader.IsDBNull(i) Then
				_payment_glaccno = Nothing
			Else
				_payment_glaccno = CType(reader.GetInt32(i),Integer?)
			End If
		End If
		If colidx.TryGetValue("tag", i) Then
			If reader.IsDBNull(i) Then
				_tag = Nothing
			Else
				_tag = reader.GetString(i)
			End If
		End If
		If colidx.TryGetValue("description", i) Then
			If reader.IsDBNull(i) Then
				_description = Nothing
			Else
				_description = reader.GetString(i)
			End If
		End If
		If colidx.TryGetValue("amount", i) Then
			If reader.IsDBNull(i) Then
				_amount = Nothing
			Else
				' Values read from the database are capped at MaxValuePrecisionScale(12,2) with
				' Math.Min. No lower bound is applied here.
				_amount = CType(Math.Min(reader.GetDecimal(i),MaxValuePrecisionScale(12,2)),Decimal)
			End If
		End If
	End Sub

End Class
End Namespace
