' Holds one row of the DB_JOURNAL_DETAIL table: a journal line with credit, debit, VAT and
' settlement discount amounts, text fields, a date, and nullable keys to a journal, customer, GL
' account, VAT type and invoice. Each property setter first normalises the value (clamping
' amounts, truncating strings, turning a zero key into Nothing), then passes it through the base
' PropertyModify, and calls PropertyHasChanged only when the stored value really changes. Each
' related object is cached next to its key. It is fetched through its load method or on access
' when __AutoLoad is set, and its set method keeps object and key in step. Row data comes in
' through _FromDictionary or _FromSQLReader, which write fields directly, and goes out through
' _ToDictionary.
Imports melredor.GL
Imports melredor.Invoice
Imports melredor.Common
Namespace DD.Customer
<Serializable()> _
<System.Runtime.Serialization.DataContract()> _
Public Class Db_Journal_Detail
Inherits DDbase 

'define properties
Dim _custjournaldetailno As Integer 
''' <summary>
''' Money fields default to 0 rather than Nothing. Their setters clamp to the range
''' MaxValuePrecisionScale/MinValuePrecisionScale gives for the column's precision and scale.
''' </summary>
Dim _credit As Decimal 
Dim _custjournalno As Nullable(Of Integer) 
''' <summary>
''' Each object field such as this caches the row its key field points to. A key setter clears the
''' cache so a stale object is never returned for a new key.
''' </summary>
Dim _Custjournal As melredor.Customer.Db_Journal = Nothing
Dim _customerno As Nullable(Of Integer) 
Dim _Customer As melredor.Customer.Dbmaster = Nothing
Dim _debit As Decimal 
Dim _description As String 
Dim _glaccno As Nullable(Of Integer) 
Dim _Glacc As Glaccount = Nothing
Dim _note As String 
Dim _reference As String 
Dim _transdate As Nullable(Of Date) 
Dim _vatamount As Decimal 
Dim _vattypeno As Nullable(Of Integer) 
Dim _Vattype As C_Vattable = Nothing
Dim _settlement_discount_amt As Decimal 
Dim _invoiceno As Nullable(Of Integer) 
Dim _Invoice As Inv_Invoice = Nothing

<System.Runtime.Serialization.IgnoreDataMember()> _
Public Overrides ReadOnly Property __table() As String
Get
    Return "DB_JOURNAL_DETAIL"
End Get
End Property
<System.Runtime.Serialization.IgnoreDataMember()> _
Public Overrides Property __primarykey() As Object
Get
    ' The key goes through the custjournaldetailno property, so a value set here passes
    ' PropertyModify and raises change notification like any other assignment.
    Return custjournaldetailno
End Get
Set(ByVal value As Object)
    custjournaldetailno = value
End Set
End Property
<System.Runtime.Serialization.IgnoreDataMember()> _
Public Overrides ReadOnly Property __pkcolname() As String
Get
    Return "custjournaldetailno"
End Get
End Property
Public ReadOnly Property custjournaldetailno_NiceID As String
Get
	' Integer key, so this is never Nothing, unlike the nullable-key NiceID properties.
	Return custjournaldetailno.ToString
End Get
End Property
<System.Runtime.Serialization.DataMemberAttribute()> _
Public Overridable Property custjournaldetailno() As Integer
Get
    Return _custjournaldetailno
End Get
Set(Value As Integer)

	    Dim outdated As Boolean = false
	    ' The base class may replace the value; the comparison below uses whatever PropertyModify
	    ' returns.
	    Value = MyBase.PropertyModify("custjournaldetailno", Value)
	    If (_custjournaldetailno <> Value) Then outdated = true

	    If outdated Then _custjournaldetailno = Value: PropertyHasChanged("custjournaldetailno")

End Set
End Property

<System.Runtime.Serialization.DataMemberAttribute()> _
Public Overridable Property credit() As Decimal
Get
    Return _credit
End Get
Set(Value As Decimal)

	    Dim outdated As Boolean = false

	' Clamping is skipped while the data context is loading, so stored values are kept as read.
	' Outside loading, or with no context, a credit above the bound is stored as the bound itself.
	If (Value > MaxValuePrecisionScale(12, 2))
	If _ddx Is Nothing OrElse Not _ddx._loading Then
	Value = MaxValuePrecisionScale(12, 2)
	End If
	End If


	If (Value < MinValuePrecisionScale(12, 2))
	If _ddx Is Nothing OrElse Not _ddx._loading Then
	Value = MinValuePrecisionScale(12, 2)
	End If
	End If
	    ' Clamping happens before PropertyModify, so the base class sees the already clamped
	    ' value.
	    Value = MyBase.PropertyModify("credit", Value)
	    If (_credit <> Value) Then outdated = true

	    If outdated Then _credit = Value: PropertyHasChanged("credit")

End Set
End Property

<System.Runtime.Serialization.DataMemberAttribute()> _
Public Overridable Property custjournalno() As Nullable(Of Integer)
Get
    Return _custjournalno
End Get
Set(Value As Nullable(Of Integer))

	    Dim outdated As Boolean = false
