' Maps one INV_CASHUP_CONTRA row to an entity with an integer key, three optional links (GL
' account, cashup main record, VAT table row), two decimal amounts and two strings. Each setter
' cleans its input first: a zero foreign key becomes Nothing, amounts are clamped to the 12,2
' range, and strings are cut to column length. It then runs the value through PropertyModify and
' calls PropertyHasChanged only when the stored value really differs. Linked objects sit in cache
' fields that are cleared when their key changes and refilled from the _ddx context by the load
' methods, or lazily by the navigation getters when __AutoLoad is true. Rows enter through
' _FromSQLReader or _FromDictionary, which write fields directly, and leave through _ToDictionary.
Imports melredor.Invoice
Imports melredor.GL
Imports System.Runtime.Serialization
Imports Newtonsoft.Json
Imports melredor.Common
Namespace DD.Invoice

'dbTABLE: INV_CASHUP_CONTRA
'dbKEY: cashup_contra_no

<DataContract()> <Serializable()> _
Public Class Inv_Cashup_Contra
 Inherits DDbase
#Region " Variables "
 ''' <summary>
 ''' Holds 0, not Nothing, when the database column is null.
 ''' </summary>
 Dim _cashup_contra_no As Integer
 Dim _accountno As Integer?
 ''' <summary>
 ''' Cache for the GLACCOUNT row named by _accountno; the accountno setter clears it, and
 ''' loadAccount or setAccount fill it.
 ''' </summary>
 Dim _Account As Glaccount = Nothing
 Dim _amount As Decimal
 Dim _cashup_no As Integer?
 ''' <summary>
 ''' Cache for the INV_CASHUP_MAIN row named by _cashup_no, kept in step by the cashup_no setter,
 ''' loadCashup_ and setCashup_.
 ''' </summary>
 Dim _Cashup_ As Global.melredor.Invoice.Inv_Cashup_Main = Nothing
 Dim _description As String
 Dim _vatno As Integer?
 ''' <summary>
 ''' Cache for the C_VATTABLE row named by _vatno, kept in step by the vatno setter, loadVat and
 ''' setVat.
 ''' </summary>
 Dim _Vat As C_Vattable = Nothing
 Dim _vat_amount As Decimal
 Dim _reference As String
#End Region

#Region " Properties Table/Key/Columns"
 <IgnoreDataMember()> _
 Public Overrides ReadOnly Property __table As String
  Get
   Return "INV_CASHUP_CONTRA"
  End Get
 End Property
 <IgnoreDataMember()> _
 Public Overrides Property __primarykey As Object
  Get
   Return Me.cashup_contra_no
  End Get
  Set(ByVal value As Object)
   ' Goes through the cashup_contra_no setter, so a key set this way also passes PropertyModify
   ' and raises change notification.
   Me.cashup_contra_no = value
  End Set
 End Property
 <IgnoreDataMember()> _
 Public Overrides ReadOnly Property __pkcolname As String
  Get
   Return "cashup_contra_no"
  End Get
 End Property

 REM Nice Primary Key
 Public ReadOnly Property cashup_contra_no_NiceID As String
  Get
   Return Me.cashup_contra_no.ToString
  End Get
 End Property

#End Region

#Region "Properties Columns"

 <DataMember(Name:="cashup_contra_no")>
 Public Overridable Property cashup_contra_no() As Integer
  Get
   Return Me._cashup_contra_no
  End Get
  Set(ByVal value As Integer)
   Dim wplc As Boolean = False
   ' The comparison below uses whatever PropertyModify returns, so a returned value equal to the
   ' current one raises no change.
   value = PropertyModify("cashup_contra_no", value)
   If Me._cashup_contra_no <> value Then wplc = True
   If wplc Then
    Me._cashup_contra_no = value
    Me.PropertyHasChanged("cashup_contra_no")
   End If
  End Set
 End Property

 REM Foreign Key accountno references table GLACCOUNT
 <DataMember(Name:="accountno")>
 Public Overridable Property accountno() As Integer?
  Get
   Return Me._accountno
  End Get
  Set(ByVal value As Integer?)
   ' Zero means no account, so setting 0 stores Nothing and the key is never written as 0.
   If value = 0 Then value = Nothing
   Dim wplc As Boolean = False
   value = PropertyModify("accountno", value)
   If (value Is Nothing) Then
    If Me._accountno IsNot Nothing Then wplc = True
   Else
    ' Nullable Equals compares the values: 5 against a stored Nothing is a change, and 5 against 5
    ' is not.
    If (Not value.Equals(Me._accountno)) Then wplc = True
   End If
   If wplc Then
    ' The existence check runs only with a context, a non-null key, no load in progress and
    ' __checkForeignExists set; it throws before any field changes, so the entity stays as it was.
    If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Glaccount)(value) Then
     Throw New DatabaseNotFoundException($"GLACCOUNT #{value} Does Not Exist In Database [Inv_Cashup_Contra]")
    End If
    ' Drops the cached account so that the next Account access loads the row for the new key.
    _Account = Nothing
    Me._accountno = value
    Me.PropertyHasChanged("accountno")
   End If
  End Set
 End Property

 <JsonIgnore()> <IgnoreDataMember()> _
 <ComponentModel.Browsable(True)>
 Public Overridable ReadOnly Property Account() As Glaccount
  Get
   If _accountno Is Nothing Then Return Nothing
   If _Account Is Nothing Then
    ' When __AutoLoad is true and _ddx is null, loadAccount returns quietly, so this getter can
    ' still return Nothing while accountno has a value.
    If __AutoLoad Then Call Me.loadAccount() Else Throw New Exception("Attempted to access Account before calling loadAccount [GLACCOUNT]")
   End If
   Return _Account
  End Get
 End Property

 Public ReadOnly Property accountno_NiceID As String
  Get
   If accountno Is Nothing Then Return Nothing
   Return Me.accountno.ToString
  End Get
 End Property

 Public Function isloadedAccount() As Boolean
  If _Account Is Nothing Then Return False Else Return True
 End Function

 Public Sub unloadAccount()
  _Account = Nothing
 End Sub

 Public Sub loadAccount(Optional reload As Boolean = False, Optional cached As Boolean = False)
  Dim db = Me._ddx
  ' Without a context, auto-load mode skips loading silently; any other mode throws.
  If db Is Nothing Then If __AutoLoad Then Exit Sub Else Throw New Exception("_ddx DataContext not set - loadAccount")
  If Me._accountno Is Nothing Then
   _Account = Nothing
  Else
   ' Loads when nothing is cached, when reload is asked for, or when the cached row's key differs
   ' from _accountno, e.g. a cached account 5 while _accountno is 7.
   If _Account Is Nothing OrElse reload OrElse (_Account IsNot Nothing AndAlso _Account.__primarykey <> Me._accountno) Then
    If cached Then _Account = db.LoadCached(Of Glaccount)(_accountno) Else _Account = db.Load(Of Glaccount)(_accountno)
   End If
  End If
 End Sub

 ''' <summary>
 ''' Sets the object and its key together, with no existence check and no PropertyModify.
 ''' </summary>
 Public Sub setAccount(ob As Glaccount)
  Dim wp As Boolean
  If Me.isloadedAccount() Then
   ' Not loaded counts as a change; loaded counts as one only for a different instance. The key
   ' comparison below overrides this whenever ob is not Nothing.
   If Me.Account IsNot ob Then wp = True Else wp = False
  Else
   wp = True
  End If
  _Account = ob
  If ob Is Nothing Then
   Me._accountno = Nothing
  Else
   ' An equal key suppresses notification even for a different instance. Example: not loaded,
   ' _accountno 7, ob key 7 gives no event; ob key 9 stores 9 and notifies.
   If Me._accountno IsNot Nothing AndAlso Me._accountno = ob.__primarykey Then
    wp = False
   Else
    ' Convert.ToInt32 turns the object-typed key into an Integer and throws if the key cannot be
    ' converted.
    Me._accountno = Convert.ToInt32(ob.__primarykey)
    wp = True
   End If
  End If
  If wp Then Me.PropertyHasChanged("accountno")
 End Sub

 <DataMember(Name:="amount")>
 Public Overridable Property amount() As Decimal
  Get
   Return Me._amount
  End Get
  Set(ByVal value As Decimal)
   Dim wplc As Boolean = False
   ' Out-of-range values are pulled to the 12-digit, 2-decimal bounds, except while the context is
   ' loading, when they pass through unchanged.
   If (value > MaxValuePrecisionScale(12, 2)) Then
    If _ddx Is Nothing OrElse Not _ddx._loading Then
     value = MaxValuePrecisionScale(12, 2)
    End If
   End If
   If (value < MinValuePrecisionScale(12, 2)) Then
    If _ddx Is Nothing OrElse Not _ddx._loading Then
     value = MinValuePrecisionScale(12, 2)
    End If
   End If
   value = PropertyModify("amount", value)
   If Me._amount <> value Then wplc = True
   If wplc Then
    Me._amount = value
    Me.PropertyHasChanged("amount")
   End If
  End Set
 End Property

 REM Foreign Key cashup_no references table INV_CASHUP_MAIN
 <DataMember(Name:="cashup_no")>
 Public Overridable Property cashup_no() As Integer?
  Get
   Return Me._cashup_no
  End Get
  Set(ByVal value As Integer?)
   ' Follows the same rules as accountno: zero becomes Nothing, Equals drives the change test, and
   ' the cached record is cleared on change.
   If value = 0 Then value = Nothing
   Dim wplc As Boolean = False
   value = PropertyModify("cashup_no", value)
   If (value Is Nothing) Then
    If Me._cashup_no IsNot Nothing Then wplc = True
   Else
    If (Not value.Equals(Me._cashup_no)) Then wplc = True
   End If
   If wplc Then
    ' Throws before any state changes if the cashup record is missing and checking is active.
    If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Invoice.Inv_Cashup_Main)(value) Then
     Throw New DatabaseNotFoundException($"INV_CASHUP_MAIN #{value} Does Not Exist In Database [Inv_Cashup_Contra]")
    End If
    _Cashup_ = Nothing
    Me._cashup_no = value
    Me.PropertyHasChanged("cashup_no")
   End If
  End Set
 End Property

 <IgnoreDataMember()> <JsonIgnore()> _
 <ComponentModel.Browsable(True)> _
 Public Overridable ReadOnly Property Cashup_() As Global.melredor.Invoice.Inv_Cashup_Main
  Get
   If _cashup_no Is Nothing Then Return Nothing
   If _Cashup_ Is Nothing Then
    ' Returns Nothing without throwing if auto-load finds no context.
    If __AutoLoad Then Call Me.loadCashup_() Else Throw New Exception("Attempted to access Cashup_ before calling loadCashup_ [INV_CASHUP_MAIN]")
   End If
   Return _Cashup_
  End Get
 End Property

 Public ReadOnly Property cashup_no_NiceID As String
  Get
   If cashup_no Is Nothing Then Return Nothing
   Return Me.cashup_no.ToString
  End Get
 End Property

 Public Function isloadedCashup_() As Boolean
  If _Cashup_ Is Nothing Then Return False Else Return True
 End Function

 Public Sub unloadCashup_()
  _Cashup_ = Nothing
 End Sub

 Public Sub loadCashup_(Optional reload As Boolean = False, Optional cached As Boolean = False)
  Dim db = Me._ddx
  If db Is Nothing Then If __AutoLoad Then Exit Sub Else Throw New Exception("_ddx DataContext not set - loadCashup_")
  If Me._cashup_no Is Nothing Then
   _Cashup_ = Nothing
  Else
   ' Refetches on an empty cache, a forced reload, or a cached record whose key no longer matches
   ' _cashup_no.
   If _Cashup_ Is Nothing OrElse reload OrElse (_Cashup_ IsNot Nothing AndAlso _Cashup_.__primarykey <> Me._cashup_no) Then
    If cached Then _Cashup_ = db.LoadCached(Of Global.melredor.Invoice.Inv_Cashup_Main)(_cashup_no) Else _Cashup_ = db.Load(Of Global.melredor.Invoice.Inv_Cashup_Main)(_cashup_no)
   End If
  End If
 End Sub

 ''' <summary>
 ''' Uses the same notification rule as setAccount: events depend on whether the stored key actually
 ''' changes.
 ''' </summary>
 Public Sub setCashup_(ob As Global.melredor.Invoice.Inv_Cashup_Main)
  Dim wp As Boolean
  If Me.isloadedCashup_() Then
   If Me.Cashup_ IsNot ob Then wp = True Else wp = False
  Else
   wp = True
  End If
  _Cashup_ = ob
  If ob Is Nothing Then
   Me._cashup_no = Nothing
  Else
   If Me._cashup_no IsNot Nothing AndAlso Me._cashup_no = ob.__primarykey Then
    wp = False
   Else
    Me._cashup_no = Convert.ToInt32(ob.__primarykey)
    wp = True
   End If
  End If
  If wp Then Me.PropertyHasChanged("cashup_no")
 End Sub

 <DataMember(Name:="description")>
 Public Overridable Property description() As String
  Get
   Return Me._description
  End Get
  Set(ByVal value As String)
   Dim wplc As Boolean = False
   ' Text over 50 characters is cut and always marked changed, even if the cut text equals the
   ' stored one.
   If (value IsNot Nothing AndAlso value.Length > 50) Then value = value.Substring(0, 50) : wplc = True
   value = PropertyModify("description", value)
   If value Is Nothing Then
    If Me._description IsNot Nothing Then wplc = True
   Else
    ' String.Equals is ordinal and case-sensitive, so "abc" replacing "ABC" counts as a change.
    If Not value.Equals(Me._description) Then wplc = True
   End If
   If wplc Then
    Me._description = value
    Me.PropertyHasChanged("description")
   End If
  End Set
 End Property

 REM Foreign Key vatno references table C_VATTABLE
 <DataMember(Name:="vatno")>
 Public Overridable Property vatno() As Integer?
  Get
   Return Me._vatno
  End Get
  Set(ByVal value As Integer?)
   ' Zero VAT number means none, as with the other foreign keys.
   If value = 0 Then value = Nothing
   Dim wplc As Boolean = False
   value = PropertyModify("vatno", value)
   If (value Is Nothing) Then
    If Me._vatno IsNot Nothing Then wplc = True
   Else
    If (Not value.Equals(Me._vatno)) Then wplc = True
   End If
   If wplc Then
    ' The VAT row must exist unless loading, no context, or checking is off.
    If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of C_Vattable)(value) Then
     Throw New DatabaseNotFoundException($"C_VATTABLE #{value} Does Not Exist In Database [Inv_Cashup_Contra]")
    End If
    _Vat = Nothing
    Me._vatno = value
    Me.PropertyHasChanged("vatno")
   End If
  End Set
 End Property

 <IgnoreDataMember()> <JsonIgnore()> _
 <ComponentModel.Browsable(True)> _
 Public Overridable ReadOnly Property Vat() As C_Vattable
  Get
   If _vatno Is Nothing Then Return Nothing
   If _Vat Is Nothing Then
    If __AutoLoad Then Call Me.loadVat() Else Throw New Exception("Attempted to access Vat before calling loadVat [C_VATTABLE]")
   End If
   Return _Vat
  End Get
 End Property

 Public ReadOnly Property vatno_NiceID As String
  Get
   If vatno Is Nothing Then Return Nothing
   Return Me.vatno.ToString
  End Get
 End Property

 Public Function isloadedVat() As Boolean
  If _Vat Is Nothing Then Return False Else Return True
 End Function

 Public Sub unloadVat()
  _Vat = Nothing
 End Sub

 Public Sub loadVat(Optional reload As Boolean = False, Optional cached As Boolean = False)
  Dim db = Me._ddx
  If db Is Nothing Then If __AutoLoad Then Exit Sub Else Throw New Exception("_ddx DataContext not set - loadVat")
  If Me._vatno Is Nothing Then
   _Vat = Nothing
  Else
   ' Reloads on an empty cache, on request, or when the cached VAT row's key differs from _vatno.
   If _Vat Is Nothing OrElse reload OrElse (_Vat IsNot Nothing AndAlso _Vat.__primarykey <> Me._vatno) Then
    If cached Then _Vat = db.LoadCached(Of C_Vattable)(_vatno) Else _Vat = db.Load(Of C_Vattable)(_vatno)
   End If
  End If
 End Sub

 ''' <summary>
 ''' Assigns the VAT row and key without validation; notification follows the key change as in
 ''' setAccount.
 ''' </summary>
 Public Sub setVat(ob As C_Vattable)
  Dim wp As Boolean
  If Me.isloadedVat() Then
   If Me.Vat IsNot ob Then wp = True Else wp = False
  Else
   wp = True
  End If
  _Vat = ob
  If ob Is Nothing Then
   Me._vatno = Nothing
  Else
   If Me._vatno IsNot Nothing AndAlso Me._vatno = ob.__primarykey Then
    wp = False
   Else
    Me._vatno = Convert.ToInt32(ob.__primarykey)
    wp = True
   End If
  End If
  If wp Then Me.PropertyHasChanged("vatno")
 End Sub

 <DataMember(Name:="vat_amount")>
 Public Overridable Property vat_amount() As Decimal
  Get
   Return Me._vat_amount
  End Get
  Set(ByVal value As Decimal)
   Dim wplc As Boolean = False
   ' Same clamp as amount, also skipped during context loading.
   If (value > MaxValuePrecisionScale(12, 2)) Then
    If _ddx Is Nothing OrElse Not _ddx._loading Then
     value = MaxValuePrecisionScale(12, 2)
    End If
   End If
   If (value < MinValuePrecisionScale(12, 2)) Then
    If _ddx Is Nothing OrElse Not _ddx._loading Then
     value = MinValuePrecisionScale(12, 2)
    End If
   End If
   value = PropertyModify("vat_amount", value)
   If Me._vat_amount <> value Then wplc = True
   If wplc Then
    Me._vat_amount = value
    Me.PropertyHasChanged("vat_amount")
   End If
  End Set
 End Property

 <DataMember(Name:="reference")>
 Public Overridable Property reference() As String
  Get
   Return Me._reference
  End Get
  Set(ByVal value As String)
   Dim wplc As Boolean = False
   ' Reference is limited to 40 characters and flags a change whenever it cuts text.
   If (value IsNot Nothing AndAlso value.Length > 40) Then value = value.Substring(0, 40) : wplc = True
   value = PropertyModify("reference", value)
   If value Is Nothing Then
    If Me._reference IsNot Nothing Then wplc = True
   Else
    If Not value.Equals(Me._reference) Then wplc = True
   End If
   If wplc Then
    Me._reference = value
    Me.PropertyHasChanged("reference")
   End If
  End Set
 End Property

