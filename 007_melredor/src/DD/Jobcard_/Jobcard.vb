' Maps one JOBCARD table row onto a data object for the DDbase framework, with jobno as the
' primary key. Each column property setter adjusts the incoming value first. Decimals are clamped
' to their precision and scale, strings are cut to the column length, and a zero foreign key
' becomes empty. The value then passes through PropertyModify, is compared with the stored value,
' and raises PropertyHasChanged only on a real change. Each foreign key has a lazily loaded
' related object that is cached in a paired field, read through a property and managed with load,
' unload, isloaded and set methods. All loading goes through the _ddx context, which must be set
' before related objects can be fetched unless __AutoLoad is on.
Option Explicit On
Imports melredor.Utils

Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Newtonsoft.Json
Imports melredor.DD.Application

Namespace DD.Jobcard_

<Serializable()> _
<DataContract()> _
Partial Public Class Jobcard
    Inherits DDbase

    ''' <summary>
    ''' Table name the base class uses to address this entity; it is excluded from serialization
    ''' like the other framework members.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "JOBCARD"
        End Get
    End Property

    ''' <summary>
    ''' The generic primary key simply forwards to jobno, so writes through __primarykey go through
    ''' the jobno setter and its PropertyModify and change notification.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            Return jobno
        End Get
        Set(ByVal Value As Object)
            jobno = Value
        End Set
    End Property

    ''' <summary>
    ''' Column name matching __primarykey, kept in step with the jobno property used above.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "jobno"
        End Get
    End Property


    '---READ ONLY - primary key numberic identifer must be assigned by the database table---
    Public ReadOnly Property jobno_NiceID() As String
        Get
            ' Never empty: jobno is a non-nullable Integer, so an unsaved row yields its default
            ' of 0 as "0".
            Return jobno.ToString
        End Get
    End Property
    '-------------------------------------------------------------------
    Private _jobno As Integer
    Private _aktief As Boolean
    Private _amount_cash As Decimal
    Private _amountfixed As Decimal
    Private _branchno As System.Nullable(Of Int32)
    Private _Branch As Global.melredor.Common.C_Branches = Nothing
    Private _change As Decimal
    Private _checkbyno As System.Nullable(Of Int32)
    Private _Checkby As Global.melredor.Employee.Employees = Nothing
    Private _completed As Boolean
    Private _contact As String
    Private _contact_telno As String
    Private _contact_email As String
    Private _counterreading As Decimal
    Private _custno As System.Nullable(Of Int32)
    Private _Cust As Global.melredor.Customer.Dbmaster = Nothing
    Private _customer_address As String
    Private _customer_vatno As String
    Private _customer_name As String
    Private _customerserviceitemno As System.Nullable(Of Int32)
    Private _Customerserviceitem As Global.melredor.Customer.Db_Serviceitems = Nothing
    Private _dateclientfetch As System.Nullable(Of DateTime)
    Private _datecompleted As System.Nullable(Of DateTime)
    Private _datein As System.Nullable(Of DateTime)
    Private _datestart As System.Nullable(Of DateTime)
    Private _editdate As System.Nullable(Of DateTime)
    Private _employeeno As System.Nullable(Of Int32)
    Private _Employee As Global.melredor.Employee.Employees = Nothing
    Private _exported As Int32
    Private _grvno As System.Nullable(Of Int32)
    Private _Grv As Global.melredor.Stock.St_Goods_Receiving = Nothing
    Private _internaljob As Boolean
    Private _invoiceno As System.Nullable(Of Int32)
    Private _Invoice As Global.melredor.Invoice.Inv_Invoice = Nothing
    Private _istemplate As Boolean
    Private _jobcardtype As String
    Private _memo As String
    Private _namefetch As String
    Private _note1 As String
    Private _note2 As String
    Private _orderclient As String
    Private _projectno As System.Nullable(Of Int32)
    Private _Project As Global.melredor.Common.C_Projects = Nothing
    Private _quoteno As System.Nullable(Of Int32)
    Private _Quote As Global.melredor.Quote.Quote = Nothing
    Private _serverno As Int32
    Private _serviceenquiry As Boolean
    Private _statusno As System.Nullable(Of Int32)
    Private _Status As Global.melredor.Jobcard_.Jobstatus = Nothing
    Private _technicianno As System.Nullable(Of Int32)
    Private _Technician As Global.melredor.Employee.Employees = Nothing
    Private _timepromised As System.Nullable(Of DateTime)
    Private _timetableno As Int32
    Private _total_exc As Decimal
    Private _total_inc As Decimal
    Private _total_tax As Decimal
    Private _typeno As System.Nullable(Of Int32)
    Private _Type As Global.melredor.Jobcard_.Jobtypes = Nothing
    Private _usereditno As System.Nullable(Of Int32)
    Private _Useredit As Global.melredor.Employee.Employees = Nothing
    Private _amount_cheque As Decimal
    Private _amount_creditcard As Decimal
    Private _amount_debitcard As Decimal
    Private _amount_directbank As Decimal
    Private _amount_onaccount As Decimal
    Private _amount_tendered As Decimal
    Private _amount_voucher As Decimal
    Private _amount_3rdparty_finance As Decimal
    Private _amount_other As Decimal
    Private _voucher_no As String
    Private _chequeno As String
    Private _discount_amount As Decimal
    Private _discount_percent As Decimal
    Private _due As Decimal
    Private _rounding As Decimal
    Private _cancelled As Boolean
    Private _binno As System.Nullable(Of Int32)
    Private _Bin As Global.melredor.Stock.Stbinlocations = Nothing
    Private _is_ready_for_collection As Boolean
    Private _comeback_ofno As System.Nullable(Of Int32)
    ''' <summary>
    ''' Self-reference: a job card can point to another job card through _comeback_ofno.
    ''' </summary>
    Private _Comeback_Of As Global.melredor.Jobcard_.Jobcard = Nothing
    Private _directbank_bankglaccno As System.Nullable(Of Int32)
    Private _Directbank_Bankglacc As Global.melredor.GL.Glaccount = Nothing
    Private _estimated_hours_labour As Decimal
    Private _taxsystemno As System.Nullable(Of Int32)
    Private _Taxsystem As Global.melredor.Common.C_Tax_System = Nothing
    Private _use_freehand_detail As Boolean
    Private _freehand_detail_description As String
    Private _sending_warehouseno As System.Nullable(Of Int32)
    Private _Sending_Warehouse As Global.melredor.Stock.Stock_Warehouse = Nothing
    Private _custom_str_1 As String
    Private _custom_str_2 As String
    Private _custom_str_3 As String
    Private _custom_str_4 As String
    Private _custom_bool_1 As Boolean
    Private _custom_bool_2 As Boolean
    Private _auditno As System.Nullable(Of Int32)
    Private _Audit As Global.melredor.Common.C_Audit_Trail = Nothing
    Private _internal_glaccno As System.Nullable(Of Int32)
    Private _Internal_Glacc As Global.melredor.GL.Glaccount = Nothing
    Private _customer_delivery_address As String
    Private _is_deposit_paid As Boolean
    Private _inv_3rdparty_financeno As System.Nullable(Of Int32)
    Private _Inv_3Rdparty_Finance As Global.melredor.Invoice.Inv_3Rdparty_Finance = Nothing
    Private _signature_image As Byte()
    Private _signature_data As String
    Private _can_be_fulfilled As Boolean
    Private _paidbyno As System.Nullable(Of Int32)
    Private _Paidby As Global.melredor.Customer.Dbmaster = Nothing
    Private _due_date As System.Nullable(Of DateTime)
    Private _allow_belowminstgroupmarkup As Boolean
    Private _customer_billing_addressno As System.Nullable(Of Int32)
    Private _Customer_Billing_Address As Global.melredor.Customer.Dbmasteraddress = Nothing
    Private _customer_delivery_addressno As System.Nullable(Of Int32)
    Private _Customer_Delivery_Address_Object As Global.melredor.Customer.Dbmasteraddress = Nothing
    Private _rep2no As System.Nullable(Of Int32)
    Private _Rep2 As Global.melredor.Employee.Employees = Nothing
    Private _deposit_amount_paid As Decimal
    ''' <summary>
    ''' Key setter with no range check and no zero-to-null mapping, unlike the foreign keys, because
    ''' the key comes from the database.
    ''' </summary>
    <DataMemberAttribute()> _
    Public Overridable Property jobno() As Integer
        Get
            Return _jobno
        End Get
        Set(ByVal Value As Integer)

            Dim isChanged As Boolean = False
             
            ' PropertyModify runs before the comparison, so whatever value it returns is the one
            ' compared, stored and reported.
            Value = Me.PropertyModify("jobno", Value)
            If Me._jobno <> Value Then
                isChanged = True
            End If

            If isChanged Then
                Me._jobno = Value
                ' Notification fires only when the stored value actually differs, so setting the
                ' same value twice raises nothing.
                PropertyHasChanged("jobno")
            End If
        End Set
    End Property
    <DataMemberAttribute()> _
    Public Overridable Property aktief() As Boolean
        Get
            Return _aktief
        End Get
        Set(ByVal Value As Boolean)

            Dim isChanged As Boolean = False
             
            ' Booleans have no range to enforce, so the only step before comparison is the
            ' PropertyModify hook.
            Value = Me.PropertyModify("aktief", Value)
            If Me._aktief <> Value Then
                isChanged = True
            End If

            If isChanged Then
                Me._aktief = Value
                PropertyHasChanged("aktief")
            End If
        End Set
    End Property
    <DataMemberAttribute()> _
    Public Overridable Property amount_cash() As Decimal
        Get
            Return _amount_cash
        End Get
        Set(ByVal Value As Decimal)

            Dim isChanged As Boolean = False

            ' Values outside the range allowed by precision 12 and scale 2 are replaced by the
            ' nearest bound rather than rejected.
            If Value > Main.MaxValuePrecisionScale(12, 2) Then
                ' Clamping is skipped while _ddx is loading, so values read from the database are
                ' kept as they are; with no context at all, clamping always applies.
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    Value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If Value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    Value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If
            Value = Me.PropertyModify("amount_cash", Value)
            If Me._amount_cash <> Value Then
                isChanged = True
            End If

            If isChanged Then
                Me._amount_cash = Value
                PropertyHasChanged("amount_cash")
            End If
        End Set
    End Property
    <DataMemberAttribute()> _
    Public Overridable Property amountfixed() As Decimal
        Get
            Return _amountfixed
        End Get
        Set(ByVal Value As Decimal)

            Dim isChanged As Boolean = False

            ' Same clamping as amount_cash, but with precision 11, so the bound comes from (11, 2)
            ' instead of (12, 2).
            If Value > Main.MaxValuePrecisionScale(11, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    Value = Main.MaxValuePrecisionScale(11, 2)
                End If
            End If
            If Value < Main.MinValuePrecisionScale(11, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    Value = Main.MinValuePrecisionScale(11, 2)
                End If
            End If
            Value = Me.PropertyModify("amountfixed", Value)
            If Me._amountfixed <> Value Then
                isChanged = True
            End If

            If isChanged Then
                Me._amountfixed = Value
                PropertyHasChanged("amountfixed")
            End If
        End Set
    End Property
    <DataMemberAttribute()> _
    Public Overridable Property branchno() As System.Nullable(Of Int32)
        Get
            Return _branchno
        End Get
        Set(ByVal Value As System.Nullable(Of Int32))
            ' Not binds to the comparison, so this reads "has a value and equals 0". Setting
            ' branchno to 0 is therefore treated the same as clearing it.
            If Not Value.HasValue = False AndAlso Value = 0 Then
                Value = Nothing
            End If

            '-- FOREIGN KEY CHECK ALLOW FOR NULL OPTIONAL
            Dim isChanged As Boolean = False
             
            Value = Me.PropertyModify("branchno", Value)

            ' Empty to empty is no change; empty to a value or a value to a different value is a
            ' change. Equals handles the case where the stored key is empty.
            If Not Value.HasValue Then
                If _branchno.HasValue Then
                    isChanged = True
                End If
            Else
                If Not Value.Equals(_branchno) Then
                    isChanged = True
                End If
            End If

            If isChanged Then
                ' The existence check runs only for a real change to a non-empty key, with a
                ' context present and not loading. Loaded rows and cleared keys are never checked.
                If Not _ddx Is Nothing AndAlso Value.HasValue AndAlso Not _ddx._loading Then
                    'ensure foreign key exists
                    If __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Common.C_Branches)(Value) Then
                        ' Throwing here leaves _branchno and the cached _Branch untouched, because
                        ' both assignments come after the check.
                        Throw New DatabaseNotFoundException(String.Format("C_BRANCHES #{0} Does Not Exist In Database [Jobcard]", Value))
                    End If
                End If

                ' The cached object belongs to the old key, so it is dropped and the next Branch
                ' read loads it again for the new key.
                _Branch = Nothing
                Me._branchno = Value
                PropertyHasChanged("branchno")
            End If
        End Set
    End Property

    '--FOREIGN TABLE LINKED BY FOREIGN KEY - C_BRANCHES
    <System.ComponentModel.Browsable(True)> _
     <IgnoreDataMember(), JsonIgnore()> _
    Public Overridable ReadOnly Property Branch() As melredor.Common.C_Branches
        Get
            ' An empty key always gives Nothing without touching the context, even if __AutoLoad
            ' is on.
            If _branchno Is Nothing Then
                Return Nothing
            End If
            If _Branch Is Nothing Then
                ' Lazy path: with __AutoLoad on, the first read fetches the row. If loadBranch
                ' exits early because there is no context, the getter still returns Nothing.
                If __AutoLoad Then
                    loadBranch()
                Else
                    ' Without __AutoLoad, callers must call loadBranch first; reading too early is
                    ' an error rather than a silent database hit.
                    Throw New Exception("Attempted to access Branch before calling loadBranch [C_BRANCHES]")
                End If
            End If
            Return _Branch
        End Get
    End Property
    ''' <summary>
    ''' Goes through the branchno property, so an empty key gives Nothing rather than an empty
    ''' string.
    ''' </summary>
    Public ReadOnly Property branchno_NiceID() As String
        Get
            If branchno Is Nothing Then
                Return Nothing
            End If
            Return branchno.ToString
        End Get
    End Property

    ''' <summary>
    ''' Reports only whether an object is cached; it does not check that the cached object still
    ''' matches _branchno.
    ''' </summary>
    Public Function isloadedBranch() As Boolean
        If _Branch Is Nothing Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Drops only the cached object; the branchno key is left as it is, so the next Branch read
    ''' loads the row again or throws.
    ''' </summary>
    Public Sub unloadBranch()
        _Branch = Nothing
    End Sub
    ''' <summary>
    ''' Fetches the C_BRANCHES row for _branchno into _Branch. With reload the fetch always happens.
    ''' With cached the row comes from ddx.LoadCached instead of ddx.Load.
    ''' </summary>
    Public Sub loadBranch(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        'dont load if already exists
        Dim ddx = _ddx
        ' With no context, __AutoLoad turns the call into a silent no-op; otherwise it throws so a
        ' missing context is noticed.
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            End If
            Throw New Exception("_ddx DataContext not set - loadBranch")
        End If
        ' An empty key clears any stale cached object and skips the database entirely.
        If Not _branchno.HasValue Then
            _Branch = Nothing
            Exit Sub
        End If

        ' An already cached object is kept only when reload is False and its own primary key still
        ' equals _branchno. A mismatch falls through to a fresh load.
        If Not _Branch Is Nothing Then
            If Not reload Then


                If _Branch Is Nothing OrElse _Branch.__primarykey <> _branchno Then

                Else
                    Exit Sub
                End If
            End If
        End If

        ' The cached path returns before the plain Load, so the two are mutually exclusive.
        If cached Then
            _Branch = ddx.LoadCached(Of melredor.Common.C_Branches)(_branchno)
            Exit Sub
        End If
        _Branch = ddx.Load(Of melredor.Common.C_Branches)(_branchno)

    End Sub
    ''' <summary>
    ''' Sets the related object and the key together without the FK existence check, the
    ''' zero-to-null mapping or PropertyModify that the branchno setter applies.
    ''' </summary>
    Public Sub setBranch(ByVal ob As Global.melredor.Common.C_Branches)
        Dim isChanged As Boolean
        ' Start from reference identity: a different instance counts as a change, and if nothing
        ' was cached yet, any call counts as a change.
        If isloadedBranch() Then
            If Not Object.ReferenceEquals(Branch, ob) Then
                isChanged = True
            Else
                isChanged = False
            End If
        Else
            isChanged = True
        End If
        _Branch = ob
        ' Passing Nothing empties the key. When nothing was cached before, this still raises a
        ' change even if the key was already empty.
        If ob Is Nothing Then
            _branchno = Nothing
        Else
            ' Matching keys override the reference check, so handing in another instance of the
            ' same branch, for example a fresh copy with key 5 while _branchno is 5, raises no
            ' change.
            If _branchno.HasValue AndAlso _branchno = ob.__primarykey Then
                isChanged = False
            Else
                ' The key is taken from the object's __primarykey through Main.chkNullInt32.
                _branchno = Main.chkNullInt32(ob.__primarykey)
                isChanged = True
            End If
        End If
        ' The notification names the key column "branchno", not Branch, so listeners see the same
        ' event as a direct key change.
        If isChanged Then
            PropertyHasChanged("branchno")
        End If
    End Sub
    <DataMemberAttribute()> _
    Public Overridable Property change() As Decimal
        Get
            Return _change
        End Get
        Set(ByVal Value As Decimal)

            Dim isChanged As Boolean = False

            ' Same (12, 2) clamping as the other money fields; the clamping is bypassed only while
            ' loading.
            If Value > Main.MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    Value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If Value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    Value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If
            Value = Me.PropertyModify("change", Value)
            If Me._change <> Value Then
                isChanged = True
            End If

            If isChanged Then
                Me._change = Value
                PropertyHasChanged("change")
            End If
        End Set
    End Property
    <DataMemberAttribute()> _
    Public Overridable Property checkbyno() As System.Nullable(Of Int32)
        Get
            Return _checkbyno
        End Get
        Set(ByVal Value As System.Nullable(Of Int32))
            ' As with branchno, a key of 0 is stored as empty.
            If Not Value.HasValue = False AndAlso Value = 0 Then
                Value = Nothing
            End If

            '-- FOREIGN KEY CHECK ALLOW FOR NULL OPTIONAL
            Dim isChanged As Boolean = False
             
            Value = Me.PropertyModify("checkbyno", Value)

            If Not Value.HasValue Then
                If _checkbyno.HasValue Then
                    isChanged = True
                End If
            Else
                If Not Value.Equals(_checkbyno) Then
                    isChanged = True
                End If
            End If

            If isChanged Then
                ' An employee key that is set while not loading is checked against EMPLOYEES when
                ' __checkForeignExists is on.
                If Not _ddx Is Nothing AndAlso Value.HasValue AndAlso Not _ddx._loading Then
                    'ensure foreign key exists
                    If __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Employee.Employees)(Value) Then
                        Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Jobcard]", Value))
                    End If
                End If

                ' Drops the cached employee so that Checkby reloads for the new key.
                _Checkby = Nothing
                Me._checkbyno = Value
                PropertyHasChanged("checkbyno")
            End If
        End Set
    End Property

    '--FOREIGN TABLE LINKED BY FOREIGN KEY - EMPLOYEES
    <JsonIgnore(), System.ComponentModel.Browsable(True)> _
     <IgnoreDataMember()> _
    Public Overridable ReadOnly Property Checkby() As melredor.Employee.Employees
        Get
            ' Returns Nothing for an empty key, loads lazily under __AutoLoad, and otherwise
            ' requires loadCheckby first.
            If _checkbyno Is Nothing Then
                Return Nothing
            End If
            If _Checkby Is Nothing Then
                If __AutoLoad Then
                    loadCheckby()
                Else
                    Throw New Exception("Attempted to access Checkby before calling loadCheckby [EMPLOYEES]")
                End If
            End If
            Return _Checkby
        End Get
    End Property
    Public ReadOnly Property checkbyno_NiceID() As String
        Get
            If checkbyno Is Nothing Then
                Return Nothing
            End If
            Return checkbyno.ToString
        End Get
    End Property

    Public Function isloadedCheckby() As Boolean
        If _Checkby Is Nothing Then
            Return False
        End If
        Return True
    End Function

    Public Sub unloadCheckby()
        _Checkby = Nothing
    End Sub
    ''' <summary>
    ''' Same load rules as loadBranch: no context is a silent exit only under __AutoLoad, an empty
    ''' key clears the cache, and a cached object with a matching key is kept unless reload is set.
    ''' </summary>
    Public Sub loadCheckby(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        'dont load if already exists
        Dim ddx = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            End If
            Throw New Exception("_ddx DataContext not set - loadCheckby")
        End If
        If Not _checkbyno.HasValue Then
            _Checkby = Nothing
            Exit Sub
        End If

        If Not _Checkby Is Nothing Then
            If Not reload Then


                ' The object is not Nothing on this path, so the test reduces to a key comparison
                ' that decides between keeping the object and loading it again.
                If _Checkby Is Nothing OrElse _Checkby.__primarykey <> _checkbyno Then

                Else
                    Exit Sub
                End If
            End If
        End If

        If cached Then
            _Checkby = ddx.LoadCached(Of melredor.Employee.Employees)(_checkbyno)
            Exit Sub
        End If
        _Checkby = ddx.Load(Of melredor.Employee.Employees)(_checkbyno)

    End Sub
    ''' <summary>
    ''' Same as setBranch, but raises "checkbyno"; note that _Checkby and _Employee, _Technician,
    ''' _Useredit and _Rep2 are separate caches even though they hold the same type.
    ''' </summary>
    Public Sub setCheckby(ByVal ob As Global.melredor.Employee.Employees)
        Dim isChanged As Boolean
        If isloadedCheckby() Then
            If Not Object.ReferenceEquals(Checkby, ob) Then
                isChanged = True
            Else
                isChanged = False
            End If
        Else
            isChanged = True
        End If
        _Checkby = ob
        If ob Is Nothing Then
            _checkbyno = Nothing
        Else
            If _checkbyno.HasValue AndAlso _checkbyno = ob.__primarykey Then
                isChanged = False
            Else
                _checkbyno = Main.chkNullInt32(ob.__primarykey)
                isChanged = True
            End If
        End If
        If isChanged Then
            PropertyHasChanged("checkbyno")
        End If
    End Sub
    <DataMemberAttribute()> _
    Public Overridable Property completed() As Boolean
        Get
            Return _completed
        End Get
        Set(ByVal Value As Boolean)

            Dim isChanged As Boolean = False
             
            Value = Me.PropertyModify("completed", Value)
            If Me._completed <> Value Then
                isChanged = True
            End If

            If isChanged Then
                Me._completed = Value
                PropertyHasChanged("completed")
            End If
        End Set
    End Property
    <DataMemberAttribute()> _
    Public Overridable Property contact() As String
        Get
            Return _contact
        End Get
        Set(ByVal Value As String)
            Dim isChanged As Boolean = False
             
            ' Strings longer than the 80-character column are cut to their first 80 characters; an
            ' 85-character name keeps characters 0 to 79.
            If Not Value Is Nothing AndAlso Value.Length > 80 Then
                Value = Value.Substring(0, 80)
                ' A truncated value is always reported as changed, even when the cut text equals
                ' what is already stored.
                isChanged = True
            End If
            ' PropertyModify runs after truncation, so its result is stored without being cut
            ' again.
            Value = Me.PropertyModify("contact", Value)
            
            If Value Is Nothing Then
                If Not Me._contact Is Nothing Then
                    isChanged = True
                End If
            Else
                ' String.Equals compares ordinally, so a change in letter case alone counts as a
                ' change.
                If Not Value.Equals(Me._contact) Then
                    isChanged = True
                End If
            End If

            If isChanged Then
                Me._contact = Value
                PropertyHasChanged("contact")
            End If
        End Set
    End Property
    <DataMemberAttribute()> _
    Public Overridable Property contact_telno() As String
        Get
            Return _contact_telno
        End Get
        Set(ByVal Value As String)
            Dim isChanged As Boolean = False
             
            ' Telephone numbers are limited to 20 characters; anything longer is cut, and the cut
            ' forces a change notification.
            If Not Value Is Nothing AndAlso Value.Length > 20 Then
                Value = Value.Substring(0, 20)
                isChanged = True
            End If
            Value = Me.PropertyModify("contact_telno", Value)
            
            If Value Is Nothing Then
                If Not Me._contact_telno Is Nothing Then
                    isChanged = True
                End If
            Else
                If Not Value.Equals(Me._contact_telno) Then
                    isChanged = True
                End If
            End If

            If isChanged Then
                Me._contact_telno = Value
                PropertyHasChanged("contact_telno")
            End If
        End Set
    End Property
    <DataMemberAttribute()> _
    Public Overridable Property contact_email() As String
        Get
            Return _contact_email
        End Get
        Set(ByVal Value As String)
            Dim isChanged As Boolean = False
             
            ' The email column takes 200 characters, and longer input is truncated the same way.
            If Not Value Is Nothing AndAlso Value.Length > 200 Then
                Value = Value.Substring(0, 200)
                isChanged = True
            End If
            Value = Me.PropertyModify("contact_email", Value)
            
            If Value Is Nothing Then
                If Not Me._contact_email Is Nothing Then
                    isChanged = True
                End If
            Else
                If Not Value.Equals(Me._contact_email) Then
                    isChanged = True
                End If
            End If

            If isChanged Then
                Me._contact_email = Value
                PropertyHasChanged("contact_email")
            End If
        End Set
    End Property
    <DataMemberAttribute()> _
    Public Overridable Property counterreading() As Decimal
        Get
            Return _counterreading
        End Get
        Set(ByVal Value As Decimal)

            Dim isChanged As Boolean = False

            ' The counter reading keeps 4 decimal places, so the clamping bounds come from (12, 4)
            ' rather than the (12, 2) used by the money fields.
            If Value > Main.MaxValuePrecisionScale(12, 4) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    Value = Main.MaxValuePrecisionScale(12, 4)
                End If
            End If
            If Value < Main.MinValuePrecisionScale(12, 4) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    Value = Main.MinValuePrecisionScale(12, 4)
                End If
            End If
            Value = Me.PropertyModify("counterreading", Value)
            If Me._counterreading <> Value Then
                isChanged = True
            End If

            If isChanged Then
                Me._counterreading = Value
                PropertyHasChanged("counterreading")
            End If
        End Set
    End Property
    <DataMemberAttribute()> _
    Public Overridable Property custno() As System.Nullable(Of Int32)
        Get
            Return _custno
        End Get
        Set(ByVal Value As System.Nullable(Of Int32))
            ' Customer key: 0 becomes empty, and a non-empty change is checked against DBMASTER
            ' when not loading.
            If Not Value.HasValue = False AndAlso Value = 0 Then
                Value = Nothing
            End If

            '-- FOREIGN KEY CHECK ALLOW FOR NULL OPTIONAL
            Dim isChanged As Boolean = False
             
            Value = Me.PropertyModify("custno", Value)

            If Not Value.HasValue Then
                If _custno.HasValue Then
                    isChanged = True
                End If
            Else
                If Not Value.Equals(_custno) Then
                    isChanged = True
                End If
            End If

            If isChanged Then
                If Not _ddx Is Nothing AndAlso Value.HasValue AndAlso Not _ddx._loading Then
                    'ensure foreign key exists
                    If __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Customer.Dbmaster)(Value) Then
                        Throw New DatabaseNotFoundException(String.Format("DBMASTER #{0} Does Not Exist In Database [Jobcard]", Value))
                    End If
                End If

                ' The cached customer is cleared only once the existence check has passed.
                _Cust = Nothing
                Me._custno = Value
                PropertyHasChanged("custno")
            End If
        End Set
    End Property

    '--FOREIGN TABLE LINKED BY FOREIGN KEY - DBMASTER
    <System.ComponentModel.Browsable(True)> _
     <JsonIgnore()> _
     <IgnoreDataMember()> _
    Public Overridable ReadOnly Property Cust() As melredor.Customer.Dbmaster
        Get
            ' Returns Nothing for an empty custno. A missing customer is loaded lazily only under
            ' __AutoLoad; otherwise the read throws and names loadCust.
            If _custno Is Nothing Then
                Return Nothing
            End If
            If _Cust Is Nothing Then
                If __AutoLoad Then
                    loadCust()
                Else
                    Throw New Exception("Attempted to access Cust before calling loadCust [DBMASTER]")
                End If
            End If
            Return _Cust
        End Get
    End Property
    Public ReadOnly Property custno_NiceID() As String
        Get
            If custno Is Nothing Then
                Return Nothing
            End If
            Return custno.ToString
        End Get
    End Property

    Public Function isloadedCust() As Boolean
        If _Cust Is Nothing Then
            Return False
        End If
        Return True
    End Function

    Public Sub unloadCust()
        _Cust = Nothing
    End Sub
    ''' <summary>
    ''' Same load rules as loadBranch, loading a DBMASTER row; cached chooses LoadCached over Load.
    ''' </summary>
    Public Sub loadCust(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        'dont load if already exists
        Dim ddx = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            End If
            Throw New Exception("_ddx DataContext not set - loadCust")
        End If
        If Not _custno.HasValue Then
            _Cust = Nothing
            Exit Sub
        End If

        If Not _Cust Is Nothing Then
            If Not reload Then


                ' The cached customer is kept only if its primary key still equals _custno.
                If _Cust Is Nothing OrElse _Cust.__primarykey <> _custno Then

                Else
                    Exit Sub
                End If
            End If
        End If

        If cached Then
            _Cust = ddx.LoadCached(Of melredor.Customer.Dbmaster)(_custno)
            Exit Sub
        End If
        _Cust = ddx.Load(Of melredor.Customer.Dbmaster)(_custno)

    End Sub
    ''' <summary>
    ''' Sets _Cust and custno directly and raises "custno" when the key or the loaded instance
    ''' changes; no DBMASTER existence check is made here.
    ''' </summary>
    Public Sub setCust(ByVal ob As Global.melredor.Customer.Dbmaster)
        Dim isChanged As Boolean
        If isloadedCust() Then
            If Not Object.ReferenceEquals(Cust, ob) Then
                isChanged = True
            Else
                isChanged = False
            End If
        Else
            isChanged = True
        End If
        _Cust = ob
        If ob Is Nothing Then
            _custno = Nothing
        Else
            ' Same-key objects suppress the notification even when the instance differs.
            If _custno.HasValue AndAlso _custno = ob.__primarykey Then
                isChanged = False
            Else
                _custno = Main.chkNullInt32(ob.__primarykey)
                isChanged = True
            End If
        End If
        If isChanged Then
            PropertyHasChanged("custno")
        End If
    End Sub
    <DataMemberAttribute()> _
    Public Overridable Property customer_address() As String
        Get
            Return _customer_address
        End Get
        Set(ByVal Value As String)
            Dim isChanged As Boolean = False
             
            ' The address column takes up to 1000 characters; longer text is truncated and always
            ' raises a change.
            If Not Value Is Nothing AndAlso Value.Length > 1000 Then
                Value = Value.Substring(0, 1000)
                isChanged = True
            End If
            Value = Me.PropertyModify("customer_address", Value)
            
            If Value Is Nothing Then
                If Not Me._customer_address Is Nothing Then
                    isChanged = True
                End If
            Else
                If Not Value.Equals(Me._customer_address) Then
                    isChanged = True
                End If
            End If

            If isChanged Then
                Me._customer_address = Value
                PropertyHasChanged("customer_address")
            End If
        End Set
    End Property
    <DataMemberAttribute()> _
    Public Overridable Property customer_vatno() As String
        Get
            Return _customer_vatno
        End Get
        Set(ByVal Value As String)
            Dim isChanged As Boolean = False
             
            ' The VAT number is limited to 100 characters, with the same forced change on
            ' truncation.
            If Not Value Is Nothing AndAlso Value.Length > 100 Then
                Value = Value.Substring(0, 100)
                isChanged = True
            End If
            Value = Me.PropertyModify("customer_vatno", Value)
            
            If Value Is Nothing Then
                If Not Me._customer_vatno Is Nothing Then
                    isChanged = True
                End If
            Else
                If Not Value.Equals(Me._customer_vatno) Then
                    isChanged = True
                End If
            End If

            If isChanged Then
                Me._customer_vatno = Value
                PropertyHasChanged("customer_vatno")
            End If
        End Set
    End Property
    <DataMemberAttribute()> _
    Public Overridable Property customer_name() As String
        Get
            Return _customer_name
        End Get
        Set(ByVal Value As String)
            Dim isChanged As Boolean = False
             
            ' The customer name is also capped at 100 characters; it is held separately from the
            ' related Cust record and is not filled from it.
            If Not Value Is Nothing AndAlso Value.Length > 100 Then
                Value = Value.Substring(0, 100)
                isChanged = True
            End If
            Value = Me.PropertyModify("customer_name", Value)
            
            If Value Is Nothing Then
                If Not Me._customer_name Is Nothing Then
                    isChanged = True
                End If
            Else
                If Not Value.Equals(Me._customer_name) Then
                    isChanged = True
                End If
            End If

            If isChanged Then
                Me._customer_name = Value
                PropertyHasChanged("customer_name")
            End If
        End Set
    End Property
End Class
End Namespace