' Zero is treated as no key: setting 0 stores Nothing. A Nothing argument makes Value = 0 evaluate
' to Nothing, which If treats as False, so it passes through unchanged.
If Value = 0 Then Value = Nothing
	    Value = MyBase.PropertyModify("custjournalno", Value)
	    ' Changed when exactly one of old and new has a value, or both have values that differ;
	    ' setting the same key again does nothing.
	    If (Not _custjournalno.HasValue AndAlso Value.HasValue) OrElse (_custjournalno.HasValue AndAlso Not Value.HasValue) Then outdated = true Else If _custjournalno.HasValue AndAlso Value.HasValue AndAlso Not Value.Equals(_custjournalno.Value) Then outdated = true

	    If outdated Then
			' The existence check needs a context, a non-null key, no load in progress and
			' __checkForeignExists. If the row is missing it throws before any field is touched,
			' so the old key and cached object remain.
			If Not _ddx Is Nothing AndAlso Value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then If Not _ddx.Exists(Of melredor.Customer.Db_Journal)(Value) Then Throw New DatabaseNotFoundException(String.Format("DB_JOURNAL #{0} Does Not Exist In Database [Db_Journal_Detail]", Value))
			' Dropping the cached journal forces the next access or load to fetch the row for the
			' new key.
			_Custjournal = Nothing
			_custjournalno = Value: PropertyHasChanged("custjournalno")
	    End If
End Set
End Property
<System.Runtime.Serialization.IgnoreDataMember()> _
<System.ComponentModel.Browsable(True)>
<Newtonsoft.Json.JsonIgnore()> _
Public Overridable ReadOnly Property Custjournal() As melredor.Customer.Db_Journal
Get
    ' No key means no journal, with no load attempted and no exception.
    If Not _custjournalno.HasValue Then Return Nothing
    If _Custjournal Is Nothing Then
        ' With __AutoLoad set but no context, loadCustjournal returns quietly, so this getter can
        ' return Nothing even though a key is set.
        If __AutoLoad Then
            Me.loadCustjournal()
        Else
            Throw New Exception("Attempted to access Custjournal before calling loadCustjournal [DB_JOURNAL]")
        End If
    End If
    Return _Custjournal
End Get
End Property
Public ReadOnly Property custjournalno_NiceID As String
Get
	' Nothing when there is no key, otherwise the key as text.
	If Not custjournalno.HasValue Then Return Nothing
	Return custjournalno.ToString
End Get
End Property
Public Function isloadedCustjournal() As Boolean
' Reports only that an object is cached; it does not check that the object's key matches
' custjournalno.
If _Custjournal Is Nothing  then Return false
Return true
End Function
Public Sub unloadCustjournal()
    _Custjournal = Nothing
End Sub

''' <summary>
''' reload forces a fetch even when the cached object already matches; cached selects the context's
''' LoadCached instead of Load.
''' </summary>
Public Sub loadCustjournal(Optional ByVal reload As Boolean = false, Optional ByVal cached As Boolean = false)
Dim ddx = _ddx
If ddx Is Nothing Then
    ' Without a context, auto-load mode treats the load as a no-op, while explicit use throws.
    If __AutoLoad Then Exit Sub
    Throw New Exception("_ddx DataContext not set - loadCustjournal")
End If

If Not _custjournalno.HasValue Then
    _Custjournal = Nothing
    Exit Sub
End If


    ' The fetch is skipped only when an object is cached, reload is False and the cached object's
    ' primary key equals the current key. For example, after custjournalno changes from 5 to 7
    ' through the raw field, a cached journal 5 no longer matches and journal 7 is fetched.
    If Not (Not _Custjournal Is Nothing AndAlso Not reload AndAlso (Not _Custjournal Is Nothing AndAlso CType(_Custjournal,Db_Journal).__primarykey = _custjournalno))
		If cached Then
			_Custjournal = ddx.LoadCached(Of melredor.Customer.Db_Journal)(_custjournalno)
		Else
			_Custjournal = ddx.Load(Of melredor.Customer.Db_Journal)(_custjournalno)
		End If
	End If


End Sub

''' <summary>
''' Links a journal object directly and derives the key from it. This writes _custjournalno itself,
''' so neither PropertyModify nor the existence check runs.
''' </summary>
Public Sub setCustjournal(ByVal ob As melredor.Customer.Db_Journal)
Dim outdated As Boolean
If isloadedCustjournal() Then
	    If Not Custjournal Is ob Then outdated = True  Else  outdated = False 
Else
	    outdated = True
End If
' The object is cached first, so a non-null ob is immediately returned by Custjournal without a
' fetch.
_Custjournal = ob
If ob Is Nothing Then
    ' Passing Nothing clears the key, and notification fires only if a key was set before.
    outdated = _custjournalno.HasValue
    _custjournalno = Nothing
    If outdated Then PropertyHasChanged("custjournalno")
    Exit Sub
