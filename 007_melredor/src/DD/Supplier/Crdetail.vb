' Maps one row of the CRDETAIL table onto an object that tracks its own changes. Each property
' setter trims strings to the column width and clamps decimals to the column's precision. It then
' passes the value through PropertyModify, and only when the stored value really differs does it
' write the field and call PropertyHasChanged. Foreign-key properties hold a nullable number and
' treat 0 as no link. When the attached MelreDorContext allows it, they check that the target row
' exists, and they cache the related object, discarding it whenever the number changes. The load*,
' set*, isloaded* and unload* methods manage those cached objects, while _FromDictionary,
' _FromSQLReader and _ToDictionary copy raw field values in and out without going through the
' setters.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

Namespace DD.Supplier

''' <summary>
''' Only members marked DataMember take part in data-contract serialization; every navigation
''' property below is IgnoreDataMember and JsonIgnore, so serialized forms carry the foreign-key
''' numbers but never the loaded related objects.
''' </summary>
<Serializable, DataContract()> _
Public Class Crdetail
    Inherits DDbase

#Region " Properties "
    
    
    ''' <summary>
    ''' Backing field for the primary key; as a plain Integer it reads 0 until set, and a DBNull
    ''' from the dictionary or reader also leaves it 0.
    ''' </summary>
    Dim _detailno As Integer
    Dim _allocationnote As String
    ''' <summary>
    ''' Each foreign key is stored as a nullable number plus a cached object field; the number is
    ''' what gets saved and serialized, the object is only a lazily loaded copy for that number.
    ''' </summary>
    Dim _auditno As Nullable(Of Integer)
    ''' <summary>
    ''' Cleared to Nothing by the auditno setter whenever the key changes, so that the next read of
    ''' Audit loads the row for the new key instead of returning the old one.
    ''' </summary>
    Dim _Audit As Common.C_Audit_Trail = Nothing
    Dim _bdreftype As String
    Dim _branchno As Nullable(Of Integer)
    Dim _Branch As Common.C_Branches = Nothing
    Dim _clerkno As Nullable(Of Integer)
    Dim _Clerk As Employee.Employees = Nothing
    ''' <summary>
    ''' Money fields are plain Decimal, so "no value" is 0, never Nothing; the setters clamp them to
    ''' precision 11 or 12 with scale 2.
    ''' </summary>
    Dim _credit As Decimal
    Dim _creditorno As Nullable(Of Integer)
    Dim _Creditor As Crmaster = Nothing
    Dim _crrekonno As Nullable(Of Integer)
    Dim _Crrekon As Crrecondescriptions = Nothing
    Dim _debit As Decimal
    Dim _description As String
    Dim _docrefno As Integer
    Dim _editdate As Nullable(Of Date)
    Dim _empno As Nullable(Of Integer)
    Dim _Emp As Employee.Employees = Nothing
    Dim _module_ As String
    Dim _nota As String
    Dim _orderno As String
    Dim _purdate As Nullable(Of Date)
    Dim _reference As String
    Dim _serverno As Integer
    Dim _suppinvno As String
    Dim _usereditno As Nullable(Of Integer)
    Dim _Useredit As Employee.Employees = Nothing
    Dim _allocation As Decimal
    Dim _cr_recon_detailno As Nullable(Of Integer)
    Dim _Cr_Recon_Detail As Cr_Recon_Detail = Nothing
    Dim _cr_reconno As Nullable(Of Integer)
    Dim _Cr_Recon As Cr_Recon = Nothing
    ''' <summary>
    ''' Plain Boolean; a DBNull read from the dictionary or reader is turned into False.
    ''' </summary>
    Dim _recon_complete As Boolean
    Dim _payment_credits As Decimal
    Dim _payment_discount As Decimal
    Dim _payment_amount As Decimal
    Dim _payment_journalno As Nullable(Of Integer)
    Dim _Payment_Journal As Cr_Journal = Nothing

#End Region

#Region " Property Access Methods "

