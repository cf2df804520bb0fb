' Maps one DBPAYMENT row to an object whose property setters normalise input before storing it and
' report each real change through PropertyHasChanged. Values arrive three ways. The setters clamp
' decimals, cut strings to column width, turn zero foreign keys into null and can check that the
' referenced row exists. _FromDictionary and _FromSQLReader instead write the backing fields
' directly. Each nullable foreign key has a lazily filled object field: loadX fills it from the
' _ddx context, setX assigns it together with the key, unloadX clears it, and changing the key
' through its setter also clears it. _ToDictionary exports the backing fields under the same
' column keys the two import methods read.
Imports System
Imports melredor.Utility
Imports melredor.Helper
Imports System.Runtime.Serialization
Imports System.ComponentModel
Imports System.Linq
Imports System.Collections.Generic
Imports Newtonsoft.Json

Namespace DD.Customer
'''<summary>
''' Object representation of DBPAYMENT
''' </summary>
<DataContract(),Serializable()> _
Public Class Dbpayment
  Inherits DDbase

''' <summary>
''' Table name returned through the DDbase override. IgnoreDataMember keeps it, like the two key
''' members below, out of DataContract serialization.
''' </summary>
<IgnoreDataMember>
Public Overrides ReadOnly Property __table As String
   Get
     Return "DBPAYMENT"
   End Get
End Property

''' <summary>
''' Generic key access for base-class code. Reading boxes paymentno. Writing goes through the
''' paymentno setter rather than the field, so PropertyModify and change notification still run.
''' CInt uses Visual Basic conversion rules, so a boxed 7L or the string "7" both become 7, while a
''' non-numeric string throws.
''' </summary>
<IgnoreDataMember>
Public Overrides Property __primarykey() As Object
  Get
    Return paymentno
  End Get
  Set
    paymentno = CInt(Value)
  End Set
End Property

''' <summary>
''' Column name that pairs with __primarykey. It matches the paymentno key used by _FromDictionary,
''' _ToDictionary and _FromSQLReader, so all three must change together if the column is renamed.
''' </summary>
<IgnoreDataMember>
Public Overrides ReadOnly Property __pkcolname As String
   Get
     Return "paymentno"
   End Get
End Property

''' <summary>
''' Text form of the key; for example 1042 gives "1042". A new object whose paymentno is still the
''' default 0 gives "0", not an empty string.
''' </summary>
Public ReadOnly Property paymentno_NiceID As String
  Get
    Return paymentno.ToString()
  End Get
End Property

''' <summary>
''' Backing field for the table key. The import methods write it directly and skip the setter below.
''' </summary>
Private _paymentno As Integer
<DataMember>
Public Overridable Property paymentno As Integer
  Get
    Return _paymentno
  End Get
  Set(value As Integer)
    Dim bChanged As Boolean = False
    ' PropertyModify sees the incoming value first, and whatever it returns is cast with CInt and
    ' then compared and stored. If it returns something CInt cannot convert, the setter throws
    ' before anything is stored.
    value = CInt(PropertyModify("paymentno", value))
    ' Only a different value raises PropertyHasChanged. Assigning the stored value again sends no
    ' notification.
    If _paymentno <> value Then
      bChanged = True
    End If
    If bChanged Then
      _paymentno = value
      PropertyHasChanged("paymentno")
    End If
  End Set
End Property

''' <summary>
''' Money amount held within precision 12, scale 2 by the setter. The SQL reader applies only the
''' upper bound, and _FromDictionary applies neither.
''' </summary>
Private _amttendered As Decimal
<DataMember>
Public Overridable Property amttendered As Decimal
  Get
    Return _amttendered
  End Get
  Set(value As Decimal)
    Dim bChanged As Boolean = False
    ' Both bounds come from Main for precision 12 and scale 2, the same pair the SQL reader uses
    ' for this column. Clamping is skipped while the attached context reports _loading, so a value
    ' written during loading is kept even if it is out of range. With no context attached, the
    ' clamp always applies.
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
    ' Clamping happens before PropertyModify, so the hook receives an in-range value. Its return
    ' value is not clamped again.
    value = CDec(PropertyModify("amttendered", value))
    ' Decimal equality ignores trailing zeros, so setting 10.50 over a stored 10.5 raises no
    ' change.
    If _amttendered <> value Then
      bChanged = True
    End If
    If bChanged Then
      _amttendered = value
      PropertyHasChanged("amttendered")
    End If
  End Set
End Property

''' <summary>
''' Nullable foreign key into C_AUDIT_TRAIL. Nothing means no reference, and the setter never stores
''' 0.
''' </summary>
Private _auditno As Integer?
<DataMember>
Public Overridable Property auditno As Integer?
  Get
    Return _auditno
  End Get
  Set(value As Integer?)
    Dim bChanged As Boolean
    ' Zero means no reference, so setting auditno to 0 stores Nothing. A null input compares as
    ' Nothing, which If treats as false, so null passes through unchanged.
    If value = 0 Then
      value = Nothing
    End If
    bChanged = False
    ' The zero mapping runs before PropertyModify, so if the hook returns 0, that 0 is what gets
    ' compared and stored.
    value = CType(PropertyModify("auditno", value), Integer?)
    ' Change test for a nullable key. Null over null is no change, and null over a value is a
    ' change. A value is compared with Equals, so 5 over 5 is no change, while 5 over null is a
    ' change.
    If Not value.HasValue Then
      If _auditno.HasValue Then
        bChanged = True
      End If
    ElseIf Not value.Equals(_auditno) Then
      bChanged = True
    End If
    If bChanged Then
      ' The existence check runs only when all of these hold: a context is attached, the new value
      ' is non-null, the context is not loading, and __checkForeignExists is set. A missing
      ' C_AUDIT_TRAIL row then throws DatabaseNotFoundException before any field is touched, so
      ' the old key and cached object stay in place.
      If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Common.C_Audit_Trail)(value) Then
        Throw New DatabaseNotFoundException(String.Format("C_AUDIT_TRAIL #{0} Does Not Exist In Database [Dbpayment]", value))
      End If
      ' The cached object is dropped before the key changes, so Audit cannot return the row for
      ' the old key. The next read loads again or throws, depending on __AutoLoad.
      _Audit = Nothing
      _auditno = value
      PropertyHasChanged("auditno")
    End If
  End Set
End Property
''' <summary>
''' Cache for the row auditno points at. Nothing means "not loaded", not necessarily "no reference".
''' </summary>
Private _Audit As melredor.Common.C_Audit_Trail = Nothing
''' <summary>
''' Excluded from both DataContract and Json.NET serialization, so a serialized payment carries only
''' the auditno key. Browsable(True) keeps it visible to designers and property grids.
''' </summary>
<IgnoreDataMember, JsonIgnore(), Browsable(True)>
Public Overridable ReadOnly Property Audit As melredor.Common.C_Audit_Trail
  Get
    ' A null key returns Nothing at once, without consulting the context or __AutoLoad.
    If Not _auditno.HasValue Then
      Return Nothing
    End If
    If _Audit Is Nothing Then
      ' With __AutoLoad set, the getter loads on demand. Without it, callers must call loadAudit
      ' first or the getter throws. If __AutoLoad is on but no context is attached, loadAudit
      ' returns quietly and this getter yields Nothing even though auditno holds a value.
      If __AutoLoad Then
        loadAudit(False, False)
      Else
        Throw New Exception("Attempted to access Audit before calling loadAudit [C_AUDIT_TRAIL]")
      End If
    End If
    Return _Audit
  End Get
End Property
''' <summary>
''' Null key gives Nothing rather than an empty string; a key of 12 gives "12".
''' </summary>
Public ReadOnly Property auditno_NiceID As String
  Get
    If auditno Is Nothing Then
      Return nothing
    Else
      Return auditno.ToString()
    End If
  End Get
End Property
'''<summary>
''' Is Related Audit Object Loaded
''' </summary>
Public Function isloadedAudit() As Boolean
  ' Reports only whether the cache field is filled. It does not check that the cached object's key
  ' still matches auditno; loadAudit does that.
  If _Audit Is Nothing
    Return False
  Else
    Return True
  End If
End Function
'''<summary>
''' Remove Cached Reference to Audit
''' </summary>
Public Sub unloadAudit
  ' Clears the cache without touching auditno. The next Audit read reloads, or throws when
  ' __AutoLoad is off.
  _Audit = Nothing
End sub


'''<summary>
''' Load And Cache Related Audit Object
''' </summary>
''' <param name="reload">Force a reload from disk</param>
''' <param name="cached">Use DataContext.LoadCached</param>
Public Sub loadAudit(Optional reload As Boolean=false, Optional cached As Boolean=false)
  ' The context is read once into a local, so every later step uses the same instance.
  dim ddx = _ddx
  If ddx Is Nothing Then
    ' Without a context, auto-load mode returns silently so the Audit getter can yield Nothing. An
    ' explicit load without a context is treated as a caller error and throws.
    If __AutoLoad Then
      Return
    End If
    Throw New Exception("_ddx DataContext not set - loadAudit")
  End If

  ' A null key clears any cached object before returning, so an object for an earlier key never
  ' survives a cleared key.
  If _auditno is nothing then
    _Audit = Nothing
    Exit Sub
  End If
  
  ' The label L1 sits inside the Else branch, and the GoTo jumps into it to reuse the fetch code.
  ' With an object already cached, a fetch happens only when reload is True or the cached key
  ' differs from auditno. For example, cached key 7 with auditno 9 triggers a fetch; cached key 9
  ' with auditno 9 does not.
  if _Audit IsNot Nothing Then
    If reload = True Then
      GoTo L1
    End If
    If (_Audit IsNot Nothing)=true Then
      if _Audit.__primarykey<>_auditno Then
        GoTo L1
      End If
    End If
  Else
L1:
    ' cached picks ddx.LoadCached instead of ddx.Load. Whatever either returns, including Nothing,
    ' replaces the cache field.
    If cached = True Then
      _Audit = ddx.LoadCached(Of melredor.Common.C_Audit_Trail)(_auditno)
    Else
      _Audit = ddx.Load(Of melredor.Common.C_Audit_Trail)(_auditno)
    End If
  End If
End Sub
'''<summary>
''' Asign Audit instance to this object
''' </summary>
Public Sub setAudit(ob As melredor.Common.C_Audit_Trail)
  ' Assigns object and key together without going through the auditno setter. No zero mapping,
  ' PropertyModify call or existence check runs, and the cache is not cleared first.
  dim bChanged As Boolean
  ' First guess at whether anything changed. If an object is loaded, a different instance counts
  ' as a change; if none is loaded, a change is assumed. This reads the Audit getter, which yields
  ' Nothing when auditno is null, so any non-null ob then counts as different.
  If isloadedAudit() then
    If Audit IsNot ob Then
      bChanged = True
    Else
      bChanged = false
    End If
  Else
    bChanged = true
  End If

  _Audit = ob
  ' Passing Nothing clears the key, and bChanged keeps its first guess. So clearing when nothing
  ' was loaded still notifies, even if auditno was already null.
  if ob Is Nothing Then
    _auditno = Nothing
  Else
    ' When the key already equals ob's key, no change is reported even if ob is a different
    ' instance from the cached one. For example, auditno 5 and an object with key 5 replaces the
    ' cache silently. Otherwise the key is taken from ob through Convert.ToInt32.
    If _auditno IsNot Nothing then
      If _auditno = ob.__primarykey() then
        bChanged=false
      Else
        _auditno = Convert.ToInt32(ob.__primarykey())
        bChanged=true
      End If
    Else
        _auditno = Convert.ToInt32(ob.__primarykey())
      bChanged=true
    End If
  End If
  ' The notification names the key column auditno, because no separate notification exists for the
  ' Audit object.
  if bChanged = True then
    PropertyHasChanged("auditno")
  End If

End Sub

''' <summary>
''' Text column held to 15 characters by the setter. The import methods store whatever length they
''' receive.
''' </summary>
Private _bankbranchno As String
<DataMember>
Public Overridable Property bankbranchno As String
  Get
    Return _bankbranchno
  End Get
  Set(value As String)
    Dim bChanged As Boolean = False
    ' Input longer than 15 characters keeps only its first 15; for example, a 20-character code
    ' loses its last 5. Truncation alone sets bChanged, so a notification fires even when the cut
    ' text equals what is already stored.
    If value IsNot Nothing AndAlso value.Length > 15 Then
      value = value.Substring(0, 15)
      bChanged = True
    End If
    ' The hook runs after truncation, and its result is not checked for length again.
    value = CStr(PropertyModify("bankbranchno", value))
    ' String change test. Nothing over a stored value is a change. Otherwise ordinal,
    ' case-sensitive Equals decides, so "ab" over "AB" is a change, and an empty string over
    ' Nothing is a change too.
    If value Is Nothing Then
      If _bankbranchno IsNot Nothing Then
        bChanged = True
      End If
    ElseIf Not value.Equals(_bankbranchno) Then
      bChanged = True
    End If
    If bChanged Then
      _bankbranchno = value
      PropertyHasChanged("bankbranchno")
    End If
  End Set
End Property

''' <summary>
''' Nullable foreign key into C_BRANCHES, with a cached Branch object below.
''' </summary>
Private _branchno As Integer?
<DataMember>
Public Overridable Property branchno As Integer?
  Get
    Return _branchno
  End Get
  Set(value As Integer?)
    Dim bChanged As Boolean
    ' Same zero rule as auditno. A branchno of 0 becomes Nothing, so no C_BRANCHES existence check
    ' runs for it.
    If value = 0 Then
      value = Nothing
    End If
    bChanged = False
    value = CType(PropertyModify("branchno", value), Integer?)
    If Not value.HasValue Then
      If _branchno.HasValue Then
        bChanged = True
      End If
    ElseIf Not value.Equals(_branchno) Then
      bChanged = True
    End If
    If bChanged Then
      ' Checks C_BRANCHES only for a changed, non-null key, outside loading, and only when
      ' __checkForeignExists is set. On failure, nothing is stored and no notification is sent.
      If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Common.C_Branches)(value) Then
        Throw New DatabaseNotFoundException(String.Format("C_BRANCHES #{0} Does Not Exist In Database [Dbpayment]", value))
      End If
      ' Clearing _Branch here means a caller who set branchno must load again before reading
      ' Branch when __AutoLoad is off.
      _Branch = Nothing
      _branchno = value
      PropertyHasChanged("branchno")
    End If
  End Set
End Property
Private _Branch As melredor.Common.C_Branches = Nothing
<IgnoreDataMember, JsonIgnore(), Browsable(True)>
Public Overridable ReadOnly Property Branch As melredor.Common.C_Branches
  Get
    If Not _branchno.HasValue Then
      Return Nothing
    End If
    ' Throws when the cache is empty and __AutoLoad is off. This happens even if loadBranch ran
    ' earlier but unloadBranch or a branchno change has since emptied the cache.
    If _Branch Is Nothing Then
      If __AutoLoad Then
        loadBranch(False, False)
      Else
        Throw New Exception("Attempted to access Branch before calling loadBranch [C_BRANCHES]")
      End If
    End If
    Return _Branch
  End Get
End Property
''' <summary>
''' Null branchno gives Nothing; a branchno of 4 gives "4".
''' </summary>
Public ReadOnly Property branchno_NiceID As String
  Get
    If branchno Is Nothing Then
      Return nothing
    Else
      Return branchno.ToString()
    End If
  End Get
