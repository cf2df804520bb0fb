Imports System.Runtime.Serialization
Imports Newtonsoft.Json
Imports System.ComponentModel

Imports melredor.Common
Imports melredor.Employee

Namespace DD.GL
''' <summary>
''' One GLDETAIL row. Each nullable *no key has a lazily loaded parent object: Account, Audit,
''' Branch, Useredit, Vat, Vatrekon and Project. The setters validate, clamp or truncate input and
''' report real changes through PropertyHasChanged.
''' </summary>
<System.Serializable()> _
<DataContract()> _
Public Class Gldetail
	Inherits DDbase


    ''' <summary>
    ''' Name of the Data Table used in the database that holds Gldetail data
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
		Get
			' Table name used for every database operation on this type.
			Return "GLDETAIL"
		End Get
	End Property

    ''' <summary>
    ''' Returns the Primary Key value for this GLDETAIL
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
		Get
			' Boxes detailno as Object for the generic DDbase code.
			Return detailno
		End Get
		Set(value as Object)
            ' Goes through the detailno setter, so PropertyModify and change notification run.
            ' CInt rounds a fractional value to the nearest even integer and throws on text that
            ' is not numeric.
            detailno = CInt(value)
		End Set
	End Property

    ''' <summary>
    ''' Returns the name of the column that is the Primary Key for this GLDETAIL
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
		Get
            ' Must match the key "detailno" used in _FromDictionary and _FromSQLReader.
            Return "detailno"
		End Get
    End Property

    ''' <summary>
    ''' Primary Key for the table.
    ''' </summary>
    Public ReadOnly Property detailno_NiceID() As String
		Get
			' Plain decimal text of the key, e.g. 42 gives "42".
			Return detailno.ToString
		End Get
    End Property

    ''' <summary>
    ''' Primary Key for the table.
    ''' </summary>
    <DataMember()> _
	Public Overridable Property detailno() As Integer
        Get
            Return _detailno
        End Get
        Set(value As Integer)
            ' The primary key has no zero mapping or existence check, unlike the parent keys.
            Dim doChange As Boolean = False
            'check setter code for this property
            Dim newValue = PropertyModify("detailno", value) 'call property modifier code
            ' PropertyModify returns Object; CInt converts it back and throws if that is not
            ' possible.
            value = CInt(newValue) 'Ensure new value is of the correct type
            ' Notification fires only when the stored value actually differs.
            If _detailno <> value Then doChange = True
            If doChange Then
                _detailno = value
                PropertyHasChanged("detailno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Key of the parent GLACCOUNT.
    ''' </summary>
    <DataMember()> _
	Public Overridable Property accountno() as Nullable(Of Integer)
        Get
            Return _accountno
        End Get
        Set(value as Nullable(Of Integer))
            ' A key of 0 is treated as "no account" and becomes Nothing before PropertyModify sees
            ' it. When value is already Nothing the comparison yields Nothing, which If treats as
            ' False.
            If value = 0 then value = Nothing
            Dim doChange as Boolean = False
            'check setter code for this property
            Dim newValue = PropertyModify("accountno", value) 'call property modifier code
            ' The modifier's result is converted back to Nullable(Of Integer). A 0 returned at
            ' this point is kept, since the zero mapping ran earlier.
            value = CType(newValue,Nullable(of Integer)) 'Ensure new value is of the correct type
            If value Is Nothing Then
                If _accountno IsNot Nothing Then doChange = True
            Else
                ' Nullable Equals compares values, so setting the same key twice raises no
                ' notification.
                If Not value.Equals(_accountno) Then doChange = True
            End If
            If doChange Then
                ' The lookup runs only when a data context is attached, the new key is not
                ' Nothing, the context is not loading and __checkForeignExists is set. "And" is
                ' not short-circuit, but both operands are plain Booleans. The throw comes before
                ' any field is touched, so on failure the old key and the loaded Account stay as
                ' they were.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.GL.Glaccount)(value) Then
                    Throw New DatabaseNotFoundException(String.format("GLACCOUNT #{0} Does Not Exist In Database [Gldetail]",value))
                End If
                ' Drops the loaded parent before storing the new key so Account cannot return the
                ' GLACCOUNT of the previous key.
                _Account = Nothing
                _accountno = value
                PropertyHasChanged("accountno")
            End If 
        End Set
    End Property
    ''' <summary>
    ''' Reference to the parent GLACCOUNT (as Account). Use loadAccount() to load the GLACCOUNT.
    ''' </summary>
    <ComponentModel.Browsable(True)> _
    <JsonIgnore()> _
    <IgnoreDataMember()> _
    Public Overridable ReadOnly Property Account As melredor.GL.Glaccount
        Get
            ' No key means no parent, and nothing is loaded or thrown.
            If _accountno Is Nothing Then Return Nothing
            ' A missing parent is loaded on demand only when __AutoLoad is on. Otherwise callers
            ' must call loadAccount first or get the exception below.
            If _Account Is Nothing Then
                If __AutoLoad Then
                    loadAccount()
                Else
                    Throw New Exception("Attempted to access Account before calling loadAccount [GLACCOUNT]")
                End If
            End If
            Return _Account
        end Get
    End Property
    ''' <summary>
    ''' The value of accountno as text.
    ''' </summary>
    Public ReadOnly Property accountno_NiceID() As String
        Get
            ' Nothing when no account is linked, otherwise the key as decimal text.
            If accountno Is Nothing Then Return Nothing
            Return accountno.ToString
        End Get
    End Property
    ''' <summary>
    ''' Unassociates the object in Account without saving the state of this object.
    ''' </summary>      
    Public Sub unloadAccount()
        ' Only drops the loaded object; accountno and the change state are untouched.
        _Account = Nothing
    End Sub
    ''' <summary>
    ''' Loads the reference property Account with the parent object in accountno
    ''' </summary>
    ''' <param name="reload">Determines whether to load the object from the database or from the Objectspace if it is already loaded, default=False</param>
    ''' <param name="cached">if True, then try and load the object from the Objectspace before trying to load it from the database</param>
    Public Sub loadAccount(Optional reload as Boolean = False, Optional cached as Boolean = False)
        ' Takes a local copy of the context so the checks and the load use the same instance.
        Dim ddx = _ddx
        If ddx Is Nothing Then
            ' With AutoLoad on and no context, this returns silently. The Account getter then
            ' returns Nothing even though accountno holds a key.
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadAccount")
        End If
        ' Clearing the key also clears any loaded parent here.
        If _accountno Is Nothing Then
            _Account = Nothing
            Exit Sub
        End If
        ' Returns early only when a parent is loaded, reload is False and the loaded parent's key
        ' still equals _accountno. A loaded parent whose key differs is replaced even without
        ' reload. The repeated "_Account IsNot Nothing" inside the Not is already guaranteed by
        ' the first test.
        If _Account IsNot Nothing AndAlso (Not reload) AndAlso Not (_Account IsNot Nothing AndAlso _Account.__primarykey <> _accountno) then Exit Sub
        ' cached asks the context for the object already held in its Objectspace before going to
        ' the database.
        If cached Then
            _Account = ddx.LoadCached(Of melredor.GL.Glaccount)(_accountno)
        Else
            _Account = ddx.Load(Of melredor.GL.Glaccount)(_accountno)
        End If
    End Sub
    ''' <summary>
    ''' Associates an object as a reference to this object and sets accountno to its primary key. <example>c.setAccount(p) sets c.accountno to match p.accountno.</example> 
    ''' </summary>
    Public Sub setAccount(ByVal ob As melredor.GL.Glaccount)
        ' Sets the link from an object instead of a key. It skips PropertyModify and the existence
        ' check that the accountno setter runs. The first block only decides hasChanged when ob is
        ' Nothing: then the notification fires whenever nothing was loaded or a different object
        ' was loaded.
        Dim hasChanged As Boolean
        If isloadedAccount() Then
            ' isloadedAccount is True here, so the Account getter returns _Account without
            ' loading.
            If Account IsNot ob Then
                hasChanged = True
            Else
                hasChanged = False
            End If
        Else
            hasChanged = True
        End If
        ' The loaded object is replaced before the key is updated.
        _Account = ob
        ' Passing Nothing clears both the object and the key.
        If ob Is Nothing Then
            _accountno = Nothing
        Else
            ' When the keys already match, no notification is raised even if ob is a different
            ' instance from the one loaded before.
            If _accountno IsNot Nothing AndAlso _accountno = ob.__primarykey Then
                hasChanged = False
            Else
                ' Convert.ToInt32 throws if the parent's key cannot be converted or lies outside
                ' the Int32 range. In that case _Account has already been set to ob.
                _accountno = Convert.ToInt32(ob.__primarykey)
                hasChanged = True
            End If
        End If
        ' Notification uses the name "accountno", matching the accountno setter.
        If hasChanged Then
            PropertyHasChanged("accountno")
        End If
    End Sub
    ''' <summary>
    ''' Check if the reference object for Account is currently loaded.
    ''' </summary>
    Public Function isloadedAccount() As Boolean
        ' Reports only whether a parent object is held, not whether its key still matches
        ' accountno.
        If _Account Is Nothing Then Return False
    	Return True
    End Function
    
    ''' <summary>
    ''' audit number
    ''' </summary>
    <DataMember()> _
	Public Overridable Property auditno() as Nullable(Of Integer)
        Get
            Return _auditno
        End Get
        Set(value as Nullable(Of Integer))
            ' auditno follows the same rules as accountno: 0 becomes Nothing, and a new key must
            ' exist in C_AUDIT_TRAIL when checking is on.
            If value = 0 then value = Nothing
            Dim doChange as Boolean = False
            'check setter code for this property
            Dim newValue = PropertyModify("auditno", value) 'call property modifier code
            value = CType(newValue,Nullable(of Integer)) 'Ensure new value is of the correct type
            If value Is Nothing Then
                If _auditno IsNot Nothing Then doChange = True
            Else
                If Not value.Equals(_auditno) Then doChange = True
            End If
            If doChange Then
                ' Same existence rule as accountno, applied against C_AUDIT_TRAIL.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Common.C_Audit_Trail)(value) Then
                    Throw New DatabaseNotFoundException(String.format("C_AUDIT_TRAIL #{0} Does Not Exist In Database [Gldetail]",value))
                End If
                _Audit = Nothing
                _auditno = value
                PropertyHasChanged("auditno")
            End If 
        End Set
    End Property
    ''' <summary>
    ''' Reference to the parent C_AUDIT_TRAIL (as Audit). Use loadAudit() to load the C_AUDIT_TRAIL.
    ''' </summary>
    <ComponentModel.Browsable(True)> _
    <JsonIgnore()> _
    <IgnoreDataMember()> _
    Public Overridable ReadOnly Property Audit As melredor.Common.C_Audit_Trail
        Get
            If _auditno Is Nothing Then Return Nothing
            If _Audit Is Nothing Then
                If __AutoLoad Then
                    loadAudit()
                Else
                    Throw New Exception("Attempted to access Audit before calling loadAudit [C_AUDIT_TRAIL]")
                End If
            End If
            Return _Audit
        end Get
    End Property
    ''' <summary>
    ''' The value of auditno as text.
    ''' </summary>
    Public ReadOnly Property auditno_NiceID() As String
        Get
            If auditno Is Nothing Then Return Nothing
            Return auditno.ToString
        End Get
    End Property
    ''' <summary>
    ''' Unassociates the object in Audit without saving the state of this object.
    ''' </summary>      
    Public Sub unloadAudit()
        _Audit = Nothing
    End Sub
    ''' <summary>
    ''' Loads the reference property Audit with the parent object in auditno
    ''' </summary>
    ''' <param name="reload">Determines whether to load the object from the database or from the Objectspace if it is already loaded, default=False</param>
    ''' <param name="cached">if True, then try and load the object from the Objectspace before trying to load it from the database</param>
    Public Sub loadAudit(Optional reload as Boolean = False, Optional cached as Boolean = False)
        Dim ddx = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadAudit")
        End If
        If _auditno Is Nothing Then
            _Audit = Nothing
            Exit Sub
        End If
        ' Same reload rule as loadAccount: a loaded audit entry with a different key is reloaded.
        If _Audit IsNot Nothing AndAlso (Not reload) AndAlso Not (_Audit IsNot Nothing AndAlso _Audit.__primarykey <> _auditno) then Exit Sub
        If cached Then
            _Audit = ddx.LoadCached(Of melredor.Common.C_Audit_Trail)(_auditno)
        Else
            _Audit = ddx.Load(Of melredor.Common.C_Audit_Trail)(_auditno)
        End If
    End Sub
    ''' <summary>
    ''' Associates an object as a reference to this object and sets auditno to its primary key. <example>c.setAudit(p) sets c.auditno to match p.auditno.</example> 
    ''' </summary>
    Public Sub setAudit(ByVal ob As melredor.Common.C_Audit_Trail)
        ' Same key-based change rules as setAccount, without PropertyModify or existence check.
        Dim hasChanged As Boolean
        If isloadedAudit() Then
            If Audit IsNot ob Then
                hasChanged = True
            Else
                hasChanged = False
            End If
        Else
            hasChanged = True
        End If
        _Audit = ob
        If ob Is Nothing Then
            _auditno = Nothing
        Else
            If _auditno IsNot Nothing AndAlso _auditno = ob.__primarykey Then
                hasChanged = False
            Else
                _auditno = Convert.ToInt32(ob.__primarykey)
                hasChanged = True
            End If
        End If
        If hasChanged Then
            PropertyHasChanged("auditno")
        End If
    End Sub
    ''' <summary>
    ''' Check if the reference object for Audit is currently loaded.
    ''' </summary>
    Public Function isloadedAudit() As Boolean
        If _Audit Is Nothing Then Return False
    	Return True
    End Function
    
    ''' <summary>
    ''' Branch number.
    ''' </summary>
    <DataMember()> _
	Public Overridable Property branchno() as Nullable(Of Integer)
        Get
            Return _branchno
        End Get
        Set(value as Nullable(Of Integer))
            ' branchno follows the accountno rules, checked against C_BRANCHES.
            If value = 0 then value = Nothing
            Dim doChange as Boolean = False
            'check setter code for this property
            Dim newValue = PropertyModify("branchno", value) 'call property modifier code
            value = CType(newValue,Nullable(of Integer)) 'Ensure new value is of the correct type
            If value Is Nothing Then
                If _branchno IsNot Nothing Then doChange = True
            Else
                If Not value.Equals(_branchno) Then doChange = True
            End If
            If doChange Then
                ' Same existence rule as accountno, applied against C_BRANCHES.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Common.C_Branches)(value) Then
                    Throw New DatabaseNotFoundException(String.format("C_BRANCHES #{0} Does Not Exist In Database [Gldetail]",value))
                End If
                _Branch = Nothing
                _branchno = value
                PropertyHasChanged("branchno")
            End If 
        End Set
    End Property
    ''' <summary>
    ''' Reference to the parent C_BRANCHES (as Branch). Use loadBranch() to load the C_BRANCHES.
    ''' </summary>
    <ComponentModel.Browsable(True)> _
    <JsonIgnore()> _
    <IgnoreDataMember()> _
    Public Overridable ReadOnly Property Branch As melredor.Common.C_Branches
        Get
            If _branchno Is Nothing Then Return Nothing
            If _Branch Is Nothing Then
                If __AutoLoad Then
                    loadBranch()
                Else
                    Throw New Exception("Attempted to access Branch before calling loadBranch [C_BRANCHES]")
                End If
            End If
            Return _Branch
        end Get
    End Property
    ''' <summary>
    ''' The value of branchno as text.
    ''' </summary>
    Public ReadOnly Property branchno_NiceID() As String
        Get
            If branchno Is Nothing Then Return Nothing
            Return branchno.ToString
        End Get
    End Property
    ''' <summary>
    ''' Unassociates the object in Branch without saving the state of this object.
    ''' </summary>      
    Public Sub unloadBranch()
        _Branch = Nothing
    End Sub
    ''' <summary>
    ''' Loads the reference property Branch with the parent object in branchno
    ''' </summary>
    ''' <param name="reload">Determines whether to load the object from the database or from the Objectspace if it is already loaded, default=False</param>
    ''' <param name="cached">if True, then try and load the object from the Objectspace before trying to load it from the database</param>
    Public Sub loadBranch(Optional reload as Boolean = False, Optional cached as Boolean = False)
        Dim ddx = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadBranch")
        End If
        If _branchno Is Nothing Then
            _Branch = Nothing
            Exit Sub
        End If
        ' Same reload rule as loadAccount.
        If _Branch IsNot Nothing AndAlso (Not reload) AndAlso Not (_Branch IsNot Nothing AndAlso _Branch.__primarykey <> _branchno) then Exit Sub
        If cached Then
            _Branch = ddx.LoadCached(Of melredor.Common.C_Branches)(_branchno)
        Else
            _Branch = ddx.Load(Of melredor.Common.C_Branches)(_branchno)
        End If
    End Sub
    ''' <summary>
    ''' Associates an object as a reference to this object and sets branchno to its primary key. <example>c.setBranch(p) sets c.branchno to match p.branchno.</example> 
    ''' </summary>
    Public Sub setBranch(ByVal ob As melredor.Common.C_Branches)
        ' Same key-based change rules as setAccount.
        Dim hasChanged As Boolean
        If isloadedBranch() Then
            If Branch IsNot ob Then
                hasChanged = True
            Else
                hasChanged = False
            End If
        Else
            hasChanged = True
        End If
        _Branch = ob
        If ob Is Nothing Then
            _branchno = Nothing
        Else
            If _branchno IsNot Nothing AndAlso _branchno = ob.__primarykey Then
                hasChanged = False
            Else
                _branchno = Convert.ToInt32(ob.__primarykey)
                hasChanged = True
            End If
        End If
        If hasChanged Then
            PropertyHasChanged("branchno")
        End If
    End Sub
    ''' <summary>
    ''' Check if the reference object for Branch is currently loaded.
    ''' </summary>
    Public Function isloadedBranch() As Boolean
        If _Branch Is Nothing Then Return False
    	Return True
    End Function
    
    ''' <summary>
    ''' Date  The date the row was created.
    ''' </summary>
    <DataMember()> _
	Public Overridable Property createdate() as Nullable(Of Date)
        Get
            Return _createdate
        End Get
        Set(value as Nullable(Of Date))
            ' Dates have no range check or conversion beyond the nullable cast.
            Dim doChange as Boolean = False
            'check setter code for this property
            Dim newValue = PropertyModify("createdate", value) 'call property modifier code
            value = CType(newValue,Nullable(of Date)) 'Ensure new value is of the correct type
            ' Nullable Equals compares the full DateTime, so a change in the time part alone
            ' counts as a change.
            If value Is Nothing Then
                If _createdate IsNot Nothing Then doChange = True
            Else
                If Not value.Equals(_createdate) Then doChange = True
            End If
            If doChange Then
                _createdate = value
                PropertyHasChanged("createdate")
            End If 
        End Set
    End Property
    ''' <summary>
    ''' Credit amount  Up to 14 digits with two decimal places.
    ''' </summary>
    <DataMember()> _
	Public Overridable Property credit() As Decimal
        Get
            Return _credit
        End Get
        Set(value As Decimal)
            Dim doChange As Boolean = False
            ' Amounts beyond the column's precision (14 digits, 2 after the point) are clamped to
            ' the limit, except while the context is loading. Clamping happens before
            ' PropertyModify, so whatever the modifier returns is stored without a second range
            ' check.
            If value > Main.MaxValuePrecisionScale(14, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(14, 2)
            End If
            ' Same rule for the lower bound: a value below the minimum becomes the minimum itself.
            If value < Main.MinValuePrecisionScale(14, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(14, 2)
            End If
            'check setter code for this property
            Dim newValue = PropertyModify("credit", value) 'call property modifier code
            ' PropertyModify returns Object, so the result is converted back. A value CDec cannot
            ' convert throws InvalidCastException.
            value = CDec(newValue) 'Ensure new value is of the correct type
            If _credit <> value Then doChange = True
            If doChange Then
                _credit = value
                PropertyHasChanged("credit")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Debit/Credit reference number?
    ''' </summary>
    <DataMember()> _
	Public Overridable Property dbcrno() As Integer
        Get
            Return _dbcrno
        End Get
        Set(value As Integer)
            Dim doChange As Boolean = False
            'check setter code for this property
            Dim newValue = PropertyModify("dbcrno", value) 'call property modifier code
            value = CInt(newValue) 'Ensure new value is of the correct type
            If _dbcrno <> value Then doChange = True
            If doChange Then
                _dbcrno = value
                PropertyHasChanged("dbcrno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Debit amount  Up to 14 digits with two decimal places.
    ''' </summary>
    <DataMember()> _
	Public Overridable Property debit() As Decimal
        Get
            Return _debit
        End Get
        Set(value As Decimal)
            Dim doChange As Boolean = False
            ' Same clamping rules as credit, to 14 digits with 2 after the point.
            If value > Main.MaxValuePrecisionScale(14, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(14, 2)
            End If
            If value < Main.MinValuePrecisionScale(14, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(14, 2)
            End If
            'check setter code for this property
            Dim newValue = PropertyModify("debit", value) 'call property modifier code
            value = CDec(newValue) 'Ensure new value is of the correct type
            If _debit <> value Then doChange = True
            If doChange Then
                _debit = value
                PropertyHasChanged("debit")
            End If
        End Set
    End Property
    ''' <summary>
    ''' A description of the transaction.
    ''' </summary>
    <DataMember()> _
	Public Overridable Property description() as String
        Get
            Return _description
        End Get
        Set(value as String)
            Dim doChange as Boolean = False
            ' Text longer than the column is cut to 150 characters; for example a 200-character
            ' string keeps its first 150. doChange is forced to True on truncation, so a
            ' notification is raised even when the cut text equals the current value.
            If value IsNot Nothing Then 
                If value.Length > 150 Then
                    value = value.Substring(0, 150)
                    doChange = True
                End If 
            End If 
            'check setter code for this property
            Dim newValue = PropertyModify("description", value) 'call property modifier code
            value = CType(newValue,String) 'Ensure new value is of the correct type
            If value Is Nothing Then
                If _description IsNot Nothing Then doChange = True
            Else
                ' String.Equals is ordinal and case-sensitive, so a change of letter case alone
                ' counts as a change.
                If Not value.Equals(_description) Then doChange = True
            End If
            If doChange Then
                _description = value
                PropertyHasChanged("description")
            End If 
        End Set
    End Property
    ''' <summary>
    ''' Reference number used to group transactions.
    ''' </summary>
    <DataMember()> _
	Public Overridable Property docrefno() As Integer
        Get
            Return _docrefno
        End Get
        Set(value As Integer)
            Dim doChange As Boolean = False
            'check setter code for this property
            Dim newValue = PropertyModify("docrefno", value) 'call property modifier code
            value = CInt(newValue) 'Ensure new value is of the correct type
            If _docrefno <> value Then doChange = True
            If doChange Then
                _docrefno = value
                PropertyHasChanged("docrefno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' sequence Number
    ''' </summary>
    <DataMember()> _
	Public Overridable Property seqno() As Integer
        Get
            Return _seqno
        End Get
        Set(value As Integer)
            Dim doChange As Boolean = False
            'check setter code for this property
            Dim newValue = PropertyModify("seqno", value) 'call property modifier code
            value = CInt(newValue) 'Ensure new value is of the correct type
            If _seqno <> value Then doChange = True
            If doChange Then
                _seqno = value
                PropertyHasChanged("seqno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Datetime timestamp for editing the row.
    ''' </summary>
    <DataMember()> _
	Public Overridable Property editdate() as Nullable(Of Date)
        Get
            Return _editdate
        End Get
        Set(value as Nullable(Of Date))
            Dim doChange as Boolean = False
            'check setter code for this property
            Dim newValue = PropertyModify("editdate", value) 'call property modifier code
            value = CType(newValue,Nullable(of Date)) 'Ensure new value is of the correct type
            If value Is Nothing Then
                If _editdate IsNot Nothing Then doChange = True
            Else
                If Not value.Equals(_editdate) Then doChange = True
            End If
            If doChange Then
                _editdate = value
                PropertyHasChanged("editdate")
            End If 
        End Set
    End Property
    ''' <summary>
    ''' exported.
    ''' </summary>
    <DataMember()> _
	Public Overridable Property exported() As Integer
        Get
            Return _exported
        End Get
        Set(value As Integer)
            Dim doChange As Boolean = False
            'check setter code for this property
            Dim newValue = PropertyModify("exported", value) 'call property modifier code
            value = CInt(newValue) 'Ensure new value is of the correct type
            If _exported <> value Then doChange = True
            If doChange Then
                _exported = value
                PropertyHasChanged("exported")
            End If
        End Set
    End Property
    ''' <summary>
    ''' General ledger date.
    ''' </summary>
    <DataMember()> _
	Public Overridable Property gldate() as Nullable(Of Date)
        Get
            Return _gldate
        End Get
        Set(value as Nullable(Of Date))
            Dim doChange as Boolean = False
            'check setter code for this property
            Dim newValue = PropertyModify("gldate", value) 'call property modifier code
            value = CType(newValue,Nullable(of Date)) 'Ensure new value is of the correct type
            If value Is Nothing Then
                If _gldate IsNot Nothing Then doChange = True
            Else
                If Not value.Equals(_gldate) Then doChange = True
            End If
            If doChange Then
                _gldate = value
                PropertyHasChanged("gldate")
            End If 
        End Set
    End Property
    ''' <summary>
    ''' The module_.
    ''' </summary>
    <DataMember()> _
	Public Overridable Property module_() as String
        Get
            Return _module_
        End Get
        Set(value as String)
            Dim doChange as Boolean = False
            ' module_ is limited to 255 characters, with the same forced notification on
            ' truncation.
            If value IsNot Nothing Then 
                If value.Length > 255 Then
                    value = value.Substring(0, 255)
                    doChange = True
                End If 
            End If 
            'check setter code for this property
            Dim newValue = PropertyModify("module_", value) 'call property modifier code
            value = CType(newValue,String) 'Ensure new value is of the correct type
            If value Is Nothing Then
                If _module_ IsNot Nothing Then doChange = True
            Else
                If Not value.Equals(_module_) Then doChange = True
            End If
            If doChange Then
                _module_ = value
                PropertyHasChanged("module_")
            End If 
        End Set
    End Property
    ''' <summary>
    ''' Additional note.
    ''' </summary>
    <DataMember()> _
	Public Overridable Property nota() as String
        Get
            Return _nota
        End Get
        Set(value as String)
            Dim doChange as Boolean = False
            ' nota is limited to 255 characters, with the same forced notification on truncation.
            If value IsNot Nothing Then 
                If value.Length > 255 Then
                    value = value.Substring(0, 255)
                    doChange = True
                End If 
            End If 
            'check setter code for this property
            Dim newValue = PropertyModify("nota", value) 'call property modifier code
            value = CType(newValue,String) 'Ensure new value is of the correct type
            If value Is Nothing Then
                If _nota IsNot Nothing Then doChange = True
            Else
                If Not value.Equals(_nota) Then doChange = True
            End If
            If doChange Then
                _nota = value
                PropertyHasChanged("nota")
            End If 
        End Set
    End Property
    ''' <summary>
    ''' Has the transaction been reconciled to the bank statement records.
    ''' </summary>
    <DataMember()> _
	Public Overridable Property reconciled() As Boolean
        Get
            Return _reconciled
        End Get
        Set(value As Boolean)
            Dim doChange As Boolean = False
            'check setter code for this property
            Dim newValue = PropertyModify("reconciled", value) 'call property modifier code
            ' CBool throws if the modifier returns something not convertible to Boolean.
            value = CBool(newValue) 'Ensure new value is of the correct type
            If _reconciled <> value Then doChange = True
            If doChange Then
                _reconciled = value
                PropertyHasChanged("reconciled")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Purchase document reference
    ''' </summary>
    <DataMember()> _
	Public Overridable Property reference() as String
        Get
            Return _reference
        End Get
        Set(value as String)
            Dim doChange as Boolean = False
            ' reference is limited to 40 characters, with the same forced notification on
            ' truncation.
            If value IsNot Nothing Then 
                If value.Length > 40 Then
                    value = value.Substring(0, 40)
                    doChange = True
                End If 
            End If 
            'check setter code for this property
            Dim newValue = PropertyModify("reference", value) 'call property modifier code
            value = CType(newValue,String) 'Ensure new value is of the correct type
            If value Is Nothing Then
                If _reference IsNot Nothing Then doChange = True
            Else
                If Not value.Equals(_reference) Then doChange = True
            End If
            If doChange Then
                _reference = value
                PropertyHasChanged("reference")
            End If 
        End Set
    End Property
    ''' <summary>
    ''' reversal for
    ''' </summary>
    <DataMember()> _
	Public Overridable Property reversal_for_auditno() As Integer
        Get
            Return _reversal_for_auditno
        End Get
        Set(value As Integer)
            ' Plain Integer, not a checked link: 0 is stored as 0 and no C_AUDIT_TRAIL lookup is
            ' made, unlike auditno.
            Dim doChange As Boolean = False
            'check setter code for this property
            Dim newValue = PropertyModify("reversal_for_auditno", value) 'call property modifier code
            value = CInt(newValue) 'Ensure new value is of the correct type
            If _reversal_for_auditno <> value Then doChange = True
            If doChange Then
                _reversal_for_auditno = value
                PropertyHasChanged("reversal_for_auditno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' reversed by
    ''' </summary>
    <DataMember()> _
	Public Overridable Property reversed_by_auditno() As Integer
        Get
            Return _reversed_by_auditno
        End Get
        Set(value As Integer)
            Dim doChange As Boolean = False
            'check setter code for this property
            Dim newValue = PropertyModify("reversed_by_auditno", value) 'call property modifier code
            value = CInt(newValue) 'Ensure new value is of the correct type
            If _reversed_by_auditno <> value Then doChange = True
            If doChange Then
                _reversed_by_auditno = value
                PropertyHasChanged("reversed_by_auditno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' SERVERNO.
    ''' </summary>
    <DataMember()> _
	Public Overridable Property serverno() As Integer
        Get
            Return _serverno
        End Get
        Set(value As Integer)
            ' Plain Integer with no range check or existence check.
            Dim doChange As Boolean = False
            'check setter code for this property
            Dim newValue = PropertyModify("serverno", value) 'call property modifier code
            value = CInt(newValue) 'Ensure new value is of the correct type
            If _serverno <> value Then doChange = True
            If doChange Then
                _serverno = value
                PropertyHasChanged("serverno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Key of the EMPLOYEES row for the user of the row.
    '''</summary>      
    <DataMember()> _
	Public Overridable Property usereditno() as Nullable(Of Integer)
        Get
            Return _usereditno
        End Get
        Set(value as Nullable(Of Integer))
            ' usereditno follows the accountno rules, checked against EMPLOYEES. Its dictionary
            ' and reader column is "useredit".
            If value = 0 then value = Nothing
            Dim doChange as Boolean = False
            'check setter code for this property
            Dim newValue = PropertyModify("usereditno", value) 'call property modifier code
            value = CType(newValue,Nullable(of Integer)) 'Ensure new value is of the correct type
            If value Is Nothing Then
                If _usereditno IsNot Nothing Then doChange = True
            Else
                If Not value.Equals(_usereditno) Then doChange = True
            End If
            If doChange Then
                ' Same existence rule as accountno, applied against EMPLOYEES.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Employee.Employees)(value) Then
                    Throw New DatabaseNotFoundException(String.format("EMPLOYEES #{0} Does Not Exist In Database [Gldetail]",value))
                End If
                _Useredit = Nothing
                _usereditno = value
                PropertyHasChanged("usereditno")
            End If 
        End Set
    End Property
    ''' <summary>
    ''' Reference to the parent EMPLOYEES (as Useredit). Use loadUseredit() to load the EMPLOYEES.
    ''' </summary>
    <ComponentModel.Browsable(True)> _
    <JsonIgnore()> _
    <IgnoreDataMember()> _
    Public Overridable ReadOnly Property Useredit As melredor.Employee.Employees
        Get
            If _usereditno Is Nothing Then Return Nothing
            If _Useredit Is Nothing Then
                If __AutoLoad Then
                    loadUseredit()
                Else
                    Throw New Exception("Attempted to access Useredit before calling loadUseredit [EMPLOYEES]")
                End If
            End If
            Return _Useredit
        end Get
    End Property
    ''' <summary>
    ''' The value of usereditno as text.
    ''' </summary>
    Public ReadOnly Property usereditno_NiceID() As String
        Get
            If usereditno Is Nothing Then Return Nothing
            Return usereditno.ToString
        End Get
    End Property
    ''' <summary>
    ''' Unassociates the object in Useredit without saving the state of this object.
    ''' </summary>      
    Public Sub unloadUseredit()
        _Useredit = Nothing
    End Sub
    ''' <summary>
    ''' Loads the reference property Useredit with the parent object in usereditno
    ''' </summary>
    ''' <param name="reload">Determines whether to load the object from the database or from the Objectspace if it is already loaded, default=False</param>
    ''' <param name="cached">if True, then try and load the object from the Objectspace before trying to load it from the database</param>
    Public Sub loadUseredit(Optional reload as Boolean = False, Optional cached as Boolean = False)
        Dim ddx = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadUseredit")
        End If
        If _usereditno Is Nothing Then
            _Useredit = Nothing
            Exit Sub
        End If
        If _Useredit IsNot Nothing AndAlso (Not reload) AndAlso Not (_Useredit IsNot Nothing AndAlso _Useredit.__primarykey <> _usereditno) then Exit Sub
        If cached Then
            _Useredit = ddx.LoadCached(Of melredor.Employee.Employees)(_usereditno)
        Else
            _Useredit = ddx.Load(Of melredor.Employee.Employees)(_usereditno)
        End If
    End Sub
    ''' <summary>
    ''' Associates an object as a reference to this object and sets usereditno to its primary key. <example>c.setUseredit(p) sets c.usereditno to match p.usereditno.</example> 
    ''' </summary>
    Public Sub setUseredit(ByVal ob As melredor.Employee.Employees)
        Dim hasChanged As Boolean
        If isloadedUseredit() Then
            If Useredit IsNot ob Then
                hasChanged = True
            Else
                hasChanged = False
            End If
        Else
            hasChanged = True
        End If
        _Useredit = ob
        If ob Is Nothing Then
            _usereditno = Nothing
        Else
            If _usereditno IsNot Nothing AndAlso _usereditno = ob.__primarykey Then
                hasChanged = False
            Else
                _usereditno = Convert.ToInt32(ob.__primarykey)
                hasChanged = True
            End If
        End If
        If hasChanged Then
            PropertyHasChanged("usereditno")
        End If
    End Sub
    ''' <summary>
    ''' Check if the reference object for Useredit is currently loaded.
    ''' </summary>
    Public Function isloadedUseredit() As Boolean
        If _Useredit Is Nothing Then Return False
    	Return True
    End Function
    
    ''' <summary>
    ''' vat amount  Up to 12 digits with two decimal places.
    ''' </summary>
    <DataMember()> _
	Public Overridable Property vatamount() As Decimal
        Get
            Return _vatamount
        End Get
        Set(value As Decimal)
            Dim doChange As Boolean = False
            ' vatamount is clamped to the (12, 2) limits, two digits narrower than credit and
            ' debit.
            If value > Main.MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MaxValuePrecisionScale(12, 2)
            End If
            If value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = Main.MinValuePrecisionScale(12, 2)
            End If
            'check setter code for this property
            Dim newValue = PropertyModify("vatamount", value) 'call property modifier code
            value = CDec(newValue) 'Ensure new value is of the correct type
            If _vatamount <> value Then doChange = True
            If doChange Then
                _vatamount = value
                PropertyHasChanged("vatamount")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Key of the parent C_VATTABLE.
    '''</summary>      
    <DataMember()> _
	Public Overridable Property vatno() as Nullable(Of Integer)
        Get
            Return _vatno
        End Get
        Set(value as Nullable(Of Integer))
            ' vatno follows the accountno rules, checked against C_VATTABLE.
            If value = 0 then value = Nothing
            Dim doChange as Boolean = False
            'check setter code for this property
            Dim newValue = PropertyModify("vatno", value) 'call property modifier code
            value = CType(newValue,Nullable(of Integer)) 'Ensure new value is of the correct type
            If value Is Nothing Then
                If _vatno IsNot Nothing Then doChange = True
            Else
                If Not value.Equals(_vatno) Then doChange = True
            End If
            If doChange Then
                ' Same existence rule as accountno, applied against C_VATTABLE.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Common.C_Vattable)(value) Then
                    Throw New DatabaseNotFoundException(String.format("C_VATTABLE #{0} Does Not Exist In Database [Gldetail]",value))
                End If
                _Vat = Nothing
                _vatno = value
                PropertyHasChanged("vatno")
            End If 
        End Set
    End Property
    ''' <summary>
    ''' Reference to the parent C_VATTABLE (as Vat). Use loadVat() to load the C_VATTABLE.
    ''' </summary>
    <ComponentModel.Browsable(True)> _
    <IgnoreDataMember()> _
    <JsonIgnore()> _
    Public Overridable ReadOnly Property Vat As melredor.Common.C_Vattable
        Get
            If _vatno Is Nothing Then Return Nothing
            If _Vat Is Nothing Then
                If __AutoLoad Then
                    loadVat()
                Else
                    Throw New Exception("Attempted to access Vat before calling loadVat [C_VATTABLE]")
                End If
            End If
            Return _Vat
        end Get
    End Property
    ''' <summary>
    ''' The value of vatno as text.
    ''' </summary>
    Public ReadOnly Property vatno_NiceID() As String
        Get
            If vatno Is Nothing Then Return Nothing
            Return vatno.ToString
        End Get
    End Property
    ''' <summary>
    ''' Unassociates the object in Vat without saving the state of this object.
    ''' </summary>      
    Public Sub unloadVat()
        _Vat = Nothing
    End Sub
    ''' <summary>
    ''' Loads the reference property Vat with the parent object in vatno
    ''' </summary>
    ''' <param name="reload">Determines whether to load the object from the database or from the Objectspace if it is already loaded, default=False</param>
    ''' <param name="cached">if True, then try and load the object from the Objectspace before trying to load it from the database</param>
    Public Sub loadVat(Optional reload as Boolean = False, Optional cached as Boolean = False)
        Dim ddx = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadVat")
        End If
        If _vatno Is Nothing Then
            _Vat = Nothing
            Exit Sub
        End If
        If _Vat IsNot Nothing AndAlso (Not reload) AndAlso Not (_Vat IsNot Nothing AndAlso _Vat.__primarykey <> _vatno) then Exit Sub
        If cached Then
            _Vat = ddx.LoadCached(Of melredor.Common.C_Vattable)(_vatno)
        Else
            _Vat = ddx.Load(Of melredor.Common.C_Vattable)(_vatno)
        End If
    End Sub
    ''' <summary>
    ''' Associates an object as a reference to this object and sets vatno to its primary key. <example>c.setVat(p) sets c.vatno to match p.vatno.</example> 
    ''' </summary>
    Public Sub setVat(ByVal ob As melredor.Common.C_Vattable)
        Dim hasChanged As Boolean
        If isloadedVat() Then
            If Vat IsNot ob Then
                hasChanged = True
            Else
                hasChanged = False
            End If
        Else
            hasChanged = True
        End If
        _Vat = ob
        If ob Is Nothing Then
            _vatno = Nothing
        Else
            If _vatno IsNot Nothing AndAlso _vatno = ob.__primarykey Then
                hasChanged = False
            Else
                _vatno = Convert.ToInt32(ob.__primarykey)
                hasChanged = True
            End If
        End If
        If hasChanged Then
            PropertyHasChanged("vatno")
        End If
    End Sub
    ''' <summary>
    ''' Check if the reference object for Vat is currently loaded.
    ''' </summary>
    Public Function isloadedVat() As Boolean
        If _Vat Is Nothing Then Return False
    	Return True
    End Function
    
    ''' <summary>
    ''' rekon void during rekon and used to identify the difference between this transaction and what is debited to vat in the GLDETAIL
    ''' </summary>
    <DataMember()> _
	Public Overridable Property vatrekonno() as Nullable(Of Integer)
        Get
            Return _vatrekonno
        End Get
        Set(value as Nullable(Of Integer))
            ' vatrekonno follows the accountno rules, checked against GL_VATREKON.
            If value = 0 then value = Nothing
            Dim doChange as Boolean = False
            'check setter code for this property
            Dim newValue = PropertyModify("vatrekonno", value) 'call property modifier code
            value = CType(newValue,Nullable(of Integer)) 'Ensure new value is of the correct type
            If value Is Nothing Then
                If _vatrekonno IsNot Nothing Then doChange = True
            Else
                If Not value.Equals(_vatrekonno) Then doChange = True
            End If
            If doChange Then
                ' Same existence rule as accountno, applied against GL_VATREKON.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.GL.Gl_Vatrekon)(value) Then
                    Throw New DatabaseNotFoundException(String.format("GL_VATREKON #{0} Does Not Exist In Database [Gldetail]",value))
                End If
                _Vatrekon = Nothing
                _vatrekonno = value
                PropertyHasChanged("vatrekonno")
            End If 
        End Set
    End Property
    ''' <summary>
    ''' Reference to the parent GL_VATREKON (as Vatrekon). Use loadVatrekon() to load the GL_VATREKON.
    ''' </summary>
    <ComponentModel.Browsable(True)> _
    <JsonIgnore()> _
    <IgnoreDataMember()> _
    Public Overridable ReadOnly Property Vatrekon As melredor.GL.Gl_Vatrekon
        Get
            If _vatrekonno Is Nothing Then Return Nothing
            If _Vatrekon Is Nothing Then
                If __AutoLoad Then
                    loadVatrekon()
                Else
                    Throw New Exception("Attempted to access Vatrekon before calling loadVatrekon [GL_VATREKON]")
                End If
            End If
            Return _Vatrekon
        end Get
    End Property
    ''' <summary>
    ''' The value of vatrekonno as text.
    ''' </summary>
    Public ReadOnly Property vatrekonno_NiceID() As String
        Get
            If vatrekonno Is Nothing Then Return Nothing
            Return vatrekonno.ToString
        End Get
    End Property
    ''' <summary>
    ''' Unassociates the object in Vatrekon without saving the state of this object.
    ''' </summary>      
    Public Sub unloadVatrekon()
        _Vatrekon = Nothing
    End Sub
    ''' <summary>
    ''' Loads the reference property Vatrekon with the parent object in vatrekonno
    ''' </summary>
    ''' <param name="reload">Determines whether to load the object from the database or from the Objectspace if it is already loaded, default=False</param>
    ''' <param name="cached">if True, then try and load the object from the Objectspace before trying to load it from the database</param>
    Public Sub loadVatrekon(Optional reload as Boolean = False, Optional cached as Boolean = False)
        Dim ddx = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadVatrekon")
        End If
        If _vatrekonno Is Nothing Then
            _Vatrekon = Nothing
            Exit Sub
        End If
        If _Vatrekon IsNot Nothing AndAlso (Not reload) AndAlso Not (_Vatrekon IsNot Nothing AndAlso _Vatrekon.__primarykey <> _vatrekonno) then Exit Sub
        If cached Then
            _Vatrekon = ddx.LoadCached(Of melredor.GL.Gl_Vatrekon)(_vatrekonno)
        Else
            _Vatrekon = ddx.Load(Of melredor.GL.Gl_Vatrekon)(_vatrekonno)
        End If
    End Sub
    ''' <summary>
    ''' Associates an object as a reference to this object and sets vatrekonno to its primary key. <example>c.setVatrekon(p) sets c.vatrekonno to match p.vatrekonno.</example> 
    ''' </summary>
    Public Sub setVatrekon(ByVal ob As melredor.GL.Gl_Vatrekon)
        Dim hasChanged As Boolean
        If isloadedVatrekon() Then
            If Vatrekon IsNot ob Then
                hasChanged = True
            Else
                hasChanged = False
            End If
        Else
            hasChanged = True
        End If
        _Vatrekon = ob
        If ob Is Nothing Then
            _vatrekonno = Nothing
        Else
            If _vatrekonno IsNot Nothing AndAlso _vatrekonno = ob.__primarykey Then
                hasChanged = False
            Else
                _vatrekonno = Convert.ToInt32(ob.__primarykey)
                hasChanged = True
            End If
        End If
        If hasChanged Then
            PropertyHasChanged("vatrekonno")
        End If
    End Sub
    ''' <summary>
    ''' Check if the reference object for Vatrekon is currently loaded.
    ''' </summary>
    Public Function isloadedVatrekon() As Boolean
        If _Vatrekon Is Nothing Then Return False
    	Return True
    End Function
    
    ''' <summary>
    ''' Key associating the line with a project in the C_PROJECTS table.
    '''</summary>      
    <DataMember()> _
	Public Overridable Property projectno() as Nullable(Of Integer)
        Get
            Return _projectno
        End Get
        Set(value as Nullable(Of Integer))
            ' projectno follows the accountno rules, checked against C_PROJECTS.
            If value = 0 then value = Nothing
            Dim doChange as Boolean = False
            'check setter code for this property
            Dim newValue = PropertyModify("projectno", value) 'call property modifier code
            value = CType(newValue,Nullable(of Integer)) 'Ensure new value is of the correct type
            If value Is Nothing Then
                If _projectno IsNot Nothing Then doChange = True
            Else
                If Not value.Equals(_projectno) Then doChange = True
            End If
            If doChange Then
                ' Same existence rule as accountno, applied against C_PROJECTS.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Common.C_Projects)(value) Then
                    Throw New DatabaseNotFoundException(String.format("C_PROJECTS #{0} Does Not Exist In Database [Gldetail]",value))
                End If
                _Project = Nothing
                _projectno = value
                PropertyHasChanged("projectno")
            End If 
        End Set
    End Property
    ''' <summary>
    ''' Reference to the parent C_PROJECTS (as Project). Use loadProject() to load the C_PROJECTS.
    ''' </summary>
    <ComponentModel.Browsable(True)> _
    <JsonIgnore()> _
    <IgnoreDataMember()> _
    Public Overridable ReadOnly Property Project As melredor.Common.C_Projects
        Get
            If _projectno Is Nothing Then Return Nothing
            If _Project Is Nothing Then
                If __AutoLoad Then
                    loadProject()
                Else
                    Throw New Exception("Attempted to access Project before calling loadProject [C_PROJECTS]")
                End If
            End If
            Return _Project
        end Get
    End Property
    ''' <summary>
    ''' The value of projectno as text.
    ''' </summary>
    Public ReadOnly Property projectno_NiceID() As String
        Get
            If projectno Is Nothing Then Return Nothing
            Return projectno.ToString
        End Get
    End Property
    ''' <summary>
    ''' Unassociates the object in Project without saving the state of this object.
    ''' </summary>      
    Public Sub unloadProject()
        _Project = Nothing
    End Sub
    ''' <summary>
    ''' Loads the reference property Project with the parent object in projectno
    ''' </summary>
    ''' <param name="reload">Determines whether to load the object from the database or from the Objectspace if it is already loaded, default=False</param>
    ''' <param name="cached">if True, then try and load the object from the Objectspace before trying to load it from the database</param>
    Public Sub loadProject(Optional reload as Boolean = False, Optional cached as Boolean = False)
        Dim ddx = _ddx
        If ddx Is Nothing Then
            If __AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadProject")
        End If
        If _projectno Is Nothing Then
            _Project = Nothing
            Exit Sub
        End If
        If _Project IsNot Nothing AndAlso (Not reload) AndAlso Not (_Project IsNot Nothing AndAlso _Project.__primarykey <> _projectno) then Exit Sub
        If cached Then
            _Project = ddx.LoadCached(Of melredor.Common.C_Projects)(_projectno)
        Else
            _Project = ddx.Load(Of melredor.Common.C_Projects)(_projectno)
        End If
    End Sub
    ''' <summary>
    ''' Associates an object as a reference to this object and sets projectno to its primary key. <example>c.setProject(p) sets c.projectno to match p.projectno.</example> 
    ''' </summary>
    Public Sub setProject(ByVal ob As melredor.Common.C_Projects)
        Dim hasChanged As Boolean
        If isloadedProject() Then
            If Project IsNot ob Then
                hasChanged = True
            Else
                hasChanged = False
            End If
        Else
            hasChanged = True
        End If
        _Project = ob
        If ob Is Nothing Then
            _projectno = Nothing
        Else
            If _projectno IsNot Nothing AndAlso _projectno = ob.__primarykey Then
                hasChanged = False
            Else
                _projectno = Convert.ToInt32(ob.__primarykey)
                hasChanged = True
            End If
        End If
        If hasChanged Then
            PropertyHasChanged("projectno")
        End If
    End Sub
    ''' <summary>
    ''' Check if the reference object for Project is currently loaded.
    ''' </summary>
    Public Function isloadedProject() As Boolean
        If _Project Is Nothing Then Return False
    	Return True
    End Function
    
    ''' <summary>
    ''' Map of accepted dictionary keys to their expected types, used by _SanitizeDictionary. Keys
    ''' are column names, not always property names: "module" for module_ and "useredit" for
    ''' usereditno. Adding a column means updating this map, _FromDictionary, _ToDictionary and
    ''' _FromSQLReader together.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, System.Type)
        ' 26 is only the starting capacity; the map ends with 33 entries and grows as needed.
        Dim fields As Dictionary(Of String, System.Type) = New Dictionary(Of String, System.Type)(26)
        fields.Item("detailno") = GetType(Integer)
        fields.Item("accountno") = GetType(Nullable(Of Integer))
        ' The capitalised reference names are also accepted and typed as the key type, Nullable(Of
        ' Integer).
        fields.Item("Account") = GetType(Nullable(Of Integer))
        fields.Item("auditno") = GetType(Nullable(Of Integer))
        fields.Item("Audit") = GetType(Nullable(Of Integer))
        fields.Item("branchno") = GetType(Nullable(Of Integer))
        fields.Item("Branch") = GetType(Nullable(Of Integer))
        fields.Item("createdate") = GetType(Nullable(Of Date))
        fields.Item("credit") = GetType(Decimal)
        fields.Item("dbcrno") = GetType(Integer)
        fields.Item("debit") = GetType(Decimal)
        fields.Item("description") = GetType(String)
        fields.Item("docrefno") = GetType(Integer)
        fields.Item("seqno") = GetType(Integer)
        fields.Item("editdate") = GetType(Nullable(Of Date))
        fields.Item("exported") = GetType(Integer)
        fields.Item("gldate") = GetType(Nullable(Of Date))
        ' Key "module" maps to the module_ property; the trailing underscore exists only on the
        ' property name.
        fields.Item("module") = GetType(String)
        fields.Item("nota") = GetType(String)
        fields.Item("reconciled") = GetType(Boolean)
        fields.Item("reference") = GetType(String)
        fields.Item("reversal_for_auditno") = GetType(Integer)
        fields.Item("reversed_by_auditno") = GetType(Integer)
        fields.Item("serverno") = GetType(Integer)
        ' The default string comparer is case-sensitive, so "useredit" and "Useredit" are two
        ' separate entries.
        fields.Item("useredit") = GetType(Nullable(Of Integer))
        fields.Item("Useredit") = GetType(Nullable(Of Integer))
        fields.Item("vatamount") = GetType(Decimal)
        fields.Item("vatno") = GetType(Nullable(Of Integer))
        fields.Item("Vat") = GetType(Nullable(Of Integer))
        fields.Item("vatrekonno") = GetType(Nullable(Of Integer))
        fields.Item("Vatrekon") = GetType(Nullable(Of Integer))
        fields.Item("projectno") = GetType(Nullable(Of Integer))
        fields.Item("Project") = GetType(Nullable(Of Integer))
        Return fields
    End Function
    ''' <summary>
    ''' Filters and converts dict against _Fields; _FromDictionary calls it only when sanitize is
    ''' True.
    ''' </summary>
    Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function
    ''' <summary>
    ''' Writes the backing fields directly instead of going through the property setters. No
    ''' zero-to-Nothing mapping, text truncation, amount clamping, existence check, PropertyModify
    ''' call or change notification happens here. Keys missing from dict leave their fields
    ''' unchanged. Loaded parent objects (_Account and the rest) are not cleared, so a parent loaded
    ''' before this call stays loaded even if its key changes; loadX reloads it only because the key
    ''' no longer matches.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' Without sanitize, values must already be of a type CType can convert to each field's
        ' type.
        If sanitize Then
            dict = _SanitizeDictionary(dict )
        End If
        Dim o As Object = Nothing
        If dict.TryGetValue("detailno", o ) Then
            ' DBNull clears the field. Nothing assigned to an Integer field stores 0, so for
            ' Integer fields a null value and a stored 0 read back the same.
            If o Is DBNull.Value Then
                _detailno = Nothing
            Else
                _detailno = CType(o,Integer)
            End If
        End If
        If dict.TryGetValue("accountno", o ) Then
            If o Is DBNull.Value Then
                _accountno = Nothing
            Else
                ' Unlike the accountno setter, a 0 in the dictionary is stored as 0 here, not as
                ' Nothing. A CType failure on a value of the wrong type throws
                ' InvalidCastException and leaves the earlier fields already assigned.
                _accountno = CType(o,Nullable(of Integer))
            End If
        End If
        If dict.TryGetValue("auditno", o ) Then
            If o Is DBNull.Value Then
                _auditno = Nothing
            Else
                _auditno = CType(o,Nullable(of Integer))
            End If
        End If
        If dict.TryGetValue("branchno", o ) Then
            If o Is DBNull.Value Then
                _branchno = Nothing
            Else
                _branchno = CType(o,Nullable(of Integer))
            End If
        End If
        If dict.TryGetValue("createdate", o ) Then
            If o Is DBNull.Value Then
                _createdate = Nothing
            Else
                _createdate = CType(o,Nullable(of Date))
            End If
        End If
        ' Amounts read as 0 when null, not Nothing.
        If dict.TryGetValue("credit", o ) Then
            If o Is DBNull.Value Then
                _credit = 0
            Else
                _credit = CType(o,Decimal)
            End If
        End If
        If dict.TryGetValue("dbcrno", o ) Then
            If o Is DBNull.Value Then
                _dbcrno = Nothing
            Else
                _dbcrno = CType(o,Integer)
            End If
        End If
        If dict.TryGetValue("debit", o ) Then
            If o Is DBNull.Value Then
                _debit = 0
            Else
                _debit = CType(o,Decimal)
            End If
        End If
        If dict.TryGetValue("description", o ) Then
            If o Is DBNull.Value Then
                _description = Nothing
            Else
                _description = CType(o,String)
            End If
        End If
        If dict.TryGetValue("docrefno", o ) Then
            If o Is DBNull.Value Then
                _docrefno = Nothing
            Else
                _docrefno = CType(o,Integer)
            End If
        End If
        If dict.TryGetValue("seqno", o ) Then
            If o Is DBNull.Value Then
                _seqno = Nothing
            Else
                _seqno = CType(o,Integer)
            End If
        End If
        If dict.TryGetValue("editdate", o ) Then
            If o Is DBNull.Value Then
                _editdate = Nothing
            Else
                _editdate = CType(o,Nullable(of Date))
            End If
        End If
        If dict.TryGetValue("exported", o ) Then
            If o Is DBNull.Value Then
                _exported = Nothing
            Else
                _exported = CType(o,Integer)
            End If
        End If
        If dict.TryGetValue("gldate", o ) Then
            If o Is DBNull.Value Then
                _gldate = Nothing
            Else
                _gldate = CType(o,Nullable(of Date))
            End If
        End If
        If dict.TryGetValue("module", o ) Then
            If o Is DBNull.Value Then
                _module_ = Nothing
            Else
                _module_ = CType(o,String)
            End If
        End If
        If dict.TryGetValue("nota", o ) Then
            If o Is DBNull.Value Then
                _nota = Nothing
            Else
                _nota = CType(o,String)
            End If
        End If
        If dict.TryGetValue("reconciled", o ) Then
            If o Is DBNull.Value Then
                ' Nothing assigned to a Boolean stores False.
                _reconciled = Nothing
            Else
                _reconciled = CType(o,Boolean)
            End If
        End If
        If dict.TryGetValue("reference", o ) Then
            If o Is DBNull.Value Then
                _reference = Nothing
            Else
                _reference = CType(o,String)
            End If
        End If
        If dict.TryGetValue("reversal_for_auditno", o ) Then
            If o Is DBNull.Value Then
                _reversal_for_auditno = Nothing
            Else
                _reversal_for_auditno = CType(o,Integer)
            End If
        End If
        If dict.TryGetValue("reversed_by_auditno", o ) Then
            If o Is DBNull.Value Then
                _reversed_by_auditno = Nothing
            Else
                _reversed_by_auditno = CType(o,Integer)
            End If
        End If
        If dict.TryGetValue("serverno", o ) Then
            If o Is DBNull.Value Then
                _serverno = Nothing
            Else
                _serverno = CType(o,Integer)
            End If
        End If
        If dict.TryGetValue("useredit", o ) Then
            If o Is DBNull.Value Then
                _usereditno = Nothing
            Else
                _usereditno = CType(o,Nullable(of Integer))
            End If
        End If
        If dict.TryGetValue("vatamount", o ) Then
            If o Is DBNull.Value Then
                _vatamount = 0
            Else
                _vatamount = CType(o,Decimal)
            End If
        End If
        If dict.TryGetValue("vatno", o ) Then
            If o Is DBNull.Value Then
                _vatno = Nothing
            Else
                _vatno = CType(o,Nullable(of Integer))
            End If
        End If
        If dict.TryGetValue("vatrekonno", o ) Then
            If o Is DBNull.Value Then
                _vatrekonno = Nothing
            Else
                _vatrekonno = CType(o,Nullable(of Integer))
            End If
        End If
        If dict.TryGetValue("projectno", o ) Then
            If o Is DBNull.Value Then
                _projectno = Nothing
            Else
                _projectno = CType(o,Nullable(of Integer))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Produces exactly the 26 column keys, with "module" and "useredit" as the column names. Empty
    ''' nullable keys are stored as Nothing, not DBNull. Loaded parent objects are not included.
    ''' Feeding the result back into _FromDictionary restores the same field values.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' The capacity matches the 26 entries written below.
        Dim dict As Dictionary(Of String, Object) = New Dictionary(Of String, Object)(26)
        dict.Item("detailno") = _detailno
        ' Boxing an empty Nullable(Of Integer) yields Nothing, so an unlinked account appears as
        ' Nothing.
        dict.Item("accountno") = _accountno
        dict.Item("auditno") = _auditno
        dict.Item("branchno") = _branchno
        dict.Item("createdate") = _createdate
        dict.Item("credit") = _credit
        dict.Item("dbcrno") = _dbcrno
        dict.Item("debit") = _debit
        dict.Item("description") = _description
        dict.Item("docrefno") = _docrefno
        dict.Item("seqno") = _seqno
        dict.Item("editdate") = _editdate
        dict.Item("exported") = _exported
        dict.Item("gldate") = _gldate
        dict.Item("module") = _module_
        dict.Item("nota") = _nota
        dict.Item("reconciled") = _reconciled
        dict.Item("reference") = _reference
        dict.Item("reversal_for_auditno") = _reversal_for_auditno
        dict.Item("reversed_by_auditno") = _reversed_by_auditno
        dict.Item("serverno") = _serverno
        dict.Item("useredit") = _usereditno
        dict.Item("vatamount") = _vatamount
        dict.Item("vatno") = _vatno
        dict.Item("vatrekonno") = _vatrekonno
        dict.Item("projectno") = _projectno
        Return dict 
    End Function
    
    ''' <summary>
    ''' Fills fields straight from a data reader row, with the same direct-field rules as
    ''' _FromDictionary: no setters, no notifications, and loaded parents are kept. colidx maps a
    ''' column name to its ordinal. Columns absent from colidx are skipped and keep their current
    ''' value. GetInt32, GetDecimal, GetDateTime, GetString and GetBoolean need the column's
    ''' provider type to match, or the reader throws.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As System.Collections.Generic.Dictionary(Of String, Integer))
        ' Holds each column ordinal looked up from colidx.
        Dim i As Integer = 0
    	' Nothing assigned to detailno stores 0 when the column is null.
    	If colidx.TryGetValue("detailno",i) Then
            If reader.IsDBNull(i) Then
                _detailno = Nothing
            Else
                _detailno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("accountno",i) Then
            If reader.IsDBNull(i) Then
                _accountno = Nothing
            Else
                _accountno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("auditno",i) Then
            If reader.IsDBNull(i) Then
                _auditno = Nothing
            Else
                _auditno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("branchno",i) Then
            If reader.IsDBNull(i) Then
                _branchno = Nothing
            Else
                _branchno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("createdate",i) Then
            If reader.IsDBNull(i) Then
                _createdate = Nothing
            Else
                _createdate = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("credit",i) Then
            If reader.IsDBNull(i) Then
                _credit = 0
            Else
                ' Only the upper limit is applied when reading. A stored value below
                ' MinValuePrecisionScale(14, 2) is kept as read, whereas the credit setter would
                ' clamp it.
                _credit = System.Math.Min(reader.GetDecimal(i),Main.MaxValuePrecisionScale(14, 2))
            End If
        End If
        If colidx.TryGetValue("dbcrno",i) Then
            If reader.IsDBNull(i) Then
                _dbcrno = Nothing
            Else
                _dbcrno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("debit",i) Then
            If reader.IsDBNull(i) Then
                _debit = 0
            Else
                _debit = System.Math.Min(reader.GetDecimal(i),Main.MaxValuePrecisionScale(14, 2))
            End If
        End If
        If colidx.TryGetValue("description",i) Then
            If reader.IsDBNull(i) Then
                _description = Nothing
            Else
                ' GetString on a text column; the 150-character limit of the setter is not applied
                ' here.
                _description = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("docrefno",i) Then
            If reader.IsDBNull(i) Then
                _docrefno = Nothing
            Else
                _docrefno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("seqno",i) Then
            If reader.IsDBNull(i) Then
                _seqno = Nothing
            Else
                _seqno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("editdate",i) Then
            If reader.IsDBNull(i) Then
                _editdate = Nothing
            Else
                _editdate = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("exported",i) Then
            If reader.IsDBNull(i) Then
                _exported = Nothing
            Else
                _exported = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("gldate",i) Then
            If reader.IsDBNull(i) Then
                _gldate = Nothing
            Else
                _gldate = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("module",i) Then
            If reader.IsDBNull(i) Then
                _module_ = Nothing
            Else
                _module_ = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("nota",i) Then
            If reader.IsDBNull(i) Then
                _nota = Nothing
            Else
                _nota = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("reconciled",i) Then
            If reader.IsDBNull(i) Then
                ' A null reconciled column reads as False.
                _reconciled = False
            Else
                _reconciled = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("reference",i) Then
            If reader.IsDBNull(i) Then
                _reference = Nothing
            Else
                _reference = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("reversal_for_auditno",i) Then
            If reader.IsDBNull(i) Then
                _reversal_for_auditno = Nothing
            Else
                _reversal_for_auditno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("reversed_by_auditno",i) Then
            If reader.IsDBNull(i) Then
                _reversed_by_auditno = Nothing
            Else
                _reversed_by_auditno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("serverno",i) Then
            If reader.IsDBNull(i) Then
                _serverno = Nothing
            Else
                _serverno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("useredit",i) Then
            If reader.IsDBNull(i) Then
                _usereditno = Nothing
            Else
                _usereditno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("vatamount",i) Then
            If reader.IsDBNull(i) Then
                _vatamount = 0
            Else
                ' vatamount uses the (12, 2) limit like its setter; as with credit and debit, only
                ' the maximum is enforced on read.
                _vatamount = System.Math.Min(reader.GetDecimal(i),Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("vatno",i) Then
            If reader.IsDBNull(i) Then
                _vatno = Nothing
            Else
                _vatno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("vatrekonno",i) Then
            If reader.IsDBNull(i) Then
                _vatrekonno = Nothing
            Else
                _vatrekonno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("projectno",i) Then
            If reader.IsDBNull(i) Then
                _projectno = Nothing
            Else
                _projectno = reader.GetInt32(i)
            End If
        End If
    End Sub
    
    ''' <summary>
    ''' The nullable keys use Nothing for "no link". Each *_no field is paired with a cached parent
    ''' field that the matching setter clears whenever the key changes.
    ''' </summary>
    Private _detailno As Integer
    ''' <summary>
    ''' Nothing means no account; 0 never reaches this field through the setter, though it can
    ''' through _FromDictionary.
    ''' </summary>
    Private _accountno As Nullable(Of Integer)
    ''' <summary>
    ''' Loaded parent; Nothing either because accountno is Nothing or because it has not been loaded
    ''' yet.
    ''' </summary>
    Private _Account As melredor.GL.Glaccount = Nothing
    Private _auditno As Nullable(Of Integer)
    Private _Audit As melredor.Common.C_Audit_Trail = Nothing
    Private _branchno As Nullable(Of Integer)
    Private _Branch As melredor.Common.C_Branches = Nothing
    Private _createdate As Nullable(Of Date)
    Private _credit As Decimal
    Private _dbcrno As Integer
    Private _debit As Decimal
    Private _description As String
    Private _docrefno As Integer
    Private _seqno As Integer
    Private _editdate As Nullable(Of Date)
    Private _exported As Integer
    Private _gldate As Nullable(Of Date)
    Private _module_ As String
    Private _nota As String
    Private _reconciled As Boolean
    Private _reference As String
    Private _reversal_for_auditno As Integer
    Private _reversed_by_auditno As Integer
    Private _serverno As Integer
    Private _usereditno As Nullable(Of Integer)
    Private _Useredit As melredor.Employee.Employees = Nothing
    Private _vatamount As Decimal
    Private _vatno As Nullable(Of Integer)
    Private _Vat As melredor.Common.C_Vattable = Nothing
    Private _vatrekonno As Nullable(Of Integer)
    Private _Vatrekon As melredor.GL.Gl_Vatrekon = Nothing
    Private _projectno As Nullable(Of Integer)
    Private _Project As melredor.Common.C_Projects = Nothing
End Class
End Namespace
