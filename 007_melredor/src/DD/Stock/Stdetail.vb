' Maps one row of the STDETAIL table onto a serialisable object derived from DDbase, with one
' property per column and a lazily loaded object for each of twelve foreign-key columns. Property
' setters clamp decimals, truncate strings, turn a zero key into Nothing and can check through the
' _ddx context that a referenced row exists. They call PropertyHasChanged only when the stored
' value really changes. Each foreign key pairs an id field with a cached object: the id setter
' clears the cache, the navigation getter fills it through the matching load method, and the set
' method writes both together. _FromDictionary, _ToDictionary and _FromSQLReader move data in bulk
' under SQL column names and work on the private fields directly, so they skip setters, validation
' and change notification.
Namespace DD.Stock

''' <summary>
''' This class is used to Manage The DB Table STDETAIL - and as each table has a unique Class this class handles all transaction for
''' records in STDETAIL
''' </summary>
<Serializable()>
<System.Runtime.Serialization.DataContractAttribute()>
Public Class Stdetail
    Inherits DDbase

    ''' <summary>
    ''' Returns the base-class table name as a constant. IgnoreDataMember keeps it out of
    ''' data-contract serialisation, so only column properties travel.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __table As String
        Get
            Return "STDETAIL"
        End Get
    End Property
    ''' <summary>
    ''' Generic key accessor seen by the base class. Reading boxes detailno. Writing runs CInt and
    ''' then the detailno setter, so PropertyModify and change notification still apply. CInt turns
    ''' a boxed Nothing into 0 and a numeric string such as "12" into 12.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides Property __primarykey As Object
        Get
            Return detailno
        End Get
        Set(value As Object)
            detailno = CInt(value)
        End Set
    End Property
    ''' <summary>
    ''' Key column name as a literal. The same text is repeated in the dictionary and reader methods
    ''' as separate strings, so renaming the column means changing each of them.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "detailno"
        End Get
    End Property
    ''' <summary>
    ''' Display form of the key. detailno is a plain Integer, so an object whose key was never set
    ''' yields "0" rather than Nothing.
    ''' </summary>
    Public ReadOnly Property detailno_NiceID() As String
        Get
            Return detailno.ToString()
        End Get
    End Property
    ''' <summary>
    ''' DB Field: detailno -  (PK)
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property detailno() As Integer
        Get
            Return _detailno
        End Get
        Set(ByVal value As Integer)
            ' Shared setter pattern: PropertyModify may replace the incoming value, and only the
            ' value it returns is compared with the field. Assigning the current key again, say 15
            ' over 15, stores nothing and raises no PropertyHasChanged.
            Dim otemp As Boolean = False
            value = PropertyModify("detailno", value)
            If _detailno <> value Then otemp = True
            If otemp = True Then
                _detailno = value
                PropertyHasChanged("detailno")
            End If
        End Set
    End Property
    Private _detailno As Integer


    ''' <summary>
    ''' DB Field: auditno
    ''' </summary>
    ''' <value> Nullable(Of Integer)</value>
    '''<exception cref="DatabaseNotFoundException"> When set works out if there is a matching entry in the C_AUDIT_TRAIL with primary key = auditno</exception>
    ''' <returns>Nullable(Of Integer)</returns>
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property auditno() As Nullable(Of Integer)
        Get
            Return _auditno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' A key of 0 means no reference: assigning 0 stores Nothing, so this setter can never
            ' put 0 in the column. The mapping runs before PropertyModify, which therefore sees
            ' Nothing rather than 0.
            If value = 0 Then value = Nothing
            Dim otemp As Boolean = False
            value = PropertyModify("auditno", value)
            ' Nothing is handled first because both sides may be empty. Nullable.Equals then
            ' compares the underlying values: 7 over empty and 7 over 9 count as changes, 7 over 7
            ' does not.
            If value Is Nothing Then
                If _auditno IsNot Nothing Then otemp = True
            ElseIf Not value.Equals(_auditno) Then
                otemp = True
            End If
            If otemp = True Then
                If _ddx IsNot Nothing Then 'if part of lazy dataloader then we can validate it, if not trust it
                    ' The lookup runs only when a context is attached, the context isn't loading
                    ' and __checkForeignExists is set. The throw comes before any field is
                    ' written, so a rejected key leaves _auditno and the cached Audit exactly as
                    ' they were.
                    If value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Common.C_Audit_Trail)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("C_AUDIT_TRAIL #{0} Does Not Exist In Database [Stdetail]", value))
                    End If
                End If
                ' The cached object belonged to the old key. Clearing it before the new key is
                ' stored makes the next Audit read fetch the row for the new key.
                _Audit = Nothing
                _auditno = value
                PropertyHasChanged("auditno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Using an internal variable store the current foreign object Audit - and upon request load the C_AUDIT_TRAIL when auditno is set
    ''' </summary>
    ''' <remarks>Once you have called loadAudit and the record is loaded then the object is cached so repeated calls will 
    ''' return instantly from the cache. To override the caching used the form loadAudit(reload:=True) to force a reload from the 
    ''' database</remarks>
    <Newtonsoft.Json.JsonIgnore()>
    <System.Runtime.Serialization.IgnoreDataMember()>
    <System.ComponentModel.Browsable(True)>
    Public Overridable ReadOnly Property Audit() As melredor.Common.C_Audit_Trail
        Get

            ' An empty key returns Nothing without touching the context, even when __AutoLoad is
            ' off.
            If Not _auditno.HasValue Then
                Return Nothing
            End If
            ' With nothing cached, __AutoLoad chooses between loading and throwing. If __AutoLoad
            ' is on but no _ddx is attached, loadAudit returns early and this getter yields
            ' Nothing although auditno holds a value. A load happens only when the cache is empty,
            ' so an object still cached after a direct field write is returned as it stands.
            If _Audit Is Nothing Then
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
    ''' Returns Nothing for an empty key and the digits otherwise, e.g. 42 gives "42", so callers
    ''' can test for Nothing instead of parsing.
    ''' </summary>
    Public ReadOnly Property auditno_NiceID() As String
        Get
            If Not Me.auditno.HasValue Then Return Nothing
            Return Me.auditno.ToString
        End Get
    End Property
    ''' <summary>
    ''' Reports only whether some object is cached, not whether it matches auditno. setAudit uses it
    ''' to decide whether the new object can be compared by reference with the old one.
    ''' </summary>
    Public Function isloadedAudit() As Boolean
        If _Audit Is Nothing Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Drops the cached object but keeps auditno. The next Audit read loads again, or throws when
    ''' __AutoLoad is off.
    ''' </summary>
    Public Sub unloadAudit()
        _Audit = Nothing
    End Sub
    ''' <summary>
    ''' Fills _Audit for the current auditno. Without a context, __AutoLoad turns this into a no-op;
    ''' otherwise it throws. An empty key clears the cache.
    ''' </summary>
    Public Sub loadAudit(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        ' The context is read once into a local, so every later step in the method uses the same
        ' instance.
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadAudit")
            End If
        End If
        If Not _auditno.HasValue Then

            _Audit = Nothing
        ElseIf _Audit Is Nothing OrElse reload OrElse CType(_Audit, melredor.DD.Common.C_Audit_Trail).__primarykey <> _auditno Then
            ' cached picks the context's LoadCached path instead of Load. Either result replaces
            ' _Audit, including a Nothing result.
            If cached Then
                _Audit = ddx.LoadCached(Of melredor.Common.C_Audit_Trail)(_auditno)
            Else
                _Audit = ddx.Load(Of melredor.Common.C_Audit_Trail)(_auditno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Assigns the related object and its key together. It writes the fields directly, so
    ''' PropertyModify and the existence check in the auditno setter don't run.
    ''' </summary>
    Public Sub setAudit(ByVal ob As melredor.Common.C_Audit_Trail)
        Dim _setfk As Boolean
        ' The flag starts False only when the very same instance is already cached. The key
        ' comparison below then decides: ob with key 7 while auditno is 7 gives no notification,
        ' and key 7 while auditno is 5 or empty stores 7 and notifies.
        If isloadedAudit() Then
            If Me.Audit IsNot ob Then
                _setfk = True
            Else
                _setfk = False
            End If
        Else
            _setfk = True 'not loaded so we want to set 
        End If
        _Audit = ob
        ' Passing Nothing empties the key, and the flag set above is always True on this path, so
        ' PropertyHasChanged("auditno") fires even if the key was already empty.
        If ob Is Nothing Then
            _auditno = Nothing
        ElseIf _auditno.HasValue AndAlso _auditno = CType(ob, melredor.DD.Common.C_Audit_Trail).__primarykey Then
            _setfk = False
        Else
            ' Convert.ToInt32 turns the boxed key into the integer field. The object is cached as
            ' given and isn't re-read from the database.
            _auditno = Convert.ToInt32(CType(ob, melredor.DD.Common.C_Audit_Trail).__primarykey)
            _setfk = True
        End If
        If _setfk Then
            PropertyHasChanged("auditno")
        End If
    End Sub
    ''' <summary>
    ''' Stored key for C_AUDIT_TRAIL. Nothing means no reference, and the auditno setter never
    ''' stores 0 here.
    ''' </summary>
    Private _auditno As Nullable(Of Integer)
    ''' <summary>
    ''' Cache for the related row. loadAudit and setAudit fill it; the auditno setter and
    ''' unloadAudit clear it.
    ''' </summary>
    Private _Audit As melredor.Common.C_Audit_Trail = Nothing


    ''' <summary>
    ''' DB Field: branchno
    ''' </summary>
    ''' <value> Nullable(Of Integer)</value>
    '''<exception cref="DatabaseNotFoundException"> When set works out if there is a matching entry in the C_BRANCHES with primary key = branchno</exception>
    ''' <returns>Nullable(Of Integer)</returns>
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property branchno() As Nullable(Of Integer)
        Get
            Return _branchno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' Same zero rule as auditno: assigning 0 leaves the record with no branch.
            If value = 0 Then value = Nothing
            Dim otemp As Boolean = False
            value = PropertyModify("branchno", value)
            ' Empty over empty is no change; 4 over empty or 6 over 4 is a change and goes on to
            ' validation.
            If value Is Nothing Then
                If _branchno IsNot Nothing Then otemp = True
            ElseIf Not value.Equals(_branchno) Then
                otemp = True
            End If
            If otemp = True Then
                If _ddx IsNot Nothing Then 'if part of lazy dataloader then we can validate it, if not trust it
                    ' The C_BRANCHES lookup is skipped while the context is loading or when
                    ' __checkForeignExists is off, so keys assigned then are stored unchecked.
                    If value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Common.C_Branches)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("C_BRANCHES #{0} Does Not Exist In Database [Stdetail]", value))
                    End If
                End If
                ' Clearing _Branch before the new key is stored stops the cache answering for the
                ' previous branch.
                _Branch = Nothing
                _branchno = value
                PropertyHasChanged("branchno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Using an internal variable store the current foreign object Branch - and upon request load the C_BRANCHES when branchno is set
    ''' </summary>
    ''' <remarks>Once you have called loadBranch and the record is loaded then the object is cached so repeated calls will 
    ''' return instantly from the cache. To override the caching used the form loadBranch(reload:=True) to force a reload from the 
    ''' database</remarks>
    <Newtonsoft.Json.JsonIgnore()>
    <System.Runtime.Serialization.IgnoreDataMember()>
    <System.ComponentModel.Browsable(True)>
    Public Overridable ReadOnly Property Branch() As melredor.Common.C_Branches
        Get

            ' No branch key means no lookup and a Nothing result.
            If Not _branchno.HasValue Then
                Return Nothing
            End If
            ' On first access this loads only when __AutoLoad is on. Otherwise loadBranch must
            ' have been called beforehand, or the getter throws.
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
    ''' Nothing when no branch is set, otherwise the key as text, e.g. "3".
    ''' </summary>
    Public ReadOnly Property branchno_NiceID() As String
        Get
            If Not Me.branchno.HasValue Then Return Nothing
            Return Me.branchno.ToString
        End Get
    End Property
    ''' <summary>
    ''' True whenever any branch object is cached, even one whose key no longer matches branchno.
    ''' </summary>
    Public Function isloadedBranch() As Boolean
        If _Branch Is Nothing Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' The next Branch access goes back to the context for the row.
    ''' </summary>
    Public Sub unloadBranch()
        _Branch = Nothing
    End Sub
    ''' <summary>
    ''' Same sequence as loadAudit: missing context, then empty key, then reload or key mismatch
    ''' decide whether the context is queried.
    ''' </summary>
    Public Sub loadBranch(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadBranch")
            End If
        End If
        If Not _branchno.HasValue Then

            _Branch = Nothing
        ElseIf _Branch Is Nothing OrElse reload OrElse CType(_Branch, melredor.DD.Common.C_Branches).__primarykey <> _branchno Then
            If cached Then
                _Branch = ddx.LoadCached(Of melredor.Common.C_Branches)(_branchno)
            Else
                _Branch = ddx.Load(Of melredor.Common.C_Branches)(_branchno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the branch object and branchno together without PropertyModify or the C_BRANCHES
    ''' existence check.
    ''' </summary>
    Public Sub setBranch(ByVal ob As melredor.Common.C_Branches)
        Dim _setfk As Boolean
        ' Reference comparison: re-passing the instance already cached clears the flag, but the
        ' key test below still has the final say.
        If isloadedBranch() Then
            If Me.Branch IsNot ob Then
                _setfk = True
            Else
                _setfk = False
            End If
        Else
            _setfk = True 'not loaded so we want to set 
        End If
        _Branch = ob
        If ob Is Nothing Then
            _branchno = Nothing
        ElseIf _branchno.HasValue AndAlso _branchno = CType(ob, melredor.DD.Common.C_Branches).__primarykey Then
            _setfk = False
        Else
            ' Any other object moves branchno to its key and raises
            ' PropertyHasChanged("branchno").
            _branchno = Convert.ToInt32(CType(ob, melredor.DD.Common.C_Branches).__primarykey)
            _setfk = True
        End If
        If _setfk Then
            PropertyHasChanged("branchno")
        End If
    End Sub
    ''' <summary>
    ''' Branch key; Nothing means no branch.
    ''' </summary>
    Private _branchno As Nullable(Of Integer)
    ''' <summary>
    ''' Branch cache, reset whenever branchno changes through its setter.
    ''' </summary>
    Private _Branch As melredor.Common.C_Branches = Nothing

    ''' <summary>
    ''' DB Field: costprice
    ''' Field description: The final Cost price of item INCLUDING warehouse image
    ''' </summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property costprice() As Decimal
        Get
            Return _costprice
        End Get
        Set(ByVal value As Decimal)
            Dim otemp As Boolean = False
            ' Outside loading, an amount beyond the bounds MaxValuePrecisionScale and
            ' MinValuePrecisionScale give for precision 18, scale 4 is pulled to the nearer bound
            ' before PropertyModify sees it. On an object with no context, an oversized cost comes
            ' back from the getter as exactly the upper bound. While the context is loading the
            ' value is kept as supplied.
            If value > MaxValuePrecisionScale(18, 4) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(18, 4)
            If value < MinValuePrecisionScale(18, 4) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(18, 4)
            value = PropertyModify("costprice", value)
            ' Decimal equality ignores scale: 12.5 and 12.50 compare equal, so rewriting the same
            ' cost with more decimals raises no notification and keeps the old representation.
            If _costprice <> value Then otemp = True
            If otemp = True Then
                _costprice = value
                PropertyHasChanged("costprice")
            End If
        End Set
    End Property
    Private _costprice As Decimal

    ''' <summary>
    ''' DB Field: credit
    ''' </summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property credit() As Decimal
        Get
            Return _credit
        End Get
        Set(ByVal value As Decimal)
            Dim otemp As Boolean = False
            ' Same 18,4 clamping as costprice, skipped only while an attached context is loading.
            If value > MaxValuePrecisionScale(18, 4) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(18, 4)
            If value < MinValuePrecisionScale(18, 4) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(18, 4)
            value = PropertyModify("credit", value)
            ' Only a numeric difference after clamping and PropertyModify counts as a change.
            If _credit <> value Then otemp = True
            If otemp = True Then
                _credit = value
                PropertyHasChanged("credit")
            End If
        End Set
    End Property
    Private _credit As Decimal

    ''' <summary>
    ''' DB Field: dbcrno
    ''' Field description: This field is to separate the invoices from 'credits' note_ the no - tax element is note_ included in the stock tran
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property dbcrno() As Integer
        Get
            Return _dbcrno
        End Get
        Set(ByVal value As Integer)
            ' Plain integer field with no range or existence rules; only PropertyModify can alter
            ' the value before comparison.
            Dim otemp As Boolean = False
            value = PropertyModify("dbcrno", value)
            If _dbcrno <> value Then otemp = True
            If otemp = True Then
                _dbcrno = value
                PropertyHasChanged("dbcrno")
            End If
        End Set
    End Property
    Private _dbcrno As Integer

    ''' <summary>
    ''' DB Field: debit
    ''' Field description: whether CR or DB should be considered as 'positive'??
    ''' </summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property debit() As Decimal
        Get
            Return _debit
        End Get
        Set(ByVal value As Decimal)
            Dim otemp As Boolean = False
            ' debit uses the same 18,4 bounds and loading exception as credit.
            If value > MaxValuePrecisionScale(18, 4) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(18, 4)
            If value < MinValuePrecisionScale(18, 4) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(18, 4)
            value = PropertyModify("debit", value)
            ' A change is flagged only when the final amount differs from the stored one.
            If _debit <> value Then otemp = True
            If otemp = True Then
                _debit = value
                PropertyHasChanged("debit")
            End If
        End Set
    End Property
    Private _debit As Decimal

    ''' <summary>
    ''' DB Field: description
    ''' Field description: the order or job no or gl account
    ''' </summary>
    ''' <value>String (max length 150)</value>
    ''' <returns>String</returns>
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property description() As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            Dim otemp As Boolean = False
            ' Strings over 150 characters are cut to their first 150 before PropertyModify. A cut
            ' always flags a change, so assigning a 160-character string whose first 150
            ' characters equal the stored text still raises PropertyHasChanged.
            If value IsNot Nothing AndAlso value.Length > 150 Then
                value = value.Substring(0, 150)
                otemp = True
            End If
            value = PropertyModify("description", value)
            ' String.Equals compares ordinally and case-sensitively, so "ABC" over "abc" counts as
            ' a change. A null on either side is handled before Equals is called.
            If value Is Nothing Then
                If _description IsNot Nothing Then otemp = True
            ElseIf Not value.Equals(_description) Then
                otemp = True
            End If
            If otemp = True Then
                _description = value
                PropertyHasChanged("description")
            End If
        End Set
    End Property
    Private _description As String

    ''' <summary>
    ''' DB Field: docrefno
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property docrefno() As Integer
        Get
            Return _docrefno
        End Get
        Set(ByVal value As Integer)
            ' docrefno has no range or existence check; any Integer, including 0, is stored.
            Dim otemp As Boolean = False
            value = PropertyModify("docrefno", value)
            If _docrefno <> value Then otemp = True
            If otemp = True Then
                _docrefno = value
                PropertyHasChanged("docrefno")
            End If
        End Set
    End Property
    Private _docrefno As Integer

    ''' <summary>
    ''' DB Field: editdate
    ''' Field description: dateedited
    ''' </summary>
    ''' <value> Nullable(Of DateTime)</value>
    ''' <returns>Nullable(Of DateTime)</returns>
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property editdate() As Nullable(Of DateTime)
        Get
            Return _editdate
        End Get
        Set(ByVal value As Nullable(Of DateTime))
            Dim otemp As Boolean = False
            value = PropertyModify("editdate", value)
            ' Nullable DateTime comparison: two values differing only by a millisecond count as a
            ' change. Nothing over Nothing does not.
            If value Is Nothing Then
                If _editdate IsNot Nothing Then otemp = True
            ElseIf Not value.Equals(_editdate) Then
                otemp = True
            End If
            If otemp = True Then
                _editdate = value
                PropertyHasChanged("editdate")
            End If
        End Set
    End Property
    Private _editdate As Nullable(Of DateTime)

    ''' <summary>
    ''' DB Field: exported
    ''' Field description: To be export to quickbooks
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property exported() As Boolean
        Get
            Return _exported
        End Get
        Set(ByVal value As Boolean)
            ' Booleans compare by value, so assigning False to a False field is a no-op.
            Dim otemp As Boolean = False
            value = PropertyModify("exported", value)
            If _exported <> value Then otemp = True
            If otemp = True Then
                _exported = value
                PropertyHasChanged("exported")
            End If
        End Set
    End Property
    Private _exported As Boolean

    ''' <summary>
    ''' DB Field: module_ - SQL Name: module
    ''' Field description: function currently 'hard coded' in transactions
    ''' </summary>
    ''' <value>String (max length 255)</value>
    ''' <returns>String</returns>
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property [module_]() As String
        Get
            Return _module_
        End Get
        Set(ByVal value As String)
            Dim otemp As Boolean = False
            ' Limit of 255 characters. A truncated value is always treated as changed, even if it
            ' ends up equal to the stored text.
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                otemp = True
            End If
            ' The change-tracking name here is "module_", while the dictionary and reader methods
            ' use the SQL column name "module".
            value = PropertyModify("module_", value)
            If value Is Nothing Then
                If _module_ IsNot Nothing Then otemp = True
            ElseIf Not value.Equals(_module_) Then
                otemp = True
            End If
            If otemp = True Then
                _module_ = value
                PropertyHasChanged("module_")
            End If
        End Set
    End Property
    Private _module_ As String

    ''' <summary>
    ''' DB Field: nota
    ''' Field description: the source transaction code (so you can tell an invoice difference from receipt? etc)
    ''' </summary>
    ''' <value>String (max length 255)</value>
    ''' <returns>String</returns>
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property nota() As String
        Get
            Return _nota
        End Get
        Set(ByVal value As String)
            Dim otemp As Boolean = False
            ' Same 255-character cut and change rule as module_.
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                otemp = True
            End If
            value = PropertyModify("nota", value)
            ' After PropertyModify, ordinal comparison decides the change; an empty string over
            ' Nothing counts as a change.
            If value Is Nothing Then
                If _nota IsNot Nothing Then otemp = True
            ElseIf Not value.Equals(_nota) Then
                otemp = True
            End If
            If otemp = True Then
                _nota = value
                PropertyHasChanged("nota")
            End If
        End Set
    End Property
    Private _nota As String

    ''' <summary>
    ''' DB Field: origsellingprice
    ''' Field description: used when there is a standard fee/profit margin
    ''' </summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property origsellingprice() As Decimal
        Get
            Return _origsellingprice
        End Get
        Set(ByVal value As Decimal)
            Dim otemp As Boolean = False
            ' This price uses the 12,2 bounds, not the 18,4 bounds of costprice, so a value that
            ' passes costprice unchanged can be clamped here.
            If value > MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(12, 2)
            If value < MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(12, 2)
            value = PropertyModify("origsellingprice", value)
            ' Equality after clamping, so assigning any amount above the bound twice raises at
            ' most one notification.
            If _origsellingprice <> value Then otemp = True
            If otemp = True Then
                _origsellingprice = value
                PropertyHasChanged("origsellingprice")
            End If
        End Set
    End Property
    Private _origsellingprice As Decimal

    ''' <summary>
    ''' DB Field: qty
    ''' Field description: in unit
    ''' </summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property qty() As Decimal
        Get
            Return _qty
        End Get
        Set(ByVal value As Decimal)
            Dim otemp As Boolean = False
            ' Quantity uses the 18,4 bounds; negative quantities pass as long as they stay above
            ' the lower bound.
            If value > MaxValuePrecisionScale(18, 4) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(18, 4)
            If value < MinValuePrecisionScale(18, 4) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(18, 4)
            value = PropertyModify("qty", value)
            ' Notification follows the same numeric comparison as the other decimal columns.
            If _qty <> value Then otemp = True
            If otemp = True Then
                _qty = value
                PropertyHasChanged("qty")
            End If
        End Set
    End Property
    Private _qty As Decimal

    ''' <summary>
    ''' DB Field: reference
    ''' Field description: typically transact no or invoice no
    ''' </summary>
    ''' <value>String (max length 40)</value>
    ''' <returns>String</returns>
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property reference() As String
        Get
            Return _reference
        End Get
        Set(ByVal value As String)
            Dim otemp As Boolean = False
            ' reference is the shortest text column: anything past 40 characters is dropped. A
            ' 45-character reference keeps its first 40 and always notifies.
            If value IsNot Nothing AndAlso value.Length > 40 Then
                value = value.Substring(0, 40)
                otemp = True
            End If
            value = PropertyModify("reference", value)
            ' After truncation and PropertyModify, Nothing and ordinal equality decide the change.
            If value Is Nothing Then
                If _reference IsNot Nothing Then otemp = True
            ElseIf Not value.Equals(_reference) Then
                otemp = True
            End If
            If otemp = True Then
                _reference = value
                PropertyHasChanged("reference")
            End If
        End Set
    End Property
    Private _reference As String

    ''' <summary>
    ''' DB Field: repno
    ''' </summary>
    ''' <value> Nullable(Of Integer)</value>
    '''<exception cref="DatabaseNotFoundException"> When set works out if there is a matching entry in the EMPLOYEES with primary key = repno</exception>
    ''' <returns>Nullable(Of Integer)</returns>
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property repno() As Nullable(Of Integer)
        Get
            Return _repno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' An employee key of 0 is stored as no employee.
            If value = 0 Then value = Nothing
            Dim otemp As Boolean = False
            value = PropertyModify("repno", value)
            ' Empty over empty is no change; 12 over 9 is a change and may be validated.
            If value Is Nothing Then
                If _repno IsNot Nothing Then otemp = True
            ElseIf Not value.Equals(_repno) Then
                otemp = True
            End If
            If otemp = True Then
                If _ddx IsNot Nothing Then 'if part of lazy dataloader then we can validate it, if not trust it
                    ' repno and usereditno both point at EMPLOYEES and are checked the same way,
                    ' only when a context is attached, not loading, and __checkForeignExists is
                    ' on.
                    If value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Employee.Employees)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Stdetail]", value))
                    End If
                End If
                ' Dropping _Rep here is what lets the Rep getter fetch the new employee rather
                ' than return the previous one.
                _Rep = Nothing
                _repno = value
                PropertyHasChanged("repno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Using an internal variable store the current foreign object Rep - and upon request load the EMPLOYEES when repno is set
    ''' </summary>
    ''' <remarks>Once you have called loadRep and the record is loaded then the object is cached so repeated calls will 
    ''' return instantly from the cache. To override the caching used the form loadRep(reload:=True) to force a reload from the 
    ''' database</remarks>
    <System.Runtime.Serialization.IgnoreDataMember()>
    <Newtonsoft.Json.JsonIgnore()>
    <System.ComponentModel.Browsable(True)>
    Public Overridable ReadOnly Property Rep() As melredor.Employee.Employees
        Get

            ' With no employee key the getter returns Nothing without consulting the context.
            If Not _repno.HasValue Then
                Return Nothing
            End If
            ' The first access either loads through loadRep (with __AutoLoad) or throws, so code
            ' running with __AutoLoad off must call loadRep first.
            If _Rep Is Nothing Then
                If __AutoLoad Then
                    loadRep(False, False)
                Else
                    Throw New Exception("Attempted to access Rep before calling loadRep [EMPLOYEES]")
                End If
            End If
            Return _Rep
        End Get
    End Property
    ''' <summary>
    ''' Nothing for an empty key, else digits such as "12".
    ''' </summary>
    Public ReadOnly Property repno_NiceID() As String
        Get
            If Not Me.repno.HasValue Then Return Nothing
            Return Me.repno.ToString
        End Get
    End Property
    ''' <summary>
    ''' True for any cached employee, even one whose key no longer matches repno.
    ''' </summary>
    Public Function isloadedRep() As Boolean
        If _Rep Is Nothing Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Only the cached object goes; repno is untouched.
    ''' </summary>
    Public Sub unloadRep()
        _Rep = Nothing
    End Sub
    ''' <summary>
    ''' Loads EMPLOYEES for repno following the same order of checks as loadAudit.
    ''' </summary>
    Public Sub loadRep(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadRep")
            End If
        End If
        If Not _repno.HasValue Then

            _Rep = Nothing
        ElseIf _Rep Is Nothing OrElse reload OrElse CType(_Rep, melredor.DD.Employee.Employees).__primarykey <> _repno Then
            If cached Then
                _Rep = ddx.LoadCached(Of melredor.Employee.Employees)(_repno)
            Else
                _Rep = ddx.Load(Of melredor.Employee.Employees)(_repno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Links an employee object and copies its key into repno without the EMPLOYEES existence
    ''' check.
    ''' </summary>
    Public Sub setRep(ByVal ob As melredor.Employee.Employees)
        Dim _setfk As Boolean
        ' If the instance passed is already cached, the flag starts False, but it may still be set
        ' again below when repno itself has to change.
        If isloadedRep() Then
            If Me.Rep IsNot ob Then
                _setfk = True
            Else
                _setfk = False
            End If
        Else
            _setfk = True 'not loaded so we want to set 
        End If
        _Rep = ob
        If ob Is Nothing Then
            _repno = Nothing
        ElseIf _repno.HasValue AndAlso _repno = CType(ob, melredor.DD.Employee.Employees).__primarykey Then
            _setfk = False
        Else
            ' Otherwise repno takes the object's key and PropertyHasChanged("repno") is raised.
            _repno = Convert.ToInt32(CType(ob, melredor.DD.Employee.Employees).__primarykey)
            _setfk = True
        End If
        If _setfk Then
            PropertyHasChanged("repno")
        End If
    End Sub
    ''' <summary>
    ''' Employee key; independent of usereditno although both refer to EMPLOYEES.
    ''' </summary>
    Private _repno As Nullable(Of Integer)
    ''' <summary>
    ''' Cached employee for repno.
    ''' </summary>
    Private _Rep As melredor.Employee.Employees = Nothing

    ''' <summary>
    ''' DB Field: serverno
    ''' Field description: To sync with other databases
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property serverno() As Integer
        Get
            Return _serverno
        End Get
        Set(ByVal value As Integer)
            ' serverno has no range or existence rules; only a changed value notifies.
            Dim otemp As Boolean = False
            value = PropertyModify("serverno", value)
            If _serverno <> value Then otemp = True
            If otemp = True Then
                _serverno = value
                PropertyHasChanged("serverno")
            End If
        End Set
    End Property
    Private _serverno As Integer

    ''' <summary>
    ''' DB Field: stdate
    ''' </summary>
    ''' <value> Nullable(Of DateTime)</value>
    ''' <returns>Nullable(Of DateTime)</returns>
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property stdate() As Nullable(Of DateTime)
        Get
            Return _stdate
        End Get
        Set(ByVal value As Nullable(Of DateTime))
            Dim otemp As Boolean = False
            value = PropertyModify("stdate", value)
            ' Same Nullable DateTime handling as editdate: clearing a set date notifies, clearing
            ' an empty one doesn't.
            If value Is Nothing Then
                If _stdate IsNot Nothing Then otemp = True
            ElseIf Not value.Equals(_stdate) Then
                otemp = True
            End If
            If otemp = True Then
                _stdate = value
                PropertyHasChanged("stdate")
            End If
        End Set
    End Property
    Private _stdate As Nullable(Of DateTime)

    ''' <summary>
    ''' DB Field: stockno
    ''' </summary>
    ''' <value> Nullable(Of Integer)</value>
    '''<exception cref="DatabaseNotFoundException"> When set works out if there is a matching entry in the STMASTER with primary key = stockno</exception>
    ''' <returns>Nullable(Of Integer)</returns>
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property stockno() As Nullable(Of Integer)
        Get
            Return _stockno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' Stock key 0 becomes Nothing, so a record can't reference STMASTER row 0 through this
            ' setter.
            If value = 0 Then value = Nothing
            Dim otemp As Boolean = False
            value = PropertyModify("stockno", value)
            ' A change from empty to 25 or from 25 to 26 proceeds to validation; 25 over 25 stops
            ' here.
            If value Is Nothing Then
                If _stockno IsNot Nothing Then otemp = True
            ElseIf Not value.Equals(_stockno) Then
                otemp = True
            End If
            If otemp = True Then
                If _ddx IsNot Nothing Then 'if part of lazy dataloader then we can validate it, if not trust it
                    ' The STMASTER lookup is skipped while loading, so keys set during a bulk load
                    ' are trusted.
                    If value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Stock.Stmaster)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("STMASTER #{0} Does Not Exist In Database [Stdetail]", value))
                    End If
                End If
                ' The old stock object is dropped before the key changes, so Stock reloads for the
                ' new key.
                _Stock = Nothing
                _stockno = value
                PropertyHasChanged("stockno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Using an internal variable store the current foreign object Stock - and upon request load the STMASTER when stockno is set
    ''' </summary>
    ''' <remarks>Once you have called loadStock and the record is loaded then the object is cached so repeated calls will 
    ''' return instantly from the cache. To override the caching used the form loadStock(reload:=True) to force a reload from the 
    ''' database</remarks>
    <System.Runtime.Serialization.IgnoreDataMember()>
    <Newtonsoft.Json.JsonIgnore()>
    <System.ComponentModel.Browsable(True)>
    Public Overridable ReadOnly Property Stock() As melredor.Stock.Stmaster
        Get

            ' No stock key, no lookup: Nothing is returned.
            If Not _stockno.HasValue Then
                Return Nothing
            End If
            ' Loading happens only when nothing is cached; with __AutoLoad off the caller must
            ' have called loadStock.
            If _Stock Is Nothing Then
                If __AutoLoad Then
                    loadStock(False, False)
                Else
                    Throw New Exception("Attempted to access Stock before calling loadStock [STMASTER]")
                End If
            End If
            Return _Stock
        End Get
    End Property
    ''' <summary>
    ''' Nothing or the key's digits.
    ''' </summary>
    Public ReadOnly Property stockno_NiceID() As String
        Get
            If Not Me.stockno.HasValue Then Return Nothing
            Return Me.stockno.ToString
        End Get
    End Property
    ''' <summary>
    ''' True for any cached STMASTER object.
    ''' </summary>
    Public Function isloadedStock() As Boolean
        If _Stock Is Nothing Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Keeps stockno and forgets the object.
    ''' </summary>
    Public Sub unloadStock()
        _Stock = Nothing
    End Sub
    ''' <summary>
    ''' Same four-stage decision as loadAudit, for STMASTER.
    ''' </summary>
    Public Sub loadStock(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadStock")
            End If
        End If
        If Not _stockno.HasValue Then

            _Stock = Nothing
        ElseIf _Stock Is Nothing OrElse reload OrElse CType(_Stock, Stmaster).__primarykey <> _stockno Then
            If cached Then
                _Stock = ddx.LoadCached(Of melredor.Stock.Stmaster)(_stockno)
            Else
                _Stock = ddx.Load(Of melredor.Stock.Stmaster)(_stockno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the stock object and stockno together, bypassing PropertyModify and the STMASTER check.
    ''' </summary>
    Public Sub setStock(ByVal ob As melredor.Stock.Stmaster)
        Dim _setfk As Boolean
        ' The reference test only matters when the same instance is passed again; a key change
        ' below re-enables the flag.
        If isloadedStock() Then
            If Me.Stock IsNot ob Then
                _setfk = True
            Else
                _setfk = False
            End If
        Else
            _setfk = True 'not loaded so we want to set 
        End If
        _Stock = ob
        If ob Is Nothing Then
            _stockno = Nothing
        ElseIf _stockno.HasValue AndAlso _stockno = CType(ob, Stmaster).__primarykey Then
            _setfk = False
        Else
            ' New key stored from the object and PropertyHasChanged("stockno") raised.
            _stockno = Convert.ToInt32(CType(ob, Stmaster).__primarykey)
            _setfk = True
        End If
        If _setfk Then
            PropertyHasChanged("stockno")
        End If
    End Sub
    ''' <summary>
    ''' Stock key; Nothing means no item.
    ''' </summary>
    Private _stockno As Nullable(Of Integer)
    ''' <summary>
    ''' Cached stock item for stockno.
    ''' </summary>
    Private _Stock As melredor.Stock.Stmaster = Nothing

    ''' <summary>
    ''' DB Field: suppinvno
    ''' Field description: Supplier Invoice No
    ''' </summary>
    ''' <value>String (max length 255)</value>
    ''' <returns>String</returns>
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property suppinvno() As String
        Get
            Return _suppinvno
        End Get
        Set(ByVal value As String)
            Dim otemp As Boolean = False
            ' Supplier invoice text is limited to 255 characters and always notifies when cut.
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                otemp = True
            End If
            value = PropertyModify("suppinvno", value)
            ' Ordinal comparison after PropertyModify decides whether PropertyHasChanged runs.
            If value Is Nothing Then
                If _suppinvno IsNot Nothing Then otemp = True
            ElseIf Not value.Equals(_suppinvno) Then
                otemp = True
            End If
            If otemp = True Then
                _suppinvno = value
                PropertyHasChanged("suppinvno")
            End If
        End Set
    End Property
    Private _suppinvno As String

    ''' <summary>
    ''' DB Field: supplierno
    ''' </summary>
    ''' <value> Nullable(Of Integer)</value>
    '''<exception cref="DatabaseNotFoundException"> When set works out if there is a matching entry in the CRMASTER with primary key = supplierno</exception>
    ''' <returns>Nullable(Of Integer)</returns>
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property supplierno() As Nullable(Of Integer)
        Get
            Return _supplierno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' Supplier key 0 is stored as no supplier.
            If value = 0 Then value = Nothing
            Dim otemp As Boolean = False
            value = PropertyModify("supplierno", value)
            ' Empty over empty is skipped; any other value difference continues.
            If value Is Nothing Then
                If _supplierno IsNot Nothing Then otemp = True
            ElseIf Not value.Equals(_supplierno) Then
                otemp = True
            End If
            If otemp = True Then
                If _ddx IsNot Nothing Then 'if part of lazy dataloader then we can validate it, if not trust it
                    ' CRMASTER existence is checked only with an attached, non-loading context and
                    ' __checkForeignExists on.
                    If value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Supplier.Crmaster)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("CRMASTER #{0} Does Not Exist In Database [Stdetail]", value))
                    End If
                End If
                ' Clearing the cached supplier keeps Supplier from returning the previous one.
                _Supplier = Nothing
                _supplierno = value
                PropertyHasChanged("supplierno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Using an internal variable store the current foreign object Supplier - and upon request load the CRMASTER when supplierno is set
    ''' </summary>
    ''' <remarks>Once you have called loadSupplier and the record is loaded then the object is cached so repeated calls will 
    ''' return instantly from the cache. To override the caching used the form loadSupplier(reload:=True) to force a reload from the 
    ''' database</remarks>
    <System.Runtime.Serialization.IgnoreDataMember()>
    <System.ComponentModel.Browsable(True)>
    <Newtonsoft.Json.JsonIgnore()>
    Public Overridable ReadOnly Property Supplier() As melredor.Supplier.Crmaster
        Get

            ' An empty supplier key gives Nothing without a query.
            If Not _supplierno.HasValue Then
                Return Nothing
            End If
            ' With __AutoLoad off and nothing cached, reading Supplier throws instead of querying.
            If _Supplier Is Nothing Then
                If __AutoLoad Then
                    loadSupplier(False, False)
                Else
                    Throw New Exception("Attempted to access Supplier before calling loadSupplier [CRMASTER]")
                End If
            End If
            Return _Supplier
        End Get
    End Property
    ''' <summary>
    ''' Nothing or the supplier key as text.
    ''' </summary>
    Public ReadOnly Property supplierno_NiceID() As String
        Get
            If Not Me.supplierno.HasValue Then Return Nothing
            Return Me.supplierno.ToString
        End Get
    End Property
    ''' <summary>
    ''' True for any cached CRMASTER object.
    ''' </summary>
    Public Function isloadedSupplier() As Boolean
        If _Supplier Is Nothing Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' The next Supplier read queries again.
    ''' </summary>
    Public Sub unloadSupplier()
        _Supplier = Nothing
    End Sub
    ''' <summary>
    ''' Loads CRMASTER for supplierno, with the same order of checks as the other load methods.
    ''' </summary>
    Public Sub loadSupplier(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadSupplier")
            End If
        End If
        If Not _supplierno.HasValue Then

            _Supplier = Nothing
        ElseIf _Supplier Is Nothing OrElse reload OrElse CType(_Supplier, melredor.DD.Supplier.Crmaster).__primarykey <> _supplierno Then
            If cached Then
                _Supplier = ddx.LoadCached(Of melredor.Supplier.Crmaster)(_supplierno)
            Else
                _Supplier = ddx.Load(Of melredor.Supplier.Crmaster)(_supplierno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Links a supplier object and its key without validation through the context.
    ''' </summary>
    Public Sub setSupplier(ByVal ob As melredor.Supplier.Crmaster)
        Dim _setfk As Boolean
        ' Identity test first; the key test below can still set the flag again.
        If isloadedSupplier() Then
            If Me.Supplier IsNot ob Then
                _setfk = True
            Else
                _setfk = False
            End If
        Else
            _setfk = True 'not loaded so we want to set 
        End If
        _Supplier = ob
        If ob Is Nothing Then
            _supplierno = Nothing
        ElseIf _supplierno.HasValue AndAlso _supplierno = CType(ob, melredor.DD.Supplier.Crmaster).__primarykey Then
            _setfk = False
        Else
            ' Otherwise the key is copied and PropertyHasChanged("supplierno") fires.
            _supplierno = Convert.ToInt32(CType(ob, melredor.DD.Supplier.Crmaster).__primarykey)
            _setfk = True
        End If
        If _setfk Then
            PropertyHasChanged("supplierno")
        End If
    End Sub
    ''' <summary>
    ''' Supplier key.
    ''' </summary>
    Private _supplierno As Nullable(Of Integer)
    ''' <summary>
    ''' Cached supplier row.
    ''' </summary>
    Private _Supplier As melredor.Supplier.Crmaster = Nothing

    ''' <summary>
    ''' DB Field: unitno
    ''' </summary>
    ''' <value> Nullable(Of Integer)</value>
    '''<exception cref="DatabaseNotFoundException"> When set works out if there is a matching entry in the STOCK_UNIT_PRICE with primary key = unitno</exception>
    ''' <returns>Nullable(Of Integer)</returns>
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property unitno() As Nullable(Of Integer)
        Get
            Return _unitno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' Unit key 0 is stored as no unit.
            If value = 0 Then value = Nothing
            Dim otemp As Boolean = False
            value = PropertyModify("unitno", value)
            ' The change test covers the empty-to-value, value-to-empty and value-to-value cases.
            If value Is Nothing Then
                If _unitno IsNot Nothing Then otemp = True
            ElseIf Not value.Equals(_unitno) Then
                otemp = True
            End If
            If otemp = True Then
                If _ddx IsNot Nothing Then 'if part of lazy dataloader then we can validate it, if not trust it
                    ' The STOCK_UNIT_PRICE lookup follows the same conditions as the other foreign
                    ' keys.
                    If value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Stock.Stock_Unit_Price)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("STOCK_UNIT_PRICE #{0} Does Not Exist In Database [Stdetail]", value))
                    End If
                End If
                ' The cached unit is cleared so the next Unit read matches the new key.
                _Unit = Nothing
                _unitno = value
                PropertyHasChanged("unitno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Using an internal variable store the current foreign object Unit - and upon request load the STOCK_UNIT_PRICE when unitno is set
    ''' </summary>
    ''' <remarks>Once you have called loadUnit and the record is loaded then the object is cached so repeated calls will 
    ''' return instantly from the cache. To override the caching used the form loadUnit(reload:=True) to force a reload from the 
    ''' database</remarks>
    <Newtonsoft.Json.JsonIgnore()>
    <System.ComponentModel.Browsable(True)>
    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overridable ReadOnly Property Unit() As melredor.Stock.Stock_Unit_Price
        Get

            ' No unit key returns Nothing.
            If Not _unitno.HasValue Then
                Return Nothing
            End If
            ' Lazy load with __AutoLoad on; an exception otherwise.
            If _Unit Is Nothing Then
                If __AutoLoad Then
                    loadUnit(False, False)
                Else
                    Throw New Exception("Attempted to access Unit before calling loadUnit [STOCK_UNIT_PRICE]")
                End If
            End If
            Return _Unit
        End Get
    End Property
    ''' <summary>
    ''' Nothing or the unit key as digits.
    ''' </summary>
    Public ReadOnly Property unitno_NiceID() As String
        Get
            If Not Me.unitno.HasValue Then Return Nothing
            Return Me.unitno.ToString
        End Get
    End Property
    ''' <summary>
    ''' True for any cached STOCK_UNIT_PRICE object.
    ''' </summary>
    Public Function isloadedUnit() As Boolean
        If _Unit Is Nothing Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Keeps unitno, drops the object.
    ''' </summary>
    Public Sub unloadUnit()
        _Unit = Nothing
    End Sub
    ''' <summary>
    ''' Same load sequence as loadAudit, for STOCK_UNIT_PRICE.
    ''' </summary>
    Public Sub loadUnit(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadUnit")
            End If
        End If
        If Not _unitno.HasValue Then

            _Unit = Nothing
        ElseIf _Unit Is Nothing OrElse reload OrElse CType(_Unit, Stock_Unit_Price).__primarykey <> _unitno Then
            If cached Then
                _Unit = ddx.LoadCached(Of melredor.Stock.Stock_Unit_Price)(_unitno)
            Else
                _Unit = ddx.Load(Of melredor.Stock.Stock_Unit_Price)(_unitno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the unit object and unitno together, without the existence check.
    ''' </summary>
    Public Sub setUnit(ByVal ob As melredor.Stock.Stock_Unit_Price)
        Dim _setfk As Boolean
        ' Same-instance test; overridden below if unitno has to change.
        If isloadedUnit() Then
            If Me.Unit IsNot ob Then
                _setfk = True
            Else
                _setfk = False
            End If
        Else
            _setfk = True 'not loaded so we want to set 
        End If
        _Unit = ob
        If ob Is Nothing Then
            _unitno = Nothing
        ElseIf _unitno.HasValue AndAlso _unitno = CType(ob, Stock_Unit_Price).__primarykey Then
            _setfk = False
        Else
            ' New key copied from the object, with a notification.
            _unitno = Convert.ToInt32(CType(ob, Stock_Unit_Price).__primarykey)
            _setfk = True
        End If
        If _setfk Then
            PropertyHasChanged("unitno")
        End If
    End Sub
    ''' <summary>
    ''' Unit key.
    ''' </summary>
    Private _unitno As Nullable(Of Integer)
    ''' <summary>
    ''' Cached unit row.
    ''' </summary>
    Private _Unit As melredor.Stock.Stock_Unit_Price = Nothing

    ''' <summary>
    ''' DB Field: unitprice
    ''' Field description: some amounts are in unit level
    ''' </summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property unitprice() As Decimal
        Get
            Return _unitprice
        End Get
        Set(ByVal value As Decimal)
            Dim otemp As Boolean = False
            ' unitprice uses the 12,2 bounds, so an amount clamped here may be accepted unchanged
            ' by the 18,4 costprice.
            If value > MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(12, 2)
            If value < MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(12, 2)
            value = PropertyModify("unitprice", value)
            ' Only a real numeric change notifies.
            If _unitprice <> value Then otemp = True
            If otemp = True Then
                _unitprice = value
                PropertyHasChanged("unitprice")
            End If
        End Set
    End Property
    Private _unitprice As Decimal

    ''' <summary>
    ''' DB Field: useredit
    ''' </summary>
    ''' <value> Nullable(Of Integer)</value>
    '''<exception cref="DatabaseNotFoundException"> When set works out if there is a matching entry in the EMPLOYEES with primary key = usereditno</exception>
    ''' <returns>Nullable(Of Integer)</returns>
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property usereditno() As Nullable(Of Integer)
        Get
            Return _usereditno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' Editing-user key 0 is stored as no user.
            If value = 0 Then value = Nothing
            Dim otemp As Boolean = False
            value = PropertyModify("usereditno", value)
            ' Standard nullable change test.
            If value Is Nothing Then
                If _usereditno IsNot Nothing Then otemp = True
            ElseIf Not value.Equals(_usereditno) Then
                otemp = True
            End If
            If otemp = True Then
                If _ddx IsNot Nothing Then 'if part of lazy dataloader then we can validate it, if not trust it
                    ' Validated against EMPLOYEES exactly as repno is.
                    If value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Employee.Employees)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Stdetail]", value))
                    End If
                End If
                ' Clearing _Useredit prevents the getter from returning the previous editor.
                _Useredit = Nothing
                _usereditno = value
                PropertyHasChanged("usereditno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Using an internal variable store the current foreign object Useredit - and upon request load the EMPLOYEES when usereditno is set
    ''' </summary>
    ''' <remarks>Once you have called loadUseredit and the record is loaded then the object is cached so repeated calls will 
    ''' return instantly from the cache. To override the caching used the form loadUseredit(reload:=True) to force a reload from the 
    ''' database</remarks>
    <System.Runtime.Serialization.IgnoreDataMember()>
    <Newtonsoft.Json.JsonIgnore()>
    <System.ComponentModel.Browsable(True)>
    Public Overridable ReadOnly Property Useredit() As melredor.Employee.Employees
        Get

            ' No user key returns Nothing.
            If Not _usereditno.HasValue Then
                Return Nothing
            End If
            ' Loads on first access with __AutoLoad on, throws with it off.
            If _Useredit Is Nothing Then
                If __AutoLoad Then
                    loadUseredit(False, False)
                Else
                    Throw New Exception("Attempted to access Useredit before calling loadUseredit [EMPLOYEES]")
                End If
            End If
            Return _Useredit
        End Get
    End Property
    ''' <summary>
    ''' Nothing or the user key as text.
    ''' </summary>
    Public ReadOnly Property usereditno_NiceID() As String
        Get
            If Not Me.usereditno.HasValue Then Return Nothing
            Return Me.usereditno.ToString
        End Get
    End Property
    ''' <summary>
    ''' True for any cached employee object.
    ''' </summary>
    Public Function isloadedUseredit() As Boolean
        If _Useredit Is Nothing Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Forgets the cached editor, keeps usereditno.
    ''' </summary>
    Public Sub unloadUseredit()
        _Useredit = Nothing
    End Sub
    ''' <summary>
    ''' Same load sequence as loadRep; both read EMPLOYEES.
    ''' </summary>
    Public Sub loadUseredit(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadUseredit")
            End If
        End If
        If Not _usereditno.HasValue Then

            _Useredit = Nothing
        ElseIf _Useredit Is Nothing OrElse reload OrElse CType(_Useredit, melredor.DD.Employee.Employees).__primarykey <> _usereditno Then
            If cached Then
                _Useredit = ddx.LoadCached(Of melredor.Employee.Employees)(_usereditno)
            Else
                _Useredit = ddx.Load(Of melredor.Employee.Employees)(_usereditno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the editing user and usereditno together, bypassing the EMPLOYEES check.
    ''' </summary>
    Public Sub setUseredit(ByVal ob As melredor.Employee.Employees)
        Dim _setfk As Boolean
        ' Same-instance shortcut, overridden if the key changes below.
        If isloadedUseredit() Then
            If Me.Useredit IsNot ob Then
                _setfk = True
            Else
                _setfk = False
            End If
        Else
            _setfk = True 'not loaded so we want to set 
        End If
        _Useredit = ob
        If ob Is Nothing Then
            _usereditno = Nothing
        ElseIf _usereditno.HasValue AndAlso _usereditno = CType(ob, melredor.DD.Employee.Employees).__primarykey Then
            _setfk = False
        Else
            ' The key is copied and PropertyHasChanged("usereditno") is raised. The bulk methods
            ' call this column "useredit".
            _usereditno = Convert.ToInt32(CType(ob, melredor.DD.Employee.Employees).__primarykey)
            _setfk = True
        End If
        If _setfk Then
            PropertyHasChanged("usereditno")
        End If
    End Sub
    ''' <summary>
    ''' Editing-user key, read and written under the column name useredit by the bulk methods.
    ''' </summary>
    Private _usereditno As Nullable(Of Integer)
    ''' <summary>
    ''' Cached editing user.
    ''' </summary>
    Private _Useredit As melredor.Employee.Employees = Nothing

    ''' <summary>
    ''' DB Field: vatno
    ''' </summary>
    ''' <value> Nullable(Of Integer)</value>
    '''<exception cref="DatabaseNotFoundException"> When set works out if there is a matching entry in the C_VATTABLE with primary key = vatno</exception>
    ''' <returns>Nullable(Of Integer)</returns>
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property vatno() As Nullable(Of Integer)
        Get
            Return _vatno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' VAT key 0 is stored as no VAT row.
            If value = 0 Then value = Nothing
            Dim otemp As Boolean = False
            value = PropertyModify("vatno", value)
            ' Standard nullable change test.
            If value Is Nothing Then
                If _vatno IsNot Nothing Then otemp = True
            ElseIf Not value.Equals(_vatno) Then
                otemp = True
            End If
            If otemp = True Then
                If _ddx IsNot Nothing Then 'if part of lazy dataloader then we can validate it, if not trust it
                    ' C_VATTABLE existence is checked only outside loading and with
                    ' __checkForeignExists on.
                    If value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Common.C_Vattable)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("C_VATTABLE #{0} Does Not Exist In Database [Stdetail]", value))
                    End If
                End If
                ' Clears the cached VAT row so Vat matches the new key.
                _Vat = Nothing
                _vatno = value
                PropertyHasChanged("vatno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Using an internal variable store the current foreign object Vat - and upon request load the C_VATTABLE when vatno is set
    ''' </summary>
    ''' <remarks>Once you have called loadVat and the record is loaded then the object is cached so repeated calls will 
    ''' return instantly from the cache. To override the caching used the form loadVat(reload:=True) to force a reload from the 
    ''' database</remarks>
    <System.Runtime.Serialization.IgnoreDataMember()>
    <System.ComponentModel.Browsable(True)>
    <Newtonsoft.Json.JsonIgnore()>
    Public Overridable ReadOnly Property Vat() As melredor.Common.C_Vattable
        Get

            ' No VAT key returns Nothing.
            If Not _vatno.HasValue Then
                Return Nothing
            End If
            ' Lazy load or exception, depending on __AutoLoad.
            If _Vat Is Nothing Then
                If __AutoLoad Then
                    loadVat(False, False)
                Else
                    Throw New Exception("Attempted to access Vat before calling loadVat [C_VATTABLE]")
                End If
            End If
            Return _Vat
        End Get
    End Property
    ''' <summary>
    ''' Nothing or the VAT key as text.
    ''' </summary>
    Public ReadOnly Property vatno_NiceID() As String
        Get
            If Not Me.vatno.HasValue Then Return Nothing
            Return Me.vatno.ToString
        End Get
    End Property
    ''' <summary>
    ''' True for any cached VAT object.
    ''' </summary>
    Public Function isloadedVat() As Boolean
        If _Vat Is Nothing Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Keeps vatno, drops the object.
    ''' </summary>
    Public Sub unloadVat()
        _Vat = Nothing
    End Sub
    ''' <summary>
    ''' Loads C_VATTABLE for vatno, with the same order of checks as loadAudit.
    ''' </summary>
    Public Sub loadVat(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadVat")
            End If
        End If
        If Not _vatno.HasValue Then

            _Vat = Nothing
        ElseIf _Vat Is Nothing OrElse reload OrElse CType(_Vat, melredor.DD.Common.C_Vattable).__primarykey <> _vatno Then
            If cached Then
                _Vat = ddx.LoadCached(Of melredor.Common.C_Vattable)(_vatno)
            Else
                _Vat = ddx.Load(Of melredor.Common.C_Vattable)(_vatno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the VAT object and vatno together without validation.
    ''' </summary>
    Public Sub setVat(ByVal ob As melredor.Common.C_Vattable)
        Dim _setfk As Boolean
        ' Same-instance shortcut; may be overridden below.
        If isloadedVat() Then
            If Me.Vat IsNot ob Then
                _setfk = True
            Else
                _setfk = False
            End If
        Else
            _setfk = True 'not loaded so we want to set 
        End If
        _Vat = ob
        If ob Is Nothing Then
            _vatno = Nothing
        ElseIf _vatno.HasValue AndAlso _vatno = CType(ob, melredor.DD.Common.C_Vattable).__primarykey Then
            _setfk = False
        Else
            ' Key copied and PropertyHasChanged("vatno") raised.
            _vatno = Convert.ToInt32(CType(ob, melredor.DD.Common.C_Vattable).__primarykey)
            _setfk = True
        End If
        If _setfk Then
            PropertyHasChanged("vatno")
        End If
    End Sub
    ''' <summary>
    ''' VAT key.
    ''' </summary>
    Private _vatno As Nullable(Of Integer)
    ''' <summary>
    ''' Cached VAT row.
    ''' </summary>
    Private _Vat As melredor.Common.C_Vattable = Nothing

    ''' <summary>
    ''' DB Field: vatamount
    ''' Field description: the tax on applied to this item
    ''' </summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property vatamount() As Decimal
        Get
            Return _vatamount
        End Get
        Set(ByVal value As Decimal)
            Dim otemp As Boolean = False
            ' The VAT amount uses the 12,2 bounds and is clamped only when no context is attached
            ' or it isn't loading.
            If value > MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(12, 2)
            If value < MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(12, 2)
            value = PropertyModify("vatamount", value)
            ' Notifies only on a numeric difference.
            If _vatamount <> value Then otemp = True
            If otemp = True Then
                _vatamount = value
                PropertyHasChanged("vatamount")
            End If
        End Set
    End Property
    Private _vatamount As Decimal

    ''' <summary>
    ''' DB Field: warehouseno
    ''' </summary>
    ''' <value> Nullable(Of Integer)</value>
    '''<exception cref="DatabaseNotFoundException"> When set works out if there is a matching entry in the STOCK_WAREHOUSE with primary key = warehouseno</exception>
    ''' <returns>Nullable(Of Integer)</returns>
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property warehouseno() As Nullable(Of Integer)
        Get
            Return _warehouseno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' Warehouse key 0 is stored as no warehouse.
            If value = 0 Then value = Nothing
            Dim otemp As Boolean = False
            value = PropertyModify("warehouseno", value)
            ' Standard nullable change test.
            If value Is Nothing Then
                If _warehouseno IsNot Nothing Then otemp = True
            ElseIf Not value.Equals(_warehouseno) Then
                otemp = True
            End If
            If otemp = True Then
                If _ddx IsNot Nothing Then 'if part of lazy dataloader then we can validate it, if not trust it
                    ' STOCK_WAREHOUSE existence is checked under the usual conditions.
                    If value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Stock.Stock_Warehouse)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("STOCK_WAREHOUSE #{0} Does Not Exist In Database [Stdetail]", value))
                    End If
                End If
                ' Clears the cached warehouse before the key changes.
                _Warehouse = Nothing
                _warehouseno = value
                PropertyHasChanged("warehouseno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Using an internal variable store the current foreign object Warehouse - and upon request load the STOCK_WAREHOUSE when warehouseno is set
    ''' </summary>
    ''' <remarks>Once you have called loadWarehouse and the record is loaded then the object is cached so repeated calls will 
    ''' return instantly from the cache. To override the caching used the form loadWarehouse(reload:=True) to force a reload from the 
    ''' database</remarks>
    <Newtonsoft.Json.JsonIgnore()>
    <System.Runtime.Serialization.IgnoreDataMember()>
    <System.ComponentModel.Browsable(True)>
    Public Overridable ReadOnly Property Warehouse() As melredor.Stock.Stock_Warehouse
        Get

            ' No warehouse key returns Nothing.
            If Not _warehouseno.HasValue Then
                Return Nothing
            End If
            ' Lazy load or exception, depending on __AutoLoad.
            If _Warehouse Is Nothing Then
                If __AutoLoad Then
                    loadWarehouse(False, False)
                Else
                    Throw New Exception("Attempted to access Warehouse before calling loadWarehouse [STOCK_WAREHOUSE]")
                End If
            End If
            Return _Warehouse
        End Get
    End Property
    ''' <summary>
    ''' Nothing or the warehouse key as digits.
    ''' </summary>
    Public ReadOnly Property warehouseno_NiceID() As String
        Get
            If Not Me.warehouseno.HasValue Then Return Nothing
            Return Me.warehouseno.ToString
        End Get
    End Property
    ''' <summary>
    ''' True for any cached warehouse object.
    ''' </summary>
    Public Function isloadedWarehouse() As Boolean
        If _Warehouse Is Nothing Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Forgets the cached warehouse only.
    ''' </summary>
    Public Sub unloadWarehouse()
        _Warehouse = Nothing
    End Sub
    ''' <summary>
    ''' Same load sequence, for STOCK_WAREHOUSE.
    ''' </summary>
    Public Sub loadWarehouse(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadWarehouse")
            End If
        End If
        If Not _warehouseno.HasValue Then

            _Warehouse = Nothing
        ElseIf _Warehouse Is Nothing OrElse reload OrElse CType(_Warehouse, Stock_Warehouse).__primarykey <> _warehouseno Then
            If cached Then
                _Warehouse = ddx.LoadCached(Of melredor.Stock.Stock_Warehouse)(_warehouseno)
            Else
                _Warehouse = ddx.Load(Of melredor.Stock.Stock_Warehouse)(_warehouseno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the warehouse object and key together without validation.
    ''' </summary>
    Public Sub setWarehouse(ByVal ob As melredor.Stock.Stock_Warehouse)
        Dim _setfk As Boolean
        ' Same-instance shortcut; may be overridden below.
        If isloadedWarehouse() Then
            If Me.Warehouse IsNot ob Then
                _setfk = True
            Else
                _setfk = False
            End If
        Else
            _setfk = True 'not loaded so we want to set 
        End If
        _Warehouse = ob
        If ob Is Nothing Then
            _warehouseno = Nothing
        ElseIf _warehouseno.HasValue AndAlso _warehouseno = CType(ob, Stock_Warehouse).__primarykey Then
            _setfk = False
        Else
            ' Key copied and PropertyHasChanged("warehouseno") raised.
            _warehouseno = Convert.ToInt32(CType(ob, Stock_Warehouse).__primarykey)
            _setfk = True
        End If
        If _setfk Then
            PropertyHasChanged("warehouseno")
        End If
    End Sub
    ''' <summary>
    ''' Warehouse key.
    ''' </summary>
    Private _warehouseno As Nullable(Of Integer)
    ''' <summary>
    ''' Cached warehouse row.
    ''' </summary>
    Private _Warehouse As melredor.Stock.Stock_Warehouse = Nothing

    ''' <summary>
    ''' DB Field: projectno
    ''' </summary>
    ''' <value> Nullable(Of Integer)</value>
    '''<exception cref="DatabaseNotFoundException"> When set works out if there is a matching entry in the C_PROJECTS with primary key = projectno</exception>
    ''' <returns>Nullable(Of Integer)</returns>
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property projectno() As Nullable(Of Integer)
        Get
            Return _projectno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' Project key 0 is stored as no project.
            If value = 0 Then value = Nothing
            Dim otemp As Boolean = False
            value = PropertyModify("projectno", value)
            ' Standard nullable change test.
            If value Is Nothing Then
                If _projectno IsNot Nothing Then otemp = True
            ElseIf Not value.Equals(_projectno) Then
                otemp = True
            End If
            If otemp = True Then
                If _ddx IsNot Nothing Then 'if part of lazy dataloader then we can validate it, if not trust it
                    ' C_PROJECTS existence is checked under the usual conditions.
                    If value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Common.C_Projects)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("C_PROJECTS #{0} Does Not Exist In Database [Stdetail]", value))
                    End If
                End If
                ' Clears the cached project before storing the new key.
                _Project = Nothing
                _projectno = value
                PropertyHasChanged("projectno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Using an internal variable store the current foreign object Project - and upon request load the C_PROJECTS when projectno is set
    ''' </summary>
    ''' <remarks>Once you have called loadProject and the record is loaded then the object is cached so repeated calls will 
    ''' return instantly from the cache. To override the caching used the form loadProject(reload:=True) to force a reload from the 
    ''' database</remarks>
    <Newtonsoft.Json.JsonIgnore()>
    <System.ComponentModel.Browsable(True)>
    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overridable ReadOnly Property Project() As melredor.Common.C_Projects
        Get

            ' No project key returns Nothing.
            If Not _projectno.HasValue Then
                Return Nothing
            End If
            ' Lazy load or exception, depending on __AutoLoad.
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
    ''' <summary>
    ''' Nothing or the project key as text.
    ''' </summary>
    Public ReadOnly Property projectno_NiceID() As String
        Get
            If Not Me.projectno.HasValue Then Return Nothing
            Return Me.projectno.ToString
        End Get
    End Property
    ''' <summary>
    ''' True for any cached project object.
    ''' </summary>
    Public Function isloadedProject() As Boolean
        If _Project Is Nothing Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Keeps projectno, drops the object.
    ''' </summary>
    Public Sub unloadProject()
        _Project = Nothing
    End Sub
    ''' <summary>
    ''' Same load sequence, for C_PROJECTS.
    ''' </summary>
    Public Sub loadProject(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadProject")
            End If
        End If
        If Not _projectno.HasValue Then

            _Project = Nothing
        ElseIf _Project Is Nothing OrElse reload OrElse CType(_Project, melredor.DD.Common.C_Projects).__primarykey <> _projectno Then
            If cached Then
                _Project = ddx.LoadCached(Of melredor.Common.C_Projects)(_projectno)
            Else
                _Project = ddx.Load(Of melredor.Common.C_Projects)(_projectno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the project object and projectno together, skipping the existence check.
    ''' </summary>
    Public Sub setProject(ByVal ob As melredor.Common.C_Projects)
        Dim _setfk As Boolean
        ' Same-instance shortcut; may be overridden below.
        If isloadedProject() Then
            If Me.Project IsNot ob Then
                _setfk = True
            Else
                _setfk = False
            End If
        Else
            _setfk = True 'not loaded so we want to set 
        End If
        _Project = ob
        If ob Is Nothing Then
            _projectno = Nothing
        ElseIf _projectno.HasValue AndAlso _projectno = CType(ob, melredor.DD.Common.C_Projects).__primarykey Then
            _setfk = False
        Else
            ' Key copied and PropertyHasChanged("projectno") raised.
            _projectno = Convert.ToInt32(CType(ob, melredor.DD.Common.C_Projects).__primarykey)
            _setfk = True
        End If
        If _setfk Then
            PropertyHasChanged("projectno")
        End If
    End Sub
    ''' <summary>
    ''' Project key.
    ''' </summary>
    Private _projectno As Nullable(Of Integer)
    ''' <summary>
    ''' Cached project row.
    ''' </summary>
    Private _Project As melredor.Common.C_Projects = Nothing

    ''' <summary>
    ''' DB Field: lotno
    ''' </summary>
    ''' <value> Nullable(Of Integer)</value>
    '''<exception cref="DatabaseNotFoundException"> When set works out if there is a matching entry in the STOCK_LOT with primary key = lotno</exception>
    ''' <returns>Nullable(Of Integer)</returns>
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property lotno() As Nullable(Of Integer)
        Get
            Return _lotno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' Lot key 0 is stored as no lot.
            If value = 0 Then value = Nothing
            Dim otemp As Boolean = False
            value = PropertyModify("lotno", value)
            ' Standard nullable change test.
            If value Is Nothing Then
                If _lotno IsNot Nothing Then otemp = True
            ElseIf Not value.Equals(_lotno) Then
                otemp = True
            End If
            If otemp = True Then
                If _ddx IsNot Nothing Then 'if part of lazy dataloader then we can validate it, if not trust it
                    ' STOCK_LOT existence is checked under the usual conditions.
                    If value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Stock.Stock_Lot)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("STOCK_LOT #{0} Does Not Exist In Database [Stdetail]", value))
                    End If
                End If
                ' Clears the cached lot before storing the new key.
                _Lot = Nothing
                _lotno = value
                PropertyHasChanged("lotno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Using an internal variable store the current foreign object Lot - and upon request load the STOCK_LOT when lotno is set
    ''' </summary>
    ''' <remarks>Once you have called loadLot and the record is loaded then the object is cached so repeated calls will 
    ''' return instantly from the cache. To override the caching used the form loadLot(reload:=True) to force a reload from the 
    ''' database</remarks>
    <System.ComponentModel.Browsable(True)>
    <System.Runtime.Serialization.IgnoreDataMember()>
    <Newtonsoft.Json.JsonIgnore()>
    Public Overridable ReadOnly Property Lot() As melredor.Stock.Stock_Lot
        Get

            ' No lot key returns Nothing.
            If Not _lotno.HasValue Then
                Return Nothing
            End If
            ' Lazy load or exception, depending on __AutoLoad.
            If _Lot Is Nothing Then
                If __AutoLoad Then
                    loadLot(False, False)
                Else
                    Throw New Exception("Attempted to access Lot before calling loadLot [STOCK_LOT]")
                End If
            End If
            Return _Lot
        End Get
    End Property
    ''' <summary>
    ''' Nothing or the lot key as text.
    ''' </summary>
    Public ReadOnly Property lotno_NiceID() As String
        Get
            If Not Me.lotno.HasValue Then Return Nothing
            Return Me.lotno.ToString
        End Get
    End Property
    ''' <summary>
    ''' True for any cached lot object.
    ''' </summary>
    Public Function isloadedLot() As Boolean
        If _Lot Is Nothing Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Forgets the cached lot only.
    ''' </summary>
    Public Sub unloadLot()
        _Lot = Nothing
    End Sub
    ''' <summary>
    ''' Same load sequence, for STOCK_LOT.
    ''' </summary>
    Public Sub loadLot(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadLot")
            End If
        End If
        If Not _lotno.HasValue Then

            _Lot = Nothing
        ElseIf _Lot Is Nothing OrElse reload OrElse CType(_Lot, Stock_Lot).__primarykey <> _lotno Then
            If cached Then
                _Lot = ddx.LoadCached(Of melredor.Stock.Stock_Lot)(_lotno)
            Else
                _Lot = ddx.Load(Of melredor.Stock.Stock_Lot)(_lotno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the lot object and lotno together without validation.
    ''' </summary>
    Public Sub setLot(ByVal ob As melredor.Stock.Stock_Lot)
        Dim _setfk As Boolean
        ' Same-instance shortcut; may be overridden below.
        If isloadedLot() Then
            If Me.Lot IsNot ob Then
                _setfk = True
            Else
                _setfk = False
            End If
        Else
            _setfk = True 'not loaded so we want to set 
        End If
        _Lot = ob
        If ob Is Nothing Then
            _lotno = Nothing
        ElseIf _lotno.HasValue AndAlso _lotno = CType(ob, Stock_Lot).__primarykey Then
            _setfk = False
        Else
            ' Key copied and PropertyHasChanged("lotno") raised.
            _lotno = Convert.ToInt32(CType(ob, Stock_Lot).__primarykey)
            _setfk = True
        End If
        If _setfk Then
            PropertyHasChanged("lotno")
        End If
    End Sub
    ''' <summary>
    ''' Lot key.
    ''' </summary>
    Private _lotno As Nullable(Of Integer)
    ''' <summary>
    ''' Cached lot row.
    ''' </summary>
    Private _Lot As melredor.Stock.Stock_Lot = Nothing

    ''' <summary>
    ''' DB Field: currencyno
    ''' Field description: if using mulitple currencies enabled
    ''' </summary>
    ''' <value> Nullable(Of Integer)</value>
    '''<exception cref="DatabaseNotFoundException"> When set works out if there is a matching entry in the C_CURRENCY with primary key = currencyno</exception>
    ''' <returns>Nullable(Of Integer)</returns>
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property currencyno() As Nullable(Of Integer)
        Get
            Return _currencyno
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' Currency key 0 is stored as no currency.
            If value = 0 Then value = Nothing
            Dim otemp As Boolean = False
            value = PropertyModify("currencyno", value)
            ' Standard nullable change test.
            If value Is Nothing Then
                If _currencyno IsNot Nothing Then otemp = True
            ElseIf Not value.Equals(_currencyno) Then
                otemp = True
            End If
            If otemp = True Then
                If _ddx IsNot Nothing Then 'if part of lazy dataloader then we can validate it, if not trust it
                    ' C_CURRENCY existence is checked under the usual conditions.
                    If value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Common.C_Currency)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("C_CURRENCY #{0} Does Not Exist In Database [Stdetail]", value))
                    End If
                End If
                ' Clears the cached currency before storing the new key.
                _Currency = Nothing
                _currencyno = value
                PropertyHasChanged("currencyno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Using an internal variable store the current foreign object Currency - and upon request load the C_CURRENCY when currencyno is set
    ''' </summary>
    ''' <remarks>Once you have called loadCurrency and the record is loaded then the object is cached so repeated calls will 
    ''' return instantly from the cache. To override the caching used the form loadCurrency(reload:=True) to force a reload from the 
    ''' database</remarks>
    <Newtonsoft.Json.JsonIgnore()>
    <System.ComponentModel.Browsable(True)>
    <System.Runtime.Serialization.IgnoreDataMember()>
    Public Overridable ReadOnly Property Currency() As melredor.Common.C_Currency
        Get

            ' No currency key returns Nothing.
            If Not _currencyno.HasValue Then
                Return Nothing
            End If
            ' Lazy load or exception, depending on __AutoLoad.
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
    ''' <summary>
    ''' Nothing or the currency key as text.
    ''' </summary>
    Public ReadOnly Property currencyno_NiceID() As String
        Get
            If Not Me.currencyno.HasValue Then Return Nothing
            Return Me.currencyno.ToString
        End Get
    End Property
    ''' <summary>
    ''' True for any cached currency object.
    ''' </summary>
    Public Function isloadedCurrency() As Boolean
        If _Currency Is Nothing Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Keeps currencyno, drops the object.
    ''' </summary>
    Public Sub unloadCurrency()
        _Currency = Nothing
    End Sub
    ''' <summary>
    ''' Same load sequence, for C_CURRENCY.
    ''' </summary>
    Public Sub loadCurrency(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadCurrency")
            End If
        End If
        If Not _currencyno.HasValue Then

            _Currency = Nothing
        ElseIf _Currency Is Nothing OrElse reload OrElse CType(_Currency, melredor.DD.Common.C_Currency).__primarykey <> _currencyno Then
            If cached Then
                _Currency = ddx.LoadCached(Of melredor.Common.C_Currency)(_currencyno)
            Else
                _Currency = ddx.Load(Of melredor.Common.C_Currency)(_currencyno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the currency object and currencyno together without validation.
    ''' </summary>
    Public Sub setCurrency(ByVal ob As melredor.Common.C_Currency)
        Dim _setfk As Boolean
        ' Same-instance shortcut; may be overridden below.
        If isloadedCurrency() Then
            If Me.Currency IsNot ob Then
                _setfk = True
            Else
                _setfk = False
            End If
        Else
            _setfk = True 'not loaded so we want to set 
        End If
        _Currency = ob
        If ob Is Nothing Then
            _currencyno = Nothing
        ElseIf _currencyno.HasValue AndAlso _currencyno = CType(ob, melredor.DD.Common.C_Currency).__primarykey Then
            _setfk = False
        Else
            ' Key copied and PropertyHasChanged("currencyno") raised.
            _currencyno = Convert.ToInt32(CType(ob, melredor.DD.Common.C_Currency).__primarykey)
            _setfk = True
        End If
        If _setfk Then
            PropertyHasChanged("currencyno")
        End If
    End Sub
    ''' <summary>
    ''' Currency key.
    ''' </summary>
    Private _currencyno As Nullable(Of Integer)
    ''' <summary>
    ''' Cached currency row.
    ''' </summary>
    Private _Currency As melredor.Common.C_Currency = Nothing

    ''' <summary>
    ''' DB Field: valuation_currency_roe
    ''' Field description: the rate when this stock transaction value was entered
    ''' </summary>
    ''' <value>Decimal</value>
    ''' <returns>Decimal</returns>
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property valuation_currency_roe() As Decimal
        Get
            Return _valuation_currency_roe
        End Get
        Set(ByVal value As Decimal)
            Dim otemp As Boolean = False
            ' The rate shares the 12,2 bounds of the money columns, so values are limited to what
            ' MaxValuePrecisionScale(12, 2) and MinValuePrecisionScale(12, 2) allow, except during
            ' loading.
            If value > MaxValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(12, 2)
            If value < MinValuePrecisionScale(12, 2) Then If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(12, 2)
            value = PropertyModify("valuation_currency_roe", value)
            ' Decimal equality ignores scale, so 1.5 over 1.50 does not notify.
            If _valuation_currency_roe <> value Then otemp = True
            If otemp = True Then
                _valuation_currency_roe = value
                PropertyHasChanged("valuation_currency_roe")
            End If
        End Set
    End Property
    Private _valuation_currency_roe As Decimal

    ''' <summary>
    ''' DB Field: is_consignment
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <returns>Boolean</returns>
    <System.Runtime.Serialization.DataMemberAttribute()>
    Public Overridable Property is_consignment() As Boolean
        Get
            Return _is_consignment
        End Get
        Set(ByVal value As Boolean)
            ' Plain Boolean with only PropertyModify between the caller and the field.
            Dim otemp As Boolean = False
            value = PropertyModify("is_consignment", value)
            If _is_consignment <> value Then otemp = True
            If otemp = True Then
                _is_consignment = value
                PropertyHasChanged("is_consignment")
            End If
        End Set
    End Property
    Private _is_consignment As Boolean

#Region "Public Function _SanitizeDictionary(dict as Dictionary(of String,Object)) as Dictionary(of string,object)"

    ''' <summary>
    ''' Builds a new name-to-type table on every call, for DDbase.SanitizeDictionary. It holds the
    ''' 33 SQL column names, among them module and useredit, plus the twelve navigation property
    ''' names, each typed Nullable(Of Integer) like its key. The 33 passed to the constructor is
    ''' only an initial capacity; the table grows to its 45 entries. useredit and Useredit coexist
    ''' because the default comparer is case-sensitive. Add throws on an exact duplicate.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim dict As New Dictionary(Of String, Type)(33)
        dict.Add("detailno", GetType(Integer))
        dict.Add("auditno", GetType(Nullable(Of Integer)))
        dict.Add("Audit", GetType(Nullable(Of Integer)))
        dict.Add("branchno", GetType(Nullable(Of Integer)))
        dict.Add("Branch", GetType(Nullable(Of Integer)))
        dict.Add("costprice", GetType(Decimal))
        dict.Add("credit", GetType(Decimal))
        dict.Add("dbcrno", GetType(Integer))
        dict.Add("debit", GetType(Decimal))
        dict.Add("description", GetType(String))
        dict.Add("docrefno", GetType(Integer))
        dict.Add("editdate", GetType(Nullable(Of DateTime)))
        dict.Add("exported", GetType(Boolean))
        dict.Add("module", GetType(String))
        dict.Add("nota", GetType(String))
        dict.Add("origsellingprice", GetType(Decimal))
        dict.Add("qty", GetType(Decimal))
        dict.Add("reference", GetType(String))
        dict.Add("repno", GetType(Nullable(Of Integer)))
        dict.Add("Rep", GetType(Nullable(Of Integer)))
        dict.Add("serverno", GetType(Integer))
        dict.Add("stdate", GetType(Nullable(Of DateTime)))
        dict.Add("stockno", GetType(Nullable(Of Integer)))
        dict.Add("Stock", GetType(Nullable(Of Integer)))
        dict.Add("suppinvno", GetType(String))
        dict.Add("supplierno", GetType(Nullable(Of Integer)))
        dict.Add("Supplier", GetType(Nullable(Of Integer)))
        dict.Add("unitno", GetType(Nullable(Of Integer)))
        dict.Add("Unit", GetType(Nullable(Of Integer)))
        dict.Add("unitprice", GetType(Decimal))
        dict.Add("useredit", GetType(Nullable(Of Integer)))
        dict.Add("Useredit", GetType(Nullable(Of Integer)))
        dict.Add("vatno", GetType(Nullable(Of Integer)))
        dict.Add("Vat", GetType(Nullable(Of Integer)))
        dict.Add("vatamount", GetType(Decimal))
        dict.Add("warehouseno", GetType(Nullable(Of Integer)))
        dict.Add("Warehouse", GetType(Nullable(Of Integer)))
        dict.Add("projectno", GetType(Nullable(Of Integer)))
        dict.Add("Project", GetType(Nullable(Of Integer)))
        dict.Add("lotno", GetType(Nullable(Of Integer)))
        dict.Add("Lot", GetType(Nullable(Of Integer)))
        dict.Add("currencyno", GetType(Nullable(Of Integer)))
        dict.Add("Currency", GetType(Nullable(Of Integer)))
        dict.Add("valuation_currency_roe", GetType(Decimal))
        dict.Add("is_consignment", GetType(Boolean))
        Return dict
    End Function
    ''' <summary>
    ''' Only keep entries that have keys that translate to field names and values of the correct type 
    ''' </summary>
    ''' <remarks>Also match NAME to name and FULLNAME to fullname etc</remarks>
    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        ' Passes a fresh _Fields table and the caller's dictionary to the shared DDbase routine,
        ' which does the filtering.
        Return DDbase.SanitizeDictionary(_Fields, dict)
    End Function

#End Region

#Region "Public Sub _FromDictionary(dict as Dictionary(of String,Object), sanitize as boolean)"

    ''' <summary>
    ''' Load all fields from the dictionary
    ''' </summary>
    ''' <remarks>It is assumed that the dictionary uses the sql column headers not the class private variable 
    ''' names - if sanitize is TRUE then names are matched in a not case sensitive way and junk removed</remarks>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' With sanitize on, the sanitised dictionary replaces dict before any lookup, so only the
        ' keys it keeps are read.
        If sanitize Then
            dict = _SanitizeDictionary(dict)
        End If
        ' val is reused by every TryGetValue. A key missing from dict leaves its field unchanged,
        ' so a partial dictionary updates only the columns it names.
        Dim val As Object = Nothing
        ' Fields are written directly, so there is no clamping, truncation, zero mapping,
        ' existence check or PropertyHasChanged. DBNull becomes the type default, e.g. 0 for
        ' detailno.
        If dict.TryGetValue("detailno", val) Then
            If val Is DBNull.Value Then
                _detailno = Nothing
            Else
                _detailno = CType(val, Integer)
            End If
        End If
        If dict.TryGetValue("auditno", val) Then
            If val Is DBNull.Value Then
                _auditno = Nothing
            Else
                ' The boxed value is converted implicitly to Nullable(Of Integer). Unlike in the
                ' setter, 0 stays 0, and the cached Audit is left alone, so a later loadAudit's
                ' key comparison is what notices the change.
                _auditno = val
            End If
        End If
        If dict.TryGetValue("branchno", val) Then
            If val Is DBNull.Value Then
                _branchno = Nothing
            Else
                _branchno = val
            End If
        End If
        ' DBNull gives 0 for the decimal fields, so a null cost can't be told apart from a real
        ' zero afterwards.
        If dict.TryGetValue("costprice", val) Then
            If val Is DBNull.Value Then
                _costprice = Nothing
            Else
                _costprice = CType(val, Decimal)
            End If
        End If
        If dict.TryGetValue("credit", val) Then
            If val Is DBNull.Value Then
                _credit = Nothing
            Else
                _credit = CType(val, Decimal)
            End If
        End If
        If dict.TryGetValue("dbcrno", val) Then
            If val Is DBNull.Value Then
                _dbcrno = Nothing
            Else
                _dbcrno = CType(val, Integer)
            End If
        End If
        If dict.TryGetValue("debit", val) Then
            If val Is DBNull.Value Then
                _debit = Nothing
            Else
                _debit = CType(val, Decimal)
            End If
        End If
        ' Text longer than 150 characters is stored whole, since the length cut lives only in the
        ' setter.
        If dict.TryGetValue("description", val) Then
            If val Is DBNull.Value Then
                _description = Nothing
            Else
                _description = CType(val, String)
            End If
        End If
        If dict.TryGetValue("docrefno", val) Then
            If val Is DBNull.Value Then
                _docrefno = Nothing
            Else
                _docrefno = CType(val, Integer)
            End If
        End If
        If dict.TryGetValue("editdate", val) Then
            If val Is DBNull.Value Then
                _editdate = Nothing
            Else
                ' The date is converted implicitly from the boxed value; DBNull leaves the field
                ' empty rather than holding a default date.
                _editdate = val
            End If
        End If
        ' DBNull gives False for exported, the same as an explicit False.
        If dict.TryGetValue("exported", val) Then
            If val Is DBNull.Value Then
                _exported = Nothing
            Else
                _exported = CType(val, Boolean)
            End If
        End If
        ' Read under the SQL name "module", not the property name.
        If dict.TryGetValue("module", val) Then
            If val Is DBNull.Value Then
                _module_ = Nothing
            Else
                _module_ = CType(val, String)
            End If
        End If
        If dict.TryGetValue("nota", val) Then
            If val Is DBNull.Value Then
                _nota = Nothing
            Else
                _nota = CType(val, String)
            End If
        End If
        If dict.TryGetValue("origsellingprice", val) Then
            If val Is DBNull.Value Then
                _origsellingprice = Nothing
            Else
                _origsellingprice = CType(val, Decimal)
            End If
        End If
        If dict.TryGetValue("qty", val) Then
            If val Is DBNull.Value Then
                _qty = Nothing
            Else
                _qty = CType(val, Decimal)
            End If
        End If
        If dict.TryGetValue("reference", val) Then
            If val Is DBNull.Value Then
                _reference = Nothing
            Else
                _reference = CType(val, String)
            End If
        End If
        ' Same direct conversion as auditno; the cached Rep is not cleared.
        If dict.TryGetValue("repno", val) Then
            If val Is DBNull.Value Then
                _repno = Nothing
            Else
                _repno = val
            End If
        End If
        If dict.TryGetValue("serverno", val) Then
            If val Is DBNull.Value Then
                _serverno = Nothing
            Else
                _serverno = CType(val, Integer)
            End If
        End If
        If dict.TryGetValue("stdate", val) Then
            If val Is DBNull.Value Then
                _stdate = Nothing
            Else
                _stdate = val
            End If
        End If
        If dict.TryGetValue("stockno", val) Then
            If val Is DBNull.Value Then
                _stockno = Nothing
            Else
                _stockno = val
            End If
        End If
        If dict.TryGetValue("suppinvno", val) Then
            If val Is DBNull.Value Then
                _suppinvno = Nothing
            Else
                _suppinvno = CType(val, String)
            End If
        End If
        If dict.TryGetValue("supplierno", val) Then
            If val Is DBNull.Value Then
                _supplierno = Nothing
            Else
                _supplierno = val
            End If
        End If
        If dict.TryGetValue("unitno", val) Then
            If val Is DBNull.Value Then
                _unitno = Nothing
            Else
                _unitno = val
            End If
        End If
        If dict.TryGetValue("unitprice", val) Then
            If val Is DBNull.Value Then
                _unitprice = Nothing
            Else
                _unitprice = CType(val, Decimal)
            End If
        End If
        ' The column useredit feeds _usereditno; a key named usereditno would be ignored.
        If dict.TryGetValue("useredit", val) Then
            If val Is DBNull.Value Then
                _usereditno = Nothing
            Else
                _usereditno = val
            End If
        End If
        If dict.TryGetValue("vatno", val) Then
            If val Is DBNull.Value Then
                _vatno = Nothing
            Else
                _vatno = val
            End If
        End If
        If dict.TryGetValue("vatamount", val) Then
            If val Is DBNull.Value Then
                _vatamount = Nothing
            Else
                _vatamount = CType(val, Decimal)
            End If
        End If
        If dict.TryGetValue("warehouseno", val) Then
            If val Is DBNull.Value Then
                _warehouseno = Nothing
            Else
                _warehouseno = val
            End If
        End If
        If dict.TryGetValue("projectno", val) Then
            If val Is DBNull.Value Then
                _projectno = Nothing
            Else
                _projectno = val
            End If
        End If
        If dict.TryGetValue("lotno", val) Then
            If val Is DBNull.Value Then
                _lotno = Nothing
            Else
                _lotno = val
            End If
        End If
        If dict.TryGetValue("currencyno", val) Then
            If val Is DBNull.Value Then
                _currencyno = Nothing
            Else
                _currencyno = val
            End If
        End If
        If dict.TryGetValue("valuation_currency_roe", val) Then
            If val Is DBNull.Value Then
                _valuation_currency_roe = Nothing
            Else
                _valuation_currency_roe = CType(val, Decimal)
            End If
        End If
        ' DBNull gives False for is_consignment.
        If dict.TryGetValue("is_consignment", val) Then
            If val Is DBNull.Value Then
                _is_consignment = Nothing
            Else
                _is_consignment = CType(val, Boolean)
            End If
        End If
    End Sub

#End Region

#Region "Public Function _ToDictionary() As Dictionary(Of String, Object)"

    ''' <summary>
    ''' Function used to quickly transfer all the data to a dictionary object.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' Emits every column under its SQL name, 33 entries to match the capacity, with values
        ' boxed straight from the fields. An empty Nullable field boxes to Nothing, not DBNull.
        ' Navigation objects are not included.
        Dim dict As New Dictionary(Of String, Object)(33)
        dict.Add("detailno", _detailno)
        dict.Add("auditno", _auditno)
        dict.Add("branchno", _branchno)
        dict.Add("costprice", _costprice)
        dict.Add("credit", _credit)
        dict.Add("dbcrno", _dbcrno)
        dict.Add("debit", _debit)
        dict.Add("description", _description)
        dict.Add("docrefno", _docrefno)
        dict.Add("editdate", _editdate)
        dict.Add("exported", _exported)
        ' The keys use the same names _FromDictionary looks up ("module", "useredit"), so this
        ' output can be fed straight back into it.
        dict.Add("module", _module_)
        dict.Add("nota", _nota)
        dict.Add("origsellingprice", _origsellingprice)
        dict.Add("qty", _qty)
        dict.Add("reference", _reference)
        dict.Add("repno", _repno)
        dict.Add("serverno", _serverno)
        dict.Add("stdate", _stdate)
        dict.Add("stockno", _stockno)
        dict.Add("suppinvno", _suppinvno)
        dict.Add("supplierno", _supplierno)
        dict.Add("unitno", _unitno)
        dict.Add("unitprice", _unitprice)
        dict.Add("useredit", _usereditno)
        dict.Add("vatno", _vatno)
        dict.Add("vatamount", _vatamount)
        dict.Add("warehouseno", _warehouseno)
        dict.Add("projectno", _projectno)
        dict.Add("lotno", _lotno)
        dict.Add("currencyno", _currencyno)
        dict.Add("valuation_currency_roe", _valuation_currency_roe)
        dict.Add("is_consignment", _is_consignment)
        Return dict
    End Function

#End Region

#Region "Public Sub _FromSQLReader(ByVal reader As IDataReader, Optional ByVal cols As List(Of String) = Nothing, Optional colidx As Dictionary(Of String, Integer) = Nothing)"

    ''' <summary>
    ''' Reads the reader's current row, looking up each column's ordinal in colIdx, which maps SQL
    ''' column names to positions. Columns absent from colIdx keep their old values, so a narrow
    ''' SELECT fills only what it returns. colIdx must not be Nothing, since TryGetValue is called
    ''' on it.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colIdx As Dictionary(Of String, Integer))
        ' icol is overwritten by each successful TryGetValue before it is used.
        Dim icol As Integer = 0
        If colIdx.TryGetValue("detailno", icol) Then
            ' IsDBNull is tested before the typed getter, since GetInt32 and the other typed
            ' getters can't return a null.
            If reader.IsDBNull(icol) Then
                _detailno = Nothing
            Else
                ' Typed getter: the column must come back as a 32-bit integer for this read to
                ' succeed.
                _detailno = reader.GetInt32(icol)
            End If
        End If
        If colIdx.TryGetValue("auditno", icol) Then
            If reader.IsDBNull(icol) Then
                _auditno = Nothing
            Else
                ' A 0 read here stays 0, unlike through the auditno setter. The cached Audit isn't
                ' cleared, which is why loadAudit also compares keys.
                _auditno = reader.GetInt32(icol)
            End If
        End If
        If colIdx.TryGetValue("branchno", icol) Then
            If reader.IsDBNull(icol) Then
                _branchno = Nothing
            Else
                _branchno = reader.GetInt32(icol)
            End If
        End If
        If colIdx.TryGetValue("costprice", icol) Then
            If reader.IsDBNull(icol) Then
                _costprice = Nothing
            Else
                ' Math.Min applies only the upper 18,4 bound. A value below the lower bound is
                ' kept, whereas the costprice setter clamps both ends.
                _costprice = Math.Min(reader.GetDecimal(icol), MaxValuePrecisionScale(18, 4))
            End If
        End If
        If colIdx.TryGetValue("credit", icol) Then
            If reader.IsDBNull(icol) Then
                _credit = Nothing
            Else
                _credit = Math.Min(reader.GetDecimal(icol), MaxValuePrecisionScale(18, 4))
            End If
        End If
        If colIdx.TryGetValue("dbcrno", icol) Then
            If reader.IsDBNull(icol) Then
                _dbcrno = Nothing
            Else
                _dbcrno = reader.GetInt32(icol)
            End If
        End If
        If colIdx.TryGetValue("debit", icol) Then
            If reader.IsDBNull(icol) Then
                _debit = Nothing
            Else
                _debit = Math.Min(reader.GetDecimal(icol), MaxValuePrecisionScale(18, 4))
            End If
        End If
        If colIdx.TryGetValue("description", icol) Then
            If reader.IsDBNull(icol) Then
                _description = Nothing
            Else
                ' Text is taken as read, with no 150-character cut.
                _description = reader.GetString(icol)
            End If
        End If
        If colIdx.TryGetValue("docrefno", icol) Then
            If reader.IsDBNull(icol) Then
                _docrefno = Nothing
            Else
                _docrefno = reader.GetInt32(icol)
            End If
        End If
        If colIdx.TryGetValue("editdate", icol) Then
            If reader.IsDBNull(icol) Then
                _editdate = Nothing
            Else
                ' GetDateTime fills the nullable date; NULL leaves it empty.
                _editdate = reader.GetDateTime(icol)
            End If
        End If
        If colIdx.TryGetValue("exported", icol) Then
            If reader.IsDBNull(icol) Then
                _exported = Nothing
            Else
                _exported = reader.GetBoolean(icol)
            End If
        End If
        If colIdx.TryGetValue("module", icol) Then
            If reader.IsDBNull(icol) Then
                _module_ = Nothing
            Else
                ' The column is read under "module" and stored in the underscored field.
                _module_ = reader.GetString(icol)
            End If
        End If
        If colIdx.TryGetValue("nota", icol) Then
            If reader.IsDBNull(icol) Then
                _nota = Nothing
            Else
                _nota = reader.GetString(icol)
            End If
        End If
        If colIdx.TryGetValue("origsellingprice", icol) Then
            If reader.IsDBNull(icol) Then
                _origsellingprice = Nothing
            Else
                ' The reader caps this price at the 12,2 upper bound, matching the setter's upper
                ' limit only.
                _origsellingprice = Math.Min(reader.GetDecimal(icol), MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colIdx.TryGetValue("qty", icol) Then
            If reader.IsDBNull(icol) Then
                _qty = Nothing
            Else
                _qty = Math.Min(reader.GetDecimal(icol), MaxValuePrecisionScale(18, 4))
            End If
        End If
        If colIdx.TryGetValue("reference", icol) Then
            If reader.IsDBNull(icol) Then
                _reference = Nothing
            Else
                _reference = reader.GetString(icol)
            End If
        End If
        If colIdx.TryGetValue("repno", icol) Then
            If reader.IsDBNull(icol) Then
                _repno = Nothing
            Else
                _repno = reader.GetInt32(icol)
            End If
        End If
        If colIdx.TryGetValue("serverno", icol) Then
            If reader.IsDBNull(icol) Then
                _serverno = Nothing
            Else
                _serverno = reader.GetInt32(icol)
            End If
        End If
        If colIdx.TryGetValue("stdate", icol) Then
            If reader.IsDBNull(icol) Then
                _stdate = Nothing
            Else
                _stdate = reader.GetDateTime(icol)
            End If
        End If
        If colIdx.TryGetValue("stockno", icol) Then
            If reader.IsDBNull(icol) Then
                _stockno = Nothing
            Else
                _stockno = reader.GetInt32(icol)
            End If
        End If
        If colIdx.TryGetValue("suppinvno", icol) Then
            If reader.IsDBNull(icol) Then
                _suppinvno = Nothing
            Else
                _suppinvno = reader.GetString(icol)
            End If
        End If
        If colIdx.TryGetValue("supplierno", icol) Then
            If reader.IsDBNull(icol) Then
                _supplierno = Nothing
            Else
                _supplierno = reader.GetInt32(icol)
            End If
        End If
        If colIdx.TryGetValue("unitno", icol) Then
            If reader.IsDBNull(icol) Then
                _unitno = Nothing
            Else
                _unitno = reader.GetInt32(icol)
            End If
        End If
        If colIdx.TryGetValue("unitprice", icol) Then
            If reader.IsDBNull(icol) Then
                _unitprice = Nothing
            Else
                ' The unit price is capped at the 12,2 upper bound, as origsellingprice is.
                _unitprice = Math.Min(reader.GetDecimal(icol), MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colIdx.TryGetValue("useredit", icol) Then
            If reader.IsDBNull(icol) Then
                _usereditno = Nothing
            Else
                ' The useredit column fills _usereditno; the cached Useredit object is not reset.
                _usereditno = reader.GetInt32(icol)
            End If
        End If
        If colIdx.TryGetValue("vatno", icol) Then
            If reader.IsDBNull(icol) Then
                _vatno = Nothing
            Else
                _vatno = reader.GetInt32(icol)
            End If
        End If
        If colIdx.TryGetValue("vatamount", icol) Then
            If reader.IsDBNull(icol) Then
                _vatamount = Nothing
            Else
                ' The VAT amount is capped at the 12,2 upper bound only.
                _vatamount = Math.Min(reader.GetDecimal(icol), MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colIdx.TryGetValue("warehouseno", icol) Then
            If reader.IsDBNull(icol) Then
                _warehouseno = Nothing
            Else
                _warehouseno = reader.GetInt32(icol)
            End If
        End If
        If colIdx.TryGetValue("projectno", icol) Then
            If reader.IsDBNull(icol) Then
                _projectno = Nothing
            Else
                _projectno = reader.GetInt32(icol)
            End If
        End If
        If colIdx.TryGetValue("lotno", icol) Then
            If reader.IsDBNull(icol) Then
                _lotno = Nothing
            Else
                _lotno = reader.GetInt32(icol)
            End If
        End If
        If colIdx.TryGetValue("currencyno", icol) Then
            If reader.IsDBNull(icol) Then
                _currencyno = Nothing
            Else
                _currencyno = reader.GetInt32(icol)
            End If
        End If
        If colIdx.TryGetValue("valuation_currency_roe", icol) Then
            If reader.IsDBNull(icol) Then
                _valuation_currency_roe = Nothing
            Else
                ' The rate is capped at the 12,2 upper bound, so a stored rate above that bound is
                ' lowered as it is read.
                _valuation_currency_roe = Math.Min(reader.GetDecimal(icol), MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colIdx.TryGetValue("is_consignment", icol) Then
            If reader.IsDBNull(icol) Then
                _is_consignment = Nothing
            Else
                ' GetBoolean fills the flag; NULL gives False.
                _is_consignment = reader.GetBoolean(icol)
            End If
        End If

    End Sub

#End Region

End Class

End Namespace