End If
' The key is copied from the object's primary key. If it already equals the current key, no
' notification is raised; otherwise the key is replaced and custjournalno is reported changed.
If _custjournalno.HasValue AndAlso _custjournalno = CType(ob, Db_Journal).__primarykey Then outdated = false Else  _custjournalno = CInt(CType(ob, Db_Journal).__primarykey): outdated = True
If outdated Then PropertyHasChanged("custjournalno")

End Sub

<System.Runtime.Serialization.DataMemberAttribute()> _
Public Overridable Property customerno() As Nullable(Of Integer)
Get
    Return _customerno
End Get
Set(Value As Nullable(Of Integer))

	    Dim outdated As Boolean = false
' Same zero-to-Nothing rule as custjournalno: customer 0 is stored as no customer.
If Value = 0 Then Value = Nothing
	    Value = MyBase.PropertyModify("customerno", Value)
	    If (Not _customerno.HasValue AndAlso Value.HasValue) OrElse (_customerno.HasValue AndAlso Not Value.HasValue) Then outdated = true Else If _customerno.HasValue AndAlso Value.HasValue AndAlso Not Value.Equals(_customerno.Value) Then outdated = true

	    If outdated Then
			' A missing customer raises DatabaseNotFoundException under the same conditions as the
			' journal check, leaving the old key in place.
			If Not _ddx Is Nothing AndAlso Value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then If Not _ddx.Exists(Of melredor.Customer.Dbmaster)(Value) Then Throw New DatabaseNotFoundException(String.Format("DBMASTER #{0} Does Not Exist In Database [Db_Journal_Detail]", Value))
			_Customer = Nothing
			_customerno = Value: PropertyHasChanged("customerno")
	    End If
End Set
End Property
<System.ComponentModel.Browsable(True)>
<Newtonsoft.Json.JsonIgnore()> _
<System.Runtime.Serialization.IgnoreDataMember()> _
Public Overridable ReadOnly Property Customer() As melredor.Customer.Dbmaster
Get
    ' Follows the same lazy pattern as Custjournal: Nothing for no key, auto-load or exception
    ' when not yet loaded.
    If Not _customerno.HasValue Then Return Nothing
    If _Customer Is Nothing Then
        If __AutoLoad Then
            Me.loadCustomer()
        Else
            Throw New Exception("Attempted to access Customer before calling loadCustomer [DBMASTER]")
        End If
    End If
    Return _Customer
End Get
End Property
Public ReadOnly Property customerno_NiceID As String
Get
	If Not customerno.HasValue Then Return Nothing
	Return customerno.ToString
End Get
End Property
Public Function isloadedCustomer() As Boolean
If _Customer Is Nothing  then Return false
Return true
End Function
Public Sub unloadCustomer()
    _Customer = Nothing
End Sub

Public Sub loadCustomer(Optional ByVal reload As Boolean = false, Optional ByVal cached As Boolean = false)
Dim ddx = _ddx
If ddx Is Nothing Then
    If __AutoLoad Then Exit Sub
    Throw New Exception("_ddx DataContext not set - loadCustomer")
End If

If Not _customerno.HasValue Then
    _Customer = Nothing
    Exit Sub
End If


    ' Same match test as loadCustjournal, comparing the cached customer's primary key with
    ' customerno.
    If Not (Not _Customer Is Nothing AndAlso Not reload AndAlso (Not _Customer Is Nothing AndAlso _Customer.__primarykey = _customerno))
		If cached Then
			_Customer = ddx.LoadCached(Of melredor.Customer.Dbmaster)(_customerno)
		Else
			_Customer = ddx.Load(Of melredor.Customer.Dbmaster)(_customerno)
		End If
	End If


End Sub