#Region " __table - Database table name "
    ''' <summary>
    ''' IgnoreDataMember keeps this metadata property out of the serialized contract; the value
    ''' names the table this class maps to.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "CRDETAIL"
        End Get
    End Property
#End Region

#Region " __primarykey - Primary key for data table Crdetail "
    <IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            ' Boxes the Integer key as Object so the base class can treat keys of every entity
            ' alike.
            Return detailno
        End Get
        Set(value As Object)
            ' Goes through the detailno setter rather than the field, so PropertyModify and the
            ' change notification still run; the Object value is converted to Integer by Visual
            ' Basic at assignment.
            detailno = value
        End Set
    End Property
#End Region

#Region " __pkcolname - Primary key column name for data table Crdetail "
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            ' Must match the key that _FromSQLReader, _FromDictionary and _ToDictionary use for
            ' the primary key.
            Return "detailno"
        End Get
    End Property
#End Region

#Region " detailno_NiceID - detailno as a string "
    Public ReadOnly Property detailno_NiceID() As String
        Get
            ' detailno is a non-nullable Integer, so this never returns Nothing; an unset key
            ' gives "0".
            Return detailno.ToString
        End Get
    End Property
#End Region

#Region " detailno - (Primary key) Detail number. "
    <DataMember()> _
    Public Overridable Property detailno() As Integer
        Get
            Return _detailno
        End Get
        Set
            Dim isDirty As Boolean = False
            ' PropertyModify runs before the comparison, so whatever it returns is what gets
            ' compared and stored; if it maps the incoming value back to the current one, nothing
            ' is marked dirty.
            value = PropertyModify("detailno", value)
            If _detailno <> value Then
                isDirty = True
            End If
            ' The field is written and PropertyHasChanged raised only on a real change; assigning
            ' the same number twice raises one notification at most.
            If isDirty Then
                _detailno = value
                PropertyHasChanged("detailno")
            End If
        End Set
    End Property
#End Region

#Region " allocationnote - Allocation Note "
    <DataMember()> _
    Public Overridable Property allocationnote() As String
        Get
            Return _allocationnote
        End Get
        Set(value As String)
            Dim isDirty As Boolean = False
            ' Strings longer than 60 characters keep their first 60. Truncation forces isDirty, so
            ' a 70-character value whose first 60 characters equal the stored text still raises a
            ' change notification.
            If value IsNot Nothing AndAlso value.Length > 60 Then
                value = value.Substring(0, 60)
                isDirty = True
            End If
            ' PropertyModify receives the already truncated value, and its result is stored as
            ' returned without a second length check.
            value = PropertyModify("allocationnote", value)
            ' A Nothing value counts as a change only if something was stored; otherwise Equals is
            ' called on the non-null new value, an ordinal, case-sensitive comparison, so "abc"
            ' replacing "ABC" is a change.
            If value Is Nothing Then
                If _allocationnote IsNot Nothing Then
                    isDirty = True
                End If
            Else
                If Not value.Equals(_allocationnote) Then
                    isDirty = True
                End If
            End If
            If isDirty Then
                _allocationnote = value
                PropertyHasChanged("allocationnote")
            End If
        End Set
    End Property
#End Region

#Region " auditno - Audit number "
    <DataMember()> _
    Public Overridable Property auditno() As Nullable(Of Integer)
        Get
            Return _auditno
        End Get
        Set(value As Nullable(Of Integer))
            ' Comparing a Nothing nullable with 0 yields Nothing, which If treats as False, so
            ' Nothing passes through untouched while 0 becomes Nothing; setting 0 on a row with no
            ' audit link therefore changes nothing and raises no event.
            If value = 0 Then value = Nothing 'Auto Nullify 0 foreign
            Dim isDirty As Boolean = False
            value = PropertyModify("auditno", value)
            If value Is Nothing Then
                If _auditno IsNot Nothing Then
                    isDirty = True
                End If
            Else
                ' Equals on a Nullable(Of Integer) compares the underlying numbers, so assigning 5
                ' when 5 is already stored is not a change.
                If Not value.Equals(_auditno) Then
                    isDirty = True
                End If
            End If
            If isDirty Then
                ' The existence check runs only with a context attached, a non-null value, the
                ' context not in its loading phase and __checkForeignExists set; And evaluates
                ' both operands every time.
                If _ddx IsNot Nothing Then
                    If value IsNot Nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                        ' The exception is thrown before either field is touched, so a failed
                        ' assignment leaves the previous key and cached Audit exactly as they
                        ' were.
                        If Not _ddx.Exists(Of Global.melredor.Common.C_Audit_Trail)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("C_AUDIT_TRAIL #{0} Does Not Exist In Database [Crdetail]", value))
                        End If
                    End If
                End If
                ' Dropping the cached object here keeps key and object in step: the next read of
                ' Audit loads the row for the new number.
                _Audit = Nothing
                _auditno = value
                PropertyHasChanged("auditno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Browsable(True) keeps the related object visible to designers and property grids, while the
    ''' two ignore attributes keep it out of every serialized form.
    ''' </summary>
    <IgnoreDataMember(), Browsable(True)>
    <JsonIgnore()>
    Public Overridable ReadOnly Property Audit() As Global.melredor.Common.C_Audit_Trail
        Get
            ' No key means no related row, so Nothing is returned without consulting the context
            ' or __AutoLoad.
            If _auditno Is Nothing Then Return Nothing
            If _Audit Is Nothing Then
                ' With __AutoLoad the first read triggers loadAudit. Otherwise callers must call
                ' loadAudit themselves or get an exception. With __AutoLoad but no context,
                ' loadAudit returns quietly and this getter then yields Nothing even though
                ' auditno is set.
                If __AutoLoad Then
                    loadAudit()
                Else
                    Throw New Exception("Attempted to access Audit before calling loadAudit [C_AUDIT_TRAIL]")
                End If
            End If
            Return _Audit
        End Get
    End Property

    ''' <summary>
    ''' Unlike detailno_NiceID, this returns Nothing rather than a string when no audit key is set.
    ''' </summary>
    Public ReadOnly Property auditno_NiceID() As String
        Get
            If auditno Is Nothing Then Return Nothing
            Return auditno.ToString
        End Get
    End Property

    ''' <summary>
    ''' Reports only whether an object is cached; it does not compare that object's key with
    ''' _auditno.
    ''' </summary>
    Public Function isloadedAudit() As Boolean
        If _Audit Is Nothing Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Drops the cached object but keeps auditno; the next Audit read reloads it under __AutoLoad
    ''' or throws otherwise.
    ''' </summary>
    Public Sub unloadAudit()
        _Audit = Nothing
    End Sub

    ''' <summary>
    ''' reload forces a fresh fetch even when a matching object is cached; cached makes the fetch
    ''' use the context's LoadCached instead of Load.
    ''' </summary>
    Public Sub loadAudit(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        ' Without a context nothing can be fetched. Under __AutoLoad the sub returns silently so
        ' the Audit getter does not throw; otherwise the caller is told the context is missing.
        If ddx Is Nothing Then
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadAudit")
        End If
        ' A null key always leaves the cache empty, whatever reload and cached say.
        If _auditno Is Nothing Then
            _Audit = Nothing
            Exit Sub
        End If
        If _Audit IsNot Nothing Then
            If Not reload Then
                If _Audit IsNot Nothing Then
                    ' The key comparison catches a cached object that belongs to an earlier
                    ' number, for example after _FromDictionary or _FromSQLReader overwrote
                    ' _auditno directly without clearing _Audit; only a matching object is kept.
                    If _Audit.__primarykey = _auditno Then
                        Exit Sub
                    End If
                End If
            End If
        End If
        ' Either branch replaces the cached object with whatever the context returns for _auditno.
        If cached Then
            _Audit = ddx.LoadCached(Of Global.melredor.Common.C_Audit_Trail)(_auditno)
        Else
            _Audit = ddx.Load(Of Global.melredor.Common.C_Audit_Trail)(_auditno)
        End If
    End Sub

    ''' <summary>
    ''' Stores the object and its key directly: PropertyModify, the 0-to-Nothing rule and the
    ''' existence check are all bypassed, and a change notification for auditno is raised only when
    ''' the link really moves.
    ''' </summary>
    Public Sub setAudit(ob As Global.melredor.Common.C_Audit_Trail)
        Dim isChanged As Boolean
        ' When an object is already cached the comparison is by reference, so a different instance
        ' of the same row starts out as a change here.
        If isloadedAudit() Then
            If Audit IsNot ob Then
                isChanged = True
            Else
                isChanged = False
            End If
        Else
            isChanged = True
        End If
        _Audit = ob
        ' Passing Nothing clears the key; the notification then follows the first test, so it is
        ' raised whenever nothing was cached, even if _auditno was already Nothing.
        If ob Is Nothing Then
            _auditno = Nothing
        Else
            ' A key match overrides the reference test: with _auditno = 5 and a new instance whose
            ' key is 5, isChanged ends False and no event fires, though the new instance replaces
            ' the cached one.
            If _auditno IsNot Nothing AndAlso _auditno = DirectCast(ob, Common.C_Audit_Trail).__primarykey Then
                isChanged = False
            Else
                ' Only the key is copied from the object; the object's other fields are not read
                ' or saved through this row.
                _auditno = DirectCast(ob, Common.C_Audit_Trail).__primarykey 'Only Set PK
                isChanged = True
            End If
        End If
        If isChanged Then
            PropertyHasChanged("auditno")
        End If
    End Sub
#End Region

#Region " bdreftype - Branch Debtor Reference Type "
    <DataMember()> _
    Public Overridable Property bdreftype() As String
        Get
            Return _bdreftype
        End Get
        Set(value As String)
            Dim isDirty As Boolean = False
            ' Kept to 3 characters, so "ABCD" is stored as "ABC" and counts as a change even if
            ' "ABC" was already there.
            If value IsNot Nothing AndAlso value.Length > 3 Then
                value = value.Substring(0, 3)
                isDirty = True
            End If
            value = PropertyModify("bdreftype", value)
            If value Is Nothing Then
                If _bdreftype IsNot Nothing Then
                    isDirty = True
                End If
            Else
                If Not value.Equals(_bdreftype) Then
                    isDirty = True
                End If
            End If
            If isDirty Then
                _bdreftype = value
                PropertyHasChanged("bdreftype")
            End If
        End Set
    End Property
#End Region

#Region " branchno - Branch code "
    <DataMember()> _
    Public Overridable Property branchno() As Nullable(Of Integer)
        Get
            Return _branchno
        End Get
        Set(value As Nullable(Of Integer))
            ' Same 0-means-no-link rule as auditno: branchno = 0 is stored as Nothing, and Nothing
            ' itself passes through.
            If value = 0 Then value = Nothing 'Auto Nullify 0 foreign
            Dim isDirty As Boolean = False
            value = PropertyModify("branchno", value)
            If value Is Nothing Then
                If _branchno IsNot Nothing Then
                    isDirty = True
                End If
            Else
                If Not value.Equals(_branchno) Then
                    isDirty = True
                End If
            End If
            If isDirty Then
                If _ddx IsNot Nothing Then
                    ' The branch must exist in C_BRANCHES only when a context is attached, not
                    ' loading and __checkForeignExists is on; setting branchno with no context
                    ' skips the lookup entirely.
                    If value IsNot Nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                        If Not _ddx.Exists(Of Global.melredor.Common.C_Branches)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("C_BRANCHES #{0} Does Not Exist In Database [Crdetail]", value))
                        End If
                    End If
                End If
                ' Clearing the cached branch must happen on every key change, including a change
                ' to Nothing, so the Branch getter never returns a branch for a different number.
                _Branch = Nothing
                _branchno = value
                PropertyHasChanged("branchno")
            End If
        End Set
    End Property

    <IgnoreDataMember(), Browsable(True)>
    <JsonIgnore()>
    Public Overridable ReadOnly Property Branch() As Global.melredor.Common.C_Branches
        Get
            ' Reading Branch with a null branchno returns Nothing and never throws, even when
            ' __AutoLoad is off.
            If _branchno Is Nothing Then Return Nothing
            If _Branch Is Nothing Then
                If __AutoLoad Then
                    loadBranch()
                Else
                    ' Without __AutoLoad, callers must run loadBranch before the first read; the
                    ' message names the table so the missing call is easy to find.
                    Throw New Exception("Attempted to access Branch before calling loadBranch [C_BRANCHES]")
                End If
            End If
            Return _Branch
        End Get
    End Property

    Public ReadOnly Property branchno_NiceID() As String
        Get
            If branchno Is Nothing Then Return Nothing
            Return branchno.ToString
        End Get
    End Property

    Public Function isloadedBranch() As Boolean
        If _Branch Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadBranch()
        _Branch = Nothing
    End Sub

    Public Sub loadBranch(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            ' Mirrors loadAudit: a missing context is ignored under __AutoLoad and is an error
            ' otherwise.
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadBranch")
        End If
        If _branchno Is Nothing Then
            _Branch = Nothing
            Exit Sub
        End If
        If _Branch IsNot Nothing Then
            If Not reload Then
                If _Branch IsNot Nothing Then
                    ' A cached branch whose key still equals _branchno is reused unless reload is
                    ' True.
                    If _Branch.__primarykey = _branchno Then
                        Exit Sub
                    End If
                End If
            End If
        End If
        If cached Then
            ' cached and reload are independent: reload decides whether to fetch, cached decides
            ' which context method performs the fetch.
            _Branch = ddx.LoadCached(Of Global.melredor.Common.C_Branches)(_branchno)
        Else
            _Branch = ddx.Load(Of Global.melredor.Common.C_Branches)(_branchno)
        End If
    End Sub

    Public Sub setBranch(ob As Global.melredor.Common.C_Branches)
        Dim isChanged As Boolean
        ' Mirrors setAudit; with nothing cached, any call starts as a change until the key
        ' comparison below says otherwise.
        If isloadedBranch() Then
            If Branch IsNot ob Then
                isChanged = True
            Else
                isChanged = False
            End If
        Else
            isChanged = True
        End If
        _Branch = ob
        If ob Is Nothing Then
            _branchno = Nothing
        Else
            ' Same key means no notification even when a different branch instance is supplied;
            ' the supplied instance still replaces the cached one.
            If _branchno IsNot Nothing AndAlso _branchno = DirectCast(ob, Common.C_Branches).__primarykey Then
                isChanged = False
            Else
                _branchno = DirectCast(ob, Common.C_Branches).__primarykey 'Only Set PK
                isChanged = True
            End If
        End If
        If isChanged Then
            PropertyHasChanged("branchno")
        End If
    End Sub
#End Region

#Region " clerkno - Capturing clerk "
    <DataMember()> _
    Public Overridable Property clerkno() As Nullable(Of Integer)
        Get
            Return _clerkno
        End Get
        Set(value As Nullable(Of Integer))
            If value = 0 Then value = Nothing 'Auto Nullify 0 foreign
            ' Same change logic as the other foreign keys: 0 becomes Nothing, then PropertyModify,
            ' then a comparison with the stored number.
            Dim isDirty As Boolean = False
            value = PropertyModify("clerkno", value)
            If value Is Nothing Then
                If _clerkno IsNot Nothing Then
                    isDirty = True
                End If
            Else
                If Not value.Equals(_clerkno) Then
                    isDirty = True
                End If
            End If
            If isDirty Then
                If _ddx IsNot Nothing Then
                    ' Both clerkno and empno point at EMPLOYEES, so the same employee number can
                    ' pass the existence check for both links; each keeps its own cached object.
                    If value IsNot Nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                        If Not _ddx.Exists(Of Global.melredor.Employee.Employees)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Crdetail]", value))
                        End If
                    End If
                End If
                ' Only the clerk cache is cleared; a cached Emp or Useredit for the same employee
                ' is left alone.
                _Clerk = Nothing
                _clerkno = value
                PropertyHasChanged("clerkno")
            End If
        End Set
    End Property

    <IgnoreDataMember(), Browsable(True)>
    <JsonIgnore()>
    Public Overridable ReadOnly Property Clerk() As Global.melredor.Employee.Employees
        Get
            If _clerkno Is Nothing Then Return Nothing
            If _Clerk Is Nothing Then
                ' loadClerk is called with its defaults, so the first read uses the context's Load
                ' rather than LoadCached.
                If __AutoLoad Then
                    loadClerk()
                Else
                    Throw New Exception("Attempted to access Clerk before calling loadClerk [EMPLOYEES]")
                End If
            End If
            Return _Clerk
        End Get
    End Property

    Public ReadOnly Property clerkno_NiceID() As String
        Get
            If clerkno Is Nothing Then Return Nothing
            Return clerkno.ToString
        End Get
    End Property

    Public Function isloadedClerk() As Boolean
        If _Clerk Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadClerk()
        _Clerk = Nothing
    End Sub

    Public Sub loadClerk(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            ' When the context is missing under __AutoLoad, _Clerk stays Nothing and the Clerk
            ' getter returns Nothing for a row that does have a clerk number.
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadClerk")
        End If
        If _clerkno Is Nothing Then
            _Clerk = Nothing
            Exit Sub
        End If
        If _Clerk IsNot Nothing Then
            If Not reload Then
                If _Clerk IsNot Nothing Then
                    ' Keeps a cached clerk only if its key matches; after a direct field write the
                    ' mismatch forces a reload.
                    If _Clerk.__primarykey = _clerkno Then
                        Exit Sub
                    End If
                End If
            End If
        End If
        If cached Then
            _Clerk = ddx.LoadCached(Of Global.melredor.Employee.Employees)(_clerkno)
        Else
            _Clerk = ddx.Load(Of Global.melredor.Employee.Employees)(_clerkno)
        End If
    End Sub

    Public Sub setClerk(ob As Global.melredor.Employee.Employees)
        Dim isChanged As Boolean
        ' Mirrors setAudit: the reference test decides the default, the key test below decides the
        ' final outcome.
        If isloadedClerk() Then
            If Clerk IsNot ob Then
                isChanged = True
            Else
                isChanged = False
            End If
        Else
            isChanged = True
        End If
        _Clerk = ob
        If ob Is Nothing Then
            _clerkno = Nothing
        Else
            ' For example, clerk 12 cached and setClerk given another object with key 12: the new
            ' object is cached, _clerkno stays 12 and no event fires.
            If _clerkno IsNot Nothing AndAlso _clerkno = DirectCast(ob, Employee.Employees).__primarykey Then
                isChanged = False
            Else
                _clerkno = DirectCast(ob, Employee.Employees).__primarykey 'Only Set PK
                isChanged = True
            End If
        End If
        If isChanged Then
            PropertyHasChanged("clerkno")
        End If
    End Sub
#End Region

#Region " credit - Credit Amount "
    <DataMember()> _
    Public Overridable Property credit() As Decimal
        Get
            Return _credit
        End Get
        Set
            Dim isDirty As Boolean = False
            ' Values above the largest number allowed for precision 11 and scale 2 are pulled down
            ' to that maximum, unless the context is loading, when the incoming value is stored as
            ' given; with no context the clamp always applies.
            If value > MaxValuePrecisionScale(11, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MaxValuePrecisionScale(11, 2)
                End If
            End If
            ' The same rule applies at the lower end using MinValuePrecisionScale, so both limits
            ' are enforced outside the loading phase.
            If value < MinValuePrecisionScale(11, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MinValuePrecisionScale(11, 2)
                End If
            End If
            ' PropertyModify sees the clamped value; its result is stored without being clamped
            ' again.
            value = PropertyModify("credit", value)
            ' Decimal comparison is numeric, so replacing 1.0 with 1.00 is not a change and raises
            ' no event.
            If _credit <> value Then
                isDirty = True
            End If
            If isDirty Then
                _credit = value
                PropertyHasChanged("credit")
            End If
        End Set
    End Property
#End Region

#Region " creditorno - Creditor "
    <DataMember()> _
    Public Overridable Property creditorno() As Nullable(Of Integer)
        Get
            Return _creditorno
        End Get
        Set(value As Nullable(Of Integer))
            ' creditorno follows the same 0-to-Nothing and existence-check rules, checked against
            ' CRMASTER.
            If value = 0 Then value = Nothing 'Auto Nullify 0 foreign
            Dim isDirty As Boolean = False
            value = PropertyModify("creditorno", value)
            If value Is Nothing Then
                If _creditorno IsNot Nothing Then
                    isDirty = True
                End If
            Else
                If Not value.Equals(_creditorno) Then
                    isDirty = True
                End If
            End If
            If isDirty Then
                If _ddx IsNot Nothing Then
                    If value IsNot Nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                        ' Exists is asked with the nullable value; a missing creditor throws
                        ' before anything is stored.
                        If Not _ddx.Exists(Of Global.melredor.Supplier.Crmaster)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("CRMASTER #{0} Does Not Exist In Database [Crdetail]", value))
                        End If
                    End If
                End If
                ' Clearing the cached creditor ensures the Creditor getter reloads for the new
                ' number.
                _Creditor = Nothing
                _creditorno = value
                PropertyHasChanged("creditorno")
            End If
        End Set
    End Property

    <IgnoreDataMember(), Browsable(True)>
    <JsonIgnore()>
    Public Overridable ReadOnly Property Creditor() As Global.melredor.Supplier.Crmaster
        Get
            ' A row with no creditor number returns Nothing for Creditor rather than throwing.
            If _creditorno Is Nothing Then Return Nothing
            If _Creditor Is Nothing Then
                If __AutoLoad Then
                    loadCreditor()
                Else
                    Throw New Exception("Attempted to access Creditor before calling loadCreditor [CRMASTER]")
                End If
            End If
            Return _Creditor
        End Get
    End Property

    Public ReadOnly Property creditorno_NiceID() As String
        Get
            If creditorno Is Nothing Then Return Nothing
            Return creditorno.ToString
        End Get
    End Property

    Public Function isloadedCreditor() As Boolean
        If _Creditor Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadCreditor()
        _Creditor = Nothing
    End Sub

    Public Sub loadCreditor(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            ' Mirrors loadAudit for the creditor link, including the silent return under
            ' __AutoLoad with no context.
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadCreditor")
        End If
        If _creditorno Is Nothing Then
            _Creditor = Nothing
            Exit Sub
        End If
        If _Creditor IsNot Nothing Then
            If Not reload Then
                If _Creditor IsNot Nothing Then
                    ' Only an object whose key equals _creditorno is kept; any other cached
                    ' creditor is replaced.
                    If _Creditor.__primarykey = _creditorno Then
                        Exit Sub
                    End If
                End If
            End If
        End If
        If cached Then
            _Creditor = ddx.LoadCached(Of Global.melredor.Supplier.Crmaster)(_creditorno)
        Else
            _Creditor = ddx.Load(Of Global.melredor.Supplier.Crmaster)(_creditorno)
        End If
    End Sub

    Public Sub setCreditor(ob As Global.melredor.Supplier.Crmaster)
        Dim isChanged As Boolean
        If isloadedCreditor() Then
            ' Reference comparison against the cached creditor; the Creditor getter does not load
            ' anything here because isloadedCreditor already confirmed an object is cached.
            If Creditor IsNot ob Then
                isChanged = True
            Else
                isChanged = False
            End If
        Else
            isChanged = True
        End If
        _Creditor = ob
        If ob Is Nothing Then
            _creditorno = Nothing
        Else
            If _creditorno IsNot Nothing AndAlso _creditorno = DirectCast(ob, Crmaster).__primarykey Then
                isChanged = False
            Else
                ' The creditor's key is copied without an existence check, since the caller
                ' supplied the object itself.
                _creditorno = DirectCast(ob, Crmaster).__primarykey 'Only Set PK
                isChanged = True
            End If
        End If
        If isChanged Then
            PropertyHasChanged("creditorno")
        End If
    End Sub
#End Region

#Region " crrekonno - Creditor reconcilingREKON "
    <DataMember()> _
    Public Overridable Property crrekonno() As Nullable(Of Integer)
        Get
            Return _crrekonno
        End Get
        Set(value As Nullable(Of Integer))
            ' crrekonno uses the same rules as the other links, checked against
            ' CRRECONDESCRIPTIONS.
            If value = 0 Then value = Nothing 'Auto Nullify 0 foreign
            Dim isDirty As Boolean = False
            value = PropertyModify("crrekonno", value)
            If value Is Nothing Then
                If _crrekonno IsNot Nothing Then
                    isDirty = True
                End If
            Else
                If Not value.Equals(_crrekonno) Then
                    isDirty = True
                End If
            End If
            If isDirty Then
                If _ddx IsNot Nothing Then
                    ' While the context is loading, no lookup is made, so keys read in bulk are
                    ' trusted as stored.
                    If value IsNot Nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                        If Not _ddx.Exists(Of Global.melredor.Supplier.Crrecondescriptions)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("CRRECONDESCRIPTIONS #{0} Does Not Exist In Database [Crdetail]", value))
                        End If
                    End If
                End If
                ' The cached description is dropped on any key change, including to Nothing.
                _Crrekon = Nothing
                _crrekonno = value
                PropertyHasChanged("crrekonno")
            End If
        End Set
    End Property

    <IgnoreDataMember(), Browsable(True)>
    <JsonIgnore()>
    Public Overridable ReadOnly Property Crrekon() As Global.melredor.Supplier.Crrecondescriptions
        Get
            ' No key gives Nothing without any load attempt.
            If _crrekonno Is Nothing Then Return Nothing
            If _Crrekon Is Nothing Then
                If __AutoLoad Then
                    loadCrrekon()
                Else
                    Throw New Exception("Attempted to access Crrekon before calling loadCrrekon [CRRECONDESCRIPTIONS]")
                End If
            End If
            Return _Crrekon
        End Get
    End Property

    Public ReadOnly Property crrekonno_NiceID() As String
        Get
            If crrekonno Is Nothing Then Return Nothing
            Return crrekonno.ToString
        End Get
    End Property

    Public Function isloadedCrrekon() As Boolean
        If _Crrekon Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadCrrekon()
        _Crrekon = Nothing
    End Sub

    Public Sub loadCrrekon(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            ' Silent return under __AutoLoad when there is no context, exception otherwise, as in
            ' the other load subs.
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadCrrekon")
        End If
        If _crrekonno Is Nothing Then
            _Crrekon = Nothing
            Exit Sub
        End If
        If _Crrekon IsNot Nothing Then
            If Not reload Then
                If _Crrekon IsNot Nothing Then
                    ' A cached description with a matching key is reused unless reload is
                    ' requested.
                    If _Crrekon.__primarykey = _crrekonno Then
                        Exit Sub
                    End If
                End If
            End If
        End If
        If cached Then
            _Crrekon = ddx.LoadCached(Of Global.melredor.Supplier.Crrecondescriptions)(_crrekonno)
        Else
            _Crrekon = ddx.Load(Of Global.melredor.Supplier.Crrecondescriptions)(_crrekonno)
        End If
    End Sub

    Public Sub setCrrekon(ob As Global.melredor.Supplier.Crrecondescriptions)
        Dim isChanged As Boolean
        If isloadedCrrekon() Then
            ' Reference test on the cached description decides the default outcome.
            If Crrekon IsNot ob Then
                isChanged = True
            Else
                isChanged = False
            End If
        Else
            isChanged = True
        End If
        _Crrekon = ob
        If ob Is Nothing Then
            _crrekonno = Nothing
        Else
            ' A key match cancels the notification, even if the supplied object is a different
            ' instance.
            If _crrekonno IsNot Nothing AndAlso _crrekonno = DirectCast(ob, Crrecondescriptions).__primarykey Then
                isChanged = False
            Else
                _crrekonno = DirectCast(ob, Crrecondescriptions).__primarykey 'Only Set PK
                isChanged = True
            End If
        End If
        If isChanged Then
            PropertyHasChanged("crrekonno")
        End If
    End Sub
#End Region

#Region " debit - Debit Amount  "
    <DataMember()> _
    Public Overridable Property debit() As Decimal
        Get
            Return _debit
        End Get
        Set
            Dim isDirty As Boolean = False
            ' debit uses the same precision 11, scale 2 limits as credit, applied only outside the
            ' context's loading phase.
            If value > MaxValuePrecisionScale(11, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MaxValuePrecisionScale(11, 2)
                End If
            End If
            ' Lower bound clamped the same way; while loading, out-of-range values are stored as
            ' given.
            If value < MinValuePrecisionScale(11, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MinValuePrecisionScale(11, 2)
                End If
            End If
            value = PropertyModify("debit", value)
            ' Numeric Decimal comparison decides whether the assignment is a change.
            If _debit <> value Then
                isDirty = True
            End If
            If isDirty Then
                _debit = value
                PropertyHasChanged("debit")
            End If
        End Set
    End Property
#End Region

#Region " description - Description "
    <DataMember()> _
    Public Overridable Property description() As String
        Get
            Return _description
        End Get
        Set(value As String)
            Dim isDirty As Boolean = False
            ' description is cut to its first 255 characters, and any cut counts as a change.
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                isDirty = True
            End If
            value = PropertyModify("description", value)
            If value Is Nothing Then
                If _description IsNot Nothing Then
                    isDirty = True
                End If
            Else
                ' Ordinal, case-sensitive comparison, so a change in letter case alone is treated
                ' as an edit.
                If Not value.Equals(_description) Then
                    isDirty = True
                End If
            End If
            If isDirty Then
                _description = value
                PropertyHasChanged("description")
            End If
        End Set
    End Property
#End Region

#Region " docrefno - Document Reference "
    <DataMember()> _
    Public Overridable Property docrefno() As Integer
        Get
            Return _docrefno
        End Get
        Set
            Dim isDirty As Boolean = False
            ' docrefno is a plain Integer with no range check; only PropertyModify can alter the
            ' value.
            value = PropertyModify("docrefno", value)
            If _docrefno <> value Then
                isDirty = True
            End If
            If isDirty Then
                _docrefno = value
                PropertyHasChanged("docrefno")
            End If
        End Set
    End Property
#End Region

#Region " editdate - Edit date "
    <DataMember()> _
    Public Overridable Property editdate() As Nullable(Of Date)
        Get
            Return _editdate
        End Get
        Set(value As Nullable(Of Date))
            Dim isDirty As Boolean = False
            ' editdate has no range handling; PropertyModify sees the value first.
            value = PropertyModify("editdate", value)
            If value Is Nothing Then
                If _editdate IsNot Nothing Then
                    isDirty = True
                End If
            Else
                ' Date equality compares ticks, so the same moment stored again is not a change,
                ' while one second later is.
                If Not value.Equals(_editdate) Then
                    isDirty = True
                End If
            End If
            If isDirty Then
                _editdate = value
                PropertyHasChanged("editdate")
            End If
        End Set
    End Property
#End Region

#Region " empno - Employee number "
    <DataMember()> _
    Public Overridable Property empno() As Nullable(Of Integer)
        Get
            Return _empno
        End Get
        Set(value As Nullable(Of Integer))
            ' empno uses the same 0-to-Nothing rule and EMPLOYEES existence check as clerkno.
            If value = 0 Then value = Nothing 'Auto Nullify 0 foreign
            Dim isDirty As Boolean = False
            value = PropertyModify("empno", value)
            If value Is Nothing Then
                If _empno IsNot Nothing Then
                    isDirty = True
                End If
            Else
                If Not value.Equals(_empno) Then
                    isDirty = True
                End If
            End If
            If isDirty Then
                If _ddx IsNot Nothing Then
                    If value IsNot Nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                        If Not _ddx.Exists(Of Global.melredor.Employee.Employees)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Crdetail]", value))
                        End If
                    End If
                End If
                ' Only the Emp cache is cleared; the clerk and useredit caches are unaffected even
                ' for the same employee.
                _Emp = Nothing
                _empno = value
                PropertyHasChanged("empno")
            End If
        End Set
    End Property

    <IgnoreDataMember(), Browsable(True)>
    <JsonIgnore()>
    Public Overridable ReadOnly Property Emp() As Global.melredor.Employee.Employees
        Get
            ' Nothing is returned for an empty empno regardless of __AutoLoad.
            If _empno Is Nothing Then Return Nothing
            If _Emp Is Nothing Then
                If __AutoLoad Then
                    loadEmp()
                Else
                    Throw New Exception("Attempted to access Emp before calling loadEmp [EMPLOYEES]")
                End If
            End If
            Return _Emp
        End Get
    End Property

    Public ReadOnly Property empno_NiceID() As String
        Get
            If empno Is Nothing Then Return Nothing
            Return empno.ToString
        End Get
    End Property

    Public Function isloadedEmp() As Boolean
        If _Emp Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadEmp()
        _Emp = Nothing
    End Sub

    Public Sub loadEmp(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            ' Mirrors the other load subs when no context is attached.
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadEmp")
        End If
        If _empno Is Nothing Then
            _Emp = Nothing
            Exit Sub
        End If
        If _Emp IsNot Nothing Then
            If Not reload Then
                If _Emp IsNot Nothing Then
                    ' Keeps the cached employee only while its key still equals _empno.
                    If _Emp.__primarykey = _empno Then
                        Exit Sub
                    End If
                End If
            End If
        End If
        If cached Then
            _Emp = ddx.LoadCached(Of Global.melredor.Employee.Employees)(_empno)
        Else
            _Emp = ddx.Load(Of Global.melredor.Employee.Employees)(_empno)
        End If
    End Sub

    Public Sub setEmp(ob As Global.melredor.Employee.Employees)
        Dim isChanged As Boolean
        If isloadedEmp() Then
            ' Reference test first; the key test below can still cancel the change.
            If Emp IsNot ob Then
                isChanged = True
            Else
                isChanged = False
            End If
        Else
            isChanged = True
        End If
        _Emp = ob
        If ob Is Nothing Then
            _empno = Nothing
        Else
            ' If the supplied employee has the key already stored, no notification is raised.
            If _empno IsNot Nothing AndAlso _empno = DirectCast(ob, Employee.Employees).__primarykey Then
                isChanged = False
            Else
                _empno = DirectCast(ob, Employee.Employees).__primarykey 'Only Set PK
                isChanged = True
            End If
        End If
        If isChanged Then
            PropertyHasChanged("empno")
        End If
    End Sub
#End Region

#Region " module_ - Branch identifier that derived this transaction "
    <DataMember()> _
    Public Overridable Property module_() As String
        Get
            Return _module_
        End Get
        Set(value As String)
            Dim isDirty As Boolean = False
            ' module_ is cut to 255 characters; the dictionaries and the reader use the key
            ' "module" for this property.
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                isDirty = True
            End If
            value = PropertyModify("module_", value)
            If value Is Nothing Then
                If _module_ IsNot Nothing Then
                    isDirty = True
                End If
            Else
                ' Ordinal comparison decides whether module_ changed.
                If Not value.Equals(_module_) Then
                    isDirty = True
                End If
            End If
            If isDirty Then
                _module_ = value
                PropertyHasChanged("module_")
            End If
        End Set
    End Property
#End Region

#Region " nota - Nota "
    <DataMember()> _
    Public Overridable Property nota() As String
        Get
            Return _nota
        End Get
        Set(value As String)
            Dim isDirty As Boolean = False
            ' nota is cut to 60 characters like allocationnote, and any cut forces a change
            ' notification.
            If value IsNot Nothing AndAlso value.Length > 60 Then
                value = value.Substring(0, 60)
                isDirty = True
            End If
            value = PropertyModify("nota", value)
            If value Is Nothing Then
                If _nota IsNot Nothing Then
                    isDirty = True
                End If
            Else
                ' Equals is only reached for a non-null value, so no method is called on Nothing.
                If Not value.Equals(_nota) Then
                    isDirty = True
                End If
            End If
            If isDirty Then
                _nota = value
                PropertyHasChanged("nota")
            End If
        End Set
    End Property
#End Region

#Region " orderno - Order number "
    <DataMember()> _
    Public Overridable Property orderno() As String
        Get
            Return _orderno
        End Get
        Set(value As String)
            Dim isDirty As Boolean = False
            ' orderno is kept to 30 characters; for example, a 31-character order number loses its
            ' last character.
            If value IsNot Nothing AndAlso value.Length > 30 Then
                value = value.Substring(0, 30)
                isDirty = True
            End If
            value = PropertyModify("orderno", value)
            If value Is Nothing Then
                If _orderno IsNot Nothing Then
                    isDirty = True
                End If
            Else
                ' Same ordinal, case-sensitive change test as the other strings.
                If Not value.Equals(_orderno) Then
                    isDirty = True
                End If
            End If
            If isDirty Then
                _orderno = value
                PropertyHasChanged("orderno")
            End If
        End Set
    End Property
#End Region

#Region " purdate - Purchase date "
    <DataMember()> _
    Public Overridable Property purdate() As Nullable(Of Date)
        Get
            Return _purdate
        End Get
        Set(value As Nullable(Of Date))
            Dim isDirty As Boolean = False
            ' purdate, like editdate, has no range handling before PropertyModify.
            value = PropertyModify("purdate", value)
            If value Is Nothing Then
                If _purdate IsNot Nothing Then
                    isDirty = True
                End If
            Else
                ' A Nothing purdate differs from any date; two equal dates are not a change.
                If Not value.Equals(_purdate) Then
                    isDirty = True
                End If
            End If
            If isDirty Then
                _purdate = value
                PropertyHasChanged("purdate")
            End If
        End Set
    End Property
#End Region

#Region " reference - Reference "
    <DataMember()> _
    Public Overridable Property reference() As String
        Get
            Return _reference
        End Get
        Set(value As String)
            Dim isDirty As Boolean = False
            ' reference is cut to 255 characters, with the cut itself counting as a change.
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                isDirty = True
            End If
            value = PropertyModify("reference", value)
            If value Is Nothing Then
                If _reference IsNot Nothing Then
                    isDirty = True
                End If
            Else
                ' Ordinal comparison decides whether the reference changed.
                If Not value.Equals(_reference) Then
                    isDirty = True
                End If
            End If
            If isDirty Then
                _reference = value
                PropertyHasChanged("reference")
            End If
        End Set
    End Property
#End Region

#Region " serverno - Unique data entry serverno "
    <DataMember()> _
    Public Overridable Property serverno() As Integer
        Get
            Return _serverno
        End Get
        Set
            Dim isDirty As Boolean = False
            ' serverno is a plain Integer; PropertyModify is the only step that can alter it.
            value = PropertyModify("serverno", value)
            If _serverno <> value Then
                isDirty = True
            End If
            If isDirty Then
                _serverno = value
                PropertyHasChanged("serverno")
            End If
        End Set
    End Property
#End Region

#Region " suppinvno - Supplier invoice number "
    <DataMember()> _
    Public Overridable Property suppinvno() As String
        Get
            Return _suppinvno
        End Get
        Set(value As String)
            Dim isDirty As Boolean = False
            ' suppinvno is kept to 35 characters; a 40-character invoice number is stored as its
            ' first 35.
            If value IsNot Nothing AndAlso value.Length > 35 Then
                value = value.Substring(0, 35)
                isDirty = True
            End If
            value = PropertyModify("suppinvno", value)
            If value Is Nothing Then
                If _suppinvno IsNot Nothing Then
                    isDirty = True
                End If
            Else
                ' Ordinal, case-sensitive test, so invoice numbers differing only in case count as
                ' different.
                If Not value.Equals(_suppinvno) Then
                    isDirty = True
                End If
            End If
            If isDirty Then
                _suppinvno = value
                PropertyHasChanged("suppinvno")
            End If
        End Set
    End Property
#End Region

#Region " usereditno - User who edited "
    <DataMember()> _
    Public Overridable Property usereditno() As Nullable(Of Integer)
        Get
            Return _usereditno
        End Get
        Set(value As Nullable(Of Integer))
            ' usereditno follows the same link rules; in dictionaries and the reader its column
            ' key is "useredit".
            If value = 0 Then value = Nothing 'Auto Nullify 0 foreign
            Dim isDirty As Boolean = False
            value = PropertyModify("usereditno", value)
            If value Is Nothing Then
                If _usereditno IsNot Nothing Then
                    isDirty = True
                End If
            Else
                If Not value.Equals(_usereditno) Then
                    isDirty = True
                End If
            End If
            If isDirty Then
                If _ddx IsNot Nothing Then
                    ' Checked against EMPLOYEES under the same guard conditions as the other
                    ' employee links.
                    If value IsNot Nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                        If Not _ddx.Exists(Of Global.melredor.Employee.Employees)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Crdetail]", value))
                        End If
                    End If
                End If
                ' Only the Useredit cache is dropped on a key change.
                _Useredit = Nothing
                _usereditno = value
                PropertyHasChanged("usereditno")
            End If
        End Set
    End Property

    <IgnoreDataMember(), Browsable(True)>
    <JsonIgnore()>
    Public Overridable ReadOnly Property Useredit() As Global.melredor.Employee.Employees
        Get
            ' Empty key means Nothing without any load attempt.
            If _usereditno Is Nothing Then Return Nothing
            If _Useredit Is Nothing Then
                If __AutoLoad Then
                    loadUseredit()
                Else
                    Throw New Exception("Attempted to access Useredit before calling loadUseredit [EMPLOYEES]")
                End If
            End If
            Return _Useredit
        End Get
    End Property

    Public ReadOnly Property usereditno_NiceID() As String
        Get
            If usereditno Is Nothing Then Return Nothing
            Return usereditno.ToString
        End Get
    End Property

    Public Function isloadedUseredit() As Boolean
        If _Useredit Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadUseredit()
        _Useredit = Nothing
    End Sub

    Public Sub loadUseredit(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            ' Mirrors the other load subs when no context is attached.
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadUseredit")
        End If
        If _usereditno Is Nothing Then
            _Useredit = Nothing
            Exit Sub
        End If
        If _Useredit IsNot Nothing Then
            If Not reload Then
                If _Useredit IsNot Nothing Then
                    ' Keeps the cached employee only while its key matches _usereditno.
                    If _Useredit.__primarykey = _usereditno Then
                        Exit Sub
                    End If
                End If
            End If
        End If
        If cached Then
            _Useredit = ddx.LoadCached(Of Global.melredor.Employee.Employees)(_usereditno)
        Else
            _Useredit = ddx.Load(Of Global.melredor.Employee.Employees)(_usereditno)
        End If
    End Sub

    Public Sub setUseredit(ob As Global.melredor.Employee.Employees)
        Dim isChanged As Boolean
        If isloadedUseredit() Then
            ' Reference test on the cached Useredit decides the default outcome.
            If Useredit IsNot ob Then
                isChanged = True
            Else
                isChanged = False
            End If
        Else
            isChanged = True
        End If
        _Useredit = ob
        If ob Is Nothing Then
            _usereditno = Nothing
        Else
            ' A matching key cancels the notification even for a different instance.
            If _usereditno IsNot Nothing AndAlso _usereditno = DirectCast(ob, Employee.Employees).__primarykey Then
                isChanged = False
            Else
                _usereditno = DirectCast(ob, Employee.Employees).__primarykey 'Only Set PK
                isChanged = True
            End If
        End If
        If isChanged Then
            PropertyHasChanged("usereditno")
        End If
    End Sub
#End Region

#Region " allocation - Allocation amount "
    <DataMember()> _
    Public Overridable Property allocation() As Decimal
        Get
            Return _allocation
        End Get
        Set
            Dim isDirty As Boolean = False
            ' allocation is clamped to precision 12 and scale 2, one digit wider than credit and
            ' debit, and only outside the loading phase.
            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            ' Lower limit applied with the same loading exception.
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MinValuePrecisionScale(12, 2)
                End If
            End If
            value = PropertyModify("allocation", value)
            ' Numeric comparison decides the change, so 0 and 0.00 are equal.
            If _allocation <> value Then
                isDirty = True
            End If
            If isDirty Then
                _allocation = value
                PropertyHasChanged("allocation")
            End If
        End Set
    End Property
#End Region

#Region " cr_recon_detailno - Cr_Recon_Detail "
    <DataMember()> _
    Public Overridable Property cr_recon_detailno() As Nullable(Of Integer)
        Get
            Return _cr_recon_detailno
        End Get
        Set(value As Nullable(Of Integer))
            ' cr_recon_detailno follows the same rules, checked against CR_RECON_DETAIL.
            If value = 0 Then value = Nothing 'Auto Nullify 0 foreign
            Dim isDirty As Boolean = False
            value = PropertyModify("cr_recon_detailno", value)
            If value Is Nothing Then
                If _cr_recon_detailno IsNot Nothing Then
                    isDirty = True
                End If
            Else
                If Not value.Equals(_cr_recon_detailno) Then
                    isDirty = True
                End If
            End If
            If isDirty Then
                If _ddx IsNot Nothing Then
                    ' No lookup is made without a context, while loading, or with
                    ' __checkForeignExists off.
                    If value IsNot Nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                        If Not _ddx.Exists(Of Global.melredor.Supplier.Cr_Recon_Detail)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("CR_RECON_DETAIL #{0} Does Not Exist In Database [Crdetail]", value))
                        End If
                    End If
                End If
                ' Clears the cached recon detail so its getter reloads for the new number.
                _Cr_Recon_Detail = Nothing
                _cr_recon_detailno = value
                PropertyHasChanged("cr_recon_detailno")
            End If
        End Set
    End Property

    <IgnoreDataMember(), Browsable(True)>
    <JsonIgnore()>
    Public Overridable ReadOnly Property Cr_Recon_Detail() As Global.melredor.Supplier.Cr_Recon_Detail
        Get
            ' Empty key means Nothing without consulting the context.
            If _cr_recon_detailno Is Nothing Then Return Nothing
            If _Cr_Recon_Detail Is Nothing Then
                If __AutoLoad Then
                    loadCr_Recon_Detail()
                Else
                    Throw New Exception("Attempted to access Cr_Recon_Detail before calling loadCr_Recon_Detail [CR_RECON_DETAIL]")
                End If
            End If
            Return _Cr_Recon_Detail
        End Get
    End Property

    Public ReadOnly Property cr_recon_detailno_NiceID() As String
        Get
            If cr_recon_detailno Is Nothing Then Return Nothing
            Return cr_recon_detailno.ToString
        End Get
    End Property

    Public Function isloadedCr_Recon_Detail() As Boolean
        If _Cr_Recon_Detail Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadCr_Recon_Detail()
        _Cr_Recon_Detail = Nothing
    End Sub

    Public Sub loadCr_Recon_Detail(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            ' Mirrors the other load subs when no context is attached.
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadCr_Recon_Detail")
        End If
        If _cr_recon_detailno Is Nothing Then
            _Cr_Recon_Detail = Nothing
            Exit Sub
        End If
        If _Cr_Recon_Detail IsNot Nothing Then
            If Not reload Then
                If _Cr_Recon_Detail IsNot Nothing Then
                    ' A cached detail is kept only while its key matches.
                    If _Cr_Recon_Detail.__primarykey = _cr_recon_detailno Then
                        Exit Sub
                    End If
                End If
            End If
        End If
        If cached Then
            _Cr_Recon_Detail = ddx.LoadCached(Of Global.melredor.Supplier.Cr_Recon_Detail)(_cr_recon_detailno)
        Else
            _Cr_Recon_Detail = ddx.Load(Of Global.melredor.Supplier.Cr_Recon_Detail)(_cr_recon_detailno)
        End If
    End Sub

    Public Sub setCr_Recon_Detail(ob As Global.melredor.Supplier.Cr_Recon_Detail)
        Dim isChanged As Boolean
        If isloadedCr_Recon_Detail() Then
            ' Reference test first, then the key test below decides the final outcome.
            If Cr_Recon_Detail IsNot ob Then
                isChanged = True
            Else
                isChanged = False
            End If
        Else
            isChanged = True
        End If
        _Cr_Recon_Detail = ob
        If ob Is Nothing Then
            _cr_recon_detailno = Nothing
        Else
            ' An identical key cancels the notification.
            If _cr_recon_detailno IsNot Nothing AndAlso _cr_recon_detailno = DirectCast(ob, Cr_Recon_Detail).__primarykey Then
                isChanged = False
            Else
                _cr_recon_detailno = DirectCast(ob, Cr_Recon_Detail).__primarykey 'Only Set PK
                isChanged = True
            End If
        End If
        If isChanged Then
            PropertyHasChanged("cr_recon_detailno")
        End If
    End Sub
#End Region

#Region " cr_reconno - Cr_Recon_Header "
    <DataMember()> _
    Public Overridable Property cr_reconno() As Nullable(Of Integer)
        Get
            Return _cr_reconno
        End Get
        Set(value As Nullable(Of Integer))
            ' cr_reconno follows the same link rules, checked against CR_RECON.
            If value = 0 Then value = Nothing 'Auto Nullify 0 foreign
            Dim isDirty As Boolean = False
            value = PropertyModify("cr_reconno", value)
            If value Is Nothing Then
                If _cr_reconno IsNot Nothing Then
                    isDirty = True
                End If
            Else
                If Not value.Equals(_cr_reconno) Then
                    isDirty = True
                End If
            End If
            If isDirty Then
                If _ddx IsNot Nothing Then
                    ' Guard conditions match every other existence check in this class.
                    If value IsNot Nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                        If Not _ddx.Exists(Of Global.melredor.Supplier.Cr_Recon)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("CR_RECON #{0} Does Not Exist In Database [Crdetail]", value))
                        End If
                    End If
                End If
                ' Cached recon header dropped on any change of key.
                _Cr_Recon = Nothing
                _cr_reconno = value
                PropertyHasChanged("cr_reconno")
            End If
        End Set
    End Property

    <IgnoreDataMember(), Browsable(True)>
    <JsonIgnore()>
    Public Overridable ReadOnly Property Cr_Recon() As Global.melredor.Supplier.Cr_Recon
        Get
            ' An empty key gives Nothing without any load attempt.
            If _cr_reconno Is Nothing Then Return Nothing
            If _Cr_Recon Is Nothing Then
                If __AutoLoad Then
                    loadCr_Recon()
                Else
                    Throw New Exception("Attempted to access Cr_Recon before calling loadCr_Recon [CR_RECON]")
                End If
            End If
            Return _Cr_Recon
        End Get
    End Property

    Public ReadOnly Property cr_reconno_NiceID() As String
        Get
            If cr_reconno Is Nothing Then Return Nothing
            Return cr_reconno.ToString
        End Get
    End Property

    Public Function isloadedCr_Recon() As Boolean
        If _Cr_Recon Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadCr_Recon()
        _Cr_Recon = Nothing
    End Sub

    Public Sub loadCr_Recon(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            ' Mirrors the other load subs when no context is attached.
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadCr_Recon")
        End If
        If _cr_reconno Is Nothing Then
            _Cr_Recon = Nothing
            Exit Sub
        End If
        If _Cr_Recon IsNot Nothing Then
            If Not reload Then
                If _Cr_Recon IsNot Nothing Then
                    ' A cached header is reused only while its key matches _cr_reconno.
                    If _Cr_Recon.__primarykey = _cr_reconno Then
                        Exit Sub
                    End If
                End If
            End If
        End If
        If cached Then
            _Cr_Recon = ddx.LoadCached(Of Global.melredor.Supplier.Cr_Recon)(_cr_reconno)
        Else
            _Cr_Recon = ddx.Load(Of Global.melredor.Supplier.Cr_Recon)(_cr_reconno)
        End If
    End Sub

    Public Sub setCr_Recon(ob As Global.melredor.Supplier.Cr_Recon)
        Dim isChanged As Boolean
        If isloadedCr_Recon() Then
            ' Reference test against the cached header sets the default outcome.
            If Cr_Recon IsNot ob Then
                isChanged = True
            Else
                isChanged = False
            End If
        Else
            isChanged = True
        End If
        _Cr_Recon = ob
        If ob Is Nothing Then
            _cr_reconno = Nothing
        Else
            ' A matching key suppresses the notification.
            If _cr_reconno IsNot Nothing AndAlso _cr_reconno = DirectCast(ob, Cr_Recon).__primarykey Then
                isChanged = False
            Else
                _cr_reconno = DirectCast(ob, Cr_Recon).__primarykey 'Only Set PK
                isChanged = True
            End If
        End If
        If isChanged Then
            PropertyHasChanged("cr_reconno")
        End If
    End Sub
#End Region

#Region " recon_complete - Reconciliation complete "
    <DataMember()> _
    Public Overridable Property recon_complete() As Boolean
        Get
            Return _recon_complete
        End Get
        Set
            Dim isDirty As Boolean = False
            ' Booleans have no range rule; only PropertyModify can alter the value before the
            ' comparison.
            value = PropertyModify("recon_complete", value)
            If _recon_complete <> value Then
                isDirty = True
            End If
            If isDirty Then
                _recon_complete = value
                PropertyHasChanged("recon_complete")
            End If
        End Set
    End Property
#End Region

#Region " payment_credits - payment credits "
    <DataMember()> _
    Public Overridable Property payment_credits() As Decimal
        Get
            Return _payment_credits
        End Get
        Set
            Dim isDirty As Boolean = False
            ' payment_credits uses the precision 12, scale 2 limits, skipped while the context is
            ' loading.
            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            ' Lower bound with the same exception for loading.
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MinValuePrecisionScale(12, 2)
                End If
            End If
            value = PropertyModify("payment_credits", value)
            ' Numeric comparison decides whether to notify.
            If _payment_credits <> value Then
                isDirty = True
            End If
            If isDirty Then
                _payment_credits = value
                PropertyHasChanged("payment_credits")
            End If
        End Set
    End Property
#End Region

#Region " payment_discount - Payment discount "
    <DataMember()> _
    Public Overridable Property payment_discount() As Decimal
        Get
            Return _payment_discount
        End Get
        Set
            Dim isDirty As Boolean = False
            ' payment_discount uses the same 12,2 clamping rules.
            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            ' Lower bound clamped likewise outside loading.
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MinValuePrecisionScale(12, 2)
                End If
            End If
            value = PropertyModify("payment_discount", value)
            ' Numeric comparison decides whether to notify.
            If _payment_discount <> value Then
                isDirty = True
            End If
            If isDirty Then
                _payment_discount = value
                PropertyHasChanged("payment_discount")
            End If
        End Set
    End Property
#End Region

#Region " payment_amount - Payment amount "
    <DataMember()> _
    Public Overridable Property payment_amount() As Decimal
        Get
            Return _payment_amount
        End Get
        Set
            Dim isDirty As Boolean = False
            ' payment_amount uses the same 12,2 clamping rules.
            If value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            ' Lower bound clamped likewise outside loading.
            If value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    value = MinValuePrecisionScale(12, 2)
                End If
            End If
            value = PropertyModify("payment_amount", value)
            ' Numeric comparison decides whether to notify.
            If _payment_amount <> value Then
                isDirty = True
            End If
            If isDirty Then
                _payment_amount = value
                PropertyHasChanged("payment_amount")
            End If
        End Set
    End Property
#End Region

#Region " payment_journalno - Payment journal "
    <DataMember()> _
    Public Overridable Property payment_journalno() As Nullable(Of Integer)
        Get
            Return _payment_journalno
        End Get
        Set(value As Nullable(Of Integer))
            ' payment_journalno follows the same link rules, checked against CR_JOURNAL.
            If value = 0 Then value = Nothing 'Auto Nullify 0 foreign
            Dim isDirty As Boolean = False
            value = PropertyModify("payment_journalno", value)
            If value Is Nothing Then
                If _payment_journalno IsNot Nothing Then
                    isDirty = True
                End If
            Else
                If Not value.Equals(_payment_journalno) Then
                    isDirty = True
                End If
            End If
            If isDirty Then
                If _ddx IsNot Nothing Then
                    ' Existence is checked only under the usual guard conditions.
                    If value IsNot Nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                        If Not _ddx.Exists(Of Global.melredor.Supplier.Cr_Journal)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("CR_JOURNAL #{0} Does Not Exist In Database [Crdetail]", value))
                        End If
                    End If
                End If
                ' Cached journal dropped on any key change.
                _Payment_Journal = Nothing
                _payment_journalno = value
                PropertyHasChanged("payment_journalno")
            End If
        End Set
    End Property

    <IgnoreDataMember(), Browsable(True)>
    <JsonIgnore()>
    Public Overridable ReadOnly Property Payment_Journal() As Global.melredor.Supplier.Cr_Journal
        Get
            ' An empty key gives Nothing without a load attempt.
            If _payment_journalno Is Nothing Then Return Nothing
            If _Payment_Journal Is Nothing Then
                If __AutoLoad Then
                    loadPayment_Journal()
                Else
                    Throw New Exception("Attempted to access Payment_Journal before calling loadPayment_Journal [CR_JOURNAL]")
                End If
            End If
            Return _Payment_Journal
        End Get
    End Property

    Public ReadOnly Property payment_journalno_NiceID() As String
        Get
            If payment_journalno Is Nothing Then Return Nothing
            Return payment_journalno.ToString
        End Get
    End Property

    Public Function isloadedPayment_Journal() As Boolean
        If _Payment_Journal Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadPayment_Journal()
        _Payment_Journal = Nothing
    End Sub

    Public Sub loadPayment_Journal(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            ' Mirrors the other load subs when no context is attached.
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadPayment_Journal")
        End If
        If _payment_journalno Is Nothing Then
            _Payment_Journal = Nothing
            Exit Sub
        End If
        If _Payment_Journal IsNot Nothing Then
            If Not reload Then
                If _Payment_Journal IsNot Nothing Then
                    ' A cached journal is kept only while its key matches.
                    If _Payment_Journal.__primarykey = _payment_journalno Then
                        Exit Sub
                    End If
                End If
            End If
        End If
        If cached Then
            _Payment_Journal = ddx.LoadCached(Of Global.melredor.Supplier.Cr_Journal)(_payment_journalno)
        Else
            _Payment_Journal = ddx.Load(Of Global.melredor.Supplier.Cr_Journal)(_payment_journalno)
        End If
    End Sub

    Public Sub setPayment_Journal(ob As Global.melredor.Supplier.Cr_Journal)
        Dim isChanged As Boolean
        If isloadedPayment_Journal() Then
            ' Reference test against the cached journal sets the default outcome.
            If Payment_Journal IsNot ob Then
                isChanged = True
            Else
                isChanged = False
            End If
        Else
            isChanged = True
        End If
        _Payment_Journal = ob
        If ob Is Nothing Then
            _payment_journalno = Nothing
        Else
            ' A matching key suppresses the notification.
            If _payment_journalno IsNot Nothing AndAlso _payment_journalno = DirectCast(ob, Cr_Journal).__primarykey Then
                isChanged = False
            Else
                _payment_journalno = DirectCast(ob, Cr_Journal).__primarykey 'Only Set PK
                isChanged = True
            End If
        End If
        If isChanged Then
            PropertyHasChanged("payment_journalno")
        End If
    End Sub
#End Region

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Builds a fresh name-to-type list on every call, covering the stored columns and the
    ''' navigation names, the latter typed as Nullable(Of Integer); the initial capacity of 30 is
    ''' exceeded and the dictionary simply grows.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim ret As New Dictionary(Of String, Type)(30)
        ret.Add("detailno", GetType(Integer))
        ret.Add("allocationnote", GetType(String))
        ret.Add("auditno", GetType(Nullable(Of Integer)))
        ret.Add("Audit", GetType(Nullable(Of Integer)))
        ret.Add("bdreftype", GetType(String))
        ret.Add("branchno", GetType(Nullable(Of Integer)))
        ret.Add("Branch", GetType(Nullable(Of Integer)))
        ret.Add("clerkno", GetType(Nullable(Of Integer)))
        ret.Add("Clerk", GetType(Nullable(Of Integer)))
        ret.Add("credit", GetType(Decimal))
        ret.Add("creditorno", GetType(Nullable(Of Integer)))
        ret.Add("Creditor", GetType(Nullable(Of Integer)))
        ret.Add("crrekonno", GetType(Nullable(Of Integer)))
        ret.Add("Crrekon", GetType(Nullable(Of Integer)))
        ret.Add("debit", GetType(Decimal))
        ret.Add("description", GetType(String))
        ret.Add("docrefno", GetType(Integer))
        ret.Add("editdate", GetType(Nullable(Of Date)))
        ret.Add("empno", GetType(Nullable(Of Integer)))
        ret.Add("Emp", GetType(Nullable(Of Integer)))
        ' The column key is "module", not the property name module_, matching _FromDictionary and
        ' _ToDictionary.
        ret.Add("module", GetType(String))
        ret.Add("nota", GetType(String))
        ret.Add("orderno", GetType(String))
        ret.Add("purdate", GetType(Nullable(Of Date)))
        ret.Add("reference", GetType(String))
        ret.Add("serverno", GetType(Integer))
        ret.Add("suppinvno", GetType(String))
        ' Dictionary keys are case-sensitive by default, so "useredit" and "Useredit" are two
        ' separate entries and Add raises no duplicate-key error.
        ret.Add("useredit", GetType(Nullable(Of Integer)))
        ret.Add("Useredit", GetType(Nullable(Of Integer)))
        ret.Add("allocation", GetType(Decimal))
        ret.Add("cr_recon_detailno", GetType(Nullable(Of Integer)))
        ret.Add("Cr_Recon_Detail", GetType(Nullable(Of Integer)))
        ret.Add("cr_reconno", GetType(Nullable(Of Integer)))
        ret.Add("Cr_Recon", GetType(Nullable(Of Integer)))
        ret.Add("recon_complete", GetType(Boolean))
        ret.Add("payment_credits", GetType(Decimal))
        ret.Add("payment_discount", GetType(Decimal))
        ret.Add("payment_amount", GetType(Decimal))
        ret.Add("payment_journalno", GetType(Nullable(Of Integer)))
        ret.Add("Payment_Journal", GetType(Nullable(Of Integer)))
        Return ret
    End Function

    ''' <summary>
    ''' Shared, so callers can clean an incoming dictionary before any instance exists; the work is
    ''' done by DDbase.SanitizeDictionary with this class's field list.
    ''' </summary>
    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields, dict)
    End Function

    ''' <summary>
    ''' Writes backing fields directly. No truncation, clamping, 0-to-Nothing rule, existence check,
    ''' PropertyModify or change notification takes place, and cached related objects are not
    ''' cleared.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = false)
        ' Sanitizing is opt-in; without it the dictionary is used exactly as given.
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim val As Object = Nothing
        ' Keys absent from the dictionary leave the current field value untouched, so a partial
        ' dictionary updates only the fields it names.
        If dict.TryGetValue("detailno", val) Then
            If val Is DBNull.Value Then
                ' DBNull becomes Nothing, which for a plain Integer field means 0.
                _detailno = Nothing
            Else
                ' The Object value is converted by Visual Basic at assignment; a value that cannot
                ' convert, such as the text "abc", throws InvalidCastException and leaves the rest
                ' of the dictionary unread.
                _detailno = val
            End If
        End If
        If dict.TryGetValue("allocationnote", val) Then
            If val Is DBNull.Value Then
                _allocationnote = Nothing
            Else
                ' A string longer than 60 characters is stored whole here, unlike through the
                ' property setter.
                _allocationnote = val
            End If
        End If
        If dict.TryGetValue("auditno", val) Then
            If val Is DBNull.Value Then
                _auditno = Nothing
            Else
                ' A 0 here is stored as 0 rather than Nothing, and any cached Audit stays in
                ' place; loadAudit's key comparison later discards a cached object whose key no
                ' longer matches.
                _auditno = val
            End If
        End If
        If dict.TryGetValue("bdreftype", val) Then
            If val Is DBNull.Value Then
                _bdreftype = Nothing
            Else
                _bdreftype = val
            End If
        End If
        If dict.TryGetValue("branchno", val) Then
            If val Is DBNull.Value Then
                _branchno = Nothing
            Else
                _branchno = val
            End If
        End If
        If dict.TryGetValue("clerkno", val) Then
            If val Is DBNull.Value Then
                _clerkno = Nothing
            Else
                _clerkno = val
            End If
        End If
        If dict.TryGetValue("credit", val) Then
            If val Is DBNull.Value Then
                _credit = Nothing
            Else
                ' Decimals are not clamped on this path, so out-of-range values are kept as given.
                _credit = val
            End If
        End If
        If dict.TryGetValue("creditorno", val) Then
            If val Is DBNull.Value Then
                _creditorno = Nothing
            Else
                _creditorno = val
            End If
        End If
        If dict.TryGetValue("crrekonno", val) Then
            If val Is DBNull.Value Then
                _crrekonno = Nothing
            Else
                _crrekonno = val
            End If
        End If
        If dict.TryGetValue("debit", val) Then
            If val Is DBNull.Value Then
                _debit = Nothing
            Else
                _debit = val
            End If
        End If
        If dict.TryGetValue("description", val) Then
            If val Is DBNull.Value Then
                _description = Nothing
            Else
                _description = val
            End If
        End If
        If dict.TryGetValue("docrefno", val) Then
            If val Is DBNull.Value Then
                _docrefno = Nothing
            Else
                _docrefno = val
            End If
        End If
        If dict.TryGetValue("editdate", val) Then
            If val Is DBNull.Value Then
                _editdate = Nothing
            Else
                _editdate = val
            End If
        End If
        If dict.TryGetValue("empno", val) Then
            If val Is DBNull.Value Then
                _empno = Nothing
            Else
                _empno = val
            End If
        End If
        ' Reads the "module" key into _module_.
        If dict.TryGetValue("module", val) Then
            If val Is DBNull.Value Then
                _module_ = Nothing
            Else
                _module_ = val
            End If
        End If
        If dict.TryGetValue("nota", val) Then
            If val Is DBNull.Value Then
                _nota = Nothing
            Else
                _nota = val
            End If
        End If
        If dict.TryGetValue("orderno", val) Then
            If val Is DBNull.Value Then
                _orderno = Nothing
            Else
                _orderno = val
            End If
        End If
        If dict.TryGetValue("purdate", val) Then
            If val Is DBNull.Value Then
                _purdate = Nothing
            Else
                _purdate = val
            End If
        End If
        If dict.TryGetValue("reference", val) Then
            If val Is DBNull.Value Then
                _reference = Nothing
            Else
                _reference = val
            End If
        End If
        If dict.TryGetValue("serverno", val) Then
            If val Is DBNull.Value Then
                _serverno = Nothing
            Else
                _serverno = val
            End If
        End If
        If dict.TryGetValue("suppinvno", val) Then
            If val Is DBNull.Value Then
                _suppinvno = Nothing
            Else
                _suppinvno = val
            End If
        End If
        ' Reads the "useredit" key into _usereditno.
        If dict.TryGetValue("useredit", val) Then
            If val Is DBNull.Value Then
                _usereditno = Nothing
            Else
                _usereditno = val
            End If
        End If
        If dict.TryGetValue("allocation", val) Then
            If val Is DBNull.Value Then
                _allocation = Nothing
            Else
                _allocation = val
            End If
        End If
        If dict.TryGetValue("cr_recon_detailno", val) Then
            If val Is DBNull.Value Then
                _cr_recon_detailno = Nothing
            Else
                _cr_recon_detailno = val
            End If
        End If
        If dict.TryGetValue("cr_reconno", val) Then
            If val Is DBNull.Value Then
                _cr_reconno = Nothing
            Else
                _cr_reconno = val
            End If
        End If
        If dict.TryGetValue("recon_complete", val) Then
            If val Is DBNull.Value Then
                ' DBNull maps to False for the Boolean flag.
                _recon_complete = False
            Else
                _recon_complete = val
            End If
        End If
        If dict.TryGetValue("payment_credits", val) Then
            If val Is DBNull.Value Then
                _payment_credits = Nothing
            Else
                _payment_credits = val
            End If
        End If
        If dict.TryGetValue("payment_discount", val) Then
            If val Is DBNull.Value Then
                _payment_discount = Nothing
            Else
                _payment_discount = val
            End If
        End If
        If dict.TryGetValue("payment_amount", val) Then
            If val Is DBNull.Value Then
                _payment_amount = Nothing
            Else
                _payment_amount = val
            End If
        End If
        If dict.TryGetValue("payment_journalno", val) Then
            If val Is DBNull.Value Then
                _payment_journalno = Nothing
            Else
                _payment_journalno = val
            End If
        End If
    End Sub

    ''' <summary>
    ''' Produces one entry per stored column, 30 in all, keyed exactly as _FromDictionary reads
    ''' them, so the output can be fed straight back in; related objects are never included.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim ret As New Dictionary(Of String, Object)(30)

        ret.Add("detailno", _detailno)
        ret.Add("allocationnote", _allocationnote)
        ' An empty Nullable boxes to Nothing, so unset keys appear as Nothing, not DBNull.
        ret.Add("auditno", _auditno)
        ret.Add("bdreftype", _bdreftype)
        ret.Add("branchno", _branchno)
        ret.Add("clerkno", _clerkno)
        ret.Add("credit", _credit)
        ret.Add("creditorno", _creditorno)
        ret.Add("crrekonno", _crrekonno)
        ret.Add("debit", _debit)
        ret.Add("description", _description)
        ret.Add("docrefno", _docrefno)
        ret.Add("editdate", _editdate)
        ret.Add("empno", _empno)
        ' Exported under "module" to match the column key.
        ret.Add("module", _module_)
        ret.Add("nota", _nota)
        ret.Add("orderno", _orderno)
        ret.Add("purdate", _purdate)
        ret.Add("reference", _reference)
        ret.Add("serverno", _serverno)
        ret.Add("suppinvno", _suppinvno)
        ' Exported under "useredit" to match the column key.
        ret.Add("useredit", _usereditno)
        ret.Add("allocation", _allocation)
        ret.Add("cr_recon_detailno", _cr_recon_detailno)
        ret.Add("cr_reconno", _cr_reconno)
        ret.Add("recon_complete", _recon_complete)
        ret.Add("payment_credits", _payment_credits)
        ret.Add("payment_discount", _payment_discount)
        ret.Add("payment_amount", _payment_amount)
        ret.Add("payment_journalno", _payment_journalno)

        Return ret
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals; columns missing from the result set are skipped
    ''' and keep their current field values. Values are written straight to fields with no events
    ''' and no cache clearing.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        Dim idx As Integer = 0
        If colidx.TryGetValue("detailno", idx) Then
            If reader.IsDBNull(idx) Then
                _detailno = Nothing
            Else
                ' Typed getters read the value at the column's ordinal; DBNull is tested first
                ' because these getters cannot return a null.
                _detailno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("allocationnote", idx) Then
            If reader.IsDBNull(idx) Then
                _allocationnote = Nothing
            Else
                _allocationnote = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("auditno", idx) Then
            If reader.IsDBNull(idx) Then
                _auditno = Nothing
            Else
                _auditno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("bdreftype", idx) Then
            If reader.IsDBNull(idx) Then
                _bdreftype = Nothing
            Else
                _bdreftype = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("branchno", idx) Then
            If reader.IsDBNull(idx) Then
                _branchno = Nothing
            Else
                _branchno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("clerkno", idx) Then
            If reader.IsDBNull(idx) Then
                _clerkno = Nothing
            Else
                _clerkno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("credit", idx) Then
            If reader.IsDBNull(idx) Then
                _credit = Nothing
            Else
                ' Only the upper limit is applied: with a stored value above the 11,2 maximum,
                ' Math.Min returns the maximum, while a value below the minimum is kept as read.
                _credit = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(11, 2))
            End If
        End If
        If colidx.TryGetValue("creditorno", idx) Then
            If reader.IsDBNull(idx) Then
                _creditorno = Nothing
            Else
                _creditorno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("crrekonno", idx) Then
            If reader.IsDBNull(idx) Then
                _crrekonno = Nothing
            Else
                _crrekonno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("debit", idx) Then
            If reader.IsDBNull(idx) Then
                _debit = Nothing
            Else
                ' debit is capped from above the same way as credit.
                _debit = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(11, 2))
            End If
        End If
        If colidx.TryGetValue("description", idx) Then
            If reader.IsDBNull(idx) Then
                _description = Nothing
            Else
                _description = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("docrefno", idx) Then
            If reader.IsDBNull(idx) Then
                _docrefno = Nothing
            Else
                _docrefno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("editdate", idx) Then
            If reader.IsDBNull(idx) Then
                _editdate = Nothing
            Else
                ' Dates are read with GetDateTime into the nullable field.
                _editdate = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("empno", idx) Then
            If reader.IsDBNull(idx) Then
                _empno = Nothing
            Else
                _empno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("module", idx) Then
            If reader.IsDBNull(idx) Then
                _module_ = Nothing
            Else
                _module_ = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("nota", idx) Then
            If reader.IsDBNull(idx) Then
                _nota = Nothing
            Else
                _nota = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("orderno", idx) Then
            If reader.IsDBNull(idx) Then
                _orderno = Nothing
            Else
                _orderno = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("purdate", idx) Then
            If reader.IsDBNull(idx) Then
                _purdate = Nothing
            Else
                _purdate = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("reference", idx) Then
            If reader.IsDBNull(idx) Then
                _reference = Nothing
            Else
                _reference = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("serverno", idx) Then
            If reader.IsDBNull(idx) Then
                _serverno = Nothing
            Else
                _serverno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("suppinvno", idx) Then
            If reader.IsDBNull(idx) Then
                _suppinvno = Nothing
            Else
                _suppinvno = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("useredit", idx) Then
            If reader.IsDBNull(idx) Then
                _usereditno = Nothing
            Else
                _usereditno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("allocation", idx) Then
            If reader.IsDBNull(idx) Then
                _allocation = Nothing
            Else
                ' allocation is capped at the 12,2 maximum, with no lower limit on this path.
                _allocation = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("cr_recon_detailno", idx) Then
            If reader.IsDBNull(idx) Then
                _cr_recon_detailno = Nothing
            Else
                _cr_recon_detailno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("cr_reconno", idx) Then
            If reader.IsDBNull(idx) Then
                _cr_reconno = Nothing
            Else
                _cr_reconno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("recon_complete", idx) Then
            If reader.IsDBNull(idx) Then
                _recon_complete = False
            Else
                ' GetBoolean reads the flag; a DBNull column gives False.
                _recon_complete = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("payment_credits", idx) Then
            If reader.IsDBNull(idx) Then
                _payment_credits = Nothing
            Else
                ' payment_credits is capped from above at the 12,2 maximum.
                _payment_credits = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("payment_discount", idx) Then
            If reader.IsDBNull(idx) Then
                _payment_discount = Nothing
            Else
                ' payment_discount is capped from above at the 12,2 maximum.
                _payment_discount = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("payment_amount", idx) Then
            If reader.IsDBNull(idx) Then
                _payment_amount = Nothing
            Else
                ' payment_amount is capped from above at the 12,2 maximum.
                _payment_amount = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("payment_journalno", idx) Then
            If reader.IsDBNull(idx) Then
                _payment_journalno = Nothing
            Else
                ' The journal number is read as Int32; a 0 in the column is stored as 0, not
                ' Nothing, on this path.
                _payment_journalno = reader.GetInt32(idx)
            End If
        End If
    End Sub


#End Region

End Class

End Namespace