End Property
'''<summary>
''' Is Related Branch Object Loaded
''' </summary>
Public Function isloadedBranch() As Boolean
  If _Branch Is Nothing
    Return False
  Else
    Return True
  End If
End Function
'''<summary>
''' Remove Cached Reference to Branch
''' </summary>
Public Sub unloadBranch
  ' Only the cached object is released; branchno keeps its value.
  _Branch = Nothing
End sub


'''<summary>
''' Load And Cache Related Branch Object
''' </summary>
''' <param name="reload">Force a reload from disk</param>
''' <param name="cached">Use DataContext.LoadCached</param>
Public Sub loadBranch(Optional reload As Boolean=false, Optional cached As Boolean=false)
  ' Same contract as loadAudit. A missing context is silent under __AutoLoad and an error
  ' otherwise.
  dim ddx = _ddx
  If ddx Is Nothing Then
    If __AutoLoad Then
      Return
    End If
    Throw New Exception("_ddx DataContext not set - loadBranch")
  End If

  If _branchno is nothing then
    _Branch = Nothing
    Exit Sub
  End If
  
  if _Branch IsNot Nothing Then
    If reload = True Then
      GoTo L1
    End If
    If (_Branch IsNot Nothing)=true Then
      ' A fetch is also forced when the cached branch's key no longer matches branchno. This
      ' covers keys written directly by _FromDictionary or _FromSQLReader, since those do not
      ' clear _Branch.
      if _Branch.__primarykey<>_branchno Then
        GoTo L1
      End If
    End If
  Else
L1:
    If cached = True Then
      _Branch = ddx.LoadCached(Of melredor.Common.C_Branches)(_branchno)
    Else
      _Branch = ddx.Load(Of melredor.Common.C_Branches)(_branchno)
    End If
  End If
End Sub
'''<summary>
''' Asign Branch instance to this object
''' </summary>
Public Sub setBranch(ob As melredor.Common.C_Branches)
  ' Same notification logic as setAudit, applied to branchno.
  dim bChanged As Boolean
  If isloadedBranch() then
    If Branch IsNot ob then
      bChanged = True
    Else
      bChanged = false
    End If
  Else
    bChanged = true
  End If

  _Branch = ob
  if ob Is Nothing Then
    _branchno = Nothing
  Else
    If _branchno IsNot Nothing then
      ' The key comparison decides whether to notify. A branch with a different key updates
      ' branchno through Convert.ToInt32; for example, key 3 over branchno 2 stores 3 and raises
      ' branchno.
      If _branchno = ob.__primarykey() then
        bChanged=false
      Else
        _branchno = Convert.ToInt32(ob.__primarykey())
        bChanged=true
      End If
    Else
        _branchno = Convert.ToInt32(ob.__primarykey())
      bChanged=true
    End If
  End If
  if bChanged = True then
    PropertyHasChanged("branchno")
  End If

End Sub

''' <summary>
''' Amount column with the same 12,2 bounds and loading exemption as amttendered.
''' </summary>
Private _cashamount As Decimal
<DataMember>
Public Overridable Property cashamount As Decimal
  Get
    Return _cashamount
  End Get
  Set(value As Decimal)
    Dim bChanged As Boolean = False
    ' A value beyond a bound is replaced by that bound rather than rejected, so an oversized entry
    ' is silently capped.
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
    value = CDec(PropertyModify("cashamount", value))
    If _cashamount <> value Then
      bChanged = True
    End If
    If bChanged Then
      _cashamount = value
      PropertyHasChanged("cashamount")
    End If
  End Set
End Property

''' <summary>
''' Nullable date with no range or precision step in the setter.
''' </summary>
Private _cashupdate As Date?
<DataMember>
Public Overridable Property cashupdate As Date?
  Get
    Return _cashupdate
  End Get
  Set(value As Date?)
    Dim bChanged As Boolean = False
    ' PropertyModify output is cast back to Date?. A hook returning a non-date object makes the
    ' cast throw.
    value = CType(PropertyModify("cashupdate", value), Date?)
    ' The Date? Equals comparison uses ticks, so the same day with a different time of day counts
    ' as a change.
    If Not value.HasValue Then
      If _cashupdate.HasValue Then
        bChanged = True
      End If
    ElseIf Not value.Equals(_cashupdate) Then
      bChanged = True
    End If
    If bChanged Then
      _cashupdate = value
      PropertyHasChanged("cashupdate")
    End If
  End Set
End Property

''' <summary>
''' Nullable foreign key into INV_CASHUP_MAIN, cached as Cashup.
''' </summary>
Private _cashupno As Integer?
<DataMember>
Public Overridable Property cashupno As Integer?
  Get
    Return _cashupno
  End Get
  Set(value As Integer?)
    Dim bChanged As Boolean
    ' Zero becomes Nothing before the hook runs, so a cashupno of 0 clears the reference.
    If value = 0 Then
      value = Nothing
    End If
    bChanged = False
    value = CType(PropertyModify("cashupno", value), Integer?)
    If Not value.HasValue Then
      If _cashupno.HasValue Then
        bChanged = True
      End If
    ElseIf Not value.Equals(_cashupno) Then
      bChanged = True
    End If
    If bChanged Then
      ' On failure, the message embeds the value; for example, key 88 gives "INV_CASHUP_MAIN #88
      ' Does Not Exist In Database [Dbpayment]".
      If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Invoice.Inv_Cashup_Main)(value) Then
        Throw New DatabaseNotFoundException(String.Format("INV_CASHUP_MAIN #{0} Does Not Exist In Database [Dbpayment]", value))
      End If
      _Cashup = Nothing
      _cashupno = value
      PropertyHasChanged("cashupno")
    End If
  End Set
End Property
''' <summary>
''' Cache for the cash-up row; JsonIgnore and IgnoreDataMember on the property keep it out of
''' serialized output.
''' </summary>
Private _Cashup As melredor.Invoice.Inv_Cashup_Main = Nothing
<IgnoreDataMember, JsonIgnore(), Browsable(True)>
Public Overridable ReadOnly Property Cashup As melredor.Invoice.Inv_Cashup_Main
  Get
    If Not _cashupno.HasValue Then
      Return Nothing
    End If
    If _Cashup Is Nothing Then
      If __AutoLoad Then
        loadCashup(False, False)
      Else
        ' When __AutoLoad is off, loadCashup must be called after every change to cashupno,
        ' because the setter empties this cache.
        Throw New Exception("Attempted to access Cashup before calling loadCashup [INV_CASHUP_MAIN]")
      End If
    End If
    Return _Cashup
  End Get
End Property
Public ReadOnly Property cashupno_NiceID As String
  Get
    If cashupno Is Nothing Then
      Return nothing
    Else
      Return cashupno.ToString()
    End If
  End Get
End Property
'''<summary>
''' Is Related Cashup Object Loaded
''' </summary>
Public Function isloadedCashup() As Boolean
  If _Cashup Is Nothing
    Return False
  Else
    Return True
  End If
End Function
'''<summary>
''' Remove Cached Reference to Cashup
''' </summary>
Public Sub unloadCashup
  _Cashup = Nothing
End sub


'''<summary>
''' Load And Cache Related Cashup Object
''' </summary>
''' <param name="reload">Force a reload from disk</param>
''' <param name="cached">Use DataContext.LoadCached</param>
Public Sub loadCashup(Optional reload As Boolean=false, Optional cached As Boolean=false)
  dim ddx = _ddx
  If ddx Is Nothing Then
    If __AutoLoad Then
      Return
    End If
    Throw New Exception("_ddx DataContext not set - loadCashup")
  End If

  ' A null cashupno empties the cache and skips the context call entirely.
  If _cashupno is nothing then
    _Cashup = Nothing
    Exit Sub
  End If
  
  if _Cashup IsNot Nothing Then
    If reload = True Then
      GoTo L1
    End If
    If (_Cashup IsNot Nothing)=true Then
      if _Cashup.__primarykey<>_cashupno Then
        GoTo L1
      End If
    End If
  Else
L1:
    If cached = True Then
      ' The non-cached path always goes through ddx.Load, whatever LoadCached would hold.
      _Cashup = ddx.LoadCached(Of melredor.Invoice.Inv_Cashup_Main)(_cashupno)
    Else
      _Cashup = ddx.Load(Of melredor.Invoice.Inv_Cashup_Main)(_cashupno)
    End If
  End If
End Sub
'''<summary>
''' Asign Cashup instance to this object
''' </summary>
Public Sub setCashup(ob As melredor.Invoice.Inv_Cashup_Main)
  dim bChanged As Boolean
  If isloadedCashup() then
    If Cashup IsNot ob then
      bChanged = True
    Else
      bChanged = false
    End If
  Else
    bChanged = true
  End If

  ' The cache is overwritten before the key comparison, so even a "no change" outcome leaves ob as
  ' the cached object.
  _Cashup = ob
  if ob Is Nothing Then
    _cashupno = Nothing
  Else
    If _cashupno IsNot Nothing then
      If _cashupno = ob.__primarykey() then
        bChanged=false
      Else
        _cashupno = Convert.ToInt32(ob.__primarykey())
        bChanged=true
      End If
    Else
        _cashupno = Convert.ToInt32(ob.__primarykey())
      bChanged=true
    End If
  End If
  if bChanged = True then
    PropertyHasChanged("cashupno")
  End If

End Sub

''' <summary>
''' Boolean column with no range step; only the PropertyModify hook can alter the incoming value.
''' </summary>
Private _cashupprinted As Boolean
<DataMember>
Public Overridable Property cashupprinted As Boolean
  Get
    Return _cashupprinted
  End Get
  Set(value As Boolean)
    Dim bChanged As Boolean = False
    ' The hook result goes through CBool, so a returned string such as "True" converts, while an
    ' unconvertible object throws.
    value = CBool(PropertyModify("cashupprinted", value))
    If _cashupprinted <> value Then
      bChanged = True
    End If
    If bChanged Then
      _cashupprinted = value
      PropertyHasChanged("cashupprinted")
    End If
  End Set
End Property

''' <summary>
''' Amount column clamped to the 12,2 bounds outside loading.
''' </summary>
Private _changegiven As Decimal
<DataMember>
Public Overridable Property changegiven As Decimal
  Get
    Return _changegiven
  End Get
  Set(value As Decimal)
    Dim bChanged As Boolean = False
    ' Clamping happens only in this setter; _FromDictionary writes _changegiven unclamped.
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
    value = CDec(PropertyModify("changegiven", value))
    If _changegiven <> value Then
      bChanged = True
    End If
    If bChanged Then
      _changegiven = value
      PropertyHasChanged("changegiven")
    End If
  End Set
End Property

''' <summary>
''' Amount column clamped to the 12,2 bounds outside loading.
''' </summary>
Private _chequeamount As Decimal
<DataMember>
Public Overridable Property chequeamount As Decimal
  Get
    Return _chequeamount
  End Get
  Set(value As Decimal)
    Dim bChanged As Boolean = False
    ' Under a loading context, an out-of-range amount is stored as given, and the upper bound is
    ' then applied only by the SQL reader.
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
    value = CDec(PropertyModify("chequeamount", value))
    If _chequeamount <> value Then
      bChanged = True
    End If
    If bChanged Then
      _chequeamount = value
      PropertyHasChanged("chequeamount")
    End If
  End Set
End Property

''' <summary>
''' Text column held to 20 characters by the setter.
''' </summary>
Private _chequeno As String
<DataMember>
Public Overridable Property chequeno As String
  Get
    Return _chequeno
  End Get
  Set(value As String)
    Dim bChanged As Boolean = False
    ' A 25-character cheque number keeps its first 20 characters, and the cut alone counts as a
    ' change.
    If value IsNot Nothing AndAlso value.Length > 20 Then
      value = value.Substring(0, 20)
      bChanged = True
    End If
    value = CStr(PropertyModify("chequeno", value))
    If value Is Nothing Then
      If _chequeno IsNot Nothing Then
        bChanged = True
      End If
    ElseIf Not value.Equals(_chequeno) Then
      bChanged = True
    End If
    If bChanged Then
      _chequeno = value
      PropertyHasChanged("chequeno")
    End If
  End Set
End Property

''' <summary>
''' Amount column clamped to the 12,2 bounds outside loading.
''' </summary>
Private _creditcardamount As Decimal
<DataMember>
Public Overridable Property creditcardamount As Decimal
  Get
    Return _creditcardamount
  End Get
  Set(value As Decimal)
    Dim bChanged As Boolean = False
    ' Both checks compare the raw input, so a value can be moved to at most one bound before the
    ' hook runs.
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
    value = CDec(PropertyModify("creditcardamount", value))
    If _creditcardamount <> value Then
      bChanged = True
    End If
    If bChanged Then
      _creditcardamount = value
      PropertyHasChanged("creditcardamount")
    End If
  End Set
End Property

