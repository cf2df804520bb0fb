' Backs a group of customer-record columns with change-tracked properties. Each setter first
' normalises its input: strings are cut to the column width, the markup is clamped, and a zero key
' becomes Nothing. The base class's PropertyModify may then substitute a value, and
' PropertyHasChanged is raised only when the stored field differs or a string was cut. The two
' nullable foreign keys, pricecontractno and webgroupno, are each paired with a related object
' cached in a private field. Changing a key clears that cached object. The read-only accessor
' loads the object through the _ddx context when __AutoLoad is set, and
' setPricecontract/setWebgroup write the object and its key together. A shared column-to-type map
' feeds _SanitizeDictionary.
Imports melredor.MelreDor
Imports melredor.DD
Imports melredor.Customer

Namespace DD.Customer
  Partial Public Class Dbmaster
    Inherits DDbase
#Region "Public Properties"

    <System.Runtime.Serialization.DataMember()> Public Overridable Property email_invoice_automatically() As Boolean
     Get
         Return _email_invoice_automatically
     End Get
     Set(value As Boolean)
    Dim changed As Boolean = False
  ' The base class gets the first say. Whatever PropertyModify returns is what gets compared and
  ' stored, so the notification reflects that returned value rather than the caller's argument.
  Dim auto As Object = MyBase.PropertyModify("email_invoice_automatically", value)
  ' Assigning the returned Object back to a Boolean relies on VB's implicit conversion, so a
  ' returned value that cannot convert fails here, before anything is stored.
  value = auto
  If _email_invoice_automatically <> value Then
   changed = True
  End If 
  If changed Then
   _email_invoice_automatically = value
   MyBase.PropertyHasChanged("email_invoice_automatically")
  End If 
     End Set
    End Property

    ''' <summary>
    ''' Follows the same flow as email_invoice_automatically: no normalisation, then PropertyModify
    ''' substitution, then a notification only when the stored flag actually differs.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> Public Overridable Property email_receipt_automatically() As Boolean
     Get
         Return _email_receipt_automatically
     End Get
     Set(value As Boolean)
    Dim changed As Boolean = False
  Dim auto As Object = MyBase.PropertyModify("email_receipt_automatically", value)
  value = auto
  If _email_receipt_automatically <> value Then
   changed = True
  End If 
  If changed Then
   _email_receipt_automatically = value
   MyBase.PropertyHasChanged("email_receipt_automatically")
  End If 
     End Set
    End Property

    <System.Runtime.Serialization.DataMember()> Public Overridable Property allocation_type() As String
     Get
         Return _allocation_type
     End Get
     Set(value As String)
    Dim changed As Boolean = False
  ' The column is 5 characters wide. "ABCDEFG" becomes "ABCDE", and changed is already True, so
  ' PropertyHasChanged fires even when the stored value was "ABCDE".
  If Not value Is Nothing AndAlso value.Length > 5 Then
   value = value.Substring(0, 5)
   changed = True
  End If 
  ' Truncation happens before PropertyModify, so the base class only ever sees a value that fits
  ' the column. A longer value it returns is stored without a second cut.
  Dim auto As Object = MyBase.PropertyModify("allocation_type", value)
  value = auto
  ' Nothing and an empty string count as different. Replacing a stored string with Nothing is a
  ' change, and "" compared against a stored Nothing also fails Equals and is a change.
  If value Is Nothing Then
   If _allocation_type Is Nothing Then
   Else
    changed = True
   End If 
  ElseIf Not value.Equals(_allocation_type) Then
   changed = True
  End If 
  If changed Then
   _allocation_type = value
   MyBase.PropertyHasChanged("allocation_type")
  End If 
     End Set
    End Property

    <System.Runtime.Serialization.DataMember()> Public Overridable Property pricing_type() As String
     Get
         Return _pricing_type
     End Get
     Set(value As String)
    Dim changed As Boolean = False
  ' The column is 16 characters wide. The checks and notifications follow the same rules as
  ' allocation_type.
  If Not value Is Nothing AndAlso value.Length > 16 Then
   value = value.Substring(0, 16)
   changed = True
  End If 
  Dim auto As Object = MyBase.PropertyModify("pricing_type", value)
  value = auto
  If value Is Nothing Then
   If _pricing_type Is Nothing Then
   Else
    changed = True
   End If 
  ElseIf Not value.Equals(_pricing_type) Then
   changed = True
  End If 
  If changed Then
   _pricing_type = value
   MyBase.PropertyHasChanged("pricing_type")
  End If 
     End Set
    End Property

    <System.Runtime.Serialization.DataMember()> Public Overridable Property pricing_markup() As Decimal
     Get
         Return _pricing_markup
     End Get
     Set(value As Decimal)
    Dim changed As Boolean = False
    ' Clamps to the bounds Main gives for precision 5, scale 2. The clamp is skipped while _ddx is
    ' loading, so values read from storage are kept as they are. With no context attached, the
    ' clamp always applies.
    If (value > Main.MaxValuePrecisionScale(5, 2)) Then
  If _ddx Is Nothing OrElse Not _ddx._loading Then
   value = Main.MaxValuePrecisionScale(5, 2)
  End If 
 End If 
 If (value < Main.MinValuePrecisionScale(5, 2)) Then
  If _ddx Is Nothing OrElse Not _ddx._loading Then
   value = Main.MinValuePrecisionScale(5, 2)
  End If 
 End If 
  Dim auto As Object = MyBase.PropertyModify("pricing_markup", value)
  value = auto
  ' Decimal comparison is by value, so 1.5 and 1.50 are equal and assigning one over the other
  ' raises no notification.
  If _pricing_markup <> value Then
   changed = True
  End If 
  If changed Then
   _pricing_markup = value
   MyBase.PropertyHasChanged("pricing_markup")
  End If 
     End Set
    End Property

    <System.Runtime.Serialization.DataMember()> Public Overridable Property pricecontractno() As Nullable(Of Int32)
     Get
         Return _pricecontractno
     End Get
     Set(value As Nullable(Of Int32))
    ' A key of 0 means no link. Setting 0 over a stored 7 stores Nothing, counts as a change, and
    ' skips the existence check because the value is Nothing.
    If Not value Is Nothing AndAlso (value = 0) Then
      value = Nothing
     End If 
  Dim changed As Boolean = False
  Dim auto As Object = MyBase.PropertyModify("pricecontractno", value)
  Dim auto_cast As Nullable(Of Int32) = CType(auto,Nullable(Of Int32))
  value = auto_cast
  ' Covers all three nullable cases: both set and different, newly set where the old key was
  ' Nothing, and cleared where the old key was set.
  If Not value Is Nothing Then
   If Not (_pricecontractno Is Nothing) Then
    If Not value.Equals(_pricecontractno) Then
     changed = True
    End If 
   Else
    changed = True
   End If 
  ElseIf Not _pricecontractno Is Nothing Then
   changed = True
  End If 
  If changed Then
   ' The database lookup only runs when a context exists, the new key is non-null, the context is
   ' not loading, and __checkForeignExists is on. A missing row throws before any field is
   ' touched.
   If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso (Not _ddx._loading And __checkForeignExists) Then
    If _ddx.Exists(Of Db_Price_Contract)(value) = False Then
     Throw New DatabaseNotFoundException(String.Format("DB_PRICE_CONTRACT #{0} Does Not Exist In Database [Dbmaster]", value))
    End If 
   End If 
   ' Drops the cached Db_Price_Contract so the next access to Pricecontract loads the row for the
   ' new key instead of returning the old one.
   _Pricecontract = Nothing
   _pricecontractno = value
   MyBase.PropertyHasChanged("pricecontractno")
  End If 
     End Set
    End Property
  ''' <summary>
  ''' Returns Nothing when there is no key. Without a cached object, it loads one when __AutoLoad is
  ''' on and throws otherwise. If loading cannot run because _ddx is missing, the result is still
  ''' Nothing.
  ''' </summary>
  <System.Runtime.Serialization.IgnoreDataMember()> <System.ComponentModel.Browsable(True)> <Newtonsoft.Json.JsonIgnore()> Public Overridable ReadOnly Property Pricecontract() As Db_Price_Contract
    Get
        If Not _pricecontractno.HasValue Then
            Return Nothing
        End If
        If _Pricecontract Is Nothing Then
            If __AutoLoad Then
                loadPricecontract()
            Else
                Throw New System.Exception("Attempted to access Pricecontract before calling loadPricecontract [DB_PRICE_CONTRACT]")
            End If
        End If
        Return _Pricecontract
    End Get
