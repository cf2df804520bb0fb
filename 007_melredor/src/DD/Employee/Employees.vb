' Maps one row of the EMPLOYEES table onto a change-tracked object built on DDbase, keyed by the
' integer empno. Every shown setter passes the incoming value through PropertyModify and compares
' the result with the backing field. Only when the two differ does it store the value and call
' PropertyHasChanged, so assigning an unchanged value raises nothing. Nullable integer columns
' that point at lookup tables treat 0 as no link and can confirm through the _ddx context that the
' target row exists. Each such column is paired with a cached related object that a load method
' fetches on demand, an unload method drops, and a set method replaces together with its key. A
' related object must be loaded before it is read unless __AutoLoad is on.
Imports melredor.MelreDor
Imports melredor.Base
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports melredor.Security
Imports melredor.Stock
Imports melredor.Common
Imports melredor.Customer

Namespace DD.Employee
''' <summary>
''' Employees Class
''' </summary>
<Serializable()>
<DataContract()>
Partial Public Class Employees
    Inherits DDbase

#Region "Primary Key info ++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++"
    ''' <summary>
    ''' Override naming the database table for this row type; the name is the constant upper-case
    ''' EMPLOYEES, while the column names elsewhere in the class are lower case.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __table As String
        Get
            Return "EMPLOYEES"
        End Get
    End Property
    ''' <summary>
    '''  Primary KEY = EMPNO
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides Property __primarykey As Object
        Get
            ' Returns the current empno boxed as Object. IgnoreDataMember keeps this duplicate of
            ' the key out of serialization, because empno itself is already a data member.
            Return empno
        End Get
        Set(ByVal value As Object)
            ' Assigns through the empno property rather than its field, so the change check and
            ' PropertyHasChanged still run. The Object value is implicitly converted to Integer,
            ' and a value that cannot convert fails at that cast.
            empno = value
        End Set
    End Property

    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            ' Key column name, spelled in lower case like the empno property and the names passed
            ' to PropertyModify and PropertyHasChanged.
            Return "empno"
        End Get
    End Property

    Public ReadOnly Property empno_NiceID() As String
        Get

            ' Text form of the key; because empno is a non-nullable Integer this never returns
            ' Nothing, so an unsaved object with key 0 gives "0".
            Return empno.ToString()
        End Get
    End Property


#End Region


    