''' <summary>
''' Nullable foreign key into DBMASTER, cached as Cust.
''' </summary>
Private _custno As Integer?
<DataMember>
Public Overridable Property custno As Integer?
  Get
    Return _custno
  End Get
  Set(value As Integer?)
    Dim bChanged As Boolean
    ' A custno of 0 becomes Nothing, so an unset customer is stored as null rather than 0.
    If value = 0 Then
      value = Nothing
    End If
    bChanged = False
    value = CType(PropertyModify("custno", value), Integer?)
    If Not value.HasValue Then
      If _custno.HasValue Then
        bChanged = True
      End If
    ElseIf Not value.Equals(_custno) Then
      bChanged = True
    End If
    If bChanged Then
      ' Checks DBMASTER only when the key really changes and is non-null; setting the same
      ' customer again never queries the context.
      If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Customer.Dbmaster)(value) Then
        Throw New DatabaseNotFoundException(String.Format("DBMASTER #{0} Does Not Exist In Database [Dbpayment]", value))
      End If
      ' The old customer object is discarded before the new key is stored.
      _Cust = Nothing
      _custno = value
      PropertyHasChanged("custno")
    End If
  End Set
End Property
Private _Cust As melredor.Customer.Dbmaster = Nothing
<IgnoreDataMember, JsonIgnore(), Browsable(True)>
Public Overridable ReadOnly Property Cust As melredor.Customer.Dbmaster
  Get
    If Not _custno.HasValue Then
      Return Nothing
    End If
    ' With __AutoLoad, the first Cust read after a custno change fetches through loadCust without
    ' the cached path.
    If _Cust Is Nothing Then
      If __AutoLoad Then
        loadCust(False, False)
      Else
        Throw New Exception("Attempted to access Cust before calling loadCust [DBMASTER]")
      End If
    End If
    Return _Cust
  End Get
End Property
Public ReadOnly Property custno_NiceID As String
  Get
    If custno Is Nothing Then
      Return nothing
    Else
      Return custno.ToString()
    End If
  End Get
End Property
'''<summary>
''' Is Related Cust Object Loaded
''' </summary>
Public Function isloadedCust() As Boolean
  If _Cust Is Nothing
    Return False
  Else
    Return True
  End If
End Function
'''<summary>
''' Remove Cached Reference to Cust
''' </summary>
Public Sub unloadCust
  _Cust = Nothing
End sub


'''<summary>
''' Load And Cache Related Cust Object
''' </summary>
''' <param name="reload">Force a reload from disk</param>
''' <param name="cached">Use DataContext.LoadCached</param>
Public Sub loadCust(Optional reload As Boolean=false, Optional cached As Boolean=false)
  dim ddx = _ddx
  If ddx Is Nothing Then
    If __AutoLoad Then
      Return
    End If
    Throw New Exception("_ddx DataContext not set - loadCust")
  End If

  ' A null custno leaves the cache empty, so isloadedCust reports False afterwards.
  If _custno is nothing then
    _Cust = Nothing
    Exit Sub
  End If
  
  if _Cust IsNot Nothing Then
    If reload = True Then
      GoTo L1
    End If
    If (_Cust IsNot Nothing)=true Then
      ' A cached customer whose key differs from custno is replaced; a matching one is kept unless
      ' reload is True.
      if _Cust.__primarykey<>_custno Then
        GoTo L1
      End If
    End If
  Else
L1:
    If cached = True Then
      _Cust = ddx.LoadCached(Of melredor.Customer.Dbmaster)(_custno)
    Else
      _Cust = ddx.Load(Of melredor.Customer.Dbmaster)(_custno)
    End If
  End If
End Sub
'''<summary>
''' Asign Cust instance to this object
''' </summary>
Public Sub setCust(ob As melredor.Customer.Dbmaster)
  dim bChanged As Boolean
  If isloadedCust() then
    ' Reads the Cust getter. When custno is null this yields Nothing, even if a customer object is
    ' cached.
    If Cust IsNot ob then
      bChanged = True
    Else
      bChanged = false
    End If
  Else
    bChanged = true
  End If

  _Cust = ob
  if ob Is Nothing Then
    _custno = Nothing
  Else
    If _custno IsNot Nothing then
      ' Equal keys suppress the custno notification even though the cached object is replaced by
      ' ob.
      If _custno = ob.__primarykey() then
        bChanged=false
      Else
        _custno = Convert.ToInt32(ob.__primarykey())
        bChanged=true
      End If
    Else
        _custno = Convert.ToInt32(ob.__primarykey())
      bChanged=true
    End If
  End If
  if bChanged = True then
    PropertyHasChanged("custno")
  End If

End Sub

''' <summary>
''' Amount column clamped to the 12,2 bounds outside loading.
''' </summary>
Private _debitcardamount As Decimal
<DataMember>
Public Overridable Property debitcardamount As Decimal
  Get
    Return _debitcardamount
  End Get
  Set(value As Decimal)
    Dim bChanged As Boolean = False
    ' An oversized amount is capped at the 12,2 maximum, not rejected.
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
    value = CDec(PropertyModify("debitcardamount", value))
    If _debitcardamount <> value Then
      bChanged = True
    End If
    If bChanged Then
      _debitcardamount = value
      PropertyHasChanged("debitcardamount")
    End If
  End Set
End Property

''' <summary>
''' Amount column whose bounds use precision 11 rather than 12.
''' </summary>
Private _directbankamount As Decimal
<DataMember>
Public Overridable Property directbankamount As Decimal
  Get
    Return _directbankamount
  End Get
  Set(value As Decimal)
    Dim bChanged As Boolean = False
    ' The pair 11,2 differs from the 12,2 used by the other amount columns. The setter and
    ' _FromSQLReader both use 11,2, so change them together.
    If value > Main.MaxValuePrecisionScale(11, 2) Then
      If _ddx Is Nothing OrElse Not _ddx._loading Then
        value = Main.MaxValuePrecisionScale(11, 2)
      End If
    End If
    If value < Main.MinValuePrecisionScale(11, 2) Then
      If _ddx Is Nothing OrElse Not _ddx._loading Then
        value = Main.MinValuePrecisionScale(11, 2)
      End If
    End If
    value = CDec(PropertyModify("directbankamount", value))
    If _directbankamount <> value Then
      bChanged = True
    End If
    If bChanged Then
      _directbankamount = value
      PropertyHasChanged("directbankamount")
    End If
  End Set
End Property

''' <summary>
''' Text column held to 50 characters by the setter.
''' </summary>
Private _directbankref As String
<DataMember>
Public Overridable Property directbankref As String
  Get
    Return _directbankref
  End Get
  Set(value As String)
    Dim bChanged As Boolean = False
    ' A 60-character reference keeps its first 50 characters and raises directbankref.
    If value IsNot Nothing AndAlso value.Length > 50 Then
      value = value.Substring(0, 50)
      bChanged = True
    End If
    value = CStr(PropertyModify("directbankref", value))
    If value Is Nothing Then
      If _directbankref IsNot Nothing Then
        bChanged = True
      End If
    ElseIf Not value.Equals(_directbankref) Then
      bChanged = True
    End If
    If bChanged Then
      _directbankref = value
      PropertyHasChanged("directbankref")
    End If
  End Set
End Property

''' <summary>
''' Nullable date with no range step in the setter.
''' </summary>
Private _editdate As Date?
<DataMember>
Public Overridable Property editdate As Date?
  Get
    Return _editdate
  End Get
  Set(value As Date?)
    Dim bChanged As Boolean = False
    ' The hook output is cast to Date?. Null over a stored date is a change, and so is any
    ' difference in ticks.
    value = CType(PropertyModify("editdate", value), Date?)
    If Not value.HasValue Then
      If _editdate.HasValue Then
        bChanged = True
      End If
    ElseIf Not value.Equals(_editdate) Then
      bChanged = True
    End If
    If bChanged Then
      _editdate = value
      PropertyHasChanged("editdate")
    End If
  End Set
End Property

''' <summary>
''' Boolean flag column; only a flip from the stored value raises isdirectbank.
''' </summary>
Private _isdirectbank As Boolean
<DataMember>
Public Overridable Property isdirectbank As Boolean
  Get
    Return _isdirectbank
  End Get
  Set(value As Boolean)
    Dim bChanged As Boolean = False
    ' The CBool cast applies to whatever PropertyModify returns.
    value = CBool(PropertyModify("isdirectbank", value))
    If _isdirectbank <> value Then
      bChanged = True
    End If
    If bChanged Then
      _isdirectbank = value
      PropertyHasChanged("isdirectbank")
    End If
  End Set
End Property

''' <summary>
''' Amount column clamped to the 12,2 bounds outside loading.
''' </summary>
Private _loyaltyamount As Decimal
<DataMember>
Public Overridable Property loyaltyamount As Decimal
  Get
    Return _loyaltyamount
  End Get
  Set(value As Decimal)
    Dim bChanged As Boolean = False
    ' Same cap-and-continue rule as the other 12,2 amounts.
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
    value = CDec(PropertyModify("loyaltyamount", value))
    If _loyaltyamount <> value Then
      bChanged = True
    End If
    If bChanged Then
      _loyaltyamount = value
      PropertyHasChanged("loyaltyamount")
    End If
  End Set
End Property

''' <summary>
''' Amount column clamped to the 12,2 bounds outside loading.
''' </summary>
Private _onaccountamt As Decimal
<DataMember>
Public Overridable Property onaccountamt As Decimal
  Get
    Return _onaccountamt
  End Get
  Set(value As Decimal)
    Dim bChanged As Boolean = False
    ' Values beyond either bound are pulled back to it before PropertyModify.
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
    value = CDec(PropertyModify("onaccountamt", value))
    If _onaccountamt <> value Then
      bChanged = True
    End If
    If bChanged Then
      _onaccountamt = value
      PropertyHasChanged("onaccountamt")
    End If
  End Set
End Property

''' <summary>
''' Amount column clamped to the 12,2 bounds outside loading.
''' </summary>
Private _otheramount As Decimal
<DataMember>
Public Overridable Property otheramount As Decimal
  Get
    Return _otheramount
  End Get
  Set(value As Decimal)
    Dim bChanged As Boolean = False
    ' While _ddx._loading is set, out-of-range amounts pass through unclamped.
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
    value = CDec(PropertyModify("otheramount", value))
    If _otheramount <> value Then
      bChanged = True
    End If
    If bChanged Then
      _otheramount = value
      PropertyHasChanged("otheramount")
    End If
  End Set
End Property

''' <summary>
''' Text column held to 40 characters by the setter.
''' </summary>
Private _reference As String
<DataMember>
Public Overridable Property reference As String
  Get
    Return _reference
  End Get
  Set(value As String)
    Dim bChanged As Boolean = False
    ' A 45-character reference keeps its first 40 characters, and the truncation itself counts as
    ' a change.
    If value IsNot Nothing AndAlso value.Length > 40 Then
      value = value.Substring(0, 40)
      bChanged = True
    End If
    value = CStr(PropertyModify("reference", value))
    If value Is Nothing Then
      If _reference IsNot Nothing Then
        bChanged = True
      End If
    ElseIf Not value.Equals(_reference) Then
      bChanged = True
    End If
    If bChanged Then
      _reference = value
      PropertyHasChanged("reference")
    End If
  End Set
End Property

''' <summary>
''' Plain integer with no zero-to-null mapping or existence check, unlike the nullable foreign keys;
''' 0 is stored as 0.
''' </summary>
Private _serverno As Integer
<DataMember>
Public Overridable Property serverno As Integer
  Get
    Return _serverno
  End Get
  Set(value As Integer)
    Dim bChanged As Boolean = False
    ' The hook result is cast with CInt and compared with the stored value before storing.
    value = CInt(PropertyModify("serverno", value))
    If _serverno <> value Then
      bChanged = True
    End If
    If bChanged Then
      _serverno = value
      PropertyHasChanged("serverno")
    End If
  End Set
End Property

''' <summary>
''' Nullable foreign key into INV_TILLNO, cached as Till.
''' </summary>
Private _tillno As Integer?
<DataMember>
Public Overridable Property tillno As Integer?
  Get
    Return _tillno
  End Get
  Set(value As Integer?)
    Dim bChanged As Boolean
    ' A tillno of 0 becomes Nothing, so no INV_TILLNO lookup runs for it.
    If value = 0 Then
      value = Nothing
    End If
    bChanged = False
    value = CType(PropertyModify("tillno", value), Integer?)
    If Not value.HasValue Then
      If _tillno.HasValue Then
        bChanged = True
      End If
    ElseIf Not value.Equals(_tillno) Then
      bChanged = True
    End If
    If bChanged Then
      ' The INV_TILLNO existence check is skipped while the context is loading, so keys read
      ' during loading are taken as they are.
      If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Invoice.Inv_Tillno)(value) Then
        Throw New DatabaseNotFoundException(String.Format("INV_TILLNO #{0} Does Not Exist In Database [Dbpayment]", value))
      End If
      ' The cached till is dropped before the new key is stored.
      _Till = Nothing
      _tillno = value
      PropertyHasChanged("tillno")
    End If
  End Set
End Property
Private _Till As melredor.Invoice.Inv_Tillno = Nothing
<IgnoreDataMember, JsonIgnore(), Browsable(True)>
Public Overridable ReadOnly Property Till As melredor.Invoice.Inv_Tillno
  Get
    If Not _tillno.HasValue Then
      Return Nothing
    End If
    ' An empty cache with __AutoLoad off throws, naming loadTill as the missing step.
    If _Till Is Nothing Then
      If __AutoLoad Then
        loadTill(False, False)
      Else
        Throw New Exception("Attempted to access Till before calling loadTill [INV_TILLNO]")
      End If
    End If
    Return _Till
  End Get
End Property
Public ReadOnly Property tillno_NiceID As String
  Get
    If tillno Is Nothing Then
      Return nothing
    Else
      Return tillno.ToString()
    End If
  End Get
End Property
'''<summary>
''' Is Related Till Object Loaded
''' </summary>
Public Function isloadedTill() As Boolean
  If _Till Is Nothing
    Return False
  Else
    Return True
  End If
End Function
'''<summary>
''' Remove Cached Reference to Till
''' </summary>
Public Sub unloadTill
  _Till = Nothing
End sub


'''<summary>
''' Load And Cache Related Till Object
''' </summary>
''' <param name="reload">Force a reload from disk</param>
''' <param name="cached">Use DataContext.LoadCached</param>
Public Sub loadTill(Optional reload As Boolean=false, Optional cached As Boolean=false)
  dim ddx = _ddx
  If ddx Is Nothing Then
    If __AutoLoad Then
      Return
    End If
    Throw New Exception("_ddx DataContext not set - loadTill")
  End If

  ' A null tillno clears the cache and returns before any fetch.
  If _tillno is nothing then
    _Till = Nothing
    Exit Sub
  End If
  
  if _Till IsNot Nothing Then
    If reload = True Then
      GoTo L1
    End If
    If (_Till IsNot Nothing)=true Then
      ' A cached till is refetched only when reload is True or its key differs from tillno.
      if _Till.__primarykey<>_tillno Then
        GoTo L1
      End If
    End If
  Else
L1:
    If cached = True Then
      _Till = ddx.LoadCached(Of melredor.Invoice.Inv_Tillno)(_tillno)
    Else
      _Till = ddx.Load(Of melredor.Invoice.Inv_Tillno)(_tillno)
    End If
  End If
