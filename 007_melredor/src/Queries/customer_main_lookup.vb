' Holds one row of a customer lookup built from the DBMASTER table, joined to employees, service
' contracts, payment terms and branches, and supplies the SQL that reads and counts such rows. A
' row is filled in one of two ways: _FromSQLReader takes column ordinals keyed by name from a data
' reader, and _FromDictionary takes a name-to-value map. Both loaders write the backing fields
' directly. The public setters, by contrast, report each real change through PropertyHasChanged.
' _ToDictionary emits the same 25 names the loaders read, so a row can round-trip through a
' dictionary. The SQL aliases, property names and the name lists in _Fields, the loaders and
' _ToDictionary must be kept in step.
Option Explicit On

Imports melredor.Components
Imports melredor.Components.Schema
Imports melredor.Components.DDCore
Imports melredor.Utils
Imports melredor.Components.Logging
Imports BackendServiceClient
Imports System.Xml.Linq
Imports ServiceStack.Text
Imports melredor.Components.Misc

Namespace Queries
    
''' <summary>
''' Each instance is one result row, and the generic base is parameterized with this class itself.
''' Every column is an Overridable property over a private field of matching type. Integer and Date
''' columns use Nullable(Of T), so they can be empty. Boolean and Decimal columns use plain value
''' types, which cannot hold a missing value.
''' </summary>
Public Class customer_main_lookup
    Inherits DDBaseGeneric(Of customer_main_lookup)

    ''' <summary>
    ''' Returns the same fixed string on every call. IgnoreDataMember keeps this and the other
    ''' double-underscore members out of data-contract serialization, so only the DataMember columns
    ''' are carried.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember()> _
    Public ReadOnly Property __qhash As String
        Get
            Return "b1b845a63b59fc612d2b76c5bdc0e26cf4c3d601"
        End Get
    End Property

    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table As String
        Get
            ' Returns Nothing: the row's data comes from the join in __SQL_Select_All over five
            ' distinct tables, so no single table name is given.
            Return Nothing
        End Get
    End Property

    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides Property [__primarykey]() As Object
        Get
            ' Every read yields Nothing.
            Return Nothing
        End Get
        Set(value As Object)

        End Set
    End Property

    ''' <summary>
    ''' Returns an empty string rather than Nothing, so a caller testing this value with Is Nothing
    ''' gets False.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return ""
        End Get
    End Property
    
    'CUSTNO
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property [custno]() As Nullable(Of Integer)
        Get
            ' Getters return the backing field as is, with no loading or conversion on read.
            Return _custno
        End Get
        Set(value As Nullable(Of Integer))
            
            ' Every setter first decides whether the value really differs, so that
            ' PropertyHasChanged fires only on a real change. Assigning the current value again is
            ' a silent no-op.
            Dim _chg As Boolean = False
            ' For Nullable(Of Integer), Is Nothing tests for "no value". Splitting this case out
            ' decides the empty transitions: going from 5 to empty counts as a change, while empty
            ' to empty does not.
            If value Is Nothing Then
                If _custno IsNot Nothing Then _chg = True
            Else
                ' Nullable.Equals compares against the boxed old value. So 5 against an empty
                ' field gives False and marks a change, while 5 against 5 gives True and is
                ' ignored.
                If Not value.Equals(_custno) Then _chg = True
            End If
            
            If _chg = True Then
                
                ' The field is updated before the notification, so anything reacting to
                ' PropertyHasChanged already reads the new value.
                _custno = value
                ' The argument is the lowercase property name, the same spelling used as the key
                ' in _ToDictionary and _FromDictionary.
                Me.PropertyHasChanged("custno")

            End If
            
        End Set
    End Property
    ''' <summary>
    ''' Filled from DBMASTER.CUSTNO. It is empty only when that column is NULL, the dictionary held
    ''' DBNull or Nothing, or a caller cleared it.
    ''' </summary>
    Private _custno As Nullable(Of Integer)
    
    'AKTIEF
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property [aktief]() As Boolean
        Get
            Return _aktief
        End Get
        Set(value As Boolean)
            
            Dim _chg As Boolean = False
            
            ' A Boolean cannot be Nothing, so a plain <> comparison is enough here. The other
            ' Boolean setters and the Decimal setter use the same shape.
            If _aktief <> value Then _chg = True
            
            If _chg = True Then
                
                _aktief = value
                ' Fires only when the flag actually flips, for example False to True. Assigning
                ' True to a field already True raises nothing.
                Me.PropertyHasChanged("aktief")

            End If
            
        End Set
    End Property
    ''' <summary>
    ''' Defaults to False. A NULL column or a DBNull dictionary value also becomes False in both
    ''' loaders, so a stored False cannot be told apart from a missing value.
    ''' </summary>
    Private _aktief As Boolean
    
    'INITIAL
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property [initial]() As String
        Get
            Return _initial
        End Get
        Set(value As String)
            
            Dim _chg As Boolean = False
            ' String setters test for Nothing first because calling Equals on a Nothing value
            ' would throw a NullReferenceException.
            If value Is Nothing Then
                If _initial IsNot Nothing Then _chg = True
            Else
                ' String.Equals is ordinal and case-sensitive, so changing "ab" to "AB" is
                ' reported as a change even though the text differs only in case.
                If Not value.Equals(_initial) Then _chg = True
            End If
            
            If _chg = True Then
                
                _initial = value
                Me.PropertyHasChanged("initial")

            End If
            
        End Set
    End Property
    ''' <summary>
    ''' Read from DBMASTER.INITIAL.
    ''' </summary>
    Private _initial As String
    
    'NAME
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property [name]() As String
        Get
            Return _name
        End Get
        Set(value As String)
            
            Dim _chg As Boolean = False
            If value Is Nothing Then
                If _name IsNot Nothing Then _chg = True
            Else
                If Not value.Equals(_name) Then _chg = True
            End If
            
            If _chg = True Then
                
                _name = value
                Me.PropertyHasChanged("name")

            End If
            
        End Set
    End Property
    ''' <summary>
    ''' Read from DBMASTER.NAME. This is distinct from servicecontract and terms, which come from
    ''' NAME columns of other tables under aliases.
    ''' </summary>
    Private _name As String
    
    'TEL
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property [tel]() As String
        Get
            Return _tel
        End Get
        Set(value As String)
            
            Dim _chg As Boolean = False
            If value Is Nothing Then
                If _tel IsNot Nothing Then _chg = True
            Else
                If Not value.Equals(_tel) Then _chg = True
            End If
            
            If _chg = True Then
                
                _tel = value
                Me.PropertyHasChanged("tel")

            End If
            
        End Set
    End Property
    ''' <summary>
    ''' Read from DBMASTER.TEL.
    ''' </summary>
    Private _tel As String
    
    'rep_empcode
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property [rep_empcode]() As String
        Get
            Return _rep_empcode
        End Get
        Set(value As String)
            
            Dim _chg As Boolean = False
            If value Is Nothing Then
                If _rep_empcode IsNot Nothing Then _chg = True
            Else
                If Not value.Equals(_rep_empcode) Then _chg = True
            End If
            
            If _chg = True Then
                
                _rep_empcode = value
                Me.PropertyHasChanged("rep_empcode")

            End If
            
        End Set
    End Property
    ''' <summary>
    ''' Holds EMPLOYEES.EMPCODE reached through DBMASTER.REP_EMPNO under the alias emp_rep. Because
    ''' the join is a LEFT JOIN, a customer with no matching employee still yields a row, and this
    ''' field stays Nothing.
    ''' </summary>
    Private _rep_empcode As String
    
    'clerk_empcode
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property [clerk_empcode]() As String
        Get
            Return _clerk_empcode
        End Get
        Set(value As String)
            
            Dim _chg As Boolean = False
            If value Is Nothing Then
                If _clerk_empcode IsNot Nothing Then _chg = True
            Else
                If Not value.Equals(_clerk_empcode) Then _chg = True
            End If
            
            If _chg = True Then
                
                _clerk_empcode = value
                Me.PropertyHasChanged("clerk_empcode")

            End If
            
        End Set
    End Property
    ''' <summary>
    ''' Comes from the same EMPLOYEES table joined a second time, as emp_clerk via
    ''' DBMASTER.CLERKNO_EMPNO. The two aliases keep the two employee codes from colliding in one
    ''' result row.
    ''' </summary>
    Private _clerk_empcode As String
    
    'DBCODE
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property [dbcode]() As String
        Get
            Return _dbcode
        End Get
        Set(value As String)
            
            Dim _chg As Boolean = False
            If value Is Nothing Then
                If _dbcode IsNot Nothing Then _chg = True
            Else
                If Not value.Equals(_dbcode) Then _chg = True
            End If
            
            If _chg = True Then
                
                _dbcode = value
                Me.PropertyHasChanged("dbcode")

            End If
            
        End Set
    End Property
    ''' <summary>
    ''' Read from DBMASTER.DBCODE.
    ''' </summary>
    Private _dbcode As String
    
    'ISAUTORECONCILE
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property [isautoreconcile]() As Boolean
        Get
            Return _isautoreconcile
        End Get
        Set(value As Boolean)
            
            Dim _chg As Boolean = False
            
            If _isautoreconcile <> value Then _chg = True
            
            If _chg = True Then
                
                _isautoreconcile = value
                Me.PropertyHasChanged("isautoreconcile")

            End If
            
        End Set
    End Property
    ''' <summary>
    ''' This flag and the four Boolean fields after it are copied straight from the DBMASTER column
    ''' of the same name and read with GetBoolean.
    ''' </summary>
    Private _isautoreconcile As Boolean
    
    'CASHCLIENT
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property [cashclient]() As Boolean
        Get
            Return _cashclient
        End Get
        Set(value As Boolean)
            
            Dim _chg As Boolean = False
            
            If _cashclient <> value Then _chg = True
            
            If _chg = True Then
                
                _cashclient = value
                Me.PropertyHasChanged("cashclient")

            End If
            
        End Set
    End Property
    Private _cashclient As Boolean
    
    'OPENITEM
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property [openitem]() As Boolean
        Get
            Return _openitem
        End Get
        Set(value As Boolean)
            
            Dim _chg As Boolean = False
            
            If _openitem <> value Then _chg = True
            
            If _chg = True Then
                
                _openitem = value
                Me.PropertyHasChanged("openitem")

            End If
            
        End Set
    End Property
    Private _openitem As Boolean
    
    'WORKSHOPCLIENT
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property [workshopclient]() As Boolean
        Get
            Return _workshopclient
        End Get
        Set(value As Boolean)
            
            Dim _chg As Boolean = False
            
            If _workshopclient <> value Then _chg = True
            
            If _chg = True Then
                
                _workshopclient = value
                Me.PropertyHasChanged("workshopclient")

            End If
            
        End Set
    End Property
    Private _workshopclient As Boolean
    
    'IS_SUSPENDED
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property [is_suspended]() As Boolean
        Get
            Return _is_suspended
        End Get
        Set(value As Boolean)
            
            Dim _chg As Boolean = False
            
            If _is_suspended <> value Then _chg = True
            
            If _chg = True Then
                
                _is_suspended = value
                Me.PropertyHasChanged("is_suspended")

            End If
            
        End Set
    End Property
    Private _is_suspended As Boolean
    
    'NAMEREGISTERED
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property [nameregistered]() As String
        Get
            Return _nameregistered
        End Get
        Set(value As String)
            
            Dim _chg As Boolean = False
            If value Is Nothing Then
                If _nameregistered IsNot Nothing Then _chg = True
            Else
                If Not value.Equals(_nameregistered) Then _chg = True
            End If
            
            If _chg = True Then
                
                _nameregistered = value
                Me.PropertyHasChanged("nameregistered")

            End If
            
        End Set
    End Property
    ''' <summary>
    ''' Read from DBMASTER.NAMEREGISTERED.
    ''' </summary>
    Private _nameregistered As String
    
    'IDENTITYNUMBER
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property [identitynumber]() As String
        Get
            Return _identitynumber
        End Get
        Set(value As String)
            
            Dim _chg As Boolean = False
            If value Is Nothing Then
                If _identitynumber IsNot Nothing Then _chg = True
            Else
                If Not value.Equals(_identitynumber) Then _chg = True
            End If
            
            If _chg = True Then
                
                _identitynumber = value
                Me.PropertyHasChanged("identitynumber")

            End If
            
        End Set
    End Property
    ''' <summary>
    ''' Read from DBMASTER.IDENTITYNUMBER.
    ''' </summary>
    Private _identitynumber As String
    
    'DATELASTVISIT
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property [datelastvisit]() As Nullable(Of Date)
        Get
            Return _datelastvisit
        End Get
        Set(value As Nullable(Of Date))
            
            Dim _chg As Boolean = False
            If value Is Nothing Then
                If _datelastvisit IsNot Nothing Then _chg = True
            Else
                ' The comparison covers the full DateTime, including time of day. So 10:00 versus
                ' 10:01 on the same date is reported as a change.
                If Not value.Equals(_datelastvisit) Then _chg = True
            End If
            
            If _chg = True Then
                
                _datelastvisit = value
                Me.PropertyHasChanged("datelastvisit")

            End If
            
        End Set
    End Property
    ''' <summary>
    ''' Read from DBMASTER.DATELASTVISIT. It is empty when no date is stored.
    ''' </summary>
    Private _datelastvisit As Nullable(Of Date)
    
    'selected
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property [selected]() As Boolean
        Get
            Return _selected
        End Get
        Set(value As Boolean)
            
            Dim _chg As Boolean = False
            
            If _selected <> value Then _chg = True
            
            If _chg = True Then
                
                _selected = value
                Me.PropertyHasChanged("selected")

            End If
            
        End Set
    End Property
    ''' <summary>
    ''' The query emits the constant 0 for this column on every row. A True value therefore comes
    ''' only from a later assignment on the object or from a dictionary passed to _FromDictionary.
    ''' </summary>
    Private _selected As Boolean
    
    'ServiceContract
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property [servicecontract]() As String
        Get
            Return _servicecontract
        End Get
        Set(value As String)
            
            Dim _chg As Boolean = False
            If value Is Nothing Then
                If _servicecontract IsNot Nothing Then _chg = True
            Else
                If Not value.Equals(_servicecontract) Then _chg = True
            End If
            
            If _chg = True Then
                
                _servicecontract = value
                Me.PropertyHasChanged("servicecontract")

            End If
            
        End Set
    End Property
    ''' <summary>
    ''' Filled from DB_SERVICE_CONTRACT.NAME through DBMASTER.SERVICECONTRACTNO. The query aliases
    ''' it as ServiceContract in mixed case, while the property and dictionary key are lowercase.
    ''' </summary>
    Private _servicecontract As String
    
    'terms
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property [terms]() As String
        Get
            Return _terms
        End Get
        Set(value As String)
            
            Dim _chg As Boolean = False
            If value Is Nothing Then
                If _terms IsNot Nothing Then _chg = True
            Else
                If Not value.Equals(_terms) Then _chg = True
            End If
            
            If _chg = True Then
                
                _terms = value
                Me.PropertyHasChanged("terms")

            End If
            
        End Set
    End Property
    ''' <summary>
    ''' Holds DBPAYMENTTERMS.NAME reached through DBMASTER.PAYMENTTERMSNO. It is Nothing when no
    ''' payment-terms row matches.
    ''' </summary>
    Private _terms As String
    
    'CLIENTOFBRANCH
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property [clientofbranch]() As String
        Get
            Return _clientofbranch
        End Get
        Set(value As String)
            
            Dim _chg As Boolean = False
            If value Is Nothing Then
                If _clientofbranch IsNot Nothing Then _chg = True
            Else
                If Not value.Equals(_clientofbranch) Then _chg = True
            End If
            
            If _chg = True Then
                
                _clientofbranch = value
                Me.PropertyHasChanged("clientofbranch")

            End If
            
        End Set
    End Property
    ''' <summary>
    ''' Holds BRANCH_NAME of the C_BRANCHES row referenced by DBMASTER.CLIENTOFCOMPANY, under the
    ''' alias branch_cof.
    ''' </summary>
    Private _clientofbranch As String
    
    'BRANCH
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property [branch]() As String
        Get
            Return _branch
        End Get
        Set(value As String)
            
            Dim _chg As Boolean = False
            If value Is Nothing Then
                If _branch IsNot Nothing Then _chg = True
            Else
                If Not value.Equals(_branch) Then _chg = True
            End If
            
            If _chg = True Then
                
                _branch = value
                Me.PropertyHasChanged("branch")

            End If
            
        End Set
    End Property
    ''' <summary>
    ''' Holds BRANCH_NAME of the C_BRANCHES row referenced by DBMASTER.BRANCHNO. The table is joined
    ''' twice, so this name and clientofbranch come from separate aliases and can differ.
    ''' </summary>
    Private _branch As String
    
    'INTEREST
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property [interest]() As Decimal
        Get
            Return _interest
        End Get
        Set(value As Decimal)
            
            Dim _chg As Boolean = False
            
            ' Decimal <> compares numeric value and ignores trailing zeros. Changing 1.5 to 1.50
            ' is therefore not reported, and the field keeps its old scale.
            If _interest <> value Then _chg = True
            
            If _chg = True Then
                
                _interest = value
                Me.PropertyHasChanged("interest")

            End If
            
        End Set
    End Property
    ''' <summary>
    ''' Defaults to 0, which is also what a NULL column or a DBNull dictionary value becomes.
    ''' </summary>
    Private _interest As Decimal
    
    'FAX
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property [fax]() As String
        Get
            Return _fax
        End Get
        Set(value As String)
            
            Dim _chg As Boolean = False
            If value Is Nothing Then
                If _fax IsNot Nothing Then _chg = True
            Else
                If Not value.Equals(_fax) Then _chg = True
            End If
            
            If _chg = True Then
                
                _fax = value
                Me.PropertyHasChanged("fax")

            End If
            
        End Set
    End Property
    ''' <summary>
    ''' Read from DBMASTER.FAX.
    ''' </summary>
    Private _fax As String
    
    'MEMO
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property [memo]() As String
        Get
            Return _memo
        End Get
        Set(value As String)
            
            Dim _chg As Boolean = False
            If value Is Nothing Then
                If _memo IsNot Nothing Then _chg = True
            Else
                If Not value.Equals(_memo) Then _chg = True
            End If
            
            If _chg = True Then
                
                _memo = value
                Me.PropertyHasChanged("memo")

            End If
            
        End Set
    End Property
    ''' <summary>
    ''' Holds at most 3200 characters when loaded by the query, because the SQL truncates MEMO. The
    ''' setter itself puts no limit on length.
    ''' </summary>
    Private _memo As String
    
    'DATEACCOPEN
    <Runtime.Serialization.DataMember()> _
    Public Overridable Property [dateaccopen]() As Nullable(Of Date)
        Get
            Return _dateaccopen
        End Get
        Set(value As Nullable(Of Date))
            
            Dim _chg As Boolean = False
            If value Is Nothing Then
                If _dateaccopen IsNot Nothing Then _chg = True
            Else
                If Not value.Equals(_dateaccopen) Then _chg = True
            End If
            
            If _chg = True Then
                
                _dateaccopen = value
                Me.PropertyHasChanged("dateaccopen")

            End If
            
        End Set
    End Property
    ''' <summary>
    ''' Read from DBMASTER.DATEACCOPEN. It is empty when the column is NULL.
    ''' </summary>
    Private _dateaccopen As Nullable(Of Date)
    
    ''' <summary>
    ''' Builds a new map from each column's property name to its declared type on every call. The 25
    ''' keys and types mirror the properties one for one, so a column added to the class needs an
    ''' entry here as well as in the loaders and _ToDictionary.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' Capacity 25 equals the number of entries added below, so the dictionary fills without
        ' resizing. The same holds in _ToDictionary.
        Dim dict As New Dictionary(Of String, Type)(25)
        
        dict("custno") = GetType(Nullable(Of Integer))
        dict("aktief") = GetType(Boolean)
        dict("initial") = GetType(String)
        dict("name") = GetType(String)
        dict("tel") = GetType(String)
        dict("rep_empcode") = GetType(String)
        dict("clerk_empcode") = GetType(String)
        dict("dbcode") = GetType(String)
        dict("isautoreconcile") = GetType(Boolean)
        dict("cashclient") = GetType(Boolean)
        dict("openitem") = GetType(Boolean)
        dict("workshopclient") = GetType(Boolean)
        dict("is_suspended") = GetType(Boolean)
        dict("nameregistered") = GetType(String)
        dict("identitynumber") = GetType(String)
        dict("datelastvisit") = GetType(Nullable(Of Date))
        dict("selected") = GetType(Boolean)
        dict("servicecontract") = GetType(String)
        dict("terms") = GetType(String)
        dict("clientofbranch") = GetType(String)
        dict("branch") = GetType(String)
        dict("interest") = GetType(Decimal)
        dict("fax") = GetType(String)
        dict("memo") = GetType(String)
        dict("dateaccopen") = GetType(Nullable(Of Date))
        
        Return dict
    
    End Function
    
    ''' <summary>
    ''' Loads fields from a name-to-value map, such as the output of _ToDictionary. Fields are
    ''' written directly, so no PropertyHasChanged notification fires. Keys are matched as the
    ''' dictionary's comparer decides. A missing key leaves that field untouched, so a dictionary
    ''' holding only "name" updates just _name and keeps everything else.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        
        ' Reused for every lookup. Each TryGetValue overwrites it, so no value carries over from
        ' one key to the next.
        Dim d_val As Object = Nothing
        
        'custno
        If dict.TryGetValue("custno", d_val) = True Then
            
            ' DBNull is tested before the cast because DirectCast cannot turn DBNull into an
            ' Integer.
            If d_val Is DBNull.Value Then
                
                _custno = Nothing
                
            Else
                
                ' DirectCast does no conversion. A boxed Integer or Nothing works, with Nothing
                ' giving an empty Nullable, while a boxed Long or the string "42" throws
                ' InvalidCastException.
                _custno = DirectCast(d_val, Global.System.Nullable(Of Global.System.Int32))
                
            End If
            
        End If
        
        'aktief
        If dict.TryGetValue("aktief", d_val) = True Then
            
            If d_val Is DBNull.Value Then
                
                ' Nothing assigned to a Boolean gives False, so DBNull here ends up the same as a
                ' stored False.
                _aktief = Nothing
                
            Else
                
                ' CBool converts as well as casts. A nonzero number gives True and 0 gives False.
                ' The strings "True" and "False" parse, and other text throws
                ' InvalidCastException.
                _aktief = CBool(d_val)
                
            End If
            
        End If
        
        'initial
        If dict.TryGetValue("initial", d_val) = True Then
            
            If d_val Is DBNull.Value Then
                
                _initial = Nothing
                
            Else
                
                ' CStr converts non-string values too, so the number 12 arrives as "12" rather
                ' than failing.
                _initial = CStr(d_val)
                
            End If
            
        End If
        
        'name
        If dict.TryGetValue("name", d_val) = True Then
            
            If d_val Is DBNull.Value Then
                
                _name = Nothing
                
            Else
                
                _name = CStr(d_val)
                
            End If
            
        End If
        
        'tel
        If dict.TryGetValue("tel", d_val) = True Then
            
            If d_val Is DBNull.Value Then
                
                _tel = Nothing
                
            Else
                
                _tel = CStr(d_val)
                
            End If
            
        End If
        
        'rep_empcode
        If dict.TryGetValue("rep_empcode", d_val) = True Then
            
            If d_val Is DBNull.Value Then
                
                _rep_empcode = Nothing
                
            Else
                
                _rep_empcode = CStr(d_val)
                
            End If
            
        End If
        
        'clerk_empcode
        If dict.TryGetValue("clerk_empcode", d_val) = True Then
            
            If d_val Is DBNull.Value Then
                
                _clerk_empcode = Nothing
                
            Else
                
                _clerk_empcode = CStr(d_val)
                
            End If
            
        End If
        
        'dbcode
        If dict.TryGetValue("dbcode", d_val) = True Then
            
            If d_val Is DBNull.Value Then
                
                _dbcode = Nothing
                
            Else
                
                _dbcode = CStr(d_val)
                
            End If
            
        End If
        
        'isautoreconcile
        If dict.TryGetValue("isautoreconcile", d_val) = True Then
            
            If d_val Is DBNull.Value Then
                
                _isautoreconcile = Nothing
                
            Else
                
                _isautoreconcile = CBool(d_val)
                
            End If
            
        End If
        
        'cashclient
        If dict.TryGetValue("cashclient", d_val) = True Then
            
            If d_val Is DBNull.Value Then
                
                _cashclient = Nothing
                
            Else
                
                _cashclient = CBool(d_val)
                
            End If
            
        End If
        
        'openitem
        If dict.TryGetValue("openitem", d_val) = True Then
            
            If d_val Is DBNull.Value Then
                
                _openitem = Nothing
                
            Else
                
                _openitem = CBool(d_val)
                
            End If
            
        End If
        
        'workshopclient
        If dict.TryGetValue("workshopclient", d_val) = True Then
            
            If d_val Is DBNull.Value Then
                
                _workshopclient = Nothing
                
            Else
                
                _workshopclient = CBool(d_val)
                
            End If
            
        End If
        
        'is_suspended
        If dict.TryGetValue("is_suspended", d_val) = True Then
            
            If d_val Is DBNull.Value Then
                
                _is_suspended = Nothing
                
            Else
                
                _is_suspended = CBool(d_val)
                
            End If
            
        End If
        
        'nameregistered
        If dict.TryGetValue("nameregistered", d_val) = True Then
            
            If d_val Is DBNull.Value Then
                
                _nameregistered = Nothing
                
            Else
                
                _nameregistered = CStr(d_val)
                
            End If
            
        End If
        
        'identitynumber
        If dict.TryGetValue("identitynumber", d_val) = True Then
            
            If d_val Is DBNull.Value Then
                
                _identitynumber = Nothing
                
            Else
                
                _identitynumber = CStr(d_val)
                
            End If
            
        End If
        
        'datelastvisit
        If dict.TryGetValue("datelastvisit", d_val) = True Then
            
            If d_val Is DBNull.Value Then
                
                _datelastvisit = Nothing
                
            Else
                
                ' Requires a boxed Date or Nothing. Unlike the CStr and CBool fields, a date held
                ' as a string throws InvalidCastException here.
                _datelastvisit = DirectCast(d_val, Global.System.Nullable(Of Global.System.DateTime))
                
            End If
            
        End If
        
        'selected
        If dict.TryGetValue("selected", d_val) = True Then
            
            If d_val Is DBNull.Value Then
                
                ' A selected value in the dictionary replaces whatever flag the object held. This
                ' is how a selection survives a dictionary round-trip.
                _selected = Nothing
                
            Else
                
                _selected = CBool(d_val)
                
            End If
            
        End If
        
        'servicecontract
        If dict.TryGetValue("servicecontract", d_val) = True Then
            
            If d_val Is DBNull.Value Then
                
                _servicecontract = Nothing
                
            Else
                
                _servicecontract = CStr(d_val)
                
            End If
            
        End If
        
        'terms
        If dict.TryGetValue("terms", d_val) = True Then
            
            If d_val Is DBNull.Value Then
                
                _terms = Nothing
                
            Else
                
                _terms = CStr(d_val)
                
            End If
            
        End If
        
        'clientofbranch
        If dict.TryGetValue("clientofbranch", d_val) = True Then
            
            If d_val Is DBNull.Value Then
                
                _clientofbranch = Nothing
                
            Else
                
                _clientofbranch = CStr(d_val)
                
            End If
            
        End If
        
        'branch
        If dict.TryGetValue("branch", d_val) = True Then
            
            If d_val Is DBNull.Value Then
                
                _branch = Nothing
                
            Else
                
                _branch = CStr(d_val)
                
            End If
            
        End If
        
        'interest
        If dict.TryGetValue("interest", d_val) = True Then
            
            If d_val Is DBNull.Value Then
                
                ' Nothing assigned to a Decimal gives 0.
                _interest = Nothing
                
            Else
                
                ' CDec accepts any numeric type, so a Double 0.25 becomes Decimal 0.25. Numeric
                ' strings are parsed, and non-numeric text throws.
                _interest = CDec(d_val)
                
            End If
            
        End If
        
        'fax
        If dict.TryGetValue("fax", d_val) = True Then
            
            If d_val Is DBNull.Value Then
                
                _fax = Nothing
                
            Else
                
                _fax = CStr(d_val)
                
            End If
            
        End If
        
        'memo
        If dict.TryGetValue("memo", d_val) = True Then
            
            If d_val Is DBNull.Value Then
                
                _memo = Nothing
                
            Else
                
                _memo = CStr(d_val)
                
            End If
            
        End If
        
        'dateaccopen
        If dict.TryGetValue("dateaccopen", d_val) = True Then
            
            If d_val Is DBNull.Value Then
                
                _dateaccopen = Nothing
                
            Else
                
                _dateaccopen = DirectCast(d_val, Global.System.Nullable(Of Global.System.DateTime))
                
            End If
            
        End If
        
    
    End Sub
    
    ''' <summary>
    ''' Returns a new map with all 25 names; value-type fields are boxed. An empty Nullable boxes to
    ''' Nothing, not DBNull, and _FromDictionary turns Nothing back into an empty Nullable. So
    ''' passing the result straight to _FromDictionary reproduces every field.
    ''' </summary>
    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        
        Dim dict As New Dictionary(Of String, Object)(25)
        
        dict("custno") = _custno
        ' Boolean and Decimal entries are always present as boxed values and are never Nothing, so
        ' a consumer cannot detect a NULL that the loaders already folded to False or 0.
        dict("aktief") = _aktief
        dict("initial") = _initial
        dict("name") = _name
        dict("tel") = _tel
        dict("rep_empcode") = _rep_empcode
        dict("clerk_empcode") = _clerk_empcode
        dict("dbcode") = _dbcode
        dict("isautoreconcile") = _isautoreconcile
        dict("cashclient") = _cashclient
        dict("openitem") = _openitem
        dict("workshopclient") = _workshopclient
        dict("is_suspended") = _is_suspended
        dict("nameregistered") = _nameregistered
        dict("identitynumber") = _identitynumber
        dict("datelastvisit") = _datelastvisit
        dict("selected") = _selected
        dict("servicecontract") = _servicecontract
        dict("terms") = _terms
        dict("clientofbranch") = _clientofbranch
        dict("branch") = _branch
        dict("interest") = _interest
        dict("fax") = _fax
        dict("memo") = _memo
        dict("dateaccopen") = _dateaccopen
        
        Return dict
        
    End Function
    
    ''' <summary>
    ''' Copies the reader's current row into the fields; the reader must already be positioned on a
    ''' row. The lookups use the lowercase property names, so colidx must hold those names or
    ''' compare without case. Columns absent from colidx are skipped and keep their previous values.
    ''' Like _FromDictionary, this bypasses the setters and raises no change notifications.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        
        ' Holds the column ordinal. Each successful TryGetValue overwrites it before use.
        Dim i As Integer = 0
        
        'custno
        If colidx.TryGetValue("custno", i) = True Then
            
            ' IsDBNull is tested before every typed getter because typed getters are not meant for
            ' NULL cells. Reversing the order breaks on any NULL column, such as a customer
            ' without a visit date. Each block handles one field on its own, so their order
            ' carries no meaning.
            If reader.IsDBNull(i) = True Then
                
                _custno = Nothing
                
            Else
                
                ' GetInt32 expects the provider to expose a 32-bit integer. A column of another
                ' integer width may throw rather than be converted.
                _custno = reader.GetInt32(i)
                
            End If
            
        End If
        
        'aktief
        If colidx.TryGetValue("aktief", i) = True Then
            
            If reader.IsDBNull(i) = True Then
                
                _aktief = Nothing
                
            Else
                
                ' The NULL-to-False collapse seen in _FromDictionary applies here to every Boolean
                ' column.
                _aktief = reader.GetBoolean(i)
                
            End If
            
        End If
        
        'initial
        If colidx.TryGetValue("initial", i) = True Then
            
            If reader.IsDBNull(i) = True Then
                
                _initial = Nothing
                
            Else
                
                _initial = reader.GetString(i)
                
            End If
            
        End If
        
        'name
        If colidx.TryGetValue("name", i) = True Then
            
            If reader.IsDBNull(i) = True Then
                
                _name = Nothing
                
            Else
                
                _name = reader.GetString(i)
                
            End If
            
        End If
        
        'tel
        If colidx.TryGetValue("tel", i) = True Then
            
            If reader.IsDBNull(i) = True Then
                
                _tel = Nothing
                
            Else
                
                _tel = reader.GetString(i)
                
            End If
            
        End If
        
        'rep_empcode
        If colidx.TryGetValue("rep_empcode", i) = True Then
            
            If reader.IsDBNull(i) = True Then
                
                _rep_empcode = Nothing
                
            Else
                
                _rep_empcode = reader.GetString(i)
                
            End If
            
        End If
        
        'clerk_empcode
        If colidx.TryGetValue("clerk_empcode", i) = True Then
            
            If reader.IsDBNull(i) = True Then
                
                _clerk_empcode = Nothing
                
            Else
                
                _clerk_empcode = reader.GetString(i)
                
            End If
            
        End If
        
        'dbcode
        If colidx.TryGetValue("dbcode", i) = True Then
            
            If reader.IsDBNull(i) = True Then
                
                _dbcode = Nothing
                
            Else
                
                _dbcode = reader.GetString(i)
                
            End If
            
        End If
        
        'isautoreconcile
        If colidx.TryGetValue("isautoreconcile", i) = True Then
            
            If reader.IsDBNull(i) = True Then
                
                _isautoreconcile = Nothing
                
            Else
                
                _isautoreconcile = reader.GetBoolean(i)
                
            End If
            
        End If
        
        'cashclient
        If colidx.TryGetValue("cashclient", i) = True Then
            
            If reader.IsDBNull(i) = True Then
                
                _cashclient = Nothing
                
            Else
                
                _cashclient = reader.GetBoolean(i)
                
            End If
            
        End If
        
        'openitem
        If colidx.TryGetValue("openitem", i) = True Then
            
            If reader.IsDBNull(i) = True Then
                
                _openitem = Nothing
                
            Else
                
                _openitem = reader.GetBoolean(i)
                
            End If
            
        End If
        
        'workshopclient
        If colidx.TryGetValue("workshopclient", i) = True Then
            
            If reader.IsDBNull(i) = True Then
                
                _workshopclient = Nothing
                
            Else
                
                _workshopclient = reader.GetBoolean(i)
                
            End If
            
        End If
        
        'is_suspended
        If colidx.TryGetValue("is_suspended", i) = True Then
            
            If reader.IsDBNull(i) = True Then
                
                _is_suspended = Nothing
                
            Else
                
                _is_suspended = reader.GetBoolean(i)
                
            End If
            
        End If
        
        'nameregistered
        If colidx.TryGetValue("nameregistered", i) = True Then
            
            If reader.IsDBNull(i) = True Then
                
                _nameregistered = Nothing
                
            Else
                
                _nameregistered = reader.GetString(i)
                
            End If
            
        End If
        
        'identitynumber
        If colidx.TryGetValue("identitynumber", i) = True Then
            
            If reader.IsDBNull(i) = True Then
                
                _identitynumber = Nothing
                
            Else
                
                _identitynumber = reader.GetString(i)
                
            End If
            
        End If
        
        'datelastvisit
        If colidx.TryGetValue("datelastvisit", i) = True Then
            
            If reader.IsDBNull(i) = True Then
                
                _datelastvisit = Nothing
                
            Else
                
                ' GetDateTime returns a plain Date, which widens implicitly into the Nullable
                ' field.
                _datelastvisit = reader.GetDateTime(i)
                
            End If
            
        End If
        
        'selected
        If colidx.TryGetValue("selected", i) = True Then
            
            If reader.IsDBNull(i) = True Then
                
                _selected = Nothing
                
            Else
                
                _selected = reader.GetBoolean(i)
                
            End If
            
        End If
        
        'servicecontract
        If colidx.TryGetValue("servicecontract", i) = True Then
            
            If reader.IsDBNull(i) = True Then
                
                _servicecontract = Nothing
                
            Else
                
                _servicecontract = reader.GetString(i)
                
            End If
            
        End If
        
        'terms
        If colidx.TryGetValue("terms", i) = True Then
            
            If reader.IsDBNull(i) = True Then
                
                _terms = Nothing
                
            Else
                
                _terms = reader.GetString(i)
                
            End If
            
        End If
        
        'clientofbranch
        If colidx.TryGetValue("clientofbranch", i) = True Then
            
            If reader.IsDBNull(i) = True Then
                
                _clientofbranch = Nothing
                
            Else
                
                ' clientofbranch and branch read two differently aliased BRANCH_NAME columns of
                ' the same C_BRANCHES table.
                _clientofbranch = reader.GetString(i)
                
            End If
            
        End If
        
        'branch
        If colidx.TryGetValue("branch", i) = True Then
            
            If reader.IsDBNull(i) = True Then
                
                _branch = Nothing
                
            Else
                
                _branch = reader.GetString(i)
                
            End If
            
        End If
        
        'interest
        If colidx.TryGetValue("interest", i) = True Then
            
            If reader.IsDBNull(i) = True Then
                
                _interest = Nothing
                
            Else
                
                ' GetDecimal returns the value as the provider supplies it, with no further
                ' rounding here.
                _interest = reader.GetDecimal(i)
                
            End If
            
        End If
        
        'fax
        If colidx.TryGetValue("fax", i) = True Then
            
            If reader.IsDBNull(i) = True Then
                
                _fax = Nothing
                
            Else
                
                _fax = reader.GetString(i)
                
            End If
            
        End If
        
        'memo
        If colidx.TryGetValue("memo", i) = True Then
            
            If reader.IsDBNull(i) = True Then
                
                _memo = Nothing
                
            Else
                
                _memo = reader.GetString(i)
                
            End If
            
        End If
        
        'dateaccopen
        If colidx.TryGetValue("dateaccopen", i) = True Then
            
            If reader.IsDBNull(i) = True Then
                
                _dateaccopen = Nothing
                
            Else
                
                _dateaccopen = reader.GetDateTime(i)
                
            End If
            
        End If
        
    End Sub
    
    ''' <summary>
    ''' Returns the query text for every DBMASTER row. The LEFT JOINs to employees, service
    ''' contract, payment terms and two branch lookups mean a missing reference produces NULL
    ''' columns instead of dropping the customer. The text has no WHERE or ORDER BY clause.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __SQL_Select_All As System.String
        Get
            ' The multi-line SQL sits in the source verbatim as a CDATA XML literal inside an
            ' XElement. Value then returns only that text, with line breaks and trailing spaces
            ' kept.
            Dim xl As New XElement("sql")
            ' The column aliases must match the names the loaders look up. The memo column keeps
            ' characters 1 to 3200 of MEMO, so a 5000-character memo arrives as its first 3200,
            ' and the cast gives it a VARCHAR(3200) type. 0 AS selected puts the same constant in
            ' every row.
            xl.Add(<![CDATA[SELECT
  DBMASTER.CUSTNO,
  DBMASTER.AKTIEF,
  DBMASTER.INITIAL,
  DBMASTER.NAME,
  DBMASTER.TEL,
  emp_rep.EMPCODE AS rep_empcode,
  emp_clerk.EMPCODE AS clerk_empcode,
  DBMASTER.DBCODE,
  DBMASTER.ISAUTORECONCILE,
  DBMASTER.CASHCLIENT,
  DBMASTER.OPENITEM,
  DBMASTER.WORKSHOPCLIENT,
  DBMASTER.IS_SUSPENDED,
  DBMASTER.NAMEREGISTERED,
  DBMASTER.IDENTITYNUMBER,
  DBMASTER.DATELASTVISIT,
  0 AS selected,
  DB_SERVICE_CONTRACT.NAME AS ServiceContract,
  DBPAYMENTTERMS.NAME AS terms,
  branch_cof.BRANCH_NAME as clientofbranch,
  branch.BRANCH_NAME as branch,
  DBMASTER.INTEREST,
  DBMASTER.FAX,
  cast(SUBSTRING(DBMASTER.MEMO FROM 1 FOR 3200) as VARCHAR(3200)) as memo,
  DBMASTER.DATEACCOPEN 
FROM
  DBMASTER
  LEFT JOIN EMPLOYEES AS emp_clerk ON DBMASTER.CLERKNO_EMPNO = emp_clerk.EMPNO
  LEFT JOIN EMPLOYEES AS emp_rep ON DBMASTER.REP_EMPNO = emp_rep.EMPNO
  LEFT JOIN DB_SERVICE_CONTRACT ON DBMASTER.SERVICECONTRACTNO = DB_SERVICE_CONTRACT.SERVICE_CONTRACTNO
  LEFT JOIN DBPAYMENTTERMS ON DBMASTER.PAYMENTTERMSNO = DBPAYMENTTERMS.PAYMENTTERMSNO
  LEFT JOIN C_BRANCHES branch_cof ON DBMASTER.CLIENTOFCOMPANY = branch_cof.BRANCHNO
  LEFT JOIN C_BRANCHES branch ON DBMASTER.BRANCHNO = branch.BRANCHNO
  ]]>)
        ' Each read of the property builds a new XElement and returns a new string.
        Return xl.Value
        End Get
    End Property
    
    ''' <summary>
    ''' Wraps a copy of the same SELECT as a derived table and counts its rows. The count therefore
    ''' includes any row a LEFT JOIN repeats, just as __SQL_Select_All returns it. The text is
    ''' duplicated rather than shared, so an edit to one query must be copied to the other.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __SQL_Count_All As String
        Get
            Dim xl As New XElement("sql")
            ' The closing parenthesis of the derived table sits inside the CDATA, directly after
            ' the last join.
            xl.Add(<![CDATA[SELECT count(*) FROM (SELECT
  DBMASTER.CUSTNO,
  DBMASTER.AKTIEF,
  DBMASTER.INITIAL,
  DBMASTER.NAME,
  DBMASTER.TEL,
  emp_rep.EMPCODE AS rep_empcode,
  emp_clerk.EMPCODE AS clerk_empcode,
  DBMASTER.DBCODE,
  DBMASTER.ISAUTORECONCILE,
  DBMASTER.CASHCLIENT,
  DBMASTER.OPENITEM,
  DBMASTER.WORKSHOPCLIENT,
  DBMASTER.IS_SUSPENDED,
  DBMASTER.NAMEREGISTERED,
  DBMASTER.IDENTITYNUMBER,
  DBMASTER.DATELASTVISIT,
  0 AS selected,
  DB_SERVICE_CONTRACT.NAME AS ServiceContract,
  DBPAYMENTTERMS.NAME AS terms,
  branch_cof.BRANCH_NAME as clientofbranch,
  branch.BRANCH_NAME as branch,
  DBMASTER.INTEREST,
  DBMASTER.FAX,
  cast(SUBSTRING(DBMASTER.MEMO FROM 1 FOR 3200) as VARCHAR(3200)) as memo,
  DBMASTER.DATEACCOPEN 
FROM
  DBMASTER
  LEFT JOIN EMPLOYEES AS emp_clerk ON DBMASTER.CLERKNO_EMPNO = emp_clerk.EMPNO
  LEFT JOIN EMPLOYEES AS emp_rep ON DBMASTER.REP_EMPNO = emp_rep.EMPNO
  LEFT JOIN DB_SERVICE_CONTRACT ON DBMASTER.SERVICECONTRACTNO = DB_SERVICE_CONTRACT.SERVICE_CONTRACTNO
  LEFT JOIN DBPAYMENTTERMS ON DBMASTER.PAYMENTTERMSNO = DBPAYMENTTERMS.PAYMENTTERMSNO
  LEFT JOIN C_BRANCHES branch_cof ON DBMASTER.CLIENTOFCOMPANY = branch_cof.BRANCHNO
  LEFT JOIN C_BRANCHES branch ON DBMASTER.BRANCHNO = branch.BRANCHNO
  )]]>)
            Return xl.Value
        End Get
    End Property
    
End Class


End Namespace