''' <summary>
''' Same key/object synchronisation as setCustjournal, for the customer key.
''' </summary>
Public Sub setCustomer(ByVal ob As melredor.Customer.Dbmaster)
Dim outdated As Boolean
If isloadedCustomer() Then
	    If Not Customer Is ob Then outdated = True  Else  outdated = False 
Else
	    outdated = True
End If
_Customer = ob
If ob Is Nothing Then
    outdated = _customerno.HasValue
    _customerno = Nothing
    If outdated Then PropertyHasChanged("customerno")
    Exit Sub
End If
If _customerno.HasValue AndAlso _customerno = ob.__primarykey Then outdated = false Else  _customerno = CInt(ob.__primarykey): outdated = True
If outdated Then PropertyHasChanged("customerno")

End Sub

<System.Runtime.Serialization.DataMemberAttribute()> _
Public Overridable Property debit() As Decimal
Get
    Return _debit
End Get
Set(Value As Decimal)

	    Dim outdated As Boolean = false

	' debit uses the same 12,2 bounds and load-time exemption as credit.
	If (Value > MaxValuePrecisionScale(12, 2))
	If _ddx Is Nothing OrElse Not _ddx._loading Then
	Value = MaxValuePrecisionScale(12, 2)
	End If
	End If


	If (Value < MinValuePrecisionScale(12, 2))
	If _ddx Is Nothing OrElse Not _ddx._loading Then
	Value = MinValuePrecisionScale(12, 2)
	End If
	End If
	    Value = MyBase.PropertyModify("debit", Value)
	    If (_debit <> Value) Then outdated = true

	    If outdated Then _debit = Value: PropertyHasChanged("debit")

End Set
End Property

<System.Runtime.Serialization.DataMemberAttribute()> _
Public Overridable Property description() As String
Get
    Return _description
End Get
Set(Value As String)
	Dim outdated As Boolean = False

	' Text over 60 characters is cut to the first 60, and outdated is forced True. A 75-character
	' description therefore stores its first 60 characters and always raises a change
	' notification, even if that text equals the current value.
	If Value IsNot Nothing Then
	If Value.Length > 60 Then
	Value = Value.Substring(0, 60): outdated = True
	End If
	End If
	    Value = MyBase.PropertyModify("description", Value)
	    ' Nothing replacing text, or text differing from the stored value, counts as a change;
	    ' Nothing replacing Nothing does not.
	    If (Value Is Nothing AndAlso _description IsNot Nothing) OrElse (Not Value Is Nothing AndAlso Not Value.Equals(_description)) Then outdated = true

	    If outdated Then _description = Value: PropertyHasChanged("description")

End Set
End Property

<System.Runtime.Serialization.DataMemberAttribute()> _
Public Overridable Property glaccno() As Nullable(Of Integer)
Get
    Return _glaccno
End Get
Set(Value As Nullable(Of Integer))

	    Dim outdated As Boolean = false
' A GL account number of 0 is stored as no account.
If Value = 0 Then Value = Nothing
	    Value = MyBase.PropertyModify("glaccno", Value)
	    If (Not _glaccno.HasValue AndAlso Value.HasValue) OrElse (_glaccno.HasValue AndAlso Not Value.HasValue) Then outdated = true Else If _glaccno.HasValue AndAlso Value.HasValue AndAlso Not Value.Equals(_glaccno.Value) Then outdated = true

	    If outdated Then
			' Verified against Glaccount rows when the same context and flag conditions as the
			' other keys hold.
			If Not _ddx Is Nothing AndAlso Value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then If Not _ddx.Exists(Of Glaccount)(Value) Then Throw New DatabaseNotFoundException(String.Format("GLACCOUNT #{0} Does Not Exist In Database [Db_Journal_Detail]", Value))
			_Glacc = Nothing
			_glaccno = Value: PropertyHasChanged("glaccno")
	    End If
End Set
End Property
<System.Runtime.Serialization.IgnoreDataMember()> _
<System.ComponentModel.Browsable(True)>
<Newtonsoft.Json.JsonIgnore()> _
Public Overridable ReadOnly Property Glacc() As Glaccount
Get
    ' Lazy GL account access, with the same auto-load and exception behaviour as the other related
    ' objects.
    If Not _glaccno.HasValue Then Return Nothing
    If _Glacc Is Nothing Then
        If __AutoLoad Then
            Me.loadGlacc()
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
If _Glacc Is Nothing  then Return false
Return true
End Function
Public Sub unloadGlacc()
    _Glacc = Nothing
End Sub

Public Sub loadGlacc(Optional ByVal reload As Boolean = false, Optional ByVal cached As Boolean = false)
Dim ddx = _ddx
If ddx Is Nothing Then
    If __AutoLoad Then Exit Sub
    Throw New Exception("_ddx DataContext not set - loadGlacc")
End If

If Not _glaccno.HasValue Then
    _Glacc = Nothing
    Exit Sub
End If


    ' Reuses the cached account only when it matches glaccno and reload is False.
    If Not (Not _Glacc Is Nothing AndAlso Not reload AndAlso (Not _Glacc Is Nothing AndAlso _Glacc.__primarykey = _glaccno))
		If cached Then
			_Glacc = ddx.LoadCached(Of Glaccount)(_glaccno)
		Else
			_Glacc = ddx.Load(Of Glaccount)(_glaccno)
		End If
	End If


End Sub

''' <summary>
''' Keeps _Glacc and glaccno in step, bypassing PropertyModify and the existence check.
''' </summary>
Public Sub setGlacc(ByVal ob As Glaccount)
Dim outdated As Boolean
If isloadedGlacc() Then
	    If Not Glacc Is ob Then outdated = True  Else  outdated = False 
Else
	    outdated = True
End If
_Glacc = ob
If ob Is Nothing Then
    outdated = _glaccno.HasValue
    _glaccno = Nothing
    If outdated Then PropertyHasChanged("glaccno")
    Exit Sub
End If
If _glaccno.HasValue AndAlso _glaccno = ob.__primarykey Then outdated = false Else  _glaccno = CInt(ob.__primarykey): outdated = True
If outdated Then PropertyHasChanged("glaccno")

End Sub

<System.Runtime.Serialization.DataMemberAttribute()> _
Public Overridable Property note() As String
Get
    Return _note
End Get
Set(Value As String)
	Dim outdated As Boolean = False

	If Value IsNot Nothing Then
	' note has the same 60-character limit and forced notification on truncation as description.
	If Value.Length > 60 Then
	Value = Value.Substring(0, 60): outdated = True
	End If
	End If
	    Value = MyBase.PropertyModify("note", Value)
	    If (Value Is Nothing AndAlso _note IsNot Nothing) OrElse (Not Value Is Nothing AndAlso Not Value.Equals(_note)) Then outdated = true

	    If outdated Then _note = Value: PropertyHasChanged("note")