End Sub
'''<summary>
''' Asign Till instance to this object
''' </summary>
Public Sub setTill(ob As melredor.Invoice.Inv_Tillno)
  dim bChanged As Boolean
  If isloadedTill() then
    If Till IsNot ob then
      bChanged = True
    Else
      bChanged = false
    End If
  Else
    bChanged = true
  End If

  ' Assigning ob first means Till returns ob afterwards even when no notification fires.
  _Till = ob
  if ob Is Nothing Then
    _tillno = Nothing
  Else
    If _tillno IsNot Nothing then
      If _tillno = ob.__primarykey() then
        bChanged=false
      Else
        _tillno = Convert.ToInt32(ob.__primarykey())
        bChanged=true
      End If
    Else
        _tillno = Convert.ToInt32(ob.__primarykey())
      bChanged=true
    End If
  End If
  if bChanged = True then
    PropertyHasChanged("tillno")
  End If

End Sub

''' <summary>
''' Nullable date with no range step in the setter.
''' </summary>
Private _transactiondate As Date?
<DataMember>
Public Overridable Property transactiondate As Date?
  Get
    Return _transactiondate
  End Get
  Set(value As Date?)
    Dim bChanged As Boolean = False
    ' The hook output is cast to Date? before comparison.
    value = CType(PropertyModify("transactiondate", value), Date?)
    If Not value.HasValue Then
      If _transactiondate.HasValue Then
        bChanged = True
      End If
    ElseIf Not value.Equals(_transactiondate) Then
      bChanged = True
    End If
    If bChanged Then
      _transactiondate = value
      PropertyHasChanged("transactiondate")
    End If
  End Set
End Property

''' <summary>
''' The property is named usereditno, but _Fields, _FromDictionary, _ToDictionary and _FromSQLReader
''' all use the column key useredit for this field. PropertyHasChanged reports usereditno.
''' </summary>
Private _usereditno As Integer?
<DataMember>
Public Overridable Property usereditno As Integer?
  Get
    Return _usereditno
  End Get
  Set(value As Integer?)
    Dim bChanged As Boolean
    ' A usereditno of 0 is stored as Nothing.
    If value = 0 Then
      value = Nothing
    End If
    bChanged = False
    value = CType(PropertyModify("usereditno", value), Integer?)
    If Not value.HasValue Then
      If _usereditno.HasValue Then
        bChanged = True
      End If
    ElseIf Not value.Equals(_usereditno) Then
      bChanged = True
    End If
    If bChanged Then
      ' Checks EMPLOYEES only for a changed, non-null key outside loading, when
      ' __checkForeignExists is set.
      If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Employee.Employees)(value) Then
        Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Dbpayment]", value))
      End If
      ' The cached employee is dropped so Useredit cannot return the previous one.
      _Useredit = Nothing
      _usereditno = value
      PropertyHasChanged("usereditno")
    End If
  End Set
End Property
Private _Useredit As melredor.Employee.Employees = Nothing
<IgnoreDataMember, JsonIgnore(), Browsable(True)>
Public Overridable ReadOnly Property Useredit As melredor.Employee.Employees
  Get
    If Not _usereditno.HasValue Then
      Return Nothing
    End If
    If _Useredit Is Nothing Then
      If __AutoLoad Then
        ' Auto-load goes through loadUseredit with reload and cached both False.
        loadUseredit(False, False)
      Else
        Throw New Exception("Attempted to access Useredit before calling loadUseredit [EMPLOYEES]")
      End If
    End If
    Return _Useredit
  End Get
End Property
Public ReadOnly Property usereditno_NiceID As String
  Get
    If usereditno Is Nothing Then
      Return nothing
    Else
      Return usereditno.ToString()
    End If
  End Get
End Property
'''<summary>
''' Is Related Useredit Object Loaded
''' </summary>
Public Function isloadedUseredit() As Boolean
  If _Useredit Is Nothing
    Return False
  Else
    Return True
  End If
End Function
'''<summary>
''' Remove Cached Reference to Useredit
''' </summary>
Public Sub unloadUseredit
  _Useredit = Nothing
End sub


'''<summary>
''' Load And Cache Related Useredit Object
''' </summary>
''' <param name="reload">Force a reload from disk</param>
''' <param name="cached">Use DataContext.LoadCached</param>
Public Sub loadUseredit(Optional reload As Boolean=false, Optional cached As Boolean=false)
  dim ddx = _ddx
  If ddx Is Nothing Then
    If __AutoLoad Then
      Return
    End If
    Throw New Exception("_ddx DataContext not set - loadUseredit")
  End If

  If _usereditno is nothing then
    _Useredit = Nothing
    Exit Sub
  End If
  
  if _Useredit IsNot Nothing Then
    If reload = True Then
      GoTo L1
    End If
    If (_Useredit IsNot Nothing)=true Then
      ' A cached employee whose key no longer matches usereditno is refetched, which covers keys
      ' written by the import methods.
      if _Useredit.__primarykey<>_usereditno Then
        GoTo L1
      End If
    End If
  Else
L1:
    If cached = True Then
      _Useredit = ddx.LoadCached(Of melredor.Employee.Employees)(_usereditno)
    Else
      _Useredit = ddx.Load(Of melredor.Employee.Employees)(_usereditno)
    End If
  End If
End Sub
'''<summary>
''' Asign Useredit instance to this object
''' </summary>
Public Sub setUseredit(ob As melredor.Employee.Employees)
  dim bChanged As Boolean
  If isloadedUseredit() then
    If Useredit IsNot ob then
      bChanged = True
    Else
      bChanged = false
    End If
  Else
    bChanged = true
  End If

  ' Clearing with Nothing also clears usereditno; a non-null ob supplies the key through
  ' Convert.ToInt32.
  _Useredit = ob
  if ob Is Nothing Then
    _usereditno = Nothing
  Else
    If _usereditno IsNot Nothing then
      If _usereditno = ob.__primarykey() then
        bChanged=false
      Else
        _usereditno = Convert.ToInt32(ob.__primarykey())
        bChanged=true
      End If
    Else
        _usereditno = Convert.ToInt32(ob.__primarykey())
      bChanged=true
    End If
  End If
  if bChanged = True then
    PropertyHasChanged("usereditno")
  End If

End Sub

''' <summary>
''' Amount column clamped to the 12,2 bounds outside loading.
''' </summary>
Private _voucheramount As Decimal
<DataMember>
Public Overridable Property voucheramount As Decimal
  Get
    Return _voucheramount
  End Get
  Set(value As Decimal)
    Dim bChanged As Boolean = False
    ' Same cap-and-continue rule as the other 12,2 amounts.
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
    value = CDec(PropertyModify("voucheramount", value))
    If _voucheramount <> value Then
      bChanged = True
    End If
    If bChanged Then
      _voucheramount = value
      PropertyHasChanged("voucheramount")
    End If
  End Set
End Property

''' <summary>
''' Nullable foreign key into INV_INVOICE, cached as Invoice.
''' </summary>
Private _invoiceno As Integer?
<DataMember>
Public Overridable Property invoiceno As Integer?
  Get
    Return _invoiceno
  End Get
  Set(value As Integer?)
    Dim bChanged As Boolean
    ' An invoiceno of 0 becomes Nothing before PropertyModify runs.
    If value = 0 Then
      value = Nothing
    End If
    bChanged = False
    value = CType(PropertyModify("invoiceno", value), Integer?)
    If Not value.HasValue Then
      If _invoiceno.HasValue Then
        bChanged = True
      End If
    ElseIf Not value.Equals(_invoiceno) Then
      bChanged = True
    End If
    If bChanged Then
      ' A missing INV_INVOICE row throws, leaving both invoiceno and the cached invoice unchanged.
      If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Invoice.Inv_Invoice)(value) Then
        Throw New DatabaseNotFoundException(String.Format("INV_INVOICE #{0} Does Not Exist In Database [Dbpayment]", value))
      End If
      ' The old invoice object is discarded before the key changes.
      _Invoice = Nothing
      _invoiceno = value
      PropertyHasChanged("invoiceno")
    End If
  End Set
End Property
Private _Invoice As melredor.Invoice.Inv_Invoice = Nothing
<IgnoreDataMember, JsonIgnore(), Browsable(True)>
Public Overridable ReadOnly Property Invoice As melredor.Invoice.Inv_Invoice
  Get
    If Not _invoiceno.HasValue Then
      Return Nothing
    End If
    ' With __AutoLoad off, reading Invoice before loadInvoice throws rather than returning
    ' Nothing.
    If _Invoice Is Nothing Then
      If __AutoLoad Then
        loadInvoice(False, False)
      Else
        Throw New Exception("Attempted to access Invoice before calling loadInvoice [INV_INVOICE]")
      End If
    End If
    Return _Invoice
  End Get
End Property
Public ReadOnly Property invoiceno_NiceID As String
  Get
    If invoiceno Is Nothing Then
      Return nothing
    Else
      Return invoiceno.ToString()
    End If
  End Get
End Property
'''<summary>
''' Is Related Invoice Object Loaded
''' </summary>
Public Function isloadedInvoice() As Boolean
  If _Invoice Is Nothing
    Return False
  Else
    Return True
  End If
End Function
'''<summary>
''' Remove Cached Reference to Invoice
''' </summary>
Public Sub unloadInvoice
  _Invoice = Nothing
End sub


'''<summary>
''' Load And Cache Related Invoice Object
''' </summary>
''' <param name="reload">Force a reload from disk</param>
''' <param name="cached">Use DataContext.LoadCached</param>
Public Sub loadInvoice(Optional reload As Boolean=false, Optional cached As Boolean=false)
  dim ddx = _ddx
  If ddx Is Nothing Then
    If __AutoLoad Then
      Return
    End If
    Throw New Exception("_ddx DataContext not set - loadInvoice")
  End If

  ' A null invoiceno empties the cache and returns.
  If _invoiceno is nothing then
    _Invoice = Nothing
    Exit Sub
  End If
  
  if _Invoice IsNot Nothing Then
    If reload = True Then
      GoTo L1
    End If
    If (_Invoice IsNot Nothing)=true Then
      ' Refetches when the cached invoice's key differs from invoiceno, even without reload.
      if _Invoice.__primarykey<>_invoiceno Then
        GoTo L1
      End If
    End If
  Else
L1:
    If cached = True Then
      _Invoice = ddx.LoadCached(Of melredor.Invoice.Inv_Invoice)(_invoiceno)
    Else
      _Invoice = ddx.Load(Of melredor.Invoice.Inv_Invoice)(_invoiceno)
    End If
  End If
End Sub
'''<summary>
''' Asign Invoice instance to this object
''' </summary>
Public Sub setInvoice(ob As melredor.Invoice.Inv_Invoice)
  dim bChanged As Boolean
  If isloadedInvoice() then
    If Invoice IsNot ob then
      bChanged = True
    Else
      bChanged = false
    End If
  Else
    bChanged = true
  End If

  _Invoice = ob
  if ob Is Nothing Then
    _invoiceno = Nothing
  Else
    If _invoiceno IsNot Nothing then
      ' Equal keys mean no notification, even though ob becomes the cached invoice.
      If _invoiceno = ob.__primarykey() then
        bChanged=false
      Else
        _invoiceno = Convert.ToInt32(ob.__primarykey())
        bChanged=true
      End If
    Else
        _invoiceno = Convert.ToInt32(ob.__primarykey())
      bChanged=true
    End If
  End If
  if bChanged = True then
    PropertyHasChanged("invoiceno")
  End If

End Sub

''' <summary>
''' Nullable foreign key into QU_SALES_ORDER, cached as Salesorder.
''' </summary>
Private _salesorderno As Integer?
<DataMember>
Public Overridable Property salesorderno As Integer?
  Get
    Return _salesorderno
  End Get
  Set(value As Integer?)
    Dim bChanged As Boolean
    ' A salesorderno of 0 becomes Nothing.
    If value = 0 Then
      value = Nothing
    End If
    bChanged = False
    value = CType(PropertyModify("salesorderno", value), Integer?)
    If Not value.HasValue Then
      If _salesorderno.HasValue Then
        bChanged = True
      End If
    ElseIf Not value.Equals(_salesorderno) Then
      bChanged = True
    End If
    If bChanged Then
      ' Checks QU_SALES_ORDER only when all the gating conditions hold; otherwise any non-null key
      ' is accepted.
      If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Quote.Qu_Sales_Order)(value) Then
        Throw New DatabaseNotFoundException(String.Format("QU_SALES_ORDER #{0} Does Not Exist In Database [Dbpayment]", value))
      End If
      ' The cached sales order is cleared so the next read matches the new key.
      _Salesorder = Nothing
      _salesorderno = value
      PropertyHasChanged("salesorderno")
    End If
  End Set
End Property
Private _Salesorder As melredor.Quote.Qu_Sales_Order = Nothing
<IgnoreDataMember, JsonIgnore(), Browsable(True)>
Public Overridable ReadOnly Property Salesorder As melredor.Quote.Qu_Sales_Order
  Get
    If Not _salesorderno.HasValue Then
      Return Nothing
    End If
    ' The cache is filled on demand only when __AutoLoad is set.
    If _Salesorder Is Nothing Then
      If __AutoLoad Then
        loadSalesorder(False, False)
      Else
        Throw New Exception("Attempted to access Salesorder before calling loadSalesorder [QU_SALES_ORDER]")
      End If
    End If
    Return _Salesorder
  End Get
End Property
Public ReadOnly Property salesorderno_NiceID As String
  Get
    If salesorderno Is Nothing Then
      Return nothing
    Else
      Return salesorderno.ToString()
    End If
  End Get
End Property
'''<summary>
''' Is Related Salesorder Object Loaded
''' </summary>
Public Function isloadedSalesorder() As Boolean
  If _Salesorder Is Nothing
    Return False
  Else
    Return True
  End If
End Function
'''<summary>
''' Remove Cached Reference to Salesorder
''' </summary>
Public Sub unloadSalesorder
  _Salesorder = Nothing
End sub


'''<summary>
''' Load And Cache Related Salesorder Object
''' </summary>
''' <param name="reload">Force a reload from disk</param>
''' <param name="cached">Use DataContext.LoadCached</param>
Public Sub loadSalesorder(Optional reload As Boolean=false, Optional cached As Boolean=false)
  dim ddx = _ddx
  If ddx Is Nothing Then
    If __AutoLoad Then
      Return
    End If
    Throw New Exception("_ddx DataContext not set - loadSalesorder")
  End If

  ' A null salesorderno clears the cache and returns.
  If _salesorderno is nothing then
    _Salesorder = Nothing
    Exit Sub
  End If
  
  if _Salesorder IsNot Nothing Then
    If reload = True Then
      GoTo L1
    End If
    If (_Salesorder IsNot Nothing)=true Then
      ' A key mismatch between the cached order and salesorderno forces a fetch.
      if _Salesorder.__primarykey<>_salesorderno Then
        GoTo L1
      End If
    End If
  Else
