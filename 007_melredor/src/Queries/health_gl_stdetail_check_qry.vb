' Compares stock movement values with ledger postings on 'AssetI' accounts, one row per audit
' entry, module and date, and puts a second read-only check behind the same query pattern. Each
' All method builds a query on the given context, calls Run and then returns List, so Run always
' comes before List is read. The row type holds the SQL text for the rows and for their count. The
' statement's column aliases match the keys used by _FromSQLReader, _FromDictionary, _ToDictionary
' and _Fields, so renaming a column means renaming it in all of these. The property setters raise
' change notices, but the two loaders write fields directly and raise none.
#Region " Imports "

Imports System.Data
Imports FirebirdSql.Data.FirebirdClient
Imports System.Text
Imports System.Timers
Imports System.Collections.Generic
Imports System.Reflection
Imports System.Linq

Imports Newtonsoft.Json
Imports System.Runtime.Serialization
Imports BackendServiceClient

#End Region

Namespace Queries


''' <summary>
''' Loads health_gl_stdetail_check rows. The query takes no parameters, so it covers every audit
''' entry with stock or 'AssetI' postings.
''' </summary>
Public Class health_gl_stdetail_check_qry
    Inherits melredor.MelreDorQuery(Of health_gl_stdetail_check)

#Region " Constructors "

    Public Sub New(ddx As MelreDorContext)
        ' The base constructor runs first, so the assignment below replaces any value the base
        ' gave the flag.
        MyBase.New(ddx)
        ' This is set for every instance; the rows map to no table.
        _readonly_fast_mode = True
    End Sub


#End Region