End Set
End Property

<System.Runtime.Serialization.DataMemberAttribute()> _
Public Overridable Property reference() As String
Get
    Return _reference
End Get
Set(Value As String)
	Dim outdated As Boolean = False

	If Value IsNot Nothing Then
	' reference is limited to 40 characters: a 50-character value keeps its first 40.
	If Value.Length > 40 Then
	Value = Value.Substring(0, 40): outdated = True
	End If
	End If
	    Value = MyBase.PropertyModify("reference", Value)
	    If (Value Is Nothing AndAlso _reference IsNot Nothing) OrElse (Not Value Is Nothing AndAlso Not Value.Equals(_reference)) Then outdated = true

	    If outdated Then _reference = Value: PropertyHasChanged("reference")

End Set
End Property

<System.Runtime.Serialization.DataMemberAttribute()> _
Public Overridable Property transdate() As Nullable(Of Date)
Get
    Return _transdate
End Get
Set(Value As Nullable(Of Date))

	    Dim outdated As Boolean = false

	    Value = MyBase.PropertyModify("transdate", Value)
	    ' A date change is detected with the same one-sided or differing-value rule as the
	    ' nullable keys; there is no zero-to-Nothing rule here.
	    If (Not _transdate.HasValue AndAlso Value.HasValue) OrElse (_transdate.HasValue AndAlso Not Value.HasValue) Then outdated = true Else If _transdate.HasValue AndAlso Value.HasValue AndAlso Not Value.Equals(_transdate.Value) Then outdated = true

	    If outdated Then _transdate = Value: PropertyHasChanged("transdate")

End Set
End Property

<System.Runtime.Serialization.DataMemberAttribute()> _
Public Overridable Property vatamount() As Decimal
Get
    Return _vatamount
End Get
Set(Value As Decimal)

	    Dim outdated As Boolean = false

	' vatamount uses 11,2 bounds, one digit of precision fewer than the other money fields.
	If (Value > MaxValuePrecisionScale(11, 2))
	If _ddx Is Nothing OrElse Not _ddx._loading Then
	Value = MaxValuePrecisionScale(11, 2)
	End If
	End If


	If (Value < MinValuePrecisionScale(11, 2))
	If _ddx Is Nothing OrElse Not _ddx._loading Then
	Value = MinValuePrecisionScale(11, 2)
	End If
	End If
	    Value = MyBase.PropertyModify("vatamount", Value)
	    If (_vatamount <> Value) Then outdated = true

	    If outdated Then _vatamount = Value: PropertyHasChanged("vatamount")

End Set
End Property

<System.Runtime.Serialization.DataMemberAttribute()> _
Public Overridable Property vattypeno() As Nullable(Of Integer)
Get
    Return _vattypeno
End Get
Set(Value As Nullable(Of Integer))

	    Dim outdated As Boolean = false
' A VAT type of 0 is stored as no VAT type.
If Value = 0 Then Value = Nothing
	    Value = MyBase.PropertyModify("vattypeno", Value)
	    If (Not _vattypeno.HasValue AndAlso Value.HasValue) OrElse (_vattypeno.HasValue AndAlso Not Value.HasValue) Then outdated = true Else If _vattypeno.HasValue AndAlso Value.HasValue AndAlso Not Value.Equals(_vattypeno.Value) Then outdated = true

	    If outdated Then
			' Checked against C_Vattable rows before the key is replaced.
			If Not _ddx Is Nothing AndAlso Value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then If Not _ddx.Exists(Of C_Vattable)(Value) Then Throw New DatabaseNotFoundException(String.Format("C_VATTABLE #{0} Does Not Exist In Database [Db_Journal_Detail]", Value))
			_Vattype = Nothing
			_vattypeno = Value: PropertyHasChanged("vattypeno")
	    End If
End Set
End Property
<System.ComponentModel.Browsable(True)>
<Newtonsoft.Json.JsonIgnore()> _
<System.Runtime.Serialization.IgnoreDataMember()> _
Public Overridable ReadOnly Property Vattype() As C_Vattable
Get
    ' Lazy VAT type access, with the same rules as the other related objects.
    If Not _vattypeno.HasValue Then Return Nothing
    If _Vattype Is Nothing Then
        If __AutoLoad Then
            Me.loadVattype()
        Else
            Throw New Exception("Attempted to access Vattype before calling loadVattype [C_VATTABLE]")
        End If
    End If
    Return _Vattype
End Get
End Property
Public ReadOnly Property vattypeno_NiceID As String
Get
	If Not vattypeno.HasValue Then Return Nothing
	Return vattypeno.ToString
End Get
End Property
Public Function isloadedVattype() As Boolean
If _Vattype Is Nothing  then Return false
Return true
End Function
Public Sub unloadVattype()
    _Vattype = Nothing
End Sub