L1:
    If cached = True Then
      _Salesorder = ddx.LoadCached(Of melredor.Quote.Qu_Sales_Order)(_salesorderno)
    Else
      _Salesorder = ddx.Load(Of melredor.Quote.Qu_Sales_Order)(_salesorderno)
    End If
  End If
End Sub
'''<summary>
''' Asign Salesorder instance to this object
''' </summary>
Public Sub setSalesorder(ob As melredor.Quote.Qu_Sales_Order)
  dim bChanged As Boolean
  If isloadedSalesorder() then
    If Salesorder IsNot ob then
      bChanged = True
    Else
      bChanged = false
    End If
  Else
    bChanged = true
  End If

  ' ob replaces the cache first; the key comparison afterwards decides only whether to notify.
  _Salesorder = ob
  if ob Is Nothing Then
    _salesorderno = Nothing
  Else
    If _salesorderno IsNot Nothing then
      If _salesorderno = ob.__primarykey() then
        bChanged=false
      Else
        _salesorderno = Convert.ToInt32(ob.__primarykey())
        bChanged=true
      End If
    Else
        _salesorderno = Convert.ToInt32(ob.__primarykey())
      bChanged=true
    End If
  End If
  if bChanged = True then
    PropertyHasChanged("salesorderno")
  End If

End Sub

''' <summary>
''' Nullable foreign key into C_PROJECTS, cached as Project.
''' </summary>
Private _projectno As Integer?
<DataMember>
Public Overridable Property projectno As Integer?
  Get
    Return _projectno
  End Get
  Set(value As Integer?)
    Dim bChanged As Boolean
    ' A projectno of 0 becomes Nothing.
    If value = 0 Then
      value = Nothing
    End If
    bChanged = False
    value = CType(PropertyModify("projectno", value), Integer?)
    If Not value.HasValue Then
      If _projectno.HasValue Then
        bChanged = True
      End If
    ElseIf Not value.Equals(_projectno) Then
      bChanged = True
    End If
    If bChanged Then
      ' C_PROJECTS is checked only for a changed, non-null key outside loading, when
      ' __checkForeignExists is set.
      If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Common.C_Projects)(value) Then
        Throw New DatabaseNotFoundException(String.Format("C_PROJECTS #{0} Does Not Exist In Database [Dbpayment]", value))
      End If
      ' The cached project is cleared before the key is stored.
      _Project = Nothing
      _projectno = value
      PropertyHasChanged("projectno")
    End If
  End Set
End Property
Private _Project As melredor.Common.C_Projects = Nothing
<IgnoreDataMember, JsonIgnore(), Browsable(True)>
Public Overridable ReadOnly Property Project As melredor.Common.C_Projects
  Get
    If Not _projectno.HasValue Then
      Return Nothing
    End If
    ' An empty cache with __AutoLoad off throws.
    If _Project Is Nothing Then
      If __AutoLoad Then
        loadProject(False, False)
      Else
        Throw New Exception("Attempted to access Project before calling loadProject [C_PROJECTS]")
      End If
    End If
    Return _Project
  End Get
End Property
Public ReadOnly Property projectno_NiceID As String
  Get
    If projectno Is Nothing Then
      Return nothing
    Else
      Return projectno.ToString()
    End If
  End Get
End Property
'''<summary>
''' Is Related Project Object Loaded
''' </summary>
Public Function isloadedProject() As Boolean
  If _Project Is Nothing
    Return False
  Else
    Return True
  End If
End Function
'''<summary>
''' Remove Cached Reference to Project
''' </summary>
Public Sub unloadProject
  _Project = Nothing
End sub


'''<summary>
''' Load And Cache Related Project Object
''' </summary>
''' <param name="reload">Force a reload from disk</param>
''' <param name="cached">Use DataContext.LoadCached</param>
Public Sub loadProject(Optional reload As Boolean=false, Optional cached As Boolean=false)
  dim ddx = _ddx
  If ddx Is Nothing Then
    If __AutoLoad Then
      Return
    End If
    Throw New Exception("_ddx DataContext not set - loadProject")
  End If

  ' A null projectno clears the cache and returns.
  If _projectno is nothing then
    _Project = Nothing
    Exit Sub
  End If
  
  if _Project IsNot Nothing Then
    If reload = True Then
      GoTo L1
    End If
    If (_Project IsNot Nothing)=true Then
      ' A cached project is kept only while its key still equals projectno and reload is False.
      if _Project.__primarykey<>_projectno Then
        GoTo L1
      End If
    End If
  Else
L1:
    If cached = True Then
      _Project = ddx.LoadCached(Of melredor.Common.C_Projects)(_projectno)
    Else
      _Project = ddx.Load(Of melredor.Common.C_Projects)(_projectno)
    End If
  End If
End Sub
'''<summary>
''' Asign Project instance to this object
''' </summary>
Public Sub setProject(ob As melredor.Common.C_Projects)
  dim bChanged As Boolean
  If isloadedProject() then
    If Project IsNot ob then
      bChanged = True
    Else
      bChanged = false
    End If
  Else
    bChanged = true
  End If

  ' Passing Nothing clears both the cache and projectno.
  _Project = ob
  if ob Is Nothing Then
    _projectno = Nothing
  Else
    If _projectno IsNot Nothing then
      If _projectno = ob.__primarykey() then
        bChanged=false
      Else
        _projectno = Convert.ToInt32(ob.__primarykey())
        bChanged=true
      End If
    Else
        _projectno = Convert.ToInt32(ob.__primarykey())
      bChanged=true
    End If
  End If
  if bChanged = True then
    PropertyHasChanged("projectno")
  End If

End Sub

''' <summary>
''' Text column held to 255 characters by the setter.
''' </summary>
Private _description As String
<DataMember>
Public Overridable Property description As String
  Get
    Return _description
  End Get
  Set(value As String)
    Dim bChanged As Boolean = False
    ' A 300-character description keeps its first 255 characters and raises description.
    If value IsNot Nothing AndAlso value.Length > 255 Then
      value = value.Substring(0, 255)
      bChanged = True
    End If
    value = CStr(PropertyModify("description", value))
    If value Is Nothing Then
      If _description IsNot Nothing Then
        bChanged = True
      End If
    ElseIf Not value.Equals(_description) Then
      bChanged = True
    End If
    If bChanged Then
      _description = value
      PropertyHasChanged("description")
    End If
  End Set
End Property

''' <summary>
''' Nullable foreign key into GLACCOUNT, cached as Directbank_Bankglacc.
''' </summary>
Private _directbank_bankglaccno As Integer?
<DataMember>
Public Overridable Property directbank_bankglaccno As Integer?
  Get
    Return _directbank_bankglaccno
  End Get
  Set(value As Integer?)
    Dim bChanged As Boolean
    ' A key of 0 becomes Nothing, so no GL account is referenced.
    If value = 0 Then
      value = Nothing
    End If
    bChanged = False
    value = CType(PropertyModify("directbank_bankglaccno", value), Integer?)
    If Not value.HasValue Then
      If _directbank_bankglaccno.HasValue Then
        bChanged = True
      End If
    ElseIf Not value.Equals(_directbank_bankglaccno) Then
      bChanged = True
    End If
    If bChanged Then
      ' Checks GLACCOUNT only for a changed, non-null key outside loading, when
      ' __checkForeignExists is set.
      If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.GL.Glaccount)(value) Then
        Throw New DatabaseNotFoundException(String.Format("GLACCOUNT #{0} Does Not Exist In Database [Dbpayment]", value))
      End If
      ' The cached GL account is cleared before the new key is stored.
      _Directbank_Bankglacc = Nothing
      _directbank_bankglaccno = value
      PropertyHasChanged("directbank_bankglaccno")
    End If
  End Set
End Property
Private _Directbank_Bankglacc As melredor.GL.Glaccount = Nothing
<IgnoreDataMember, JsonIgnore(), Browsable(True)>
Public Overridable ReadOnly Property Directbank_Bankglacc As melredor.GL.Glaccount
  Get
    If Not _directbank_bankglaccno.HasValue Then
      Return Nothing
    End If
    ' Auto-load fills the cache on first read; without __AutoLoad, an explicit load is required.
    If _Directbank_Bankglacc Is Nothing Then
      If __AutoLoad Then
        loadDirectbank_Bankglacc(False, False)
      Else
        Throw New Exception("Attempted to access Directbank_Bankglacc before calling loadDirectbank_Bankglacc [GLACCOUNT]")
      End If
    End If
    Return _Directbank_Bankglacc
  End Get
End Property
Public ReadOnly Property directbank_bankglaccno_NiceID As String
  Get
    If directbank_bankglaccno Is Nothing Then
      Return nothing
    Else
      Return directbank_bankglaccno.ToString()
    End If
  End Get
End Property
'''<summary>
''' Is Related Directbank_Bankglacc Object Loaded
''' </summary>
Public Function isloadedDirectbank_Bankglacc() As Boolean
  If _Directbank_Bankglacc Is Nothing
    Return False
  Else
    Return True
  End If
End Function
'''<summary>
''' Remove Cached Reference to Directbank_Bankglacc
''' </summary>
Public Sub unloadDirectbank_Bankglacc
  _Directbank_Bankglacc = Nothing
End sub


'''<summary>
''' Load And Cache Related Directbank_Bankglacc Object
''' </summary>
''' <param name="reload">Force a reload from disk</param>
''' <param name="cached">Use DataContext.LoadCached</param>
Public Sub loadDirectbank_Bankglacc(Optional reload As Boolean=false, Optional cached As Boolean=false)
  dim ddx = _ddx
  If ddx Is Nothing Then
    If __AutoLoad Then
      Return
    End If
    Throw New Exception("_ddx DataContext not set - loadDirectbank_Bankglacc")
  End If

  ' A null key clears the cache and returns.
  If _directbank_bankglaccno is nothing then
    _Directbank_Bankglacc = Nothing
    Exit Sub
  End If
  
  if _Directbank_Bankglacc IsNot Nothing Then
    If reload = True Then
      GoTo L1
    End If
    If (_Directbank_Bankglacc IsNot Nothing)=true Then
      ' A cached account whose key differs from the stored key is refetched.
      if _Directbank_Bankglacc.__primarykey<>_directbank_bankglaccno Then
        GoTo L1
      End If
    End If
  Else
L1:
    If cached = True Then
      _Directbank_Bankglacc = ddx.LoadCached(Of melredor.GL.Glaccount)(_directbank_bankglaccno)
    Else
      _Directbank_Bankglacc = ddx.Load(Of melredor.GL.Glaccount)(_directbank_bankglaccno)
    End If
  End If
End Sub
'''<summary>
''' Asign Directbank_Bankglacc instance to this object
''' </summary>
Public Sub setDirectbank_Bankglacc(ob As melredor.GL.Glaccount)
  dim bChanged As Boolean
  If isloadedDirectbank_Bankglacc() then
    If Directbank_Bankglacc IsNot ob then
      bChanged = True
    Else
      bChanged = false
    End If
  Else
    bChanged = true
  End If

  _Directbank_Bankglacc = ob
  if ob Is Nothing Then
    _directbank_bankglaccno = Nothing
  Else
    If _directbank_bankglaccno IsNot Nothing then
      ' Equal keys leave the notification off, even though the cache now holds ob.
      If _directbank_bankglaccno = ob.__primarykey() then
        bChanged=false
      Else
        _directbank_bankglaccno = Convert.ToInt32(ob.__primarykey())
        bChanged=true
      End If
    Else
        _directbank_bankglaccno = Convert.ToInt32(ob.__primarykey())
      bChanged=true
    End If
  End If
  if bChanged = True then
    PropertyHasChanged("directbank_bankglaccno")
  End If

End Sub

''' <summary>
''' Amount column clamped to the 12,2 bounds outside loading.
''' </summary>
Private _settlement_discount_amt As Decimal
<DataMember>
Public Overridable Property settlement_discount_amt As Decimal
  Get
    Return _settlement_discount_amt
  End Get
  Set(value As Decimal)
    Dim bChanged As Boolean = False
    ' Same cap-and-continue rule as the other 12,2 amounts.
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
    value = CDec(PropertyModify("settlement_discount_amt", value))
    If _settlement_discount_amt <> value Then
      bChanged = True
    End If
    If bChanged Then
      _settlement_discount_amt = value
      PropertyHasChanged("settlement_discount_amt")
    End If
  End Set
End Property

''' <summary>
''' Nullable foreign key into JOBCARD, cached as Jobcard.
''' </summary>
Private _jobcardno As Integer?
<DataMember>
Public Overridable Property jobcardno As Integer?
  Get
    Return _jobcardno
  End Get
  Set(value As Integer?)
    Dim bChanged As Boolean
    ' A jobcardno of 0 becomes Nothing.
    If value = 0 Then
      value = Nothing
    End If
    bChanged = False
    value = CType(PropertyModify("jobcardno", value), Integer?)
    If Not value.HasValue Then
      If _jobcardno.HasValue Then
        bChanged = True
      End If
    ElseIf Not value.Equals(_jobcardno) Then
      bChanged = True
    End If
    If bChanged Then
      ' Checks JOBCARD only for a changed, non-null key outside loading, when __checkForeignExists
      ' is set.
      If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Jobcard_.Jobcard)(value) Then
        Throw New DatabaseNotFoundException(String.Format("JOBCARD #{0} Does Not Exist In Database [Dbpayment]", value))
      End If
      ' The cached job card is cleared before the key changes.
      _Jobcard = Nothing
      _jobcardno = value
      PropertyHasChanged("jobcardno")
    End If
  End Set
End Property
Private _Jobcard As melredor.Jobcard_.Jobcard = Nothing
<IgnoreDataMember, JsonIgnore(), Browsable(True)>
Public Overridable ReadOnly Property Jobcard As melredor.Jobcard_.Jobcard
  Get
    If Not _jobcardno.HasValue Then
      Return Nothing
    End If
    ' An empty cache with __AutoLoad off throws.
    If _Jobcard Is Nothing Then
      If __AutoLoad Then
        loadJobcard(False, False)
      Else
        Throw New Exception("Attempted to access Jobcard before calling loadJobcard [JOBCARD]")
      End If
    End If
    Return _Jobcard
  End Get