#Region " Default Methods "

    ''' <summary>
    ''' Runs the query at once and returns the full list, with no date filter or paging.
    ''' </summary>
    Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of health_gl_stdetail_check)
        ' Each call builds a new query object and calls Run on it, so calls share no state here
        ' and each one runs the statement again.
        Dim q As New health_gl_stdetail_check_qry(ddx)
        q.Run()
        Return q.List
    End Function


#End Region

End Class

''' <summary>
''' One row per audit entry, module and date, comparing stock movement value with 'AssetI' ledger
''' postings. stsum is stock debit minus credit, and stsum2 is QTY times cost price. Each has its
''' own difference against glsum.
''' </summary>
Public Class health_gl_stdetail_check
    Inherits melredor.DDBaseGeneric(Of health_gl_stdetail_check)

    Public Sub New()
        Call MyBase.New()
    End Sub


    ''' <summary>
    ''' The string is fixed for the class and reads no field, so every row returns the same value.
    ''' IgnoreDataMember keeps it out of serialized output.
    ''' </summary>
    <IgnoreDataMember> _
    Public ReadOnly Property __qhash() As String
        Get
            Return "c8cad05f3708da14521b4b3d082469074a9b2ff8"
        End Get
    End Property

    ''' <summary>
    ''' Rows come from a query, so there is no table, key or key column.
    ''' </summary>
    <IgnoreDataMember> _
    Overrides ReadOnly Property __table() As String
        Get
            Return Nothing
        End Get
    End Property


    ''' <summary>
    ''' The setter discards its value, so the key is always Nothing.
    ''' </summary>
    <IgnoreDataMember> _
    Overrides Property __primarykey() As Object
        Set(value As Object)
        End Set
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Returns an empty string, while __table returns Nothing, so IsNothing gives False here but
    ''' True for __table.
    ''' </summary>
    <IgnoreDataMember> _
    Overrides ReadOnly Property __pkcolname() As String
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Read from C_AUDIT_TRAIL. It has a value in every row the statement returns, because the
    ''' WHERE keeps only rows that a subquery matched on this column by equality.
    ''' </summary>
    Private _auditno As System.Nullable(Of System.Int32)
    <DataMember> _
    Public Overridable Property auditno() As System.Nullable(Of System.Int32)
        Get
            Return _auditno
        End Get
        Set(value As System.Nullable(Of System.Int32))
            ' Only a real change is reported. Going from Nothing to Nothing, or setting an equal
            ' number, raises nothing.
            Dim prop_changed As Boolean = False

            If Not value.HasValue Then
                If _auditno.HasValue Then prop_changed = True
            ElseIf Not value.Equals(_auditno) Then
                prop_changed = True
            End If

            If prop_changed Then
                _auditno = value
                PropertyHasChanged("auditno")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Debit minus credit summed over GLDETAIL lines on 'AssetI' accounts for this entry's module
    ''' and gldate group.
    ''' </summary>
    Private _glsum As System.Decimal
    <DataMember> _
    Public Overridable Property glsum() As System.Decimal
        Get
            Return _glsum
        End Get
        Set(value As System.Decimal)
            Dim prop_changed As Boolean = False

            ' Decimal comparison ignores scale, so setting 1.00 over 1.0 raises no notice and the
            ' stored value keeps its old scale.
            If _glsum <> value Then
                prop_changed = True
            End If

            If prop_changed Then
                ' The field is assigned before PropertyHasChanged, so a handler that reads glsum
                ' sees the new value.
                _glsum = value
                PropertyHasChanged("glsum")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Debit minus credit summed over STDETAIL lines whose stock has SERVICEITEM, NSIITEM and
    ''' is_discount all 0 and whose UNITNO has a STOCK_UNIT_PRICE row. Lines without a price row
    ''' drop out of the inner join.
    ''' </summary>
    Private _stsum As System.Decimal
    <DataMember> _
    Public Overridable Property stsum() As System.Decimal
        Get
            Return _stsum
        End Get
        Set(value As System.Decimal)
            Dim prop_changed As Boolean = False

            If _stsum <> value Then
                prop_changed = True
            End If

            If prop_changed Then
                _stsum = value
                PropertyHasChanged("stsum")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Each line's QTY times COSTPRICE is computed in double precision, then summed and cast to
    ''' decimal(18,2), so only two decimal places remain. For example, lines of 2 x 10.25 and 1 x
    ''' 4.5 give 25.00.
    ''' </summary>
    Private _stsum2 As System.Decimal
    <DataMember> _
    Public Overridable Property stsum2() As System.Decimal
        Get
            Return _stsum2
        End Get
        Set(value As System.Decimal)
            Dim prop_changed As Boolean = False

            If _stsum2 <> value Then
                prop_changed = True
            End If

            If prop_changed Then
                _stsum2 = value
                PropertyHasChanged("stsum2")
            End If
        End Set
    End Property


    ''' <summary>
    ''' stsum minus glsum, with a missing side counted as 0. With stsum 120 and no GL group, diff is
    ''' 120 - 0 = 120. With glsum 80 and no stock group, it is -80.
    ''' </summary>
    Private _diff As System.Decimal
    <DataMember> _
    Public Overridable Property diff() As System.Decimal
        Get
            Return _diff
        End Get
        Set(value As System.Decimal)
            Dim prop_changed As Boolean = False

            If _diff <> value Then
                prop_changed = True
            End If

            If prop_changed Then
                _diff = value
                PropertyHasChanged("diff")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Worked like diff but from stsum2, so stsum2 25.00 against glsum 30.00 gives -5.00.
    ''' </summary>
    Private _diff2 As System.Decimal
    <DataMember> _
    Public Overridable Property diff2() As System.Decimal
        Get
            Return _diff2
        End Get
        Set(value As System.Decimal)
            Dim prop_changed As Boolean = False

            If _diff2 <> value Then
                prop_changed = True
            End If

            If prop_changed Then
                _diff2 = value
                PropertyHasChanged("diff2")
            End If
        End Set
    End Property


    ''' <summary>
    ''' The stock subquery's auditno. It is Nothing when the entry has no qualifying stock lines,
    ''' which separates a missing stock side from one that sums to 0.
    ''' </summary>
    Private _stauditno As System.Nullable(Of System.Int32)
    <DataMember> _
    Public Overridable Property stauditno() As System.Nullable(Of System.Int32)
        Get
            Return _stauditno
        End Get
        Set(value As System.Nullable(Of System.Int32))
            Dim prop_changed As Boolean = False

            If Not value.HasValue Then
                If _stauditno.HasValue Then prop_changed = True
            ElseIf Not value.Equals(_stauditno) Then
                prop_changed = True
            End If

            If prop_changed Then
                _stauditno = value
                PropertyHasChanged("stauditno")
            End If
        End Set
    End Property


    Private _glauditno As System.Nullable(Of System.Int32)
    <DataMember> _
    Public Overridable Property glauditno() As System.Nullable(Of System.Int32)
        Get
            Return _glauditno
        End Get
        Set(value As System.Nullable(Of System.Int32))
            Dim prop_changed As Boolean = False

            If Not value.HasValue Then
                If _glauditno.HasValue Then prop_changed = True
            ElseIf Not value.Equals(_glauditno) Then
                prop_changed = True
            End If

            If prop_changed Then
                _glauditno = value
                PropertyHasChanged("glauditno")
            End If
        End Set
    End Property


    ''' <summary>
    ''' The GL group's MODULE, or the stock group's MODULE when the entry has no GL group.
    ''' </summary>
    Private _glmod As System.String
    <DataMember> _
    Public Overridable Property glmod() As System.String
        Get
            Return _glmod
        End Get
        Set(value As System.String)
            ' Equals is an ordinal, case-sensitive compare, so a change of case alone counts as a
            ' change.
            Dim prop_changed As Boolean = False

            If value Is Nothing Then
                If Not _glmod Is Nothing Then prop_changed = True
            ElseIf Not value.Equals(_glmod) Then
                prop_changed = True
            End If

            If prop_changed Then
                _glmod = value
                PropertyHasChanged("glmod")
            End If
        End Set
    End Property


    ''' <summary>
    ''' 100 when glsum or stsum2 is null, 0 when both are 0, and 100 when only glsum is 0. Otherwise
    ''' it is the absolute value of 100 - stsum2/glsum*100. glsum 200 gives 25 with stsum2 150 and
    ''' also |100 - 125| = 25 with stsum2 250, so the sign of the gap is lost.
    ''' </summary>
    Private _diffperc As System.Decimal
    <DataMember> _
    Public Overridable Property diffperc() As System.Decimal
        Get
            Return _diffperc
        End Get
        Set(value As System.Decimal)
            Dim prop_changed As Boolean = False

            If _diffperc <> value Then
                prop_changed = True
            End If

            If prop_changed Then
                _diffperc = value
                PropertyHasChanged("diffperc")
            End If
        End Set
    End Property


    Private _gldate As System.Nullable(Of System.DateTime)
    <DataMember> _
    Public Overridable Property gldate() As System.Nullable(Of System.DateTime)
        Get
            Return _gldate
        End Get
        Set(value As System.Nullable(Of System.DateTime))
            Dim prop_changed As Boolean = False

            ' For a DateTime, Nullable Equals compares ticks only, so a value that differs just in
            ' Kind counts as unchanged.
            If Not value.HasValue Then
                If _gldate.HasValue Then prop_changed = True
            ElseIf Not value.Equals(_gldate) Then
                prop_changed = True
            End If

            If prop_changed Then
                _gldate = value
                PropertyHasChanged("gldate")
            End If
        End Set
    End Property


    Private _stdate As System.Nullable(Of System.DateTime)
    <DataMember> _
    Public Overridable Property stdate() As System.Nullable(Of System.DateTime)
        Get
            Return _stdate
        End Get
        Set(value As System.Nullable(Of System.DateTime))
            Dim prop_changed As Boolean = False

            If Not value.HasValue Then
                If _stdate.HasValue Then prop_changed = True
            ElseIf Not value.Equals(_stdate) Then
                prop_changed = True
            End If

            If prop_changed Then
                _stdate = value
                PropertyHasChanged("stdate")
            End If
        End Set
    End Property


    ''' <summary>
    ''' gldate when the entry has a GL group, otherwise stdate. The statement sorts rows on this
    ''' value, newest first.
    ''' </summary>
    Private _thedate As System.Nullable(Of System.DateTime)
    <DataMember> _
    Public Overridable Property thedate() As System.Nullable(Of System.DateTime)
        Get
            Return _thedate
        End Get
        Set(value As System.Nullable(Of System.DateTime))
            Dim prop_changed As Boolean = False

            If Not value.HasValue Then
                If _thedate.HasValue Then prop_changed = True
            ElseIf Not value.Equals(_thedate) Then
                prop_changed = True
            End If

            If prop_changed Then
                _thedate = value
                PropertyHasChanged("thedate")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Keys and types must match the names used by the loaders and _ToDictionary; 13 is the column
    ''' count.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, System.Type)
        ' Sized to 13 up front, so the thirteen inserts below never grow the dictionary.
        Dim d As New Dictionary(Of String, System.Type)(13)
        d("auditno") = GetType(System.Nullable(Of System.Int32))
        d("glsum") = GetType(System.Decimal)
        d("stsum") = GetType(System.Decimal)
        d("stsum2") = GetType(System.Decimal)
        d("diff") = GetType(System.Decimal)
        d("diff2") = GetType(System.Decimal)
        d("stauditno") = GetType(System.Nullable(Of System.Int32))
        d("glauditno") = GetType(System.Nullable(Of System.Int32))
        d("glmod") = GetType(System.String)
        d("diffperc") = GetType(System.Decimal)
        d("gldate") = GetType(System.Nullable(Of System.DateTime))
        d("stdate") = GetType(System.Nullable(Of System.DateTime))
        d("thedate") = GetType(System.Nullable(Of System.DateTime))
        Return d
    End Function

    ''' <summary>
    ''' Fields are set directly, without change notifications. A missing key leaves its field
    ''' unchanged. Nullable fields take outval by late-bound conversion, and DBNull gives no value.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)

        ' outval is reused for every key. Each TryGetValue overwrites it, and when a key is
        ' missing its branch is skipped, so a value from the previous key is never assigned.
        Dim outval As Object = Nothing


        ' A key whose value is Nothing, as _ToDictionary writes for an empty nullable, is not
        ' DBNull and takes the first branch. Assigning Nothing there still leaves the nullable
        ' empty.
        If dict.TryGetValue("auditno", outval) Then
            If Not outval Is DBNull.Value Then
                _auditno = outval
            Else
                _auditno = Nothing
            End If
        End If

        ' A Nothing value also passes the DBNull test, and CDec(Nothing) gives 0. CDec reads
        ' strings under the current culture and throws InvalidCastException for text that is not a
        ' number.
        If dict.TryGetValue("glsum", outval) Then
            If Not outval Is DBNull.Value Then
                _glsum = CDec(outval)
            Else
                ' A null glsum becomes 0 here. A Nothing glauditno shows that the GL side was
                ' missing rather than summing to zero.
                _glsum = Nothing
            End If
        End If

        If dict.TryGetValue("stsum", outval) Then
            If Not outval Is DBNull.Value Then
                _stsum = CDec(outval)
            Else
                _stsum = Nothing
            End If
        End If

        If dict.TryGetValue("stsum2", outval) Then
            If Not outval Is DBNull.Value Then
                _stsum2 = CDec(outval)
            Else
                _stsum2 = Nothing
            End If
        End If

        If dict.TryGetValue("diff", outval) Then
            If Not outval Is DBNull.Value Then
                _diff = CDec(outval)
            Else
                _diff = Nothing
            End If
        End If

        If dict.TryGetValue("diff2", outval) Then
            If Not outval Is DBNull.Value Then
                _diff2 = CDec(outval)
            Else
                _diff2 = Nothing
            End If
        End If

        If dict.TryGetValue("stauditno", outval) Then
            If Not outval Is DBNull.Value Then
                _stauditno = outval
            Else
                _stauditno = Nothing
            End If
        End If

        If dict.TryGetValue("glauditno", outval) Then
            If Not outval Is DBNull.Value Then
                _glauditno = outval
            Else
                _glauditno = Nothing
            End If
        End If

        ' CStr turns a non-string value into its text, so the number 5 becomes "5". CStr(Nothing)
        ' keeps the field Nothing.
        If dict.TryGetValue("glmod", outval) Then
            If Not outval Is DBNull.Value Then
                _glmod = CStr(outval)
            Else
                _glmod = Nothing
            End If
        End If

        If dict.TryGetValue("diffperc", outval) Then
            If Not outval Is DBNull.Value Then
                _diffperc = CDec(outval)
            Else
                _diffperc = Nothing
            End If
        End If

        If dict.TryGetValue("gldate", outval) Then
            If Not outval Is DBNull.Value Then
                _gldate = outval
            Else
                _gldate = Nothing
            End If
        End If

        If dict.TryGetValue("stdate", outval) Then
            If Not outval Is DBNull.Value Then
                _stdate = outval
            Else
                _stdate = Nothing
            End If
        End If

        If dict.TryGetValue("thedate", outval) Then
            If Not outval Is DBNull.Value Then
                _thedate = outval
            Else
                _thedate = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Nullable fields without a value are stored as Nothing, not DBNull. _FromDictionary accepts
    ''' both, so a round trip keeps them empty.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)

        ' Every key is written, even for empty fields, so the dictionary always has 13 entries and
        ' passing it back to _FromDictionary sets every field.
        Dim dict As New Dictionary(Of String, Object)(13)


        dict("auditno") = _auditno

        ' A Decimal field is never Nothing, so a glsum that was null in the result set is written
        ' here as 0.
        dict("glsum") = _glsum

        dict("stsum") = _stsum

        dict("stsum2") = _stsum2

        dict("diff") = _diff

        dict("diff2") = _diff2

        dict("stauditno") = _stauditno

        dict("glauditno") = _glauditno

        dict("glmod") = _glmod

        dict("diffperc") = _diffperc

        dict("gldate") = _gldate

        dict("stdate") = _stdate

        dict("thedate") = _thedate

        Return dict
    End Function


    ''' <summary>
    ''' A column missing from colidx leaves its field untouched. GetInt32 and GetDateTime are only
    ''' reached for non-null values.
    ''' </summary>
    Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))

        ' Each TryGetValue overwrites idx. A miss sets it to 0, but its branch is then skipped, so
        ' column 0 is not read in place of a missing column.
        Dim idx As Integer = 0

        If colidx.TryGetValue("auditno", idx) Then
            If reader.IsDBNull(idx) Then
                _auditno = Nothing
            Else
                _auditno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("glsum", idx) Then
            If reader.IsDBNull(idx) Then
                ' As in _FromDictionary, a missing GL side reads as glsum 0. Use glauditno, or
                ' diffperc 100, to spot it.
                _glsum = Nothing
            Else
                _glsum = reader.GetDecimal(idx)
            End If
        End If

        If colidx.TryGetValue("stsum", idx) Then
            If reader.IsDBNull(idx) Then
                _stsum = Nothing
            Else
                _stsum = reader.GetDecimal(idx)
            End If
        End If

        If colidx.TryGetValue("stsum2", idx) Then
            If reader.IsDBNull(idx) Then
                _stsum2 = Nothing
            Else
                ' The statement casts stsum2 to decimal(18,2), which gives GetDecimal a decimal
                ' column to read.
                _stsum2 = reader.GetDecimal(idx)
            End If
        End If

        If colidx.TryGetValue("diff", idx) Then
            If reader.IsDBNull(idx) Then
                _diff = Nothing
            Else
                _diff = reader.GetDecimal(idx)
            End If
        End If

        If colidx.TryGetValue("diff2", idx) Then
            If reader.IsDBNull(idx) Then
                _diff2 = Nothing
            Else
                _diff2 = reader.GetDecimal(idx)
            End If
        End If

        If colidx.TryGetValue("stauditno", idx) Then
            If reader.IsDBNull(idx) Then
                _stauditno = Nothing
            Else
                _stauditno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("glauditno", idx) Then
            If reader.IsDBNull(idx) Then
                _glauditno = Nothing
            Else
                _glauditno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("glmod", idx) Then
            If reader.IsDBNull(idx) Then
                _glmod = Nothing
            Else
                _glmod = reader.GetString(idx)
            End If
        End If

        If colidx.TryGetValue("diffperc", idx) Then
            If reader.IsDBNull(idx) Then
                _diffperc = Nothing
            Else
                _diffperc = reader.GetDecimal(idx)
            End If
        End If

        If colidx.TryGetValue("gldate", idx) Then
            If reader.IsDBNull(idx) Then
                _gldate = Nothing
            Else
                _gldate = reader.GetDateTime(idx)
            End If
        End If

        If colidx.TryGetValue("stdate", idx) Then
            If reader.IsDBNull(idx) Then
                _stdate = Nothing
            Else
                _stdate = reader.GetDateTime(idx)
            End If
        End If

        If colidx.TryGetValue("thedate", idx) Then
            If reader.IsDBNull(idx) Then
                _thedate = Nothing
            Else
                _thedate = reader.GetDateTime(idx)
            End If
        End If


    End Sub


    <IgnoreDataMember> _
    Public Overrides ReadOnly Property __SQL_Select_All() As String
        Get
            ' The XML literal with CDATA lets the statement contain < and > without escaping, and
            ' .Value returns just its text. Both subqueries group by auditno, MODULE and date but
            ' join on auditno alone. So an entry with two stock groups and three GL groups yields
            ' 2 x 3 = 6 rows, while entries that match neither subquery are dropped by the WHERE.
            Return <sql><![CDATA[SELECT
  C_AUDIT_TRAIL.auditno,
  GLDETAIL_S.glsum,
  STDETAIL_S.stsum,
  STDETAIL_S.stsum2,
  (coalesce(STDETAIL_S.stsum,0)-coalesce(GLDETAIL_S.glsum,0)) as diff,
  (coalesce(STDETAIL_S.stsum2,0)-coalesce(GLDETAIL_S.glsum,0)) as diff2,
  STDETAIL_S.AUDITNO AS STAUDITNO,
  GLDETAIL_S.AUDITNO AS GLAUDITNO,
  coalesce(GLDETAIL_S.MODULE,stdetail_s.module) as glmod,
iif(GLDETAIL_S.glsum is null or STDETAIL_S.stsum2 is null,100,
abs(iif(GLDETAIL_S.glsum=0 and STDETAIL_S.stsum2=0,0,iif(GLDETAIL_S.glsum=0,100,100-(STDETAIL_S.stsum2/GLDETAIL_S.glsum)*100)))
)
as diffperc,
gldate,
stdate,
coalesce(gldate,stdate) as thedate 
  
FROM
C_AUDIT_TRAIL
LEFT join
  (
SELECT
  Sum(STDETAIL.DEBIT - STDETAIL.CREDIT) AS stsum,
  cast(Sum(STDETAIL.QTY * cast(STDETAIL.COSTPRICE as DOUBLE PRECISION )) as decimal(18,2)) AS stsum2,
  STDETAIL.AUDITNO,
  MODULE,
  stdate
  
FROM
  STDETAIL
  INNER JOIN STOCK_UNIT_PRICE ON STDETAIL.UNITNO = STOCK_UNIT_PRICE.PRICENO
  inner join STMASTER on stmaster.stockno = stdetail.stockno
WHERE
STMASTER.SERVICEITEM = 0 and STMASTER.NSIITEM = 0 AND STMASTER.is_discount = 0
GROUP BY
  STDETAIL.AUDITNO,   
  MODULE,
  stdate  
  ) STDETAIL_S on STDETAIL_S.auditno=C_AUDIT_TRAIL.auditno
  
LEFT JOIN
   
  (SELECT
  Sum(GLDETAIL.DEBIT-GLDETAIL.CREDIT) as glsum,
  GLDETAIL.AUDITNO,
  MODULE,
  gldate  
FROM
  GLDETAIL    
  inner join GLACCOUNT on GLACCOUNT.ACCOUNTNO=GLDETAIL.ACCOUNTNO
WHERE
        GLACCOUNT.ACCTYPE ='AssetI'             
GROUP BY
  GLDETAIL.AUDITNO,
  MODULE,
  gldate
  ) GLDETAIL_S ON GLDETAIL_S.AUDITNO = C_AUDIT_TRAIL.auditno     
where STDETAIL_S.AUDITNO is not null or  GLDETAIL_S.AUDITNO is not null

order by coalesce(gldate,stdate) desc
  ]]></sql>.Value
        End Get
    End Property


    ''' <summary>
    ''' Rows are counted after the joins, so an entry with two stock groups and three GL groups
    ''' counts as 6.
    ''' </summary>
    <IgnoreDataMember> _
    Public Overrides ReadOnly Property __SQL_Count_All() As String
        Get
            ' This must wrap the same statement as __SQL_Select_All; the inner ORDER BY does not
            ' change the count.
            Return <sql><![CDATA[SELECT count(*) FROM (SELECT
  C_AUDIT_TRAIL.auditno,
  GLDETAIL_S.glsum,
  STDETAIL_S.stsum,
  STDETAIL_S.stsum2,
  (coalesce(STDETAIL_S.stsum,0)-coalesce(GLDETAIL_S.glsum,0)) as diff,
  (coalesce(STDETAIL_S.stsum2,0)-coalesce(GLDETAIL_S.glsum,0)) as diff2,
  STDETAIL_S.AUDITNO AS STAUDITNO,
  GLDETAIL_S.AUDITNO AS GLAUDITNO,
  coalesce(GLDETAIL_S.MODULE,stdetail_s.module) as glmod,
iif(GLDETAIL_S.glsum is null or STDETAIL_S.stsum2 is null,100,
abs(iif(GLDETAIL_S.glsum=0 and STDETAIL_S.stsum2=0,0,iif(GLDETAIL_S.glsum=0,100,100-(STDETAIL_S.stsum2/GLDETAIL_S.glsum)*100)))
)
as diffperc,
gldate,
stdate,
coalesce(gldate,stdate) as thedate 
  
FROM
C_AUDIT_TRAIL
LEFT join
  (
SELECT
  Sum(STDETAIL.DEBIT - STDETAIL.CREDIT) AS stsum,
  cast(Sum(STDETAIL.QTY * cast(STDETAIL.COSTPRICE as DOUBLE PRECISION )) as decimal(18,2)) AS stsum2,
  STDETAIL.AUDITNO,
  MODULE,
  stdate
  
FROM
  STDETAIL
  INNER JOIN STOCK_UNIT_PRICE ON STDETAIL.UNITNO = STOCK_UNIT_PRICE.PRICENO
  inner join STMASTER on stmaster.stockno = stdetail.stockno
WHERE
STMASTER.SERVICEITEM = 0 and STMASTER.NSIITEM = 0 AND STMASTER.is_discount = 0
GROUP BY
  STDETAIL.AUDITNO,   
  MODULE,
  stdate  
  ) STDETAIL_S on STDETAIL_S.auditno=C_AUDIT_TRAIL.auditno
  
LEFT JOIN
   
  (SELECT
  Sum(GLDETAIL.DEBIT-GLDETAIL.CREDIT) as glsum,
  GLDETAIL.AUDITNO,
  MODULE,
  gldate  
FROM
  GLDETAIL    
  inner join GLACCOUNT on GLACCOUNT.ACCOUNTNO=GLDETAIL.ACCOUNTNO
WHERE
        GLACCOUNT.ACCTYPE ='AssetI'             
GROUP BY
  GLDETAIL.AUDITNO,
  MODULE,
  gldate
  ) GLDETAIL_S ON GLDETAIL_S.AUDITNO = C_AUDIT_TRAIL.auditno     
where STDETAIL_S.AUDITNO is not null or  GLDETAIL_S.AUDITNO is not null

order by coalesce(gldate,stdate) desc
  )]]></sql>.Value
        End Get
    End Property

End Class

''' <summary>
''' Query wrapper for health_st_master_detail_value_check, built the same way as
''' health_gl_stdetail_check_qry.
''' </summary>
Public Class health_st_master_detail_value_check_qry
    Inherits melredor.MelreDorQuery(Of health_st_master_detail_value_check)

#Region " Constructors "

    Public Sub New(ddx As MelreDorContext)
        MyBase.New(ddx)
        ' This is set for every instance of this query.
        _readonly_fast_mode = True
    End Sub


#End Region

#Region " Default Methods "

    ''' <summary>
    ''' Runs the query at once and returns the whole list, with no filter or paging.
    ''' </summary>
    Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of health_st_master_detail_value_check)
        Dim q As New health_st_master_detail_value_check_qry(ddx)
        ' As in health_gl_stdetail_check_qry.All, Run is called before List is read, and every
        ' call builds and runs a new query.
        q.Run()
        Return q.List
    End Function


#End Region

End Class

End Namespace
