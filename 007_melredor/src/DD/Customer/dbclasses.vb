' Maps two database tables onto DDbase subclasses: each exposes its table name, primary key column
' and key value, and one property per column. Every property setter passes the incoming value
' through PropertyModify and calls PropertyHasChanged only when the stored value actually differs.
' Foreign-key numbers are paired with lazily loaded navigation objects fetched through the _ddx
' data context. _FromDictionary and _FromSQLReader fill the backing fields directly, skipping
' setter logic, while _ToDictionary exports the same backing fields. _Fields, used by
' _SanitizeDictionary, supplies the name-to-type map for incoming dictionaries.
Option Explicit On

Imports System.Text
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

Namespace DD.Customer

''' <summary>
''' A DBDETAILLINKEDALLOCATION row keyed by allocationno. It holds three optional links, a debit
''' detail and a credit detail (both Dbdetail) and a customer (Dbmaster), plus two amounts, a reason
''' text and the numeric key.
''' </summary>
<DataContract>
<Serializable>
Public Class Dbdetaillinkedallocation
	Inherits DDbase
	<IgnoreDataMember>
	Public Overrides ReadOnly Property __table As String
		Get
			Return "DBDETAILLINKEDALLOCATION"
		End Get
	End Property
	
	''' <summary>
	''' Reading returns the key boxed as Object. Writing goes through the allocationno setter, so
	''' PropertyModify and change notification still apply, and CType throws if the value cannot
	''' convert to Integer.
	''' </summary>
	<IgnoreDataMember>
	Public Overrides Property __primarykey As Object
		Get
			Return allocationno
		End Get
		Set(ByVal value As Object)
			allocationno = CType(value, Integer)
		End Set
	End Property
	
	<IgnoreDataMember>
	Public Overrides ReadOnly Property __pkcolname As String
		Get
			Return "allocationno"
		End Get
	End Property
	
	Public ReadOnly Property allocationno_NiceID As String
		Get
			Return allocationno.ToString
		End Get
	End Property
	
	Private _allocationno As Integer
	<DataMember>
	Public Overridable Property allocationno As Integer
		Get
			Return _allocationno
		End Get
		Set(ByVal value As Integer)
			Dim changed As Boolean = False
			' The comparison runs after PropertyModify, so whatever PropertyModify returns is the
			' value stored and compared. Assigning the current value raises no notification.
			value = CType(PropertyModify("allocationno", value), Integer)
			If Me._allocationno <> value Then changed = True
			If changed Then
				Me._allocationno = value
				PropertyHasChanged("allocationno")
			End If
		End Set
	End Property
	
	Private _debit_detailno As Integer?
	<DataMember>
	Public Overridable Property debit_detailno As Integer?
		Get
			Return _debit_detailno
		End Get
		Set(ByVal value As Integer?)
			' Zero means "no link". Setting 0 stores Nothing, and that counts as a change only if
			' a key was previously set.
			If (value Is Nothing OrElse value = 0) Then
				value = Nothing
			End If
			Dim changed As Boolean = False
			value = CType(PropertyModify("debit_detailno", value), Integer?)
			' Nothing replacing Nothing is not a change. A non-null value is compared with Equals,
			' so 5 over 5 is unchanged and 5 over Nothing is changed.
			If value Is Nothing AndAlso _debit_detailno IsNot Nothing Then
				changed = True
			ElseIf value IsNot Nothing AndAlso Not value.Equals(_debit_detailno) Then
				changed = True
			End If
			If changed = True Then
				' The Dbdetail existence lookup runs only when a context is attached, the value is
				' non-null, the context is not loading and __checkForeignExists is set. Throwing
				' here leaves the key, the cached object and change tracking untouched.
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Customer.Dbdetail)(value) Then
					Throw New DatabaseNotFoundException("DBDETAIL #" & value.ToString & " Does Not Exist In Database [Dbdetaillinkedallocation]")
				End If
				' Drops the cached Dbdetail so the next Debit_Detail read loads the record for the
				' new key, not the old one.
				Me._Debit_Detail = Nothing
				Me._debit_detailno = value
				PropertyHasChanged("debit_detailno")
			End If
		End Set
	End Property
	
	Private _Debit_Detail As melredor.Customer.Dbdetail = Nothing
	<JsonIgnoreAttribute()>
	<IgnoreDataMember()>
	<System.ComponentModel.Browsable(True)>
	Public Overridable ReadOnly Property Debit_Detail As melredor.Customer.Dbdetail
		Get
			' With no key the getter returns Nothing without touching the context. Otherwise it
			' loads on first access when __AutoLoad is on and throws when it is off. With
			' __AutoLoad on but no _ddx, loadDebit_Detail returns silently, so this still yields
			' Nothing.
			If Not _debit_detailno.HasValue Then
				Return Nothing
			End If
			If _Debit_Detail Is Nothing Then
				If Me.__AutoLoad Then
					loadDebit_Detail()
				Else
					Throw New Exception("Attempted to access Debit_Detail before calling loadDebit_Detail [DBDETAIL]")
				End If
			End If
			Return Me._Debit_Detail
		End Get
	End Property
	
	Public ReadOnly Property debit_detailno_NiceID As String
		Get
			If debit_detailno Is Nothing Then Return Nothing
			Return debit_detailno.ToString
		End Get
	End Property
	
	Public Function isloadedDebit_Detail() As Boolean
		If _Debit_Detail Is Nothing Then Return False
		Return True
	End Function
	
	Public Sub unloadDebit_Detail()
		_Debit_Detail = Nothing
	End Sub
	
	''' <summary>
	''' Loads the Dbdetail for _debit_detailno through _ddx. reload forces a fresh fetch, and cached
	''' selects LoadCached over Load. A missing context throws unless __AutoLoad is on, in which
	''' case the method just returns.
	''' </summary>
	Public Sub loadDebit_Detail(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim ddx = _ddx
		If ddx Is Nothing Then
			If Me.__AutoLoad Then
				Return
			Else
				Throw New Exception("_ddx DataContext not set - loadDebit_Detail")
			End If
		End If
		
		If Not _debit_detailno.HasValue Then
			_Debit_Detail = Nothing
			Return
		End If
		
		' An already-loaded object is kept when its primary key still equals _debit_detailno. A
		' reload request or a key mismatch falls through to fetch again. For example, a loaded
		' detail 7 with key 9 gets reloaded.
		If Not _Debit_Detail Is Nothing Then
			If reload Then
			Else
				If _Debit_Detail IsNot Nothing AndAlso _Debit_Detail.__primarykey <> _debit_detailno Then
				Else
					Return
				End If
			End If
		End If
		If cached Then
			_Debit_Detail = ddx.LoadCached(Of melredor.Customer.Dbdetail)(_debit_detailno)
		Else
			_Debit_Detail = ddx.Load(Of melredor.Customer.Dbdetail)(_debit_detailno)
		End If
	End Sub
	
	''' <summary>
	''' Sets the object and the key together, bypassing PropertyModify and the existence check.
	''' Notification depends only on the key: if the key is already 5 and ob's key is 5, nothing is
	''' raised even when ob is a different instance. Passing Nothing clears the key, and
	''' notification is raised unless the same Nothing was already loaded.
	''' </summary>
	Public Sub setDebit_Detail(ob As melredor.Customer.Dbdetail)
		Dim changed As Boolean
		If isloadedDebit_Detail Then
			If Not Debit_Detail Is ob Then
				changed = True
			Else
				changed = False
			End If
		Else
			changed = True
		End If
		_Debit_Detail = ob
		If ob Is Nothing Then
			_debit_detailno = Nothing
		Else
			If _debit_detailno IsNot Nothing AndAlso _debit_detailno = ob.__primarykey Then
				changed = False
			Else
				' Converts the object's Object-typed primary key to Integer. A key that cannot
				' convert throws after _Debit_Detail has already been replaced.
				_debit_detailno = Convert.ToInt32(ob.__primarykey)
				changed = True
			End If
		End If
		If changed Then
			PropertyHasChanged("debit_detailno")
		End If
	End Sub
	
	Private _credit_detailno As Integer?
	<DataMember>
	Public Overridable Property credit_detailno As Integer?
		Get
			Return _credit_detailno
		End Get
		Set(ByVal value As Integer?)
			' Follows the same rules as debit_detailno: zero becomes Nothing, the Dbdetail
			' existence check is conditional, and the cached Credit_Detail is cleared on change.
			If (value Is Nothing OrElse value = 0) Then
				value = Nothing
			End If
			Dim changed As Boolean = False
			value = CType(PropertyModify("credit_detailno", value), Integer?)
			If value Is Nothing AndAlso _credit_detailno IsNot Nothing Then
				changed = True
			ElseIf value IsNot Nothing AndAlso Not value.Equals(_credit_detailno) Then
				changed = True
			End If
			If changed = True Then
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Customer.Dbdetail)(value) Then
					Throw New DatabaseNotFoundException("DBDETAIL #" & value.ToString & " Does Not Exist In Database [Dbdetaillinkedallocation]")
				End If
				Me._Credit_Detail = Nothing
				Me._credit_detailno = value
				PropertyHasChanged("credit_detailno")
			End If
		End Set
	End Property
	
	Private _Credit_Detail As melredor.Customer.Dbdetail = Nothing
	<JsonIgnoreAttribute()>
	<IgnoreDataMember()>
	<System.ComponentModel.Browsable(True)>
	Public Overridable ReadOnly Property Credit_Detail As melredor.Customer.Dbdetail
		Get
			' Returns Nothing for an empty key. Otherwise it auto-loads when __AutoLoad is on and
			' throws when it is off, exactly like Debit_Detail.
			If Not _credit_detailno.HasValue Then
				Return Nothing
			End If
			If _Credit_Detail Is Nothing Then
				If Me.__AutoLoad Then
					loadCredit_Detail()
				Else
					Throw New Exception("Attempted to access Credit_Detail before calling loadCredit_Detail [DBDETAIL]")
				End If
			End If
			Return Me._Credit_Detail
		End Get
	End Property
	
	Public ReadOnly Property credit_detailno_NiceID As String
		Get
			If credit_detailno Is Nothing Then Return Nothing
			Return credit_detailno.ToString
		End Get
	End Property
	
	Public Function isloadedCredit_Detail() As Boolean
		If _Credit_Detail Is Nothing Then Return False
		Return True
	End Function
	
	Public Sub unloadCredit_Detail()
		_Credit_Detail = Nothing
	End Sub
	
	Public Sub loadCredit_Detail(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim ddx = _ddx
		If ddx Is Nothing Then
			If Me.__AutoLoad Then
				Return
			Else
				Throw New Exception("_ddx DataContext not set - loadCredit_Detail")
			End If
		End If
		
		If Not _credit_detailno.HasValue Then
			_Credit_Detail = Nothing
			Return
		End If
		
		' Skips fetching when the loaded object's key already matches _credit_detailno, unless
		' reload is requested.
		If Not _Credit_Detail Is Nothing Then
			If reload Then
			Else
				If _Credit_Detail IsNot Nothing AndAlso _Credit_Detail.__primarykey <> _credit_detailno Then
				Else
					Return
				End If
			End If
		End If
		If cached Then
			_Credit_Detail = ddx.LoadCached(Of melredor.Customer.Dbdetail)(_credit_detailno)
		Else
			_Credit_Detail = ddx.Load(Of melredor.Customer.Dbdetail)(_credit_detailno)
		End If
	End Sub
	
	''' <summary>
	''' Same contract as setDebit_Detail: notification follows key equality, not object identity.
	''' </summary>
	Public Sub setCredit_Detail(ob As melredor.Customer.Dbdetail)
		Dim changed As Boolean
		If isloadedCredit_Detail Then
			If Not Credit_Detail Is ob Then
				changed = True
			Else
				changed = False
			End If
		Else
			changed = True
		End If
		_Credit_Detail = ob
		If ob Is Nothing Then
			_credit_detailno = Nothing
		Else
			If _credit_detailno IsNot Nothing AndAlso _credit_detailno = ob.__primarykey Then
				changed = False
			Else
				_credit_detailno = Convert.ToInt32(ob.__primarykey)
				changed = True
			End If
		End If
		If changed Then
			PropertyHasChanged("credit_detailno")
		End If
	End Sub
	
	Private _custno As Integer?
	<DataMember>
	Public Overridable Property custno As Integer?
		Get
			Return _custno
		End Get
		Set(ByVal value As Integer?)
			' Zero becomes Nothing. A non-null key is checked against Dbmaster, not Dbdetail,
			' under the same loading and __checkForeignExists conditions.
			If (value Is Nothing OrElse value = 0) Then
				value = Nothing
			End If
			Dim changed As Boolean = False
			value = CType(PropertyModify("custno", value), Integer?)
			If value Is Nothing AndAlso _custno IsNot Nothing Then
				changed = True
			ElseIf value IsNot Nothing AndAlso Not value.Equals(_custno) Then
				changed = True
			End If
			If changed = True Then
				If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Customer.Dbmaster)(value) Then
					Throw New DatabaseNotFoundException("DBMASTER #" & value.ToString & " Does Not Exist In Database [Dbdetaillinkedallocation]")
				End If
				Me._Cust = Nothing
				Me._custno = value
				PropertyHasChanged("custno")
			End If
		End Set
	End Property
	
	Private _Cust As melredor.Customer.Dbmaster = Nothing
	<JsonIgnoreAttribute()>
	<IgnoreDataMember()>
	<System.ComponentModel.Browsable(True)>
	Public Overridable ReadOnly Property Cust As melredor.Customer.Dbmaster
		Get
			' Lazy access to the customer record: Nothing for an empty key, auto-load or throw
			' otherwise.
			If Not _custno.HasValue Then
				Return Nothing
			End If
			If _Cust Is Nothing Then
				If Me.__AutoLoad Then
					loadCust()
				Else
					Throw New Exception("Attempted to access Cust before calling loadCust [DBMASTER]")
				End If
			End If
			Return Me._Cust
		End Get
	End Property
	
	Public ReadOnly Property custno_NiceID As String
		Get
			If custno Is Nothing Then Return Nothing
			Return custno.ToString
		End Get
	End Property
	
	Public Function isloadedCust() As Boolean
		If _Cust Is Nothing Then Return False
		Return True
	End Function
	
	Public Sub unloadCust()
		_Cust = Nothing
	End Sub
	
	Public Sub loadCust(Optional reload As Boolean = False, Optional cached As Boolean = False)
		Dim ddx = _ddx
		If ddx Is Nothing Then
			If Me.__AutoLoad Then
				Return
			Else
				Throw New Exception("_ddx DataContext not set - loadCust")
			End If
		End If
		
		If Not _custno.HasValue Then
			_Cust = Nothing
			Return
		End If
		
		' A loaded customer whose key matches _custno is kept. reload or a mismatch triggers a new
		' Load or LoadCached call.
		If Not _Cust Is Nothing Then
			If reload Then
			Else
				If _Cust IsNot Nothing AndAlso _Cust.__primarykey <> _custno Then
				Else
					Return
				End If
			End If
		End If
		If cached Then
			_Cust = ddx.LoadCached(Of melredor.Customer.Dbmaster)(_custno)
		Else
			_Cust = ddx.Load(Of melredor.Customer.Dbmaster)(_custno)
		End If
	End Sub
	
	''' <summary>
	''' Replaces the customer object and key, raising a custno change only when the key number
	''' differs or the link is cleared.
	''' </summary>
	Public Sub setCust(ob As melredor.Customer.Dbmaster)
		Dim changed As Boolean
		If isloadedCust Then
			If Not Cust Is ob Then
				changed = True
			Else
				changed = False
			End If
		Else
			changed = True
		End If
		_Cust = ob
		If ob Is Nothing Then
			_custno = Nothing
		Else
			If _custno IsNot Nothing AndAlso _custno = ob.__primarykey Then
				changed = False
			Else
				_custno = Convert.ToInt32(ob.__primarykey)
				changed = True
			End If
		End If
		If changed Then
			PropertyHasChanged("custno")
		End If
	End Sub
	
	Private _reason As String
	<DataMember>
	Public Overridable Property reason As String
		Get
			Return _reason
		End Get
		Set(ByVal value As String)
			Dim changed As Boolean = False
			' Text longer than 255 characters is cut to its first 255. The cut itself marks the
			' value changed, so a 300-character string whose first 255 characters equal the stored
			' text still raises PropertyHasChanged.
			If value IsNot Nothing AndAlso value.Length > 255 Then
				value = value.Substring(0, 255)
				changed = True
			End If
			value = CType(PropertyModify("reason", value), String)
			If value Is Nothing AndAlso _reason IsNot Nothing Then
				changed = True
			ElseIf value IsNot Nothing AndAlso Not value.Equals(_reason) Then
				changed = True
			End If
			If changed = True Then
				Me._reason = value
				PropertyHasChanged("reason")
			End If
		End Set
	End Property
	
	Private _allocation_debit As Decimal
	<DataMember>
	Public Overridable Property allocation_debit As Decimal
		Get
			Return _allocation_debit
		End Get
		Set(ByVal value As Decimal)
			Dim changed As Boolean = False
			' Values outside the range returned by Main.MaxValuePrecisionScale and
			' MinValuePrecisionScale for precision 11, scale 2 are clamped to that bound. The
			' clamp is skipped while the attached context is loading, so an out-of-range value can
			' then be stored unchanged.
			If value > Main.MaxValuePrecisionScale(11, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(11, 2)
			End If
			If value < Main.MinValuePrecisionScale(11, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(11, 2)
			End If
			value = CType(PropertyModify("allocation_debit", value), Decimal)
			If Me._allocation_debit <> value Then changed = True
			If changed Then
				Me._allocation_debit = value
				PropertyHasChanged("allocation_debit")
			End If
		End Set
	End Property
	
	Private _allocation_credit As Decimal
	<DataMember>
	Public Overridable Property allocation_credit As Decimal
		Get
			Return _allocation_credit
		End Get
		Set(ByVal value As Decimal)
			Dim changed As Boolean = False
			' Uses the same clamping rule as allocation_debit, including the exemption while the
			' context is loading.
			If value > Main.MaxValuePrecisionScale(11, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(11, 2)
			End If
			If value < Main.MinValuePrecisionScale(11, 2) Then
				If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(11, 2)
			End If
			value = CType(PropertyModify("allocation_credit", value), Decimal)
			If Me._allocation_credit <> value Then changed = True
			If changed Then
				Me._allocation_credit = value
				PropertyHasChanged("allocation_credit")
			End If
		End Set
	End Property
	
	''' <summary>
	''' Builds the name-to-type map handed to DDbase.SanitizeDictionary. Besides the seven columns,
	''' it lists the navigation names Debit_Detail, Credit_Detail and Cust typed as Integer?, giving
	''' ten entries; the capacity of 7 is only an initial size.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, System.Type)
		Dim fieldlist As Dictionary(Of String, System.Type) = New Dictionary(Of String, System.Type)(7)
		fieldlist("allocationno") = GetType(Integer)
		fieldlist("debit_detailno") = GetType(Integer?)
		fieldlist("Debit_Detail") = GetType(Integer?)
		fieldlist("credit_detailno") = GetType(Integer?)
		fieldlist("Credit_Detail") = GetType(Integer?)
		fieldlist("custno") = GetType(Integer?)
		fieldlist("Cust") = GetType(Integer?)
		fieldlist("reason") = GetType(String)
		fieldlist("allocation_debit") = GetType(Decimal)
		fieldlist("allocation_credit") = GetType(Decimal)
		Return fieldlist
	End Function
	
	Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		Return DDbase.SanitizeDictionary(_Fields(), dict)
	End Function
	
	''' <summary>
	''' Writes backing fields directly, so no truncation, clamping, zero-to-Nothing rule, existence
	''' check or change notification applies. Keys absent from dict leave their fields untouched.
	''' DBNull sets Nothing, which for the Integer and Decimal fields means 0.
	''' </summary>
	Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
		If sanitize Then dict = _SanitizeDictionary(dict)
		Dim value As Object = Nothing
		If (dict.TryGetValue("allocationno", value)) Then
			If value Is System.DBNull.Value Then
				Me._allocationno = Nothing
			Else
				Me._allocationno = CType(value, Integer)
			End If
		End If
		If (dict.TryGetValue("debit_detailno", value)) Then
			If value Is System.DBNull.Value Then
				Me._debit_detailno = Nothing
			Else
				' A 0 arriving here is stored as 0 rather than converted to Nothing as the setter
				' would do. Cached navigation objects are not cleared.
				Me._debit_detailno = CType(value, Integer?)
			End If
		End If
		If (dict.TryGetValue("credit_detailno", value)) Then
			If value Is System.DBNull.Value Then
				Me._credit_detailno = Nothing
			Else
				Me._credit_detailno = CType(value, Integer?)
			End If
		End If
		If (dict.TryGetValue("custno", value)) Then
			If value Is System.DBNull.Value Then
				Me._custno = Nothing
			Else
				Me._custno = CType(value, Integer?)
			End If
		End If
		If (dict.TryGetValue("reason", value)) Then
			If value Is System.DBNull.Value Then
				Me._reason = Nothing
			Else
				Me._reason = CType(value, String)
			End If
		End If
		If (dict.TryGetValue("allocation_debit", value)) Then
			If value Is System.DBNull.Value Then
				Me._allocation_debit = Nothing
			Else
				Me._allocation_debit = CType(value, Decimal)
			End If
		End If
		If (dict.TryGetValue("allocation_credit", value)) Then
			If value Is System.DBNull.Value Then
				Me._allocation_credit = Nothing
			Else
				Me._allocation_credit = CType(value, Decimal)
			End If
		End If
	End Sub
	
	''' <summary>
	''' Exports the seven column values only, leaving navigation objects out. Empty nullable keys
	''' are boxed as Nothing rather than DBNull.
	''' </summary>
	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		Dim dict As Dictionary(Of String, Object) = New Dictionary(Of String, Object)(7)
		dict("allocationno") = Me._allocationno
		dict("debit_detailno") = Me._debit_detailno
		dict("credit_detailno") = Me._credit_detailno
		dict("custno") = Me._custno
		dict("reason") = Me._reason
		dict("allocation_debit") = Me._allocation_debit
		dict("allocation_credit") = Me._allocation_credit
		Return dict
	End Function
	
	''' <summary>
	''' colidx maps column names to reader ordinals, and any column missing from it is skipped.
	''' Fields are assigned directly, without setters or notifications.
	''' </summary>
	Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
		Dim i As Integer = 0
		If colidx.TryGetValue("allocationno", i) Then
			If reader.IsDBNull(i) Then
				Me._allocationno = Nothing
			Else
				Me._allocationno = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("debit_detailno", i) Then
			If reader.IsDBNull(i) Then
				Me._debit_detailno = Nothing
			Else
				Me._debit_detailno = CType(reader.GetInt32(i), Integer?)
			End If
		End If
		If colidx.TryGetValue("credit_detailno", i) Then
			If reader.IsDBNull(i) Then
				Me._credit_detailno = Nothing
			Else
				Me._credit_detailno = CType(reader.GetInt32(i), Integer?)
			End If
		End If
		If colidx.TryGetValue("custno", i) Then
			If reader.IsDBNull(i) Then
				Me._custno = Nothing
			Else
				Me._custno = CType(reader.GetInt32(i), Integer?)
			End If
		End If
		If colidx.TryGetValue("reason", i) Then
			If reader.IsDBNull(i) Then
				Me._reason = Nothing
			Else
				Me._reason = reader.GetString(i)
			End If
		End If
		If colidx.TryGetValue("allocation_debit", i) Then
			If reader.IsDBNull(i) Then
				Me._allocation_debit = Nothing
			Else
				' Only the upper bound is applied here, via Math.Min, so a value below
				' MinValuePrecisionScale(11, 2) is stored as read.
				Me._allocation_debit = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(11, 2))
			End If
		End If
		If colidx.TryGetValue("allocation_credit", i) Then
			If reader.IsDBNull(i) Then
				Me._allocation_credit = Nothing
			Else
				Me._allocation_credit = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(11, 2))
			End If
		End If
	End Sub
	
End Class

''' <summary>
''' A DBDISCOUNTTYPE row keyed by discountno, carrying a single text column.
''' </summary>
<DataContract>
<Serializable>
Public Class Dbdiscounttype
	Inherits DDbase
	<IgnoreDataMember>
	Public Overrides ReadOnly Property __table As String
		Get
			Return "DBDISCOUNTTYPE"
		End Get
	End Property
	
	''' <summary>
	''' Setting the key routes through the discountno setter, so PropertyModify and notification
	''' apply. The CType conversion throws for a non-integer value.
	''' </summary>
	<IgnoreDataMember>
	Public Overrides Property __primarykey As Object
		Get
			Return discountno
		End Get
		Set(ByVal value As Object)
			discountno = CType(value, Integer)
		End Set
	End Property
	
	<IgnoreDataMember>
	Public Overrides ReadOnly Property __pkcolname As String
		Get
			Return "discountno"
		End Get
	End Property
	
	Public ReadOnly Property discountno_NiceID As String
		Get
			Return discountno.ToString
		End Get
	End Property
	
	Private _discountno As Integer
	<DataMember>
	Public Overridable Property discountno As Integer
		Get
			Return _discountno
		End Get
		Set(ByVal value As Integer)
			Dim changed As Boolean = False
			value = CType(PropertyModify("discountno", value), Integer)
			If Me._discountno <> value Then changed = True
			If changed Then
				Me._discountno = value
				PropertyHasChanged("discountno")
			End If
		End Set
	End Property
	
	Private _typediscount As String
	<DataMember>
	Public Overridable Property typediscount As String
		Get
			Return _typediscount
		End Get
		Set(ByVal value As String)
			Dim changed As Boolean = False
			' Text over 100 characters keeps only its first 100, and truncation alone forces a
			' change notification.
			If value IsNot Nothing AndAlso value.Length > 100 Then
				value = value.Substring(0, 100)
				changed = True
			End If
			value = CType(PropertyModify("typediscount", value), String)
			If value Is Nothing AndAlso _typediscount IsNot Nothing Then
				changed = True
			ElseIf value IsNot Nothing AndAlso Not value.Equals(_typediscount) Then
				changed = True
			End If
			If changed = True Then
				Me._typediscount = value
				PropertyHasChanged("typediscount")
			End If
		End Set
	End Property
	
	''' <summary>
	''' A two-entry type map used by _SanitizeDictionary for this table.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, System.Type)
		Dim fieldlist As Dictionary(Of String, System.Type) = New Dictionary(Of String, System.Type)(2)
		fieldlist("discountno") = GetType(Integer)
		fieldlist("typediscount") = GetType(String)
		Return fieldlist
	End Function
	
	Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
		Return DDbase.SanitizeDictionary(_Fields(), dict)
	End Function
	
	''' <summary>
	''' Assigns fields directly without truncation or notification. Missing keys leave fields as
	''' they are, and DBNull makes discountno 0 and typediscount Nothing.
	''' </summary>
	Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
		If sanitize Then dict = _SanitizeDictionary(dict)
		Dim value As Object = Nothing
		If (dict.TryGetValue("discountno", value)) Then
			If value Is System.DBNull.Value Then
				Me._discountno = Nothing
			Else
				Me._discountno = CType(value, Integer)
			End If
		End If
		If (dict.TryGetValue("typediscount", value)) Then
			If value Is System.DBNull.Value Then
				Me._typediscount = Nothing
			Else
				Me._typediscount = CType(value, String)
			End If
		End If
	End Sub
	
	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		Dim dict As Dictionary(Of String, Object) = New Dictionary(Of String, Object)(2)
		dict("discountno") = Me._discountno
		dict("typediscount") = Me._typediscount
		Return dict
	End Function
	
	''' <summary>
	''' Reads only the columns present in colidx. A NULL discountno becomes 0, and typediscount is
	''' not truncated to 100 characters on this path.
	''' </summary>
	Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
		Dim i As Integer = 0
		If colidx.TryGetValue("discountno", i) Then
			If reader.IsDBNull(i) Then
				Me._discountno = Nothing
			Else
				Me._discountno = reader.GetInt32(i)
			End If
		End If
		If colidx.TryGetValue("typediscount", i) Then
			If reader.IsDBNull(i) Then
				Me._typediscount = Nothing
			Else
				Me._typediscount = reader.GetString(i)
			End If
		End If
	End Sub
	
End Class

End Namespace
