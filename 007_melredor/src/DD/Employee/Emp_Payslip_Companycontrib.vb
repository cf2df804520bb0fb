' Maps one row of the EMP_PAYSLIP_COMPANYCONTRIB table to an object with change tracking, keyed on
' the integer pkno column. Four nullable integer columns hold foreign keys to a payslip, a tax
' income code and two general ledger accounts. Each key has a validating setter, a lazily loaded
' object property, and load, unload, set and isloaded helpers that keep the cached object and the
' key in step. Each public setter passes its value through PropertyModify and calls
' PropertyHasChanged only when the stored value really differs. _FromDictionary, _ToDictionary and
' _FromSQLReader move raw column values in and out by writing the private fields directly, so they
' skip validation, existence checks and change notifications.
Imports System.ComponentModel
Imports Newtonsoft.Json
Imports System.Runtime.Serialization
Namespace DD.Employee

''' <summary>
''' Only members marked DataMember, the eight column properties, take part in data-contract
''' serialization. The related-object properties carry IgnoreDataMember and JsonIgnore, so a
''' serialized instance carries keys, not loaded objects.
''' </summary>
<System.Serializable()> <DataContract()> Public Class Emp_Payslip_Companycontrib
    Inherits DDbase
    <IgnoreDataMember()> Public Overrides ReadOnly Property __table As String
        Get
            Return "EMP_PAYSLIP_COMPANYCONTRIB"
        End Get
    End Property
    ''' <summary>
    ''' Reading returns pkno boxed as Object. Writing converts with CType to Integer, so a value
    ''' that cannot convert throws; otherwise the value goes through the pkno setter and its
    ''' PropertyModify and change notification.
    ''' </summary>
    <IgnoreDataMember()> Public Overrides Property __primarykey As Object
        Get
            Return pkno
        End Get
        Set(ByVal value As Object)
            pkno = CType(value, Integer)
        End Set
    End Property
    <IgnoreDataMember()> Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "pkno"
        End Get
    End Property
    Public ReadOnly Property pkno_NiceID() As String
        Get
            Return Me.pkno.ToString
        End Get
    End Property
    Private _pkno As Integer
    <DataMember()> Public Overridable Property pkno() As Integer
        Get
            Return Me._pkno
        End Get
        Set(ByVal value As Integer)
            ' The value compared and stored is the one returned by PropertyModify, not necessarily
            ' the one passed in. Assigning the key it already holds raises no notification.
            Dim changed_ As Boolean = False
            value = PropertyModify("pkno", value)
            If _pkno <> value Then changed_ = True

            If changed_ Then
                _pkno = value
                PropertyHasChanged("pkno")

            End If
        End Set
    End Property
    Private _payslipno As Nullable(Of Integer)
    <DataMember()> Public Overridable Property payslipno() As Nullable(Of Integer)
        Get
            Return Me._payslipno
        End Get
        Set(value As Nullable(Of Integer))
            ' A zero key is treated as no reference: setting 0 stores Nothing, so 0 is never kept
            ' as a foreign key. When value is already Nothing, the lifted comparison yields
            ' Nothing, which If treats as False, so Nothing passes through untouched.
            If value = 0 Then : value = Nothing : End If
            Dim changed_ As Boolean = False
            value = PropertyModify("payslipno", value)
            ' Three cases mark a change: a non-null value that differs from the stored one, no
            ' change for an equal non-null value, and Nothing replacing a non-null key. Nothing
            ' over Nothing falls through unchanged. Example: stored 5, caller sets 0, which
            ' becomes Nothing, so the third branch raises a change.
            If Not value Is Nothing AndAlso Not value.Equals(_payslipno) Then
                changed_ = True
            ElseIf Not value Is Nothing AndAlso value.Equals(_payslipno) Then
                'no change
            ElseIf value Is Nothing AndAlso Not Me._payslipno Is Nothing Then
                changed_ = True
            End If
            If changed_ Then
                ' The existence check runs only with a data context attached, a non-null value,
                ' the context not loading and __checkForeignExists on. It throws before any field
                ' is touched, so a failed set keeps the old key and the cached object.
                If Not _ddx Is Nothing Then If Not value Is Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Employee.Emp_Payslip)(value) Then Throw New DatabaseNotFoundException(String.Format("EMP_PAYSLIP #{0} Does Not Exist In Database [Emp_Payslip_Companycontrib]", value))
                ' The cached payslip is dropped so the Payslip property can never return an object
                ' for the previous key. The next access loads it again or throws.
                Me._Payslip = Nothing
                Me._payslipno = value
                Me.PropertyHasChanged("payslipno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Nothing here means either not loaded or no key; isloadedPayslip cannot tell those apart.
    ''' </summary>
    Private _Payslip As melredor.Employee.Emp_Payslip = Nothing
    ''' <summary>
    ''' With no key this returns Nothing without touching the data context. With a key but nothing
    ''' cached, it loads on demand when __AutoLoad is on and throws otherwise. Under __AutoLoad it
    ''' can still return Nothing when no data context is attached, because loadPayslip then exits
    ''' quietly.
    ''' </summary>
    <JsonIgnore()> <IgnoreDataMember()> <Browsable(True)> Public Overridable ReadOnly Property Payslip() As melredor.Employee.Emp_Payslip
        Get
            If Me._payslipno Is Nothing Then Return Nothing
            If Me._Payslip Is Nothing Then
                If __AutoLoad Then
                    loadPayslip()
                Else
                    Throw New Exception("Attempted to access Payslip before calling loadPayslip [EMP_PAYSLIP]")
                End If
            End If
            Return Me._Payslip
        End Get
    End Property
    Public ReadOnly Property payslipno_NiceID() As String
        Get
            If Me.payslipno Is Nothing Then Return Nothing
            Return Me.payslipno.ToString
        End Get
    End Property
    Public Function isloadedPayslip() As Boolean
        If Me._Payslip Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadPayslip()
        Me._Payslip = Nothing
    End Sub
    ''' <summary>
    ''' Fills _Payslip from the data context for the current payslipno. reload forces a fresh fetch
    ''' even when a matching object is cached; cached selects LoadCached instead of Load.
    ''' </summary>
    Public Sub loadPayslip(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        ' Without a data context the method returns silently under __AutoLoad and throws
        ' otherwise, so callers with auto-load off learn about the missing context at once.
        If Me._ddx Is Nothing Then If __AutoLoad Then Exit Sub Else Throw New Exception("_ddx DataContext not set - loadPayslip")
        ' A missing key clears any cached object rather than leaving one for an earlier key.
        If Me._payslipno Is Nothing Then Me._Payslip = Nothing : Exit Sub

        ' A cached object is kept only when reload is False and its primary key still equals
        ' payslipno. For example, cached key 7 with payslipno 7 exits early, while payslipno 9
        ' triggers a new load.
        If Not (Me._Payslip Is Nothing) Then
            If Not reload Then
                If Not Me._Payslip Is Nothing AndAlso Me._Payslip.__primarykey = Me._payslipno Then
                    Exit Sub
                End If
            End If
        End If

        If cached Then
            Me._Payslip = Me._ddx.LoadCached(Of melredor.Employee.Emp_Payslip)(Me._payslipno)
        Else
            Me._Payslip = Me._ddx.Load(Of melredor.Employee.Emp_Payslip)(Me._payslipno)
        End If
    End Sub
    ''' <summary>
    ''' Sets the relation from an object instead of a key. This path skips PropertyModify and the
    ''' existence check and only fires PropertyHasChanged for payslipno.
    ''' </summary>
    Public Sub setPayslip(ob As melredor.Employee.Emp_Payslip)
        Dim changed_ = False
        ' Provisional flag: True when nothing was loaded or a different instance was loaded. It
        ' decides the outcome only when ob is Nothing; for a non-null ob the key comparison below
        ' overrides it.
        If Me.isloadedPayslip Then
            If Not Me.Payslip Is ob Then changed_ = True Else changed_ = False
        Else
            changed_ = True
        End If
        Me._Payslip = ob
        If ob Is Nothing Then
            Me._payslipno = Nothing
        Else
            ' Example: payslipno 7 and ob with key 7 gives no notification, though the cached
            ' instance is still replaced by ob. ob with key 9 stores 9 and notifies.
            ' Convert.ToInt32 throws if ob's key cannot convert to an integer.
            If Not Me._payslipno Is Nothing AndAlso Me._payslipno = ob.__primarykey Then
                changed_ = False
            Else
                Me._payslipno = Convert.ToInt32(ob.__primarykey)
                changed_ = True
            End If
        End If
        If changed_ Then Me.PropertyHasChanged("payslipno")
    End Sub
    Private _taxcodeno As Nullable(Of Integer)
    ''' <summary>
    ''' Follows the same zero-to-Nothing, change-detection and existence-check rules as payslipno,
    ''' against the tax income code records.
    ''' </summary>
    <DataMember()> Public Overridable Property taxcodeno() As Nullable(Of Integer)
        Get
            Return Me._taxcodeno
        End Get
        Set(value As Nullable(Of Integer))
            If value = 0 Then : value = Nothing : End If
            Dim changed_ As Boolean = False
            value = PropertyModify("taxcodeno", value)
            If Not value Is Nothing AndAlso Not value.Equals(_taxcodeno) Then
                changed_ = True
            ElseIf Not value Is Nothing AndAlso value.Equals(_taxcodeno) Then
                'no change
            ElseIf value Is Nothing AndAlso Not Me._taxcodeno Is Nothing Then
                changed_ = True
            End If
            If changed_ Then
                If Not _ddx Is Nothing Then If Not value Is Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Employee.Emp_Taxincomecodes)(value) Then Throw New DatabaseNotFoundException(String.Format("EMP_TAXINCOMECODES #{0} Does Not Exist In Database [Emp_Payslip_Companycontrib]", value))
                ' Clears the cached tax code so Taxcode cannot serve a record for the old key.
                Me._Taxcode = Nothing
                Me._taxcodeno = value
                Me.PropertyHasChanged("taxcodeno")
            End If
        End Set
    End Property
    Private _Taxcode As melredor.Employee.Emp_Taxincomecodes = Nothing
    ''' <summary>
    ''' Lazy like Payslip: Nothing without a key, auto-loads when __AutoLoad is on, and otherwise
    ''' throws until loadTaxcode has run.
    ''' </summary>
    <JsonIgnore()> <IgnoreDataMember()> <Browsable(True)> Public Overridable ReadOnly Property Taxcode() As melredor.Employee.Emp_Taxincomecodes
        Get
            If Me._taxcodeno Is Nothing Then Return Nothing
            If Me._Taxcode Is Nothing Then
                If __AutoLoad Then
                    loadTaxcode()
                Else
                    Throw New Exception("Attempted to access Taxcode before calling loadTaxcode [EMP_TAXINCOMECODES]")
                End If
            End If
            Return Me._Taxcode
        End Get
    End Property
    Public ReadOnly Property taxcodeno_NiceID() As String
        Get
            If Me.taxcodeno Is Nothing Then Return Nothing
            Return Me.taxcodeno.ToString
        End Get
    End Property
    Public Function isloadedTaxcode() As Boolean
        If Me._Taxcode Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadTaxcode()
        Me._Taxcode = Nothing
    End Sub
    ''' <summary>
    ''' Skips the fetch when the cached tax code already matches taxcodeno and reload is False.
    ''' Otherwise it fetches through Load or LoadCached.
    ''' </summary>
    Public Sub loadTaxcode(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        If Me._ddx Is Nothing Then If __AutoLoad Then Exit Sub Else Throw New Exception("_ddx DataContext not set - loadTaxcode")
        If Me._taxcodeno Is Nothing Then Me._Taxcode = Nothing : Exit Sub

        If Not (Me._Taxcode Is Nothing) Then
            If Not reload Then
                If Not Me._Taxcode Is Nothing AndAlso Me._Taxcode.__primarykey = Me._taxcodeno Then
                    Exit Sub
                End If
            End If
        End If

        If cached Then
            Me._Taxcode = Me._ddx.LoadCached(Of melredor.Employee.Emp_Taxincomecodes)(Me._taxcodeno)
        Else
            Me._Taxcode = Me._ddx.Load(Of melredor.Employee.Emp_Taxincomecodes)(Me._taxcodeno)
        End If
    End Sub
    ''' <summary>
    ''' An object-based setter with the same outcome as setPayslip: the key is taken from ob, and a
    ''' notification is raised only when the stored key actually changes or ob clears a relation
    ''' that was not loaded or loaded as another instance.
    ''' </summary>
    Public Sub setTaxcode(ob As melredor.Employee.Emp_Taxincomecodes)
        Dim changed_ = False
        If Me.isloadedTaxcode Then
            If Not Me.Taxcode Is ob Then changed_ = True Else changed_ = False
        Else
            changed_ = True
        End If
        Me._Taxcode = ob
        If ob Is Nothing Then
            Me._taxcodeno = Nothing
        Else
            If Not Me._taxcodeno Is Nothing AndAlso Me._taxcodeno = ob.__primarykey Then
                changed_ = False
            Else
                Me._taxcodeno = Convert.ToInt32(ob.__primarykey)
                changed_ = True
            End If
        End If
        If changed_ Then Me.PropertyHasChanged("taxcodeno")
    End Sub
    Private _glaccno As Nullable(Of Integer)
    ''' <summary>
    ''' Holds the first general ledger account reference. A zero means no account, and the account
    ''' must exist when foreign checks apply.
    ''' </summary>
    <DataMember()> Public Overridable Property glaccno() As Nullable(Of Integer)
        Get
            Return Me._glaccno
        End Get
        Set(value As Nullable(Of Integer))
            If value = 0 Then : value = Nothing : End If
            Dim changed_ As Boolean = False
            value = PropertyModify("glaccno", value)
            If Not value Is Nothing AndAlso Not value.Equals(_glaccno) Then
                changed_ = True
            ElseIf Not value Is Nothing AndAlso value.Equals(_glaccno) Then
                'no change
            ElseIf value Is Nothing AndAlso Not Me._glaccno Is Nothing Then
                changed_ = True
            End If
            If changed_ Then
                If Not _ddx Is Nothing Then If Not value Is Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.GL.Glaccount)(value) Then Throw New DatabaseNotFoundException(String.Format("GLACCOUNT #{0} Does Not Exist In Database [Emp_Payslip_Companycontrib]", value))
                ' Only this relation's cache is cleared. The payment account below keeps its own
                ' cache even when both keys point at the same account.
                Me._Glacc = Nothing
                Me._glaccno = value
                Me.PropertyHasChanged("glaccno")
            End If
        End Set
    End Property
    Private _Glacc As melredor.GL.Glaccount = Nothing
    ''' <summary>
    ''' Throws until loadGlacc has run when __AutoLoad is off.
    ''' </summary>
    <JsonIgnore()> <IgnoreDataMember()> <Browsable(True)> Public Overridable ReadOnly Property Glacc() As melredor.GL.Glaccount
        Get
            If Me._glaccno Is Nothing Then Return Nothing
            If Me._Glacc Is Nothing Then
                If __AutoLoad Then
                    loadGlacc()
                Else
                    Throw New Exception("Attempted to access Glacc before calling loadGlacc [GLACCOUNT]")
                End If
            End If
            Return Me._Glacc
        End Get
    End Property
    Public ReadOnly Property glaccno_NiceID() As String
        Get
            If Me.glaccno Is Nothing Then Return Nothing
            Return Me.glaccno.ToString
        End Get
    End Property
    Public Function isloadedGlacc() As Boolean
        If Me._Glacc Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadGlacc()
        Me._Glacc = Nothing
    End Sub
    ''' <summary>
    ''' Loads the account for glaccno, reusing a cached one whose key still matches unless reload is
    ''' set.
    ''' </summary>
    Public Sub loadGlacc(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        If Me._ddx Is Nothing Then If __AutoLoad Then Exit Sub Else Throw New Exception("_ddx DataContext not set - loadGlacc")
        If Me._glaccno Is Nothing Then Me._Glacc = Nothing : Exit Sub

        If Not (Me._Glacc Is Nothing) Then
            If Not reload Then
                If Not Me._Glacc Is Nothing AndAlso Me._Glacc.__primarykey = Me._glaccno Then
                    Exit Sub
                End If
            End If
        End If

        If cached Then
            Me._Glacc = Me._ddx.LoadCached(Of melredor.GL.Glaccount)(Me._glaccno)
        Else
            Me._Glacc = Me._ddx.Load(Of melredor.GL.Glaccount)(Me._glaccno)
        End If
    End Sub
    ''' <summary>
    ''' Updates both the cached account and glaccno from ob. Passing Nothing clears the key.
    ''' </summary>
    Public Sub setGlacc(ob As melredor.GL.Glaccount)
        Dim changed_ = False
        If Me.isloadedGlacc Then
            If Not Me.Glacc Is ob Then changed_ = True Else changed_ = False
        Else
            changed_ = True
        End If
        Me._Glacc = ob
        If ob Is Nothing Then
            Me._glaccno = Nothing
        Else
            If Not Me._glaccno Is Nothing AndAlso Me._glaccno = ob.__primarykey Then
                changed_ = False
            Else
                Me._glaccno = Convert.ToInt32(ob.__primarykey)
                changed_ = True
            End If
        End If
        If changed_ Then Me.PropertyHasChanged("glaccno")
    End Sub
    Private _payment_glaccno As Nullable(Of Integer)
    ''' <summary>
    ''' A second, independent account reference with its own key, cache and notifications. Setting
    ''' glaccno never changes payment_glaccno, even when both hold the same account.
    ''' </summary>
    <DataMember()> Public Overridable Property payment_glaccno() As Nullable(Of Integer)
        Get
            Return Me._payment_glaccno
        End Get
        Set(value As Nullable(Of Integer))
            If value = 0 Then : value = Nothing : End If
            Dim changed_ As Boolean = False
            value = PropertyModify("payment_glaccno", value)
            If Not value Is Nothing AndAlso Not value.Equals(_payment_glaccno) Then
                changed_ = True
            ElseIf Not value Is Nothing AndAlso value.Equals(_payment_glaccno) Then
                'no change
            ElseIf value Is Nothing AndAlso Not Me._payment_glaccno Is Nothing Then
                changed_ = True
            End If
            If changed_ Then
                If Not _ddx Is Nothing Then If Not value Is Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.GL.Glaccount)(value) Then Throw New DatabaseNotFoundException(String.Format("GLACCOUNT #{0} Does Not Exist In Database [Emp_Payslip_Companycontrib]", value))
                ' Invalidates only the payment account cache.
                Me._Payment_Glacc = Nothing
                Me._payment_glaccno = value
                Me.PropertyHasChanged("payment_glaccno")
            End If
        End Set
    End Property
    Private _Payment_Glacc As melredor.GL.Glaccount = Nothing
    ''' <summary>
    ''' Behaves like Glacc but is backed by payment_glaccno and _Payment_Glacc.
    ''' </summary>
    <JsonIgnore()> <IgnoreDataMember()> <Browsable(True)> Public Overridable ReadOnly Property Payment_Glacc() As melredor.GL.Glaccount
        Get
            If Me._payment_glaccno Is Nothing Then Return Nothing
            If Me._Payment_Glacc Is Nothing Then
                If __AutoLoad Then
                    loadPayment_Glacc()
                Else
                    Throw New Exception("Attempted to access Payment_Glacc before calling loadPayment_Glacc [GLACCOUNT]")
                End If
            End If
            Return Me._Payment_Glacc
        End Get
    End Property
    Public ReadOnly Property payment_glaccno_NiceID() As String
        Get
            If Me.payment_glaccno Is Nothing Then Return Nothing
            Return Me.payment_glaccno.ToString
        End Get
    End Property
    Public Function isloadedPayment_Glacc() As Boolean
        If Me._Payment_Glacc Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadPayment_Glacc()
        Me._Payment_Glacc = Nothing
    End Sub
    ''' <summary>
    ''' Same early-exit and reload rules as loadGlacc, applied to the payment account.
    ''' </summary>
    Public Sub loadPayment_Glacc(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        If Me._ddx Is Nothing Then If __AutoLoad Then Exit Sub Else Throw New Exception("_ddx DataContext not set - loadPayment_Glacc")
        If Me._payment_glaccno Is Nothing Then Me._Payment_Glacc = Nothing : Exit Sub

        If Not (Me._Payment_Glacc Is Nothing) Then
            If Not reload Then
                If Not Me._Payment_Glacc Is Nothing AndAlso Me._Payment_Glacc.__primarykey = Me._payment_glaccno Then
                    Exit Sub
                End If
            End If
        End If

        If cached Then
            Me._Payment_Glacc = Me._ddx.LoadCached(Of melredor.GL.Glaccount)(Me._payment_glaccno)
        Else
            Me._Payment_Glacc = Me._ddx.Load(Of melredor.GL.Glaccount)(Me._payment_glaccno)
        End If
    End Sub
    ''' <summary>
    ''' Object-based setter for the payment account. It bypasses PropertyModify and the existence
    ''' check, like the other set helpers.
    ''' </summary>
    Public Sub setPayment_Glacc(ob As melredor.GL.Glaccount)
        Dim changed_ = False
        If Me.isloadedPayment_Glacc Then
            If Not Me.Payment_Glacc Is ob Then changed_ = True Else changed_ = False
        Else
            changed_ = True
        End If
        Me._Payment_Glacc = ob
        If ob Is Nothing Then
            Me._payment_glaccno = Nothing
        Else
            If Not Me._payment_glaccno Is Nothing AndAlso Me._payment_glaccno = ob.__primarykey Then
                changed_ = False
            Else
                Me._payment_glaccno = Convert.ToInt32(ob.__primarykey)
                changed_ = True
            End If
        End If
        If changed_ Then Me.PropertyHasChanged("payment_glaccno")
    End Sub
    Private _tag As String
    <DataMember()> Public Overridable Property tag() As String
        Get
            Return Me._tag
        End Get
        Set(ByVal value As String)
            Dim changed_ As Boolean = False
            ' Longer strings are cut to their first 255 characters, so a 300-character tag keeps
            ' characters 0 to 254. Truncation itself marks the property changed.
            If Not value Is Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                changed_ = True
            End If
            value = PropertyModify("tag", value)
            ' Comparison uses String.Equals, which is ordinal and case-sensitive, so changing only
            ' the letter case counts as a change. Nothing replacing a non-null tag is a change;
            ' Nothing over Nothing is not.
            If value Is Nothing Then
                If Not Me._tag Is Nothing Then changed_ = True
            ElseIf Not value.Equals(Me._tag) Then
                changed_ = True
            End If

            If changed_ Then
                _tag = value
                PropertyHasChanged("tag")

            End If
        End Set
    End Property
    Private _description As String
    <DataMember()> Public Overridable Property description() As String
        Get
            Return Me._description
        End Get
        Set(ByVal value As String)
            Dim changed_ As Boolean = False
            ' Same 255-character cut and change rules as tag.
            If Not value Is Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                changed_ = True
            End If
            value = PropertyModify("description", value)
            If value Is Nothing Then
                If Not Me._description Is Nothing Then changed_ = True
            ElseIf Not value.Equals(Me._description) Then
                changed_ = True
            End If

            If changed_ Then
                _description = value
                PropertyHasChanged("description")

            End If
        End Set
    End Property
    Private _amount As Decimal
    <DataMember()> Public Overridable Property amount() As Decimal
        Get
            Return Me._amount
        End Get
        Set(ByVal value As Decimal)
            Dim changed_ As Boolean = False
            ' Values above or below the bounds that Main gives for precision 12 and scale 2 are
            ' clamped to the nearest bound. The clamp is skipped while an attached data context is
            ' loading, so loaded data passes through as read. Without a data context the clamp
            ' always applies.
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
            value = PropertyModify("amount", value)
            ' The comparison uses the value after clamping and PropertyModify, so setting an
            ' out-of-range number twice notifies only once.
            If Not _amount = value Then changed_ = True

            If changed_ Then
                _amount = value
                PropertyHasChanged("amount")

            End If
        End Set
    End Property


    ''' <summary>
    ''' Maps column names to types for SanitizeDictionary. The related-object names are listed as
    ''' well, typed like their key columns. The initial capacity of 8 is only a sizing hint; the
    ''' dictionary grows to hold all entries.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim tmp As New Dictionary(Of String, Type)(8)
        tmp("pkno") = GetType(Integer)
        tmp("payslipno") = GetType(Nullable(Of Integer))
        tmp("Payslip") = GetType(Nullable(Of Integer))
        tmp("taxcodeno") = GetType(Nullable(Of Integer))
        tmp("Taxcode") = GetType(Nullable(Of Integer))
        tmp("glaccno") = GetType(Nullable(Of Integer))
        tmp("Glacc") = GetType(Nullable(Of Integer))
        tmp("payment_glaccno") = GetType(Nullable(Of Integer))
        tmp("Payment_Glacc") = GetType(Nullable(Of Integer))
        tmp("tag") = GetType(String)
        tmp("description") = GetType(String)
        tmp("amount") = GetType(Decimal)
        Return tmp
    End Function
    ''' <summary>
    ''' Filters an incoming dictionary against _Fields before it is applied; _FromDictionary uses
    ''' this when sanitize is True.
    ''' </summary>
    Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields, dict)
    End Function
    ''' <summary>
    ''' Keys missing from dict leave their fields untouched, so a partial dictionary updates only
    ''' what it carries. No setter runs, so nothing is truncated, clamped or checked, and no change
    ''' is raised.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim tmp_result As Object = Nothing
        If dict.TryGetValue("pkno", tmp_result) Then
            ' DBNull clears the field; for pkno and amount, assigning Nothing stores zero, the
            ' value-type default. Other values are converted implicitly from Object, so an
            ' incompatible type throws at that assignment.
            If tmp_result Is DBNull.Value Then _pkno = Nothing : Else _pkno = tmp_result
        End If
        If dict.TryGetValue("payslipno", tmp_result) Then
            ' A zero key from a dictionary is stored as-is, unlike the payslipno setter, which
            ' turns zero into Nothing.
            If tmp_result Is DBNull.Value Then _payslipno = Nothing : Else _payslipno = tmp_result
        End If
        If dict.TryGetValue("taxcodeno", tmp_result) Then
            If tmp_result Is DBNull.Value Then _taxcodeno = Nothing : Else _taxcodeno = tmp_result
        End If
        If dict.TryGetValue("glaccno", tmp_result) Then
            If tmp_result Is DBNull.Value Then _glaccno = Nothing : Else _glaccno = tmp_result
        End If
        If dict.TryGetValue("payment_glaccno", tmp_result) Then
            If tmp_result Is DBNull.Value Then _payment_glaccno = Nothing : Else _payment_glaccno = tmp_result
        End If
        If dict.TryGetValue("tag", tmp_result) Then
            If tmp_result Is DBNull.Value Then _tag = Nothing : Else _tag = tmp_result
        End If
        If dict.TryGetValue("description", tmp_result) Then
            If tmp_result Is DBNull.Value Then _description = Nothing : Else _description = tmp_result
        End If
        If dict.TryGetValue("amount", tmp_result) Then
            ' Amount is taken without the precision clamp that the amount setter and
            ' _FromSQLReader apply.
            If tmp_result Is DBNull.Value Then _amount = Nothing : Else _amount = tmp_result
        End If
    End Sub
    ''' <summary>
    ''' Exports the eight column fields only, never cached related objects. Empty nullable keys come
    ''' out as Nothing rather than DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        Dim tmp As New Dictionary(Of String, Object)(8)
        tmp("pkno") = _pkno
        tmp("payslipno") = _payslipno
        tmp("taxcodeno") = _taxcodeno
        tmp("glaccno") = _glaccno
        tmp("payment_glaccno") = _payment_glaccno
        tmp("tag") = _tag
        tmp("description") = _description
        tmp("amount") = _amount
        Return tmp
    End Function
    ''' <summary>
    ''' colidx maps column names to reader ordinals. Columns absent from it leave their fields
    ''' unchanged, so a narrower select fills only the fields it returned.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
        Dim tmp_ordinal As Integer = Nothing
        If colidx.TryGetValue("pkno", tmp_ordinal) Then
            ' SQL NULL stores zero for pkno and Nothing for the nullable keys. GetInt32 expects an
            ' integer column and does not convert other types.
            If reader.IsDBNull(tmp_ordinal) Then _pkno = Nothing : Else _pkno = reader.GetInt32(tmp_ordinal)
        End If
        If colidx.TryGetValue("payslipno", tmp_ordinal) Then
            If reader.IsDBNull(tmp_ordinal) Then _payslipno = Nothing : Else _payslipno = reader.GetInt32(tmp_ordinal)
        End If
        If colidx.TryGetValue("taxcodeno", tmp_ordinal) Then
            If reader.IsDBNull(tmp_ordinal) Then _taxcodeno = Nothing : Else _taxcodeno = reader.GetInt32(tmp_ordinal)
        End If
        If colidx.TryGetValue("glaccno", tmp_ordinal) Then
            If reader.IsDBNull(tmp_ordinal) Then _glaccno = Nothing : Else _glaccno = reader.GetInt32(tmp_ordinal)
        End If
        If colidx.TryGetValue("payment_glaccno", tmp_ordinal) Then
            If reader.IsDBNull(tmp_ordinal) Then _payment_glaccno = Nothing : Else _payment_glaccno = reader.GetInt32(tmp_ordinal)
        End If
        If colidx.TryGetValue("tag", tmp_ordinal) Then
            ' GetString returns the text whole, so stored values longer than 255 characters are
            ' not cut here as the tag and description setters would cut them.
            If reader.IsDBNull(tmp_ordinal) Then _tag = Nothing : Else _tag = reader.GetString(tmp_ordinal)
        End If
        If colidx.TryGetValue("description", tmp_ordinal) Then
            If reader.IsDBNull(tmp_ordinal) Then _description = Nothing : Else _description = reader.GetString(tmp_ordinal)
        End If
        If colidx.TryGetValue("amount", tmp_ordinal) Then
            ' Math.Min caps the value at the upper precision bound; no lower bound is applied on
            ' this path. SQL NULL gives zero, because Decimal is a value type.
            If reader.IsDBNull(tmp_ordinal) Then _amount = Nothing : Else _amount = Math.Min(reader.GetDecimal(tmp_ordinal), Main.MaxValuePrecisionScale(12, 2))
        End If
    End Sub
End Class
End Namespace
