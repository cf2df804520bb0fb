' Holds one row of a query that reads DBDETAIL entries and, through left outer joins, adds columns
' from DBMASTER, EMPLOYEES, CRMASTER and DBPAYMENTTERMS, exposing each column as a change-tracked
' property. Rows are filled by _FromSQLReader from an open reader or by _FromDictionary from a
' name-keyed map, and _ToDictionary emits the same keys, so the loaders, _Fields, the dictionaries
' and the setters share one set of 27 lowercase names. The loaders write the backing fields
' directly, while the public setters compare old and new values and call PropertyHasChanged only
' on a real change. __SQL_Select_All supplies the row source and __SQL_Count_All wraps that same
' SELECT to count it. No table name, primary key value or key column name is reported.
Imports System.Runtime.Serialization

Namespace Queries
''' <summary>
''' Passes its own type to DDBaseGeneric and overrides its metadata, conversion and SQL members.
''' </summary>
Public Class customer_detail
    Inherits DDBaseGeneric(Of customer_detail)

    ''' <summary>
    ''' Each field backs the property of the same name without the leading underscore; the loaders
    ''' assign these directly, so only the public setters produce change notifications.
    ''' </summary>
    Private _name As String
    Private _dbdate As Nullable(Of DateTime)
    Private _auditno As Nullable(Of Int32)
    Private _docrefno As Nullable(Of Int32)
    Private _description As String
    Private _reference As String
    Private _module_ As String
    ''' <summary>
    ''' _debit, _credit, _allocations and _debitmincredit are plain Decimal, so a NULL column is
    ''' stored as 0 and cannot be told apart from a real zero once loaded.
    ''' </summary>
    Private _debit As Decimal
    Private _credit As Decimal
    Private _vatno As Nullable(Of Int32)
    Private _clerkno As Nullable(Of Int32)
    Private _empno As Nullable(Of Int32)
    Private _empcode As String
    Private _allocations As Decimal
    Private _allocationnote As String
    Private _allocated As String
    Private _orderno As String
    Private _useredit As Nullable(Of Int32)
    Private _editdate As Nullable(Of DateTime)
    Private _dbdetailno As Nullable(Of Int32)
    Private _dbcode As String
    Private _custno As Nullable(Of Int32)
    Private _initial As String
    ''' <summary>
    ''' Filled only from the query's computed DEBIT minus CREDIT column; nothing in this class
    ''' recomputes it, so after debit or credit is changed through a setter it keeps its loaded
    ''' value until the row is read again.
    ''' </summary>
    Private _debitmincredit As Decimal
    Private _nota As String
    Private _dealer_name As String
    Private _payment_terms As String

    ''' <summary>
    ''' Returns the same literal for every instance; it is not computed from the SQL text below, so
    ''' editing the query leaves this value unchanged.
    ''' </summary>
    <IgnoreDataMember>
    Public ReadOnly Property __qhash As String
        Get
            Return "f0d9a618d0ffa179c6758a74ee10888c313a9e47"
        End Get
    End Property

    ''' <summary>
    ''' Reports no table name; the rows come from the joined SELECT in __SQL_Select_All rather than
    ''' from a single table.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __table As String
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' The getter returns Nothing and the setter discards its argument, so assigning a key has no
    ''' effect and reading it back still yields Nothing.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides Property __primarykey As Object
        Get
            Return Nothing
        End Get
        Set(value As Object)
        End Set
    End Property

    ''' <summary>
    ''' Reports no key column name, in line with __primarykey returning Nothing.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' String setter pattern used by every String property here: Nothing over Nothing is no change;
    ''' a non-null value is compared with String.Equals, which is ordinal and case-sensitive, so
    ''' "abc" over "ABC" counts as a change, and "" over Nothing also counts because Equals(Nothing)
    ''' is False.
    ''' </summary>
    <DataMember>
    Public Overridable Property name As String
        Get
            Return _name
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            ' The Nothing test has to come first because calling Equals on a null value would
            ' throw a NullReferenceException.
            If value Is Nothing Then
                If _name IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_name) Then
                changed = True
            End If
            If changed Then
                _name = value
                ' The literal passed must match the key used in _Fields, _ToDictionary and both
                ' loaders; it is a plain string, so renaming the property does not update it.
                PropertyHasChanged("name")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable setter pattern used by the Nullable properties: clearing a set value is a change
    ''' and Nothing over Nothing is not. A non-null value is compared with Nullable.Equals, which is
    ''' False while the field is empty, so the first real assignment always notifies. DateTime
    ''' equality compares ticks only, so a value differing just in Kind counts as unchanged and the
    ''' old Kind is kept.
    ''' </summary>
    <DataMember>
    Public Overridable Property dbdate As Nullable(Of DateTime)
        Get
            Return _dbdate
        End Get
        Set(value As Nullable(Of DateTime))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _dbdate.HasValue Then changed = True
            ElseIf Not value.Equals(_dbdate) Then
                changed = True
            End If
            If changed Then
                _dbdate = value
                PropertyHasChanged("dbdate")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same change test as dbdate applied to Int32: setting 5 over 5 raises nothing, while 5 over
    ''' Nothing raises "auditno".
    ''' </summary>
    <DataMember>
    Public Overridable Property auditno As Nullable(Of Int32)
        Get
            Return _auditno
        End Get
        Set(value As Nullable(Of Int32))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _auditno.HasValue Then changed = True
            ElseIf Not value.Equals(_auditno) Then
                changed = True
            End If
            If changed Then
                _auditno = value
                PropertyHasChanged("auditno")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property docrefno As Nullable(Of Int32)
        Get
            Return _docrefno
        End Get
        Set(value As Nullable(Of Int32))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _docrefno.HasValue Then changed = True
            ElseIf Not value.Equals(_docrefno) Then
                changed = True
            End If
            If changed Then
                _docrefno = value
                PropertyHasChanged("docrefno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Holds DBDETAIL.DESCRIPTION; the DESCRIPTION column of DBPAYMENTTERMS arrives separately
    ''' under the alias payment_terms.
    ''' </summary>
    <DataMember>
    Public Overridable Property description As String
        Get
            Return _description
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _description IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_description) Then
                changed = True
            End If
            If changed Then
                _description = value
                PropertyHasChanged("description")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property reference As String
        Get
            Return _reference
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _reference IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_reference) Then
                changed = True
            End If
            If changed Then
                _reference = value
                PropertyHasChanged("reference")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The trailing underscore matches the SQL alias MODULE AS module_, and the loaders and
    ''' dictionaries all use "module_", so renaming one side breaks the column match.
    ''' </summary>
    <DataMember>
    Public Overridable Property module_ As String
        Get
            Return _module_
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _module_ IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_module_) Then
                changed = True
            End If
            If changed Then
                _module_ = value
                PropertyHasChanged("module_")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal setter pattern: &lt;&gt; compares numeric value, not scale, so 1.00 over 1.0 counts
    ''' as unchanged, raises nothing, and the field keeps its old scale, which can show when the
    ''' value is formatted.
    ''' </summary>
    <DataMember>
    Public Overridable Property debit As Decimal
        Get
            Return _debit
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _debit <> value Then changed = True
            If changed Then
                _debit = value
                PropertyHasChanged("debit")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property credit As Decimal
        Get
            Return _credit
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _credit <> value Then changed = True
            If changed Then
                _credit = value
                PropertyHasChanged("credit")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property vatno As Nullable(Of Int32)
        Get
            Return _vatno
        End Get
        Set(value As Nullable(Of Int32))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _vatno.HasValue Then changed = True
            ElseIf Not value.Equals(_vatno) Then
                changed = True
            End If
            If changed Then
                _vatno = value
                PropertyHasChanged("vatno")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property clerkno As Nullable(Of Int32)
        Get
            Return _clerkno
        End Get
        Set(value As Nullable(Of Int32))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _clerkno.HasValue Then changed = True
            ElseIf Not value.Equals(_clerkno) Then
                changed = True
            End If
            If changed Then
                _clerkno = value
                PropertyHasChanged("clerkno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' DBDETAIL's own EMPNO and also the join key to EMPLOYEES; changing it here does not refresh
    ''' empcode, which stays as loaded.
    ''' </summary>
    <DataMember>
    Public Overridable Property empno As Nullable(Of Int32)
        Get
            Return _empno
        End Get
        Set(value As Nullable(Of Int32))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _empno.HasValue Then changed = True
            ElseIf Not value.Equals(_empno) Then
                changed = True
            End If
            If changed Then
                _empno = value
                PropertyHasChanged("empno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The only column taken from EMPLOYEES; it is Nothing when DBDETAIL.EMPNO is NULL or matches
    ''' no employee, while empno still shows DBDETAIL's value.
    ''' </summary>
    <DataMember>
    Public Overridable Property empcode As String
        Get
            Return _empcode
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _empcode IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_empcode) Then
                changed = True
            End If
            If changed Then
                _empcode = value
                PropertyHasChanged("empcode")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same numeric change test as debit, and a NULL ALLOCATIONS column loads as 0.
    ''' </summary>
    <DataMember>
    Public Overridable Property allocations As Decimal
        Get
            Return _allocations
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _allocations <> value Then changed = True
            If changed Then
                _allocations = value
                PropertyHasChanged("allocations")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property allocationnote As String
        Get
            Return _allocationnote
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _allocationnote IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_allocationnote) Then
                changed = True
            End If
            If changed Then
                _allocationnote = value
                PropertyHasChanged("allocationnote")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property allocated As String
        Get
            Return _allocated
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _allocated IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_allocated) Then
                changed = True
            End If
            If changed Then
                _allocated = value
                PropertyHasChanged("allocated")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property orderno As String
        Get
            Return _orderno
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _orderno IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_orderno) Then
                changed = True
            End If
            If changed Then
                _orderno = value
                PropertyHasChanged("orderno")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property useredit As Nullable(Of Int32)
        Get
            Return _useredit
        End Get
        Set(value As Nullable(Of Int32))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _useredit.HasValue Then changed = True
            ElseIf Not value.Equals(_useredit) Then
                changed = True
            End If
            If changed Then
                _useredit = value
                PropertyHasChanged("useredit")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property editdate As Nullable(Of DateTime)
        Get
            Return _editdate
        End Get
        Set(value As Nullable(Of DateTime))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _editdate.HasValue Then changed = True
            ElseIf Not value.Equals(_editdate) Then
                changed = True
            End If
            If changed Then
                _editdate = value
                PropertyHasChanged("editdate")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read from DBDETAIL, the driving table of the query, so unlike the joined columns it is never
    ''' emptied by a join finding no match.
    ''' </summary>
    <DataMember>
    Public Overridable Property dbdetailno As Nullable(Of Int32)
        Get
            Return _dbdetailno
        End Get
        Set(value As Nullable(Of Int32))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _dbdetailno.HasValue Then changed = True
            ElseIf Not value.Equals(_dbdetailno) Then
                changed = True
            End If
            If changed Then
                _dbdetailno = value
                PropertyHasChanged("dbdetailno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Taken from DBMASTER, so it is Nothing for any detail row whose CUSTNO has no DBMASTER match;
    ''' name and initial behave the same way.
    ''' </summary>
    <DataMember>
    Public Overridable Property dbcode As String
        Get
            Return _dbcode
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _dbcode IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_dbcode) Then
                changed = True
            End If
            If changed Then
                _dbcode = value
                PropertyHasChanged("dbcode")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read from DBDETAIL.CUSTNO rather than DBMASTER, so it keeps its value even when no DBMASTER
    ''' row matches and dbcode, name and initial are Nothing.
    ''' </summary>
    <DataMember>
    Public Overridable Property custno As Nullable(Of Int32)
        Get
            Return _custno
        End Get
        Set(value As Nullable(Of Int32))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _custno.HasValue Then changed = True
            ElseIf Not value.Equals(_custno) Then
                changed = True
            End If
            If changed Then
                _custno = value
                PropertyHasChanged("custno")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property initial As String
        Get
            Return _initial
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _initial IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_initial) Then
                changed = True
            End If
            If changed Then
                _initial = value
                PropertyHasChanged("initial")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same numeric change test as debit; assigning debit or credit never updates this value, and
    ''' assigning it never changes them.
    ''' </summary>
    <DataMember>
    Public Overridable Property debitmincredit As Decimal
        Get
            Return _debitmincredit
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _debitmincredit <> value Then changed = True
            If changed Then
                _debitmincredit = value
                PropertyHasChanged("debitmincredit")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property nota As String
        Get
            Return _nota
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _nota IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_nota) Then
                changed = True
            End If
            If changed Then
                _nota = value
                PropertyHasChanged("nota")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reached through two joins, DBDETAIL to DBMASTER on CUSTNO and DBMASTER to CRMASTER on
    ''' DEALERNO = CREDITORNO, so it is Nothing if either link finds no row.
    ''' </summary>
    <DataMember>
    Public Overridable Property dealer_name As String
        Get
            Return _dealer_name
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _dealer_name IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_dealer_name) Then
                changed = True
            End If
            If changed Then
                _dealer_name = value
                PropertyHasChanged("dealer_name")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Holds DBPAYMENTTERMS.DESCRIPTION, reached through DBMASTER.PAYMENTTERMSNO, so it is Nothing
    ''' when the customer row or its terms row is missing.
    ''' </summary>
    <DataMember>
    Public Overridable Property payment_terms As String
        Get
            Return _payment_terms
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _payment_terms IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_payment_terms) Then
                changed = True
            End If
            If changed Then
                _payment_terms = value
                PropertyHasChanged("payment_terms")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Maps each of the 27 property names to its declared type, with the capacity equal to the
    ''' entry count; a column added to the query needs a matching entry here, a property, a
    ''' _ToDictionary key and a branch in each loader.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim fields As New Dictionary(Of String, Type)(27)
        fields("name") = GetType(String)
        fields("dbdate") = GetType(Nullable(Of DateTime))
        fields("auditno") = GetType(Nullable(Of Int32))
        fields("docrefno") = GetType(Nullable(Of Int32))
        fields("description") = GetType(String)
        fields("reference") = GetType(String)
        fields("module_") = GetType(String)
        fields("debit") = GetType(Decimal)
        fields("credit") = GetType(Decimal)
        fields("vatno") = GetType(Nullable(Of Int32))
        fields("clerkno") = GetType(Nullable(Of Int32))
        fields("empno") = GetType(Nullable(Of Int32))
        fields("empcode") = GetType(String)
        fields("allocations") = GetType(Decimal)
        fields("allocationnote") = GetType(String)
        fields("allocated") = GetType(String)
        fields("orderno") = GetType(String)
        fields("useredit") = GetType(Nullable(Of Int32))
        fields("editdate") = GetType(Nullable(Of DateTime))
        fields("dbdetailno") = GetType(Nullable(Of Int32))
        fields("dbcode") = GetType(String)
        fields("custno") = GetType(Nullable(Of Int32))
        fields("initial") = GetType(String)
        fields("debitmincredit") = GetType(Decimal)
        fields("nota") = GetType(String)
        fields("dealer_name") = GetType(String)
        fields("payment_terms") = GetType(String)

        Return fields
    End Function

    ''' <summary>
    ''' Copies values from a name-keyed map straight into the backing fields, so no
    ''' PropertyHasChanged calls are made. A missing key leaves that field as it was, so a partial
    ''' map updates only the columns it names; DBNull.Value becomes Nothing for String and Nullable
    ''' fields and 0 for Decimal fields.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' TryGetValue overwrites tmpval on every lookup, and each branch reads it only when the
        ' lookup succeeded, so no value carries over from one key to the next.
        Dim tmpval As Object = Nothing
        If dict.TryGetValue("name", tmpval) Then
            If tmpval Is DBNull.Value Then
                Me._name = Nothing
            Else
                ' CStr converts non-string values instead of failing, so a boxed Int32 42 is
                ' stored as "42".
                Me._name = CStr(tmpval)
            End If
        End If

        Dim tmpNullable_Date As Nullable(Of DateTime)
        If dict.TryGetValue("dbdate", tmpval) Then
            If tmpval Is DBNull.Value Then
                Me._dbdate = Nothing
            Else
                ' CType unboxes a boxed DateTime into the Nullable, and a plain Nothing entry, as
                ' _ToDictionary writes for an empty value, also ends up as Nothing.
                Me._dbdate = CType(tmpval, Nullable(Of DateTime))
            End If
        End If

        Dim tmpNullable_Int32 As Nullable(Of Int32)
        If dict.TryGetValue("auditno", tmpval) Then
            If tmpval Is DBNull.Value Then
                Me._auditno = Nothing
            Else
                Me._auditno = CType(tmpval, Nullable(Of Int32))
            End If
        End If

        If dict.TryGetValue("docrefno", tmpval) Then
            If tmpval Is DBNull.Value Then
                Me._docrefno = Nothing
            Else
                Me._docrefno = CType(tmpval, Nullable(Of Int32))
            End If
        End If

        If dict.TryGetValue("description", tmpval) Then
            If tmpval Is DBNull.Value Then
                Me._description = Nothing
            Else
                Me._description = CStr(tmpval)
            End If
        End If

        If dict.TryGetValue("reference", tmpval) Then
            If tmpval Is DBNull.Value Then
                Me._reference = Nothing
            Else
                Me._reference = CStr(tmpval)
            End If
        End If

        If dict.TryGetValue("module_", tmpval) Then
            If tmpval Is DBNull.Value Then
                Me._module_ = Nothing
            Else
                Me._module_ = CStr(tmpval)
            End If
        End If

        If dict.TryGetValue("debit", tmpval) Then
            If tmpval Is DBNull.Value Then
                ' Decimal cannot hold NULL, so DBNull is stored as 0; a row whose DEBIT was NULL
                ' then comes back from _ToDictionary as 0, not as NULL.
                Me._debit = 0
            Else
                ' CDec also converts other numeric boxes, e.g. a boxed Int32 7 becomes 7D.
                Me._debit = CDec(tmpval)
            End If
        End If

        If dict.TryGetValue("credit", tmpval) Then
            If tmpval Is DBNull.Value Then
                Me._credit = 0
            Else
                Me._credit = CDec(tmpval)
            End If
        End If

        If dict.TryGetValue("vatno", tmpval) Then
            If tmpval Is DBNull.Value Then
                Me._vatno = Nothing
            Else
                Me._vatno = CType(tmpval, Nullable(Of Int32))
            End If
        End If

        If dict.TryGetValue("clerkno", tmpval) Then
            If tmpval Is DBNull.Value Then
                Me._clerkno = Nothing
            Else
                Me._clerkno = CType(tmpval, Nullable(Of Int32))
            End If
        End If

        If dict.TryGetValue("empno", tmpval) Then
            If tmpval Is DBNull.Value Then
                Me._empno = Nothing
            Else
                Me._empno = CType(tmpval, Nullable(Of Int32))
            End If
        End If

        If dict.TryGetValue("empcode", tmpval) Then
            If tmpval Is DBNull.Value Then
                Me._empcode = Nothing
            Else
                Me._empcode = CStr(tmpval)
            End If
        End If

        If dict.TryGetValue("allocations", tmpval) Then
            If tmpval Is DBNull.Value Then
                Me._allocations = 0
            Else
                Me._allocations = CDec(tmpval)
            End If
        End If

        If dict.TryGetValue("allocationnote", tmpval) Then
            If tmpval Is DBNull.Value Then
                Me._allocationnote = Nothing
            Else
                Me._allocationnote = CStr(tmpval)
            End If
        End If

        If dict.TryGetValue("allocated", tmpval) Then
            If tmpval Is DBNull.Value Then
                Me._allocated = Nothing
            Else
                Me._allocated = CStr(tmpval)
            End If
        End If

        If dict.TryGetValue("orderno", tmpval) Then
            If tmpval Is DBNull.Value Then
                Me._orderno = Nothing
            Else
                Me._orderno = CStr(tmpval)
            End If
        End If

        If dict.TryGetValue("useredit", tmpval) Then
            If tmpval Is DBNull.Value Then
                Me._useredit = Nothing
            Else
                Me._useredit = CType(tmpval, Nullable(Of Int32))
            End If
        End If

        If dict.TryGetValue("editdate", tmpval) Then
            If tmpval Is DBNull.Value Then
                Me._editdate = Nothing
            Else
                Me._editdate = CType(tmpval, Nullable(Of DateTime))
            End If
        End If

        If dict.TryGetValue("dbdetailno", tmpval) Then
            If tmpval Is DBNull.Value Then
                Me._dbdetailno = Nothing
            Else
                Me._dbdetailno = CType(tmpval, Nullable(Of Int32))
            End If
        End If

        If dict.TryGetValue("dbcode", tmpval) Then
            If tmpval Is DBNull.Value Then
                Me._dbcode = Nothing
            Else
                Me._dbcode = CStr(tmpval)
            End If
        End If

        If dict.TryGetValue("custno", tmpval) Then
            If tmpval Is DBNull.Value Then
                Me._custno = Nothing
            Else
                Me._custno = CType(tmpval, Nullable(Of Int32))
            End If
        End If

        If dict.TryGetValue("initial", tmpval) Then
            If tmpval Is DBNull.Value Then
                Me._initial = Nothing
            Else
                Me._initial = CStr(tmpval)
            End If
        End If

        If dict.TryGetValue("debitmincredit", tmpval) Then
            If tmpval Is DBNull.Value Then
                Me._debitmincredit = 0
            Else
                Me._debitmincredit = CDec(tmpval)
            End If
        End If

        If dict.TryGetValue("nota", tmpval) Then
            If tmpval Is DBNull.Value Then
                Me._nota = Nothing
            Else
                Me._nota = CStr(tmpval)
            End If
        End If

        If dict.TryGetValue("dealer_name", tmpval) Then
            If tmpval Is DBNull.Value Then
                Me._dealer_name = Nothing
            Else
                Me._dealer_name = CStr(tmpval)
            End If
        End If

        If dict.TryGetValue("payment_terms", tmpval) Then
            If tmpval Is DBNull.Value Then
                Me._payment_terms = Nothing
            Else
                Me._payment_terms = CStr(tmpval)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the reverse of _FromDictionary with the same 27 keys, so passing the result back into
    ''' _FromDictionary restores every field. Values are the raw fields: empty Nullable and String
    ''' fields become Nothing rather than DBNull.Value, and Decimal fields are always numbers, so a
    ''' zero that came from NULL is written as 0.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(27)
        dict("name") = Me._name
        ' Storing a Nullable in an Object boxes either the inner DateTime or Nothing, never a
        ' Nullable wrapper, so readers of the map see a DateTime or Nothing.
        dict("dbdate") = Me._dbdate
        dict("auditno") = Me._auditno
        dict("docrefno") = Me._docrefno
        dict("description") = Me._description
        dict("reference") = Me._reference
        dict("module_") = Me._module_
        dict("debit") = Me._debit
        dict("credit") = Me._credit
        dict("vatno") = Me._vatno
        dict("clerkno") = Me._clerkno
        dict("empno") = Me._empno
        dict("empcode") = Me._empcode
        dict("allocations") = Me._allocations
        dict("allocationnote") = Me._allocationnote
        dict("allocated") = Me._allocated
        dict("orderno") = Me._orderno
        dict("useredit") = Me._useredit
        dict("editdate") = Me._editdate
        dict("dbdetailno") = Me._dbdetailno
        dict("dbcode") = Me._dbcode
        dict("custno") = Me._custno
        dict("initial") = Me._initial
        dict("debitmincredit") = Me._debitmincredit
        dict("nota") = Me._nota
        dict("dealer_name") = Me._dealer_name
        dict("payment_terms") = Me._payment_terms

        Return dict
    End Function

    ''' <summary>
    ''' Reads the current row of reader, using colidx to look up each column's ordinal by property
    ''' name. The reader must already be positioned on a row. Columns absent from colidx are skipped
    ''' and their fields keep earlier values, so an instance reused across rows can carry data over
    ''' from a previous row.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        ' idx is overwritten by each TryGetValue and is only used after a successful lookup.
        Dim idx As Integer = 0

        ' Keys are lowercase property names while the SELECT returns most columns unaliased, e.g.
        ' NAME, so colidx has to resolve them regardless of case, for instance through a
        ' case-insensitive comparer.
        If colidx.TryGetValue("name", idx) Then
            If reader.IsDBNull(idx) Then
                Me._name = Nothing
            Else
                ' Typed getters such as GetString do not convert for common providers and throw
                ' InvalidCastException when the column's type differs, unlike the CStr and CType
                ' path in _FromDictionary.
                Me._name = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("dbdate", idx) Then
            If reader.IsDBNull(idx) Then
                Me._dbdate = Nothing
            Else
                ' GetDateTime returns a DateTime that is widened into the Nullable field.
                Me._dbdate = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("auditno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._auditno = Nothing
            Else
                ' GetInt32 requires a 32-bit integer column; a column of another integer width
                ' would need a different getter.
                Me._auditno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("docrefno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._docrefno = Nothing
            Else
                Me._docrefno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("description", idx) Then
            If reader.IsDBNull(idx) Then
                Me._description = Nothing
            Else
                Me._description = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("reference", idx) Then
            If reader.IsDBNull(idx) Then
                Me._reference = Nothing
            Else
                Me._reference = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("module_", idx) Then
            If reader.IsDBNull(idx) Then
                Me._module_ = Nothing
            Else
                Me._module_ = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("debit", idx) Then
            If reader.IsDBNull(idx) Then
                ' Nothing assigned to a Decimal is its default, 0, which matches the 0 that
                ' _FromDictionary stores for DBNull.
                Me._debit = Nothing
            Else
                Me._debit = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("credit", idx) Then
            If reader.IsDBNull(idx) Then
                Me._credit = Nothing
            Else
                Me._credit = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("vatno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._vatno = Nothing
            Else
                Me._vatno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("clerkno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._clerkno = Nothing
            Else
                Me._clerkno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("empno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._empno = Nothing
            Else
                Me._empno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("empcode", idx) Then
            If reader.IsDBNull(idx) Then
                Me._empcode = Nothing
            Else
                Me._empcode = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("allocations", idx) Then
            If reader.IsDBNull(idx) Then
                Me._allocations = Nothing
            Else
                Me._allocations = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("allocationnote", idx) Then
            If reader.IsDBNull(idx) Then
                Me._allocationnote = Nothing
            Else
                Me._allocationnote = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("allocated", idx) Then
            If reader.IsDBNull(idx) Then
                Me._allocated = Nothing
            Else
                Me._allocated = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("orderno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._orderno = Nothing
            Else
                Me._orderno = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("useredit", idx) Then
            If reader.IsDBNull(idx) Then
                Me._useredit = Nothing
            Else
                Me._useredit = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("editdate", idx) Then
            If reader.IsDBNull(idx) Then
                Me._editdate = Nothing
            Else
                Me._editdate = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("dbdetailno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._dbdetailno = Nothing
            Else
                Me._dbdetailno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("dbcode", idx) Then
            If reader.IsDBNull(idx) Then
                Me._dbcode = Nothing
            Else
                Me._dbcode = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("custno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._custno = Nothing
            Else
                Me._custno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("initial", idx) Then
            If reader.IsDBNull(idx) Then
                Me._initial = Nothing
            Else
                Me._initial = reader.GetString(idx)
            End If
        End If
        ' In SQL any arithmetic with NULL yields NULL, so a row with DEBIT 100.00 and CREDIT NULL
        ' returns NULL here and loads as 0, not 100.00.
        If colidx.TryGetValue("debitmincredit", idx) Then
            If reader.IsDBNull(idx) Then
                Me._debitmincredit = Nothing
            Else
                ' The SELECT casts the difference to decimal(16,2), so values arrive with two
                ' decimals, e.g. DEBIT 150.00 and CREDIT 40.25 give 109.75.
                Me._debitmincredit = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("nota", idx) Then
            If reader.IsDBNull(idx) Then
                Me._nota = Nothing
            Else
                Me._nota = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("dealer_name", idx) Then
            If reader.IsDBNull(idx) Then
                Me._dealer_name = Nothing
            Else
                Me._dealer_name = reader.GetString(idx)
            End If
        End If
        ' The alias payment_terms keeps this column apart from DBDETAIL.DESCRIPTION, which arrives
        ' as DESCRIPTION and loads into description.
        If colidx.TryGetValue("payment_terms", idx) Then
            If reader.IsDBNull(idx) Then
                Me._payment_terms = Nothing
            Else
                Me._payment_terms = reader.GetString(idx)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Returns a SELECT driven by DBDETAIL: the LEFT OUTER JOINs keep detail rows with no employee,
    ''' customer, dealer or payment-terms match, filling those columns with NULL. A joined table
    ''' with repeated key values, e.g. two EMPLOYEES rows sharing one EMPNO, returns that detail row
    ''' once per match.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Select_All As String
        Get
            ' The SQL sits in a CDATA section of an XML literal so characters such as < and & need
            ' no escaping; Value returns the text without the CDATA markers.
            Dim sql = <sql><![CDATA[SELECT
  DBMASTER.NAME,
  DBDETAIL.DBDATE,
  DBDETAIL.AUDITNO,
  DBDETAIL.DOCREFNO,
  DBDETAIL.DESCRIPTION,
  DBDETAIL.REFERENCE,
  DBDETAIL.MODULE AS module_,
  DBDETAIL.DEBIT,
  DBDETAIL.CREDIT,
  DBDETAIL.VATNO,
  DBDETAIL.CLERKNO,
  DBDETAIL.EMPNO,
  EMPLOYEES.EMPCODE,
  DBDETAIL.ALLOCATIONS,
  DBDETAIL.ALLOCATIONNOTE,
  DBDETAIL.ALLOCATED,
  DBDETAIL.ORDERNO,
  DBDETAIL.USEREDIT,
  DBDETAIL.EDITDATE,
  DBDETAIL.DBDETAILNO,
  DBMASTER.DBCODE,
  DBDETAIL.CUSTNO,
  DBMASTER.INITIAL,
    cast((DBDETAIL.DEBIT - DBDETAIL.CREDIT) as decimal(16,2)) AS debitmincredit,
  DBDETAIL.NOTA,
  CRMASTER.NAMETRADING as dealer_name,
  DBPAYMENTTERMS.DESCRIPTION as payment_terms
FROM
  DBDETAIL as DBDETAIL
  LEFT OUTER JOIN EMPLOYEES ON DBDETAIL.EMPNO = EMPLOYEES.EMPNO
  LEFT OUTER JOIN DBMASTER ON DBDETAIL.CUSTNO = DBMASTER.CUSTNO
  LEFT OUTER JOIN CRMASTER ON DBMASTER.DEALERNO = CRMASTER.CREDITORNO
  left join DBPAYMENTTERMS on DBMASTER.PAYMENTTERMSNO = DBPAYMENTTERMS.PAYMENTTERMSNO]]></sql>
            Return sql.Value
        End Get
    End Property


    ''' <summary>
    ''' Wraps the same SELECT as __SQL_Select_All in a derived table and counts its rows, so join
    ''' duplicates are counted just as they are returned; the two copies of the SELECT must be
    ''' edited together or the count stops matching the rows.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Count_All As String
        Get
            Dim sql = <sql><![CDATA[SELECT count(*) FROM (SELECT
  DBMASTER.NAME,
  DBDETAIL.DBDATE,
  DBDETAIL.AUDITNO,
  DBDETAIL.DOCREFNO,
  DBDETAIL.DESCRIPTION,
  DBDETAIL.REFERENCE,
  DBDETAIL.MODULE AS module_,
  DBDETAIL.DEBIT,
  DBDETAIL.CREDIT,
  DBDETAIL.VATNO,
  DBDETAIL.CLERKNO,
  DBDETAIL.EMPNO,
  EMPLOYEES.EMPCODE,
  DBDETAIL.ALLOCATIONS,
  DBDETAIL.ALLOCATIONNOTE,
  DBDETAIL.ALLOCATED,
  DBDETAIL.ORDERNO,
  DBDETAIL.USEREDIT,
  DBDETAIL.EDITDATE,
  DBDETAIL.DBDETAILNO,
  DBMASTER.DBCODE,
  DBDETAIL.CUSTNO,
  DBMASTER.INITIAL,
    cast((DBDETAIL.DEBIT - DBDETAIL.CREDIT) as decimal(16,2)) AS debitmincredit,
  DBDETAIL.NOTA,
  CRMASTER.NAMETRADING as dealer_name,
  DBPAYMENTTERMS.DESCRIPTION as payment_terms
FROM
  DBDETAIL as DBDETAIL
  LEFT OUTER JOIN EMPLOYEES ON DBDETAIL.EMPNO = EMPLOYEES.EMPNO
  LEFT OUTER JOIN DBMASTER ON DBDETAIL.CUSTNO = DBMASTER.CUSTNO
  LEFT OUTER JOIN CRMASTER ON DBMASTER.DEALERNO = CRMASTER.CREDITORNO
  left join DBPAYMENTTERMS on DBMASTER.PAYMENTTERMSNO = DBPAYMENTTERMS.PAYMENTTERMSNO)]]></sql>
            Return sql.Value
        End Get
    End Property

End Class
End Namespace