#Region "EMPLOYEES field properties ++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++"

    ''' <summary>
    ''' Backing field for the key; on a new object it starts at 0, and that is the value the setter
    ''' compares against.
    ''' </summary>
    Private _empno As Integer
    '''<summary>
    ''' Employee number (primary key)
    ''' </summary>
    <DataMember()>
    Public Overridable Property empno() As Integer
        Get
            Return _empno
        End Get
        Set(ByVal value As Integer)
            Dim modified As Boolean = False
            ' Whatever PropertyModify returns replaces the incoming value, so both the comparison
            ' and the stored value use its result rather than the caller's argument.
            value = PropertyModify("empno", value)

            ' Only a real difference counts: on a new object, assigning 0 leaves modified False
            ' and raises no notification.
            If _empno <> value Then
                modified = True
            End If


            If modified = True Then
                _empno = value
                PropertyHasChanged("empno")
            End If
        End Set
    End Property

    Private _username As String
    '''<summary>
    ''' Employee name 
    ''' </summary>
    <DataMember()>
    Public Overridable Property username() As String
        Get
            Return _username
        End Get
        Set(ByVal value As String)
            Dim modified As Boolean = False
            ' Text longer than the 255-character limit is cut to its first 255 characters. The cut
            ' alone marks the value as modified, so PropertyHasChanged fires even if the shortened
            ' text equals what is already stored.
            If value IsNot Nothing Then
                If value.Length > 255 Then
                    value = value.Substring(0, 255)
                    modified = True
                End If
            End If
            value = PropertyModify("username", value)

            ' Nothing is handled on its own branch because Equals cannot be called on Nothing.
            ' Setting Nothing counts as a change only when a name was stored. String Equals is
            ' ordinal and case-sensitive, so "ann" replacing "Ann" is a change.
            If value Is Nothing Then
                If _username IsNot Nothing Then
                    modified = True
                End If
            Else
                If Not value.Equals(_username) Then
                    modified = True
                End If
            End If


            ' Field and notification are updated together, and only on change, so listeners never
            ' see PropertyHasChanged without the new value already being in _username.
            If modified = True Then
                _username = value
                PropertyHasChanged("username")
            End If
        End Set
    End Property

    Private _add1 As String
    '''<summary>
    ''' Address Line 1 
    ''' </summary>
    <DataMember()>
    Public Overridable Property add1() As String
        Get
            Return _add1
        End Get
        Set(ByVal value As String)
            Dim modified As Boolean = False
            ' Same trimming rule as username with a 200-character limit; a 230-character address
            ' is stored as its first 200 characters and reported as changed.
            If value IsNot Nothing Then
                If value.Length > 200 Then
                    value = value.Substring(0, 200)
                    modified = True
                End If
            End If
            value = PropertyModify("add1", value)

            If value Is Nothing Then
                If _add1 IsNot Nothing Then
                    modified = True
                End If
            Else
                If Not value.Equals(_add1) Then
                    modified = True
                End If
            End If


            If modified = True Then
                _add1 = value
                PropertyHasChanged("add1")
            End If
        End Set
    End Property

    Private _add2 As String
    '''<summary>
    ''' Address Line 2 
    ''' </summary>
    <DataMember()>
    Public Overridable Property add2() As String
        Get
            Return _add2
        End Get
        Set(ByVal value As String)
            Dim modified As Boolean = False
            If value IsNot Nothing Then
                If value.Length > 150 Then
                    value = value.Substring(0, 150)
                    modified = True
                End If
            End If
            value = PropertyModify("add2", value)

            If value Is Nothing Then
                If _add2 IsNot Nothing Then
                    modified = True
                End If
            Else
                If Not value.Equals(_add2) Then
                    modified = True
                End If
            End If


            If modified = True Then
                _add2 = value
                PropertyHasChanged("add2")
            End If
        End Set
    End Property

    Private _aktief As Boolean
    '''<summary>
    ''' Is employee Active? 
    ''' </summary>
    <DataMember()>
    Public Overridable Property aktief() As Boolean
        Get
            Return _aktief
        End Get
        Set(ByVal value As Boolean)
            Dim modified As Boolean = False
            value = PropertyModify("aktief", value)

            ' Booleans compare directly; writing the value already held raises no notification.
            If _aktief <> value Then
                modified = True
            End If


            If modified = True Then
                _aktief = value
                PropertyHasChanged("aktief")
            End If
        End Set
    End Property

    Private _bankaccno As String
    '''<summary>
    ''' Bank account number 
    ''' </summary>
    <DataMember()>
    Public Overridable Property bankaccno() As String
        Get
            Return _bankaccno
        End Get
        Set(ByVal value As String)
            Dim modified As Boolean = False
            If value IsNot Nothing Then
                ' Account numbers are kept to 20 characters; a longer value is silently shortened
                ' to its first 20 characters rather than raising an error.
                If value.Length > 20 Then
                    value = value.Substring(0, 20)
                    modified = True
                End If
            End If
            value = PropertyModify("bankaccno", value)

            If value Is Nothing Then
                If _bankaccno IsNot Nothing Then
                    modified = True
                End If
            Else
                If Not value.Equals(_bankaccno) Then
                    modified = True
                End If
            End If


            If modified = True Then
                _bankaccno = value
                PropertyHasChanged("bankaccno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable key into C_Bankbranches; Nothing means no branch is linked.
    ''' </summary>
    Private _bankbranchno As Integer?
    '''<summary>
    ''' Branch code of bank
    ''' </summary>
    <DataMember()>
    Public Overridable Property bankbranchno() As Integer?
        Get
            Return _bankbranchno
        End Get
        Set(ByVal value As Integer?)
            ' Zero is stored as no link: setting 0 when 12 is stored ends with Nothing and reports
            ' a change, and setting 0 when Nothing is already stored reports none. A Nothing
            ' argument makes the comparison Nothing, which If treats as False, so Nothing passes
            ' through unchanged.
            If (value = 0) Then
                value = Nothing
            End If
            Dim modified As Boolean = False
            value = PropertyModify("bankbranchno", value)

            If value Is Nothing Then
                If _bankbranchno.HasValue Then
                    modified = True
                End If
            Else
                ' Equals on the nullable compares the integer values, so assigning 12 over a
                ' stored 12 leaves modified False and skips the database lookup below.
                If Not value.Equals(_bankbranchno) Then
                    modified = True
                End If
            End If


            If modified = True Then
                ' The existence query runs only for a real new value, with a data context
                ' attached, outside its loading phase, and when __checkForeignExists is set; in
                ' every other case any number is accepted unchecked.
                If (_ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And Me.__checkForeignExists)) Then
                    If Not _ddx.Exists(Of C_Bankbranches)(value) Then
                        ' Throwing here leaves both the key and the cached branch untouched,
                        ' because the assignments come after the check.
                        Throw New DatabaseNotFoundException(String.Format("C_BANKBRANCHES #{0} Does Not Exist In Database [Employees]", value))
                    End If
                End If
                ' The cached branch belongs to the old key, so it is dropped before the new key is
                ' stored; the next read of Bankbranch or call to loadBankbranch fetches the
                ' matching row.
                _Bankbranch = Nothing
                _bankbranchno = value
                PropertyHasChanged("bankbranchno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cache of the related branch row; Nothing means not loaded rather than no branch, which is
    ''' why readers test _bankbranchno first.
    ''' </summary>
    Private _Bankbranch As C_Bankbranches = Nothing
    <IgnoreDataMember()> <Newtonsoft.Json.JsonIgnore()> <Browsable(True)>
    Public Overridable ReadOnly Property Bankbranch() As C_Bankbranches
        Get
            ' Without a key the result is Nothing and the database is not touched. With a key but
            ' no cached row, __AutoLoad decides between fetching now and throwing. With auto-load
            ' on and no _ddx, the result is still Nothing, because loadBankbranch exits early.
            If (Not _bankbranchno.HasValue) Then
                Return Nothing
            ElseIf (_Bankbranch Is Nothing) Then
                If (__AutoLoad) Then
                    loadBankbranch()
                Else
                    Throw New Exception("Attempted to access Bankbranch before calling loadBankbranch [C_BANKBRANCHES]")
                End If
            End If
            Return _Bankbranch
        End Get
    End Property

    Public ReadOnly Property bankbranchno_NiceID() As String
        Get
            ' Nothing when no branch is linked, otherwise the key as text, so key 12 gives "12".
            If (Me.bankbranchno Is Nothing) Then

                Return Nothing
            Else
                Return Me.bankbranchno.ToString()
            End If
        End Get
    End Property
    Public Function isloadedBankbranch() As Boolean

        ' Reports only whether an object is cached, not whether bankbranchno has a value. It is
        ' therefore False both for an unlinked employee and for a linked one whose branch is not
        ' yet loaded.
        If (_Bankbranch Is Nothing) Then
            Return False
        Else
            Return True
        End If
    End Function
    Public Sub unloadBankbranch()
        ' Drops the cached row but keeps the key, so the next Bankbranch read reloads or throws
        ' depending on __AutoLoad.
        _Bankbranch = Nothing
    End Sub
    Public Sub loadBankbranch(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        ' Reads _ddx once into a local so the null check and the later Load or LoadCached call use
        ' the same context.
        Dim ddx = _ddx
        If (ddx Is Nothing) Then
            ' Under auto-load a missing context is tolerated and nothing is loaded, leaving
            ' _Bankbranch as it was; otherwise the caller gets an exception naming this method.
            If (__AutoLoad) Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadBankbranch")
            End If
        End If
        If (Not _bankbranchno.HasValue) Then
            _Bankbranch = Nothing
        Else
            ' A fetch happens when nothing is cached, when reload is requested, or when the cached
            ' row's key no longer matches bankbranchno; otherwise the existing object is kept. The
            ' cached flag selects LoadCached instead of Load on the context.
            If (_Bankbranch Is Nothing OrElse reload OrElse _Bankbranch.__primarykey <> _bankbranchno) Then
                If (cached) Then
                    _Bankbranch = ddx.LoadCached(Of C_Bankbranches)(_bankbranchno)
                Else
                    _Bankbranch = ddx.Load(Of C_Bankbranches)(_bankbranchno)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Links a branch object directly, keeping key and cache in step. The key is written straight
    ''' to the field, bypassing PropertyModify and the existence check used by the bankbranchno
    ''' setter.
    ''' </summary>
    Public Sub setBankbranch(ByVal ob As C_Bankbranches)
        Dim modified As Boolean
        ' First guess at whether anything changed: yes if nothing was cached, or if a different
        ' instance was cached. The isloadedBankbranch test guards the Bankbranch read, so this
        ' read never triggers a load.
        If (Me.isloadedBankbranch()) Then
            If (Me.Bankbranch IsNot ob) Then
                modified = True
            Else
                modified = False
            End If
        Else
            modified = True
        End If
        _Bankbranch = ob
        ' Passing Nothing clears the key but keeps the first guess. Clearing a link that was never
        ' loaded therefore reports a change even when the key was already Nothing.
        If (ob Is Nothing) Then
            _bankbranchno = Nothing
        ElseIf (_bankbranchno IsNot Nothing AndAlso _bankbranchno = ob.__primarykey) Then
            modified = False
        Else
            ' Otherwise the key is taken from the object's primary key via Convert.ToInt32, which
            ' throws if that key cannot be converted to an integer.
            _bankbranchno = Convert.ToInt32(ob.__primarykey)
            modified = True
        End If
        If (modified) Then
            Me.PropertyHasChanged("bankbranchno")
        End If
    End Sub

    ''' <summary>
    ''' Key into C_Banks, following the bankbranchno rules: 0 becomes Nothing, existence is checked
    ''' against C_Banks, and the cached _Bank is cleared whenever the key changes.
    ''' </summary>
    Private _bankno As Integer?
    <DataMember()>
    Public Overridable Property bankno() As Integer?
        Get
            Return _bankno
        End Get
        Set(ByVal value As Integer?)
            If (value = 0) Then
                value = Nothing
            End If
            Dim modified As Boolean = False
            value = PropertyModify("bankno", value)

            If value Is Nothing Then
                If _bankno.HasValue Then
                    modified = True
                End If
            Else
                If Not value.Equals(_bankno) Then
                    modified = True
                End If
            End If


            If modified = True Then
                If (_ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And Me.__checkForeignExists)) Then
                    If Not _ddx.Exists(Of C_Banks)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("C_BANKS #{0} Does Not Exist In Database [Employees]", value))
                    End If
                End If
                ' Clearing the cached bank before storing the new key keeps Bank from returning a
                ' row for the previous key.
                _Bank = Nothing
                _bankno = value
                PropertyHasChanged("bankno")
            End If
        End Set
    End Property

    Private _Bank As C_Banks = Nothing
    <IgnoreDataMember()> <Browsable(True)> <Newtonsoft.Json.JsonIgnore()>
    Public Overridable ReadOnly Property Bank() As C_Banks
        Get
            ' Returns Nothing for an unlinked employee; a linked but unloaded bank auto-loads or
            ' throws, as for Bankbranch.
            If (Not _bankno.HasValue) Then
                Return Nothing
            ElseIf (_Bank Is Nothing) Then
                If (__AutoLoad) Then
                    loadBank()
                Else
                    Throw New Exception("Attempted to access Bank before calling loadBank [C_BANKS]")
                End If
            End If
            Return _Bank
        End Get
    End Property

    Public ReadOnly Property bankno_NiceID() As String
        Get
            If (Me.bankno Is Nothing) Then

                Return Nothing
            Else
                Return Me.bankno.ToString()
            End If
        End Get
    End Property
    Public Function isloadedBank() As Boolean

        If (_Bank Is Nothing) Then
            Return False
        Else
            Return True
        End If
    End Function
    Public Sub unloadBank()
        _Bank = Nothing
    End Sub
    ''' <summary>
    ''' Loads the C_Banks row for bankno, refetching only when nothing is cached, reload is set, or
    ''' the cached row's key differs from bankno.
    ''' </summary>
    Public Sub loadBank(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx = _ddx
        If (ddx Is Nothing) Then
            If (__AutoLoad) Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadBank")
            End If
        End If
        If (Not _bankno.HasValue) Then
            _Bank = Nothing
        Else
            If (_Bank Is Nothing OrElse reload OrElse _Bank.__primarykey <> _bankno) Then
                If (cached) Then
                    _Bank = ddx.LoadCached(Of C_Banks)(_bankno)
                Else
                    _Bank = ddx.Load(Of C_Banks)(_bankno)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets bank object and bankno together without PropertyModify or the existence check; a change
    ''' is reported unless the new object's key equals the stored bankno.
    ''' </summary>
    Public Sub setBank(ByVal ob As C_Banks)
        Dim modified As Boolean
        If (Me.isloadedBank()) Then
            If (Me.Bank IsNot ob) Then
                modified = True
            Else
                modified = False
            End If
        Else
            modified = True
        End If
        _Bank = ob
        If (ob Is Nothing) Then
            _bankno = Nothing
        ElseIf (_bankno IsNot Nothing AndAlso _bankno = ob.__primarykey) Then
            modified = False
        Else
            _bankno = Convert.ToInt32(ob.__primarykey)
            modified = True
        End If
        If (modified) Then
            Me.PropertyHasChanged("bankno")
        End If
    End Sub

    ''' <summary>
    ''' Key into C_Bankaccountype, with 0 treated as no link and existence checked against that
    ''' table before the key is stored.
    ''' </summary>
    Private _banktypeno As Integer?
    <DataMember()>
    Public Overridable Property banktypeno() As Integer?
        Get
            Return _banktypeno
        End Get
        Set(ByVal value As Integer?)
            If (value = 0) Then
                value = Nothing
            End If
            Dim modified As Boolean = False
            value = PropertyModify("banktypeno", value)

            If value Is Nothing Then
                If _banktypeno.HasValue Then
                    modified = True
                End If
            Else
                If Not value.Equals(_banktypeno) Then
                    modified = True
                End If
            End If


            If modified = True Then
                If (_ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And Me.__checkForeignExists)) Then
                    If Not _ddx.Exists(Of C_Bankaccountype)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("C_BANKACCOUNTYPE #{0} Does Not Exist In Database [Employees]", value))
                    End If
                End If
                ' The account-type cache is invalidated here so Banktype cannot return a row for
                ' the previous key.
                _Banktype = Nothing
                _banktypeno = value
                PropertyHasChanged("banktypeno")
            End If
        End Set
    End Property

    Private _Banktype As C_Bankaccountype = Nothing
    <IgnoreDataMember()> <Browsable(True)> <Newtonsoft.Json.JsonIgnore()>
    Public Overridable ReadOnly Property Banktype() As C_Bankaccountype
        Get
            If (Not _banktypeno.HasValue) Then
                Return Nothing
            ElseIf (_Banktype Is Nothing) Then
                If (__AutoLoad) Then
                    loadBanktype()
                Else
                    Throw New Exception("Attempted to access Banktype before calling loadBanktype [C_BANKACCOUNTYPE]")
                End If
            End If
            Return _Banktype
        End Get
    End Property

    Public ReadOnly Property banktypeno_NiceID() As String
        Get
            If (Me.banktypeno Is Nothing) Then

                Return Nothing
            Else
                Return Me.banktypeno.ToString()
            End If
        End Get
    End Property
    Public Function isloadedBanktype() As Boolean

        If (_Banktype Is Nothing) Then
            Return False
        Else
            Return True
        End If
    End Function
    Public Sub unloadBanktype()
        _Banktype = Nothing
    End Sub
    Public Sub loadBanktype(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx = _ddx
        If (ddx Is Nothing) Then
            If (__AutoLoad) Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadBanktype")
            End If
        End If
        If (Not _banktypeno.HasValue) Then
            _Banktype = Nothing
        Else
            ' Same refetch rule as the other loaders: refetch when nothing is cached, on reload,
            ' or when the cached key differs from banktypeno.
            If (_Banktype Is Nothing OrElse reload OrElse _Banktype.__primarykey <> _banktypeno) Then
                If (cached) Then
                    _Banktype = ddx.LoadCached(Of C_Bankaccountype)(_banktypeno)
                Else
                    _Banktype = ddx.Load(Of C_Bankaccountype)(_banktypeno)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Replaces the account-type object and key together; for example, setting an object with key 3
    ''' while banktypeno is 3 reports no change.
    ''' </summary>
    Public Sub setBanktype(ByVal ob As C_Bankaccountype)
        Dim modified As Boolean
        If (Me.isloadedBanktype()) Then
            If (Me.Banktype IsNot ob) Then
                modified = True
            Else
                modified = False
            End If
        Else
            modified = True
        End If
        _Banktype = ob
        If (ob Is Nothing) Then
            _banktypeno = Nothing
        ElseIf (_banktypeno IsNot Nothing AndAlso _banktypeno = ob.__primarykey) Then
            modified = False
        Else
            _banktypeno = Convert.ToInt32(ob.__primarykey)
            modified = True
        End If
        If (modified) Then
            Me.PropertyHasChanged("banktypeno")
        End If
    End Sub

    ''' <summary>
    ''' Nullable date with no range or length rule.
    ''' </summary>
    Private _birthdate As Nullable(Of DateTime)
    '''<summary>
    ''' Employee birthdate
    ''' </summary>
    <DataMember()>
    Public Overridable Property birthdate() As Nullable(Of DateTime)
        Get
            Return _birthdate
        End Get
        Set(ByVal value As Nullable(Of DateTime))
            Dim modified As Boolean = False
            value = PropertyModify("birthdate", value)

            If value Is Nothing Then
                If _birthdate.HasValue Then
                    modified = True
                End If
            Else
                ' Nullable Equals compares presence and the full DateTime value, including time of
                ' day, so the same date with a different time counts as a change.
                If Not value.Equals(_birthdate) Then
                    modified = True
                End If
            End If


            If modified = True Then
                _birthdate = value
                PropertyHasChanged("birthdate")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Key into C_Branches; 0 becomes Nothing and a nonexistent branch raises
    ''' DatabaseNotFoundException when existence checks apply.
    ''' </summary>
    Private _branchno As Integer?
    '''<summary>
    ''' Employee branchno
    ''' </summary>
    <DataMember()>
    Public Overridable Property branchno() As Integer?
        Get
            Return _branchno
        End Get
        Set(ByVal value As Integer?)
            If (value = 0) Then
                value = Nothing
            End If
            Dim modified As Boolean = False
            value = PropertyModify("branchno", value)

            If value Is Nothing Then
                If _branchno.HasValue Then
                    modified = True
                End If
            Else
                If Not value.Equals(_branchno) Then
                    modified = True
                End If
            End If


            If modified = True Then
                If (_ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And Me.__checkForeignExists)) Then
                    If Not _ddx.Exists(Of C_Branches)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("C_BRANCHES #{0} Does Not Exist In Database [Employees]", value))
                    End If
                End If
                _Branch = Nothing
                _branchno = value
                PropertyHasChanged("branchno")
            End If
        End Set
    End Property

    Private _Branch As C_Branches = Nothing
    <Newtonsoft.Json.JsonIgnore()> <Browsable(True)> <IgnoreDataMember()>
    Public Overridable ReadOnly Property Branch() As C_Branches
        Get
            If (Not _branchno.HasValue) Then
                Return Nothing
            ElseIf (_Branch Is Nothing) Then
                If (__AutoLoad) Then
                    loadBranch()
                Else
                    Throw New Exception("Attempted to access Branch before calling loadBranch [C_BRANCHES]")
                End If
            End If
            Return _Branch
        End Get
    End Property

    Public ReadOnly Property branchno_NiceID() As String
        Get
            If (Me.branchno Is Nothing) Then

                Return Nothing
            Else
                Return Me.branchno.ToString()
            End If
        End Get
    End Property
    Public Function isloadedBranch() As Boolean

        If (_Branch Is Nothing) Then
            Return False
        Else
            Return True
        End If
    End Function
    Public Sub unloadBranch()
        _Branch = Nothing
    End Sub
    Public Sub loadBranch(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx = _ddx
        If (ddx Is Nothing) Then
            If (__AutoLoad) Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadBranch")
            End If
        End If
        If (Not _branchno.HasValue) Then
            _Branch = Nothing
        Else
            ' Refetches the branch when nothing is cached, when reload is set, or when the cached
            ' key no longer matches branchno.
            If (_Branch Is Nothing OrElse reload OrElse _Branch.__primarykey <> _branchno) Then
                If (cached) Then
                    _Branch = ddx.LoadCached(Of C_Branches)(_branchno)
                Else
                    _Branch = ddx.Load(Of C_Branches)(_branchno)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Links a branch object and copies its key into branchno without the existence check the
    ''' branchno setter performs.
    ''' </summary>
    Public Sub setBranch(ByVal ob As C_Branches)
        Dim modified As Boolean
        If (Me.isloadedBranch()) Then
            If (Me.Branch IsNot ob) Then
                modified = True
            Else
                modified = False
            End If
        Else
            modified = True
        End If
        _Branch = ob
        If (ob Is Nothing) Then
            _branchno = Nothing
        ElseIf (_branchno IsNot Nothing AndAlso _branchno = ob.__primarykey) Then
            modified = False
        Else
            _branchno = Convert.ToInt32(ob.__primarykey)
            modified = True
        End If
        If (modified) Then
            Me.PropertyHasChanged("branchno")
        End If
    End Sub

    ''' <summary>
    ''' Key into C_Town, following the same zero-means-none, existence-check and cache-clearing
    ''' rules as the other lookup keys.
    ''' </summary>
    Private _cityno As Integer?
    '''<summary>
    ''' Employee cityno
    ''' </summary>
    <DataMember()>
    Public Overridable Property cityno() As Integer?
        Get
            Return _cityno
        End Get
        Set(ByVal value As Integer?)
            If (value = 0) Then
                value = Nothing
            End If
            Dim modified As Boolean = False
            value = PropertyModify("cityno", value)

            If value Is Nothing Then
                If _cityno.HasValue Then
                    modified = True
                End If
            Else
                If Not value.Equals(_cityno) Then
                    modified = True
                End If
            End If


            If modified = True Then
                If (_ddx IsNot Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And Me.__checkForeignExists)) Then
                    If Not _ddx.Exists(Of C_Town)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("C_TOWN #{0} Does Not Exist In Database [Employees]", value))
                    End If
                End If
                _City = Nothing
                _cityno = value
                PropertyHasChanged("cityno")
            End If
        End Set
    End Property

    Private _City As C_Town = Nothing
    <IgnoreDataMember()> <Browsable(True)> <Newtonsoft.Json.JsonIgnore()>
    Public Overridable ReadOnly Property City() As C_Town
        Get
            If (Not _cityno.HasValue) Then
                Return Nothing
            ElseIf (_City Is Nothing) Then
                If (__AutoLoad) Then
                    ' Passes False for both optional arguments of loadCity explicitly, where the
                    ' other getters rely on the defaults.
                    loadCity(False, False)
                Else
                    Throw New Exception("Attempted to access City before calling loadCity [C_TOWN]")
                End If
            End If
            Return _City
        End Get
    End Property

    Public ReadOnly Property cityno_NiceID() As String
        Get
            If (Me.cityno Is Nothing) Then

                Return Nothing
            Else
                Return Me.cityno.ToString()
            End If
        End Get
    End Property
    ''' <summary>
    ''' True only when a town object is cached, regardless of whether cityno holds a value.
    ''' </summary>
    Public Function isloadedCity() As Boolean

        If (_City Is Nothing) Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Drops the cached town but keeps cityno, so the next City read loads again or throws.
    ''' </summary>
    Public Sub unloadCity()
        _City = Nothing
    End Sub

    ''' <summary>
    ''' Backing fields for the remaining EMPLOYEES columns. Each nullable Integer key is declared
    ''' next to an entity-typed field initialised to Nothing, the same key and cache pairing used
    ''' above.
    ''' </summary>
    Private _comm_per As Decimal
    Private _commissionl2 As Decimal
    Private _commissionl3 As Decimal
    Private _contractworker As Boolean
    Private _countryno As Integer?
    Private _Country As C_Country = Nothing
    Private _datedischarge As Nullable(Of DateTime)
    Private _datehire As Nullable(Of DateTime)
    Private _datelastincrease As Nullable(Of DateTime)
    Private _dayspermonth As Decimal
    Private _deductiontype As String
    Private _departmentno As Integer?
    Private _Department As C_Department = Nothing
    Private _diary As Integer
    Private _directiveno As String
    Private _editdate As Nullable(Of DateTime)
    Private _empcode As String
    Private _firstname As String
    Private _gender As String
    Private _homephone As String
    Private _hourlyrate As Decimal
    Private _hrsperday As Decimal
    Private _idno As String
    Private _initials As String
    Private _irp5certno As Integer
    Private _lastname As String
    Private _leavedays As Decimal
    Private _maritalno As Integer
    Private _medical As Decimal
    Private _medicalfundno As Integer
    Private _mobile As String
    Private _myteam As Integer
    Private _natureno As Integer
    Private _nochildren As Integer
    Private _nota As String
    Private _overholiday As Decimal
    Private _overnormal As Decimal
    Private _oversaturday As Decimal
    Private _oversunday As Decimal
    Private _passportno As String
    Private _passw As String
    Private _payfrequencono As Integer?
    ''' <summary>
    ''' Global-qualified so the type name resolves from the root namespace rather than within
    ''' DD.Employee.
    ''' </summary>
    Private _Payfrequenco As Global.melredor.Employee.Emp_Pay_Frequency = Nothing
    Private _paymethodno As Integer?
    Private _Paymethod As Global.melredor.Employee.Emp_Paymethod = Nothing
    Private _paytaxno As Integer
    Private _pension As Decimal
    Private _photo As Byte()
    Private _postalcode As String
    Private _previousemployer As String
    Private _provinceno As Integer?
    Private _Province As C_Province = Nothing
    Private _provpensfund As Integer
    Private _race As Integer
    Private _revenueoffice As Integer
    Private _salestarget As Decimal
    Private _sdl As Integer
    Private _securitygroupno As Integer?
    Private _Securitygroup As C_Security_Group = Nothing
    Private _serverno As Integer
    Private _suburbno As Integer?
    Private _Suburb As C_Suburb = Nothing
    Private _supervisorno As Integer?
    ''' <summary>
    ''' _supervisorno and _usereditno refer to Employees rows in the melredor.Employee namespace.
    ''' The Global qualification keeps that name from resolving to this DD.Employee class.
    ''' </summary>
    Private _Supervisor As Global.melredor.Employee.Employees = Nothing
    Private _supervisorl2 As Decimal
    Private _supervisorl3 As Decimal
    Private _taxno As String
    Private _titleno As Integer?
    Private _Title As C_Title = Nothing
    Private _uifno As String
    Private _unionmember As Boolean
    Private _unionname As Integer
    Private _unionno As String
    Private _usereditno As Integer?
    Private _Useredit As Global.melredor.Employee.Employees = Nothing
    Private _workholiday As Decimal
    Private _worknormal As Decimal
    Private _worksaturday As Decimal
    Private _worksunday As Decimal
    Private _is_open_atlogin_invoice As Boolean
    Private _is_open_atlogin_invoice_only As Boolean
    Private _customer_conv_aboutno As Integer?
    Private _Customer_Conv_About As Dbconvabout = Nothing
    Private _is_open_atlogin_dashboard As Boolean
    Private _is_open_atlogin_touchinv As Boolean
    Private _is_open_atlogin_touchinv_only As Boolean
    Private _email As String
    Private _designationno As Integer?
    Private _Designation As C_Designation = Nothing
    ''' <summary>
    ''' Generic columns in three of each boolean, date, integer and string kind; on a new object the
    ''' booleans start False, the integers 0, and the dates and strings Nothing.
    ''' </summary>
    Private _custom_bool1 As Boolean
    Private _custom_bool2 As Boolean
    Private _custom_bool3 As Boolean
    Private _custom_date1 As Nullable(Of DateTime)
    Private _custom_date2 As Nullable(Of DateTime)
    Private _custom_date3 As Nullable(Of DateTime)
    Private _custom_int1 As Integer
    Private _custom_int2 As Integer
    Private _custom_int3 As Integer
    Private _custom_str1 As String
    Private _custom_str2 As String
    Private _custom_str3 As String
    Private _warehouseno As Integer?
    Private _Warehouse As Stock_Warehouse = Nothing
    Private _minimumpricelevel As Integer
    Private _is_timeclock As Boolean
    Private _is_fingerprintregistered As Boolean
    ''' <summary>
    ''' Decimal rates for night work split by normal, Saturday, Sunday and holiday, mirroring the
    ''' work and over groups above; all start at 0.
    ''' </summary>
    Private _pay_night_holiday As Decimal
    Private _pay_night_normal As Decimal
    Private _pay_night_saturday As Decimal
    Private _pay_night_sunday As Decimal
    Private _web_passwordhash As String
    Private _web_authenticatorkey As String
    Private _web_recoverykeys As String
    Private _web_twofactorenabled As Boolean
    Private _is_autologout As Boolean
#End Region

End Class 'Employees
End Namespace