End Property
Public ReadOnly Property jobcardno_NiceID As String
  Get
    If jobcardno Is Nothing Then
      Return nothing
    Else
      Return jobcardno.ToString()
    End If
  End Get
End Property
'''<summary>
''' Is Related Jobcard Object Loaded
''' </summary>
Public Function isloadedJobcard() As Boolean
  If _Jobcard Is Nothing
    Return False
  Else
    Return True
  End If
End Function
'''<summary>
''' Remove Cached Reference to Jobcard
''' </summary>
Public Sub unloadJobcard
  _Jobcard = Nothing
End sub


'''<summary>
''' Load And Cache Related Jobcard Object
''' </summary>
''' <param name="reload">Force a reload from disk</param>
''' <param name="cached">Use DataContext.LoadCached</param>
Public Sub loadJobcard(Optional reload As Boolean=false, Optional cached As Boolean=false)
  dim ddx = _ddx
  If ddx Is Nothing Then
    If __AutoLoad Then
      Return
    End If
    Throw New Exception("_ddx DataContext not set - loadJobcard")
  End If

  ' A null jobcardno clears the cache and returns.
  If _jobcardno is nothing then
    _Jobcard = Nothing
    Exit Sub
  End If
  
  if _Jobcard IsNot Nothing Then
    If reload = True Then
      GoTo L1
    End If
    If (_Jobcard IsNot Nothing)=true Then
      ' A key mismatch between the cached job card and jobcardno forces a fetch.
      if _Jobcard.__primarykey<>_jobcardno Then
        GoTo L1
      End If
    End If
  Else
L1:
    If cached = True Then
      _Jobcard = ddx.LoadCached(Of melredor.Jobcard_.Jobcard)(_jobcardno)
    Else
      _Jobcard = ddx.Load(Of melredor.Jobcard_.Jobcard)(_jobcardno)
    End If
  End If
End Sub
'''<summary>
''' Asign Jobcard instance to this object
''' </summary>
Public Sub setJobcard(ob As melredor.Jobcard_.Jobcard)
  dim bChanged As Boolean
  If isloadedJobcard() then
    If Jobcard IsNot ob then
      bChanged = True
    Else
      bChanged = false
    End If
  Else
    bChanged = true
  End If

  _Jobcard = ob
  if ob Is Nothing Then
    _jobcardno = Nothing
  Else
    If _jobcardno IsNot Nothing then
      ' Equal keys suppress the jobcardno notification.
      If _jobcardno = ob.__primarykey() then
        bChanged=false
      Else
        _jobcardno = Convert.ToInt32(ob.__primarykey())
        bChanged=true
      End If
    Else
        _jobcardno = Convert.ToInt32(ob.__primarykey())
      bChanged=true
    End If
  End If
  if bChanged = True then
    PropertyHasChanged("jobcardno")
  End If

End Sub

''' <summary>
''' Nullable foreign key into C_CURRENCY, cached as Currency.
''' </summary>
Private _currencyno As Integer?
<DataMember>
Public Overridable Property currencyno As Integer?
  Get
    Return _currencyno
  End Get
  Set(value As Integer?)
    Dim bChanged As Boolean
    ' A currencyno of 0 becomes Nothing.
    If value = 0 Then
      value = Nothing
    End If
    bChanged = False
    value = CType(PropertyModify("currencyno", value), Integer?)
    If Not value.HasValue Then
      If _currencyno.HasValue Then
        bChanged = True
      End If
    ElseIf Not value.Equals(_currencyno) Then
      bChanged = True
    End If
    If bChanged Then
      ' Checks C_CURRENCY only for a changed, non-null key outside loading, when
      ' __checkForeignExists is set.
      If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Common.C_Currency)(value) Then
        Throw New DatabaseNotFoundException(String.Format("C_CURRENCY #{0} Does Not Exist In Database [Dbpayment]", value))
      End If
      ' The cached currency is cleared before the key changes.
      _Currency = Nothing
      _currencyno = value
      PropertyHasChanged("currencyno")
    End If
  End Set
End Property
Private _Currency As melredor.Common.C_Currency = Nothing
<IgnoreDataMember, JsonIgnore(), Browsable(True)>
Public Overridable ReadOnly Property Currency As melredor.Common.C_Currency
  Get
    If Not _currencyno.HasValue Then
      Return Nothing
    End If
    ' An empty cache with __AutoLoad off throws.
    If _Currency Is Nothing Then
      If __AutoLoad Then
        loadCurrency(False, False)
      Else
        Throw New Exception("Attempted to access Currency before calling loadCurrency [C_CURRENCY]")
      End If
    End If
    Return _Currency
  End Get
End Property
Public ReadOnly Property currencyno_NiceID As String
  Get
    If currencyno Is Nothing Then
      Return nothing
    Else
      Return currencyno.ToString()
    End If
  End Get
End Property
'''<summary>
''' Is Related Currency Object Loaded
''' </summary>
Public Function isloadedCurrency() As Boolean
  If _Currency Is Nothing
    Return False
  Else
    Return True
  End If
End Function
'''<summary>
''' Remove Cached Reference to Currency
''' </summary>
Public Sub unloadCurrency
  _Currency = Nothing
End sub


'''<summary>
''' Load And Cache Related Currency Object
''' </summary>
''' <param name="reload">Force a reload from disk</param>
''' <param name="cached">Use DataContext.LoadCached</param>
Public Sub loadCurrency(Optional reload As Boolean=false, Optional cached As Boolean=false)
  dim ddx = _ddx
  If ddx Is Nothing Then
    If __AutoLoad Then
      Return
    End If
    Throw New Exception("_ddx DataContext not set - loadCurrency")
  End If

  ' A null currencyno clears the cache and returns.
  If _currencyno is nothing then
    _Currency = Nothing
    Exit Sub
  End If
  
  if _Currency IsNot Nothing Then
    If reload = True Then
      GoTo L1
    End If
    If (_Currency IsNot Nothing)=true Then
      ' A cached currency whose key differs from currencyno is refetched.
      if _Currency.__primarykey<>_currencyno Then
        GoTo L1
      End If
    End If
  Else
L1:
    If cached = True Then
      _Currency = ddx.LoadCached(Of melredor.Common.C_Currency)(_currencyno)
    Else
      _Currency = ddx.Load(Of melredor.Common.C_Currency)(_currencyno)
    End If
  End If
End Sub
'''<summary>
''' Asign Currency instance to this object
''' </summary>
Public Sub setCurrency(ob As melredor.Common.C_Currency)
  dim bChanged As Boolean
  If isloadedCurrency() then
    If Currency IsNot ob then
      bChanged = True
    Else
      bChanged = false
    End If
  Else
    bChanged = true
  End If

  ' The cache takes ob before the key comparison runs.
  _Currency = ob
  if ob Is Nothing Then
    _currencyno = Nothing
  Else
    If _currencyno IsNot Nothing then
      If _currencyno = ob.__primarykey() then
        bChanged=false
      Else
        _currencyno = Convert.ToInt32(ob.__primarykey())
        bChanged=true
      End If
    Else
        _currencyno = Convert.ToInt32(ob.__primarykey())
      bChanged=true
    End If
  End If
  if bChanged = True then
    PropertyHasChanged("currencyno")
  End If

End Sub

''' <summary>
''' Decimal column clamped with the same 12,2 bounds as the money columns.
''' </summary>
Private _currency_roe_default As Decimal
<DataMember>
Public Overridable Property currency_roe_default As Decimal
  Get
    Return _currency_roe_default
  End Get
  Set(value As Decimal)
    Dim bChanged As Boolean = False
    ' Under a loading context the value is stored as given; outside it, values are capped to the
    ' 12,2 range.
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
    value = CDec(PropertyModify("currency_roe_default", value))
    If _currency_roe_default <> value Then
      bChanged = True
    End If
    If bChanged Then
      _currency_roe_default = value
      PropertyHasChanged("currency_roe_default")
    End If
  End Set
End Property

''' <summary>
''' Amount column clamped to the 12,2 bounds outside loading.
''' </summary>
Private _amount_3rdparty_finance As Decimal
<DataMember>
Public Overridable Property amount_3rdparty_finance As Decimal
  Get
    Return _amount_3rdparty_finance
  End Get
  Set(value As Decimal)
    Dim bChanged As Boolean = False
    ' Same cap-and-continue rule as the other 12,2 amounts.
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
    value = CDec(PropertyModify("amount_3rdparty_finance", value))
    If _amount_3rdparty_finance <> value Then
      bChanged = True
    End If
    If bChanged Then
      _amount_3rdparty_finance = value
      PropertyHasChanged("amount_3rdparty_finance")
    End If
  End Set
End Property

''' <summary>
''' Amount column clamped to the 12,2 bounds outside loading.
''' </summary>
Private _amount_3rdparty_finance_fee As Decimal
<DataMember>
Public Overridable Property amount_3rdparty_finance_fee As Decimal
  Get
    Return _amount_3rdparty_finance_fee
  End Get
  Set(value As Decimal)
    Dim bChanged As Boolean = False
    ' Same cap-and-continue rule as the other 12,2 amounts.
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
    value = CDec(PropertyModify("amount_3rdparty_finance_fee", value))
    If _amount_3rdparty_finance_fee <> value Then
      bChanged = True
    End If
    If bChanged Then
      _amount_3rdparty_finance_fee = value
      PropertyHasChanged("amount_3rdparty_finance_fee")
    End If
  End Set
End Property

''' <summary>
''' Nullable foreign key into INV_3RDPARTY_FINANCE, cached as Finance_3Rdparty.
''' </summary>
Private _finance_3rdpartyno As Integer?
<DataMember>
Public Overridable Property finance_3rdpartyno As Integer?
  Get
    Return _finance_3rdpartyno
  End Get
  Set(value As Integer?)
    Dim bChanged As Boolean
    ' A key of 0 becomes Nothing.
    If value = 0 Then
      value = Nothing
    End If
    bChanged = False
    value = CType(PropertyModify("finance_3rdpartyno", value), Integer?)
    If Not value.HasValue Then
      If _finance_3rdpartyno.HasValue Then
        bChanged = True
      End If
    ElseIf Not value.Equals(_finance_3rdpartyno) Then
      bChanged = True
    End If
    If bChanged Then
      ' Checks INV_3RDPARTY_FINANCE only for a changed, non-null key outside loading, when
      ' __checkForeignExists is set.
      If _ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Invoice.Inv_3Rdparty_Finance)(value) Then
        Throw New DatabaseNotFoundException(String.Format("INV_3RDPARTY_FINANCE #{0} Does Not Exist In Database [Dbpayment]", value))
      End If
      ' The cached finance object is cleared before the key changes.
      _Finance_3Rdparty = Nothing
      _finance_3rdpartyno = value
      PropertyHasChanged("finance_3rdpartyno")
    End If
  End Set
End Property
Private _Finance_3Rdparty As melredor.Invoice.Inv_3Rdparty_Finance = Nothing
<IgnoreDataMember, JsonIgnore(), Browsable(True)>
Public Overridable ReadOnly Property Finance_3Rdparty As melredor.Invoice.Inv_3Rdparty_Finance
  Get
    If Not _finance_3rdpartyno.HasValue Then
      Return Nothing
    End If
    ' An empty cache with __AutoLoad off throws.
    If _Finance_3Rdparty Is Nothing Then
      If __AutoLoad Then
        loadFinance_3Rdparty(False, False)
      Else
        Throw New Exception("Attempted to access Finance_3Rdparty before calling loadFinance_3Rdparty [INV_3RDPARTY_FINANCE]")
      End If
    End If
    Return _Finance_3Rdparty
  End Get
End Property
Public ReadOnly Property finance_3rdpartyno_NiceID As String
  Get
    If finance_3rdpartyno Is Nothing Then
      Return nothing
    Else
      Return finance_3rdpartyno.ToString()
    End If
  End Get
End Property
'''<summary>
''' Is Related Finance_3Rdparty Object Loaded
''' </summary>
Public Function isloadedFinance_3Rdparty() As Boolean
  If _Finance_3Rdparty Is Nothing
    Return False
  Else
    Return True
  End If
End Function
'''<summary>
''' Remove Cached Reference to Finance_3Rdparty
''' </summary>
Public Sub unloadFinance_3Rdparty
  _Finance_3Rdparty = Nothing
End sub


'''<summary>
''' Load And Cache Related Finance_3Rdparty Object
''' </summary>
''' <param name="reload">Force a reload from disk</param>
''' <param name="cached">Use DataContext.LoadCached</param>
Public Sub loadFinance_3Rdparty(Optional reload As Boolean=false, Optional cached As Boolean=false)
  dim ddx = _ddx
  If ddx Is Nothing Then
    If __AutoLoad Then
      Return
    End If
    Throw New Exception("_ddx DataContext not set - loadFinance_3Rdparty")
  End If

  ' A null key clears the cache and returns.
  If _finance_3rdpartyno is nothing then
    _Finance_3Rdparty = Nothing
    Exit Sub
  End If
  
  if _Finance_3Rdparty IsNot Nothing Then
    If reload = True Then
      GoTo L1
    End If
    If (_Finance_3Rdparty IsNot Nothing)=true Then
      ' A key mismatch forces a fetch even without reload.
      if _Finance_3Rdparty.__primarykey<>_finance_3rdpartyno Then
        GoTo L1
      End If
    End If
  Else
L1:
    If cached = True Then
      _Finance_3Rdparty = ddx.LoadCached(Of melredor.Invoice.Inv_3Rdparty_Finance)(_finance_3rdpartyno)
    Else
      _Finance_3Rdparty = ddx.Load(Of melredor.Invoice.Inv_3Rdparty_Finance)(_finance_3rdpartyno)
    End If
  End If
