' Maps one row of the DBDETAIL table onto a DDbase entity, keeping one private backing field per
' column behind public properties that guard every write. Each setter first normalises its input:
' strings are cut to the column width, decimals are held to the precision 11, scale 2 bounds
' unless the context is loading, and foreign keys of 0 become Nothing. It then passes the value
' through PropertyModify and raises PropertyHasChanged when the stored value changes or a string
' was cut. Foreign keys to C_Audit_Trail, C_Branches, Employees, Dbmaster and C_Projects records
' each pair with a cached related object, filled by a load method, the auto-loading getter or a
' set method, and dropped when the key setter stores a new key. Load methods need the _ddx context
' attached first. _FromDictionary, _ToDictionary and _FromSQLReader move whole rows by writing the
' backing fields directly, so no setter checks or change events run on those paths.
Imports System.ComponentModel
Imports Newtonsoft.Json

Imports melredor.DD

Imports melredor.Common
Imports melredor.Employee

Namespace DD.Customer
''' <summary>
''' Only members marked DataMember take part in data-contract serialization. The key-name properties
''' and every related-object property carry IgnoreDataMember, and the related objects also carry
''' JsonIgnore, so serializing a row writes key numbers rather than loaded records and never runs
''' the lazy-loading getters.
''' </summary>
<Serializable(), System.Runtime.Serialization.DataContract()> _
Public Class Dbdetail
	Inherits DDbase

    ''' <summary>
    ''' Get TableName
    ''' </summary>
    ''' <value></value>
    ''' <returns>System.String</returns>
    ''' <remarks></remarks>
    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            ' Fixed table name overriding the DDbase member; __pkcolname below supplies the
            ' matching key column.
            Return "DBDETAIL"
        End Get
    End Property

    ''' <summary>
    ''' Primary Key
    ''' </summary>
    ''' <value>dbdetailno</value>
    ''' <returns>System.Int32</returns>
    ''' <remarks></remarks>
    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            ' The key is typed Object in DDbase so generic code can read and write it. Both
            ' directions go through the dbdetailno property, so a write here runs that setter's
            ' PropertyModify call and its change notification.
            Return dbdetailno
        End Get
        Set(ByVal value As Object)
            ' The Object value is converted to Integer at run time under VB's late-bound rules, so
            ' a value that cannot convert throws instead of being stored.
            dbdetailno = value
        End Set
    End Property

    ''' <summary>
    ''' Get Primary Key Field Name
    ''' </summary>
    ''' <value></value>
    ''' <returns>System.String</returns>
    ''' <remarks></remarks>
    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            ' Lower-case column name, the same string used as the key in _FromDictionary,
            ' _ToDictionary and the column map read by _FromSQLReader.
            Return "dbdetailno"
        End Get
    End Property

    ''' <summary>
    ''' Return Primary Key as String
    ''' </summary>
    ''' <value>ReadOnly String</value>
    ''' <returns>dbdetailno.ToString</returns>
    Public ReadOnly Property dbdetailno_NiceID As String
        Get
            ' dbdetailno is a plain Integer, so a row whose key was never set gives "0" rather
            ' than Nothing.
            Return dbdetailno.ToString
        End Get
    End Property


    ''' <summary>
    ''' Holds the primary key. It starts at 0, and the bulk-fill methods write it directly without
    ''' raising a change.
    ''' </summary>
    Private _dbdetailno As Integer
    ''' <summary>
    ''' Mapped to column DBDETAILNO INT Not Null
    '''  Primary Key
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    ''' <remarks>BackingField:_dbdetailno</remarks>
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property dbdetailno() As Integer
        Get
            Return _dbdetailno
        End Get
        Set(ByVal value As Integer)
            Dim nv As Boolean = False
            ' PropertyModify runs before the comparison, so the value it returns, not the
            ' caller's, is what gets compared and stored.
            value = PropertyModify("dbdetailno", value)

            ' Assigning the value already held is a no-op: there is no field write and no
            ' PropertyHasChanged call.
            If _dbdetailno <> value Then nv = True
            If nv Then
                _dbdetailno = value
                PropertyHasChanged("dbdetailno")
            End If

        End Set
    End Property


    ''' <summary>
    ''' One-character column; Nothing stands for a database NULL.
    ''' </summary>
    Private _allocated As String
    ''' <summary>
    ''' Mapped to column ALLOCATED CHAR(1) Nullable
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks>BackingField:_allocated</remarks>
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property allocated() As String
        Get
            Return _allocated
        End Get
        Set(ByVal value As String)
            Dim nv As Boolean = False
            ' Overlong input is cut to the column width and nv is forced True. So assigning "YES"
            ' while "Y" is stored still raises PropertyHasChanged, even though the stored text
            ' stays the same.
            If value IsNot Nothing AndAlso value.Length > 1 Then
                value = value.Substring(0, 1)
                nv = True
            End If
            ' Truncation comes first, so whatever PropertyModify returns is stored without being
            ' cut again.
            value = PropertyModify("allocated", value)

            ' Nothing over Nothing is no change. Nothing replacing text is a change, and so is
            ' text replacing Nothing, because Equals against Nothing is False.
            If value Is Nothing Then
                If _allocated IsNot Nothing Then nv = True
            ElseIf Not value.Equals(_allocated) Then
                nv = True
            End If
            ' A single PropertyHasChanged call covers both the truncation case and a genuine
            ' change of value.
            If nv Then
                _allocated = value
                PropertyHasChanged("allocated")
            End If

        End Set
    End Property


    ''' <summary>
    ''' Free-text note limited to 128 characters by the setter; the bulk-fill paths store it uncut.
    ''' </summary>
    Private _allocationnote As String
    ''' <summary>
    ''' Mapped to column ALLOCATIONNOTE VARCHAR(128) Nullable
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks>BackingField:_allocationnote</remarks>
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property allocationnote() As String
        Get
            Return _allocationnote
        End Get
        Set(ByVal value As String)
            Dim nv As Boolean = False
            ' A 200-character note is stored as its first 128 characters, and the cut alone marks
            ' the property changed.
            If value IsNot Nothing AndAlso value.Length > 128 Then
                value = value.Substring(0, 128)
                nv = True
            End If
            value = PropertyModify("allocationnote", value)

            If value Is Nothing Then
                If _allocationnote IsNot Nothing Then nv = True
            ElseIf Not value.Equals(_allocationnote) Then
                nv = True
            End If
            If nv Then
                _allocationnote = value
                PropertyHasChanged("allocationnote")
            End If

        End Set
    End Property


    ''' <summary>
    ''' Amount held as Decimal; the setter keeps it within the precision 11, scale 2 bounds.
    ''' </summary>
    Private _allocations As Decimal
    ''' <summary>
    ''' Mapped to column ALLOCATIONS DOUBLE PRECISION Not Null
    ''' </summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    ''' <remarks>BackingField:_allocations</remarks>
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property allocations() As Decimal
        Get
            Return _allocations
        End Get
        Set(ByVal value As Decimal)
            Dim nv As Boolean = False
            ' A value above the upper bound for precision 11, scale 2 is replaced by that bound
            ' only when no context is attached or the attached context is not loading. During a
            ' load the raw value is kept.
            If value > MaxValuePrecisionScale(11, 2) Then
                If _ddx Is Nothing OrElse _ddx._loading = False Then
                    value = MaxValuePrecisionScale(11, 2)
                End If
            End If
            ' The lower bound follows the same rule. The result then goes through PropertyModify,
            ' and nothing after that call re-checks the bounds.
            If value < MinValuePrecisionScale(11, 2) Then
                If _ddx Is Nothing OrElse _ddx._loading = False Then
                    value = MinValuePrecisionScale(11, 2)
                End If
            End If
            value = PropertyModify("allocations", value)

            ' Decimal comparison is by value, so assigning 1.00 over a stored 1.0 is not a change
            ' and raises nothing.
            If _allocations <> value Then nv = True
            If nv Then
                _allocations = value
                PropertyHasChanged("allocations")
            End If

        End Set
    End Property


    ''' <summary>
    ''' Foreign key to C_AUDIT_TRAIL; Nothing means no linked record. The loaded record is cached
    ''' separately in _Audit.
    ''' </summary>
    Private _auditno As Nullable(Of Integer)
    ''' <summary>
    ''' Mapped to column AUDITNO INT Nullable
    '''  Foreign KEY Relation to table C_AUDIT_TRAIL
    ''' </summary>
    ''' <value>Nullable(Of Integer)</value>
    ''' <returns>Nullable(Of Integer)</returns>
    ''' <remarks>BackingField:_auditno</remarks>
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property auditno() As Nullable(Of Integer)
        Get
            Return _auditno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' A key of 0 is stored as Nothing. When value is already Nothing the comparison yields
            ' Nothing, which If treats as False, so a null key stays null.
            If value = 0 Then
                value = Nothing
            End If
            Dim nv As Boolean = False
            ' Runs after the 0-to-Nothing mapping, so PropertyModify sees Nothing for both 0 and
            ' null input.
            value = PropertyModify("auditno", value)
            ' Nothing over an existing key is a change. Nullable Equals compares the numbers, so
            ' assigning 5 over 5 is not a change.
            If value Is Nothing Then
                If _auditno IsNot Nothing Then nv = True
            ElseIf Not value.Equals(_auditno) Then
                nv = True
            End If

            If nv Then
                ' The existence lookup runs only when a context is attached, the new key is not
                ' Nothing, the context is not loading and __checkForeignExists is True. On failure
                ' it throws DatabaseNotFoundException before anything is written, so the old key
                ' and the cached record are kept.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (_ddx._loading = False And __checkForeignExists = True) AndAlso _ddx.Exists(Of melredor.Common.C_Audit_Trail)(value) = False Then
                    Throw New DatabaseNotFoundException("C_AUDIT_TRAIL #" & value.ToString & " Does Not Exist In Database [" & "Dbdetail" & "]")
                End If
                ' The cached record belongs to the old key, so it is dropped here. The next Audit
                ' read or loadAudit call then fetches the record for the new key.
                _Audit = Nothing
                _auditno = value
                PropertyHasChanged("auditno")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Cache for the related audit record. Nothing means not loaded, which both the getter and
    ''' isloadedAudit rely on.
    ''' </summary>
    Private _Audit As melredor.Common.C_Audit_Trail = Nothing
    ''' <summary>
    ''' Ignored by JSON and data-contract serializers, so serializing does not trigger a lazy load.
    ''' Browsable(True) keeps it visible in property grids.
    ''' </summary>
    <JsonIgnore()> _
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <Browsable(True)> _
    Public Overridable ReadOnly Property Audit As melredor.Common.C_Audit_Trail
        Get
            ' A null key returns Nothing at once, without touching the context or __AutoLoad.
            If _auditno Is Nothing Then Return Nothing
            ' With __AutoLoad on, a missing record is fetched on first read. With it off, reading
            ' before loadAudit or setAudit throws. When auto-loading with no context attached,
            ' loadAudit returns quietly and this getter returns Nothing even though auditno is
            ' set.
            If _Audit Is Nothing Then
                If __AutoLoad Then
                    loadAudit(False)
                Else
                    Throw New System.Exception("Attempted to access Audit before calling loadAudit [C_AUDIT_TRAIL]")
                End If
            End If
            Return _Audit
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing if _auditno = Nothing otherwise returns C_Audit_Trail.auditno converted to a string
    ''' </summary>
    ''' <value>ReadOnly String</value>
    ''' <returns>ReadOnly String</returns>
    Public ReadOnly Property auditno_NiceID() As String
        Get
            ' Reads through the public property. The Nothing check comes first, so the CType to
            ' Int32 never meets a null; auditno 42 gives "42".
            If auditno Is Nothing Then
                Return Nothing
            Else
                Return CType(auditno, Int32).ToString
            End If
        End Get
    End Property

    ''' <summary>
    ''' Tests to see if loadAudit was called
    ''' </summary>
    ''' <returns>Boolean</returns>
    Public Function isloadedAudit() As Boolean
        ' Reports only whether _Audit is filled. A key change through the auditno setter clears
        ' it, so this returns False again until the next load.
        If _Audit Is Nothing Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Unset the Audit object property;
    ''' Call loadAudit before accessing Audit/isloadedAudit
    ''' </summary>
    Public Sub unloadAudit()
        ' Only the cached object is dropped; auditno is kept. A later Audit read therefore reloads
        ' the record or throws, depending on __AutoLoad.
        _Audit = Nothing
    End Sub

    ''' <summary>
    ''' Load the Audit object property
    ''' If Dbdetail.auditno is null then the Audit object property will be set to null
    ''' </summary>
    Public Sub loadAudit(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        ' Works on a local copy of _ddx for the rest of the method.
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            ' With __AutoLoad on, a missing context ends the call silently and leaves _Audit as it
            ' was. With it off, the missing context is reported as an exception.
            If __AutoLoad Then Return
            Throw New System.Exception("_ddx DataContext not set - loadAudit")
        End If
        ' A null key means there is no related record, so any cached one is cleared.
        If _auditno Is Nothing Then
            _Audit = Nothing
            Return
        End If

        ' Without reload, a cached record whose __primarykey still equals _auditno is kept and
        ' nothing is fetched. A mismatch falls through the empty branch to a fresh load.
        If _Audit IsNot Nothing AndAlso reload = False Then
            ' __primarykey is Object, so this <> is evaluated by late binding against the nullable
            ' key.
            If _Audit IsNot Nothing AndAlso _Audit.__primarykey <> _auditno Then
                'pk don't match
            Else
                Exit Sub
            End If
        End If
        ' cached chooses between the context's LoadCached and Load; whichever runs, its result
        ' replaces _Audit.
        If cached Then
            _Audit = ddx.LoadCached(Of melredor.Common.C_Audit_Trail)(_auditno)
        Else
            _Audit = ddx.Load(Of melredor.Common.C_Audit_Trail)(_auditno)
        End If
    End Sub

    ''' <summary>
    ''' Set the Audit object property;
    ''' This is intended to be used by the Dbdetail when all loaded from the list_Dbdetail function
    ''' </summary>
    ''' <param name="ob">C_Audit_Trail object</param>
    Public Sub setAudit(ob As melredor.Common.C_Audit_Trail)
        ' Attaches an already-fetched record without a lookup. It writes _auditno directly, so the
        ' setter's 0-to-Nothing mapping, PropertyModify and existence check are all skipped.
        Dim nv As Boolean
        ' nv starts True unless the same instance is already cached. Me.Audit is read only after
        ' isloadedAudit returns True, so the getter cannot auto-load or throw here.
        If isloadedAudit() Then
            nv = If(Me.Audit Is ob, False, True)
        Else
            nv = True
        End If
        _Audit = ob
        ' Passing Nothing clears the key, and nv keeps its earlier value. So clearing an unloaded
        ' relation raises a change even if the key was already Nothing.
        If ob Is Nothing Then
            _auditno = Nothing
        ElseIf _auditno IsNot Nothing AndAlso _auditno = ob.__primarykey Then
            ' A record whose key already equals _auditno raises no change, even when it is a
            ' different instance; for example key 5 and a supplied record with key 5.
            nv = False
        Else
            ' Otherwise the key is copied from the record. For example, _auditno 5 and a record
            ' with key 7 leave _auditno at 7 and raise an auditno change.
            _auditno = Convert.ToInt32(ob.__primarykey)
            nv = True
        End If

        ' The change is reported under the key name auditno, not Audit.
        If nv Then PropertyHasChanged("auditno")

    End Sub


    ''' <summary>
    ''' Three-character column; the setter trims longer input.
    ''' </summary>
    Private _bdreftype As String
    ''' <summary>
    ''' Mapped to column BDREFTYPE CHAR(3) Nullable
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks>BackingField:_bdreftype</remarks>
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property bdreftype() As String
        Get
            Return _bdreftype
        End Get
        Set(ByVal value As String)
            Dim nv As Boolean = False
            ' "ABCD" is stored as "ABC", and the cut forces a change event even if "ABC" was
            ' already stored.
            If value IsNot Nothing AndAlso value.Length > 3 Then
                value = value.Substring(0, 3)
                nv = True
            End If
            value = PropertyModify("bdreftype", value)

            If value Is Nothing Then
                If _bdreftype IsNot Nothing Then nv = True
            ElseIf Not value.Equals(_bdreftype) Then
                nv = True
            End If
            If nv Then
                _bdreftype = value
                PropertyHasChanged("bdreftype")
            End If

        End Set
    End Property


    ''' <summary>
    ''' Foreign key to C_BRANCHES, paired with the _Branch cache. It follows the same set, load and
    ''' invalidate rules as auditno.
    ''' </summary>
    Private _branchno As Nullable(Of Integer)
    ''' <summary>
    ''' Mapped to column BRANCHNO INT Nullable
    '''  Foreign KEY Relation to table C_BRANCHES
    ''' </summary>
    ''' <value>Nullable(Of Integer)</value>
    ''' <returns>Nullable(Of Integer)</returns>
    ''' <remarks>BackingField:_branchno</remarks>
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property branchno() As Nullable(Of Integer)
        Get
            Return _branchno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' Branch 0 is treated as no branch: it becomes Nothing before PropertyModify or the
            ' existence check sees it.
            If value = 0 Then
                value = Nothing
            End If
            Dim nv As Boolean = False
            value = PropertyModify("branchno", value)
            If value Is Nothing Then
                If _branchno IsNot Nothing Then nv = True
            ElseIf Not value.Equals(_branchno) Then
                nv = True
            End If

            If nv Then
                ' Example: with a context attached and not loading, and __checkForeignExists on,
                ' assigning 12 when C_BRANCHES has no record 12 throws, and branchno keeps its
                ' previous value.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (_ddx._loading = False And __checkForeignExists = True) AndAlso _ddx.Exists(Of melredor.Common.C_Branches)(value) = False Then
                    Throw New DatabaseNotFoundException("C_BRANCHES #" & value.ToString & " Does Not Exist In Database [" & "Dbdetail" & "]")
                End If
                ' Dropped so that a later Branch read cannot return the record of the previous
                ' branch.
                _Branch = Nothing
                _branchno = value
                PropertyHasChanged("branchno")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Branch record cache, filled by loadBranch, the auto-loading getter or setBranch.
    ''' </summary>
    Private _Branch As melredor.Common.C_Branches = Nothing
    <Browsable(True)> _
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <JsonIgnore()>
    Public Overridable ReadOnly Property Branch As melredor.Common.C_Branches
        Get
            If _branchno Is Nothing Then Return Nothing
            ' Without __AutoLoad, reading Branch before loadBranch or setBranch throws even though
            ' branchno is set.
            If _Branch Is Nothing Then
                If __AutoLoad Then
                    loadBranch(False)
                Else
                    Throw New System.Exception("Attempted to access Branch before calling loadBranch [C_BRANCHES]")
                End If
            End If
            Return _Branch
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing if _branchno = Nothing otherwise returns C_Branches.branchno converted to a string
    ''' </summary>
    ''' <value>ReadOnly String</value>
    ''' <returns>ReadOnly String</returns>
    Public ReadOnly Property branchno_NiceID() As String
        Get
            ' branchno 3 gives "3"; a null key gives Nothing, not an empty string.
            If branchno Is Nothing Then
                Return Nothing
            Else
                Return CType(branchno, Int32).ToString
            End If
        End Get
    End Property

    ''' <summary>
    ''' Tests to see if loadBranch was called
    ''' </summary>
    ''' <returns>Boolean</returns>
    Public Function isloadedBranch() As Boolean
        ' True only while _Branch holds an object; a load that leaves it Nothing also reads as not
        ' loaded.
        If _Branch Is Nothing Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Unset the Branch object property;
    ''' Call loadBranch before accessing Branch/isloadedBranch
    ''' </summary>
    Public Sub unloadBranch()
        ' Clears only the cache; branchno is untouched.
        _Branch = Nothing
    End Sub

    ''' <summary>
    ''' Load the Branch object property
    ''' If Dbdetail.branchno is null then the Branch object property will be set to null
    ''' </summary>
    Public Sub loadBranch(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            ' Same context rule as loadAudit: a silent return with __AutoLoad, an exception
            ' without it.
            If __AutoLoad Then Return
            Throw New System.Exception("_ddx DataContext not set - loadBranch")
        End If
        If _branchno Is Nothing Then
            _Branch = Nothing
            Return
        End If

        ' A cached record is reused unless reload is True or its key no longer equals _branchno.
        If _Branch IsNot Nothing AndAlso reload = False Then
            If _Branch IsNot Nothing AndAlso _Branch.__primarykey <> _branchno Then
                'pk don't match
            Else
                Exit Sub
            End If
        End If
        ' Passing cached as True routes the fetch through LoadCached instead of Load.
        If cached Then
            _Branch = ddx.LoadCached(Of melredor.Common.C_Branches)(_branchno)
        Else
            _Branch = ddx.Load(Of melredor.Common.C_Branches)(_branchno)
        End If
    End Sub

    ''' <summary>
    ''' Set the Branch object property;
    ''' This is intended to be used by the Dbdetail when all loaded from the list_Dbdetail function
    ''' </summary>
    ''' <param name="ob">C_Branches object</param>
    Public Sub setBranch(ob As melredor.Common.C_Branches)
        ' Attaches a supplied branch record and syncs branchno from its key, bypassing the
        ' branchno setter and its existence check.
        Dim nv As Boolean
        If isloadedBranch() Then
            nv = If(Me.Branch Is ob, False, True)
        Else
            nv = True
        End If
        _Branch = ob
        If ob Is Nothing Then
            _branchno = Nothing
        ElseIf _branchno IsNot Nothing AndAlso _branchno = ob.__primarykey Then
            ' Same key as the one already stored: no change event, although the cache now holds
            ' the supplied object.
            nv = False
        Else
            ' Convert.ToInt32 turns the Object key into the stored integer. A key that cannot
            ' convert throws after _Branch has already been replaced.
            _branchno = Convert.ToInt32(ob.__primarykey)
            nv = True
        End If

        If nv Then PropertyHasChanged("branchno")

    End Sub


    ''' <summary>
    ''' Foreign key to EMPLOYEES. empno and usereditno point at the same table but each has its own
    ''' cache, so loading Clerk does not fill Emp or Useredit.
    ''' </summary>
    Private _clerkno As Nullable(Of Integer)
    ''' <summary>
    ''' Mapped to column CLERKNO INT Nullable
    '''  Foreign KEY Relation to table EMPLOYEES
    ''' </summary>
    ''' <value>Nullable(Of Integer)</value>
    ''' <returns>Nullable(Of Integer)</returns>
    ''' <remarks>BackingField:_clerkno</remarks>
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property clerkno() As Nullable(Of Integer)
        Get
            Return _clerkno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' 0 maps to Nothing, as for the other nullable keys, so clearing by 0 and by Nothing
            ' behave alike.
            If value = 0 Then
                value = Nothing
            End If
            Dim nv As Boolean = False
            value = PropertyModify("clerkno", value)
            If value Is Nothing Then
                If _clerkno IsNot Nothing Then nv = True
            ElseIf Not value.Equals(_clerkno) Then
                nv = True
            End If

            If nv Then
                ' The lookup targets melredor.Employee.Employees. Skipping the check during a
                ' context load lets rows be filled without one query per key.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (_ddx._loading = False And __checkForeignExists = True) AndAlso _ddx.Exists(Of melredor.Employee.Employees)(value) = False Then
                    Throw New DatabaseNotFoundException("EMPLOYEES #" & value.ToString & " Does Not Exist In Database [" & "Dbdetail" & "]")
                End If
                ' Clears the cached employee so Clerk cannot show the old clerk after the key
                ' changes.
                _Clerk = Nothing
                _clerkno = value
                PropertyHasChanged("clerkno")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Clerk record cache; it is independent of _Emp and _Useredit even when all three keys hold
    ''' the same employee number.
    ''' </summary>
    Private _Clerk As melredor.Employee.Employees = Nothing
    <Browsable(True)> _
    <JsonIgnore()>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overridable ReadOnly Property Clerk As melredor.Employee.Employees
        Get
            If _clerkno Is Nothing Then Return Nothing
            ' First read with __AutoLoad on calls loadClerk; with it off, reading before a load
            ' throws.
            If _Clerk Is Nothing Then
                If __AutoLoad Then
                    loadClerk(False)
                Else
                    Throw New System.Exception("Attempted to access Clerk before calling loadClerk [EMPLOYEES]")
                End If
            End If
            Return _Clerk
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing if _clerkno = Nothing otherwise returns Employees.empno converted to a string
    ''' </summary>
    ''' <value>ReadOnly String</value>
    ''' <returns>ReadOnly String</returns>
    Public ReadOnly Property clerkno_NiceID() As String
        Get
            ' Uses the clerkno property, so an overriding subclass getter is respected here.
            If clerkno Is Nothing Then
                Return Nothing
            Else
                Return CType(clerkno, Int32).ToString
            End If
        End Get
    End Property

    ''' <summary>
    ''' Tests to see if loadClerk was called
    ''' </summary>
    ''' <returns>Boolean</returns>
    Public Function isloadedClerk() As Boolean
        ' Reflects only the cache, not whether clerkno is set.
        If _Clerk Is Nothing Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Unset the Clerk object property;
    ''' Call loadClerk before accessing Clerk/isloadedClerk
    ''' </summary>
    Public Sub unloadClerk()
        ' Use before a forced refresh if the record may be stale; clerkno stays as it is.
        _Clerk = Nothing
    End Sub

    ''' <summary>
    ''' Load the Clerk object property
    ''' If Dbdetail.clerkno is null then the Clerk object property will be set to null
    ''' </summary>
    Public Sub loadClerk(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            ' No context with __AutoLoad on leaves _Clerk unchanged and returns, so Clerk yields
            ' Nothing.
            If __AutoLoad Then Return
            Throw New System.Exception("_ddx DataContext not set - loadClerk")
        End If
        ' A null clerkno clears any cached record and skips the context.
        If _clerkno Is Nothing Then
            _Clerk = Nothing
            Return
        End If

        ' An already cached clerk with a matching key is kept unless reload is True.
        If _Clerk IsNot Nothing AndAlso reload = False Then
            If _Clerk IsNot Nothing AndAlso _Clerk.__primarykey <> _clerkno Then
                'pk don't match
            Else
                Exit Sub
            End If
        End If
        If cached Then
            ' Fetches by _clerkno; the loaded object replaces the cache even when it differs from
            ' a previous one.
            _Clerk = ddx.LoadCached(Of melredor.Employee.Employees)(_clerkno)
        Else
            _Clerk = ddx.Load(Of melredor.Employee.Employees)(_clerkno)
        End If
    End Sub

    ''' <summary>
    ''' Set the Clerk object property;
    ''' This is intended to be used by the Dbdetail when all loaded from the list_Dbdetail function
    ''' </summary>
    ''' <param name="ob">Employees object</param>
    Public Sub setClerk(ob As melredor.Employee.Employees)
        ' Bulk attach for a clerk record; no PropertyModify or existence check runs on this path.
        Dim nv As Boolean
        If isloadedClerk() Then
            nv = If(Me.Clerk Is ob, False, True)
        Else
            nv = True
        End If
        _Clerk = ob
        If ob Is Nothing Then
            ' Clearing the clerk also nulls clerkno, keeping key and cache consistent.
            _clerkno = Nothing
        ElseIf _clerkno IsNot Nothing AndAlso _clerkno = ob.__primarykey Then
            nv = False
        Else
            ' The key is taken from the record's __primarykey, so the clerk's own key decides
            ' clerkno.
            _clerkno = Convert.ToInt32(ob.__primarykey)
            nv = True
        End If

        If nv Then PropertyHasChanged("clerkno")

    End Sub


    ''' <summary>
    ''' Credit amount with the same clamping and load-time exception as allocations.
    ''' </summary>
    Private _credit As Decimal
    ''' <summary>
    ''' Mapped to column CREDIT DOUBLE PRECISION Not Null
    ''' </summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    ''' <remarks>BackingField:_credit</remarks>
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property credit() As Decimal
        Get
            Return _credit
        End Get
        Set(ByVal value As Decimal)
            Dim nv As Boolean = False
            ' Over the precision 11, scale 2 bound and not loading: the stored value is the bound
            ' itself, so the caller's larger figure is lost.
            If value > MaxValuePrecisionScale(11, 2) Then
                If _ddx Is Nothing OrElse _ddx._loading = False Then
                    value = MaxValuePrecisionScale(11, 2)
                End If
            End If
            If value < MinValuePrecisionScale(11, 2) Then
                If _ddx Is Nothing OrElse _ddx._loading = False Then
                    value = MinValuePrecisionScale(11, 2)
                End If
            End If
            value = PropertyModify("credit", value)

            ' The change test runs on the clamped, modified value, so assigning an over-limit
            ' figure twice raises one change at most.
            If _credit <> value Then nv = True
            If nv Then
                _credit = value
                PropertyHasChanged("credit")
            End If

        End Set
    End Property


    ''' <summary>
    ''' Foreign key to DBMASTER, whose records are Dbmaster objects in the Customer namespace.
    ''' </summary>
    Private _custno As Nullable(Of Integer)
    ''' <summary>
    ''' Mapped to column CUSTNO INT Nullable
    '''  Foreign KEY Relation to table DBMASTER
    ''' </summary>
    ''' <value>Nullable(Of Integer)</value>
    ''' <returns>Nullable(Of Integer)</returns>
    ''' <remarks>BackingField:_custno</remarks>
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property custno() As Nullable(Of Integer)
        Get
            Return _custno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' A custno of 0 is stored as Nothing, so a row cannot hold 0 as a customer key through
            ' this setter.
            If value = 0 Then
                value = Nothing
            End If
            Dim nv As Boolean = False
            value = PropertyModify("custno", value)
            If value Is Nothing Then
                If _custno IsNot Nothing Then nv = True
            ElseIf Not value.Equals(_custno) Then
                nv = True
            End If

            If nv Then
                ' The existence test uses Exists(Of Dbmaster); a failure throws with DBMASTER and
                ' this class in the message, and nothing is written.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (_ddx._loading = False And __checkForeignExists = True) AndAlso _ddx.Exists(Of melredor.Customer.Dbmaster)(value) = False Then
                    Throw New DatabaseNotFoundException("DBMASTER #" & value.ToString & " Does Not Exist In Database [" & "Dbdetail" & "]")
                End If
                ' The stale Dbmaster object is released before the new key is stored.
                _Cust = Nothing
                _custno = value
                PropertyHasChanged("custno")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Dbmaster cache; Nothing means not loaded.
    ''' </summary>
    Private _Cust As melredor.Customer.Dbmaster = Nothing
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <JsonIgnore()>
    <Browsable(True)> _
    Public Overridable ReadOnly Property Cust As melredor.Customer.Dbmaster
        Get
            If _custno Is Nothing Then Return Nothing
            ' Lazy fetch on first read when __AutoLoad is on; otherwise the read throws until
            ' loadCust or setCust runs.
            If _Cust Is Nothing Then
                If __AutoLoad Then
                    loadCust(False)
                Else
                    Throw New System.Exception("Attempted to access Cust before calling loadCust [DBMASTER]")
                End If
            End If
            Return _Cust
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing if _custno = Nothing otherwise returns Dbmaster.custno converted to a string
    ''' </summary>
    ''' <value>ReadOnly String</value>
    ''' <returns>ReadOnly String</returns>
    Public ReadOnly Property custno_NiceID() As String
        Get
            ' custno 1001 gives "1001"; no customer gives Nothing.
            If custno Is Nothing Then
                Return Nothing
            Else
                Return CType(custno, Int32).ToString
            End If
        End Get
    End Property

    ''' <summary>
    ''' Tests to see if loadCust was called
    ''' </summary>
    ''' <returns>Boolean</returns>
    Public Function isloadedCust() As Boolean
        ' Only cache state is checked, so a key with no fetched record reads as not loaded.
        If _Cust Is Nothing Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Unset the Cust object property;
    ''' Call loadCust before accessing Cust/isloadedCust
    ''' </summary>
    Public Sub unloadCust()
        ' Leaves custno intact; the next read reloads or throws.
        _Cust = Nothing
    End Sub

    ''' <summary>
    ''' Load the Cust object property
    ''' If Dbdetail.custno is null then the Cust object property will be set to null
    ''' </summary>
    Public Sub loadCust(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            ' Silent return when auto-loading without a context; otherwise an exception names
            ' loadCust.
            If __AutoLoad Then Return
            Throw New System.Exception("_ddx DataContext not set - loadCust")
        End If
        If _custno Is Nothing Then
            _Cust = Nothing
            Return
        End If

        ' Reuse of a cached Dbmaster depends on reload being False and its key still matching
        ' custno.
        If _Cust IsNot Nothing AndAlso reload = False Then
            If _Cust IsNot Nothing AndAlso _Cust.__primarykey <> _custno Then
                'pk don't match
            Else
                Exit Sub
            End If
        End If
        If cached Then
            ' LoadCached or Load supplies the record; the choice is the caller's via cached.
            _Cust = ddx.LoadCached(Of melredor.Customer.Dbmaster)(_custno)
        Else
            _Cust = ddx.Load(Of melredor.Customer.Dbmaster)(_custno)
        End If
    End Sub

    ''' <summary>
    ''' Set the Cust object property;
    ''' This is intended to be used by the Dbdetail when all loaded from the list_Dbdetail function
    ''' </summary>
    ''' <param name="ob">Dbmaster object</param>
    Public Sub setCust(ob As melredor.Customer.Dbmaster)
        ' Attaches a supplied Dbmaster, writing _custno without the setter's checks.
        Dim nv As Boolean
        If isloadedCust() Then
            nv = If(Me.Cust Is ob, False, True)
        Else
            nv = True
        End If
        _Cust = ob
        If ob Is Nothing Then
            ' Nothing in, custno Nothing out.
            _custno = Nothing
        ElseIf _custno IsNot Nothing AndAlso _custno = ob.__primarykey Then
            nv = False
        Else
            ' The record's key becomes custno, and a change for custno is raised.
            _custno = Convert.ToInt32(ob.__primarykey)
            nv = True
        End If

        If nv Then PropertyHasChanged("custno")

    End Sub


    ''' <summary>
    ''' Nullable timestamp; the setter does no range or truncation work.
    ''' </summary>
    Private _dbdate As Nullable(Of DateTime)
    ''' <summary>
    ''' Mapped to column DBDATE TIMESTAMP Nullable
    ''' </summary>
    ''' <value>Nullable(Of DateTime)</value>
    ''' <returns>Nullable(Of DateTime)</returns>
    ''' <remarks>BackingField:_dbdate</remarks>
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property dbdate() As Nullable(Of DateTime)
        Get
            Return _dbdate
        End Get
        Set(ByVal value As Nullable(Of DateTime))
            Dim nv As Boolean = False
            ' PropertyModify may adjust the date before the change test.
            value = PropertyModify("dbdate", value)

            ' Nullable(Of DateTime) equality compares the full date and time, so the same day with
            ' a different time is a change.
            If value Is Nothing Then
                If _dbdate IsNot Nothing Then nv = True
            ElseIf Not value.Equals(_dbdate) Then
                nv = True
            End If
            If nv Then
                _dbdate = value
                PropertyHasChanged("dbdate")
            End If

        End Set
    End Property


    ''' <summary>
    ''' Debit amount, clamped like credit and allocations.
    ''' </summary>
    Private _debit As Decimal
    ''' <summary>
    ''' Mapped to column DEBIT DOUBLE PRECISION Not Null
    ''' </summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    ''' <remarks>BackingField:_debit</remarks>
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property debit() As Decimal
        Get
            Return _debit
        End Get
        Set(ByVal value As Decimal)
            Dim nv As Boolean = False
            ' Clamping to the upper bound is skipped while _ddx is loading, so loaded figures are
            ' kept raw.
            If value > MaxValuePrecisionScale(11, 2) Then
                If _ddx Is Nothing OrElse _ddx._loading = False Then
                    value = MaxValuePrecisionScale(11, 2)
                End If
            End If
            ' Figures below the minimum are raised to it under the same loading rule.
            If value < MinValuePrecisionScale(11, 2) Then
                If _ddx Is Nothing OrElse _ddx._loading = False Then
                    value = MinValuePrecisionScale(11, 2)
                End If
            End If
            value = PropertyModify("debit", value)

            ' Same-value writes after clamping raise no change.
            If _debit <> value Then nv = True
            If nv Then
                _debit = value
                PropertyHasChanged("debit")
            End If

        End Set
    End Property


    ''' <summary>
    ''' Sixty-character description, trimmed by the setter.
    ''' </summary>
    Private _description As String
    ''' <summary>
    ''' Mapped to column DESCRIPTION VARCHAR(60) Nullable
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks>BackingField:_description</remarks>
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property description() As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            Dim nv As Boolean = False
            ' A 75-character text keeps its first 60 characters and counts as changed.
            If value IsNot Nothing AndAlso value.Length > 60 Then
                value = value.Substring(0, 60)
                nv = True
            End If
            value = PropertyModify("description", value)

            If value Is Nothing Then
                If _description IsNot Nothing Then nv = True
            ElseIf Not value.Equals(_description) Then
                nv = True
            End If
            If nv Then
                _description = value
                PropertyHasChanged("description")
            End If

        End Set
    End Property


    ''' <summary>
    ''' Plain Integer column with no 0-to-Nothing mapping, so 0 is stored as 0.
    ''' </summary>
    Private _docrefno As Integer
    ''' <summary>
    ''' Mapped to column DOCREFNO INT Not Null
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    ''' <remarks>BackingField:_docrefno</remarks>
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property docrefno() As Integer
        Get
            Return _docrefno
        End Get
        Set(ByVal value As Integer)
            Dim nv As Boolean = False
            ' Only PropertyModify can alter the value; there is no range check.
            value = PropertyModify("docrefno", value)

            ' Equal numbers raise no event.
            If _docrefno <> value Then nv = True
            If nv Then
                _docrefno = value
                PropertyHasChanged("docrefno")
            End If

        End Set
    End Property


    ''' <summary>
    ''' Nullable timestamp handled like dbdate.
    ''' </summary>
    Private _editdate As Nullable(Of DateTime)
    ''' <summary>
    ''' Mapped to column EDITDATE TIMESTAMP Nullable
    ''' </summary>
    ''' <value>Nullable(Of DateTime)</value>
    ''' <returns>Nullable(Of DateTime)</returns>
    ''' <remarks>BackingField:_editdate</remarks>
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property editdate() As Nullable(Of DateTime)
        Get
            Return _editdate
        End Get
        Set(ByVal value As Nullable(Of DateTime))
            Dim nv As Boolean = False
            value = PropertyModify("editdate", value)

            ' Clearing a set date to Nothing counts as a change; Nothing over Nothing does not.
            If value Is Nothing Then
                If _editdate IsNot Nothing Then nv = True
            ElseIf Not value.Equals(_editdate) Then
                nv = True
            End If
            If nv Then
                _editdate = value
                PropertyHasChanged("editdate")
            End If

        End Set
    End Property


    ''' <summary>
    ''' Foreign key to EMPLOYEES with its own _Emp cache, separate from Clerk and Useredit.
    ''' </summary>
    Private _empno As Nullable(Of Integer)
    ''' <summary>
    ''' Mapped to column EMPNO INT Nullable
    '''  Foreign KEY Relation to table EMPLOYEES
    ''' </summary>
    ''' <value>Nullable(Of Integer)</value>
    ''' <returns>Nullable(Of Integer)</returns>
    ''' <remarks>BackingField:_empno</remarks>
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property empno() As Nullable(Of Integer)
        Get
            Return _empno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' 0 becomes Nothing before any lookup, so empno 0 never triggers an existence query.
            If value = 0 Then
                value = Nothing
            End If
            Dim nv As Boolean = False
            value = PropertyModify("empno", value)
            If value Is Nothing Then
                If _empno IsNot Nothing Then nv = True
            ElseIf Not value.Equals(_empno) Then
                nv = True
            End If

            If nv Then
                ' Checked with Exists(Of Employees) only outside context loading and when
                ' __checkForeignExists is True.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (_ddx._loading = False And __checkForeignExists = True) AndAlso _ddx.Exists(Of melredor.Employee.Employees)(value) = False Then
                    Throw New DatabaseNotFoundException("EMPLOYEES #" & value.ToString & " Does Not Exist In Database [" & "Dbdetail" & "]")
                End If
                ' The cached employee is cleared so Emp reflects the new empno.
                _Emp = Nothing
                _empno = value
                PropertyHasChanged("empno")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Employee cache for empno; Nothing means not loaded.
    ''' </summary>
    Private _Emp As melredor.Employee.Employees = Nothing
    <JsonIgnore()>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <Browsable(True)> _
    Public Overridable ReadOnly Property Emp As melredor.Employee.Employees
        Get
            If _empno Is Nothing Then Return Nothing
            ' With __AutoLoad off, reading Emp before loadEmp or setEmp throws.
            If _Emp Is Nothing Then
                If __AutoLoad Then
                    loadEmp(False)
                Else
                    Throw New System.Exception("Attempted to access Emp before calling loadEmp [EMPLOYEES]")
                End If
            End If
            Return _Emp
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing if _empno = Nothing otherwise returns Employees.empno converted to a string
    ''' </summary>
    ''' <value>ReadOnly String</value>
    ''' <returns>ReadOnly String</returns>
    Public ReadOnly Property empno_NiceID() As String
        Get
            ' A null empno gives Nothing; 7 gives "7".
            If empno Is Nothing Then
                Return Nothing
            Else
                Return CType(empno, Int32).ToString
            End If
        End Get
    End Property

    ''' <summary>
    ''' Tests to see if loadEmp was called
    ''' </summary>
    ''' <returns>Boolean</returns>
    Public Function isloadedEmp() As Boolean
        ' True when _Emp holds a record.
        If _Emp Is Nothing Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Unset the Emp object property;
    ''' Call loadEmp before accessing Emp/isloadedEmp
    ''' </summary>
    Public Sub unloadEmp()
        ' empno is left as it is; only the object is released.
        _Emp = Nothing
    End Sub

    ''' <summary>
    ''' Load the Emp object property
    ''' If Dbdetail.empno is null then the Emp object property will be set to null
    ''' </summary>
    Public Sub loadEmp(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            ' No context: silent with __AutoLoad, exception otherwise.
            If __AutoLoad Then Return
            Throw New System.Exception("_ddx DataContext not set - loadEmp")
        End If
        If _empno Is Nothing Then
            _Emp = Nothing
            Return
        End If

        ' A cached record with a matching key is kept unless reload is requested.
        If _Emp IsNot Nothing AndAlso reload = False Then
            If _Emp IsNot Nothing AndAlso _Emp.__primarykey <> _empno Then
                'pk don't match
            Else
                Exit Sub
            End If
        End If
        If cached Then
            ' The cached flag picks LoadCached over Load.
            _Emp = ddx.LoadCached(Of melredor.Employee.Employees)(_empno)
        Else
            _Emp = ddx.Load(Of melredor.Employee.Employees)(_empno)
        End If
    End Sub

    ''' <summary>
    ''' Set the Emp object property;
    ''' This is intended to be used by the Dbdetail when all loaded from the list_Dbdetail function
    ''' </summary>
    ''' <param name="ob">Employees object</param>
    Public Sub setEmp(ob As melredor.Employee.Employees)
        ' Attaches a supplied employee and syncs empno without the setter's checks.
        Dim nv As Boolean
        If isloadedEmp() Then
            nv = If(Me.Emp Is ob, False, True)
        Else
            nv = True
        End If
        _Emp = ob
        If ob Is Nothing Then
            ' Clearing the record clears empno.
            _empno = Nothing
        ElseIf _empno IsNot Nothing AndAlso _empno = ob.__primarykey Then
            nv = False
        Else
            ' empno takes the record's key and a change is raised.
            _empno = Convert.ToInt32(ob.__primarykey)
            nv = True
        End If

        If nv Then PropertyHasChanged("empno")

    End Sub


    ''' <summary>
    ''' Property module_ maps to the column and dictionary key "module", while change notifications
    ''' use "module_".
    ''' </summary>
    Private _module_ As String
    ''' <summary>
    ''' Mapped to column MODULE VARCHAR(255) Nullable
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks>BackingField:_module_</remarks>
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property module_() As String
        Get
            Return _module_
        End Get
        Set(ByVal value As String)
            Dim nv As Boolean = False
            ' Input beyond 255 characters is cut to the first 255 and marked changed.
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                nv = True
            End If
            ' Applied after the cut, so the modified value is not re-trimmed.
            value = PropertyModify("module_", value)

            If value Is Nothing Then
                If _module_ IsNot Nothing Then nv = True
            ElseIf Not value.Equals(_module_) Then
                nv = True
            End If
            If nv Then
                _module_ = value
                ' Listeners receive "module_", which differs from the "module" key used by the
                ' bulk methods.
                PropertyHasChanged("module_")
            End If

        End Set
    End Property


    ''' <summary>
    ''' Sixty-character column trimmed by the setter.
    ''' </summary>
    Private _nota As String
    ''' <summary>
    ''' Mapped to column NOTA VARCHAR(60) Nullable
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks>BackingField:_nota</remarks>
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property nota() As String
        Get
            Return _nota
        End Get
        Set(ByVal value As String)
            Dim nv As Boolean = False
            ' A 61-character value loses its last character and raises a change.
            If value IsNot Nothing AndAlso value.Length > 60 Then
                value = value.Substring(0, 60)
                nv = True
            End If
            value = PropertyModify("nota", value)

            If value Is Nothing Then
                If _nota IsNot Nothing Then nv = True
            ElseIf Not value.Equals(_nota) Then
                nv = True
            End If
            If nv Then
                _nota = value
                PropertyHasChanged("nota")
            End If

        End Set
    End Property


    ''' <summary>
    ''' Fifty-character text column.
    ''' </summary>
    Private _orderno As String
    ''' <summary>
    ''' Mapped to column ORDERNO VARCHAR(50) Nullable
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks>BackingField:_orderno</remarks>
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property orderno() As String
        Get
            Return _orderno
        End Get
        Set(ByVal value As String)
            Dim nv As Boolean = False
            ' Longer text is cut to 50 characters and flagged as changed.
            If value IsNot Nothing AndAlso value.Length > 50 Then
                value = value.Substring(0, 50)
                nv = True
            End If
            value = PropertyModify("orderno", value)

            If value Is Nothing Then
                If _orderno IsNot Nothing Then nv = True
            ElseIf Not value.Equals(_orderno) Then
                nv = True
            End If
            If nv Then
                _orderno = value
                PropertyHasChanged("orderno")
            End If

        End Set
    End Property


    ''' <summary>
    ''' Forty-character column.
    ''' </summary>
    Private _reference As String
    ''' <summary>
    ''' Mapped to column REFERENCE VARCHAR(40) Nullable
    ''' </summary>
    ''' <value>String</value>
    ''' <returns>String</returns>
    ''' <remarks>BackingField:_reference</remarks>
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property reference() As String
        Get
            Return _reference
        End Get
        Set(ByVal value As String)
            Dim nv As Boolean = False
            ' Text over 40 characters keeps its first 40 and forces a change event.
            If value IsNot Nothing AndAlso value.Length > 40 Then
                value = value.Substring(0, 40)
                nv = True
            End If
            value = PropertyModify("reference", value)

            If value Is Nothing Then
                If _reference IsNot Nothing Then nv = True
            ElseIf Not value.Equals(_reference) Then
                nv = True
            End If
            If nv Then
                _reference = value
                PropertyHasChanged("reference")
            End If

        End Set
    End Property


    ''' <summary>
    ''' Plain Integer; 0 is a normal stored value here.
    ''' </summary>
    Private _serverno As Integer
    ''' <summary>
    ''' Mapped to column SERVERNO INT Not Null
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    ''' <remarks>BackingField:_serverno</remarks>
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property serverno() As Integer
        Get
            Return _serverno
        End Get
        Set(ByVal value As Integer)
            Dim nv As Boolean = False
            ' The modified value is compared with the stored one before any write.
            value = PropertyModify("serverno", value)

            If _serverno <> value Then nv = True
            If nv Then
                _serverno = value
                PropertyHasChanged("serverno")
            End If

        End Set
    End Property


    ''' <summary>
    ''' Property usereditno maps to column and dictionary key "useredit". It is a foreign key to
    ''' EMPLOYEES with its own _Useredit cache.
    ''' </summary>
    Private _usereditno As Nullable(Of Integer)
    ''' <summary>
    ''' Mapped to column USEREDIT INT Nullable
    '''  Foreign KEY Relation to table EMPLOYEES
    ''' </summary>
    ''' <value>Nullable(Of Integer)</value>
    ''' <returns>Nullable(Of Integer)</returns>
    ''' <remarks>BackingField:_usereditno</remarks>
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property usereditno() As Nullable(Of Integer)
        Get
            Return _usereditno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' 0 means no editing employee and is stored as Nothing.
            If value = 0 Then
                value = Nothing
            End If
            Dim nv As Boolean = False
            value = PropertyModify("usereditno", value)
            If value Is Nothing Then
                If _usereditno IsNot Nothing Then nv = True
            ElseIf Not value.Equals(_usereditno) Then
                nv = True
            End If

            If nv Then
                ' The existence query uses Employees; on failure nothing is changed and the
                ' exception names EMPLOYEES.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (_ddx._loading = False And __checkForeignExists = True) AndAlso _ddx.Exists(Of melredor.Employee.Employees)(value) = False Then
                    Throw New DatabaseNotFoundException("EMPLOYEES #" & value.ToString & " Does Not Exist In Database [" & "Dbdetail" & "]")
                End If
                ' Stale employee record dropped so Useredit follows the new key.
                _Useredit = Nothing
                _usereditno = value
                ' Change listeners get "usereditno", not the "useredit" key used by the bulk
                ' methods.
                PropertyHasChanged("usereditno")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Cache for the editing employee; Nothing means not loaded.
    ''' </summary>
    Private _Useredit As melredor.Employee.Employees = Nothing
    <JsonIgnore()>
    <Browsable(True)> _
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overridable ReadOnly Property Useredit As melredor.Employee.Employees
        Get
            If _usereditno Is Nothing Then Return Nothing
            ' Auto-loads on first read when __AutoLoad is on; otherwise reading before a load
            ' throws.
            If _Useredit Is Nothing Then
                If __AutoLoad Then
                    loadUseredit(False)
                Else
                    Throw New System.Exception("Attempted to access Useredit before calling loadUseredit [EMPLOYEES]")
                End If
            End If
            Return _Useredit
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing if _usereditno = Nothing otherwise returns Employees.empno converted to a string
    ''' </summary>
    ''' <value>ReadOnly String</value>
    ''' <returns>ReadOnly String</returns>
    Public ReadOnly Property usereditno_NiceID() As String
        Get
            ' Null key gives Nothing; 15 gives "15".
            If usereditno Is Nothing Then
                Return Nothing
            Else
                Return CType(usereditno, Int32).ToString
            End If
        End Get
    End Property

    ''' <summary>
    ''' Tests to see if loadUseredit was called
    ''' </summary>
    ''' <returns>Boolean</returns>
    Public Function isloadedUseredit() As Boolean
        ' True only while _Useredit holds a record.
        If _Useredit Is Nothing Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Unset the Useredit object property;
    ''' Call loadUseredit before accessing Useredit/isloadedUseredit
    ''' </summary>
    Public Sub unloadUseredit()
        _Useredit = Nothing
    End Sub

    ''' <summary>
    ''' Load the Useredit object property
    ''' If Dbdetail.usereditno is null then the Useredit object property will be set to null
    ''' </summary>
    Public Sub loadUseredit(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            ' No context: silent return with __AutoLoad, else an exception.
            If __AutoLoad Then Return
            Throw New System.Exception("_ddx DataContext not set - loadUseredit")
        End If
        If _usereditno Is Nothing Then
            _Useredit = Nothing
            Return
        End If

        ' A cached record with the same key is reused unless reload is True.
        If _Useredit IsNot Nothing AndAlso reload = False Then
            If _Useredit IsNot Nothing AndAlso _Useredit.__primarykey <> _usereditno Then
                'pk don't match
            Else
                Exit Sub
            End If
        End If
        If cached Then
            ' Fetched through LoadCached when cached is True, otherwise through Load.
            _Useredit = ddx.LoadCached(Of melredor.Employee.Employees)(_usereditno)
        Else
            _Useredit = ddx.Load(Of melredor.Employee.Employees)(_usereditno)
        End If
    End Sub

    ''' <summary>
    ''' Set the Useredit object property;
    ''' This is intended to be used by the Dbdetail when all loaded from the list_Dbdetail function
    ''' </summary>
    ''' <param name="ob">Employees object</param>
    Public Sub setUseredit(ob As melredor.Employee.Employees)
        ' Attaches a supplied employee as the editor, writing _usereditno directly.
        Dim nv As Boolean
        If isloadedUseredit() Then
            nv = If(Me.Useredit Is ob, False, True)
        Else
            nv = True
        End If
        _Useredit = ob
        If ob Is Nothing Then
            ' Nothing clears the key as well as the cache.
            _usereditno = Nothing
        ElseIf _usereditno IsNot Nothing AndAlso _usereditno = ob.__primarykey Then
            nv = False
        Else
            ' The key comes from the supplied record's __primarykey.
            _usereditno = Convert.ToInt32(ob.__primarykey)
            nv = True
        End If

        ' The event name is usereditno.
        If nv Then PropertyHasChanged("usereditno")

    End Sub


    ''' <summary>
    ''' Plain Integer column; 0 is stored as 0.
    ''' </summary>
    Private _vatno As Integer
    ''' <summary>
    ''' Mapped to column VATNO INT Not Null
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    ''' <remarks>BackingField:_vatno</remarks>
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property vatno() As Integer
        Get
            Return _vatno
        End Get
        Set(ByVal value As Integer)
            Dim nv As Boolean = False
            ' Only PropertyModify can change the value before the test.
            value = PropertyModify("vatno", value)

            If _vatno <> value Then nv = True
            If nv Then
                _vatno = value
                PropertyHasChanged("vatno")
            End If

        End Set
    End Property


    ''' <summary>
    ''' Foreign key to C_PROJECTS, cached in _Project.
    ''' </summary>
    Private _projectno As Nullable(Of Integer)
    ''' <summary>
    ''' Mapped to column PROJECTNO INT Nullable
    '''  Foreign KEY Relation to table C_PROJECTS
    ''' </summary>
    ''' <value>Nullable(Of Integer)</value>
    ''' <returns>Nullable(Of Integer)</returns>
    ''' <remarks>BackingField:_projectno</remarks>
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property projectno() As Nullable(Of Integer)
        Get
            Return _projectno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' Project 0 is stored as no project.
            If value = 0 Then
                value = Nothing
            End If
            Dim nv As Boolean = False
            value = PropertyModify("projectno", value)
            If value Is Nothing Then
                If _projectno IsNot Nothing Then nv = True
            ElseIf Not value.Equals(_projectno) Then
                nv = True
            End If

            If nv Then
                ' The lookup uses Exists(Of C_Projects); a missing project throws before the
                ' write.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (_ddx._loading = False And __checkForeignExists = True) AndAlso _ddx.Exists(Of melredor.Common.C_Projects)(value) = False Then
                    Throw New DatabaseNotFoundException("C_PROJECTS #" & value.ToString & " Does Not Exist In Database [" & "Dbdetail" & "]")
                End If
                ' The old project record is released before the new key is stored.
                _Project = Nothing
                _projectno = value
                PropertyHasChanged("projectno")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Project cache; Nothing means not loaded.
    ''' </summary>
    Private _Project As melredor.Common.C_Projects = Nothing
    <System.Runtime.Serialization.IgnoreDataMember()> _
    <Browsable(True)> _
    <JsonIgnore()>
    Public Overridable ReadOnly Property Project As melredor.Common.C_Projects
        Get
            If _projectno Is Nothing Then Return Nothing
            ' Lazy fetch if __AutoLoad is on; otherwise reading before loadProject or setProject
            ' throws.
            If _Project Is Nothing Then
                If __AutoLoad Then
                    loadProject(False)
                Else
                    Throw New System.Exception("Attempted to access Project before calling loadProject [C_PROJECTS]")
                End If
            End If
            Return _Project
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing if _projectno = Nothing otherwise returns C_Projects.projectno converted to a string
    ''' </summary>
    ''' <value>ReadOnly String</value>
    ''' <returns>ReadOnly String</returns>
    Public ReadOnly Property projectno_NiceID() As String
        Get
            ' A null projectno gives Nothing; 8 gives "8".
            If projectno Is Nothing Then
                Return Nothing
            Else
                Return CType(projectno, Int32).ToString
            End If
        End Get
    End Property

    ''' <summary>
    ''' Tests to see if loadProject was called
    ''' </summary>
    ''' <returns>Boolean</returns>
    Public Function isloadedProject() As Boolean
        ' Cache-only test.
        If _Project Is Nothing Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Unset the Project object property;
    ''' Call loadProject before accessing Project/isloadedProject
    ''' </summary>
    Public Sub unloadProject()
        ' projectno stays set; only the object is dropped.
        _Project = Nothing
    End Sub

    ''' <summary>
    ''' Load the Project object property
    ''' If Dbdetail.projectno is null then the Project object property will be set to null
    ''' </summary>
    Public Sub loadProject(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            ' No context: silent return with __AutoLoad, an exception otherwise.
            If __AutoLoad Then Return
            Throw New System.Exception("_ddx DataContext not set - loadProject")
        End If
        If _projectno Is Nothing Then
            _Project = Nothing
            Return
        End If

        ' A matching cached project is kept unless reload is True.
        If _Project IsNot Nothing AndAlso reload = False Then
            If _Project IsNot Nothing AndAlso _Project.__primarykey <> _projectno Then
                'pk don't match
            Else
                Exit Sub
            End If
        End If
        If cached Then
            ' cached True uses LoadCached, otherwise Load.
            _Project = ddx.LoadCached(Of melredor.Common.C_Projects)(_projectno)
        Else
            _Project = ddx.Load(Of melredor.Common.C_Projects)(_projectno)
        End If
    End Sub

    ''' <summary>
    ''' Set the Project object property;
    ''' This is intended to be used by the Dbdetail when all loaded from the list_Dbdetail function
    ''' </summary>
    ''' <param name="ob">C_Projects object</param>
    Public Sub setProject(ob As melredor.Common.C_Projects)
        ' Attaches a supplied project without the setter's checks.
        Dim nv As Boolean
        If isloadedProject() Then
            nv = If(Me.Project Is ob, False, True)
        Else
            nv = True
        End If
        _Project = ob
        If ob Is Nothing Then
            ' Nothing clears projectno too.
            _projectno = Nothing
        ElseIf _projectno IsNot Nothing AndAlso _projectno = ob.__primarykey Then
            nv = False
        Else
            ' projectno is taken from the record's key, and a change is raised.
            _projectno = Convert.ToInt32(ob.__primarykey)
            nv = True
        End If

        If nv Then PropertyHasChanged("projectno")

    End Sub

    ''' <summary>
    ''' Field Structure for Dbdetail
    ''' </summary>
    ''' <returns>Dictionary(Of String, Type)</returns>
    ''' <remarks>Fieldname and System.Type in a Dictionary</remarks>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' Capacity 24 is only a starting size; 31 entries follow, so the dictionary grows as
        ' needed.
        Dim result As New Dictionary(Of String, Type)(24)
        result("dbdetailno") = GetType(System.Int32)
        result("allocated") = GetType(System.String)
        result("allocationnote") = GetType(System.String)
        result("allocations") = GetType(System.Decimal)
        result("auditno") = GetType(System.Nullable(Of System.Int32))
        ' Each relation name is listed with the same nullable Int32 type as its key column,
        ' alongside the key itself.
        result("Audit") = GetType(System.Nullable(Of System.Int32))
        result("bdreftype") = GetType(System.String)
        result("branchno") = GetType(System.Nullable(Of System.Int32))
        result("Branch") = GetType(System.Nullable(Of System.Int32))
        result("clerkno") = GetType(System.Nullable(Of System.Int32))
        result("Clerk") = GetType(System.Nullable(Of System.Int32))
        result("credit") = GetType(System.Decimal)
        result("custno") = GetType(System.Nullable(Of System.Int32))
        result("Cust") = GetType(System.Nullable(Of System.Int32))
        result("dbdate") = GetType(System.Nullable(Of System.DateTime))
        result("debit") = GetType(System.Decimal)
        result("description") = GetType(System.String)
        result("docrefno") = GetType(System.Int32)
        result("editdate") = GetType(System.Nullable(Of System.DateTime))
        result("empno") = GetType(System.Nullable(Of System.Int32))
        result("Emp") = GetType(System.Nullable(Of System.Int32))
        ' Listed as "module", matching the bulk-method key rather than the property name module_.
        result("module") = GetType(System.String)
        result("nota") = GetType(System.String)
        result("orderno") = GetType(System.String)
        result("reference") = GetType(System.String)
        result("serverno") = GetType(System.Int32)
        ' "useredit" and "Useredit" are distinct keys because the default string comparer is
        ' case-sensitive.
        result("useredit") = GetType(System.Nullable(Of System.Int32))
        result("Useredit") = GetType(System.Nullable(Of System.Int32))
        result("vatno") = GetType(System.Int32)
        result("projectno") = GetType(System.Nullable(Of System.Int32))
        result("Project") = GetType(System.Nullable(Of System.Int32))
        Return result
    End Function

    ''' <summary>
    ''' Passes the field map from _Fields and the caller's dictionary to the base helper
    ''' SanitizeDictionary and returns its result.
    ''' </summary>
    Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Update the object's properties from the Dictionary provided
    ''' </summary>
    ''' <param name="dict">Dictionary(Of String, Object)</param>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)

        ' With sanitize False, the dictionary's values are used exactly as given.
        If sanitize Then dict = _SanitizeDictionary(dict)

        ' One scratch variable is reused by every TryGetValue lookup below.
        Dim obj As Object = Nothing



        ' Absent keys leave their fields untouched, so a partial dictionary updates only the
        ' columns it names. Writes go straight to the backing fields: there is no truncation,
        ' clamping, 0-to-Nothing mapping, existence check, PropertyModify or change event.
        ' Related-object caches are not cleared either.
        If dict.TryGetValue("dbdetailno", obj) Then
            ' DBNull becomes Nothing; for the Integer key that means 0.
            If obj Is DBNull.Value Then
                _dbdetailno = Nothing
            Else
                ' The Object is converted to Integer by late binding, so an unconvertible value
                ' throws.
                _dbdetailno = obj
            End If
        End If

        If dict.TryGetValue("allocated", obj) Then
            If obj Is DBNull.Value Then
                _allocated = Nothing
            Else
                ' Strings are stored uncut here, even beyond one character.
                _allocated = obj
            End If
        End If

        If dict.TryGetValue("allocationnote", obj) Then
            If obj Is DBNull.Value Then
                _allocationnote = Nothing
            Else
                _allocationnote = obj
            End If
        End If

        If dict.TryGetValue("allocations", obj) Then
            If obj Is DBNull.Value Then
                _allocations = Nothing
            Else
                ' Decimals are not clamped on this path, unlike in the setter and the reader.
                _allocations = obj
            End If
        End If

        If dict.TryGetValue("auditno", obj) Then
            If obj Is DBNull.Value Then
                _auditno = Nothing
            Else
                ' A 0 here stays 0 rather than becoming Nothing. An Audit object cached earlier
                ' stays as it was: loadAudit reloads it on a key mismatch, but the Audit getter
                ' returns the cached object as it is.
                _auditno = obj
            End If
        End If

        If dict.TryGetValue("bdreftype", obj) Then
            If obj Is DBNull.Value Then
                _bdreftype = Nothing
            Else
                _bdreftype = obj
            End If
        End If

        If dict.TryGetValue("branchno", obj) Then
            If obj Is DBNull.Value Then
                _branchno = Nothing
            Else
                _branchno = obj
            End If
        End If

        If dict.TryGetValue("clerkno", obj) Then
            If obj Is DBNull.Value Then
                _clerkno = Nothing
            Else
                _clerkno = obj
            End If
        End If

        If dict.TryGetValue("credit", obj) Then
            If obj Is DBNull.Value Then
                _credit = Nothing
            Else
                _credit = obj
            End If
        End If

        If dict.TryGetValue("custno", obj) Then
            If obj Is DBNull.Value Then
                _custno = Nothing
            Else
                _custno = obj
            End If
        End If

        If dict.TryGetValue("dbdate", obj) Then
            If obj Is DBNull.Value Then
                _dbdate = Nothing
            Else
                _dbdate = obj
            End If
        End If

        If dict.TryGetValue("debit", obj) Then
            If obj Is DBNull.Value Then
                _debit = Nothing
            Else
                _debit = obj
            End If
        End If

        If dict.TryGetValue("description", obj) Then
            If obj Is DBNull.Value Then
                _description = Nothing
            Else
                _description = obj
            End If
        End If

        If dict.TryGetValue("docrefno", obj) Then
            If obj Is DBNull.Value Then
                _docrefno = Nothing
            Else
                _docrefno = obj
            End If
        End If

        If dict.TryGetValue("editdate", obj) Then
            If obj Is DBNull.Value Then
                _editdate = Nothing
            Else
                _editdate = obj
            End If
        End If

        If dict.TryGetValue("empno", obj) Then
            If obj Is DBNull.Value Then
                _empno = Nothing
            Else
                _empno = obj
            End If
        End If

        ' Read from the "module" key into the module_ field.
        If dict.TryGetValue("module", obj) Then
            If obj Is DBNull.Value Then
                _module_ = Nothing
            Else
                _module_ = obj
            End If
        End If

        If dict.TryGetValue("nota", obj) Then
            If obj Is DBNull.Value Then
                _nota = Nothing
            Else
                _nota = obj
            End If
        End If

        If dict.TryGetValue("orderno", obj) Then
            If obj Is DBNull.Value Then
                _orderno = Nothing
            Else
                _orderno = obj
            End If
        End If

        If dict.TryGetValue("reference", obj) Then
            If obj Is DBNull.Value Then
                _reference = Nothing
            Else
                _reference = obj
            End If
        End If

        If dict.TryGetValue("serverno", obj) Then
            If obj Is DBNull.Value Then
                _serverno = Nothing
            Else
                _serverno = obj
            End If
        End If

        ' The "useredit" key fills _usereditno.
        If dict.TryGetValue("useredit", obj) Then
            If obj Is DBNull.Value Then
                _usereditno = Nothing
            Else
                _usereditno = obj
            End If
        End If

        If dict.TryGetValue("vatno", obj) Then
            If obj Is DBNull.Value Then
                _vatno = Nothing
            Else
                _vatno = obj
            End If
        End If

        ' Last mapped key; "Audit", "Branch" and other relation names in _Fields are not read
        ' here.
        If dict.TryGetValue("projectno", obj) Then
            If obj Is DBNull.Value Then
                _projectno = Nothing
            Else
                _projectno = obj
            End If
        End If

    End Sub

    ''' <summary>
    ''' Convert this object and it's properties to a Dictionary(Of String, Object)
    ''' </summary>
    ''' <returns>Dictionary(Of String, Object)</returns>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' Builds 24 entries, one per column, under the same keys _FromDictionary reads, so its
        ' output can be fed back in.
        Dim result As New Dictionary(Of String, Object)(24)

        ' Values are taken from the backing fields, so no getter logic runs.
        result("dbdetailno") = _dbdetailno

        result("allocated") = _allocated

        result("allocationnote") = _allocationnote

        result("allocations") = _allocations

        ' A null key is stored as Nothing, not DBNull; _FromDictionary assigns Nothing back, so a
        ' round trip keeps it null.
        result("auditno") = _auditno

        result("bdreftype") = _bdreftype

        result("branchno") = _branchno

        result("clerkno") = _clerkno

        result("credit") = _credit

        result("custno") = _custno

        result("dbdate") = _dbdate

        result("debit") = _debit

        result("description") = _description

        result("docrefno") = _docrefno

        result("editdate") = _editdate

        result("empno") = _empno

        ' Exported as "module".
        result("module") = _module_

        result("nota") = _nota

        result("orderno") = _orderno

        result("reference") = _reference

        result("serverno") = _serverno

        ' Exported as "useredit".
        result("useredit") = _usereditno

        result("vatno") = _vatno

        result("projectno") = _projectno

        ' Related objects are not included, only their key numbers.
        Return result
    End Function

    ''' <summary>
    ''' Fill the object's properties from the IDataReader provided
    '''  Uses the colidx object to find the column number in the query
    ''' </summary>
    ''' <param name="reader">Data.IDataReader</param>
    ''' <param name="colidx">Dictionary(Of String, Int32)</param>
    Public Overrides Sub _FromSQLReader(reader As Data.IDataReader, colidx As Dictionary(Of String, Int32))
        ' colidx maps a column name to its ordinal in the current row; idx is reused for each
        ' lookup.
        Dim idx As Int32 = 0
        ' Columns missing from colidx are skipped, so a narrower query leaves those fields at
        ' their previous values.
        If colidx.TryGetValue("dbdetailno", idx) Then
            If reader.IsDBNull(idx) Then
                ' A NULL in the key column leaves dbdetailno at 0.
                _dbdetailno = Nothing
            Else
                _dbdetailno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("allocated", idx) Then
            If reader.IsDBNull(idx) Then
                _allocated = Nothing
            Else
                ' Typed getters are used, so each column must hold the matching type; strings are
                ' not trimmed to column width.
                _allocated = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("allocationnote", idx) Then
            If reader.IsDBNull(idx) Then
                _allocationnote = Nothing
            Else
                _allocationnote = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("allocations", idx) Then
            If reader.IsDBNull(idx) Then
                _allocations = Nothing
            Else
                ' Only the upper bound is applied here, through Math.Min. A value above
                ' MaxValuePrecisionScale(11, 2) is reduced to it, while one below the minimum is
                ' kept.
                _allocations = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(11, 2))
            End If
        End If
        If colidx.TryGetValue("auditno", idx) Then
            If reader.IsDBNull(idx) Then
                _auditno = Nothing
            Else
                ' Read as Int32 with no 0-to-Nothing mapping, so a stored 0 stays 0.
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
                ' Credit gets the same one-sided cap as allocations.
                _credit = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(11, 2))
            End If
        End If
        If colidx.TryGetValue("custno", idx) Then
            If reader.IsDBNull(idx) Then
                _custno = Nothing
            Else
                _custno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("dbdate", idx) Then
            If reader.IsDBNull(idx) Then
                _dbdate = Nothing
            Else
                ' GetDateTime fills the nullable date; NULL leaves it Nothing.
                _dbdate = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("debit", idx) Then
            If reader.IsDBNull(idx) Then
                _debit = Nothing
            Else
                ' Debit is capped above only, as with credit.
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
        ' The column name is "module"; the field is _module_.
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
        ' Column "useredit" feeds _usereditno.
        If colidx.TryGetValue("useredit", idx) Then
            If reader.IsDBNull(idx) Then
                _usereditno = Nothing
            Else
                _usereditno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("vatno", idx) Then
            If reader.IsDBNull(idx) Then
                _vatno = Nothing
            Else
                _vatno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("projectno", idx) Then
            If reader.IsDBNull(idx) Then
                _projectno = Nothing
            Else
                ' No change events or cache invalidation happen anywhere in this fill.
                _projectno = reader.GetInt32(idx)
            End If
        End If


    End Sub

End Class ' END CLASS DEFINITION Dbdetail

End Namespace