#End Region

#Region "Serialisation"
 Private Shared Function _Fields() As Generic.Dictionary(Of String, Type)
  ' Field-to-type map handed to SanitizeDictionary; it includes the navigation names Account,
  ' Cashup_ and Vat, typed as nullable integers.
  Dim dbFields As New Generic.Dictionary(Of String, Type)(8)
  dbFields.Add("cashup_contra_no", GetType(Int32))
  dbFields.Add("accountno", GetType(Int32?))
  dbFields.Add("Account", GetType(Int32?))
  dbFields.Add("amount", GetType(Decimal))
  dbFields.Add("cashup_no", GetType(Int32?))
  dbFields.Add("Cashup_", GetType(Int32?))
  dbFields.Add("description", GetType(String))
  dbFields.Add("vatno", GetType(Int32?))
  dbFields.Add("Vat", GetType(Int32?))
  dbFields.Add("vat_amount", GetType(Decimal))
  dbFields.Add("reference", GetType(String))
  Return dbFields
 End Function
 Public Shared Function _SanitizeDictionary(ByVal dict As Generic.Dictionary(Of String, Object)) As Generic.Dictionary(Of String, Object)
  Return SanitizeDictionary(_Fields(), dict)
 End Function

 Public Overrides Sub _FromDictionary(dict As Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
  ' Without sanitize, entries are assigned straight to fields. This skips setter clamping,
  ' truncation, foreign-key checks and notifications, and leaves cached linked objects in place.
  If sanitize Then dict = _SanitizeDictionary(dict)
  Dim ob As Object = Nothing
  ' Absent keys leave a field untouched; DBNull maps to 0 for the key and to Nothing elsewhere,
  ' which for the Decimal amounts means 0.
  If dict.TryGetValue("cashup_contra_no", ob) Then If TypeOf (ob) Is DBNull Then _cashup_contra_no = 0 Else _cashup_contra_no = ob 'cashup_contra_no
  If dict.TryGetValue("accountno", ob) Then If TypeOf (ob) Is DBNull Then _accountno = Nothing Else _accountno = ob 'accountno
  If dict.TryGetValue("amount", ob) Then If TypeOf (ob) Is DBNull Then _amount = Nothing Else _amount = ob 'amount
  If dict.TryGetValue("cashup_no", ob) Then If TypeOf (ob) Is DBNull Then _cashup_no = Nothing Else _cashup_no = ob 'cashup_no
  If dict.TryGetValue("description", ob) Then If TypeOf (ob) Is DBNull Then _description = Nothing Else _description = ob 'description
  If dict.TryGetValue("vatno", ob) Then If TypeOf (ob) Is DBNull Then _vatno = Nothing Else _vatno = ob 'vatno
  If dict.TryGetValue("vat_amount", ob) Then If TypeOf (ob) Is DBNull Then _vat_amount = Nothing Else _vat_amount = ob 'vat_amount
  If dict.TryGetValue("reference", ob) Then If TypeOf (ob) Is DBNull Then _reference = Nothing Else _reference = ob 'reference
 End Sub

 Public Overrides Function _ToDictionary() As Generic.Dictionary(Of String, Object)
  ' Only column fields are written, never the cached linked objects; a null foreign key is boxed
  ' as Nothing.
  Dim dict As New Generic.Dictionary(Of String, Object)(8)
  dict.Add("cashup_contra_no", Me._cashup_contra_no)
  dict.Add("accountno", Me._accountno)
  dict.Add("amount", Me._amount)
  dict.Add("cashup_no", Me._cashup_no)
  dict.Add("description", Me._description)
  dict.Add("vatno", Me._vatno)
  dict.Add("vat_amount", Me._vat_amount)
  dict.Add("reference", Me._reference)
  Return dict
 End Function

#End Region

#Region "SQL Loading"
 Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, colidx As Generic.Dictionary(Of String, Integer))
  Dim i As Integer = 0
  ' Columns are located by name through colidx, so a column missing from the result set leaves its
  ' field unchanged.
  If colidx.TryGetValue("cashup_contra_no", i) Then If reader.IsDBNull(i) Then _cashup_contra_no = 0 Else _cashup_contra_no = reader.GetInt32(i) 'cashup_contra_no
  If colidx.TryGetValue("accountno", i) Then If reader.IsDBNull(i) Then _accountno = Nothing Else _accountno = reader.GetInt32(i) 'accountno
  ' Math.Min caps only the upper bound here; values below the minimum are kept as read.
  If colidx.TryGetValue("amount", i) Then If reader.IsDBNull(i) Then _amount = Nothing Else _amount = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(12, 2)) 'amount
  If colidx.TryGetValue("cashup_no", i) Then If reader.IsDBNull(i) Then _cashup_no = Nothing Else _cashup_no = reader.GetInt32(i) 'cashup_no
  ' Strings are taken as read, without the 50 and 40 character cuts the setters apply.
  If colidx.TryGetValue("description", i) Then If reader.IsDBNull(i) Then _description = Nothing Else _description = reader.GetString(i) 'description
  If colidx.TryGetValue("vatno", i) Then If reader.IsDBNull(i) Then _vatno = Nothing Else _vatno = reader.GetInt32(i) 'vatno
  If colidx.TryGetValue("vat_amount", i) Then If reader.IsDBNull(i) Then _vat_amount = Nothing Else _vat_amount = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(12, 2)) 'vat_amount
  If colidx.TryGetValue("reference", i) Then If reader.IsDBNull(i) Then _reference = Nothing Else _reference = reader.GetString(i) 'reference
 End Sub
#End Region

End Class

End Namespace