End Sub
'''<summary>
''' Asign Finance_3Rdparty instance to this object
''' </summary>
Public Sub setFinance_3Rdparty(ob As melredor.Invoice.Inv_3Rdparty_Finance)
  dim bChanged As Boolean
  If isloadedFinance_3Rdparty() then
    If Finance_3Rdparty IsNot ob then
      bChanged = True
    Else
      bChanged = false
    End If
  Else
    bChanged = true
  End If

  _Finance_3Rdparty = ob
  if ob Is Nothing Then
    _finance_3rdpartyno = Nothing
  Else
    If _finance_3rdpartyno IsNot Nothing then
      ' Equal keys suppress the notification while ob still replaces the cache.
      If _finance_3rdpartyno = ob.__primarykey() then
        bChanged=false
      Else
        _finance_3rdpartyno = Convert.ToInt32(ob.__primarykey())
        bChanged=true
      End If
    Else
        _finance_3rdpartyno = Convert.ToInt32(ob.__primarykey())
      bChanged=true
    End If
  End If
  if bChanged = True then
    PropertyHasChanged("finance_3rdpartyno")
  End If

End Sub

''' <summary>
''' Text column held to 64 characters by the setter.
''' </summary>
Private _unique_id As String
<DataMember>
Public Overridable Property unique_id As String
  Get
    Return _unique_id
  End Get
  Set(value As String)
    Dim bChanged As Boolean = False
    ' A 70-character value keeps its first 64 characters and raises unique_id, even if the cut
    ' value equals the stored one.
    If value IsNot Nothing AndAlso value.Length > 64 Then
      value = value.Substring(0, 64)
      bChanged = True
    End If
    value = CStr(PropertyModify("unique_id", value))
    If value Is Nothing Then
      If _unique_id IsNot Nothing Then
        bChanged = True
      End If
    ElseIf Not value.Equals(_unique_id) Then
      bChanged = True
    End If
    If bChanged Then
      _unique_id = value
      PropertyHasChanged("unique_id")
    End If
  End Set
End Property

''' <summary>
''' Amount column clamped to the 12,2 bounds outside loading.
''' </summary>
Private _amount_cancellation_fee As Decimal
<DataMember>
Public Overridable Property amount_cancellation_fee As Decimal
  Get
    Return _amount_cancellation_fee
  End Get
  Set(value As Decimal)
    Dim bChanged As Boolean = False
    ' Same cap-and-continue rule as the other 12,2 amounts.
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
    value = CDec(PropertyModify("amount_cancellation_fee", value))
    If _amount_cancellation_fee <> value Then
      bChanged = True
    End If
    If bChanged Then
      _amount_cancellation_fee = value
      PropertyHasChanged("amount_cancellation_fee")
    End If
  End Set
End Property

''' <summary>
''' Builds the name-to-type map handed to SanitizeDictionary, and returns a fresh dictionary on
''' every call. It lists each column key plus, for each foreign key, an entry under its navigation
''' name, such as Audit or Branch.
''' </summary>
Private Shared Function _Fields() As Dictionary(Of String, Type)
Dim ret As New Dictionary(Of String, Type)(42)
ret("paymentno")=GetType(Integer)
ret("amttendered")=GetType(Decimal)
ret("auditno")=GetType(Integer?)
' Navigation names are typed as the key type Integer?, not as the related object type.
ret("Audit")=GetType(Integer?)
ret("bankbranchno")=GetType(String)
ret("branchno")=GetType(Integer?)
ret("Branch")=GetType(Integer?)
ret("cashamount")=GetType(Decimal)
ret("cashupdate")=GetType(Date?)
ret("cashupno")=GetType(Integer?)
ret("Cashup")=GetType(Integer?)
ret("cashupprinted")=GetType(Boolean)
ret("changegiven")=GetType(Decimal)
ret("chequeamount")=GetType(Decimal)
ret("chequeno")=GetType(String)
ret("creditcardamount")=GetType(Decimal)
ret("custno")=GetType(Integer?)
ret("Cust")=GetType(Integer?)
ret("debitcardamount")=GetType(Decimal)
ret("directbankamount")=GetType(Decimal)
ret("directbankref")=GetType(String)
ret("editdate")=GetType(Date?)
ret("isdirectbank")=GetType(Boolean)
ret("loyaltyamount")=GetType(Decimal)
ret("onaccountamt")=GetType(Decimal)
ret("otheramount")=GetType(Decimal)
ret("reference")=GetType(String)
ret("serverno")=GetType(Integer)
ret("tillno")=GetType(Integer?)
ret("Till")=GetType(Integer?)
ret("transactiondate")=GetType(Date?)
' The key is useredit, matching the import and export methods rather than the usereditno property.
' Useredit below is a separate entry, because the default dictionary comparer is case-sensitive.
ret("useredit")=GetType(Integer?)
ret("Useredit")=GetType(Integer?)
ret("voucheramount")=GetType(Decimal)
ret("invoiceno")=GetType(Integer?)
ret("Invoice")=GetType(Integer?)
ret("salesorderno")=GetType(Integer?)
ret("Salesorder")=GetType(Integer?)
ret("projectno")=GetType(Integer?)
ret("Project")=GetType(Integer?)
ret("description")=GetType(String)
ret("directbank_bankglaccno")=GetType(Integer?)
ret("Directbank_Bankglacc")=GetType(Integer?)
ret("settlement_discount_amt")=GetType(Decimal)
ret("jobcardno")=GetType(Integer?)
ret("Jobcard")=GetType(Integer?)
ret("currencyno")=GetType(Integer?)
ret("Currency")=GetType(Integer?)
ret("currency_roe_default")=GetType(Decimal)
ret("amount_3rdparty_finance")=GetType(Decimal)
ret("amount_3rdparty_finance_fee")=GetType(Decimal)
ret("finance_3rdpartyno")=GetType(Integer?)
ret("Finance_3Rdparty")=GetType(Integer?)
ret("unique_id")=GetType(String)
ret("amount_cancellation_fee")=GetType(Decimal)
Return ret
End Function

''' <summary>
''' Runs the shared SanitizeDictionary with this type's field map. Because it is Shared, a
''' dictionary can be cleaned before any Dbpayment exists.
''' </summary>
Public Shared Function _SanitizeDictionary( dict as Dictionary(Of String,Object) ) as Dictionary(Of String,Object)
  return SanitizeDictionary( _Fields(), dict )
End Function


''' <summary>
''' Load object from dictionary. 
''' </summary>
''' <param name="dict">dictionary containing data. Key names are case sensitive.</param>
''' <param name="sanitize">optionally sanitize dictionary before import</param>
Public Overrides Sub _FromDictionary(dict as Dictionary(Of String,Object), Optional sanitize As boolean=False)

    ' When sanitizing is requested, dict is replaced by the returned dictionary before any field
    ' is read.
    if sanitize Then
      dict = _SanitizeDictionary(dict)
    End If
    ' Each column is optional. A missing key leaves its field as it was, so a partial dictionary
    ' updates only the columns it contains. Fields are written directly, so no clamping,
    ' truncation, zero mapping, PropertyModify call, existence check or notification happens.
    ' Cached related objects are not cleared either.
    Dim gval As Object = Nothing

    If dict.TryGetValue("paymentno",gval) Then
      ' DBNull maps to the type default: 0 for numbers, False for booleans, and Nothing for
      ' strings, dates and nullable keys.
      if gval is DBNull.value Then
         _paymentno = CType( 0, Integer)
      Else 
        ' CType on an Object uses Visual Basic runtime conversion, so a boxed Long 5 or the string
        ' "5" both give 5. An incompatible value throws InvalidCastException and leaves the later
        ' fields unread.
        _paymentno = CType( gval, Integer )
      End If
    End If

    If dict.TryGetValue("amttendered",gval) Then
      if gval is DBNull.value Then
         _amttendered = CType( 0, Decimal)
      Else 
        ' Decimals are taken as given, without the 12,2 clamp that the setter and SQL reader
        ' apply.
        _amttendered = CType( gval, Decimal )
      End If
    End If

    If dict.TryGetValue("auditno",gval) Then
      if gval is DBNull.value Then
         _auditno = CType( nothing, Integer? )
      Else 
        ' A nullable key keeps 0 as 0 here; only the setter turns 0 into Nothing. A plain Nothing
        ' value, as _ToDictionary writes for an empty key, becomes an empty Integer?.
        _auditno = CType( gval, Integer? )
      End If
    End If

    If dict.TryGetValue("bankbranchno",gval) Then
      if gval is DBNull.value Then
         _bankbranchno = Nothing
      Else 
        ' Strings are taken at full length; the 15-character cap belongs to the setter alone.
        _bankbranchno = CType( gval, String )
      End If
    End If

    If dict.TryGetValue("branchno",gval) Then
      if gval is DBNull.value Then
         _branchno = CType( nothing, Integer? )
      Else 
        _branchno = CType( gval, Integer? )
      End If
    End If

    If dict.TryGetValue("cashamount",gval) Then
      if gval is DBNull.value Then
         _cashamount = CType( 0, Decimal)
      Else 
        _cashamount = CType( gval, Decimal )
      End If
    End If

    If dict.TryGetValue("cashupdate",gval) Then
      if gval is DBNull.value Then
         _cashupdate = CType( nothing, Date? )
      Else 
        _cashupdate = CType( gval, Date? )
      End If
    End If

    If dict.TryGetValue("cashupno",gval) Then
      if gval is DBNull.value Then
         _cashupno = CType( nothing, Integer? )
      Else 
        _cashupno = CType( gval, Integer? )
      End If
    End If

    If dict.TryGetValue("cashupprinted",gval) Then
      if gval is DBNull.value Then
         _cashupprinted = CType( false, Boolean )
      Else 
        _cashupprinted = CType( gval, Boolean)
      End If
    End If

    If dict.TryGetValue("changegiven",gval) Then
      if gval is DBNull.value Then
         _changegiven = CType( 0, Decimal)
      Else 
        _changegiven = CType( gval, Decimal )
      End If
    End If

    If dict.TryGetValue("chequeamount",gval) Then
      if gval is DBNull.value Then
         _chequeamount = CType( 0, Decimal)
      Else 
        _chequeamount = CType( gval, Decimal )
      End If
    End If

    If dict.TryGetValue("chequeno",gval) Then
      if gval is DBNull.value Then
         _chequeno = Nothing
      Else 
        _chequeno = CType( gval, String )
      End If
    End If

    If dict.TryGetValue("creditcardamount",gval) Then
      if gval is DBNull.value Then
         _creditcardamount = CType( 0, Decimal)
      Else 
        _creditcardamount = CType( gval, Decimal )
      End If
    End If

    If dict.TryGetValue("custno",gval) Then
      if gval is DBNull.value Then
         _custno = CType( nothing, Integer? )
      Else 
        _custno = CType( gval, Integer? )
      End If
    End If

    If dict.TryGetValue("debitcardamount",gval) Then
      if gval is DBNull.value Then
         _debitcardamount = CType( 0, Decimal)
      Else 
        _debitcardamount = CType( gval, Decimal )
      End If
    End If

    If dict.TryGetValue("directbankamount",gval) Then
      if gval is DBNull.value Then
         _directbankamount = CType( 0, Decimal)
      Else 
        _directbankamount = CType( gval, Decimal )
      End If
    End If

    If dict.TryGetValue("directbankref",gval) Then
      if gval is DBNull.value Then
         _directbankref = Nothing
      Else 
        _directbankref = CType( gval, String )
      End If
    End If

    If dict.TryGetValue("editdate",gval) Then
      if gval is DBNull.value Then
         _editdate = CType( nothing, Date? )
      Else 
        _editdate = CType( gval, Date? )
      End If
    End If

    If dict.TryGetValue("isdirectbank",gval) Then
      if gval is DBNull.value Then
         _isdirectbank = CType( false, Boolean )
      Else 
        _isdirectbank = CType( gval, Boolean)
      End If
    End If

    If dict.TryGetValue("loyaltyamount",gval) Then
      if gval is DBNull.value Then
         _loyaltyamount = CType( 0, Decimal)
      Else 
        _loyaltyamount = CType( gval, Decimal )
      End If
    End If

    If dict.TryGetValue("onaccountamt",gval) Then
      if gval is DBNull.value Then
         _onaccountamt = CType( 0, Decimal)
      Else 
        _onaccountamt = CType( gval, Decimal )
      End If
    End If

    If dict.TryGetValue("otheramount",gval) Then
      if gval is DBNull.value Then
         _otheramount = CType( 0, Decimal)
      Else 
        _otheramount = CType( gval, Decimal )
      End If
    End If

    If dict.TryGetValue("reference",gval) Then
      if gval is DBNull.value Then
         _reference = Nothing
      Else 
        _reference = CType( gval, String )
      End If
    End If

    If dict.TryGetValue("serverno",gval) Then
      if gval is DBNull.value Then
         _serverno = CType( 0, Integer)
      Else 
        _serverno = CType( gval, Integer )
      End If
    End If

    If dict.TryGetValue("tillno",gval) Then
      if gval is DBNull.value Then
         _tillno = CType( nothing, Integer? )
      Else 
        _tillno = CType( gval, Integer? )
      End If
    End If

    If dict.TryGetValue("transactiondate",gval) Then
      if gval is DBNull.value Then
         _transactiondate = CType( nothing, Date? )
      Else 
        _transactiondate = CType( gval, Date? )
      End If
    End If

    ' The useredit key feeds _usereditno. A dictionary keyed usereditno is ignored for this field.
    If dict.TryGetValue("useredit",gval) Then
      if gval is DBNull.value Then
         _usereditno = CType( nothing, Integer? )
      Else 
        _usereditno = CType( gval, Integer? )
      End If
    End If

    If dict.TryGetValue("voucheramount",gval) Then
      if gval is DBNull.value Then
         _voucheramount = CType( 0, Decimal)
      Else 
        _voucheramount = CType( gval, Decimal )
      End If
    End If

    If dict.TryGetValue("invoiceno",gval) Then
      if gval is DBNull.value Then
         _invoiceno = CType( nothing, Integer? )
      Else 
        _invoiceno = CType( gval, Integer? )
      End If
    End If

    If dict.TryGetValue("salesorderno",gval) Then
      if gval is DBNull.value Then
         _salesorderno = CType( nothing, Integer? )
      Else 
        _salesorderno = CType( gval, Integer? )
      End If
    End If

    If dict.TryGetValue("projectno",gval) Then
      if gval is DBNull.value Then
         _projectno = CType( nothing, Integer? )
      Else 
        _projectno = CType( gval, Integer? )
      End If
    End If

    If dict.TryGetValue("description",gval) Then
      if gval is DBNull.value Then
         _description = Nothing
      Else 
        _description = CType( gval, String )
      End If
    End If

    If dict.TryGetValue("directbank_bankglaccno",gval) Then
      if gval is DBNull.value Then
         _directbank_bankglaccno = CType( nothing, Integer? )
      Else 
        _directbank_bankglaccno = CType( gval, Integer? )
      End If
    End If

    If dict.TryGetValue("settlement_discount_amt",gval) Then
      if gval is DBNull.value Then
         _settlement_discount_amt = CType( 0, Decimal)
      Else 
        _settlement_discount_amt = CType( gval, Decimal )
      End If
    End If

    If dict.TryGetValue("jobcardno",gval) Then
      if gval is DBNull.value Then
         _jobcardno = CType( nothing, Integer? )
      Else 
        _jobcardno = CType( gval, Integer? )
      End If
    End If

    If dict.TryGetValue("currencyno",gval) Then
      if gval is DBNull.value Then
         _currencyno = CType( nothing, Integer? )
      Else 
        _currencyno = CType( gval, Integer? )
      End If
    End If

    If dict.TryGetValue("currency_roe_default",gval) Then
      if gval is DBNull.value Then
         _currency_roe_default = CType( 0, Decimal)
      Else 
        _currency_roe_default = CType( gval, Decimal )
      End If
    End If

    If dict.TryGetValue("amount_3rdparty_finance",gval) Then
      if gval is DBNull.value Then
         _amount_3rdparty_finance = CType( 0, Decimal)
      Else 
        _amount_3rdparty_finance = CType( gval, Decimal )
      End If
    End If

    If dict.TryGetValue("amount_3rdparty_finance_fee",gval) Then
      if gval is DBNull.value Then
         _amount_3rdparty_finance_fee = CType( 0, Decimal)
      Else 
        _amount_3rdparty_finance_fee = CType( gval, Decimal )
      End If
    End If

    If dict.TryGetValue("finance_3rdpartyno",gval) Then
      if gval is DBNull.value Then
         _finance_3rdpartyno = CType( nothing, Integer? )
      Else 
        _finance_3rdpartyno = CType( gval, Integer? )
      End If
    End If

    If dict.TryGetValue("unique_id",gval) Then
      if gval is DBNull.value Then
         _unique_id = Nothing
      Else 
        _unique_id = CType( gval, String )
      End If
    End If

    If dict.TryGetValue("amount_cancellation_fee",gval) Then
      if gval is DBNull.value Then
         _amount_cancellation_fee = CType( 0, Decimal)
      Else 
        _amount_cancellation_fee = CType( gval, Decimal )
      End If
    End If
End Sub

''' <summary>
''' Export current object to dictionary
''' </summary>
Public Overrides Function _ToDictionary() as Dictionary(Of String,Object)

    ' Exports every scalar backing field under its column key. Navigation objects are left out, so
    ' a round trip through _FromDictionary restores only the keys, and related objects must be
    ' loaded again.
    Dim dict as New Dictionary(Of String,Object)(42)
    dict("paymentno")=_paymentno
    dict("amttendered")=_amttendered
    ' Nullable fields are boxed, so an empty Integer? is stored as Nothing rather than DBNull.
    dict("auditno")=_auditno
    dict("bankbranchno")=_bankbranchno
    dict("branchno")=_branchno
    dict("cashamount")=_cashamount
    dict("cashupdate")=_cashupdate
    dict("cashupno")=_cashupno
    dict("cashupprinted")=_cashupprinted
    dict("changegiven")=_changegiven
    dict("chequeamount")=_chequeamount
    dict("chequeno")=_chequeno
    dict("creditcardamount")=_creditcardamount
    dict("custno")=_custno
    dict("debitcardamount")=_debitcardamount
    dict("directbankamount")=_directbankamount
    dict("directbankref")=_directbankref
    dict("editdate")=_editdate
    dict("isdirectbank")=_isdirectbank
    dict("loyaltyamount")=_loyaltyamount
    dict("onaccountamt")=_onaccountamt
    dict("otheramount")=_otheramount
    dict("reference")=_reference
    dict("serverno")=_serverno
    dict("tillno")=_tillno
    dict("transactiondate")=_transactiondate
    ' Written under useredit, so the same key feeds _FromDictionary and _FromSQLReader.
    dict("useredit")=_usereditno
    dict("voucheramount")=_voucheramount
    dict("invoiceno")=_invoiceno
    dict("salesorderno")=_salesorderno
    dict("projectno")=_projectno
    dict("description")=_description
    dict("directbank_bankglaccno")=_directbank_bankglaccno
    dict("settlement_discount_amt")=_settlement_discount_amt
    dict("jobcardno")=_jobcardno
    dict("currencyno")=_currencyno
    dict("currency_roe_default")=_currency_roe_default
    dict("amount_3rdparty_finance")=_amount_3rdparty_finance
    dict("amount_3rdparty_finance_fee")=_amount_3rdparty_finance_fee
    dict("finance_3rdpartyno")=_finance_3rdpartyno
    dict("unique_id")=_unique_id
    dict("amount_cancellation_fee")=_amount_cancellation_fee
  return dict
