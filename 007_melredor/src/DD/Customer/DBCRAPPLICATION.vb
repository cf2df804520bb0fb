' Holds one credit-application row of the DBCRAPPLICATION table, keyed by customer number, as a
' change-tracked object built on DDbase. Every setter follows the same path: trim or clamp the
' input, pass it through PropertyModify, compare the result with the stored field, and only on a
' real change store it and call PropertyHasChanged with the property name. Nine integer id
' properties each pair with a lazily loaded related object, and each pair's load, set, unload and
' isloaded members share its id field and cached-object field. Rows come in through _FromSQLReader
' or _FromDictionary, which write the private fields directly and skip every setter rule, and go
' out through _ToDictionary. Several column keys differ from property names, such as "bank" for
' bankno and "edit_user" for edit_userno.
Option Explicit On
Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Data
Imports System.Linq
Imports System.Runtime.Serialization
Imports System.Text
Imports Newtonsoft.Json

Namespace DD.Customer

''' <summary>
''' The type is marked for both binary and data-contract serialization. Under the data contract only
''' members tagged DataMember are written, so the ids travel but the related objects, tagged
''' IgnoreDataMember and JsonIgnore, do not, and they arrive unloaded.
''' </summary>
<Serializable(), DataContract()> _
Public Class Dbcrapplication
    Inherits DDbase

    'Local Members
    Private _custno As System.Nullable(Of Integer)
    ''' <summary>
    ''' Cache of the DBMASTER row named by _custno; Nothing means not loaded. The custno setter
    ''' clears it on every accepted change. _FromDictionary and _FromSQLReader write _custno without
    ''' touching it, so loadCust compares the cached object's key with _custno before reusing it.
    ''' </summary>
    Private _Cust As Global.melredor.Customer.Dbmaster = Nothing
    ''' <summary>
    ''' Free text capped at 255 characters by its setter; the two readers store whatever length they
    ''' receive.
    ''' </summary>
    Private _auditorsname As String
    ''' <summary>
    ''' Id fields ending in "no" are nullable, and Nothing means no link. Each of their setters
    ''' turns an incoming 0 into Nothing before PropertyModify runs.
    ''' </summary>
    Private _bankno As System.Nullable(Of Integer)
    ''' <summary>
    ''' Cached C_Banks row for _bankno, cleared by the bankno setter and filled by loadBank or
    ''' setBank.
    ''' </summary>
    Private _Bank As Global.melredor.Common.C_Banks = Nothing
    Private _bankacc As String
    Private _bankaccounttypeno As System.Nullable(Of Integer)
    ''' <summary>
    ''' Cached account-type row for _bankaccounttypeno; the same clear, load and set rules apply as
    ''' for _Bank.
    ''' </summary>
    Private _Bankaccounttype As Global.melredor.Common.C_Bankaccountype = Nothing
    Private _bankbranchno As System.Nullable(Of Integer)
    ''' <summary>
    ''' Cached branch row for _bankbranchno, handled by loadBankbranch, setBankbranch and
    ''' unloadBankbranch.
    ''' </summary>
    Private _Bankbranch As Global.melredor.Common.C_Bankbranches = Nothing
    Private _bankcontactperson As String
    ''' <summary>
    ''' A plain Integer, so a database null read by _FromSQLReader or _FromDictionary is stored as 0
    ''' and can't be told apart from a real 0. The same holds for every non-nullable Integer field
    ''' here, and for the Boolean fields, which get False.
    ''' </summary>
    Private _bankcredit As Integer
    Private _bankriskcode As Integer
    Private _businessformno As System.Nullable(Of Integer)
    Private _Businessform As Global.melredor.Common.C_Businessform = Nothing
    Private _businesstypeno As System.Nullable(Of Integer)
    Private _Businesstype As Global.melredor.Common.C_Businesstypes = Nothing
    ''' <summary>
    ''' Capped at three characters by its setter, which keeps the first three of a longer input.
    ''' </summary>
    Private _creditcardccv As String
    ''' <summary>
    ''' In Visual Basic, Nullable(Of Date) and Nullable(Of DateTime) are the same type, so these
    ''' fields match the Date-typed properties exactly.
    ''' </summary>
    Private _creditcardexpirydate As System.Nullable(Of Date)
    Private _creditcardholder As String
    Private _creditcardnameno As System.Nullable(Of Integer)
    ''' <summary>
    ''' Cached card-name row for _creditcardnameno, filled by loadCreditcardname or
    ''' setCreditcardname.
    ''' </summary>
    Private _Creditcardname As Global.melredor.Common.C_Creditcardname = Nothing
    Private _creditcardno As String
    Private _creditgranted As Boolean
    Private _creditrequired As Integer
    ''' <summary>
    ''' _dateedit and _edit_date are separate fields mapped to the separate columns "dateedit" and
    ''' "edit_date". No code here sets one from the other.
    ''' </summary>
    Private _dateedit As System.Nullable(Of DateTime)
    Private _datestarted As System.Nullable(Of DateTime)
    Private _dependants As Integer
    Private _employersaddress As String
    Private _highestqualification As Integer
    Private _landlordcontactdetails As String
    Private _landlordname As String
    Private _married As Integer
    Private _monthlysales As Integer
    Private _nota As String
    ''' <summary>
    ''' The three partner groups share one layout. The address is capped at 200 characters, the id
    ''' at 14 and the name at 40, and each cap is applied only by the setters.
    ''' </summary>
    Private _partner1add As String
    Private _partner1id As String
    Private _partner1name As String
    Private _partner2add As String
    Private _partner2id As String
    Private _partner2name As String
    Private _partner3add As String
    Private _partner3id As String
    Private _partner3name As String
    Private _premisesowned As Integer
    Private _qualificationno As Integer
    ''' <summary>
    ''' Kept between MinValuePrecisionScale(11, 2) and MaxValuePrecisionScale(11, 2) by the salary
    ''' setter unless the data context is loading. _FromSQLReader applies only the upper bound, and
    ''' _FromDictionary applies neither.
    ''' </summary>
    Private _salary As Decimal
    Private _spouseid As String
    Private _spousename As String
    Private _spouseworkphone As String
    Private _statements As Boolean
    ''' <summary>
    ''' The three trade-reference groups share one layout. The account number holds up to 30
    ''' characters, the credit limit is text of up to 15, the points are an Integer, the contact
    ''' holds up to 60 and the telephone up to 40.
    ''' </summary>
    Private _trade1accountno As String
    Private _trade1crlimit As String
    Private _trade1points As Integer
    Private _trade1ref As String
    Private _trade1tel As String
    Private _trade2accountno As String
    Private _trade2crlimit As String
    Private _trade2points As Integer
    Private _trade2ref As String
    Private _trade2tel As String
    Private _trade3accountno As String
    Private _trade3crlimit As String
    Private _trade3points As Integer
    Private _trade3ref As String
    Private _trade3tel As String
    Private _edit_date As System.Nullable(Of DateTime)
    Private _edit_userno As System.Nullable(Of Integer)
    ''' <summary>
    ''' Cached EMPLOYEES row for _edit_userno, loaded through loadEdit_User or linked through
    ''' setEdit_User.
    ''' </summary>
    Private _Edit_User As Global.melredor.Employee.Employees = Nothing
    Private _yearsatpremises As Integer
    Private _employerno As System.Nullable(Of Integer)
    ''' <summary>
    ''' Cached DB_EMPLOYER row for _employerno, with the same lifecycle as the other cached related
    ''' rows.
    ''' </summary>
    Private _Employer As Global.melredor.Customer.Db_Employer = Nothing
    Private _employer_salary_paydate As System.Nullable(Of DateTime)
    ''' <summary>
    ''' An Integer pay day kept beside the nullable pay date in _employer_salary_paydate. Neither
    ''' setter checks or updates the other.
    ''' </summary>
    Private _employer_salary_payday As Integer
    Private _employer_foreman_name As String
    Private _employer_foreman_telno As String
    Private _employer_department As String

    ''' <summary>
    ''' Returns the table name as a fixed string; IgnoreDataMember keeps it out of the data
    ''' contract.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "DBCRAPPLICATION"
        End Get
    End Property

    ''' <summary>
    ''' Gives key access as Object. Reading boxes custno, so an empty key comes back as Nothing.
    ''' Writing goes through the custno setter, so a 0 becomes Nothing, PropertyModify runs and the
    ''' DBMASTER existence check applies.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            Return custno
        End Get
        Set(ByVal value As Object)
            ' Converts the Object to Nullable(Of Integer) before the custno setter sees it, so
            ' Nothing clears the key.
            custno = CType(value, System.Nullable(Of Integer))
        End Set
    End Property

    ''' <summary>
    ''' Names the key column; "custno" is also the key that _ToDictionary, _FromDictionary and
    ''' _FromSQLReader use for this field.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "custno"
        End Get
    End Property

    ''' <summary>
    ''' Returns the key as text, or Nothing when there is no key; custno 42 gives "42".
    ''' </summary>
    Public ReadOnly Property custno_NiceID As String
        Get
            If Not custno.HasValue Then Return Nothing
            Return custno.ToString
        End Get
    End Property

    ''' <summary>
    ''' The key setter also acts as a foreign key into DBMASTER: after normalizing and filtering the
    ''' value, it verifies that the target row exists before storing it.
    ''' </summary>
    <DataMember()> _
        Public Overridable Property custno() As System.Nullable(Of Integer)
        Get
            Return _custno
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            ' Comparing an empty Nullable with 0 yields Nothing, which If treats as False, so only
            ' an actual 0 is replaced by Nothing and an empty value passes through unchanged.
            If (value = 0) Then value = Nothing
            Dim _pc As Boolean = False
            ' The value returned by PropertyModify replaces the input, so every later check and
            ' the stored field use what it returns.
            value = PropertyModify("custno", value)
            ' Both directions count as changes. Clearing a set key is one, and value.Equals
            ' compares against the boxed stored field, so 5 against an empty field or against 7 is
            ' a change, while 5 against 5 is not and the setter does nothing.
            If (value Is Nothing) Then
                If (Not _custno Is Nothing) Then _pc = True
            ElseIf Not (value.Equals(_custno)) Then
                _pc = True
            End If
            If _pc Then
                ' The lookup runs only when there is a data context, the value is not Nothing, the
                ' context is not loading and __checkForeignExists is on. It throws before any
                ' field is written, so a missing DBMASTER row leaves the id, the cache and the
                ' change state as they were. Clearing to Nothing never triggers the lookup.
                If Not _ddx Is Nothing Then
                    If Not value Is Nothing AndAlso (Not _ddx._loading _
                                And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Customer.Dbmaster)(value) Then _
                                    Throw New DatabaseNotFoundException(String.Format("DBMASTER #{0} Does Not Exist In Database [Dbcrapplication]", value))
                End If
                ' Dropping the cached row stops Cust from returning the DBMASTER row of the
                ' previous key; the next read of Cust loads the row for the new one.
                _Cust = Nothing
                _custno = value
                ' Raised only after the new key is stored, so a listener that reads custno sees
                ' the new value.
                PropertyHasChanged("custno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Lazy navigation to the DBMASTER row. Browsable shows it in property grids, while
    ''' IgnoreDataMember and JsonIgnore keep it out of both serializers.
    ''' </summary>
    <Browsable(True), IgnoreDataMember(), JsonIgnore()> _
    Public Overridable ReadOnly Property Cust() As Global.melredor.Customer.Dbmaster
        Get
            ' With no key there is no related row, so Nothing comes back without any load or
            ' exception.
            If Not _custno.HasValue Then Return Nothing
            If _Cust Is Nothing Then
                ' With __AutoLoad on, reading the property calls loadCust. If loadCust exits early
                ' because no data context is set, _Cust stays Nothing and the getter returns
                ' Nothing. With __AutoLoad off, callers must call loadCust first or get the
                ' exception below.
                If __AutoLoad Then
                    loadCust()
                Else
                    Throw New Exception("Attempted to access Cust before calling loadCust [DBMASTER]")
                End If
            End If
            Return _Cust
        End Get
    End Property

    ''' <summary>
    ''' Reports only whether an object is cached; it does not check that the cached object's key
    ''' still equals custno.
    ''' </summary>
    Public Function isloadedCust() As Boolean
        If _Cust Is Nothing Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Forgets the cached row and leaves custno as it is, so the next read of Cust loads again or
    ''' throws, depending on __AutoLoad.
    ''' </summary>
    Public Sub unloadCust()
        _Cust = Nothing
    End Sub

    ''' <summary>
    ''' reload forces a new fetch even when a matching row is cached, and cached chooses
    ''' _ddx.LoadCached over _ddx.Load. Both fetch by the current _custno, and whatever they return,
    ''' Nothing included, becomes the cache.
    ''' </summary>
    Public Sub loadCust(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim _ddx = Me._ddx
        ' This is a single-line If whose continued Else belongs to the inner test. When no data
        ' context is set, autoload mode returns quietly and leaves the cache as it is, while
        ' explicit use throws.
        If _ddx Is Nothing Then If __AutoLoad Then Exit Sub _
                    Else Throw New Exception("_ddx DataContext not set - loadCust")
        ' With no key, any cached row is cleared and nothing is fetched.
        If Not _custno.HasValue Then
            _Cust = Nothing
            Exit Sub
        End If
        ' The cached row is reused only when reload is False and the cached object's key equals
        ' _custno. For example, if _FromSQLReader changed _custno from 5 to 7 while the row for 5
        ' is still cached, the keys differ, so the row for 7 is fetched.
        If Not _Cust Is Nothing Then If Not reload Then If _Cust Is Nothing OrElse Not (_Cust.__primarykey <> _custno) Then Exit Sub
        If cached Then
            _Cust = _ddx.LoadCached(Of Global.melredor.Customer.Dbmaster)(_custno)
        Else
            _Cust = _ddx.Load(Of Global.melredor.Customer.Dbmaster)(_custno)
        End If
    End Sub

    ''' <summary>
    ''' Links a DBMASTER object directly and takes custno from its key. Unlike the custno setter,
    ''' this skips PropertyModify, the zero rule and the existence lookup.
    ''' </summary>
    Public Sub setCust(ByVal ob As Global.melredor.Customer.Dbmaster)
        Dim _pc As Boolean
        ' Cust is read only when a row is already cached, so the comparison never starts a load. A
        ' different instance counts as a change, and with nothing cached every call starts out as
        ' a change.
        If isloadedCust() Then
            _pc = (Not Cust Is ob)
        Else
            _pc = True
        End If
        ' The object is cached before the keys are compared, so even when no change is reported,
        ' the passed instance becomes the cached row.
        _Cust = ob
        ' Passing Nothing clears the key. The flag computed above then decides the event: it is
        ' raised if nothing was cached, or if a row was cached.
        If ob Is Nothing Then
            _custno = Nothing
        Else
            ' An equal key cancels the event even when the instance is new. Trace: _custno is 5
            ' and ob has key 5, so the flag goes from True to False, ob is cached and no event
            ' fires. If ob has key 7 instead, _custno becomes 7 and "custno" is raised.
            If Not _custno Is Nothing AndAlso _custno = ob.__primarykey Then
                _pc = False
            Else
                _custno = Convert.ToInt32(ob.__primarykey)
                _pc = True
            End If
        End If
        ' The change is announced under the id name "custno", which is the name the other setters
        ' and the dictionaries use, not under "Cust".
        If _pc Then
            _Cust = ob
            PropertyHasChanged("custno")
        End If
    End Sub
    ''' <summary>
    ''' Name of Company Auditors
    ''' </summary>
    <DataMember()> _
        Public Overridable Property auditorsname() As String
        Get
            Return _auditorsname
        End Get
        Set(ByVal value As String)
            Dim _pc As Boolean = False
            ' An over-long input is cut to its first 255 characters and flagged as a change at
            ' once. The event therefore fires even when the cut text equals the stored text:
            ' storing 255 "A"s and then setting 300 "A"s leaves the same value but still raises
            ' auditorsname.
            If Not value Is Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                _pc = True
            End If
            ' The cut happens before PropertyModify, so a longer string returned by it is stored
            ' as it is.
            value = PropertyModify("auditorsname", value)
            ' String.Equals is ordinal and case-sensitive, so "smith" replacing "Smith" is a
            ' change. An empty string and Nothing differ in both directions, so swapping one for
            ' the other also raises the event.
            If value Is Nothing Then
                If Not _auditorsname Is Nothing Then _pc = True
            ElseIf Not value.Equals(_auditorsname) Then
                _pc = True
            End If
            If _pc Then
                _auditorsname = value
                PropertyHasChanged("auditorsname")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Banking Institution
    ''' </summary>
    <DataMember()> _
        Public Overridable Property bankno() As System.Nullable(Of Integer)
        Get
            Return _bankno
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            ' Follows the same steps as custno but for the bank link. Setting 0 on a row whose
            ' bankno is 12 gives Nothing, which is a change that clears the link without any
            ' existence lookup.
            If (value = 0) Then value = Nothing
            Dim _pc As Boolean = False
            value = PropertyModify("bankno", value)
            If (value Is Nothing) Then
                If (Not _bankno Is Nothing) Then _pc = True
            ElseIf Not (value.Equals(_bankno)) Then
                _pc = True
            End If
            If _pc Then
                ' Checks C_BANKS before storing. A missing bank throws DatabaseNotFoundException
                ' and leaves _bankno and _Bank untouched, unless the context is loading or
                ' __checkForeignExists is off.
                If Not _ddx Is Nothing Then
                    If Not value Is Nothing AndAlso (Not _ddx._loading _
                                And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Common.C_Banks)(value) Then _
                                    Throw New DatabaseNotFoundException(String.Format("C_BANKS #{0} Does Not Exist In Database [Dbcrapplication]", value))
                End If
                ' Clearing the cached bank makes the next Bank read fetch the row for the new id.
                _Bank = Nothing
                _bankno = value
                PropertyHasChanged("bankno")
            End If
        End Set
    End Property

    <Browsable(True), IgnoreDataMember(), JsonIgnore()> _
    Public Overridable ReadOnly Property Bank() As Global.melredor.Common.C_Banks
        Get
            ' An empty bankno always yields Nothing here, whatever _Bank holds.
            If Not _bankno.HasValue Then Return Nothing
            If _Bank Is Nothing Then
                ' Autoload reads go through loadBank. Without autoload, reading before loadBank
                ' throws, so callers with __AutoLoad off must load first.
                If __AutoLoad Then
                    loadBank()
                Else
                    Throw New Exception("Attempted to access Bank before calling loadBank [C_BANKS]")
                End If
            End If
            Return _Bank
        End Get
    End Property

    ''' <summary>
    ''' The bank id as text, or Nothing when unset; it is built from the property, so it reflects
    ''' exactly what bankno returns.
    ''' </summary>
    Public ReadOnly Property bankno_NiceID As String
        Get
            If Not bankno.HasValue Then Return Nothing
            Return bankno.ToString
        End Get
    End Property

    ''' <summary>
    ''' Only checks that something is cached; a bank cached under an older id still counts as
    ''' loaded.
    ''' </summary>
    Public Function isloadedBank() As Boolean
        If _Bank Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadBank()
        _Bank = Nothing
    End Sub

    ''' <summary>
    ''' Fetches C_Banks by _bankno through LoadCached or Load. With no context and autoload on it
    ''' does nothing, and with no context otherwise it throws.
    ''' </summary>
    Public Sub loadBank(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim _ddx = Me._ddx
        If _ddx Is Nothing Then If __AutoLoad Then Exit Sub _
                    Else Throw New Exception("_ddx DataContext not set - loadBank")
        If Not _bankno.HasValue Then
            _Bank = Nothing
            Exit Sub
        End If
        ' The cached bank is kept unless reload is set or its key no longer equals _bankno.
        ' Calling loadBank() twice fetches once; calling loadBank(True) fetches again.
        If Not _Bank Is Nothing Then If Not reload Then If _Bank Is Nothing OrElse Not (_Bank.__primarykey <> _bankno) Then Exit Sub
        If cached Then
            _Bank = _ddx.LoadCached(Of Global.melredor.Common.C_Banks)(_bankno)
        Else
            _Bank = _ddx.Load(Of Global.melredor.Common.C_Banks)(_bankno)
        End If
    End Sub

    ''' <summary>
    ''' Links a bank object and copies its key into bankno, with no existence lookup and no
    ''' PropertyModify call.
    ''' </summary>
    Public Sub setBank(ByVal ob As Global.melredor.Common.C_Banks)
        Dim _pc As Boolean
        If isloadedBank() Then
            _pc = (Not Bank Is ob)
        Else
            _pc = True
        End If
        _Bank = ob
        If ob Is Nothing Then
            _bankno = Nothing
        Else
            ' If the new bank has the key already stored, no event fires, though the passed
            ' instance still replaces the cached one.
            If Not _bankno Is Nothing AndAlso _bankno = ob.__primarykey Then
                _pc = False
            Else
                ' The boxed key is converted to Integer, so bankno always ends up equal to the
                ' linked object's key.
                _bankno = Convert.ToInt32(ob.__primarykey)
                _pc = True
            End If
        End If
        If _pc Then
            _Bank = ob
            PropertyHasChanged("bankno")
        End If
    End Sub
    ''' <summary>
    ''' Bank Account Number
    ''' </summary>
    <DataMember()> _
        Public Overridable Property bankacc() As String
        Get
            Return _bankacc
        End Get
        Set(ByVal value As String)
            Dim _pc As Boolean = False
            ' Account numbers longer than 30 characters keep their first 30, and the cut alone is
            ' enough to raise bankacc.
            If Not value Is Nothing AndAlso value.Length > 30 Then
                value = value.Substring(0, 30)
                _pc = True
            End If
            value = PropertyModify("bankacc", value)
            If value Is Nothing Then
                If Not _bankacc Is Nothing Then _pc = True
            ElseIf Not value.Equals(_bankacc) Then
                _pc = True
            End If
            If _pc Then
                _bankacc = value
                PropertyHasChanged("bankacc")
            End If
        End Set
    End Property

    <DataMember()> _
        Public Overridable Property bankaccounttypeno() As System.Nullable(Of Integer)
        Get
            Return _bankaccounttypeno
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            ' A 0 type id becomes Nothing before PropertyModify, so 0 is treated as "no account
            ' type".
            If (value = 0) Then value = Nothing
            Dim _pc As Boolean = False
            value = PropertyModify("bankaccounttypeno", value)
            If (value Is Nothing) Then
                If (Not _bankaccounttypeno Is Nothing) Then _pc = True
            ElseIf Not (value.Equals(_bankaccounttypeno)) Then
                _pc = True
            End If
            If _pc Then
                ' Verifies the account-type row exists when a context is present and not loading;
                ' the exception names C_BANKACCOUNTYPE and this table.
                If Not _ddx Is Nothing Then
                    If Not value Is Nothing AndAlso (Not _ddx._loading _
                                And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Common.C_Bankaccountype)(value) Then _
                                    Throw New DatabaseNotFoundException(String.Format("C_BANKACCOUNTYPE #{0} Does Not Exist In Database [Dbcrapplication]", value))
                End If
                _Bankaccounttype = Nothing
                _bankaccounttypeno = value
                PropertyHasChanged("bankaccounttypeno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the cached account type, loading it on first access when __AutoLoad is on and
    ''' throwing otherwise.
    ''' </summary>
    <Browsable(True), IgnoreDataMember(), JsonIgnore()> _
    Public Overridable ReadOnly Property Bankaccounttype() As Global.melredor.Common.C_Bankaccountype
        Get
            If Not _bankaccounttypeno.HasValue Then Return Nothing
            If _Bankaccounttype Is Nothing Then
                If __AutoLoad Then
                    loadBankaccounttype()
                Else
                    Throw New Exception("Attempted to access Bankaccounttype before calling loadBankaccounttype [C_BANKACCOUNTYPE]")
                End If
            End If
            Return _Bankaccounttype
        End Get
    End Property

    Public ReadOnly Property bankaccounttypeno_NiceID As String
        Get
            If Not bankaccounttypeno.HasValue Then Return Nothing
            Return bankaccounttypeno.ToString
        End Get
    End Property

    Public Function isloadedBankaccounttype() As Boolean
        If _Bankaccounttype Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadBankaccounttype()
        _Bankaccounttype = Nothing
    End Sub

    ''' <summary>
    ''' Same loading rules as loadCust, applied to the account-type id.
    ''' </summary>
    Public Sub loadBankaccounttype(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim _ddx = Me._ddx
        If _ddx Is Nothing Then If __AutoLoad Then Exit Sub _
                    Else Throw New Exception("_ddx DataContext not set - loadBankaccounttype")
        If Not _bankaccounttypeno.HasValue Then
            _Bankaccounttype = Nothing
            Exit Sub
        End If
        ' A reload happens when asked for, or when the cached account type's key differs from
        ' _bankaccounttypeno after a direct field write.
        If Not _Bankaccounttype Is Nothing Then If Not reload Then If _Bankaccounttype Is Nothing OrElse Not (_Bankaccounttype.__primarykey <> _bankaccounttypeno) Then Exit Sub
        If cached Then
            _Bankaccounttype = _ddx.LoadCached(Of Global.melredor.Common.C_Bankaccountype)(_bankaccounttypeno)
        Else
            _Bankaccounttype = _ddx.Load(Of Global.melredor.Common.C_Bankaccountype)(_bankaccounttypeno)
        End If
    End Sub

    ''' <summary>
    ''' setBankaccounttype(Nothing) clears the id and raises bankaccounttypeno, whether or not a row
    ''' was cached.
    ''' </summary>
    Public Sub setBankaccounttype(ByVal ob As Global.melredor.Common.C_Bankaccountype)
        Dim _pc As Boolean
        If isloadedBankaccounttype() Then
            _pc = (Not Bankaccounttype Is ob)
        Else
            _pc = True
        End If
        _Bankaccounttype = ob
        If ob Is Nothing Then
            _bankaccounttypeno = Nothing
        Else
            ' An unchanged key means no event even for a new instance.
            If Not _bankaccounttypeno Is Nothing AndAlso _bankaccounttypeno = ob.__primarykey Then
                _pc = False
            Else
                _bankaccounttypeno = Convert.ToInt32(ob.__primarykey)
                _pc = True
            End If
        End If
        If _pc Then
            _Bankaccounttype = ob
            PropertyHasChanged("bankaccounttypeno")
        End If
    End Sub

    <DataMember()> _
        Public Overridable Property bankbranchno() As System.Nullable(Of Integer)
        Get
            Return _bankbranchno
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            ' Branch id normalization: 0 becomes Nothing, so no branch id is 0 after this line.
            If (value = 0) Then value = Nothing
            Dim _pc As Boolean = False
            value = PropertyModify("bankbranchno", value)
            If (value Is Nothing) Then
                If (Not _bankbranchno Is Nothing) Then _pc = True
            ElseIf Not (value.Equals(_bankbranchno)) Then
                _pc = True
            End If
            If _pc Then
                If Not _ddx Is Nothing Then
                    ' Missing branch rows throw before any state changes, so a caught exception
                    ' leaves the previous branch id in place.
                    If Not value Is Nothing AndAlso (Not _ddx._loading _
                                And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Common.C_Bankbranches)(value) Then _
                                    Throw New DatabaseNotFoundException(String.Format("C_BANKBRANCHES #{0} Does Not Exist In Database [Dbcrapplication]", value))
                End If
                _Bankbranch = Nothing
                _bankbranchno = value
                PropertyHasChanged("bankbranchno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing without a branch id, the cached branch when present, and otherwise loads it
    ''' or throws, depending on __AutoLoad.
    ''' </summary>
    <Browsable(True), IgnoreDataMember(), JsonIgnore()> _
    Public Overridable ReadOnly Property Bankbranch() As Global.melredor.Common.C_Bankbranches
        Get
            If Not _bankbranchno.HasValue Then Return Nothing
            If _Bankbranch Is Nothing Then
                If __AutoLoad Then
                    loadBankbranch()
                Else
                    Throw New Exception("Attempted to access Bankbranch before calling loadBankbranch [C_BANKBRANCHES]")
                End If
            End If
            Return _Bankbranch
        End Get
    End Property

    Public ReadOnly Property bankbranchno_NiceID As String
        Get
            If Not bankbranchno.HasValue Then Return Nothing
            Return bankbranchno.ToString
        End Get
    End Property

    Public Function isloadedBankbranch() As Boolean
        If _Bankbranch Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadBankbranch()
        _Bankbranch = Nothing
    End Sub

    ''' <summary>
    ''' Loads C_Bankbranches by the current branch id; the cached flag chooses LoadCached over Load.
    ''' </summary>
    Public Sub loadBankbranch(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim _ddx = Me._ddx
        If _ddx Is Nothing Then If __AutoLoad Then Exit Sub _
                    Else Throw New Exception("_ddx DataContext not set - loadBankbranch")
        If Not _bankbranchno.HasValue Then
            _Bankbranch = Nothing
            Exit Sub
        End If
        ' The cache is reused only when the keys match and reload is False.
        If Not _Bankbranch Is Nothing Then If Not reload Then If _Bankbranch Is Nothing OrElse Not (_Bankbranch.__primarykey <> _bankbranchno) Then Exit Sub
        If cached Then
            _Bankbranch = _ddx.LoadCached(Of Global.melredor.Common.C_Bankbranches)(_bankbranchno)
        Else
            _Bankbranch = _ddx.Load(Of Global.melredor.Common.C_Bankbranches)(_bankbranchno)
        End If
    End Sub

    ''' <summary>
    ''' Takes the branch id from the object's key. This path runs no existence lookup, so it can
    ''' link an object that the setter's lookup would reject.
    ''' </summary>
    Public Sub setBankbranch(ByVal ob As Global.melredor.Common.C_Bankbranches)
        Dim _pc As Boolean
        If isloadedBankbranch() Then
            _pc = (Not Bankbranch Is ob)
        Else
            _pc = True
        End If
        _Bankbranch = ob
        If ob Is Nothing Then
            _bankbranchno = Nothing
        Else
            If Not _bankbranchno Is Nothing AndAlso _bankbranchno = ob.__primarykey Then
                _pc = False
            Else
                _bankbranchno = Convert.ToInt32(ob.__primarykey)
                _pc = True
            End If
        End If
        If _pc Then
            _Bankbranch = ob
            PropertyHasChanged("bankbranchno")
        End If
    End Sub
    ''' <summary>
    ''' Name of Bank Contact Person
    ''' </summary>
    <DataMember()> _
        Public Overridable Property bankcontactperson() As String
        Get
            Return _bankcontactperson
        End Get
        Set(ByVal value As String)
            Dim _pc As Boolean = False
            ' Contact names longer than 255 characters are cut to 255 and always reported as
            ' changed.
            If Not value Is Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                _pc = True
            End If
            value = PropertyModify("bankcontactperson", value)
            If value Is Nothing Then
                If Not _bankcontactperson Is Nothing Then _pc = True
            ElseIf Not value.Equals(_bankcontactperson) Then
                _pc = True
            End If
            If _pc Then
                _bankcontactperson = value
                PropertyHasChanged("bankcontactperson")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Credit from bank
    ''' </summary>
    <DataMember()> _
        Public Overridable Property bankcredit() As Integer
        Get
            Return _bankcredit
        End Get
        Set(ByVal value As Integer)
            ' Integer setters have no trimming or null case. The change test is plain inequality
            ' after PropertyModify, so setting 500 over 500 does nothing, while 500 over 0 stores
            ' and raises bankcredit.
            Dim _pc As Boolean = False
            value = PropertyModify("bankcredit", value)
            If _bankcredit <> value Then _pc = True
            If _pc Then
                _bankcredit = value
                PropertyHasChanged("bankcredit")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Possible risk code from the database
    ''' </summary>
    <DataMember()> _
        Public Overridable Property bankriskcode() As Integer
        Get
            Return _bankriskcode
        End Get
        Set(ByVal value As Integer)
            Dim _pc As Boolean = False
            ' The risk code gets no range check here; any Integer that PropertyModify returns is
            ' stored.
            value = PropertyModify("bankriskcode", value)
            If _bankriskcode <> value Then _pc = True
            If _pc Then
                _bankriskcode = value
                PropertyHasChanged("bankriskcode")
            End If
        End Set
    End Property

    <DataMember()> _
        Public Overridable Property businessformno() As System.Nullable(Of Integer)
        Get
            Return _businessformno
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            ' A 0 business-form id becomes Nothing, so clearing the link can be done by assigning
            ' either 0 or Nothing.
            If (value = 0) Then value = Nothing
            Dim _pc As Boolean = False
            value = PropertyModify("businessformno", value)
            If (value Is Nothing) Then
                If (Not _businessformno Is Nothing) Then _pc = True
            ElseIf Not (value.Equals(_businessformno)) Then
                _pc = True
            End If
            If _pc Then
                ' Checks the business-form row exists under the same conditions as the other id
                ' setters.
                If Not _ddx Is Nothing Then
                    If Not value Is Nothing AndAlso (Not _ddx._loading _
                                And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Common.C_Businessform)(value) Then _
                                    Throw New DatabaseNotFoundException(String.Format("C_BUSINESSFORM #{0} Does Not Exist In Database [Dbcrapplication]", value))
                End If
                _Businessform = Nothing
                _businessformno = value
                PropertyHasChanged("businessformno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing when there is no business-form id, and otherwise returns the cached row
    ''' after loading it or throwing, depending on __AutoLoad.
    ''' </summary>
    <Browsable(True), IgnoreDataMember(), JsonIgnore()> _
    Public Overridable ReadOnly Property Businessform() As Global.melredor.Common.C_Businessform
        Get
            If Not _businessformno.HasValue Then Return Nothing
            If _Businessform Is Nothing Then
                If __AutoLoad Then
                    loadBusinessform()
                Else
                    Throw New Exception("Attempted to access Businessform before calling loadBusinessform [C_BUSINESSFORM]")
                End If
            End If
            Return _Businessform
        End Get
    End Property

    Public ReadOnly Property businessformno_NiceID As String
        Get
            If Not businessformno.HasValue Then Return Nothing
            Return businessformno.ToString
        End Get
    End Property

    Public Function isloadedBusinessform() As Boolean
        If _Businessform Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadBusinessform()
        _Businessform = Nothing
    End Sub

    ''' <summary>
    ''' Loads the business-form row for the current id, or clears the cache when the id is empty.
    ''' </summary>
    Public Sub loadBusinessform(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim _ddx = Me._ddx
        If _ddx Is Nothing Then If __AutoLoad Then Exit Sub _
                    Else Throw New Exception("_ddx DataContext not set - loadBusinessform")
        If Not _businessformno.HasValue Then
            _Businessform = Nothing
            Exit Sub
        End If
        If Not _Businessform Is Nothing Then If Not reload Then If _Businessform Is Nothing OrElse Not (_Businessform.__primarykey <> _businessformno) Then Exit Sub
        If cached Then
            _Businessform = _ddx.LoadCached(Of Global.melredor.Common.C_Businessform)(_businessformno)
        Else
            _Businessform = _ddx.Load(Of Global.melredor.Common.C_Businessform)(_businessformno)
        End If
    End Sub

    ''' <summary>
    ''' Links a business-form object and copies its key, reporting a change unless the key matches
    ''' the stored id.
    ''' </summary>
    Public Sub setBusinessform(ByVal ob As Global.melredor.Common.C_Businessform)
        Dim _pc As Boolean
        If isloadedBusinessform() Then
            _pc = (Not Businessform Is ob)
        Else
            _pc = True
        End If
        _Businessform = ob
        If ob Is Nothing Then
            _businessformno = Nothing
        Else
            If Not _businessformno Is Nothing AndAlso _businessformno = ob.__primarykey Then
                _pc = False
            Else
                _businessformno = Convert.ToInt32(ob.__primarykey)
                _pc = True
            End If
        End If
        If _pc Then
            _Businessform = ob
            PropertyHasChanged("businessformno")
        End If
    End Sub

    <DataMember()> _
        Public Overridable Property businesstypeno() As System.Nullable(Of Integer)
        Get
            Return _businesstypeno
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            ' Business-type id: 0 becomes Nothing, and then the usual change test and existence
            ' lookup follow.
            If (value = 0) Then value = Nothing
            Dim _pc As Boolean = False
            value = PropertyModify("businesstypeno", value)
            If (value Is Nothing) Then
                If (Not _businesstypeno Is Nothing) Then _pc = True
            ElseIf Not (value.Equals(_businesstypeno)) Then
                _pc = True
            End If
            If _pc Then
                If Not _ddx Is Nothing Then
                    If Not value Is Nothing AndAlso (Not _ddx._loading _
                                And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Common.C_Businesstypes)(value) Then _
                                    Throw New DatabaseNotFoundException(String.Format("C_BUSINESSTYPES #{0} Does Not Exist In Database [Dbcrapplication]", value))
                End If
                _Businesstype = Nothing
                _businesstypeno = value
                PropertyHasChanged("businesstypeno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing when businesstypeno is empty; otherwise autoload fetches on first access and
    ''' explicit mode throws until loadBusinesstype runs.
    ''' </summary>
    <Browsable(True), IgnoreDataMember(), JsonIgnore()> _
    Public Overridable ReadOnly Property Businesstype() As Global.melredor.Common.C_Businesstypes
        Get
            If Not _businesstypeno.HasValue Then Return Nothing
            If _Businesstype Is Nothing Then
                If __AutoLoad Then
                    loadBusinesstype()
                Else
                    Throw New Exception("Attempted to access Businesstype before calling loadBusinesstype [C_BUSINESSTYPES]")
                End If
            End If
            Return _Businesstype
        End Get
    End Property

    Public ReadOnly Property businesstypeno_NiceID As String
        Get
            If Not businesstypeno.HasValue Then Return Nothing
            Return businesstypeno.ToString
        End Get
    End Property

    Public Function isloadedBusinesstype() As Boolean
        If _Businesstype Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadBusinesstype()
        _Businesstype = Nothing
    End Sub

    ''' <summary>
    ''' Fetches the business-type row by _businesstypeno, through the cache when cached is True.
    ''' </summary>
    Public Sub loadBusinesstype(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim _ddx = Me._ddx
        If _ddx Is Nothing Then If __AutoLoad Then Exit Sub _
                    Else Throw New Exception("_ddx DataContext not set - loadBusinesstype")
        If Not _businesstypeno.HasValue Then
            _Businesstype = Nothing
            Exit Sub
        End If
        If Not _Businesstype Is Nothing Then If Not reload Then If _Businesstype Is Nothing OrElse Not (_Businesstype.__primarykey <> _businesstypeno) Then Exit Sub
        If cached Then
            _Businesstype = _ddx.LoadCached(Of Global.melredor.Common.C_Businesstypes)(_businesstypeno)
        Else
            _Businesstype = _ddx.Load(Of Global.melredor.Common.C_Businesstypes)(_businesstypeno)
        End If
    End Sub

    ''' <summary>
    ''' The cached object and the id both come from ob, with no existence lookup.
    ''' </summary>
    Public Sub setBusinesstype(ByVal ob As Global.melredor.Common.C_Businesstypes)
        Dim _pc As Boolean
        If isloadedBusinesstype() Then
            _pc = (Not Businesstype Is ob)
        Else
            _pc = True
        End If
        _Businesstype = ob
        If ob Is Nothing Then
            _businesstypeno = Nothing
        Else
            If Not _businesstypeno Is Nothing AndAlso _businesstypeno = ob.__primarykey Then
                _pc = False
            Else
                _businesstypeno = Convert.ToInt32(ob.__primarykey)
                _pc = True
            End If
        End If
        If _pc Then
            _Businesstype = ob
            PropertyHasChanged("businesstypeno")
        End If
    End Sub
    ''' <summary>
    ''' CV Number from card used
    ''' </summary>
    <DataMember()> _
        Public Overridable Property creditcardccv() As String
        Get
            Return _creditcardccv
        End Get
        Set(ByVal value As String)
            Dim _pc As Boolean = False
            ' The CCV keeps at most its first three characters; "1234" is stored as "123" and
            ' raises creditcardccv even if "123" was already stored.
            If Not value Is Nothing AndAlso value.Length > 3 Then
                value = value.Substring(0, 3)
                _pc = True
            End If
            value = PropertyModify("creditcardccv", value)
            If value Is Nothing Then
                If Not _creditcardccv Is Nothing Then _pc = True
            ElseIf Not value.Equals(_creditcardccv) Then
                _pc = True
            End If
            If _pc Then
                _creditcardccv = value
                PropertyHasChanged("creditcardccv")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Credit Card Expiry Date
    ''' </summary>
    <DataMember()> _
        Public Overridable Property creditcardexpirydate() As System.Nullable(Of Date)
        Get
            Return _creditcardexpirydate
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            Dim _pc As Boolean = False
            ' Date setters have no cut or clamp step; PropertyModify's result is compared as a
            ' whole value, date and time together.
            value = PropertyModify("creditcardexpirydate", value)
            ' Nothing against a set date is a change; two Date values with the same ticks are
            ' equal and raise nothing.
            If (value Is Nothing) Then
                If (Not _creditcardexpirydate Is Nothing) Then _pc = True
            ElseIf Not (value.Equals(_creditcardexpirydate)) Then
                _pc = True
            End If
            If _pc Then
                _creditcardexpirydate = value
                PropertyHasChanged("creditcardexpirydate")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Credit Card Holder Name
    ''' </summary>
    <DataMember()> _
        Public Overridable Property creditcardholder() As String
        Get
            Return _creditcardholder
        End Get
        Set(ByVal value As String)
            Dim _pc As Boolean = False
            ' Holder names are capped at 255 characters.
            If Not value Is Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                _pc = True
            End If
            value = PropertyModify("creditcardholder", value)
            If value Is Nothing Then
                If Not _creditcardholder Is Nothing Then _pc = True
            ElseIf Not value.Equals(_creditcardholder) Then
                _pc = True
            End If
            If _pc Then
                _creditcardholder = value
                PropertyHasChanged("creditcardholder")
            End If
        End Set
    End Property

    <DataMember()> _
        Public Overridable Property creditcardnameno() As System.Nullable(Of Integer)
        Get
            Return _creditcardnameno
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            ' A 0 card-name id becomes Nothing, so no lookup runs and the link is cleared.
            If (value = 0) Then value = Nothing
            Dim _pc As Boolean = False
            value = PropertyModify("creditcardnameno", value)
            If (value Is Nothing) Then
                If (Not _creditcardnameno Is Nothing) Then _pc = True
            ElseIf Not (value.Equals(_creditcardnameno)) Then
                _pc = True
            End If
            If _pc Then
                ' Checks that C_CREDITCARDNAME holds the id, unless the context is loading or
                ' checks are off; if it is missing, the setter throws and nothing is stored.
                If Not _ddx Is Nothing Then
                    If Not value Is Nothing AndAlso (Not _ddx._loading _
                                And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Common.C_Creditcardname)(value) Then _
                                    Throw New DatabaseNotFoundException(String.Format("C_CREDITCARDNAME #{0} Does Not Exist In Database [Dbcrapplication]", value))
                End If
                _Creditcardname = Nothing
                _creditcardnameno = value
                PropertyHasChanged("creditcardnameno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing when creditcardnameno is empty, and otherwise loads the row or throws until
    ''' it is loaded.
    ''' </summary>
    <Browsable(True), IgnoreDataMember(), JsonIgnore()> _
    Public Overridable ReadOnly Property Creditcardname() As Global.melredor.Common.C_Creditcardname
        Get
            If Not _creditcardnameno.HasValue Then Return Nothing
            If _Creditcardname Is Nothing Then
                If __AutoLoad Then
                    loadCreditcardname()
                Else
                    Throw New Exception("Attempted to access Creditcardname before calling loadCreditcardname [C_CREDITCARDNAME]")
                End If
            End If
            Return _Creditcardname
        End Get
    End Property

    Public ReadOnly Property creditcardnameno_NiceID As String
        Get
            If Not creditcardnameno.HasValue Then Return Nothing
            Return creditcardnameno.ToString
        End Get
    End Property

    Public Function isloadedCreditcardname() As Boolean
        If _Creditcardname Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadCreditcardname()
        _Creditcardname = Nothing
    End Sub

    ''' <summary>
    ''' Loads C_Creditcardname by id, or clears the cache when there is no id.
    ''' </summary>
    Public Sub loadCreditcardname(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim _ddx = Me._ddx
        If _ddx Is Nothing Then If __AutoLoad Then Exit Sub _
                    Else Throw New Exception("_ddx DataContext not set - loadCreditcardname")
        If Not _creditcardnameno.HasValue Then
            _Creditcardname = Nothing
            Exit Sub
        End If
        ' A second call without reload reuses the cached row as long as its key still equals the
        ' id.
        If Not _Creditcardname Is Nothing Then If Not reload Then If _Creditcardname Is Nothing OrElse Not (_Creditcardname.__primarykey <> _creditcardnameno) Then Exit Sub
        If cached Then
            _Creditcardname = _ddx.LoadCached(Of Global.melredor.Common.C_Creditcardname)(_creditcardnameno)
        Else
            _Creditcardname = _ddx.Load(Of Global.melredor.Common.C_Creditcardname)(_creditcardnameno)
        End If
    End Sub

    ''' <summary>
    ''' Links a card-name object without any lookup and raises creditcardnameno only when the id
    ''' really changes or no row was cached.
    ''' </summary>
    Public Sub setCreditcardname(ByVal ob As Global.melredor.Common.C_Creditcardname)
        Dim _pc As Boolean
        If isloadedCreditcardname() Then
            _pc = (Not Creditcardname Is ob)
        Else
            _pc = True
        End If
        _Creditcardname = ob
        If ob Is Nothing Then
            _creditcardnameno = Nothing
        Else
            If Not _creditcardnameno Is Nothing AndAlso _creditcardnameno = ob.__primarykey Then
                _pc = False
            Else
                _creditcardnameno = Convert.ToInt32(ob.__primarykey)
                _pc = True
            End If
        End If
        If _pc Then
            _Creditcardname = ob
            PropertyHasChanged("creditcardnameno")
        End If
    End Sub
    ''' <summary>
    ''' Credit Card Number used
    ''' </summary>
    <DataMember()> _
        Public Overridable Property creditcardno() As String
        Get
            Return _creditcardno
        End Get
        Set(ByVal value As String)
            Dim _pc As Boolean = False
            ' Card numbers keep their first 20 characters.
            If Not value Is Nothing AndAlso value.Length > 20 Then
                value = value.Substring(0, 20)
                _pc = True
            End If
            value = PropertyModify("creditcardno", value)
            If value Is Nothing Then
                If Not _creditcardno Is Nothing Then _pc = True
            ElseIf Not value.Equals(_creditcardno) Then
                _pc = True
            End If
            If _pc Then
                _creditcardno = value
                PropertyHasChanged("creditcardno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Is Credit Granted
    ''' </summary>
    <DataMember()> _
        Public Overridable Property creditgranted() As Boolean
        Get
            Return _creditgranted
        End Get
        Set(ByVal value As Boolean)
            Dim _pc As Boolean = False
            ' A Boolean is compared by value, so setting True twice raises the event only once.
            value = PropertyModify("creditgranted", value)
            If _creditgranted <> value Then _pc = True
            If _pc Then
                _creditgranted = value
                PropertyHasChanged("creditgranted")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Required credit from Inspected customer
    ''' </summary>
    <DataMember()> _
        Public Overridable Property creditrequired() As Integer
        Get
            Return _creditrequired
        End Get
        Set(ByVal value As Integer)
            Dim _pc As Boolean = False
            ' The required credit has no range check.
            value = PropertyModify("creditrequired", value)
            If _creditrequired <> value Then _pc = True
            If _pc Then
                _creditrequired = value
                PropertyHasChanged("creditrequired")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date Of Last Edit
    ''' </summary>
    <DataMember()> _
        Public Overridable Property dateedit() As System.Nullable(Of Date)
        Get
            Return _dateedit
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            Dim _pc As Boolean = False
            ' dateedit is a plain value here; nothing in this class fills it in automatically on
            ' edit.
            value = PropertyModify("dateedit", value)
            If (value Is Nothing) Then
                If (Not _dateedit Is Nothing) Then _pc = True
            ElseIf Not (value.Equals(_dateedit)) Then
                _pc = True
            End If
            If _pc Then
                _dateedit = value
                PropertyHasChanged("dateedit")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date when Business started
    ''' </summary>
    <DataMember()> _
        Public Overridable Property datestarted() As System.Nullable(Of Date)
        Get
            Return _datestarted
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            Dim _pc As Boolean = False
            ' Same nullable-date rules as dateedit.
            value = PropertyModify("datestarted", value)
            If (value Is Nothing) Then
                If (Not _datestarted Is Nothing) Then _pc = True
            ElseIf Not (value.Equals(_datestarted)) Then
                _pc = True
            End If
            If _pc Then
                _datestarted = value
                PropertyHasChanged("datestarted")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Number of Dependants
    ''' </summary>
    <DataMember()> _
        Public Overridable Property dependants() As Integer
        Get
            Return _dependants
        End Get
        Set(ByVal value As Integer)
            Dim _pc As Boolean = False
            ' Integer counts are stored as given, with no lower bound, so a negative value from
            ' PropertyModify is accepted.
            value = PropertyModify("dependants", value)
            If _dependants <> value Then _pc = True
            If _pc Then
                _dependants = value
                PropertyHasChanged("dependants")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Address Of Employer
    ''' </summary>
    <DataMember()> _
        Public Overridable Property employersaddress() As String
        Get
            Return _employersaddress
        End Get
        Set(ByVal value As String)
            Dim _pc As Boolean = False
            ' Employer addresses are capped at 255 characters.
            If Not value Is Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                _pc = True
            End If
            value = PropertyModify("employersaddress", value)
            If value Is Nothing Then
                If Not _employersaddress Is Nothing Then _pc = True
            ElseIf Not value.Equals(_employersaddress) Then
                _pc = True
            End If
            If _pc Then
                _employersaddress = value
                PropertyHasChanged("employersaddress")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Highest Qualification Completed
    ''' </summary>
    <DataMember()> _
        Public Overridable Property highestqualification() As Integer
        Get
            Return _highestqualification
        End Get
        Set(ByVal value As Integer)
            Dim _pc As Boolean = False
            ' No lookup is tied to this Integer, unlike the nullable ids.
            value = PropertyModify("highestqualification", value)
            If _highestqualification <> value Then _pc = True
            If _pc Then
                _highestqualification = value
                PropertyHasChanged("highestqualification")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Landlord Contact Details
    ''' </summary>
    <DataMember()> _
        Public Overridable Property landlordcontactdetails() As String
        Get
            Return _landlordcontactdetails
        End Get
        Set(ByVal value As String)
            Dim _pc As Boolean = False
            ' Landlord contact details keep their first 150 characters.
            If Not value Is Nothing AndAlso value.Length > 150 Then
                value = value.Substring(0, 150)
                _pc = True
            End If
            value = PropertyModify("landlordcontactdetails", value)
            If value Is Nothing Then
                If Not _landlordcontactdetails Is Nothing Then _pc = True
            ElseIf Not value.Equals(_landlordcontactdetails) Then
                _pc = True
            End If
            If _pc Then
                _landlordcontactdetails = value
                PropertyHasChanged("landlordcontactdetails")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Name of Landlord
    ''' </summary>
    <DataMember()> _
        Public Overridable Property landlordname() As String
        Get
            Return _landlordname
        End Get
        Set(ByVal value As String)
            Dim _pc As Boolean = False
            ' Landlord names keep their first 50 characters.
            If Not value Is Nothing AndAlso value.Length > 50 Then
                value = value.Substring(0, 50)
                _pc = True
            End If
            value = PropertyModify("landlordname", value)
            If value Is Nothing Then
                If Not _landlordname Is Nothing Then _pc = True
            ElseIf Not value.Equals(_landlordname) Then
                _pc = True
            End If
            If _pc Then
                _landlordname = value
                PropertyHasChanged("landlordname")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Are You Married
    ''' </summary>
    <DataMember()> _
        Public Overridable Property married() As Integer
        Get
            Return _married
        End Get
        Set(ByVal value As Integer)
            Dim _pc As Boolean = False
            ' Stored as an Integer code with no range check; its meaning is left to callers.
            value = PropertyModify("married", value)
            If _married <> value Then _pc = True
            If _pc Then
                _married = value
                PropertyHasChanged("married")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Monthly Amount Of Sales
    ''' </summary>
    <DataMember()> _
        Public Overridable Property monthlysales() As Integer
        Get
            Return _monthlysales
        End Get
        Set(ByVal value As Integer)
            Dim _pc As Boolean = False
            ' Monthly sales are an Integer, so fractions can't be stored here, unlike salary.
            value = PropertyModify("monthlysales", value)
            If _monthlysales <> value Then _pc = True
            If _pc Then
                _monthlysales = value
                PropertyHasChanged("monthlysales")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Notes
    ''' </summary>
    <DataMember()> _
        Public Overridable Property nota() As String
        Get
            Return _nota
        End Get
        Set(ByVal value As String)
            Dim _pc As Boolean = False
            ' Notes keep their first 255 characters.
            If Not value Is Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                _pc = True
            End If
            value = PropertyModify("nota", value)
            If value Is Nothing Then
                If Not _nota Is Nothing Then _pc = True
            ElseIf Not value.Equals(_nota) Then
                _pc = True
            End If
            If _pc Then
                _nota = value
                PropertyHasChanged("nota")
            End If
        End Set
    End Property
    ''' <summary>
    ''' If Company apply for credit, first partners details
    ''' </summary>
    <DataMember()> _
        Public Overridable Property partner1add() As String
        Get
            Return _partner1add
        End Get
        Set(ByVal value As String)
            Dim _pc As Boolean = False
            ' The partner 1 address keeps its first 200 characters.
            If Not value Is Nothing AndAlso value.Length > 200 Then
                value = value.Substring(0, 200)
                _pc = True
            End If
            value = PropertyModify("partner1add", value)
            If value Is Nothing Then
                If Not _partner1add Is Nothing Then _pc = True
            ElseIf Not value.Equals(_partner1add) Then
                _pc = True
            End If
            If _pc Then
                _partner1add = value
                PropertyHasChanged("partner1add")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Partners ID Number
    ''' </summary>
    <DataMember()> _
        Public Overridable Property partner1id() As String
        Get
            Return _partner1id
        End Get
        Set(ByVal value As String)
            Dim _pc As Boolean = False
            ' The partner 1 id keeps its first 14 characters; it is text, so leading zeros
            ' survive.
            If Not value Is Nothing AndAlso value.Length > 14 Then
                value = value.Substring(0, 14)
                _pc = True
            End If
            value = PropertyModify("partner1id", value)
            If value Is Nothing Then
                If Not _partner1id Is Nothing Then _pc = True
            ElseIf Not value.Equals(_partner1id) Then
                _pc = True
            End If
            If _pc Then
                _partner1id = value
                PropertyHasChanged("partner1id")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Partner Name
    ''' </summary>
    <DataMember()> _
        Public Overridable Property partner1name() As String
        Get
            Return _partner1name
        End Get
        Set(ByVal value As String)
            Dim _pc As Boolean = False
            ' The partner 1 name keeps its first 40 characters.
            If Not value Is Nothing AndAlso value.Length > 40 Then
                value = value.Substring(0, 40)
                _pc = True
            End If
            value = PropertyModify("partner1name", value)
            If value Is Nothing Then
                If Not _partner1name Is Nothing Then _pc = True
            ElseIf Not value.Equals(_partner1name) Then
                _pc = True
            End If
            If _pc Then
                _partner1name = value
                PropertyHasChanged("partner1name")
            End If
        End Set
    End Property
    ''' <summary>
    ''' If Company apply for credit, second partner's details
    ''' </summary>
    <DataMember()> _
        Public Overridable Property partner2add() As String
        Get
            Return _partner2add
        End Get
        Set(ByVal value As String)
            Dim _pc As Boolean = False
            ' The partner 2 address follows partner 1's 200-character cap.
            If Not value Is Nothing AndAlso value.Length > 200 Then
                value = value.Substring(0, 200)
                _pc = True
            End If
            value = PropertyModify("partner2add", value)
            If value Is Nothing Then
                If Not _partner2add Is Nothing Then _pc = True
            ElseIf Not value.Equals(_partner2add) Then
                _pc = True
            End If
            If _pc Then
                _partner2add = value
                PropertyHasChanged("partner2add")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Partners ID Number
    ''' </summary>
    <DataMember()> _
        Public Overridable Property partner2id() As String
        Get
            Return _partner2id
        End Get
        Set(ByVal value As String)
            Dim _pc As Boolean = False
            ' The partner 2 id is capped at 14 characters, like partner 1's.
            If Not value Is Nothing AndAlso value.Length > 14 Then
                value = value.Substring(0, 14)
                _pc = True
            End If
            value = PropertyModify("partner2id", value)
            If value Is Nothing Then
                If Not _partner2id Is Nothing Then _pc = True
            ElseIf Not value.Equals(_partner2id) Then
                _pc = True
            End If
            If _pc Then
                _partner2id = value
                PropertyHasChanged("partner2id")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Partners Name
    ''' </summary>
    <DataMember()> _
        Public Overridable Property partner2name() As String
        Get
            Return _partner2name
        End Get
        Set(ByVal value As String)
            Dim _pc As Boolean = False
            ' The partner 2 name is capped at 40 characters.
            If Not value Is Nothing AndAlso value.Length > 40 Then
                value = value.Substring(0, 40)
                _pc = True
            End If
            value = PropertyModify("partner2name", value)
            If value Is Nothing Then
                If Not _partner2name Is Nothing Then _pc = True
            ElseIf Not value.Equals(_partner2name) Then
                _pc = True
            End If
            If _pc Then
                _partner2name = value
                PropertyHasChanged("partner2name")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Third partner address
    ''' </summary>
    <DataMember()> _
        Public Overridable Property partner3add() As String
        Get
            Return _partner3add
        End Get
        Set(ByVal value As String)
            Dim _pc As Boolean = False
            ' The partner 3 address is capped at 200 characters.
            If Not value Is Nothing AndAlso value.Length > 200 Then
                value = value.Substring(0, 200)
                _pc = True
            End If
            value = PropertyModify("partner3add", value)
            If value Is Nothing Then
                If Not _partner3add Is Nothing Then _pc = True
            ElseIf Not value.Equals(_partner3add) Then
                _pc = True
            End If
            If _pc Then
                _partner3add = value
                PropertyHasChanged("partner3add")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Partners ID number
    ''' </summary>
    <DataMember()> _
        Public Overridable Property partner3id() As String
        Get
            Return _partner3id
        End Get
        Set(ByVal value As String)
            Dim _pc As Boolean = False
            ' The partner 3 id is capped at 14 characters.
            If Not value Is Nothing AndAlso value.Length > 14 Then
                value = value.Substring(0, 14)
                _pc = True
            End If
            value = PropertyModify("partner3id", value)
            If value Is Nothing Then
                If Not _partner3id Is Nothing Then _pc = True
            ElseIf Not value.Equals(_partner3id) Then
                _pc = True
            End If
            If _pc Then
                _partner3id = value
                PropertyHasChanged("partner3id")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Partners Name
    ''' </summary>
    <DataMember()> _
        Public Overridable Property partner3name() As String
        Get
            Return _partner3name
        End Get
        Set(ByVal value As String)
            Dim _pc As Boolean = False
            ' The partner 3 name is capped at 40 characters.
            If Not value Is Nothing AndAlso value.Length > 40 Then
                value = value.Substring(0, 40)
                _pc = True
            End If
            value = PropertyModify("partner3name", value)
            If value Is Nothing Then
                If Not _partner3name Is Nothing Then _pc = True
            ElseIf Not value.Equals(_partner3name) Then
                _pc = True
            End If
            If _pc Then
                _partner3name = value
                PropertyHasChanged("partner3name")
            End If
        End Set
    End Property
    ''' <summary>
    ''' If Premises Is Owned
    ''' </summary>
    <DataMember()> _
        Public Overridable Property premisesowned() As Integer
        Get
            Return _premisesowned
        End Get
        Set(ByVal value As Integer)
            Dim _pc As Boolean = False
            ' An Integer code with the plain inequality test and no range check.
            value = PropertyModify("premisesowned", value)
            If _premisesowned <> value Then _pc = True
            If _pc Then
                _premisesowned = value
                PropertyHasChanged("premisesowned")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Highest Qualification
    ''' </summary>
    <DataMember()> _
        Public Overridable Property qualificationno() As Integer
        Get
            Return _qualificationno
        End Get
        Set(ByVal value As Integer)
            Dim _pc As Boolean = False
            ' A plain Integer with no lookup, even though the name ends in "no".
            value = PropertyModify("qualificationno", value)
            If _qualificationno <> value Then _pc = True
            If _pc Then
                _qualificationno = value
                PropertyHasChanged("qualificationno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Salary monthly
    ''' </summary>
    <DataMember()> _
        Public Overridable Property salary() As Decimal
        Get
            Return _salary
        End Get
        Set(ByVal value As Decimal)
            Dim _pc As Boolean = False
            ' Values above the precision-11, scale-2 maximum are lowered to that maximum, except
            ' while an attached context is loading. With no context the clamp always applies, so
            ' an over-large salary stores the maximum.
            If value > MaxValuePrecisionScale(11, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then _
                    value = MaxValuePrecisionScale(11, 2)
            End If
            ' The mirror rule for the minimum, with the same loading exception.
            If value < MinValuePrecisionScale(11, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then _
                    value = MinValuePrecisionScale(11, 2)
            End If
            ' Clamping comes first, so a value returned by PropertyModify is stored without being
            ' clamped again.
            value = PropertyModify("salary", value)
            ' Decimal inequality ignores trailing zeros, so 100.0 over 100 raises nothing.
            If _salary <> value Then _pc = True
            If _pc Then
                _salary = value
                PropertyHasChanged("salary")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Spouse's ID Number
    ''' </summary>
    <DataMember()> _
        Public Overridable Property spouseid() As String
        Get
            Return _spouseid
        End Get
        Set(ByVal value As String)
            Dim _pc As Boolean = False
            ' The spouse id keeps its first 14 characters.
            If Not value Is Nothing AndAlso value.Length > 14 Then
                value = value.Substring(0, 14)
                _pc = True
            End If
            value = PropertyModify("spouseid", value)
            If value Is Nothing Then
                If Not _spouseid Is Nothing Then _pc = True
            ElseIf Not value.Equals(_spouseid) Then
                _pc = True
            End If
            If _pc Then
                _spouseid = value
                PropertyHasChanged("spouseid")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Spouse's Name
    ''' </summary>
    <DataMember()> _
        Public Overridable Property spousename() As String
        Get
            Return _spousename
        End Get
        Set(ByVal value As String)
            Dim _pc As Boolean = False
            ' The spouse name keeps its first 50 characters.
            If Not value Is Nothing AndAlso value.Length > 50 Then
                value = value.Substring(0, 50)
                _pc = True
            End If
            value = PropertyModify("spousename", value)
            If value Is Nothing Then
                If Not _spousename Is Nothing Then _pc = True
            ElseIf Not value.Equals(_spousename) Then
                _pc = True
            End If
            If _pc Then
                _spousename = value
                PropertyHasChanged("spousename")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Spouses Work Phone Number
    ''' </summary>
    <DataMember()> _
        Public Overridable Property spouseworkphone() As String
        Get
            Return _spouseworkphone
        End Get
        Set(ByVal value As String)
            Dim _pc As Boolean = False
            ' The spouse work phone keeps its first 30 characters.
            If Not value Is Nothing AndAlso value.Length > 30 Then
                value = value.Substring(0, 30)
                _pc = True
            End If
            value = PropertyModify("spouseworkphone", value)
            If value Is Nothing Then
                If Not _spouseworkphone Is Nothing Then _pc = True
            ElseIf Not value.Equals(_spouseworkphone) Then
                _pc = True
            End If
            If _pc Then
                _spouseworkphone = value
                PropertyHasChanged("spouseworkphone")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Is Statements Available
    ''' </summary>
    <DataMember()> _
        Public Overridable Property statements() As Boolean
        Get
            Return _statements
        End Get
        Set(ByVal value As Boolean)
            Dim _pc As Boolean = False
            ' A Boolean compared by value.
            value = PropertyModify("statements", value)
            If _statements <> value Then _pc = True
            If _pc Then
                _statements = value
                PropertyHasChanged("statements")
            End If
        End Set
    End Property
    ''' <summary>
    ''' 1st trade reference account number
    ''' </summary>
    <DataMember()> _
        Public Overridable Property trade1accountno() As String
        Get
            Return _trade1accountno
        End Get
        Set(ByVal value As String)
            Dim _pc As Boolean = False
            ' Trade 1 account numbers keep their first 30 characters.
            If Not value Is Nothing AndAlso value.Length > 30 Then
                value = value.Substring(0, 30)
                _pc = True
            End If
            value = PropertyModify("trade1accountno", value)
            If value Is Nothing Then
                If Not _trade1accountno Is Nothing Then _pc = True
            ElseIf Not value.Equals(_trade1accountno) Then
                _pc = True
            End If
            If _pc Then
                _trade1accountno = value
                PropertyHasChanged("trade1accountno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' 1st credit limit
    ''' </summary>
    <DataMember()> _
        Public Overridable Property trade1crlimit() As String
        Get
            Return _trade1crlimit
        End Get
        Set(ByVal value As String)
            Dim _pc As Boolean = False
            ' The credit limit is text capped at 15 characters, so it is compared as text: "1000"
            ' and "1000.00" count as different values.
            If Not value Is Nothing AndAlso value.Length > 15 Then
                value = value.Substring(0, 15)
                _pc = True
            End If
            value = PropertyModify("trade1crlimit", value)
            If value Is Nothing Then
                If Not _trade1crlimit Is Nothing Then _pc = True
            ElseIf Not value.Equals(_trade1crlimit) Then
                _pc = True
            End If
            If _pc Then
                _trade1crlimit = value
                PropertyHasChanged("trade1crlimit")
            End If
        End Set
    End Property
    ''' <summary>
    ''' 1st trade payment performance point
    ''' </summary>
    <DataMember()> _
        Public Overridable Property trade1points() As Integer
        Get
            Return _trade1points
        End Get
        Set(ByVal value As Integer)
            Dim _pc As Boolean = False
            ' Points are a plain Integer, with the change test only.
            value = PropertyModify("trade1points", value)
            If _trade1points <> value Then _pc = True
            If _pc Then
                _trade1points = value
                PropertyHasChanged("trade1points")
            End If
        End Set
    End Property
    ''' <summary>
    ''' 1st trade contact person
    ''' </summary>
    <DataMember()> _
        Public Overridable Property trade1ref() As String
        Get
            Return _trade1ref
        End Get
        Set(ByVal value As String)
            Dim _pc As Boolean = False
            ' The trade 1 contact keeps its first 60 characters.
            If Not value Is Nothing AndAlso value.Length > 60 Then
                value = value.Substring(0, 60)
                _pc = True
            End If
            value = PropertyModify("trade1ref", value)
            If value Is Nothing Then
                If Not _trade1ref Is Nothing Then _pc = True
            ElseIf Not value.Equals(_trade1ref) Then
                _pc = True
            End If
            If _pc Then
                _trade1ref = value
                PropertyHasChanged("trade1ref")
            End If
        End Set
    End Property
    ''' <summary>
    ''' 1st trade contact telephone number
    ''' </summary>
    <DataMember()> _
        Public Overridable Property trade1tel() As String
        Get
            Return _trade1tel
        End Get
        Set(ByVal value As String)
            Dim _pc As Boolean = False
            ' The trade 1 telephone keeps its first 40 characters.
            If Not value Is Nothing AndAlso value.Length > 40 Then
                value = value.Substring(0, 40)
                _pc = True
            End If
            value = PropertyModify("trade1tel", value)
            If value Is Nothing Then
                If Not _trade1tel Is Nothing Then _pc = True
            ElseIf Not value.Equals(_trade1tel) Then
                _pc = True
            End If
            If _pc Then
                _trade1tel = value
                PropertyHasChanged("trade1tel")
            End If
        End Set
    End Property
    ''' <summary>
    ''' 2nd trade reference account number
    ''' </summary>
    <DataMember()> _
        Public Overridable Property trade2accountno() As String
        Get
            Return _trade2accountno
        End Get
        Set(ByVal value As String)
            Dim _pc As Boolean = False
            ' Trade 2 account numbers are capped at 30 characters.
            If Not value Is Nothing AndAlso value.Length > 30 Then
                value = value.Substring(0, 30)
                _pc = True
            End If
            value = PropertyModify("trade2accountno", value)
            If value Is Nothing Then
                If Not _trade2accountno Is Nothing Then _pc = True
            ElseIf Not value.Equals(_trade2accountno) Then
                _pc = True
            End If
            If _pc Then
                _trade2accountno = value
                PropertyHasChanged("trade2accountno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' 2nd credit limit
    ''' </summary>
    <DataMember()> _
        Public Overridable Property trade2crlimit() As String
        Get
            Return _trade2crlimit
        End Get
        Set(ByVal value As String)
            Dim _pc As Boolean = False
            ' The trade 2 credit limit is text capped at 15 characters.
            If Not value Is Nothing AndAlso value.Length > 15 Then
                value = value.Substring(0, 15)
                _pc = True
            End If
            value = PropertyModify("trade2crlimit", value)
            If value Is Nothing Then
                If Not _trade2crlimit Is Nothing Then _pc = True
            ElseIf Not value.Equals(_trade2crlimit) Then
                _pc = True
            End If
            If _pc Then
                _trade2crlimit = value
                PropertyHasChanged("trade2crlimit")
            End If
        End Set
    End Property
    ''' <summary>
    ''' 2nd trade payment performance point
    ''' </summary>
    <DataMember()> _
        Public Overridable Property trade2points() As Integer
        Get
            Return _trade2points
        End Get
        Set(ByVal value As Integer)
            Dim _pc As Boolean = False
            ' Trade 2 points use the Integer inequality test.
            value = PropertyModify("trade2points", value)
            If _trade2points <> value Then _pc = True
            If _pc Then
                _trade2points = value
                PropertyHasChanged("trade2points")
            End If
        End Set
    End Property
    ''' <summary>
    ''' 2nd trade contact person
    ''' </summary>
    <DataMember()> _
        Public Overridable Property trade2ref() As String
        Get
            Return _trade2ref
        End Get
        Set(ByVal value As String)
            Dim _pc As Boolean = False
            ' The trade 2 contact is capped at 60 characters.
            If Not value Is Nothing AndAlso value.Length > 60 Then
                value = value.Substring(0, 60)
                _pc = True
            End If
            value = PropertyModify("trade2ref", value)
            If value Is Nothing Then
                If Not _trade2ref Is Nothing Then _pc = True
            ElseIf Not value.Equals(_trade2ref) Then
                _pc = True
            End If
            If _pc Then
                _trade2ref = value
                PropertyHasChanged("trade2ref")
            End If
        End Set
    End Property
    ''' <summary>
    ''' 2nd trade contact telephone number
    ''' </summary>
    <DataMember()> _
        Public Overridable Property trade2tel() As String
        Get
            Return _trade2tel
        End Get
        Set(ByVal value As String)
            Dim _pc As Boolean = False
            ' The trade 2 telephone is capped at 40 characters.
            If Not value Is Nothing AndAlso value.Length > 40 Then
                value = value.Substring(0, 40)
                _pc = True
            End If
            value = PropertyModify("trade2tel", value)
            If value Is Nothing Then
                If Not _trade2tel Is Nothing Then _pc = True
            ElseIf Not value.Equals(_trade2tel) Then
                _pc = True
            End If
            If _pc Then
                _trade2tel = value
                PropertyHasChanged("trade2tel")
            End If
        End Set
    End Property
    ''' <summary>
    ''' 3rd trade reference account number
    ''' </summary>
    <DataMember()> _
        Public Overridable Property trade3accountno() As String
        Get
            Return _trade3accountno
        End Get
        Set(ByVal value As String)
            Dim _pc As Boolean = False
            ' Trade 3 account numbers are capped at 30 characters.
            If Not value Is Nothing AndAlso value.Length > 30 Then
                value = value.Substring(0, 30)
                _pc = True
            End If
            value = PropertyModify("trade3accountno", value)
            If value Is Nothing Then
                If Not _trade3accountno Is Nothing Then _pc = True
            ElseIf Not value.Equals(_trade3accountno) Then
                _pc = True
            End If
            If _pc Then
                _trade3accountno = value
                PropertyHasChanged("trade3accountno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' 3rd credit limit
    ''' </summary>
    <DataMember()> _
        Public Overridable Property trade3crlimit() As String
        Get
            Return _trade3crlimit
        End Get
        Set(ByVal value As String)
            Dim _pc As Boolean = False
            ' The trade 3 credit limit is text capped at 15 characters.
            If Not value Is Nothing AndAlso value.Length > 15 Then
                value = value.Substring(0, 15)
                _pc = True
            End If
            value = PropertyModify("trade3crlimit", value)
            If value Is Nothing Then
                If Not _trade3crlimit Is Nothing Then _pc = True
            ElseIf Not value.Equals(_trade3crlimit) Then
                _pc = True
            End If
            If _pc Then
                _trade3crlimit = value
                PropertyHasChanged("trade3crlimit")
            End If
        End Set
    End Property
    ''' <summary>
    ''' 3rd trade payment performance point
    ''' </summary>
    <DataMember()> _
        Public Overridable Property trade3points() As Integer
        Get
            Return _trade3points
        End Get
        Set(ByVal value As Integer)
            Dim _pc As Boolean = False
            ' Trade 3 points use the Integer inequality test.
            value = PropertyModify("trade3points", value)
            If _trade3points <> value Then _pc = True
            If _pc Then
                _trade3points = value
                PropertyHasChanged("trade3points")
            End If
        End Set
    End Property
    ''' <summary>
    ''' 3rd trade contact person
    ''' </summary>
    <DataMember()> _
        Public Overridable Property trade3ref() As String
        Get
            Return _trade3ref
        End Get
        Set(ByVal value As String)
            Dim _pc As Boolean = False
            ' The trade 3 contact is capped at 60 characters.
            If Not value Is Nothing AndAlso value.Length > 60 Then
                value = value.Substring(0, 60)
                _pc = True
            End If
            value = PropertyModify("trade3ref", value)
            If value Is Nothing Then
                If Not _trade3ref Is Nothing Then _pc = True
            ElseIf Not value.Equals(_trade3ref) Then
                _pc = True
            End If
            If _pc Then
                _trade3ref = value
                PropertyHasChanged("trade3ref")
            End If
        End Set
    End Property
    ''' <summary>
    ''' 3rd trade contact telephone number
    ''' </summary>
    <DataMember()> _
        Public Overridable Property trade3tel() As String
        Get
            Return _trade3tel
        End Get
        Set(ByVal value As String)
            Dim _pc As Boolean = False
            ' The trade 3 telephone is capped at 40 characters.
            If Not value Is Nothing AndAlso value.Length > 40 Then
                value = value.Substring(0, 40)
                _pc = True
            End If
            value = PropertyModify("trade3tel", value)
            If value Is Nothing Then
                If Not _trade3tel Is Nothing Then _pc = True
            ElseIf Not value.Equals(_trade3tel) Then
                _pc = True
            End If
            If _pc Then
                _trade3tel = value
                PropertyHasChanged("trade3tel")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Record Last Updated
    ''' </summary>
    <DataMember()> _
        Public Overridable Property edit_date() As System.Nullable(Of Date)
        Get
            Return _edit_date
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            Dim _pc As Boolean = False
            ' Same nullable-date rules as dateedit; the two fields are independent.
            value = PropertyModify("edit_date", value)
            If (value Is Nothing) Then
                If (Not _edit_date Is Nothing) Then _pc = True
            ElseIf Not (value.Equals(_edit_date)) Then
                _pc = True
            End If
            If _pc Then
                _edit_date = value
                PropertyHasChanged("edit_date")
            End If
        End Set
    End Property

    <DataMember()> _
        Public Overridable Property edit_userno() As System.Nullable(Of Integer)
        Get
            Return _edit_userno
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            ' A 0 user id becomes Nothing, clearing the editing user.
            If (value = 0) Then value = Nothing
            Dim _pc As Boolean = False
            value = PropertyModify("edit_userno", value)
            If (value Is Nothing) Then
                If (Not _edit_userno Is Nothing) Then _pc = True
            ElseIf Not (value.Equals(_edit_userno)) Then
                _pc = True
            End If
            If _pc Then
                ' Checks the EMPLOYEES row exists before storing, under the usual conditions; a
                ' missing row throws and the old user id stays.
                If Not _ddx Is Nothing Then
                    If Not value Is Nothing AndAlso (Not _ddx._loading _
                                And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Employee.Employees)(value) Then _
                                    Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Dbcrapplication]", value))
                End If
                _Edit_User = Nothing
                _edit_userno = value
                PropertyHasChanged("edit_userno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing when edit_userno is empty; otherwise it returns the cached employee, loading
    ''' it first with __AutoLoad on and throwing without it.
    ''' </summary>
    <Browsable(True), IgnoreDataMember(), JsonIgnore()> _
    Public Overridable ReadOnly Property Edit_User() As Global.melredor.Employee.Employees
        Get
            If Not _edit_userno.HasValue Then Return Nothing
            If _Edit_User Is Nothing Then
                If __AutoLoad Then
                    loadEdit_User()
                Else
                    Throw New Exception("Attempted to access Edit_User before calling loadEdit_User [EMPLOYEES]")
                End If
            End If
            Return _Edit_User
        End Get
    End Property

    Public ReadOnly Property edit_userno_NiceID As String
        Get
            If Not edit_userno.HasValue Then Return Nothing
            Return edit_userno.ToString
        End Get
    End Property

    Public Function isloadedEdit_User() As Boolean
        If _Edit_User Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadEdit_User()
        _Edit_User = Nothing
    End Sub

    ''' <summary>
    ''' Loads the employee by _edit_userno through LoadCached or Load, following the same early-exit
    ''' rules as the other loaders.
    ''' </summary>
    Public Sub loadEdit_User(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim _ddx = Me._ddx
        If _ddx Is Nothing Then If __AutoLoad Then Exit Sub _
                    Else Throw New Exception("_ddx DataContext not set - loadEdit_User")
        If Not _edit_userno.HasValue Then
            _Edit_User = Nothing
            Exit Sub
        End If
        ' The cached employee is kept while its key equals _edit_userno and reload is False.
        If Not _Edit_User Is Nothing Then If Not reload Then If _Edit_User Is Nothing OrElse Not (_Edit_User.__primarykey <> _edit_userno) Then Exit Sub
        If cached Then
            _Edit_User = _ddx.LoadCached(Of Global.melredor.Employee.Employees)(_edit_userno)
        Else
            _Edit_User = _ddx.Load(Of Global.melredor.Employee.Employees)(_edit_userno)
        End If
    End Sub

    ''' <summary>
    ''' Links an employee object and copies its key into edit_userno. The event is named
    ''' edit_userno, while the column key used by the dictionaries and reader is "edit_user".
    ''' </summary>
    Public Sub setEdit_User(ByVal ob As Global.melredor.Employee.Employees)
        Dim _pc As Boolean
        If isloadedEdit_User() Then
            _pc = (Not Edit_User Is ob)
        Else
            _pc = True
        End If
        _Edit_User = ob
        If ob Is Nothing Then
            _edit_userno = Nothing
        Else
            If Not _edit_userno Is Nothing AndAlso _edit_userno = ob.__primarykey Then
                _pc = False
            Else
                _edit_userno = Convert.ToInt32(ob.__primarykey)
                _pc = True
            End If
        End If
        If _pc Then
            _Edit_User = ob
            PropertyHasChanged("edit_userno")
        End If
    End Sub
    ''' <summary>
    ''' Number of years at the premises
    ''' </summary>
    <DataMember()> _
        Public Overridable Property yearsatpremises() As Integer
        Get
            Return _yearsatpremises
        End Get
        Set(ByVal value As Integer)
            Dim _pc As Boolean = False
            ' Years at the premises is a plain Integer.
            value = PropertyModify("yearsatpremises", value)
            If _yearsatpremises <> value Then _pc = True
            If _pc Then
                _yearsatpremises = value
                PropertyHasChanged("yearsatpremises")
            End If
        End Set
    End Property

    <DataMember()> _
        Public Overridable Property employerno() As System.Nullable(Of Integer)
        Get
            Return _employerno
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            ' A 0 employer id becomes Nothing.
            If (value = 0) Then value = Nothing
            Dim _pc As Boolean = False
            value = PropertyModify("employerno", value)
            If (value Is Nothing) Then
                If (Not _employerno Is Nothing) Then _pc = True
            ElseIf Not (value.Equals(_employerno)) Then
                _pc = True
            End If
            If _pc Then
                ' Checks DB_EMPLOYER for the id; a missing row throws before _Employer or
                ' _employerno is touched.
                If Not _ddx Is Nothing Then
                    If Not value Is Nothing AndAlso (Not _ddx._loading _
                                And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Customer.Db_Employer)(value) Then _
                                    Throw New DatabaseNotFoundException(String.Format("DB_EMPLOYER #{0} Does Not Exist In Database [Dbcrapplication]", value))
                End If
                _Employer = Nothing
                _employerno = value
                PropertyHasChanged("employerno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The attributes are in a different order than on the other navigation properties, but they
    ''' have the same effect: visible in property grids and left out of both serializers.
    ''' </summary>
    <IgnoreDataMember(), JsonIgnore(), Browsable(True)> _
    Public Overridable ReadOnly Property Employer() As Global.melredor.Customer.Db_Employer
        Get
            If Not _employerno.HasValue Then Return Nothing
            If _Employer Is Nothing Then
                If __AutoLoad Then
                    loadEmployer()
                Else
                    Throw New Exception("Attempted to access Employer before calling loadEmployer [DB_EMPLOYER]")
                End If
            End If
            Return _Employer
        End Get
    End Property

    Public ReadOnly Property employerno_NiceID As String
        Get
            If Not employerno.HasValue Then Return Nothing
            Return employerno.ToString
        End Get
    End Property

    Public Function isloadedEmployer() As Boolean
        If _Employer Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadEmployer()
        _Employer = Nothing
    End Sub

    ''' <summary>
    ''' Loads DB_EMPLOYER by _employerno, or clears the cache when the id is empty.
    ''' </summary>
    Public Sub loadEmployer(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim _ddx = Me._ddx
        If _ddx Is Nothing Then If __AutoLoad Then Exit Sub _
                    Else Throw New Exception("_ddx DataContext not set - loadEmployer")
        If Not _employerno.HasValue Then
            _Employer = Nothing
            Exit Sub
        End If
        ' The cached employer is reused only while its key equals _employerno.
        If Not _Employer Is Nothing Then If Not reload Then If _Employer Is Nothing OrElse Not (_Employer.__primarykey <> _employerno) Then Exit Sub
        If cached Then
            _Employer = _ddx.LoadCached(Of Global.melredor.Customer.Db_Employer)(_employerno)
        Else
            _Employer = _ddx.Load(Of Global.melredor.Customer.Db_Employer)(_employerno)
        End If
    End Sub

    ''' <summary>
    ''' Links an employer object and copies its key, raising employerno unless the key was already
    ''' stored.
    ''' </summary>
    Public Sub setEmployer(ByVal ob As Global.melredor.Customer.Db_Employer)
        Dim _pc As Boolean
        If isloadedEmployer() Then
            _pc = (Not Employer Is ob)
        Else
            _pc = True
        End If
        _Employer = ob
        If ob Is Nothing Then
            _employerno = Nothing
        Else
            If Not _employerno Is Nothing AndAlso _employerno = ob.__primarykey Then
                _pc = False
            Else
                _employerno = Convert.ToInt32(ob.__primarykey)
                _pc = True
            End If
        End If
        If _pc Then
            _Employer = ob
            PropertyHasChanged("employerno")
        End If
    End Sub

    <DataMember()> _
        Public Overridable Property employer_salary_paydate() As System.Nullable(Of Date)
        Get
            Return _employer_salary_paydate
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            Dim _pc As Boolean = False
            ' The pay date follows the nullable-date rules.
            value = PropertyModify("employer_salary_paydate", value)
            If (value Is Nothing) Then
                If (Not _employer_salary_paydate Is Nothing) Then _pc = True
            ElseIf Not (value.Equals(_employer_salary_paydate)) Then
                _pc = True
            End If
            If _pc Then
                _employer_salary_paydate = value
                PropertyHasChanged("employer_salary_paydate")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Employers Salary Pay Day
    ''' </summary>
    <DataMember()> _
        Public Overridable Property employer_salary_payday() As Integer
        Get
            Return _employer_salary_payday
        End Get
        Set(ByVal value As Integer)
            Dim _pc As Boolean = False
            ' The pay day is stored as any Integer; no range check limits it.
            value = PropertyModify("employer_salary_payday", value)
            If _employer_salary_payday <> value Then _pc = True
            If _pc Then
                _employer_salary_payday = value
                PropertyHasChanged("employer_salary_payday")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Forman Name
    ''' </summary>
    <DataMember()> _
        Public Overridable Property employer_foreman_name() As String
        Get
            Return _employer_foreman_name
        End Get
        Set(ByVal value As String)
            Dim _pc As Boolean = False
            ' Foreman names keep their first 255 characters.
            If Not value Is Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                _pc = True
            End If
            value = PropertyModify("employer_foreman_name", value)
            If value Is Nothing Then
                If Not _employer_foreman_name Is Nothing Then _pc = True
            ElseIf Not value.Equals(_employer_foreman_name) Then
                _pc = True
            End If
            If _pc Then
                _employer_foreman_name = value
                PropertyHasChanged("employer_foreman_name")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Foreman Telephone Contact Number
    ''' </summary>
    <DataMember()> _
        Public Overridable Property employer_foreman_telno() As String
        Get
            Return _employer_foreman_telno
        End Get
        Set(ByVal value As String)
            Dim _pc As Boolean = False
            ' The foreman phone keeps its first 255 characters.
            If Not value Is Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                _pc = True
            End If
            value = PropertyModify("employer_foreman_telno", value)
            If value Is Nothing Then
                If Not _employer_foreman_telno Is Nothing Then _pc = True
            ElseIf Not value.Equals(_employer_foreman_telno) Then
                _pc = True
            End If
            If _pc Then
                _employer_foreman_telno = value
                PropertyHasChanged("employer_foreman_telno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Employers department
    ''' </summary>
    <DataMember()> _
        Public Overridable Property employer_department() As String
        Get
            Return _employer_department
        End Get
        Set(ByVal value As String)
            Dim _pc As Boolean = False
            ' The department keeps its first 255 characters.
            If Not value Is Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                _pc = True
            End If
            value = PropertyModify("employer_department", value)
            If value Is Nothing Then
                If Not _employer_department Is Nothing Then _pc = True
            ElseIf Not value.Equals(_employer_department) Then
                _pc = True
            End If
            If _pc Then
                _employer_department = value
                PropertyHasChanged("employer_department")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Builds a new name-to-type map on every call for _SanitizeDictionary. It holds 77 entries:
    ''' the 68 column keys plus a capitalized key for each of the nine links. Keys such as "bank"
    ''' and "Bank" stay separate because the default string comparer is case-sensitive, and both are
    ''' typed Nullable(Of Integer).
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' 68 is only the starting capacity; the dictionary grows to hold all 77 entries.
        Dim fields As New Dictionary(Of String, Type)(68)
        ' Each link appears under its column key, and its navigation name maps to the same integer
        ' type rather than to the related class.
        fields("custno") = GetType(System.Nullable(Of Integer))
        fields("Cust") = GetType(System.Nullable(Of Integer))
        fields("auditorsname") = GetType(String)
        ' The column key is "bank" although the property is bankno; the same naming is used by
        ' _FromDictionary, _ToDictionary and _FromSQLReader.
        fields("bank") = GetType(System.Nullable(Of Integer))
        fields("Bank") = GetType(System.Nullable(Of Integer))
        fields("bankacc") = GetType(String)
        fields("bankaccounttype") = GetType(System.Nullable(Of Integer))
        fields("Bankaccounttype") = GetType(System.Nullable(Of Integer))
        fields("bankbranchno") = GetType(System.Nullable(Of Integer))
        fields("Bankbranch") = GetType(System.Nullable(Of Integer))
        fields("bankcontactperson") = GetType(String)
        fields("bankcredit") = GetType(Integer)
        fields("bankriskcode") = GetType(Integer)
        fields("businessform") = GetType(System.Nullable(Of Integer))
        fields("Businessform") = GetType(System.Nullable(Of Integer))
        fields("businesstype") = GetType(System.Nullable(Of Integer))
        fields("Businesstype") = GetType(System.Nullable(Of Integer))
        fields("creditcardccv") = GetType(String)
        fields("creditcardexpirydate") = GetType(System.Nullable(Of Date))
        fields("creditcardholder") = GetType(String)
        fields("creditcardname") = GetType(System.Nullable(Of Integer))
        fields("Creditcardname") = GetType(System.Nullable(Of Integer))
        fields("creditcardno") = GetType(String)
        fields("creditgranted") = GetType(Boolean)
        fields("creditrequired") = GetType(Integer)
        fields("dateedit") = GetType(System.Nullable(Of Date))
        fields("datestarted") = GetType(System.Nullable(Of Date))
        fields("dependants") = GetType(Integer)
        fields("employersaddress") = GetType(String)
        fields("highestqualification") = GetType(Integer)
        fields("landlordcontactdetails") = GetType(String)
        fields("landlordname") = GetType(String)
        fields("married") = GetType(Integer)
        fields("monthlysales") = GetType(Integer)
        fields("nota") = GetType(String)
        fields("partner1add") = GetType(String)
        fields("partner1id") = GetType(String)
        fields("partner1name") = GetType(String)
        fields("partner2add") = GetType(String)
        fields("partner2id") = GetType(String)
        fields("partner2name") = GetType(String)
        fields("partner3add") = GetType(String)
        fields("partner3id") = GetType(String)
        fields("partner3name") = GetType(String)
        fields("premisesowned") = GetType(Integer)
        fields("qualificationno") = GetType(Integer)
        fields("salary") = GetType(Decimal)
        fields("spouseid") = GetType(String)
        fields("spousename") = GetType(String)
        fields("spouseworkphone") = GetType(String)
        fields("statements") = GetType(Boolean)
        fields("trade1accountno") = GetType(String)
        fields("trade1crlimit") = GetType(String)
        fields("trade1points") = GetType(Integer)
        fields("trade1ref") = GetType(String)
        fields("trade1tel") = GetType(String)
        fields("trade2accountno") = GetType(String)
        fields("trade2crlimit") = GetType(String)
        fields("trade2points") = GetType(Integer)
        fields("trade2ref") = GetType(String)
        fields("trade2tel") = GetType(String)
        fields("trade3accountno") = GetType(String)
        fields("trade3crlimit") = GetType(String)
        fields("trade3points") = GetType(Integer)
        fields("trade3ref") = GetType(String)
        fields("trade3tel") = GetType(String)
        fields("edit_date") = GetType(System.Nullable(Of Date))
        ' The column key "edit_user" pairs with the navigation key "Edit_User", while the property
        ' is edit_userno.
        fields("edit_user") = GetType(System.Nullable(Of Integer))
        fields("Edit_User") = GetType(System.Nullable(Of Integer))
        fields("yearsatpremises") = GetType(Integer)
        fields("employerno") = GetType(System.Nullable(Of Integer))
        fields("Employer") = GetType(System.Nullable(Of Integer))
        fields("employer_salary_paydate") = GetType(System.Nullable(Of Date))
        fields("employer_salary_payday") = GetType(Integer)
        fields("employer_foreman_name") = GetType(String)
        fields("employer_foreman_telno") = GetType(String)
        fields("employer_department") = GetType(String)
        Return fields
    End Function
    ''' <summary>
    ''' Public entry point that passes the field map and the caller's dictionary to
    ''' SanitizeDictionary and returns its result unchanged.
    ''' </summary>
    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields, dict)
    End Function

    ''' <summary>
    ''' Fills the object from a column-keyed dictionary by writing private fields directly. No cut,
    ''' clamp, zero rule, PropertyModify, existence lookup or change event applies, and cached
    ''' related objects are not cleared.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        ' With sanitize on, the rest of the method reads the dictionary returned by
        ' _SanitizeDictionary instead of the one passed in.
        If sanitize Then dict = _SanitizeDictionary(dict)
        ' One buffer is reused for every lookup; TryGetValue overwrites it on each hit.
        Dim v As Object = Nothing
        ' A missing key leaves the field as it was, so a partial dictionary updates only the
        ' columns it carries.
        If dict.TryGetValue("custno", v) Then
            ' DBNull marks a database null and becomes Nothing; any other value is converted with
            ' CType to the field's type.
            If v Is DBNull.Value Then
                _custno = Nothing
            Else _custno = CType(v, System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("auditorsname", v) Then
            If v Is DBNull.Value Then
                _auditorsname = Nothing
            Else _auditorsname = CType(v, String)
            End If
        End If
        ' The "bank" key feeds _bankno, so a dictionary with a "bankno" key would leave the bank
        ' id unchanged.
        If dict.TryGetValue("bank", v) Then
            If v Is DBNull.Value Then
                _bankno = Nothing
            Else _bankno = CType(v, System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("bankacc", v) Then
            If v Is DBNull.Value Then
                _bankacc = Nothing
            Else _bankacc = CType(v, String)
            End If
        End If
        ' The "bankaccounttype" key feeds _bankaccounttypeno, matching the key _ToDictionary
        ' writes.
        If dict.TryGetValue("bankaccounttype", v) Then
            If v Is DBNull.Value Then
                _bankaccounttypeno = Nothing
            Else _bankaccounttypeno = CType(v, System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("bankbranchno", v) Then
            If v Is DBNull.Value Then
                _bankbranchno = Nothing
            Else _bankbranchno = CType(v, System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("bankcontactperson", v) Then
            If v Is DBNull.Value Then
                _bankcontactperson = Nothing
            Else _bankcontactperson = CType(v, String)
            End If
        End If
        ' Assigning Nothing to an Integer field stores 0, so DBNull and a real 0 both end up as 0.
        If dict.TryGetValue("bankcredit", v) Then
            If v Is DBNull.Value Then
                _bankcredit = Nothing
            Else _bankcredit = CType(v, Integer)
            End If
        End If
        If dict.TryGetValue("bankriskcode", v) Then
            If v Is DBNull.Value Then
                _bankriskcode = Nothing
            Else _bankriskcode = CType(v, Integer)
            End If
        End If
        ' The "businessform" key feeds _businessformno.
        If dict.TryGetValue("businessform", v) Then
            If v Is DBNull.Value Then
                _businessformno = Nothing
            Else _businessformno = CType(v, System.Nullable(Of Integer))
            End If
        End If
        ' The "businesstype" key feeds _businesstypeno.
        If dict.TryGetValue("businesstype", v) Then
            If v Is DBNull.Value Then
                _businesstypeno = Nothing
            Else _businesstypeno = CType(v, System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("creditcardccv", v) Then
            If v Is DBNull.Value Then
                _creditcardccv = Nothing
            Else _creditcardccv = CType(v, String)
            End If
        End If
        If dict.TryGetValue("creditcardexpirydate", v) Then
            If v Is DBNull.Value Then
                _creditcardexpirydate = Nothing
            Else _creditcardexpirydate = CType(v, System.Nullable(Of Date))
            End If
        End If
        If dict.TryGetValue("creditcardholder", v) Then
            If v Is DBNull.Value Then
                _creditcardholder = Nothing
            Else _creditcardholder = CType(v, String)
            End If
        End If
        ' The "creditcardname" key feeds _creditcardnameno.
        If dict.TryGetValue("creditcardname", v) Then
            If v Is DBNull.Value Then
                _creditcardnameno = Nothing
            Else _creditcardnameno = CType(v, System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("creditcardno", v) Then
            If v Is DBNull.Value Then
                _creditcardno = Nothing
            Else _creditcardno = CType(v, String)
            End If
        End If
        ' For Booleans, Nothing means False, so DBNull reads as not granted.
        If dict.TryGetValue("creditgranted", v) Then
            If v Is DBNull.Value Then
                _creditgranted = Nothing
            Else _creditgranted = CType(v, Boolean)
            End If
        End If
        If dict.TryGetValue("creditrequired", v) Then
            If v Is DBNull.Value Then
                _creditrequired = Nothing
            Else _creditrequired = CType(v, Integer)
            End If
        End If
        If dict.TryGetValue("dateedit", v) Then
            If v Is DBNull.Value Then
                _dateedit = Nothing
            Else _dateedit = CType(v, System.Nullable(Of Date))
            End If
        End If
        If dict.TryGetValue("datestarted", v) Then
            If v Is DBNull.Value Then
                _datestarted = Nothing
            Else _datestarted = CType(v, System.Nullable(Of Date))
            End If
        End If
        If dict.TryGetValue("dependants", v) Then
            If v Is DBNull.Value Then
                _dependants = Nothing
            Else _dependants = CType(v, Integer)
            End If
        End If
        If dict.TryGetValue("employersaddress", v) Then
            If v Is DBNull.Value Then
                _employersaddress = Nothing
            Else _employersaddress = CType(v, String)
            End If
        End If
        If dict.TryGetValue("highestqualification", v) Then
            If v Is DBNull.Value Then
                _highestqualification = Nothing
            Else _highestqualification = CType(v, Integer)
            End If
        End If
        If dict.TryGetValue("landlordcontactdetails", v) Then
            If v Is DBNull.Value Then
                _landlordcontactdetails = Nothing
            Else _landlordcontactdetails = CType(v, String)
            End If
        End If
        If dict.TryGetValue("landlordname", v) Then
            If v Is DBNull.Value Then
                _landlordname = Nothing
            Else _landlordname = CType(v, String)
            End If
        End If
        If dict.TryGetValue("married", v) Then
            If v Is DBNull.Value Then
                _married = Nothing
            Else _married = CType(v, Integer)
            End If
        End If
        If dict.TryGetValue("monthlysales", v) Then
            If v Is DBNull.Value Then
                _monthlysales = Nothing
            Else _monthlysales = CType(v, Integer)
            End If
        End If
        If dict.TryGetValue("nota", v) Then
            If v Is DBNull.Value Then
                _nota = Nothing
            Else _nota = CType(v, String)
            End If
        End If
        If dict.TryGetValue("partner1add", v) Then
            If v Is DBNull.Value Then
                _partner1add = Nothing
            Else _partner1add = CType(v, String)
            End If
        End If
        If dict.TryGetValue("partner1id", v) Then
            If v Is DBNull.Value Then
                _partner1id = Nothing
            Else _partner1id = CType(v, String)
            End If
        End If
        If dict.TryGetValue("partner1name", v) Then
            If v Is DBNull.Value Then
                _partner1name = Nothing
            Else _partner1name = CType(v, String)
            End If
        End If
        If dict.TryGetValue("partner2add", v) Then
            If v Is DBNull.Value Then
                _partner2add = Nothing
            Else _partner2add = CType(v, String)
            End If
        End If
        If dict.TryGetValue("partner2id", v) Then
            If v Is DBNull.Value Then
                _partner2id = Nothing
            Else _partner2id = CType(v, String)
            End If
        End If
        If dict.TryGetValue("partner2name", v) Then
            If v Is DBNull.Value Then
                _partner2name = Nothing
            Else _partner2name = CType(v, String)
            End If
        End If
        If dict.TryGetValue("partner3add", v) Then
            If v Is DBNull.Value Then
                _partner3add = Nothing
            Else _partner3add = CType(v, String)
            End If
        End If
        If dict.TryGetValue("partner3id", v) Then
            If v Is DBNull.Value Then
                _partner3id = Nothing
            Else _partner3id = CType(v, String)
            End If
        End If
        If dict.TryGetValue("partner3name", v) Then
            If v Is DBNull.Value Then
                _partner3name = Nothing
            Else _partner3name = CType(v, String)
            End If
        End If
        If dict.TryGetValue("premisesowned", v) Then
            If v Is DBNull.Value Then
                _premisesowned = Nothing
            Else _premisesowned = CType(v, Integer)
            End If
        End If
        If dict.TryGetValue("qualificationno", v) Then
            If v Is DBNull.Value Then
                _qualificationno = Nothing
            Else _qualificationno = CType(v, Integer)
            End If
        End If
        ' No clamp applies here, so a salary outside the setter's bounds is stored as given.
        If dict.TryGetValue("salary", v) Then
            If v Is DBNull.Value Then
                _salary = Nothing
            Else _salary = CType(v, Decimal)
            End If
        End If
        If dict.TryGetValue("spouseid", v) Then
            If v Is DBNull.Value Then
                _spouseid = Nothing
            Else _spouseid = CType(v, String)
            End If
        End If
        If dict.TryGetValue("spousename", v) Then
            If v Is DBNull.Value Then
                _spousename = Nothing
            Else _spousename = CType(v, String)
            End If
        End If
        If dict.TryGetValue("spouseworkphone", v) Then
            If v Is DBNull.Value Then
                _spouseworkphone = Nothing
            Else _spouseworkphone = CType(v, String)
            End If
        End If
        If dict.TryGetValue("statements", v) Then
            If v Is DBNull.Value Then
                _statements = Nothing
            Else _statements = CType(v, Boolean)
            End If
        End If
        If dict.TryGetValue("trade1accountno", v) Then
            If v Is DBNull.Value Then
                _trade1accountno = Nothing
            Else _trade1accountno = CType(v, String)
            End If
        End If
        If dict.TryGetValue("trade1crlimit", v) Then
            If v Is DBNull.Value Then
                _trade1crlimit = Nothing
            Else _trade1crlimit = CType(v, String)
            End If
        End If
        If dict.TryGetValue("trade1points", v) Then
            If v Is DBNull.Value Then
                _trade1points = Nothing
            Else _trade1points = CType(v, Integer)
            End If
        End If
        If dict.TryGetValue("trade1ref", v) Then
            If v Is DBNull.Value Then
                _trade1ref = Nothing
            Else _trade1ref = CType(v, String)
            End If
        End If
        If dict.TryGetValue("trade1tel", v) Then
            If v Is DBNull.Value Then
                _trade1tel = Nothing
            Else _trade1tel = CType(v, String)
            End If
        End If
        If dict.TryGetValue("trade2accountno", v) Then
            If v Is DBNull.Value Then
                _trade2accountno = Nothing
            Else _trade2accountno = CType(v, String)
            End If
        End If
        If dict.TryGetValue("trade2crlimit", v) Then
            If v Is DBNull.Value Then
                _trade2crlimit = Nothing
            Else _trade2crlimit = CType(v, String)
            End If
        End If
        If dict.TryGetValue("trade2points", v) Then
            If v Is DBNull.Value Then
                _trade2points = Nothing
            Else _trade2points = CType(v, Integer)
            End If
        End If
        If dict.TryGetValue("trade2ref", v) Then
            If v Is DBNull.Value Then
                _trade2ref = Nothing
            Else _trade2ref = CType(v, String)
            End If
        End If
        If dict.TryGetValue("trade2tel", v) Then
            If v Is DBNull.Value Then
                _trade2tel = Nothing
            Else _trade2tel = CType(v, String)
            End If
        End If
        If dict.TryGetValue("trade3accountno", v) Then
            If v Is DBNull.Value Then
                _trade3accountno = Nothing
            Else _trade3accountno = CType(v, String)
            End If
        End If
        If dict.TryGetValue("trade3crlimit", v) Then
            If v Is DBNull.Value Then
                _trade3crlimit = Nothing
            Else _trade3crlimit = CType(v, String)
            End If
        End If
        If dict.TryGetValue("trade3points", v) Then
            If v Is DBNull.Value Then
                _trade3points = Nothing
            Else _trade3points = CType(v, Integer)
            End If
        End If
        If dict.TryGetValue("trade3ref", v) Then
            If v Is DBNull.Value Then
                _trade3ref = Nothing
            Else _trade3ref = CType(v, String)
            End If
        End If
        If dict.TryGetValue("trade3tel", v) Then
            If v Is DBNull.Value Then
                _trade3tel = Nothing
            Else _trade3tel = CType(v, String)
            End If
        End If
        If dict.TryGetValue("edit_date", v) Then
            If v Is DBNull.Value Then
                _edit_date = Nothing
            Else _edit_date = CType(v, System.Nullable(Of Date))
            End If
        End If
        ' The "edit_user" key feeds _edit_userno.
        If dict.TryGetValue("edit_user", v) Then
            If v Is DBNull.Value Then
                _edit_userno = Nothing
            Else _edit_userno = CType(v, System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("yearsatpremises", v) Then
            If v Is DBNull.Value Then
                _yearsatpremises = Nothing
            Else _yearsatpremises = CType(v, Integer)
            End If
        End If
        ' The employer key matches the property name "employerno", unlike most of the other links.
        If dict.TryGetValue("employerno", v) Then
            If v Is DBNull.Value Then
                _employerno = Nothing
            Else _employerno = CType(v, System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("employer_salary_paydate", v) Then
            If v Is DBNull.Value Then
                _employer_salary_paydate = Nothing
            Else _employer_salary_paydate = CType(v, System.Nullable(Of Date))
            End If
        End If
        If dict.TryGetValue("employer_salary_payday", v) Then
            If v Is DBNull.Value Then
                _employer_salary_payday = Nothing
            Else _employer_salary_payday = CType(v, Integer)
            End If
        End If
        If dict.TryGetValue("employer_foreman_name", v) Then
            If v Is DBNull.Value Then
                _employer_foreman_name = Nothing
            Else _employer_foreman_name = CType(v, String)
            End If
        End If
        If dict.TryGetValue("employer_foreman_telno", v) Then
            If v Is DBNull.Value Then
                _employer_foreman_telno = Nothing
            Else _employer_foreman_telno = CType(v, String)
            End If
        End If
        If dict.TryGetValue("employer_department", v) Then
            If v Is DBNull.Value Then
                _employer_department = Nothing
            Else _employer_department = CType(v, String)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes the 68 stored columns, not the nine navigation objects, under the same keys
    ''' _FromDictionary reads, so the output can be fed back in. An empty Nullable is boxed as
    ''' Nothing, and a null string stays Nothing rather than becoming DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' The capacity equals the number of keys written, so the dictionary never has to grow.
        Dim dict As New Dictionary(Of String, Object)(68)
        dict("custno") = _custno
        dict("auditorsname") = _auditorsname
        ' Written under "bank", matching the key _FromDictionary and _FromSQLReader expect.
        dict("bank") = _bankno
        dict("bankacc") = _bankacc
        dict("bankaccounttype") = _bankaccounttypeno
        dict("bankbranchno") = _bankbranchno
        dict("bankcontactperson") = _bankcontactperson
        dict("bankcredit") = _bankcredit
        dict("bankriskcode") = _bankriskcode
        dict("businessform") = _businessformno
        dict("businesstype") = _businesstypeno
        dict("creditcardccv") = _creditcardccv
        dict("creditcardexpirydate") = _creditcardexpirydate
        dict("creditcardholder") = _creditcardholder
        dict("creditcardname") = _creditcardnameno
        dict("creditcardno") = _creditcardno
        dict("creditgranted") = _creditgranted
        dict("creditrequired") = _creditrequired
        dict("dateedit") = _dateedit
        dict("datestarted") = _datestarted
        dict("dependants") = _dependants
        dict("employersaddress") = _employersaddress
        dict("highestqualification") = _highestqualification
        dict("landlordcontactdetails") = _landlordcontactdetails
        dict("landlordname") = _landlordname
        dict("married") = _married
        dict("monthlysales") = _monthlysales
        dict("nota") = _nota
        dict("partner1add") = _partner1add
        dict("partner1id") = _partner1id
        dict("partner1name") = _partner1name
        dict("partner2add") = _partner2add
        dict("partner2id") = _partner2id
        dict("partner2name") = _partner2name
        dict("partner3add") = _partner3add
        dict("partner3id") = _partner3id
        dict("partner3name") = _partner3name
        dict("premisesowned") = _premisesowned
        dict("qualificationno") = _qualificationno
        ' The current field value is written without another clamp, so the salary can hold the
        ' out-of-range value that _FromDictionary stored.
        dict("salary") = _salary
        dict("spouseid") = _spouseid
        dict("spousename") = _spousename
        dict("spouseworkphone") = _spouseworkphone
        dict("statements") = _statements
        dict("trade1accountno") = _trade1accountno
        dict("trade1crlimit") = _trade1crlimit
        dict("trade1points") = _trade1points
        dict("trade1ref") = _trade1ref
        dict("trade1tel") = _trade1tel
        dict("trade2accountno") = _trade2accountno
        dict("trade2crlimit") = _trade2crlimit
        dict("trade2points") = _trade2points
        dict("trade2ref") = _trade2ref
        dict("trade2tel") = _trade2tel
        dict("trade3accountno") = _trade3accountno
        dict("trade3crlimit") = _trade3crlimit
        dict("trade3points") = _trade3points
        dict("trade3ref") = _trade3ref
        dict("trade3tel") = _trade3tel
        dict("edit_date") = _edit_date
        ' The editing user id goes out under "edit_user".
        dict("edit_user") = _edit_userno
        dict("yearsatpremises") = _yearsatpremises
        dict("employerno") = _employerno
        dict("employer_salary_paydate") = _employer_salary_paydate
        dict("employer_salary_payday") = _employer_salary_payday
        dict("employer_foreman_name") = _employer_foreman_name
        dict("employer_foreman_telno") = _employer_foreman_telno
        dict("employer_department") = _employer_department
        Return dict
    End Function
    ''' <summary>
    ''' Fills fields from the current reader row. colidx maps column names to ordinals, so only
    ''' columns present in the query are read and every other field keeps its value. Like
    ''' _FromDictionary, this skips the setters, so there are no events, caps, lookups or cache
    ''' clearing.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        ' Holds the ordinal from each lookup; it is overwritten on every hit.
        Dim i As Integer = 0
        ' Each typed getter expects the column's own data type, which is why IsDBNull is checked
        ' first: calling a getter on a null column would fail.
        If colidx.TryGetValue("custno", i) Then
            If reader.IsDBNull(i) Then _custno = Nothing _
            Else _custno = reader.GetInt32(i)
        End If
        If colidx.TryGetValue("auditorsname", i) Then
            If reader.IsDBNull(i) Then _auditorsname = Nothing _
            Else _auditorsname = reader.GetString(i)
        End If
        ' The bank id is read from the "bank" column.
        If colidx.TryGetValue("bank", i) Then
            If reader.IsDBNull(i) Then _bankno = Nothing _
            Else _bankno = reader.GetInt32(i)
        End If
        If colidx.TryGetValue("bankacc", i) Then
            If reader.IsDBNull(i) Then _bankacc = Nothing _
            Else _bankacc = reader.GetString(i)
        End If
        If colidx.TryGetValue("bankaccounttype", i) Then
            If reader.IsDBNull(i) Then _bankaccounttypeno = Nothing _
            Else _bankaccounttypeno = reader.GetInt32(i)
        End If
        If colidx.TryGetValue("bankbranchno", i) Then
            If reader.IsDBNull(i) Then _bankbranchno = Nothing _
            Else _bankbranchno = reader.GetInt32(i)
        End If
        If colidx.TryGetValue("bankcontactperson", i) Then
            If reader.IsDBNull(i) Then _bankcontactperson = Nothing _
            Else _bankcontactperson = reader.GetString(i)
        End If
        ' Null integers become 0, as in _FromDictionary.
        If colidx.TryGetValue("bankcredit", i) Then
            If reader.IsDBNull(i) Then _bankcredit = Nothing _
            Else _bankcredit = reader.GetInt32(i)
        End If
        If colidx.TryGetValue("bankriskcode", i) Then
            If reader.IsDBNull(i) Then _bankriskcode = Nothing _
            Else _bankriskcode = reader.GetInt32(i)
        End If
        If colidx.TryGetValue("businessform", i) Then
            If reader.IsDBNull(i) Then _businessformno = Nothing _
            Else _businessformno = reader.GetInt32(i)
        End If
        If colidx.TryGetValue("businesstype", i) Then
            If reader.IsDBNull(i) Then _businesstypeno = Nothing _
            Else _businesstypeno = reader.GetInt32(i)
        End If
        If colidx.TryGetValue("creditcardccv", i) Then
            If reader.IsDBNull(i) Then _creditcardccv = Nothing _
            Else _creditcardccv = reader.GetString(i)
        End If
        If colidx.TryGetValue("creditcardexpirydate", i) Then
            If reader.IsDBNull(i) Then _creditcardexpirydate = Nothing _
            Else _creditcardexpirydate = reader.GetDateTime(i)
        End If
        If colidx.TryGetValue("creditcardholder", i) Then
            If reader.IsDBNull(i) Then _creditcardholder = Nothing _
            Else _creditcardholder = reader.GetString(i)
        End If
        If colidx.TryGetValue("creditcardname", i) Then
            If reader.IsDBNull(i) Then _creditcardnameno = Nothing _
            Else _creditcardnameno = reader.GetInt32(i)
        End If
        If colidx.TryGetValue("creditcardno", i) Then
            If reader.IsDBNull(i) Then _creditcardno = Nothing _
            Else _creditcardno = reader.GetString(i)
        End If
        ' Null booleans become False.
        If colidx.TryGetValue("creditgranted", i) Then
            If reader.IsDBNull(i) Then _creditgranted = Nothing _
            Else _creditgranted = reader.GetBoolean(i)
        End If
        If colidx.TryGetValue("creditrequired", i) Then
            If reader.IsDBNull(i) Then _creditrequired = Nothing _
            Else _creditrequired = reader.GetInt32(i)
        End If
        If colidx.TryGetValue("dateedit", i) Then
            If reader.IsDBNull(i) Then _dateedit = Nothing _
            Else _dateedit = reader.GetDateTime(i)
        End If
        If colidx.TryGetValue("datestarted", i) Then
            If reader.IsDBNull(i) Then _datestarted = Nothing _
            Else _datestarted = reader.GetDateTime(i)
        End If
        If colidx.TryGetValue("dependants", i) Then
            If reader.IsDBNull(i) Then _dependants = Nothing _
            Else _dependants = reader.GetInt32(i)
        End If
        If colidx.TryGetValue("employersaddress", i) Then
            If reader.IsDBNull(i) Then _employersaddress = Nothing _
            Else _employersaddress = reader.GetString(i)
        End If
        If colidx.TryGetValue("highestqualification", i) Then
            If reader.IsDBNull(i) Then _highestqualification = Nothing _
            Else _highestqualification = reader.GetInt32(i)
        End If
        If colidx.TryGetValue("landlordcontactdetails", i) Then
            If reader.IsDBNull(i) Then _landlordcontactdetails = Nothing _
            Else _landlordcontactdetails = reader.GetString(i)
        End If
        If colidx.TryGetValue("landlordname", i) Then
            If reader.IsDBNull(i) Then _landlordname = Nothing _
            Else _landlordname = reader.GetString(i)
        End If
        If colidx.TryGetValue("married", i) Then
            If reader.IsDBNull(i) Then _married = Nothing _
            Else _married = reader.GetInt32(i)
        End If
        If colidx.TryGetValue("monthlysales", i) Then
            If reader.IsDBNull(i) Then _monthlysales = Nothing _
            Else _monthlysales = reader.GetInt32(i)
        End If
        If colidx.TryGetValue("nota", i) Then
            If reader.IsDBNull(i) Then _nota = Nothing _
            Else _nota = reader.GetString(i)
        End If
        If colidx.TryGetValue("partner1add", i) Then
            If reader.IsDBNull(i) Then _partner1add = Nothing _
            Else _partner1add = reader.GetString(i)
        End If
        If colidx.TryGetValue("partner1id", i) Then
            If reader.IsDBNull(i) Then _partner1id = Nothing _
            Else _partner1id = reader.GetString(i)
        End If
        If colidx.TryGetValue("partner1name", i) Then
            If reader.IsDBNull(i) Then _partner1name = Nothing _
            Else _partner1name = reader.GetString(i)
        End If
        If colidx.TryGetValue("partner2add", i) Then
            If reader.IsDBNull(i) Then _partner2add = Nothing _
            Else _partner2add = reader.GetString(i)
        End If
        If colidx.TryGetValue("partner2id", i) Then
            If reader.IsDBNull(i) Then _partner2id = Nothing _
            Else _partner2id = reader.GetString(i)
        End If
        If colidx.TryGetValue("partner2name", i) Then
            If reader.IsDBNull(i) Then _partner2name = Nothing _
            Else _partner2name = reader.GetString(i)
        End If
        If colidx.TryGetValue("partner3add", i) Then
            If reader.IsDBNull(i) Then _partner3add = Nothing _
            Else _partner3add = reader.GetString(i)
        End If
        If colidx.TryGetValue("partner3id", i) Then
            If reader.IsDBNull(i) Then _partner3id = Nothing _
            Else _partner3id = reader.GetString(i)
        End If
        If colidx.TryGetValue("partner3name", i) Then
            If reader.IsDBNull(i) Then _partner3name = Nothing _
            Else _partner3name = reader.GetString(i)
        End If
        If colidx.TryGetValue("premisesowned", i) Then
            If reader.IsDBNull(i) Then _premisesowned = Nothing _
            Else _premisesowned = reader.GetInt32(i)
        End If
        If colidx.TryGetValue("qualificationno", i) Then
            If reader.IsDBNull(i) Then _qualificationno = Nothing _
            Else _qualificationno = reader.GetInt32(i)
        End If
        ' Only the upper bound is applied: a stored salary above the maximum is lowered to it,
        ' while one below the minimum is kept as read.
        If colidx.TryGetValue("salary", i) Then
            If reader.IsDBNull(i) Then _salary = Nothing _
            Else _salary = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(11, 2))
        End If
        If colidx.TryGetValue("spouseid", i) Then
            If reader.IsDBNull(i) Then _spouseid = Nothing _
            Else _spouseid = reader.GetString(i)
        End If
        If colidx.TryGetValue("spousename", i) Then
            If reader.IsDBNull(i) Then _spousename = Nothing _
            Else _spousename = reader.GetString(i)
        End If
        If colidx.TryGetValue("spouseworkphone", i) Then
            If reader.IsDBNull(i) Then _spouseworkphone = Nothing _
            Else _spouseworkphone = reader.GetString(i)
        End If
        If colidx.TryGetValue("statements", i) Then
            If reader.IsDBNull(i) Then _statements = Nothing _
            Else _statements = reader.GetBoolean(i)
        End If
        If colidx.TryGetValue("trade1accountno", i) Then
            If reader.IsDBNull(i) Then _trade1accountno = Nothing _
            Else _trade1accountno = reader.GetString(i)
        End If
        If colidx.TryGetValue("trade1crlimit", i) Then
            If reader.IsDBNull(i) Then _trade1crlimit = Nothing _
            Else _trade1crlimit = reader.GetString(i)
        End If
        If colidx.TryGetValue("trade1points", i) Then
            If reader.IsDBNull(i) Then _trade1points = Nothing _
            Else _trade1points = reader.GetInt32(i)
        End If
        If colidx.TryGetValue("trade1ref", i) Then
            If reader.IsDBNull(i) Then _trade1ref = Nothing _
            Else _trade1ref = reader.GetString(i)
        End If
        If colidx.TryGetValue("trade1tel", i) Then
            If reader.IsDBNull(i) Then _trade1tel = Nothing _
            Else _trade1tel = reader.GetString(i)
        End If
        If colidx.TryGetValue("trade2accountno", i) Then
            If reader.IsDBNull(i) Then _trade2accountno = Nothing _
            Else _trade2accountno = reader.GetString(i)
        End If
        If colidx.TryGetValue("trade2crlimit", i) Then
            If reader.IsDBNull(i) Then _trade2crlimit = Nothing _
            Else _trade2crlimit = reader.GetString(i)
        End If
        If colidx.TryGetValue("trade2points", i) Then
            If reader.IsDBNull(i) Then _trade2points = Nothing _
            Else _trade2points = reader.GetInt32(i)
        End If
        If colidx.TryGetValue("trade2ref", i) Then
            If reader.IsDBNull(i) Then _trade2ref = Nothing _
            Else _trade2ref = reader.GetString(i)
        End If
        If colidx.TryGetValue("trade2tel", i) Then
            If reader.IsDBNull(i) Then _trade2tel = Nothing _
            Else _trade2tel = reader.GetString(i)
        End If
        If colidx.TryGetValue("trade3accountno", i) Then
            If reader.IsDBNull(i) Then _trade3accountno = Nothing _
            Else _trade3accountno = reader.GetString(i)
        End If
        If colidx.TryGetValue("trade3crlimit", i) Then
            If reader.IsDBNull(i) Then _trade3crlimit = Nothing _
            Else _trade3crlimit = reader.GetString(i)
        End If
        If colidx.TryGetValue("trade3points", i) Then
            If reader.IsDBNull(i) Then _trade3points = Nothing _
            Else _trade3points = reader.GetInt32(i)
        End If
        If colidx.TryGetValue("trade3ref", i) Then
            If reader.IsDBNull(i) Then _trade3ref = Nothing _
            Else _trade3ref = reader.GetString(i)
        End If
        If colidx.TryGetValue("trade3tel", i) Then
            If reader.IsDBNull(i) Then _trade3tel = Nothing _
            Else _trade3tel = reader.GetString(i)
        End If
        If colidx.TryGetValue("edit_date", i) Then
            If reader.IsDBNull(i) Then _edit_date = Nothing _
            Else _edit_date = reader.GetDateTime(i)
        End If
        ' The editing user is read from the "edit_user" column into _edit_userno.
        If colidx.TryGetValue("edit_user", i) Then
            If reader.IsDBNull(i) Then _edit_userno = Nothing _
            Else _edit_userno = reader.GetInt32(i)
        End If
        If colidx.TryGetValue("yearsatpremises", i) Then
            If reader.IsDBNull(i) Then _yearsatpremises = Nothing _
            Else _yearsatpremises = reader.GetInt32(i)
        End If
        ' The employer id is read from the "employerno" column.
        If colidx.TryGetValue("employerno", i) Then
            If reader.IsDBNull(i) Then _employerno = Nothing _
            Else _employerno = reader.GetInt32(i)
        End If
        If colidx.TryGetValue("employer_salary_paydate", i) Then
            If reader.IsDBNull(i) Then _employer_salary_paydate = Nothing _
            Else _employer_salary_paydate = reader.GetDateTime(i)
        End If
        If colidx.TryGetValue("employer_salary_payday", i) Then
            If reader.IsDBNull(i) Then _employer_salary_payday = Nothing _
            Else _employer_salary_payday = reader.GetInt32(i)
        End If
        If colidx.TryGetValue("employer_foreman_name", i) Then
            If reader.IsDBNull(i) Then _employer_foreman_name = Nothing _
            Else _employer_foreman_name = reader.GetString(i)
        End If
        If colidx.TryGetValue("employer_foreman_telno", i) Then
            If reader.IsDBNull(i) Then _employer_foreman_telno = Nothing _
            Else _employer_foreman_telno = reader.GetString(i)
        End If
        ' This is the last column; any column missing from colidx leaves its field untouched.
        If colidx.TryGetValue("employer_department", i) Then
            If reader.IsDBNull(i) Then _employer_department = Nothing _
            Else _employer_department = reader.GetString(i)
        End If
    End Sub
End Class
End Namespace
