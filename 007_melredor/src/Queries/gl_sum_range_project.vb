' Maps each result row of a general-ledger query to one object: per account, the summed debit and
' credit from GL_SUMMARY_DAY for a date range and project, plus the account's GLACCTYPE details.
' Rows are loaded from a data reader through a column-name-to-ordinal map, or from a dictionary,
' and `_ToDictionary` gives the values back under the same keys. The loaders write the backing
' fields directly and raise no change notification. The public setters call `PropertyHasChanged`
' only when a value actually differs. Both SQL texts need values for @date_from, @date_to and
' @projectno.
Namespace Queries
Public Class gl_sum_range_project
    Inherits melredor.DDBaseGeneric (Of gl_sum_range_project)
    ''' <summary>
    ''' Returns a fixed identifying string. Like the other double-underscore members, it is kept out
    ''' of serialization.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public ReadOnly Property __qhash() As String
        Get
            Return "a38e2898a50f109f6900cf4da348ca36773e9fa8"
        End Get
    End Property
    ''' <summary>
    ''' Rows come from a grouped join over GLACCOUNT, GLACCTYPE and GL_SUMMARY_DAY, so no single
    ''' table is named here.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' The getter always returns Nothing and the setter discards whatever is assigned, so a row
    ''' never holds a key.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            Return Nothing
        End Get
        Set(ByVal value As Object)
        End Set
    End Property
    ''' <summary>
    ''' No key column name is given, in line with the absent key above.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return ""
        End Get
    End Property
    ''' <summary>
    ''' Holds the debit sum over the matched summary rows. The SQL coalesces it to 0, so an account
    ''' with no entries in range reads 0 rather than null, which is why a plain Decimal suffices.
    ''' </summary>
    Private _debit As Decimal
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property debit() As Decimal
        Get
            Return (_debit)
        End Get
        Set(ByVal value As Decimal)
            ' Assigning and notifying happen only on a real change. Setting 100.00 over 100
            ' compares equal as Decimal, so nothing is raised.
            Dim changed As Boolean = False
            If _debit <> value Then
                changed = True
            End If
            If changed Then
            	_debit = value
                PropertyHasChanged("debit")
            End If
        End Set
    End Property
    Private _credit As Decimal
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property credit() As Decimal
        Get
            Return (_credit)
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If _credit <> value Then
                changed = True
            End If
            If changed Then
            	_credit = value
                PropertyHasChanged("credit")
            End If
        End Set
    End Property
    Private _description As String
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property description() As String
        Get
            Return (_description)
        End Get
        Set(ByVal value As String)
            ' The null branch keeps `Equals` from being called on Nothing. Nothing over Nothing is
            ' no change, Nothing over "x" is a change, and the comparison is ordinal and
            ' case-sensitive, so "Cash" replaced by "cash" notifies.
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _description IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_description) Then
                    changed = True
                End If
            End If
            If changed Then
            	_description = value
                PropertyHasChanged("description")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Nothing when the reader or dictionary supplied a database null.
    ''' </summary>
    Private _parentaccno As Nullable(Of Integer)
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property parentaccno() As Nullable(Of Integer)
        Get
            Return (_parentaccno)
        End Get
        Set(ByVal value As Nullable(Of Integer))
            Dim changed As Boolean = False
            ' Nothing over Nothing is no change. Otherwise `Equals` compares the nullable values:
            ' 5 over Nothing differs and notifies, 5 over 5 does not.
            If Not value.HasValue Then
                If _parentaccno.HasValue Then
                    changed = True
                End If
            Else
                If Not value.Equals(_parentaccno) Then
                    changed = True
                End If
            End If
            If changed Then
            	_parentaccno = value
                PropertyHasChanged("parentaccno")
            End If
        End Set
    End Property
    Private _accountno As Nullable(Of Integer)
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property accountno() As Nullable(Of Integer)
        Get
            Return (_accountno)
        End Get
        Set(ByVal value As Nullable(Of Integer))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _accountno.HasValue Then
                    changed = True
                End If
            Else
                If Not value.Equals(_accountno) Then
                    changed = True
                End If
            End If
            If changed Then
            	_accountno = value
                PropertyHasChanged("accountno")
            End If
        End Set
    End Property
    Private _acctype As String
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property acctype() As String
        Get
            Return (_acctype)
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _acctype IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_acctype) Then
                    changed = True
                End If
            End If
            If changed Then
            	_acctype = value
                PropertyHasChanged("acctype")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Copied unchanged from GLACCOUNT.C_PATH.
    ''' </summary>
    Private _c_path As String
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property c_path() As String
        Get
            Return (_c_path)
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _c_path IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_c_path) Then
                    changed = True
                End If
            End If
            If changed Then
            	_c_path = value
                PropertyHasChanged("c_path")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Filled from a LEFT JOIN on GLACCTYPE, so it stays Nothing when the account's ACCTYPE matches
    ''' no GLACCTYPE row. The same holds for the two fields that follow.
    ''' </summary>
    Private _acctype_description As String
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property acctype_description() As String
        Get
            Return (_acctype_description)
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _acctype_description IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_acctype_description) Then
                    changed = True
                End If
            End If
            If changed Then
            	_acctype_description = value
                PropertyHasChanged("acctype_description")
            End If
        End Set
    End Property
    Private _acctype_accountingtype As String
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property acctype_accountingtype() As String
        Get
            Return (_acctype_accountingtype)
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _acctype_accountingtype IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_acctype_accountingtype) Then
                    changed = True
                End If
            End If
            If changed Then
            	_acctype_accountingtype = value
                PropertyHasChanged("acctype_accountingtype")
            End If
        End Set
    End Property
    ''' <summary>
    ''' The SQL orders rows by this sort key. An account without a matching type has Nothing here.
    ''' </summary>
    Private _acctype_sorter As Nullable(Of Integer)
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property acctype_sorter() As Nullable(Of Integer)
        Get
            Return (_acctype_sorter)
        End Get
        Set(ByVal value As Nullable(Of Integer))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _acctype_sorter.HasValue Then
                    changed = True
                End If
            Else
                If Not value.Equals(_acctype_sorter) Then
                    changed = True
                End If
            End If
            If changed Then
            	_acctype_sorter = value
                PropertyHasChanged("acctype_sorter")
            End If
        End Set
    End Property
    Private _accountcode As String
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property accountcode() As String
        Get
            Return (_accountcode)
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _accountcode IsNot Nothing Then
                    changed = True
                End If
            Else
                If Not value.Equals(_accountcode) Then
                    changed = True
                End If
            End If
            If changed Then
            	_accountcode = value
                PropertyHasChanged("accountcode")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Builds a map of the 11 field names to their CLR types. The names and order match the
    ''' properties and the dictionary keys used below.
    ''' </summary>
    Private shared Function _Fields() As Dictionary(Of String, Type)
        Dim output As new Dictionary(Of String, Type)(11)
        output("debit") = GetType(Decimal)
        output("credit") = GetType(Decimal)
        output("description") = GetType(String)
        output("parentaccno") = GetType(Nullable(Of Integer))
        output("accountno") = GetType(Nullable(Of Integer))
        output("acctype") = GetType(String)
        output("c_path") = GetType(String)
        output("acctype_description") = GetType(String)
        output("acctype_accountingtype") = GetType(String)
        output("acctype_sorter") = GetType(Nullable(Of Integer))
        output("accountcode") = GetType(String)
        Return (output)
    End Function
    ''' <summary>
    ''' Applies only the keys that are present, so an absent key leaves its field as it was, while
    ''' DBNull clears the field. The variable `d` is reused for every lookup.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        Dim d as Object = Nothing
            If dict.TryGetValue("debit", d) Then
                If d Is System.DBNull.Value Then
                    ' Nothing assigned to a Decimal yields 0D, so a DBNull debit becomes 0.
                    _debit = Nothing
                Else
                    ' `CType` from Object goes through the VB runtime conversion, so a boxed
                    ' Double or a numeric string converts, and a non-numeric value throws.
                    _debit = CType(d, Decimal)
                End If
            End If
            If dict.TryGetValue("credit", d) Then
                If d Is System.DBNull.Value Then
                    _credit = Nothing
                Else
                    _credit = CType(d, Decimal)
                End If
            End If
            If dict.TryGetValue("description", d) Then
                If d Is System.DBNull.Value Then
                    _description = Nothing
                Else
                    _description = CType(d, String)
                End If
            End If
            If dict.TryGetValue("parentaccno", d) Then
                If d Is System.DBNull.Value Then
                    _parentaccno = Nothing
                Else
                    _parentaccno = CType(d, Nullable(Of Integer))
                End If
            End If
            If dict.TryGetValue("accountno", d) Then
                If d Is System.DBNull.Value Then
                    _accountno = Nothing
                Else
                    _accountno = CType(d, Nullable(Of Integer))
                End If
            End If
            If dict.TryGetValue("acctype", d) Then
                If d Is System.DBNull.Value Then
                    _acctype = Nothing
                Else
                    _acctype = CType(d, String)
                End If
            End If
            If dict.TryGetValue("c_path", d) Then
                If d Is System.DBNull.Value Then
                    _c_path = Nothing
                Else
                    _c_path = CType(d, String)
                End If
            End If
            If dict.TryGetValue("acctype_description", d) Then
                If d Is System.DBNull.Value Then
                    _acctype_description = Nothing
                Else
                    _acctype_description = CType(d, String)
                End If
            End If
            If dict.TryGetValue("acctype_accountingtype", d) Then
                If d Is System.DBNull.Value Then
                    _acctype_accountingtype = Nothing
                Else
                    _acctype_accountingtype = CType(d, String)
                End If
            End If
            If dict.TryGetValue("acctype_sorter", d) Then
                If d Is System.DBNull.Value Then
                    _acctype_sorter = Nothing
                Else
                    _acctype_sorter = CType(d, Nullable(Of Integer))
                End If
            End If
            If dict.TryGetValue("accountcode", d) Then
                If d Is System.DBNull.Value Then
                    _accountcode = Nothing
                Else
                    _accountcode = CType(d, String)
                End If
            End If
    End Sub
    ''' <summary>
    ''' Always returns all 11 entries under the keys `_FromDictionary` reads, so feeding the result
    ''' back restores the same values. Empty strings and nullables come out as Nothing, not DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim output As new Dictionary(Of String, Object)(11)
        output("debit") = _debit
        output("credit") = _credit
        output("description") = _description
        output("parentaccno") = _parentaccno
        output("accountno") = _accountno
        output("acctype") = _acctype
        output("c_path") = _c_path
        output("acctype_description") = _acctype_description
        output("acctype_accountingtype") = _acctype_accountingtype
        output("acctype_sorter") = _acctype_sorter
        output("accountcode") = _accountcode
        Return (output)
    End Function
    ''' <summary>
    ''' `colidx` maps a column name to its reader ordinal, and columns missing from it leave their
    ''' fields untouched. The lookups use lower-case names, so `colidx` must resolve the SQL's
    ''' aliases, such as ACCTYPE_DESCRIPTION or the unaliased ACCOUNTCODE, to these keys.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        dim i As Integer = 0
            If colidx.TryGetValue("debit", i) Then
                If reader.IsDBNull(i) Then
                    _debit = Nothing
                Else
                    ' `GetDecimal` reads the column as decimal. With the SQL's coalesce the sum is
                    ' never null, so the DBNull branch only matters for other column sets.
                    _debit = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("credit", i) Then
                If reader.IsDBNull(i) Then
                    _credit = Nothing
                Else
                    _credit = reader.GetDecimal(i)
                End If
            End If
            If colidx.TryGetValue("description", i) Then
                If reader.IsDBNull(i) Then
                    _description = Nothing
                Else
                    _description = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("parentaccno", i) Then
                If reader.IsDBNull(i) Then
                    _parentaccno = Nothing
                Else
                    ' The Integer from `GetInt32` widens implicitly to `Nullable(Of Integer)`.
                    _parentaccno = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("accountno", i) Then
                If reader.IsDBNull(i) Then
                    _accountno = Nothing
                Else
                    _accountno = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("acctype", i) Then
                If reader.IsDBNull(i) Then
                    _acctype = Nothing
                Else
                    _acctype = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("c_path", i) Then
                If reader.IsDBNull(i) Then
                    _c_path = Nothing
                Else
                    _c_path = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("acctype_description", i) Then
                If reader.IsDBNull(i) Then
                    _acctype_description = Nothing
                Else
                    _acctype_description = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("acctype_accountingtype", i) Then
                If reader.IsDBNull(i) Then
                    _acctype_accountingtype = Nothing
                Else
                    _acctype_accountingtype = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("acctype_sorter", i) Then
                If reader.IsDBNull(i) Then
                    _acctype_sorter = Nothing
                Else
                    _acctype_sorter = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("accountcode", i) Then
                If reader.IsDBNull(i) Then
                    _accountcode = Nothing
                Else
                    _accountcode = reader.GetString(i)
                End If
            End If
    End Sub
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public overrides ReadOnly Property __SQL_Select_All() As String
        Get
            ' The LEFT JOINs keep every GLACCOUNT row even without a type or any summary rows. The
            ' date and project tests sit in the ON clause rather than WHERE, so an account with no
            ' matching day rows still appears, with both sums coalesced to 0; moving them to WHERE
            ' would drop such accounts. The range includes both ends, and day rows with a null
            ' GLDATE also join. If @projectno is null, the equality is never true, so every sum is
            ' 0. Example: day rows for an account with debits 100 and 50 in range and 30 outside
            ' give debit 150. Grouping by every non-aggregated column yields one row per account.
            Dim xml As XElement = <sql><![CDATA[SELECT
  coalesce(Sum(GL_SUMMARY_DAY.DEBIT),0) AS debit,
  coalesce(Sum(GL_SUMMARY_DAY.CREDIT),0) AS credit,
  GLACCOUNT.DESCRIPTION AS DESCRIPTION,
  GLACCOUNT.PARENTACCNO AS PARENTACCNO,
  GLACCOUNT.ACCOUNTNO AS ACCOUNTNO,
  GLACCOUNT.ACCTYPE AS ACCTYPE,
  GLACCOUNT.C_PATH AS C_PATH,
  GLACCTYPE.DESCRIPTION as ACCTYPE_DESCRIPTION,
  glacctype.ACCOUNTINGTYPE as acctype_ACCOUNTINGTYPE,
  GLACCTYPE.SORTER as acctype_sorter,
  GLACCOUNT.ACCOUNTCODE  
FROM
  GLACCOUNT
  LEFT JOIN GLACCTYPE ON GLACCOUNT.ACCTYPE = GLACCTYPE.ACCTYPE
  left join GL_SUMMARY_DAY 
       on  GLACCOUNT.ACCOUNTNO = GL_SUMMARY_DAY.ACCOUNTNO 
       and
       (
           (GL_SUMMARY_DAY.GLDATE >= @date_from AND GL_SUMMARY_DAY.GLDATE <= @date_to) or GL_SUMMARY_DAY.GLDATE is null
       )                     
       and
       (
       GL_SUMMARY_DAY.projectno = @projectno
       )
GROUP BY
  GLACCOUNT.DESCRIPTION,
  GLACCOUNT.PARENTACCNO,
  GLACCOUNT.ACCOUNTNO,
  GLACCOUNT.ACCTYPE,
  GLACCOUNT.C_PATH,
  GLACCTYPE.DESCRIPTION,
  glacctype.ACCOUNTINGTYPE,
  GLACCTYPE.SORTER,
  GLACCOUNT.ACCOUNTCODE
ORDER BY
GLACCTYPE.SORTER
               ]]></sql>
            ' `Value` returns the CDATA text as a plain string, so the SQL can contain >= and <=
            ' without XML escaping.
            Return (xml.Value)
        End Get
    End Property
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public overrides ReadOnly Property __SQL_Count_All() As String
        Get
            ' Counts the rows of the same SELECT used as a derived table. The inner text must stay
            ' identical to `__SQL_Select_All` for the count to match the rows returned, and it
            ' needs the same three parameters.
            Dim xml As XElement = <sql><![CDATA[SELECT count(*) FROM (SELECT
  coalesce(Sum(GL_SUMMARY_DAY.DEBIT),0) AS debit,
  coalesce(Sum(GL_SUMMARY_DAY.CREDIT),0) AS credit,
  GLACCOUNT.DESCRIPTION AS DESCRIPTION,
  GLACCOUNT.PARENTACCNO AS PARENTACCNO,
  GLACCOUNT.ACCOUNTNO AS ACCOUNTNO,
  GLACCOUNT.ACCTYPE AS ACCTYPE,
  GLACCOUNT.C_PATH AS C_PATH,
  GLACCTYPE.DESCRIPTION as ACCTYPE_DESCRIPTION,
  glacctype.ACCOUNTINGTYPE as acctype_ACCOUNTINGTYPE,
  GLACCTYPE.SORTER as acctype_sorter,
  GLACCOUNT.ACCOUNTCODE  
FROM
  GLACCOUNT
  LEFT JOIN GLACCTYPE ON GLACCOUNT.ACCTYPE = GLACCTYPE.ACCTYPE
  left join GL_SUMMARY_DAY 
       on  GLACCOUNT.ACCOUNTNO = GL_SUMMARY_DAY.ACCOUNTNO 
       and
       (
           (GL_SUMMARY_DAY.GLDATE >= @date_from AND GL_SUMMARY_DAY.GLDATE <= @date_to) or GL_SUMMARY_DAY.GLDATE is null
       )                     
       and
       (
       GL_SUMMARY_DAY.projectno = @projectno
       )
GROUP BY
  GLACCOUNT.DESCRIPTION,
  GLACCOUNT.PARENTACCNO,
  GLACCOUNT.ACCOUNTNO,
  GLACCOUNT.ACCTYPE,
  GLACCOUNT.C_PATH,
  GLACCTYPE.DESCRIPTION,
  glacctype.ACCOUNTINGTYPE,
  GLACCTYPE.SORTER,
  GLACCOUNT.ACCOUNTCODE
ORDER BY
GLACCTYPE.SORTER
               )]]></sql>
            Return (xml.Value)
        End Get
    End Property
End Class
End NameSpace