End Function

''' <summary>
''' Load object from SQL query result. Not needing all columns present. 
''' </summary>
''' <param name="reader">SQL reader object</param>
''' <param name="colidx">column index dictionary</param>
Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String,Integer))
    ' colidx maps column names to reader ordinals. Columns absent from it are skipped and keep
    ' their current values, so a partial SELECT fills only what it returns. Like _FromDictionary,
    ' it writes fields directly, with no notification, existence check or cache clearing.
    Dim i As Integer = 0

    If colidx.TryGetValue("paymentno", i ) Then
      ' IsDBNull is checked first, because the typed getters such as GetInt32 throw on a null
      ' column.
      If reader.IsDBNull(i) Then
         _paymentno = 0
      Else
        _paymentno =reader.GetInt32(i)
      End If
    End If

    If colidx.TryGetValue("amttendered", i ) Then
      If reader.IsDBNull(i) Then
         _amttendered = 0D
      Else
        ' Only the upper 12,2 bound is applied, through Math.Min. A value above it becomes the
        ' bound, while a value below the lower bound is kept as read.
        _amttendered =Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12,2))
      End If
    End If

    If colidx.TryGetValue("auditno", i ) Then
      If reader.IsDBNull(i) Then
         _auditno = Nothing
      Else
        ' Nullable keys read 0 as 0; only the setter maps 0 to Nothing.
        _auditno =reader.GetInt32(i)
      End If
    End If

    If colidx.TryGetValue("bankbranchno", i ) Then
      If reader.IsDBNull(i) Then
         _bankbranchno = Nothing
      Else
        ' Strings are stored at whatever length the column returns, with no 15-character cut.
        _bankbranchno =reader.GetString(i)
      End If
    End If

    If colidx.TryGetValue("branchno", i ) Then
      If reader.IsDBNull(i) Then
         _branchno = Nothing
      Else
        _branchno =reader.GetInt32(i)
      End If
    End If

    If colidx.TryGetValue("cashamount", i ) Then
      If reader.IsDBNull(i) Then
         _cashamount = 0D
      Else
        _cashamount =Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12,2))
      End If
    End If

    If colidx.TryGetValue("cashupdate", i ) Then
      If reader.IsDBNull(i) Then
         _cashupdate = Nothing
      Else
        ' Dates come straight from GetDateTime, time of day included.
        _cashupdate =reader.GetDateTime(i)
      End If
    End If

    If colidx.TryGetValue("cashupno", i ) Then
      If reader.IsDBNull(i) Then
         _cashupno = Nothing
      Else
        _cashupno =reader.GetInt32(i)
      End If
    End If

    If colidx.TryGetValue("cashupprinted", i ) Then
      If reader.IsDBNull(i) Then
         _cashupprinted = False
      Else
        _cashupprinted =reader.GetBoolean(i)
      End If
    End If

    If colidx.TryGetValue("changegiven", i ) Then
      If reader.IsDBNull(i) Then
         _changegiven = 0D
      Else
        _changegiven =Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12,2))
      End If
    End If

    If colidx.TryGetValue("chequeamount", i ) Then
      If reader.IsDBNull(i) Then
         _chequeamount = 0D
      Else
        _chequeamount =Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12,2))
      End If
    End If

    If colidx.TryGetValue("chequeno", i ) Then
      If reader.IsDBNull(i) Then
         _chequeno = Nothing
      Else
        _chequeno =reader.GetString(i)
      End If
    End If

    If colidx.TryGetValue("creditcardamount", i ) Then
      If reader.IsDBNull(i) Then
         _creditcardamount = 0D
      Else
        _creditcardamount =Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12,2))
      End If
    End If

    If colidx.TryGetValue("custno", i ) Then
      If reader.IsDBNull(i) Then
         _custno = Nothing
      Else
        _custno =reader.GetInt32(i)
      End If
    End If

    If colidx.TryGetValue("debitcardamount", i ) Then
      If reader.IsDBNull(i) Then
         _debitcardamount = 0D
      Else
        _debitcardamount =Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12,2))
      End If
    End If

    If colidx.TryGetValue("directbankamount", i ) Then
      If reader.IsDBNull(i) Then
         _directbankamount = 0D
      Else
        ' Uses the 11,2 upper bound to match the directbankamount setter.
        _directbankamount =Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(11,2))
      End If
    End If

    If colidx.TryGetValue("directbankref", i ) Then
      If reader.IsDBNull(i) Then
         _directbankref = Nothing
      Else
        _directbankref =reader.GetString(i)
      End If
    End If

    If colidx.TryGetValue("editdate", i ) Then
      If reader.IsDBNull(i) Then
         _editdate = Nothing
      Else
        _editdate =reader.GetDateTime(i)
      End If
    End If

    If colidx.TryGetValue("isdirectbank", i ) Then
      If reader.IsDBNull(i) Then
         _isdirectbank = False
      Else
        _isdirectbank =reader.GetBoolean(i)
      End If
    End If

    If colidx.TryGetValue("loyaltyamount", i ) Then
      If reader.IsDBNull(i) Then
         _loyaltyamount = 0D
      Else
        _loyaltyamount =Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12,2))
      End If
    End If

    If colidx.TryGetValue("onaccountamt", i ) Then
      If reader.IsDBNull(i) Then
         _onaccountamt = 0D
      Else
        _onaccountamt =Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12,2))
      End If
    End If

    If colidx.TryGetValue("otheramount", i ) Then
      If reader.IsDBNull(i) Then
         _otheramount = 0D
      Else
        _otheramount =Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12,2))
      End If
    End If

    If colidx.TryGetValue("reference", i ) Then
      If reader.IsDBNull(i) Then
         _reference = Nothing
      Else
        _reference =reader.GetString(i)
      End If
    End If

    If colidx.TryGetValue("serverno", i ) Then
      If reader.IsDBNull(i) Then
         _serverno = 0
      Else
        _serverno =reader.GetInt32(i)
      End If
    End If

    If colidx.TryGetValue("tillno", i ) Then
      If reader.IsDBNull(i) Then
         _tillno = Nothing
      Else
        _tillno =reader.GetInt32(i)
      End If
    End If

    If colidx.TryGetValue("transactiondate", i ) Then
      If reader.IsDBNull(i) Then
         _transactiondate = Nothing
      Else
        _transactiondate =reader.GetDateTime(i)
      End If
    End If

    ' The column useredit is read into _usereditno, matching the key _ToDictionary writes.
    If colidx.TryGetValue("useredit", i ) Then
      If reader.IsDBNull(i) Then
         _usereditno = Nothing
      Else
        _usereditno =reader.GetInt32(i)
      End If
    End If

    If colidx.TryGetValue("voucheramount", i ) Then
      If reader.IsDBNull(i) Then
         _voucheramount = 0D
      Else
        _voucheramount =Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12,2))
      End If
    End If

    If colidx.TryGetValue("invoiceno", i ) Then
      If reader.IsDBNull(i) Then
         _invoiceno = Nothing
      Else
        _invoiceno =reader.GetInt32(i)
      End If
    End If

    If colidx.TryGetValue("salesorderno", i ) Then
      If reader.IsDBNull(i) Then
         _salesorderno = Nothing
      Else
        _salesorderno =reader.GetInt32(i)
      End If
    End If

    If colidx.TryGetValue("projectno", i ) Then
      If reader.IsDBNull(i) Then
         _projectno = Nothing
      Else
        _projectno =reader.GetInt32(i)
      End If
    End If

    If colidx.TryGetValue("description", i ) Then
      If reader.IsDBNull(i) Then
         _description = Nothing
      Else
        _description =reader.GetString(i)
      End If
    End If

    If colidx.TryGetValue("directbank_bankglaccno", i ) Then
      If reader.IsDBNull(i) Then
         _directbank_bankglaccno = Nothing
      Else
        _directbank_bankglaccno =reader.GetInt32(i)
      End If
    End If

    If colidx.TryGetValue("settlement_discount_amt", i ) Then
      If reader.IsDBNull(i) Then
         _settlement_discount_amt = 0D
      Else
        _settlement_discount_amt =Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12,2))
      End If
    End If

    If colidx.TryGetValue("jobcardno", i ) Then
      If reader.IsDBNull(i) Then
         _jobcardno = Nothing
      Else
        _jobcardno =reader.GetInt32(i)
      End If
    End If

    If colidx.TryGetValue("currencyno", i ) Then
      If reader.IsDBNull(i) Then
         _currencyno = Nothing
      Else
        _currencyno =reader.GetInt32(i)
      End If
    End If

    If colidx.TryGetValue("currency_roe_default", i ) Then
      If reader.IsDBNull(i) Then
         _currency_roe_default = 0D
      Else
        _currency_roe_default =Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12,2))
      End If
    End If

    If colidx.TryGetValue("amount_3rdparty_finance", i ) Then
      If reader.IsDBNull(i) Then
         _amount_3rdparty_finance = 0D
      Else
        _amount_3rdparty_finance =Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12,2))
      End If
    End If

    If colidx.TryGetValue("amount_3rdparty_finance_fee", i ) Then
      If reader.IsDBNull(i) Then
         _amount_3rdparty_finance_fee = 0D
      Else
        _amount_3rdparty_finance_fee =Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12,2))
      End If
    End If

    If colidx.TryGetValue("finance_3rdpartyno", i ) Then
      If reader.IsDBNull(i) Then
         _finance_3rdpartyno = Nothing
      Else
        _finance_3rdpartyno =reader.GetInt32(i)
      End If
    End If

    If colidx.TryGetValue("unique_id", i ) Then
      If reader.IsDBNull(i) Then
         _unique_id = Nothing
      Else
        _unique_id =reader.GetString(i)
      End If
    End If

    If colidx.TryGetValue("amount_cancellation_fee", i ) Then
      If reader.IsDBNull(i) Then
         _amount_cancellation_fee = 0D
      Else
        ' Like every amount column here, this one is capped only from above.
        _amount_cancellation_fee =Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(12,2))
      End If
    End If

End Sub
End Class  'CLASS
End namespace
