' Represents one EMP_PAYSLIP row keyed by payslipno, with two optional foreign keys (employeeno,
' paymentrunno) whose related objects are fetched lazily through the _ddx context and cached in
' private fields. Every public setter sends the value through PropertyModify, compares it with the
' backing field and calls PropertyHasChanged only on a real change. Key setters clear the cached
' related object, and may check that the referenced row exists. Rows come in through
' _FromSQLReader or _FromDictionary, which write backing fields directly and so skip
' PropertyModify, change events, key checks and cache clearing. _ToDictionary writes the same
' stored fields back out.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

Namespace DD.Employee

<Serializable()> _
<DataContract()> _
Public Class Emp_Payslip
   Inherits DDbase

   ''' <summary>
   ''' Fields start at their defaults: payslipno, netpay and the custom integers are 0, and both
   ''' keys, both dates and all strings are Nothing.
   ''' </summary>
   Public Sub New()
   End Sub

   <IgnoreDataMember> _
   Public Overrides ReadOnly Property __table() As String
      Get
         Return "EMP_PAYSLIP"
      End Get
   End Property
   <IgnoreDataMember> _
   Public Overrides Property __primarykey() As Object
      Get
         ' Returns the boxed Integer, so a caller comparing keys compares an Object against the
         ' field's value.
         Return payslipno
      End Get
      Set(ByVal value As Object)
         ' Assigns through the payslipno setter, so PropertyModify and the change event apply; an
         ' Object that cannot be converted to Integer throws.
         payslipno = value
      End Set
   End Property
   <IgnoreDataMember> _
   Public Overrides ReadOnly Property __pkcolname() As String
      Get
         ' Must match the "payslipno" key used by _FromDictionary, _ToDictionary and
         ' _FromSQLReader.
         Return "payslipno"
      End Get
   End Property

   Public ReadOnly Property payslipno_NiceID() As String
      Get
         ' Never Nothing, because payslipno is a plain Integer; 42 gives "42" and an unset key
         ' gives "0".
         Return payslipno.ToString()
      End Get
   End Property


   <DataMember()> _
   Public Overridable Property payslipno() As Integer
      Get
         Return _payslipno
      End Get
      Set(ByVal value As Integer)
         Dim changed As Boolean = False
         ' The comparison below uses whatever PropertyModify returns, so a value rewritten to the
         ' current one raises no event.
         value = PropertyModify("payslipno", value)
         If _payslipno <> value Then changed = True

         If changed Then
            _payslipno = value
            PropertyHasChanged("payslipno")
         End If
      End Set
   End Property
   Private _payslipno As Integer
   <DataMember()> _
   Public Overridable Property employeeno() As Integer?
      Get
         Return _employeeno
      End Get
      Set(ByVal value As Integer?)
         ' A key of 0 is stored as "no employee". When value is Nothing, the comparison yields
         ' Nothing, which If treats as False, so Nothing passes through unchanged.
         If value = 0 Then value = Nothing

         Dim changed As Boolean = False
         value = PropertyModify("employeeno", value)
         If value Is Nothing Then
            If _employeeno IsNot Nothing Then changed = True
         Else
            ' Nullable Equals compares by value: 5 against a stored Nothing counts as a change,
            ' and 5 against a stored 5 does not.
            If Not value.Equals(_employeeno) Then changed = True
         End If

         If changed Then
            ' The database lookup runs only when a context is attached, the new key is not
            ' Nothing, the context is not loading, and __checkForeignExists is set.
            If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And _
               __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Employee.Employees)(CType(value, Nullable(Of Integer))) Then

               ' Thrown before any field is written, so a rejected key leaves the old key and the
               ' cached Employee as they were.
               Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Emp_Payslip]", value))
            End If

            ' Dropping the cache makes the next Employee read fetch the row for the new key
            ' instead of returning the object for the old one.
            _Employee = Nothing
            _employeeno = value
            PropertyHasChanged("employeeno")
         End If
      End Set
   End Property
   <Browsable(True)> _
   <JsonIgnore()> _
   <IgnoreDataMember()> _
   Public Overridable ReadOnly Property Employee() As Global.melredor.Employee.Employees
      Get
         ' Reading Employee with no key returns Nothing and never loads. With no cache and
         ' __AutoLoad off it throws, so loadEmployee must be called first. With __AutoLoad on but
         ' no context, loadEmployee exits quietly and this returns Nothing.
         If _employeeno Is Nothing Then Return Nothing
         If _Employee Is Nothing Then
            If __AutoLoad Then
               loadEmployee()
            Else
               Throw New Exception("Attempted to access Employee before calling loadEmployee [EMPLOYEES]")
            End If
         End If
         Return _Employee
      End Get
   End Property
   Public ReadOnly Property employeeno_NiceID() As String
      Get
         ' Goes through the employeeno property, so it gives Nothing when there is no key and
         ' otherwise the decimal digits, e.g. "17".
         If employeeno Is Nothing Then Return Nothing
         Return employeeno.ToString()
      End Get
   End Property
   Public Function isloadedEmployee() As Boolean
      ' Reports only whether an object is cached, not whether its key still matches employeeno.
      If _Employee Is Nothing Then Return False
      Return True
   End Function
   Public Sub unloadEmployee()
      ' Keeps employeeno, so the next Employee read reloads (with __AutoLoad) or throws (without
      ' it).
      _Employee = Nothing
   End Sub

   ''' <summary>
   ''' reload forces a fetch even when a matching object is cached. cached selects LoadCached
   ''' instead of Load.
   ''' </summary>
   Public Sub loadEmployee(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
      Dim ddx As MelreDorContext = _ddx
      If ddx Is Nothing Then
         ' With __AutoLoad set, a missing context is not an error. This lets the Employee getter
         ' call here without throwing.
         If __AutoLoad Then Exit Sub

         Throw New Exception("_ddx DataContext not set - loadEmployee")
      End If
      ' No key means no related object, so any stale cache is cleared.
      If _employeeno Is Nothing Then
         _Employee = Nothing
         Exit Sub
      End If
      If (_Employee IsNot Nothing) Then
         If Not reload Then
            ' Not applies after the comparison, so this exits when the cached object's key equals
            ' employeeno. For example, if _FromSQLReader changed the key from 7 to 9 while the
            ' key-7 Employee stayed cached, the keys differ and the row for 9 is fetched.
            If _Employee Is Nothing OrElse Not _Employee.__primarykey <> _employeeno Then
               Exit Sub
            End If
         End If
      End If

      If cached Then
         ' The result replaces the cache even when the loader returns Nothing.
         _Employee = ddx.LoadCached(Of Global.melredor.Employee.Employees)(_employeeno)
      Else
         _Employee = ddx.Load(Of Global.melredor.Employee.Employees)(_employeeno)
      End If
   End Sub
   ''' <summary>
   ''' Sets the cached object and the key together, without PropertyModify or the existence check.
   ''' An event fires when the key changes, or when the object is set to Nothing while a different
   ''' object was cached or nothing was loaded.
   ''' </summary>
   Public Sub setEmployee(ByVal ob As Global.melredor.Employee.Employees)
      Dim propchanged As Boolean
      If isloadedEmployee() Then 'logic to determ if this change should trigger property changed event
         ' Compares references: a different instance counts as a change here, but that choice can
         ' be overridden below.
         If Not Employee Is ob Then propchanged = True Else propchanged = False
      Else
         propchanged = True
      End If

      _Employee = ob
      If ob Is Nothing Then
         _employeeno = Nothing
      Else
         ' If the stored key already equals ob's key, no event is raised even for a different
         ' instance; e.g. key 5 with a new key-5 object stays silent, while a key-8 object stores
         ' 8 and fires.
         If _employeeno.HasValue AndAlso _employeeno = ob.__primarykey Then
            propchanged = False
         Else
            ' Throws if ob's key cannot be converted to Integer.
            _employeeno = Convert.ToInt32(ob.__primarykey)
            propchanged = True
         End If
      End If

      If propchanged Then PropertyHasChanged("employeeno")
   End Sub
   ''' <summary>
   ''' Written by the employeeno setter, setEmployee and both bulk loaders; only the first two keep
   ''' _Employee consistent with it.
   ''' </summary>
   Private _employeeno As Integer?
   ''' <summary>
   ''' Cache for the Employee property; cleared by the key setter, unloadEmployee and loadEmployee
   ''' when the key is Nothing.
   ''' </summary>
   Private _Employee As Global.melredor.Employee.Employees = Nothing

   <DataMember()> _
   Public Overridable Property paymentrunno() As Integer?
      Get
         Return _paymentrunno
      End Get
      Set(ByVal value As Integer?)
         ' As with employeeno, 0 becomes Nothing, and Nothing passes through unchanged.
         If value = 0 Then value = Nothing

         Dim changed As Boolean = False
         value = PropertyModify("paymentrunno", value)
         If value Is Nothing Then
            If _paymentrunno IsNot Nothing Then changed = True
         Else
            If Not value.Equals(_paymentrunno) Then changed = True
         End If

         If changed Then
            ' Same conditions as the employee check, looking up an Emp_Payment_Run row for the new
            ' key.
            If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And _
               __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Employee.Emp_Payment_Run)(CType(value, Nullable(Of Integer))) Then

               Throw New DatabaseNotFoundException(String.Format("EMP_PAYMENT_RUN #{0} Does Not Exist In Database [Emp_Payslip]", value))
            End If

            ' Clearing the cached run before storing the key makes the next Paymentrun read fetch
            ' the new row.
            _Paymentrun = Nothing
            _paymentrunno = value
            PropertyHasChanged("paymentrunno")
         End If
      End Set
   End Property
   <Browsable(True)> _
   <IgnoreDataMember()> _
   <JsonIgnore()> _
   Public Overridable ReadOnly Property Paymentrun() As Global.melredor.Employee.Emp_Payment_Run
      Get
         ' Same rules as Employee: no key gives Nothing, and an uncached run either auto-loads or
         ' throws.
         If _paymentrunno Is Nothing Then Return Nothing
         If _Paymentrun Is Nothing Then
            If __AutoLoad Then
               loadPaymentrun()
            Else
               Throw New Exception("Attempted to access Paymentrun before calling loadPaymentrun [EMP_PAYMENT_RUN]")
            End If
         End If
         Return _Paymentrun
      End Get
   End Property
   Public ReadOnly Property paymentrunno_NiceID() As String
      Get
         If paymentrunno Is Nothing Then Return Nothing
         Return paymentrunno.ToString()
      End Get
   End Property
   ''' <summary>
   ''' True only when a run object is cached, whether or not it matches paymentrunno.
   ''' </summary>
   Public Function isloadedPaymentrun() As Boolean
      If _Paymentrun Is Nothing Then Return False
      Return True
   End Function
   Public Sub unloadPaymentrun()
      _Paymentrun = Nothing
   End Sub

   Public Sub loadPaymentrun(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
      Dim ddx As MelreDorContext = _ddx
      If ddx Is Nothing Then
         ' Quiet exit so that the auto-loading Paymentrun getter returns Nothing instead of
         ' throwing.
         If __AutoLoad Then Exit Sub

         Throw New Exception("_ddx DataContext not set - loadPaymentrun")
      End If
      If _paymentrunno Is Nothing Then
         _Paymentrun = Nothing
         Exit Sub
      End If
      If (_Paymentrun IsNot Nothing) Then
         If Not reload Then
            ' Exits only when the cached run's key equals paymentrunno; a stale cache with another
            ' key falls through and is fetched again.
            If _Paymentrun Is Nothing OrElse Not _Paymentrun.__primarykey <> _paymentrunno Then
               Exit Sub
            End If
         End If
      End If

      If cached Then
         _Paymentrun = ddx.LoadCached(Of Global.melredor.Employee.Emp_Payment_Run)(_paymentrunno)
      Else
         _Paymentrun = ddx.Load(Of Global.melredor.Employee.Emp_Payment_Run)(_paymentrunno)
      End If
   End Sub
   Public Sub setPaymentrun(ByVal ob As Global.melredor.Employee.Emp_Payment_Run)
      Dim propchanged As Boolean
      If isloadedPaymentrun() Then 'logic to determ if this change should trigger property changed event
         ' Reference comparison: a different instance counts as a change unless the key check
         ' below finds the same key.
         If Not Paymentrun Is ob Then propchanged = True Else propchanged = False
      Else
         propchanged = True
      End If

      _Paymentrun = ob
      If ob Is Nothing Then
         _paymentrunno = Nothing
      Else
         If _paymentrunno.HasValue AndAlso _paymentrunno = ob.__primarykey Then
            propchanged = False
         Else
            ' Throws if the run's key cannot be converted to Integer.
            _paymentrunno = Convert.ToInt32(ob.__primarykey)
            propchanged = True
         End If
      End If

      If propchanged Then PropertyHasChanged("paymentrunno")
   End Sub
   Private _paymentrunno As Integer?
   Private _Paymentrun As Global.melredor.Employee.Emp_Payment_Run = Nothing

   <DataMember()> _
   Public Overridable Property netpay() As Decimal
      Get
         Return _netpay
      End Get
      Set(ByVal value As Decimal)
         Dim changed As Boolean = False
         ' Values above the bound from MaxValuePrecisionScale(12, 2) are clamped, except while the
         ' context is loading, when they are kept as given.
         If value > MaxValuePrecisionScale(12, 2) Then
            If _ddx Is Nothing OrElse Not _ddx._loading Then
               value = MaxValuePrecisionScale(12, 2)
            End If
         End If
         ' The lower bound follows the same loading exception. Clamping happens before
         ' PropertyModify, and its result is not clamped again.
         If value < MinValuePrecisionScale(12, 2) Then
            If _ddx Is Nothing OrElse Not _ddx._loading Then
               value = MinValuePrecisionScale(12, 2)
            End If
         End If
         value = PropertyModify("netpay", value)
         ' Decimal comparison is by value, so setting 1.00 over a stored 1.0 raises no event and
         ' keeps the stored scale.
         If _netpay <> value Then changed = True

         If changed Then
            _netpay = value
            PropertyHasChanged("netpay")
         End If
      End Set
   End Property
   Private _netpay As Decimal

   <DataMember()> _
   Public Overridable Property fromdate() As Nullable(Of Date)
      Get
         Return _fromdate
      End Get
      Set(ByVal value As Nullable(Of Date))
         Dim changed As Boolean = False
         value = PropertyModify("fromdate", value)
         If value Is Nothing Then
            If _fromdate IsNot Nothing Then changed = True
         Else
            ' Date equality compares ticks only, so the same instant with a different Kind is not
            ' treated as a change.
            If Not value.Equals(_fromdate) Then changed = True
         End If

         If changed Then
            _fromdate = value
            PropertyHasChanged("fromdate")
         End If
      End Set
   End Property
   ''' <summary>
   ''' Nothing means the period has no start date; no ordering against todate is enforced here.
   ''' </summary>
   Private _fromdate As Nullable(Of Date)

   <DataMember()> _
   Public Overridable Property todate() As Nullable(Of Date)
      Get
         Return _todate
      End Get
      Set(ByVal value As Nullable(Of Date))
         Dim changed As Boolean = False
         value = PropertyModify("todate", value)
         If value Is Nothing Then
            If _todate IsNot Nothing Then changed = True
         Else
            If Not value.Equals(_todate) Then changed = True
         End If

         If changed Then
            _todate = value
            PropertyHasChanged("todate")
         End If
      End Set
   End Property
   ''' <summary>
   ''' Nothing means the period has no end date; a todate before fromdate is accepted as is.
   ''' </summary>
   Private _todate As Nullable(Of Date)

   <DataMember()> _
   Public Overridable Property nota() As String
      Get
         Return _nota
      End Get
      Set(ByVal value As String)
         Dim changed As Boolean = False
         ' Values longer than 255 characters are cut to their first 255. The flag is forced on, so
         ' an event fires even when the cut text equals the stored value.
         If value IsNot Nothing AndAlso value.Length > 255 Then
            value = value.Substring(0, 255)
            changed = True
         End If
         ' PropertyModify runs after truncation, and its result is not truncated again.
         value = PropertyModify("nota", value)
         If value Is Nothing Then
            If _nota IsNot Nothing Then changed = True
         Else
            ' String.Equals is ordinal and case-sensitive, so "Abc" over "abc" counts as a change.
            If Not value.Equals(_nota) Then changed = True
         End If

         If changed Then
            _nota = value
            PropertyHasChanged("nota")
         End If
      End Set
   End Property
   Private _nota As String

   <DataMember()> _
   Public Overridable Property custom_str1() As String
      Get
         Return _custom_str1
      End Get
      Set(ByVal value As String)
         Dim changed As Boolean = False
         ' Same 255-character truncation and forced change flag as nota.
         If value IsNot Nothing AndAlso value.Length > 255 Then
            value = value.Substring(0, 255)
            changed = True
         End If
         value = PropertyModify("custom_str1", value)
         If value Is Nothing Then
            If _custom_str1 IsNot Nothing Then changed = True
         Else
            If Not value.Equals(_custom_str1) Then changed = True
         End If

         If changed Then
            _custom_str1 = value
            PropertyHasChanged("custom_str1")
         End If
      End Set
   End Property
   Private _custom_str1 As String

   <DataMember()> _
   Public Overridable Property custom_str2() As String
      Get
         Return _custom_str2
      End Get
      Set(ByVal value As String)
         Dim changed As Boolean = False
         ' Same 255-character truncation and forced change flag as nota.
         If value IsNot Nothing AndAlso value.Length > 255 Then
            value = value.Substring(0, 255)
            changed = True
         End If
         value = PropertyModify("custom_str2", value)
         If value Is Nothing Then
            If _custom_str2 IsNot Nothing Then changed = True
         Else
            If Not value.Equals(_custom_str2) Then changed = True
         End If

         If changed Then
            _custom_str2 = value
            PropertyHasChanged("custom_str2")
         End If
      End Set
   End Property
   Private _custom_str2 As String

   <DataMember()> _
   Public Overridable Property custom_str3() As String
      Get
         Return _custom_str3
      End Get
      Set(ByVal value As String)
         Dim changed As Boolean = False
         ' Same 255-character truncation and forced change flag as nota.
         If value IsNot Nothing AndAlso value.Length > 255 Then
            value = value.Substring(0, 255)
            changed = True
         End If
         value = PropertyModify("custom_str3", value)
         If value Is Nothing Then
            If _custom_str3 IsNot Nothing Then changed = True
         Else
            If Not value.Equals(_custom_str3) Then changed = True
         End If

         If changed Then
            _custom_str3 = value
            PropertyHasChanged("custom_str3")
         End If
      End Set
   End Property
   Private _custom_str3 As String

   <DataMember()> _
   Public Overridable Property custom_int1() As Integer
      Get
         Return _custom_int1
      End Get
      Set(ByVal value As Integer)
         Dim changed As Boolean = False
         value = PropertyModify("custom_int1", value)
         ' Unlike the key properties, 0 is an ordinary value here and is stored as 0.
         If _custom_int1 <> value Then changed = True

         If changed Then
            _custom_int1 = value
            PropertyHasChanged("custom_int1")
         End If
      End Set
   End Property
   Private _custom_int1 As Integer

   <DataMember()> _
   Public Overridable Property custom_int2() As Integer
      Get
         Return _custom_int2
      End Get
      Set(ByVal value As Integer)
         Dim changed As Boolean = False
         value = PropertyModify("custom_int2", value)
         ' As with custom_int1, every integer is stored as given, 0 included, after
         ' PropertyModify.
         If _custom_int2 <> value Then changed = True

         If changed Then
            _custom_int2 = value
            PropertyHasChanged("custom_int2")
         End If
      End Set
   End Property
   Private _custom_int2 As Integer

   <DataMember()> _
   Public Overridable Property custom_int3() As Integer
      Get
         Return _custom_int3
      End Get
      Set(ByVal value As Integer)
         Dim changed As Boolean = False
         value = PropertyModify("custom_int3", value)
         ' Same compare-then-notify pattern; setting the current value raises no event.
         If _custom_int3 <> value Then changed = True

         If changed Then
            _custom_int3 = value
            PropertyHasChanged("custom_int3")
         End If
      End Set
   End Property
   Private _custom_int3 As Integer

   <DataMember()> _
   Public Overridable Property custom_int4() As Integer
      Get
         Return _custom_int4
      End Get
      Set(ByVal value As Integer)
         Dim changed As Boolean = False
         value = PropertyModify("custom_int4", value)
         ' Same compare-then-notify pattern; 0 stays 0 rather than becoming Nothing.
         If _custom_int4 <> value Then changed = True

         If changed Then
            _custom_int4 = value
            PropertyHasChanged("custom_int4")
         End If
      End Set
   End Property
   Private _custom_int4 As Integer


   ''' <summary>
   ''' Builds a new name-to-type map on every call. "Employee" and "Paymentrun" are listed with the
   ''' key type Integer?, so those names are accepted alongside the key columns.
   ''' </summary>
   Private Shared Function _Fields() As Dictionary(Of String, Type)
      Dim ht As New Dictionary(Of String, Type)(14)
      ht("payslipno") = GetType(Integer)
      ht("employeeno") = GetType(Integer?)
      ht("Employee") = GetType(Integer?)
      ht("paymentrunno") = GetType(Integer?)
      ht("Paymentrun") = GetType(Integer?)
      ht("netpay") = GetType(Decimal)
      ht("fromdate") = GetType(Date?)
      ht("todate") = GetType(Date?)
      ht("nota") = GetType(String)
      ht("custom_str1") = GetType(String)
      ht("custom_str2") = GetType(String)
      ht("custom_str3") = GetType(String)
      ht("custom_int1") = GetType(Integer)
      ht("custom_int2") = GetType(Integer)
      ht("custom_int3") = GetType(Integer)
      ht("custom_int4") = GetType(Integer)
      Return ht
   End Function

   Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
      ' Passes this class's field map to the shared SanitizeDictionary.
      Return SanitizeDictionary(_Fields, dict)
   End Function

   ''' <summary>
   ''' Only keys present in dict are applied, and missing keys leave fields untouched. DBNull clears
   ''' a field; for Integer and Decimal fields that means 0, not Nothing.
   ''' </summary>
   Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
      If sanitize Then
         dict = _SanitizeDictionary(dict)
      End If
      Dim ob As Object = Nothing
      If dict.TryGetValue("payslipno", ob) Then
         If ob Is DBNull.Value Then
            _payslipno = Nothing
         Else
            ' CType throws if the value cannot be converted to Integer, leaving any earlier fields
            ' already assigned.
            _payslipno = CType(ob, Integer)
         End If
      End If

      If dict.TryGetValue("employeeno", ob) Then
         If ob Is DBNull.Value Then
            _employeeno = Nothing
         Else
            ' Unlike the setter, a 0 here is stored as 0, and the cached Employee is not cleared.
            _employeeno = CType(ob, Integer?)
         End If
      End If

      If dict.TryGetValue("paymentrunno", ob) Then
         If ob Is DBNull.Value Then
            _paymentrunno = Nothing
         Else
            ' A 0 stays 0, and the cached Paymentrun is kept; loadPaymentrun later detects the key
            ' mismatch.
            _paymentrunno = CType(ob, Integer?)
         End If
      End If

      If dict.TryGetValue("netpay", ob) Then
         If ob Is DBNull.Value Then
            ' Nothing assigned to a Decimal gives 0. No clamping applies on this path.
            _netpay = Nothing
         Else
            _netpay = CType(ob, Decimal)
         End If
      End If

      If dict.TryGetValue("fromdate", ob) Then
         If ob Is DBNull.Value Then
            _fromdate = Nothing
         Else
            _fromdate = CType(ob, Nullable(Of Date))
         End If
      End If

      If dict.TryGetValue("todate", ob) Then
         If ob Is DBNull.Value Then
            _todate = Nothing
         Else
            _todate = CType(ob, Nullable(Of Date))
         End If
      End If

      If dict.TryGetValue("nota", ob) Then
         If ob Is DBNull.Value Then
            _nota = Nothing
         Else
            ' No 255-character truncation here; long strings are stored whole.
            _nota = CType(ob, String)
         End If
      End If

      If dict.TryGetValue("custom_str1", ob) Then
         If ob Is DBNull.Value Then
            _custom_str1 = Nothing
         Else
            _custom_str1 = CType(ob, String)
         End If
      End If

      If dict.TryGetValue("custom_str2", ob) Then
         If ob Is DBNull.Value Then
            _custom_str2 = Nothing
         Else
            _custom_str2 = CType(ob, String)
         End If
      End If

      If dict.TryGetValue("custom_str3", ob) Then
         If ob Is DBNull.Value Then
            _custom_str3 = Nothing
         Else
            _custom_str3 = CType(ob, String)
         End If
      End If

      If dict.TryGetValue("custom_int1", ob) Then
         If ob Is DBNull.Value Then
            ' DBNull makes this 0, the same as an explicit 0.
            _custom_int1 = Nothing
         Else
            _custom_int1 = CType(ob, Integer)
         End If
      End If

      If dict.TryGetValue("custom_int2", ob) Then
         If ob Is DBNull.Value Then
            _custom_int2 = Nothing
         Else
            _custom_int2 = CType(ob, Integer)
         End If
      End If

      If dict.TryGetValue("custom_int3", ob) Then
         If ob Is DBNull.Value Then
            _custom_int3 = Nothing
         Else
            _custom_int3 = CType(ob, Integer)
         End If
      End If

      If dict.TryGetValue("custom_int4", ob) Then
         If ob Is DBNull.Value Then
            _custom_int4 = Nothing
         Else
            _custom_int4 = CType(ob, Integer)
         End If
      End If

   End Sub

   Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
      ' Writes the 14 stored columns only; the related objects are left out. Unset nullable fields
      ' appear as Nothing rather than DBNull, and _FromDictionary maps those back to Nothing (or 0
      ' for plain Integer and Decimal).
      Dim ht As New Dictionary(Of String, Object)(14)
      ht("payslipno") = _payslipno
      ht("employeeno") = _employeeno
      ht("paymentrunno") = _paymentrunno
      ht("netpay") = _netpay
      ht("fromdate") = _fromdate
      ht("todate") = _todate
      ht("nota") = _nota
      ht("custom_str1") = _custom_str1
      ht("custom_str2") = _custom_str2
      ht("custom_str3") = _custom_str3
      ht("custom_int1") = _custom_int1
      ht("custom_int2") = _custom_int2
      ht("custom_int3") = _custom_int3
      ht("custom_int4") = _custom_int4

      Return ht
   End Function


   ''' <summary>
   ''' colidx maps column names to reader ordinals; columns absent from it are skipped and keep
   ''' their current values. The typed getters throw if a column's type does not match what they
   ''' read.
   ''' </summary>
   Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
      Dim idx As Integer = 0
      If colidx.TryGetValue("payslipno", idx) Then
         If reader.IsDBNull(idx) Then
            ' DBNull yields 0 for this non-nullable key.
            _payslipno = Nothing
         Else
            _payslipno = reader.GetInt32(idx)
         End If
      End If

      If colidx.TryGetValue("employeeno", idx) Then
         If reader.IsDBNull(idx) Then
            _employeeno = Nothing
         Else
            ' A 0 read here stays 0, and any cached Employee stays until loadEmployee notices the
            ' key mismatch.
            _employeeno = reader.GetInt32(idx)
         End If
      End If

      If colidx.TryGetValue("paymentrunno", idx) Then
         If reader.IsDBNull(idx) Then
            _paymentrunno = Nothing
         Else
            _paymentrunno = reader.GetInt32(idx)
         End If
      End If

      If colidx.TryGetValue("netpay", idx) Then
         If reader.IsDBNull(idx) Then
            _netpay = Nothing
         Else
            ' Only the upper bound is applied on this path; values below the minimum are kept.
            _netpay = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
         End If
      End If

      If colidx.TryGetValue("fromdate", idx) Then
         If reader.IsDBNull(idx) Then
            _fromdate = Nothing
         Else
            ' Read as a DateTime, including any time part stored in the column.
            _fromdate = reader.GetDateTime(idx)
         End If
      End If

      If colidx.TryGetValue("todate", idx) Then
         If reader.IsDBNull(idx) Then
            _todate = Nothing
         Else
            _todate = reader.GetDateTime(idx)
         End If
      End If

      If colidx.TryGetValue("nota", idx) Then
         If reader.IsDBNull(idx) Then
            _nota = Nothing
         Else
            ' Read whole, with no 255-character truncation.
            _nota = reader.GetString(idx)
         End If
      End If

      If colidx.TryGetValue("custom_str1", idx) Then
         If reader.IsDBNull(idx) Then
            _custom_str1 = Nothing
         Else
            _custom_str1 = reader.GetString(idx)
         End If
      End If

      If colidx.TryGetValue("custom_str2", idx) Then
         If reader.IsDBNull(idx) Then
            _custom_str2 = Nothing
         Else
            _custom_str2 = reader.GetString(idx)
         End If
      End If

      If colidx.TryGetValue("custom_str3", idx) Then
         If reader.IsDBNull(idx) Then
            _custom_str3 = Nothing
         Else
            _custom_str3 = reader.GetString(idx)
         End If
      End If

      If colidx.TryGetValue("custom_int1", idx) Then
         If reader.IsDBNull(idx) Then
            _custom_int1 = Nothing
         Else
            ' DBNull gives 0, so a NULL column and a stored 0 cannot be told apart afterwards.
            _custom_int1 = reader.GetInt32(idx)
         End If
      End If

      If colidx.TryGetValue("custom_int2", idx) Then
         If reader.IsDBNull(idx) Then
            _custom_int2 = Nothing
         Else
            _custom_int2 = reader.GetInt32(idx)
         End If
      End If

      If colidx.TryGetValue("custom_int3", idx) Then
         If reader.IsDBNull(idx) Then
            _custom_int3 = Nothing
         Else
            _custom_int3 = reader.GetInt32(idx)
         End If
      End If

      If colidx.TryGetValue("custom_int4", idx) Then
         If reader.IsDBNull(idx) Then
            _custom_int4 = Nothing
         Else
            _custom_int4 = reader.GetInt32(idx)
         End If
      End If

   End Sub

End Class

End Namespace