End Property
''' <summary>
''' Gives the key as text, for example 42 becomes "42", or Nothing when unset. It reads through the
''' public property, so an overriding pricecontractno getter is honoured.
''' </summary>
Public ReadOnly Property pricecontractno_NiceID() As String
    Get 
        If Not pricecontractno.HasValue Then 
         Return Nothing
        End If
        Return pricecontractno.ToString
    End Get
End Property
 ''' <summary>
 ''' Only reports whether an object is cached. It does not check that the cached object's key still
 ''' matches pricecontractno.
 ''' </summary>
 Public Function isloadedPricecontract() As Boolean
   If _Pricecontract Is Nothing Then Return False
 Return True
End Function
Public Sub unloadPricecontract()
  _Pricecontract = Nothing
End Sub
''' <summary>
''' With no context, this throws unless __AutoLoad is on, in which case it silently does nothing. An
''' unset key clears the cached object.
''' </summary>
Public Sub loadPricecontract(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
    Dim dd As MelreDor.MelreDorContext = _ddx
    If dd Is Nothing Then
        If Not __AutoLoad Then
            Throw New System.Exception("_ddx DataContext not set - loadPricecontract")
        Else
            Exit Sub
        End If
    End If
    If Not _pricecontractno.HasValue Then
    _Pricecontract = Nothing
    Exit Sub
    End If
    ' dopull starts True so an empty cache always loads. A cached object is reused only when
    ' reload is False and its primary key still equals pricecontractno, for example cached key 5
    ' with stored key 9 triggers a fresh load.
    Dim dopull As Boolean = True
    If Not _Pricecontract Is Nothing Then
        If reload Then
            dopull = True
        Else
            If _Pricecontract Is Nothing Then
                dopull = True
            Else
                If _Pricecontract.__primarykey <> _pricecontractno Then
                    dopull = True
                Else
                    dopull = False
                End If
            End If
        End If
    End If
    If dopull Then
        ' cached selects the context's LoadCached path instead of Load. Either result replaces the
        ' field, so any earlier instance is dropped.
        If cached Then
            _Pricecontract = dd.LoadCached(Of Db_Price_Contract)(_pricecontractno)
        Else
            _Pricecontract = dd.Load(Of Db_Price_Contract)(_pricecontractno)
        End If
    End If
End Sub
''' <summary>
''' Sets the object and its key together and bypasses the pricecontractno setter. Because of that,
''' neither PropertyModify nor the existence check runs, and the cached object is not cleared first.
''' </summary>
Public Sub setPricecontract(ob As Db_Price_Contract)
    Dim changed As Boolean
    ' The first guess at changed compares instances. A different object, or nothing cached, counts
    ' as a change.
    If isloadedPricecontract() Then
        If Pricecontract IsNot ob Then
            changed = True
        Else
            changed = False
        End If
    Else
        changed = True
    End If
    _Pricecontract = ob
    If ob Is Nothing Then
     _pricecontractno = Nothing
    Else
        ' The key comparison decides in the end. If A with key 5 is cached and B with key 5 is
        ' set, the instance test says changed, but the equal key resets it to False, so no
        ' notification is raised.
        If (_pricecontractno IsNot Nothing) AndAlso (_pricecontractno = ob.__primarykey) Then
            changed = False
        Else
            ' Convert.ToInt32 is used because __primarykey is not typed as Int32 here. A key that
            ' cannot convert throws after _Pricecontract has already been replaced.
            _pricecontractno = Convert.ToInt32(ob.__primarykey)
            changed = True
        End If
    End If
    If changed Then
        ' Passing Nothing keeps the instance-based result. Clearing an unloaded link therefore
        ' notifies even if the key was already Nothing.
        PropertyHasChanged("pricecontractno")
    End If
End Sub

    <System.Runtime.Serialization.DataMember()> Public Overridable Property verification_password() As String
     Get
         Return _verification_password
     End Get
     Set(value As String)
    Dim changed As Boolean = False
  ' The column is 32 characters wide. Longer input is silently cut and flagged as changed before
  ' PropertyModify sees it.
  If Not value Is Nothing AndAlso value.Length > 32 Then
   value = value.Substring(0, 32)
   changed = True
  End If 
  Dim auto As Object = MyBase.PropertyModify("verification_password", value)
  value = auto
  If value Is Nothing Then
   If _verification_password Is Nothing Then
   Else
    changed = True
   End If 
  ElseIf Not value.Equals(_verification_password) Then
   changed = True
  End If 
  If changed Then
   _verification_password = value
   MyBase.PropertyHasChanged("verification_password")
  End If 
     End Set
    End Property

    <System.Runtime.Serialization.DataMember()> Public Overridable Property webgroupno() As Nullable(Of Int32)
     Get
         Return _webgroupno
     End Get
     Set(value As Nullable(Of Int32))
    ' Follows the same normalisation, comparison and existence rules as pricecontractno: 0 becomes
    ' Nothing, and a change clears the cached Webgroup.
    If Not value Is Nothing AndAlso (value = 0) Then
      value = Nothing
     End If 
  Dim changed As Boolean = False
  Dim auto As Object = MyBase.PropertyModify("webgroupno", value)
  Dim auto_cast As Nullable(Of Int32) = CType(auto,Nullable(Of Int32))
  value = auto_cast
  If Not value Is Nothing Then
   If Not (_webgroupno Is Nothing) Then
    If Not value.Equals(_webgroupno) Then
     changed = True
    End If 
   Else
    changed = True
   End If 
  ElseIf Not _webgroupno Is Nothing Then
   changed = True
  End If 
  If changed Then
   If Not _ddx Is Nothing AndAlso Not value Is Nothing AndAlso (Not _ddx._loading And __checkForeignExists) Then
    ' Checks for a Db_Webgroup row with this key. The thrown message names the table and the key,
    ' for example "DB_WEBGROUP #3 Does Not Exist In Database [Dbmaster]".
    If _ddx.Exists(Of Global.melredor.Customer.Db_Webgroup)(value) = False Then
     Throw New DatabaseNotFoundException(String.Format("DB_WEBGROUP #{0} Does Not Exist In Database [Dbmaster]", value))
    End If 
   End If 
   _Webgroup = Nothing
   _webgroupno = value
   MyBase.PropertyHasChanged("webgroupno")
  End If 
     End Set
    End Property
  ''' <summary>
  ''' Lazy accessor with the same rules as Pricecontract: Nothing for no key, auto-load when
  ''' allowed, and an exception when access comes before loadWebgroup without __AutoLoad.
  ''' </summary>
  <System.ComponentModel.Browsable(True)> <Newtonsoft.Json.JsonIgnore()> <System.Runtime.Serialization.IgnoreDataMember()> Public Overridable ReadOnly Property Webgroup() As Global.melredor.Customer.Db_Webgroup
    Get
        If Not _webgroupno.HasValue Then
            Return Nothing
        End If
        If _Webgroup Is Nothing Then
            If __AutoLoad Then
                loadWebgroup()
            Else
                Throw New System.Exception("Attempted to access Webgroup before calling loadWebgroup [DB_WEBGROUP]")
            End If
        End If
        Return _Webgroup
    End Get
End Property
Public ReadOnly Property webgroupno_NiceID() As String
    Get 
        If Not webgroupno.HasValue Then 
         Return Nothing
        End If
        Return webgroupno.ToString
    End Get
End Property
 Public Function isloadedWebgroup() As Boolean
   If _Webgroup Is Nothing Then Return False
 Return True
End Function
Public Sub unloadWebgroup()
  _Webgroup = Nothing
End Sub
''' <summary>
''' Mirrors loadPricecontract. The cached Webgroup is reloaded only when reload is requested or its
''' primary key no longer matches webgroupno.
''' </summary>
Public Sub loadWebgroup(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
    Dim dd As MelreDor.MelreDorContext = _ddx
    If dd Is Nothing Then
        If Not __AutoLoad Then
            Throw New System.Exception("_ddx DataContext not set - loadWebgroup")
        Else
            Exit Sub
        End If
    End If
    If Not _webgroupno.HasValue Then
    _Webgroup = Nothing
    Exit Sub
    End If
    Dim dopull As Boolean = True
    If Not _Webgroup Is Nothing Then
        If reload Then
            dopull = True
        Else
            If _Webgroup Is Nothing Then
                dopull = True
            Else
                If _Webgroup.__primarykey <> _webgroupno Then
                    dopull = True
                Else
                    dopull = False
                End If
            End If
        End If
    End If
    If dopull Then
        If cached Then
            _Webgroup = dd.LoadCached(Of Global.melredor.Customer.Db_Webgroup)(_webgroupno)
        Else
            _Webgroup = dd.Load(Of Global.melredor.Customer.Db_Webgroup)(_webgroupno)
        End If
    End If
End Sub
''' <summary>
''' Mirrors setPricecontract. The key is written directly, a notification is raised only when the
''' resulting key differs, and no existence check is made.
''' </summary>
Public Sub setWebgroup(ob As Global.melredor.Customer.Db_Webgroup)
    Dim changed As Boolean
    If isloadedWebgroup() Then
        If Webgroup IsNot ob Then
            changed = True
        Else
            changed = False
        End If
    Else
        changed = True
    End If
    _Webgroup = ob
    If ob Is Nothing Then
     _webgroupno = Nothing
    Else
        If (_webgroupno IsNot Nothing) AndAlso (_webgroupno = ob.__primarykey) Then
            changed = False
        Else
            _webgroupno = Convert.ToInt32(ob.__primarykey)
            changed = True
        End If
    End If
    If changed Then
        PropertyHasChanged("webgroupno")
    End If
End Sub

    <System.Runtime.Serialization.DataMember()> Public Overridable Property note() As String
     Get
         Return _note
     End Get
     Set(value As String)
    Dim changed As Boolean = False
  ' The column holds 1024 characters. Anything longer is cut and always raises a notification,
  ' even when the stored text already matches the cut.
  If Not value Is Nothing AndAlso value.Length > 1024 Then
   value = value.Substring(0, 1024)
   changed = True
  End If 
  Dim auto As Object = MyBase.PropertyModify("note", value)
  value = auto
  If value Is Nothing Then
   If _note Is Nothing Then
   Else
    changed = True
   End If 
  ElseIf Not value.Equals(_note) Then
   changed = True
  End If 
  If changed Then
   _note = value
   MyBase.PropertyHasChanged("note")
  End If 
     End Set
    End Property
#End Region

    ' Private Fields
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' Maps each column or relation name of this record to its CLR type, and is rebuilt on
        ' every call. The 123 passed in is only an initial capacity; the dictionary still grows to
        ' hold every entry added below.
        Dim t As Dictionary(Of String, Type) = New Dictionary(Of String, Type)(123)
        t("custno") = GetType(Int32)
  t("aktief") = GetType(Boolean)
  t("is_suspended") = GetType(Boolean)
  t("has_account") = GetType(Boolean)
  t("areano") = GetType(Nullable(Of Int32))
  ' Each foreign key appears twice, as the key column and as the relation name, and both map to
  ' Nullable(Of Int32). The default comparer is case-sensitive, so pairs such as "language" and
  ' "Language" stay separate entries.
  t("Area") = GetType(Nullable(Of Int32))
  t("branchno") = GetType(Nullable(Of Int32))
  t("Branch") = GetType(Nullable(Of Int32))
  t("budget") = GetType(Decimal)
  t("cashclient") = GetType(Boolean)
  t("clerkno_empno") = GetType(Nullable(Of Int32))
  t("Clerkno_Emp") = GetType(Nullable(Of Int32))
  t("clientofcompany") = GetType(Nullable(Of Int32))
  t("Clientofcompany") = GetType(Nullable(Of Int32))
  t("companyno") = GetType(String)
  t("creditlimit") = GetType(Decimal)
  t("currencyno") = GetType(Nullable(Of Int32))
  t("Currency") = GetType(Nullable(Of Int32))
  t("dateaccopen") = GetType(Nullable(Of DateTime))
  t("datelastbuy") = GetType(Nullable(Of DateTime))
  t("datelastpayment") = GetType(Nullable(Of DateTime))
  t("datelastvisit") = GetType(Nullable(Of DateTime))
  t("dbcode") = GetType(String)
  t("discountno") = GetType(Int32)
  t("discountrate") = GetType(Decimal)
  t("fax") = GetType(String)
  t("firstname") = GetType(String)
  t("forecastno") = GetType(Int32)
  t("freightmethodsno") = GetType(Nullable(Of Int32))
  t("Freightmethods") = GetType(Nullable(Of Int32))
  t("groupdifno") = GetType(Nullable(Of Int32))
  t("Groupdif") = GetType(Nullable(Of Int32))
  t("groupno") = GetType(Nullable(Of Int32))
  t("Group") = GetType(Nullable(Of Int32))
  t("groupsizeno") = GetType(Nullable(Of Int32))
  t("Groupsize") = GetType(Nullable(Of Int32))
  t("initial") = GetType(String)
  t("interactionno") = GetType(Nullable(Of Int32))
  t("Interaction") = GetType(Nullable(Of Int32))
  t("interest") = GetType(Decimal)
  t("isautoreconcile") = GetType(Boolean)
  t("jobfunctionno") = GetType(Nullable(Of Int32))
  t("Jobfunction") = GetType(Nullable(Of Int32))
  t("language") = GetType(Nullable(Of Int32))
  t("Language") = GetType(Nullable(Of Int32))
  t("leader") = GetType(Boolean)
  t("leadratingno") = GetType(Nullable(Of Int32))
  t("Leadrating") = GetType(Nullable(Of Int32))
  t("leadsourceno") = GetType(Nullable(Of Int32))
  t("Leadsource") = GetType(Nullable(Of Int32))
  t("leadstatusno") = GetType(Nullable(Of Int32))
  t("Leadstatus") = GetType(Nullable(Of Int32))
  t("memo") = GetType(String)
  t("name") = GetType(String)
  t("nameregistered") = GetType(String)
  t("openitem") = GetType(Boolean)
  t("paidbyno") = GetType(Nullable(Of Int32))
  t("Paidby") = GetType(Nullable(Of Int32))
  t("password_") = GetType(String)
  t("passwordemailstatement") = GetType(String)
  t("paymenttermsno") = GetType(Nullable(Of Int32))
  t("Paymentterms") = GetType(Nullable(Of Int32))
  t("pipelineno") = GetType(Nullable(Of Int32))
  t("Pipeline") = GetType(Nullable(Of Int32))
  t("pricelevel") = GetType(Int32)
  t("rdcheque") = GetType(Boolean)
  t("rep_empno") = GetType(Nullable(Of Int32))
  t("Rep_Emp") = GetType(Nullable(Of Int32))
  t("routno_id") = GetType(Nullable(Of Int32))
  t("Rout_Id") = GetType(Nullable(Of Int32))
  t("satisfactionno") = GetType(Nullable(Of Int32))
  t("Satisfaction") = GetType(Nullable(Of Int32))
  t("scancreditapp") = GetType(Boolean)
  t("scanguarantee") = GetType(Boolean)
  t("scaniddocument") = GetType(Boolean)
  t("scanlease") = GetType(Boolean)
  t("scanproofaddres") = GetType(Boolean)
  t("scanrental") = GetType(Boolean)
  t("scansundries") = GetType(Boolean)
  t("scansurety") = GetType(Boolean)
  t("serverno") = GetType(Int32)
  t("servicecontractno") = GetType(Nullable(Of Int32))
  t("Servicecontract") = GetType(Nullable(Of Int32))
  t("statusno1") = GetType(Nullable(Of Int32))
  t("Status1") = GetType(Nullable(Of Int32))
  t("statusno2") = GetType(Nullable(Of Int32))
  t("Status2") = GetType(Nullable(Of Int32))
  t("tel") = GetType(String)
  t("tillnotice") = GetType(String)
  t("title") = GetType(Nullable(Of Int32))
  t("Title") = GetType(Nullable(Of Int32))
  t("username") = GetType(String)
  t("vatregistration") = GetType(String)
  t("workshopclient") = GetType(Boolean)
  t("has_dtorder") = GetType(Boolean)
  t("scandtorder") = GetType(Boolean)
  t("edit_user") = GetType(Nullable(Of Int32))
  t("Edit_User") = GetType(Nullable(Of Int32))
  t("edit_date") = GetType(Nullable(Of DateTime))
  t("identitynumber") = GetType(String)
  t("custom_int_1") = GetType(Int32)
  t("custom_int_2") = GetType(Int32)
  t("custom_int_3") = GetType(Int32)
  t("custom_int_4") = GetType(Int32)
  t("custom_date_1") = GetType(Nullable(Of DateTime))
  t("custom_date_2") = GetType(Nullable(Of DateTime))
  t("custom_date_3") = GetType(Nullable(Of DateTime))
  t("custom_date_4") = GetType(Nullable(Of DateTime))
  t("loyaltycard_number") = GetType(String)
  t("loyaltycard_typeno") = GetType(Nullable(Of Int32))
  t("Loyaltycard_Type") = GetType(Nullable(Of Int32))
  t("loyaltycard_points") = GetType(Decimal)
  t("has_image_loyaltycard_holder") = GetType(Boolean)
  t("has_image_loyaltycard_signiture") = GetType(Boolean)
  t("custom_str_1") = GetType(String)
  t("custom_str_2") = GetType(String)
  t("custom_str_3") = GetType(String)
  t("custom_str_4") = GetType(String)
  t("custom_bool_1") = GetType(Boolean)
  t("custom_bool_2") = GetType(Boolean)
  t("custom_bool_3") = GetType(Boolean)
  t("custom_bool_4") = GetType(Boolean)
  t("webaddress") = GetType(String)
  t("loyaltycard_expiry") = GetType(Nullable(Of DateTime))
  t("statement_sent_date") = GetType(Nullable(Of DateTime))
  t("taxsystemno") = GetType(Nullable(Of Int32))
  t("Taxsystem") = GetType(Nullable(Of Int32))
  t("webshop_customer_id") = GetType(String)
  t("webshop_updated") = GetType(Nullable(Of DateTime))
  t("automatic_line_discount") = GetType(Decimal)
  t("dealerno") = GetType(Nullable(Of Int32))
  t("Dealer") = GetType(Nullable(Of Int32))
  t("loyaltycard_welcome_sent") = GetType(Boolean)
  t("loyaltycard_welcome_sent_date") = GetType(Nullable(Of DateTime))
  t("brisavex_enable") = GetType(Boolean)
  t("brisavex_apikey") = GetType(String)
  t("brisavex_pricelist") = GetType(Int32)
  t("brisavex_pricelevel") = GetType(Int32)
  t("defaultwarehouseno") = GetType(Nullable(Of Int32))
  t("Defaultwarehouse") = GetType(Nullable(Of Int32))
  t("salestaxoverride") = GetType(Nullable(Of Int32))
  t("Salestaxoverride") = GetType(Nullable(Of Int32))
  t("order_required") = GetType(Boolean)
  t("birthday_day") = GetType(Int32)
  t("birthday_month") = GetType(Int32)
  t("email_invoice_automatically") = GetType(Boolean)
  t("email_receipt_automatically") = GetType(Boolean)
  t("allocation_type") = GetType(String)
  t("pricing_type") = GetType(String)
  t("pricing_markup") = GetType(Decimal)
  ' These entries cover the properties declared in this part of the class, and their types match
  ' the setters above: pricing_markup is Decimal, and both price-contract names are Nullable(Of
  ' Int32).
  t("pricecontractno") = GetType(Nullable(Of Int32))
  t("Pricecontract") = GetType(Nullable(Of Int32))
  t("verification_password") = GetType(String)
  t("webgroupno") = GetType(Nullable(Of Int32))
  t("Webgroup") = GetType(Nullable(Of Int32))
  t("note") = GetType(String)

        Return t
    End Function
    ''' <summary>
    ''' Pairs a freshly built field map with the caller's dictionary and returns whatever
    ''' SanitizeDictionary produces. Adding a property to the class without adding its name to
    ''' _Fields leaves the map unaware of it.
    ''' </summary>
    Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields(), dict)
    End Function
  End Class
End Namespace