Public Sub loadVattype(Optional ByVal reload As Boolean = false, Optional ByVal cached As Boolean = false)
Dim ddx = _ddx
If ddx Is Nothing Then
    If __AutoLoad Then Exit Sub
    Throw New Exception("_ddx DataContext not set - loadVattype")
End If

If Not _vattypeno.HasValue Then
    _Vattype = Nothing
    Exit Sub
End If


    ' A cached VAT type is kept only when its primary key equals vattypeno and reload is False.
    If Not (Not _Vattype Is Nothing AndAlso Not reload AndAlso (Not _Vattype Is Nothing AndAlso CType(_Vattype,Global.melredor.Common.C_Vattable).__primarykey = _vattypeno))
		If cached Then
			_Vattype = ddx.LoadCached(Of C_Vattable)(_vattypeno)
		Else
			_Vattype = ddx.Load(Of C_Vattable)(_vattypeno)
		End If
	End If


End Sub

''' <summary>
''' Keeps _Vattype and vattypeno in step, with notifications under the name vattypeno.
''' </summary>
Public Sub setVattype(ByVal ob As C_Vattable)
Dim outdated As Boolean
If isloadedVattype() Then
	    If Not Vattype Is ob Then outdated = True  Else  outdated = False 
Else
	    outdated = True
End If
_Vattype = ob
If ob Is Nothing Then
    outdated = _vattypeno.HasValue
    _vattypeno = Nothing
    If outdated Then PropertyHasChanged("vattypeno")
    Exit Sub
End If
If _vattypeno.HasValue AndAlso _vattypeno = ob.__primarykey Then outdated = false Else  _vattypeno = CInt(ob.__primarykey): outdated = True
If outdated Then PropertyHasChanged("vattypeno")

End Sub

<System.Runtime.Serialization.DataMemberAttribute()> _
Public Overridable Property settlement_discount_amt() As Decimal
Get
    Return _settlement_discount_amt
End Get
Set(Value As Decimal)

	    Dim outdated As Boolean = false

	' settlement_discount_amt uses the same 12,2 bounds and load-time exemption as credit and
	' debit.
	If (Value > MaxValuePrecisionScale(12, 2))
	If _ddx Is Nothing OrElse Not _ddx._loading Then
	Value = MaxValuePrecisionScale(12, 2)
	End If
	End If


	If (Value < MinValuePrecisionScale(12, 2))
	If _ddx Is Nothing OrElse Not _ddx._loading Then
	Value = MinValuePrecisionScale(12, 2)
	End If
	End If
	    Value = MyBase.PropertyModify("settlement_discount_amt", Value)
	    If (_settlement_discount_amt <> Value) Then outdated = true

	    If outdated Then _settlement_discount_amt = Value: PropertyHasChanged("settlement_discount_amt")

End Set
End Property

<System.Runtime.Serialization.DataMemberAttribute()> _
Public Overridable Property invoiceno() As Nullable(Of Integer)
Get
    Return _invoiceno
End Get
Set(Value As Nullable(Of Integer))

	    Dim outdated As Boolean = false
' An invoice number of 0 is stored as no invoice.
If Value = 0 Then Value = Nothing
	    Value = MyBase.PropertyModify("invoiceno", Value)
	    If (Not _invoiceno.HasValue AndAlso Value.HasValue) OrElse (_invoiceno.HasValue AndAlso Not Value.HasValue) Then outdated = true Else If _invoiceno.HasValue AndAlso Value.HasValue AndAlso Not Value.Equals(_invoiceno.Value) Then outdated = true

	    If outdated Then
			' Checked against Inv_Invoice rows before the key is replaced.
			If Not _ddx Is Nothing AndAlso Value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then If Not _ddx.Exists(Of Inv_Invoice)(Value) Then Throw New DatabaseNotFoundException(String.Format("INV_INVOICE #{0} Does Not Exist In Database [Db_Journal_Detail]", Value))
			_Invoice = Nothing
			_invoiceno = Value: PropertyHasChanged("invoiceno")
	    End If
End Set
End Property
<System.Runtime.Serialization.IgnoreDataMember()> _
<System.ComponentModel.Browsable(True)>
<Newtonsoft.Json.JsonIgnore()> _
Public Overridable ReadOnly Property Invoice() As Inv_Invoice
Get
    ' Lazy invoice access, with the same auto-load and exception rules as the other related
    ' objects.
    If Not _invoiceno.HasValue Then Return Nothing
    If _Invoice Is Nothing Then
        If __AutoLoad Then
            Me.loadInvoice()
        Else
            Throw New Exception("Attempted to access Invoice before calling loadInvoice [INV_INVOICE]")
        End If
    End If
    Return _Invoice
End Get
End Property
Public ReadOnly Property invoiceno_NiceID As String
Get
	If Not invoiceno.HasValue Then Return Nothing
	Return invoiceno.ToString
End Get
End Property
Public Function isloadedInvoice() As Boolean
If _Invoice Is Nothing  then Return false
Return true
End Function
Public Sub unloadInvoice()
    _Invoice = Nothing
End Sub

Public Sub loadInvoice(Optional ByVal reload As Boolean = false, Optional ByVal cached As Boolean = false)
Dim ddx = _ddx
If ddx Is Nothing Then
    If __AutoLoad Then Exit Sub
    Throw New Exception("_ddx DataContext not set - loadInvoice")
End If

If Not _invoiceno.HasValue Then
    _Invoice = Nothing
    Exit Sub
End If


    ' A cached invoice is reused only when its primary key equals invoiceno and reload is False.
    If Not (Not _Invoice Is Nothing AndAlso Not reload AndAlso (Not _Invoice Is Nothing AndAlso CType(_Invoice,Global.melredor.Invoice.Inv_Invoice).__primarykey = _invoiceno))
		If cached Then
			_Invoice = ddx.LoadCached(Of Inv_Invoice)(_invoiceno)
		Else
			_Invoice = ddx.Load(Of Inv_Invoice)(_invoiceno)
		End If
	End If


End Sub

''' <summary>
''' Keeps _Invoice and invoiceno in step; a null argument clears both.
''' </summary>
Public Sub setInvoice(ByVal ob As Inv_Invoice)
Dim outdated As Boolean
If isloadedInvoice() Then
	    If Not Invoice Is ob Then outdated = True  Else  outdated = False 
