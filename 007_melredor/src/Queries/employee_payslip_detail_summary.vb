' Loads a read-only report of payslip lines from processed payment runs. Each row is one earnings,
' deduction, fringe benefit or company contribution line, joined to its payslip, its employee and,
' where one exists, its tax income code. The query class runs the SQL text that the row class
' supplies and returns the rows as a binding list. Each row fills its fields by column name,
' either from a data reader through a name-to-ordinal map or from a name-to-value dictionary, and
' can write itself back out as a dictionary. The row reports no table and an empty key column
' name.
Imports System.Data.SqlClient
Imports System.Linq.Expressions
Imports System.Runtime.Serialization

Imports Newtonsoft.Json

Imports FirebirdSql.Data.FirebirdClient

Namespace Queries

''' <summary>
''' Query over employee_payslip_detail_summary rows, with no filter beyond the one built into the
''' row type's SQL.
''' </summary>
Public Class employee_payslip_detail_summary_qry
    Inherits MelreDorQuery(Of employee_payslip_detail_summary)

    ''' <summary>
    ''' The context is handed straight to the base query; the constructor adds only the flag below.
    ''' </summary>
    Public Sub New(ByVal ddx As MelreDorContext)
        MyBase.New(ddx)
        ' Set in the constructor so the flag is already in place before All or any other caller
        ' invokes Run.
        _readonly_fast_mode = True
    End Sub

    ''' <summary>
    ''' Each call builds a new query object on the given context and runs it, so two calls issue the
    ''' SQL twice and return two separate lists. List is read only after Run has returned.
    ''' </summary>
    Public Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of employee_payslip_detail_summary)
        Dim qry As New employee_payslip_detail_summary_qry(ddx)
        qry.Run()
        Return qry.List
    End Function

End Class

''' <summary>
''' One report row. Its properties raise a change notice only when a value really changes, while the
''' loaders below write the backing fields directly.
''' </summary>
Public Class employee_payslip_detail_summary
    Inherits DDBaseGeneric(Of employee_payslip_detail_summary)

    ''' <summary>
    ''' Returns the same fixed text on every read. IgnoreDataMember keeps it out of serialized
    ''' output, like the other double-underscore members.
    ''' </summary>
    <IgnoreDataMember> Public ReadOnly Property __qhash As String
        Get
            Return "0e8e632b1e824f7f0d92628731e83780d34ccf0d"
        End Get
    End Property

    ''' <summary>
    ''' vbNullString is Nothing, so callers get a null reference here rather than the empty string
    ''' that __pkcolname returns.
    ''' </summary>
    <IgnoreDataMember> Public Overrides ReadOnly Property __table As String
        Get
            Return vbNullString 'no specific table
        End Get
    End Property

    ''' <summary>
    ''' The getter always yields Nothing, boxed as Object, and the setter discards its value, so
    ''' assigning a key never changes the row.
    ''' </summary>
    <IgnoreDataMember> Public Overrides Property __primarykey As Object
        Get
            Return vbNullString 'no specific primary key
        End Get

        Set(ByVal value As Object)
            'do nothing primary key is read only
        End Set
    End Property

    ''' <summary>
    ''' An empty string, not Nothing, which is how this member differs from __table and
    ''' __primarykey.
    ''' </summary>
    <IgnoreDataMember> Public Overrides ReadOnly Property __pkcolname As String
        Get
            ' fake view, no primary key, so you will never be able to use the 
            ' save methods, since you can't possibly have a primary key in 
            ' your view.
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Setter rule shared by every nullable property: Nothing over Nothing is no change, Nothing
    ''' over a value or a value over Nothing is a change, and otherwise Equals decides. For strings
    ''' that comparison is case-sensitive, so "abc" over "ABC" raises a notice.
    ''' </summary>
    <DataMember()> Public Overridable Property sarsincomecodeno As String
        Get
            Return _sarsincomecodeno
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If (value Is Nothing) Then
                If (Not _sarsincomecodeno Is Nothing) Then
                    changed = True
                End If
            ElseIf Not value.Equals(_sarsincomecodeno) Then
                changed = True
            End If
            If changed Then
                ' The field is assigned before PropertyHasChanged runs, so any handler reading the
                ' property sees the new value.
                _sarsincomecodeno = value
                PropertyHasChanged("sarsincomecodeno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Backing field for the SARS income code. It is null when the line has no matching tax income
    ''' code, because of the LEFT JOIN in the SQL.
    ''' </summary>
    Private _sarsincomecodeno As String

    ''' <summary>
    ''' Filled from the tax code's DESCRIPTION, which the SQL aliases as codedescription so it does
    ''' not clash with the line's own DESCRIPTION column.
    ''' </summary>
    <DataMember()> Public Overridable Property codedescription As String
        Get
            Return _codedescription
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If (value Is Nothing) Then
                If (Not _codedescription Is Nothing) Then
                    changed = True
                End If
            ElseIf Not value.Equals(_codedescription) Then
                changed = True
            End If
            If changed Then
                _codedescription = value
                PropertyHasChanged("codedescription")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Null for the same reason as _sarsincomecodeno: no matching tax income code row.
    ''' </summary>
    Private _codedescription As String

    <DataMember()> Public Overridable Property empcode As String
        Get
            Return _empcode
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If (value Is Nothing) Then
                If (Not _empcode Is Nothing) Then
                    changed = True
                End If
            ElseIf Not value.Equals(_empcode) Then
                changed = True
            End If
            If changed Then
                _empcode = value
                PropertyHasChanged("empcode")
            End If
        End Set
    End Property
    Private _empcode As String

    ''' <summary>
    ''' For Integer? the Equals call compares values. Setting 5 over 5 raises nothing, while setting
    ''' 5 over Nothing goes through Equals, which returns False because the old value is empty, and
    ''' so raises a notice.
    ''' </summary>
    <DataMember()> Public Overridable Property empno As Integer?
        Get
            Return _empno
        End Get
        Set(ByVal value As Integer?)
            Dim changed As Boolean = False
            If (value Is Nothing) Then
                If (Not _empno Is Nothing) Then
                    changed = True
                End If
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
    ''' Comes from EMPLOYEES.empno, the column that the SQL joins to EMP_PAYSLIP.EMPLOYEENO.
    ''' </summary>
    Private _empno As Integer?

    <DataMember()> Public Overridable Property firstname As String
        Get
            Return _firstname
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If (value Is Nothing) Then
                If (Not _firstname Is Nothing) Then
                    changed = True
                End If
            ElseIf Not value.Equals(_firstname) Then
                changed = True
            End If
            If changed Then
                _firstname = value
                PropertyHasChanged("firstname")
            End If
        End Set
    End Property
    Private _firstname As String

    <DataMember()> Public Overridable Property initials As String
        Get
            Return _initials
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If (value Is Nothing) Then
                If (Not _initials Is Nothing) Then
                    changed = True
                End If
            ElseIf Not value.Equals(_initials) Then
                changed = True
            End If
            If changed Then
                _initials = value
                PropertyHasChanged("initials")
            End If
        End Set
    End Property
    Private _initials As String

    <DataMember()> Public Overridable Property lastname As String
        Get
            Return _lastname
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If (value Is Nothing) Then
                If (Not _lastname Is Nothing) Then
                    changed = True
                End If
            ElseIf Not value.Equals(_lastname) Then
                changed = True
            End If
            If changed Then
                _lastname = value
                PropertyHasChanged("lastname")
            End If
        End Set
    End Property
    Private _lastname As String

    <DataMember()> Public Overridable Property idno As String
        Get
            Return _idno
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If (value Is Nothing) Then
                If (Not _idno Is Nothing) Then
                    changed = True
                End If
            ElseIf Not value.Equals(_idno) Then
                changed = True
            End If
            If changed Then
                _idno = value
                PropertyHasChanged("idno")
            End If
        End Set
    End Property
    Private _idno As String

    ''' <summary>
    ''' Holds the line's own description from the earnings, deductions, fringe benefit or company
    ''' contribution table, not the tax code description.
    ''' </summary>
    <DataMember()> Public Overridable Property description As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If (value Is Nothing) Then
                If (Not _description Is Nothing) Then
                    changed = True
                End If
            ElseIf Not value.Equals(_description) Then
                changed = True
            End If
            If changed Then
                _description = value
                PropertyHasChanged("description")
            End If
        End Set
    End Property
    Private _description As String

    ''' <summary>
    ''' Amount is a plain Decimal and is compared with &lt;&gt;, so the comparison is numeric.
    ''' Setting 1.00 over 1.0 raises no notice, since the two values are equal.
    ''' </summary>
    <DataMember()> Public Overridable Property amount As Decimal
        Get
            Return _amount
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If (_amount <> value) Then
                changed = True
            End If
            If changed Then
                _amount = value
                PropertyHasChanged("amount")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Earnings keep the sign they are stored with. The other three sections arrive negated by the
    ''' SQL, so a stored deduction of 250.00 is held here as -250.00.
    ''' </summary>
    Private _amount As Decimal

    ''' <summary>
    ''' Copied from EMP_PAYSLIP, so every line of one payslip carries the same date pair.
    ''' </summary>
    <DataMember()> Public Overridable Property todate As Date?
        Get
            Return _todate
        End Get
        Set(ByVal value As Date?)
            Dim changed As Boolean = False
            If (value Is Nothing) Then
                If (Not _todate Is Nothing) Then
                    changed = True
                End If
            ElseIf Not value.Equals(_todate) Then
                changed = True
            End If
            If changed Then
                _todate = value
                PropertyHasChanged("todate")
            End If
        End Set
    End Property
    Private _todate As Date?

    ''' <summary>
    ''' Paired with todate. Each comes from its own payslip column, and nothing here checks that
    ''' fromdate is not later than todate.
    ''' </summary>
    <DataMember()> Public Overridable Property fromdate As Date?
        Get
            Return _fromdate
        End Get
        Set(ByVal value As Date?)
            Dim changed As Boolean = False
            If (value Is Nothing) Then
                If (Not _fromdate Is Nothing) Then
                    changed = True
                End If
            ElseIf Not value.Equals(_fromdate) Then
                changed = True
            End If
            If changed Then
                _fromdate = value
                PropertyHasChanged("fromdate")
            End If
        End Set
    End Property
    Private _fromdate As Date?

    ''' <summary>
    ''' The SQL orders rows by this value, so lines of the same payslip come out next to each other.
    ''' </summary>
    <DataMember()> Public Overridable Property payslipno As Integer?
        Get
            Return _payslipno
        End Get
        Set(ByVal value As Integer?)
            Dim changed As Boolean = False
            If (value Is Nothing) Then
                If (Not _payslipno Is Nothing) Then
                    changed = True
                End If
            ElseIf Not value.Equals(_payslipno) Then
                changed = True
            End If
            If changed Then
                _payslipno = value
                PropertyHasChanged("payslipno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Backing field for payslipno. The SQL takes it from EMP_PAYSLIP.PAYSLIPNO, not from the line
    ''' table.
    ''' </summary>
    Private _payslipno As Integer?

    ''' <summary>
    ''' One of four literals fixed by the SQL: "Earnings", "Deductions", "Fringe Benefit" or
    ''' "Company Contribution". The text tells which source table, and so which sign rule, produced
    ''' the row.
    ''' </summary>
    <DataMember()> Public Overridable Property section As String
        Get
            Return _section
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If (value Is Nothing) Then
                If (Not _section Is Nothing) Then
                    changed = True
                End If
            ElseIf Not value.Equals(_section) Then
                changed = True
            End If
            If changed Then
                _section = value
                PropertyHasChanged("section")
            End If
        End Set
    End Property
    Private _section As String

    ''' <summary>
    ''' Maps each of the 14 column names to the type of its property, with the same keys as the
    ''' other dictionary methods. The capacity of 14 matches the entry count exactly.
    ''' </summary>
    Private Shared Function _Fields() As Generic.Dictionary(Of String, Type)
        Dim dict As New Generic.Dictionary(Of String, Type)(14)
        dict("sarsincomecodeno") = GetType(String)
        dict("codedescription") = GetType(String)
        dict("empcode") = GetType(String)
        dict("empno") = GetType(Integer?)
        dict("firstname") = GetType(String)
        dict("initials") = GetType(String)
        dict("lastname") = GetType(String)
        dict("idno") = GetType(String)
        dict("description") = GetType(String)
        ' Amount is listed as non-nullable Decimal, unlike the other value columns, which matches
        ' the property type.
        dict("amount") = GetType(Decimal)
        dict("todate") = GetType(Date?)
        dict("fromdate") = GetType(Date?)
        dict("payslipno") = GetType(Integer?)
        dict("section") = GetType(String)
        Return dict
    End Function

    ''' <summary>
    ''' Writes the backing fields directly, so no PropertyHasChanged notice is raised. A key that is
    ''' absent leaves its field unchanged, so a partial dictionary updates only the columns it
    ''' holds. The objval variable is reused, and each TryGetValue call overwrites it.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        Dim objval As Object = Nothing
        If dict.TryGetValue("sarsincomecodeno", objval) Then
            ' DBNull is checked by reference before conversion, because CType on DBNull.Value to
            ' String would throw rather than give Nothing.
            If objval Is DBNull.Value Then
                _sarsincomecodeno = Nothing
            Else
                _sarsincomecodeno = CType(objval, String)
            End If
        End If
        If dict.TryGetValue("codedescription", objval) Then
            If objval Is DBNull.Value Then
                _codedescription = Nothing
            Else
                _codedescription = CType(objval, String)
            End If
        End If
        If dict.TryGetValue("empcode", objval) Then
            If objval Is DBNull.Value Then
                _empcode = Nothing
            Else
                _empcode = CType(objval, String)
            End If
        End If
        If dict.TryGetValue("empno", objval) Then
            If objval Is DBNull.Value Then
                _empno = Nothing
            Else
                ' CType to Integer? accepts a boxed Integer and also plain Nothing, which becomes
                ' an empty Integer?. This lets _ToDictionary output, where null stays Nothing
                ' rather than DBNull, load back unchanged.
                _empno = CType(objval, Integer?)
            End If
        End If
        If dict.TryGetValue("firstname", objval) Then
            If objval Is DBNull.Value Then
                _firstname = Nothing
            Else
                _firstname = CType(objval, String)
            End If
        End If
        If dict.TryGetValue("initials", objval) Then
            If objval Is DBNull.Value Then
                _initials = Nothing
            Else
                _initials = CType(objval, String)
            End If
        End If
        If dict.TryGetValue("lastname", objval) Then
            If objval Is DBNull.Value Then
                _lastname = Nothing
            Else
                _lastname = CType(objval, String)
            End If
        End If
        If dict.TryGetValue("idno", objval) Then
            If objval Is DBNull.Value Then
                _idno = Nothing
            Else
                _idno = CType(objval, String)
            End If
        End If
        If dict.TryGetValue("description", objval) Then
            If objval Is DBNull.Value Then
                _description = Nothing
            Else
                _description = CType(objval, String)
            End If
        End If
        If dict.TryGetValue("amount", objval) Then
            If objval Is DBNull.Value Then
                ' Nothing assigned to a non-nullable Decimal becomes 0, so a DBNull amount and a
                ' real zero look the same once loaded.
                _amount = Nothing
            Else
                _amount = CType(objval, Decimal)
            End If
        End If
        If dict.TryGetValue("todate", objval) Then
            If objval Is DBNull.Value Then
                _todate = Nothing
            Else
                ' Date? is handled the same way as Integer?: a boxed Date gives a value, and
                ' Nothing gives an empty Date?.
                _todate = CType(objval, Date?)
            End If
        End If
        If dict.TryGetValue("fromdate", objval) Then
            If objval Is DBNull.Value Then
                _fromdate = Nothing
            Else
                _fromdate = CType(objval, Date?)
            End If
        End If
        If dict.TryGetValue("payslipno", objval) Then
            If objval Is DBNull.Value Then
                _payslipno = Nothing
            Else
                _payslipno = CType(objval, Integer?)
            End If
        End If
        If dict.TryGetValue("section", objval) Then
            If objval Is DBNull.Value Then
                _section = Nothing
            Else
                _section = CType(objval, String)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Emits the current field values under the same 14 keys that _FromDictionary reads, so passing
    ''' the result back in restores the row. Null fields come out as Nothing, not DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Generic.Dictionary(Of String, Object)
        Dim dict As New Generic.Dictionary(Of String, Object)(14)
        dict("sarsincomecodeno") = _sarsincomecodeno
        dict("codedescription") = _codedescription
        dict("empcode") = _empcode
        dict("empno") = _empno
        dict("firstname") = _firstname
        dict("initials") = _initials
        dict("lastname") = _lastname
        dict("idno") = _idno
        dict("description") = _description
        ' Always a Decimal value here, never Nothing, even for a row that was loaded from a DBNull
        ' amount.
        dict("amount") = _amount
        dict("todate") = _todate
        dict("fromdate") = _fromdate
        dict("payslipno") = _payslipno
        dict("section") = _section
        Return dict
    End Function

    ''' <summary>
    ''' colidx maps a column name to its reader ordinal and is looked up with lowercase keys. The
    ''' SQL returns names such as SARSINCOMECODENO, so the map must hold lowercase names or use a
    ''' case-ignoring comparer. A name missing from colidx leaves that field as it was, and no
    ''' change notice is raised.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Generic.Dictionary(Of String, Integer))
        Dim ord As Integer = 0
        If colidx.TryGetValue("sarsincomecodeno", ord) Then
            ' IsDBNull is tested first because the typed getters below throw on a null column
            ' instead of returning a default.
            If reader.IsDBNull(ord) Then
                _sarsincomecodeno = Nothing
            Else
                _sarsincomecodeno = reader.GetString(ord)
            End If
        End If
        If colidx.TryGetValue("codedescription", ord) Then
            If reader.IsDBNull(ord) Then
                _codedescription = Nothing
            Else
                _codedescription = reader.GetString(ord)
            End If
        End If
        If colidx.TryGetValue("empcode", ord) Then
            If reader.IsDBNull(ord) Then
                _empcode = Nothing
            Else
                _empcode = reader.GetString(ord)
            End If
        End If
        If colidx.TryGetValue("empno", ord) Then
            If reader.IsDBNull(ord) Then
                _empno = Nothing
            Else
                ' GetInt32 needs the column to really be a 32-bit integer in the result. A wider
                ' numeric type from the database would make this call throw rather than convert.
                _empno = reader.GetInt32(ord)
            End If
        End If
        If colidx.TryGetValue("firstname", ord) Then
            If reader.IsDBNull(ord) Then
                _firstname = Nothing
            Else
                _firstname = reader.GetString(ord)
            End If
        End If
        If colidx.TryGetValue("initials", ord) Then
            If reader.IsDBNull(ord) Then
                _initials = Nothing
            Else
                _initials = reader.GetString(ord)
            End If
        End If
        If colidx.TryGetValue("lastname", ord) Then
            If reader.IsDBNull(ord) Then
                _lastname = Nothing
            Else
                _lastname = reader.GetString(ord)
            End If
        End If
        If colidx.TryGetValue("idno", ord) Then
            If reader.IsDBNull(ord) Then
                _idno = Nothing
            Else
                _idno = reader.GetString(ord)
            End If
        End If
        If colidx.TryGetValue("description", ord) Then
            If reader.IsDBNull(ord) Then
                _description = Nothing
            Else
                _description = reader.GetString(ord)
            End If
        End If
        If colidx.TryGetValue("amount", ord) Then
            If reader.IsDBNull(ord) Then
                ' As in _FromDictionary, a null amount becomes 0 because the field is not
                ' nullable.
                _amount = Nothing
            Else
                ' The amount read here is already signed by the SQL, so no sign rule is applied in
                ' code.
                _amount = reader.GetDecimal(ord)
            End If
        End If
        If colidx.TryGetValue("todate", ord) Then
            If reader.IsDBNull(ord) Then
                _todate = Nothing
            Else
                ' GetDateTime gives a Date, which is widened into the Date? field, so an empty
                ' value only ever comes from the DBNull branch.
                _todate = reader.GetDateTime(ord)
            End If
        End If
        If colidx.TryGetValue("fromdate", ord) Then
            If reader.IsDBNull(ord) Then
                _fromdate = Nothing
            Else
                _fromdate = reader.GetDateTime(ord)
            End If
        End If
        If colidx.TryGetValue("payslipno", ord) Then
            If reader.IsDBNull(ord) Then
                _payslipno = Nothing
            Else
                ' payslipno uses the same IsDBNull-then-GetInt32 pattern as empno.
                _payslipno = reader.GetInt32(ord)
            End If
        End If
        If colidx.TryGetValue("section", ord) Then
            If reader.IsDBNull(ord) Then
                _section = Nothing
            Else
                ' The last column read. Its value is one of the four literals fixed by the SQL, so
                ' it is never null when this query fills the row.
                _section = reader.GetString(ord)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each branch takes lines from one table. It LEFT JOINs the tax income codes, so lines without
    ''' a tax code still appear with null code columns, and INNER JOINs the payslip, employee and
    ''' payment run, so a line missing any of those rows is dropped. Only runs with PROCESSED = 1
    ''' are kept. Earnings keep their sign while the other three sections are multiplied by -1:
    ''' earnings of 1000 with a deduction of 250 sum to 750. Rows are sorted by PAYSLIPNO only, so
    ''' lines within one payslip have no set order.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __SQL_Select_All As String
        Get
            ' The four branches must keep the same column count, order and types, because UNION
            ' matches columns by position, so a column added to one branch has to go into all four
            ' and into the count query too. UNION ALL, unlike UNION, keeps exact duplicate rows:
            ' two lines on the same payslip with the same section, description, amount, tax code
            ' and dates come back as two rows, and a total over the report counts both
            ' amounts.
            Return <sql><![CDATA[select * from
(
SELECT
  EMP_TAXINCOMECODES.SARSINCOMECODENO, 
  EMP_TAXINCOMECODES.DESCRIPTION as codedescription,
  EMPLOYEES.EMPCODE,
  EMPLOYEES.empno,        
  EMPLOYEES.FIRSTNAME,
  EMPLOYEES.INITIALS,
  EMPLOYEES.LASTNAME,
  EMPLOYEES.IDNO,
  EMP_PAYSLIP_EARNINGS.DESCRIPTION,
  EMP_PAYSLIP_EARNINGS.AMOUNT,
  EMP_PAYSLIP.TODATE,
  EMP_PAYSLIP.FROMDATE,
  EMP_PAYSLIP.PAYSLIPNO,
  'Earnings' as section
FROM
  EMP_PAYSLIP_EARNINGS
  LEFT JOIN EMP_TAXINCOMECODES ON EMP_PAYSLIP_EARNINGS.TAXCODENO = EMP_TAXINCOMECODES.TAXINCOMECODENO
  INNER JOIN EMP_PAYSLIP ON EMP_PAYSLIP_EARNINGS.PAYSLIPNO = EMP_PAYSLIP.PAYSLIPNO
  INNER JOIN EMPLOYEES ON EMP_PAYSLIP.EMPLOYEENO = EMPLOYEES.EMPNO
  INNER JOIN EMP_PAYMENT_RUN ON EMP_PAYSLIP.PAYMENTRUNNO = EMP_PAYMENT_RUN.PAYMENTRUNNO
WHERE
  EMP_PAYMENT_RUN.PROCESSED = 1
UNION ALL
SELECT
  EMP_TAXINCOMECODES.SARSINCOMECODENO,
  EMP_TAXINCOMECODES.DESCRIPTION as codedescription,
  EMPLOYEES.EMPCODE,        
  EMPLOYEES.empno,        
  EMPLOYEES.FIRSTNAME,
  EMPLOYEES.INITIALS,
  EMPLOYEES.LASTNAME,
  EMPLOYEES.IDNO,  
  EMP_PAYSLIP_deductions.DESCRIPTION,
  EMP_PAYSLIP_deductions.AMOUNT*-1,
  EMP_PAYSLIP.TODATE,
  EMP_PAYSLIP.FROMDATE,
  EMP_PAYSLIP.PAYSLIPNO,
  'Deductions' as section
FROM
  EMP_PAYSLIP_deductions
  LEFT JOIN EMP_TAXINCOMECODES ON EMP_PAYSLIP_deductions.TAXCODENO = EMP_TAXINCOMECODES.TAXINCOMECODENO
  INNER JOIN EMP_PAYSLIP ON EMP_PAYSLIP_deductions.PAYSLIPNO = EMP_PAYSLIP.PAYSLIPNO
  INNER JOIN EMPLOYEES ON EMP_PAYSLIP.EMPLOYEENO = EMPLOYEES.EMPNO
  INNER JOIN EMP_PAYMENT_RUN ON EMP_PAYSLIP.PAYMENTRUNNO = EMP_PAYMENT_RUN.PAYMENTRUNNO
WHERE
  EMP_PAYMENT_RUN.PROCESSED = 1   
UNION ALL
SELECT
  EMP_TAXINCOMECODES.SARSINCOMECODENO,
  EMP_TAXINCOMECODES.DESCRIPTION as codedescription,
  EMPLOYEES.EMPCODE,        
  EMPLOYEES.empno,        
  EMPLOYEES.FIRSTNAME,
  EMPLOYEES.INITIALS,
  EMPLOYEES.LASTNAME,
  EMPLOYEES.IDNO,  
  EMP_PAYSLIP_FRINGEBENEFIT.DESCRIPTION,
  EMP_PAYSLIP_FRINGEBENEFIT.AMOUNT*-1,
  EMP_PAYSLIP.TODATE,
  EMP_PAYSLIP.FROMDATE,
  EMP_PAYSLIP.PAYSLIPNO,
  'Fringe Benefit' as section
FROM
  EMP_PAYSLIP_FRINGEBENEFIT
  LEFT JOIN EMP_TAXINCOMECODES ON EMP_PAYSLIP_FRINGEBENEFIT.TAXCODENO = EMP_TAXINCOMECODES.TAXINCOMECODENO
  INNER JOIN EMP_PAYSLIP ON EMP_PAYSLIP_FRINGEBENEFIT.PAYSLIPNO = EMP_PAYSLIP.PAYSLIPNO
  INNER JOIN EMPLOYEES ON EMP_PAYSLIP.EMPLOYEENO = EMPLOYEES.EMPNO
  INNER JOIN EMP_PAYMENT_RUN ON EMP_PAYSLIP.PAYMENTRUNNO = EMP_PAYMENT_RUN.PAYMENTRUNNO
WHERE
  EMP_PAYMENT_RUN.PROCESSED = 1      
  
UNION ALL

SELECT
  EMP_TAXINCOMECODES.SARSINCOMECODENO,
  EMP_TAXINCOMECODES.DESCRIPTION as codedescription,
  EMPLOYEES.EMPCODE,        
  EMPLOYEES.empno,        
  EMPLOYEES.FIRSTNAME,
  EMPLOYEES.INITIALS,
  EMPLOYEES.LASTNAME,
  EMPLOYEES.IDNO,  
  EMP_PAYSLIP_companycontrib.DESCRIPTION,
  EMP_PAYSLIP_companycontrib.AMOUNT*-1,
  EMP_PAYSLIP.TODATE,
  EMP_PAYSLIP.FROMDATE,
  EMP_PAYSLIP.PAYSLIPNO,
  'Company Contribution' as section
FROM
  EMP_PAYSLIP_companycontrib
  LEFT JOIN EMP_TAXINCOMECODES ON EMP_PAYSLIP_companycontrib.TAXCODENO = EMP_TAXINCOMECODES.TAXINCOMECODENO
  INNER JOIN EMP_PAYSLIP ON EMP_PAYSLIP_companycontrib.PAYSLIPNO = EMP_PAYSLIP.PAYSLIPNO
  INNER JOIN EMPLOYEES ON EMP_PAYSLIP.EMPLOYEENO = EMPLOYEES.EMPNO
  INNER JOIN EMP_PAYMENT_RUN ON EMP_PAYSLIP.PAYMENTRUNNO = EMP_PAYMENT_RUN.PAYMENTRUNNO
WHERE
  EMP_PAYMENT_RUN.PROCESSED = 1  
  
)
order by PAYSLIPNO
 ]]></sql>.Value
        End Get
    End Property

    ''' <summary>
    ''' The inner ORDER BY does not affect the total. The joins and the PROCESSED filter are
    ''' repeated inside, so lines dropped by the select are not counted either.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __SQL_Count_All As String
        Get
            ' This wraps the same union as __SQL_Select_All in a derived table and counts its
            ' rows, so the two texts have to be edited together or the count will not match the
            ' list. Because UNION ALL keeps duplicate rows, the result equals the number of
            ' rows the select returns, which is the number of payslip lines stored.
            Return <sql><![CDATA[SELECT count(*) FROM (select * from
(
SELECT
  EMP_TAXINCOMECODES.SARSINCOMECODENO, 
  EMP_TAXINCOMECODES.DESCRIPTION as codedescription,
  EMPLOYEES.EMPCODE,
  EMPLOYEES.empno,        
  EMPLOYEES.FIRSTNAME,
  EMPLOYEES.INITIALS,
  EMPLOYEES.LASTNAME,
  EMPLOYEES.IDNO,
  EMP_PAYSLIP_EARNINGS.DESCRIPTION,
  EMP_PAYSLIP_EARNINGS.AMOUNT,
  EMP_PAYSLIP.TODATE,
  EMP_PAYSLIP.FROMDATE,
  EMP_PAYSLIP.PAYSLIPNO,
  'Earnings' as section
FROM
  EMP_PAYSLIP_EARNINGS
  LEFT JOIN EMP_TAXINCOMECODES ON EMP_PAYSLIP_EARNINGS.TAXCODENO = EMP_TAXINCOMECODES.TAXINCOMECODENO
  INNER JOIN EMP_PAYSLIP ON EMP_PAYSLIP_EARNINGS.PAYSLIPNO = EMP_PAYSLIP.PAYSLIPNO
  INNER JOIN EMPLOYEES ON EMP_PAYSLIP.EMPLOYEENO = EMPLOYEES.EMPNO
  INNER JOIN EMP_PAYMENT_RUN ON EMP_PAYSLIP.PAYMENTRUNNO = EMP_PAYMENT_RUN.PAYMENTRUNNO
WHERE
  EMP_PAYMENT_RUN.PROCESSED = 1
UNION ALL
SELECT
  EMP_TAXINCOMECODES.SARSINCOMECODENO,
  EMP_TAXINCOMECODES.DESCRIPTION as codedescription,
  EMPLOYEES.EMPCODE,        
  EMPLOYEES.empno,        
  EMPLOYEES.FIRSTNAME,
  EMPLOYEES.INITIALS,
  EMPLOYEES.LASTNAME,
  EMPLOYEES.IDNO,  
  EMP_PAYSLIP_deductions.DESCRIPTION,
  EMP_PAYSLIP_deductions.AMOUNT*-1,
  EMP_PAYSLIP.TODATE,
  EMP_PAYSLIP.FROMDATE,
  EMP_PAYSLIP.PAYSLIPNO,
  'Deductions' as section
FROM
  EMP_PAYSLIP_deductions
  LEFT JOIN EMP_TAXINCOMECODES ON EMP_PAYSLIP_deductions.TAXCODENO = EMP_TAXINCOMECODES.TAXINCOMECODENO
  INNER JOIN EMP_PAYSLIP ON EMP_PAYSLIP_deductions.PAYSLIPNO = EMP_PAYSLIP.PAYSLIPNO
  INNER JOIN EMPLOYEES ON EMP_PAYSLIP.EMPLOYEENO = EMPLOYEES.EMPNO
  INNER JOIN EMP_PAYMENT_RUN ON EMP_PAYSLIP.PAYMENTRUNNO = EMP_PAYMENT_RUN.PAYMENTRUNNO
WHERE
  EMP_PAYMENT_RUN.PROCESSED = 1   
UNION ALL
SELECT
  EMP_TAXINCOMECODES.SARSINCOMECODENO,
  EMP_TAXINCOMECODES.DESCRIPTION as codedescription,
  EMPLOYEES.EMPCODE,        
  EMPLOYEES.empno,        
  EMPLOYEES.FIRSTNAME,
  EMPLOYEES.INITIALS,
  EMPLOYEES.LASTNAME,
  EMPLOYEES.IDNO,  
  EMP_PAYSLIP_FRINGEBENEFIT.DESCRIPTION,
  EMP_PAYSLIP_FRINGEBENEFIT.AMOUNT*-1,
  EMP_PAYSLIP.TODATE,
  EMP_PAYSLIP.FROMDATE,
  EMP_PAYSLIP.PAYSLIPNO,
  'Fringe Benefit' as section
FROM
  EMP_PAYSLIP_FRINGEBENEFIT
  LEFT JOIN EMP_TAXINCOMECODES ON EMP_PAYSLIP_FRINGEBENEFIT.TAXCODENO = EMP_TAXINCOMECODES.TAXINCOMECODENO
  INNER JOIN EMP_PAYSLIP ON EMP_PAYSLIP_FRINGEBENEFIT.PAYSLIPNO = EMP_PAYSLIP.PAYSLIPNO
  INNER JOIN EMPLOYEES ON EMP_PAYSLIP.EMPLOYEENO = EMPLOYEES.EMPNO
  INNER JOIN EMP_PAYMENT_RUN ON EMP_PAYSLIP.PAYMENTRUNNO = EMP_PAYMENT_RUN.PAYMENTRUNNO
WHERE
  EMP_PAYMENT_RUN.PROCESSED = 1      
  
UNION ALL

SELECT
  EMP_TAXINCOMECODES.SARSINCOMECODENO,
  EMP_TAXINCOMECODES.DESCRIPTION as codedescription,
  EMPLOYEES.EMPCODE,        
  EMPLOYEES.empno,        
  EMPLOYEES.FIRSTNAME,
  EMPLOYEES.INITIALS,
  EMPLOYEES.LASTNAME,
  EMPLOYEES.IDNO,  
  EMP_PAYSLIP_companycontrib.DESCRIPTION,
  EMP_PAYSLIP_companycontrib.AMOUNT*-1,
  EMP_PAYSLIP.TODATE,
  EMP_PAYSLIP.FROMDATE,
  EMP_PAYSLIP.PAYSLIPNO,
  'Company Contribution' as section
FROM
  EMP_PAYSLIP_companycontrib
  LEFT JOIN EMP_TAXINCOMECODES ON EMP_PAYSLIP_companycontrib.TAXCODENO = EMP_TAXINCOMECODES.TAXINCOMECODENO
  INNER JOIN EMP_PAYSLIP ON EMP_PAYSLIP_companycontrib.PAYSLIPNO = EMP_PAYSLIP.PAYSLIPNO
  INNER JOIN EMPLOYEES ON EMP_PAYSLIP.EMPLOYEENO = EMPLOYEES.EMPNO
  INNER JOIN EMP_PAYMENT_RUN ON EMP_PAYSLIP.PAYMENTRUNNO = EMP_PAYMENT_RUN.PAYMENTRUNNO
WHERE
  EMP_PAYMENT_RUN.PROCESSED = 1  
  
)
order by PAYSLIPNO
 )]]></sql>.Value
        End Get
    End Property

End Class

End Namespace