Else
	    outdated = True
End If
_Invoice = ob
If ob Is Nothing Then
    outdated = _invoiceno.HasValue
    _invoiceno = Nothing
    If outdated Then PropertyHasChanged("invoiceno")
    Exit Sub
End If
If _invoiceno.HasValue AndAlso _invoiceno = ob.__primarykey Then outdated = false Else  _invoiceno = CInt(ob.__primarykey): outdated = True
If outdated Then PropertyHasChanged("invoiceno")

End Sub


    ''' <summary>
    ''' Names and types accepted by _SanitizeDictionary. The VAT key is listed as vattype, the name
    ''' _FromDictionary reads, and each related-object name is also listed with the type of its key.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim D As New Dictionary(Of String, Type)(14)
        D.Add("custjournaldetailno", GetType(Integer))
        D.Add("credit", GetType(Decimal))
        D.Add("custjournalno", GetType(Nullable(Of Integer)))
        D.Add("Custjournal", GetType(Nullable(Of Integer)))
        D.Add("customerno", GetType(Nullable(Of Integer)))
        D.Add("Customer", GetType(Nullable(Of Integer)))
        D.Add("debit", GetType(Decimal))
        D.Add("description", GetType(String))
        D.Add("glaccno", GetType(Nullable(Of Integer)))
        D.Add("Glacc", GetType(Nullable(Of Integer)))
        D.Add("note", GetType(String))
        D.Add("reference", GetType(String))
        D.Add("transdate", GetType(Nullable(Of Date)))
        D.Add("vatamount", GetType(Decimal))
        D.Add("vattype", GetType(Nullable(Of Integer)))
        D.Add("Vattype", GetType(Nullable(Of Integer)))
        D.Add("settlement_discount_amt", GetType(Decimal))
        D.Add("invoiceno", GetType(Nullable(Of Integer)))
        D.Add("Invoice", GetType(Nullable(Of Integer)))

        Return D
    End Function

    ''' <summary>
    ''' Filters an incoming dictionary against _Fields through the base SanitizeDictionary before it
    ''' is applied.
    ''' </summary>
    Public Shared Shadows Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        'remove anything not proper for this object 
        Return SanitizeDictionary(_Fields(), dict)
    End Function
''' <summary>
''' Writes fields directly, so no clamping, truncation, zero-to-Nothing, existence check or change
''' notification happens. Keys absent from dict leave their fields untouched, and DBNull becomes 0
''' for amounts and the identity, or Nothing otherwise.
''' </summary>
Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional sanitize As Boolean = false)
If sanitize Then dict = _SanitizeDictionary(dict)
Dim o As Object = Nothing
If dict.TryGetValue("custjournaldetailno", o) Then
	' The Object value is converted implicitly to the field type, so a value that cannot convert
	' raises an exception at this point.
	If o Is System.DBNull.Value Then _custjournaldetailno = 0 Else _custjournaldetailno = o  
End If
If dict.TryGetValue("credit", o) Then
	If o Is System.DBNull.Value Then _credit = 0 Else _credit = o  
End If
If dict.TryGetValue("custjournalno", o) Then
	If o Is System.DBNull.Value Then _custjournalno = Nothing Else _custjournalno = o 
End If
If dict.TryGetValue("customerno", o) Then
	If o Is System.DBNull.Value Then _customerno = Nothing Else _customerno = o 
End If
If dict.TryGetValue("debit", o) Then
	If o Is System.DBNull.Value Then _debit = 0 Else _debit = o  
End If
If dict.TryGetValue("description", o) Then
	If o Is System.DBNull.Value Then _description = Nothing Else _description = o  
End If
If dict.TryGetValue("glaccno", o) Then
	If o Is System.DBNull.Value Then _glaccno = Nothing Else _glaccno = o 
End If
If dict.TryGetValue("note", o) Then
	If o Is System.DBNull.Value Then _note = Nothing Else _note = o  
End If
If dict.TryGetValue("reference", o) Then
	If o Is System.DBNull.Value Then _reference = Nothing Else _reference = o  
End If
If dict.TryGetValue("transdate", o) Then
	If o Is System.DBNull.Value Then _transdate = Nothing Else _transdate = o 
End If
If dict.TryGetValue("vatamount", o) Then
	If o Is System.DBNull.Value Then _vatamount = 0 Else _vatamount = o  
End If
' The VAT key travels under the name vattype here and in _ToDictionary and _FromSQLReader, while
' the property and change notification use vattypeno.
If dict.TryGetValue("vattype", o) Then
	If o Is System.DBNull.Value Then _vattypeno = Nothing Else _vattypeno = o 
End If
If dict.TryGetValue("settlement_discount_amt", o) Then
	If o Is System.DBNull.Value Then _settlement_discount_amt = 0 Else _settlement_discount_amt = o  
End If
If dict.TryGetValue("invoiceno", o) Then
	If o Is System.DBNull.Value Then _invoiceno = Nothing Else _invoiceno = o 
End If
End Sub

''' <summary>
''' Emits only column values, never related objects. Nullable keys with no value appear as Nothing
''' rather than DBNull.
''' </summary>
Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
Dim D As New Dictionary(Of String, Object)(14)
D.Add("custjournaldetailno", _custjournaldetailno)
D.Add("credit", _credit)
D.Add("custjournalno", _custjournalno)
D.Add("customerno", _customerno)
D.Add("debit", _debit)
D.Add("description", _description)
D.Add("glaccno", _glaccno)
D.Add("note", _note)
D.Add("reference", _reference)
D.Add("transdate", _transdate)
D.Add("vatamount", _vatamount)
D.Add("vattype", _vattypeno)
D.Add("settlement_discount_amt", _settlement_discount_amt)
D.Add("invoiceno", _invoiceno)
Return D
End Function

''' <summary>
''' colidx maps column names to reader ordinals, and a column missing from it leaves its field
''' unchanged. Fields are set directly without notification, and NULL columns become 0 or Nothing.
''' </summary>
Public Overrides Sub _FromSQLReader(ByVal reader as IDataReader, ByVal colidx As Dictionary(Of String, Integer))
Dim i As Integer = 0
If colidx.TryGetValue("custjournaldetailno", i) Then
	If reader.IsDBNull(i) Then _custjournaldetailno = 0 Else _custjournaldetailno = reader.GetInt32(i) 
End If
If colidx.TryGetValue("credit", i) Then
	' Read amounts are capped only from above with Math.Min, so a value over the 12,2 bound is
	' stored as the bound, while a value below the minimum is kept as read.
	If reader.IsDBNull(i) Then _credit = 0 Else _credit = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(12, 2)) 
End If
If colidx.TryGetValue("custjournalno", i) Then
	If reader.IsDBNull(i) Then _custjournalno = Nothing Else _custjournalno = reader.GetInt32(i)
End If
If colidx.TryGetValue("customerno", i) Then
	If reader.IsDBNull(i) Then _customerno = Nothing Else _customerno = reader.GetInt32(i)
End If
If colidx.TryGetValue("debit", i) Then
	If reader.IsDBNull(i) Then _debit = 0 Else _debit = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(12, 2)) 
End If
If colidx.TryGetValue("description", i) Then
	If reader.IsDBNull(i) Then _description = Nothing Else _description = reader.GetString(i) 
End If
If colidx.TryGetValue("glaccno", i) Then
	If reader.IsDBNull(i) Then _glaccno = Nothing Else _glaccno = reader.GetInt32(i)
End If
If colidx.TryGetValue("note", i) Then
	If reader.IsDBNull(i) Then _note = Nothing Else _note = reader.GetString(i) 
End If
If colidx.TryGetValue("reference", i) Then
	If reader.IsDBNull(i) Then _reference = Nothing Else _reference = reader.GetString(i) 
End If
If colidx.TryGetValue("transdate", i) Then
	If reader.IsDBNull(i) Then _transdate = Nothing Else _transdate = reader.GetDateTime(i)
End If
If colidx.TryGetValue("vatamount", i) Then
	' vatamount is capped at its own 11,2 bound when read.
	If reader.IsDBNull(i) Then _vatamount = 0 Else _vatamount = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(11, 2)) 
End If
If colidx.TryGetValue("vattype", i) Then
	' The VAT key is read from the vattype column, matching the dictionary name.
	If reader.IsDBNull(i) Then _vattypeno = Nothing Else _vattypeno = reader.GetInt32(i)
End If
If colidx.TryGetValue("settlement_discount_amt", i) Then
	If reader.IsDBNull(i) Then _settlement_discount_amt = 0 Else _settlement_discount_amt = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(12, 2)) 
End If
If colidx.TryGetValue("invoiceno", i) Then
	If reader.IsDBNull(i) Then _invoiceno = Nothing Else _invoiceno = reader.GetInt32(i)
End If
End Sub

End Class
End Namespace
