' Maps one row of a general-ledger summary query to an object. Each row holds, per account, the
' summed debit and credit of daily summary rows for one branch within a date range, together with
' account and account-type details. Rows come in through _FromSQLReader, which reads columns by
' the ordinals in colidx, or through _FromDictionary, and _ToDictionary writes the same eleven
' fields back out under the same keys. Both loaders write the backing fields directly, so they
' raise no change notifications. The property setters raise PropertyHasChanged only when a value
' really differs. __SQL_Select_All and __SQL_Count_All share one query body that reads @date_from,
' @date_to and @branchno.
Imports System.Runtime.Serialization
Imports melredor.Queries

Namespace Queries
''' <summary>
''' Gl_sum_range_branch
''' </summary>
Public Class gl_sum_range_branch
    Inherits DDBaseGeneric(Of gl_sum_range_branch)

''' <summary>
''' Returns a fixed string constant. IgnoreDataMember keeps it, like the other double-underscore
''' members here, out of data-contract serialization.
''' </summary>
<IgnoreDataMember()> _
Public ReadOnly Property __qhash As String
Get
Return "633e639bcc577441b9db4a5796f320ef5c179a3c"
End Get
End Property

''' <summary>
''' These rows come from a grouped query rather than a single table, so no table name is reported.
''' </summary>
<IgnoreDataMember()> _
Public Overrides ReadOnly Property __table As String
Get
Return Nothing
End Get
End Property

''' <summary>
''' No key column backs these rows. The getter always returns Nothing, and the empty setter discards
''' whatever is assigned.
''' </summary>
<IgnoreDataMember()> _
Public Overrides Property __primarykey As Object
Get
Return Nothing
End Get
Set (Value As Object)
End Set
End Property

''' <summary>
''' An empty key column name, in line with __primarykey never holding a value.
''' </summary>
<IgnoreDataMember()> _
Public Overrides ReadOnly Property __pkcolname As String
Get
Return ""
End Get
End Property
    
#Region " Properties "
''' <summary>
''' Holds the summed DEBIT of the matched GL_SUMMARY_DAY rows. The query's coalesce turns an account
''' with no matches into 0 rather than NULL.
''' </summary>
<DataMember()> _
Public Overridable Property debit As Decimal
Get
Return _debit
End Get
Set (Value As Decimal)
Dim changed As Boolean = False
' Decimal equality compares numeric value, so assigning 1.00 over 1.0 counts as no change. The old
' scale is kept and no notification fires.
If  Not _debit = Value  Then
            changed = True
End If
' The field is updated before PropertyHasChanged is called, so a handler that reads the property
' back sees the new value.
If  changed Then
_debit = value
PropertyHasChanged("debit")
End If
End Set
End Property
Dim _debit As Decimal

<DataMember()> _
Public Overridable Property credit As Decimal
Get
Return _credit
End Get
Set (Value As Decimal)
Dim changed As Boolean = False
If  Not _credit = Value  Then
            changed = True
End If
If  changed Then
_credit = value
PropertyHasChanged("credit")
End If
End Set
End Property
Dim _credit As Decimal

<DataMember()> _
Public Overridable Property description As String
Get
Return _description
End Get
Set (Value As String)
Dim changed As Boolean = False
' A Nothing value is handled on its own branch because calling Equals on Nothing would throw.
' Nothing over Nothing is no change, while Nothing over any text is a change.
If value Is Nothing Then
    If Not _description Is Nothing Then
        changed = True
    End If
Else
    ' String.Equals compares ordinally and is case-sensitive, so "Cash" replacing "cash" raises a
    ' change.
    If Not value.Equals(_description)  Then
        changed = True
    End If
End If
If  changed Then
_description = value
PropertyHasChanged("description")
End If
End Set
End Property
Dim _description As String

<DataMember()> _
Public Overridable Property parentaccno As System.Nullable(Of Integer)
Get
Return _parentaccno
End Get
Set (Value As System.Nullable(Of Integer))
Dim changed As Boolean = False
' An incoming empty Nullable counts as a change only when the stored value has one, so clearing an
' already empty field raises nothing.
If  Not value.HasValue Then
        If _parentaccno.HasValue Then
            changed = True
        End If
Else
    ' The stored Nullable is boxed first, and an empty one boxes to Nothing. Equals against
    ' Nothing is False, so 5 over an empty value is a change. Two boxed 5s are equal, so 5 over 5
    ' is not.
    If Not value.Equals(CType(_parentaccno, Object)) Then
        changed = True
    End If
End If
If  changed Then
_parentaccno = value
PropertyHasChanged("parentaccno")
End If
End Set
End Property
Dim _parentaccno As System.Nullable(Of Integer)

<DataMember()> _
Public Overridable Property accountno As System.Nullable(Of Integer)
Get
Return _accountno
End Get
Set (Value As System.Nullable(Of Integer))
Dim changed As Boolean = False
If  Not value.HasValue Then
        If _accountno.HasValue Then
            changed = True
        End If
Else
    If Not value.Equals(CType(_accountno, Object)) Then
        changed = True
    End If
End If
If  changed Then
_accountno = value
PropertyHasChanged("accountno")
End If
End Set
End Property
Dim _accountno As System.Nullable(Of Integer)

<DataMember()> _
Public Overridable Property acctype As String
Get
Return _acctype
End Get
Set (Value As String)
Dim changed As Boolean = False
If value Is Nothing Then
    If Not _acctype Is Nothing Then
        changed = True
    End If
Else
    If Not value.Equals(_acctype)  Then
        changed = True
    End If
End If
If  changed Then
_acctype = value
PropertyHasChanged("acctype")
End If
End Set
End Property
Dim _acctype As String

<DataMember()> _
Public Overridable Property c_path As String
Get
Return _c_path
End Get
Set (Value As String)
Dim changed As Boolean = False
If value Is Nothing Then
    If Not _c_path Is Nothing Then
        changed = True
    End If
Else
    If Not value.Equals(_c_path)  Then
        changed = True
    End If
End If
If  changed Then
_c_path = value
PropertyHasChanged("c_path")
End If
End Set
End Property
Dim _c_path As String

''' <summary>
''' The acctype_* values come from the left-joined GLACCTYPE row. They stay Nothing when an
''' account's ACCTYPE matches no type row.
''' </summary>
<DataMember()> _
Public Overridable Property acctype_description As String
Get
Return _acctype_description
End Get
Set (Value As String)
Dim changed As Boolean = False
If value Is Nothing Then
    If Not _acctype_description Is Nothing Then
        changed = True
    End If
Else
    If Not value.Equals(_acctype_description)  Then
        changed = True
    End If
End If
If  changed Then
_acctype_description = value
PropertyHasChanged("acctype_description")
End If
End Set
End Property
Dim _acctype_description As String

<DataMember()> _
Public Overridable Property acctype_accountingtype As String
Get
Return _acctype_accountingtype
End Get
Set (Value As String)
Dim changed As Boolean = False
If value Is Nothing Then
    If Not _acctype_accountingtype Is Nothing Then
        changed = True
    End If
Else
    If Not value.Equals(_acctype_accountingtype)  Then
        changed = True
    End If
End If
If  changed Then
_acctype_accountingtype = value
PropertyHasChanged("acctype_accountingtype")
End If
End Set
End Property
Dim _acctype_accountingtype As String

''' <summary>
''' This is the key of the query's ORDER BY. Accounts without a matching type row get no sorter
''' value.
''' </summary>
<DataMember()> _
Public Overridable Property acctype_sorter As System.Nullable(Of Integer)
Get
Return _acctype_sorter
End Get
Set (Value As System.Nullable(Of Integer))
Dim changed As Boolean = False
If  Not value.HasValue Then
        If _acctype_sorter.HasValue Then
            changed = True
        End If
Else
    If Not value.Equals(CType(_acctype_sorter, Object)) Then
        changed = True
    End If
End If
If  changed Then
_acctype_sorter = value
PropertyHasChanged("acctype_sorter")
End If
End Set
End Property
Dim _acctype_sorter As System.Nullable(Of Integer)

''' <summary>
''' The query selects this column without an alias, so its result column keeps the name ACCOUNTCODE.
''' </summary>
<DataMember()> _
Public Overridable Property accountcode As String
Get
Return _accountcode
End Get
Set (Value As String)
Dim changed As Boolean = False
If value Is Nothing Then
    If Not _accountcode Is Nothing Then
        changed = True
    End If
Else
    If Not value.Equals(_accountcode)  Then
        changed = True
    End If
End If
If  changed Then
_accountcode = value
PropertyHasChanged("accountcode")
End If
End Set
End Property
Dim _accountcode As String


#End Region

#Region " Generated Mapping Stuff "
''' <summary>
''' Lists each mapped field's name and .NET type under the same keys the loaders and _ToDictionary
''' use. Shadows hides any base member of the same name. The initial capacity of 11 equals the
''' number of entries, so filling the dictionary never resizes it.
''' </summary>
Private Shared Shadows Function _Fields() As Dictionary(Of String, System.Type)
    Dim retval = New Dictionary(Of String, System.Type)(11)
    retval("debit") = GetType(Decimal)
    retval("credit") = GetType(Decimal)
    retval("description") = GetType(String)
    retval("parentaccno") = GetType(System.Nullable(Of Integer))
    retval("accountno") = GetType(System.Nullable(Of Integer))
    retval("acctype") = GetType(String)
    retval("c_path") = GetType(String)
    retval("acctype_description") = GetType(String)
    retval("acctype_accountingtype") = GetType(String)
    retval("acctype_sorter") = GetType(System.Nullable(Of Integer))
    retval("accountcode") = GetType(String)
    Return retval
End Function

''' <summary>
''' Overridden - Converts from a dictionary
''' </summary>
Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
    ' Each key present in dict overwrites its field, and absent keys leave their fields as they
    ' were, so a partial dictionary updates only those members. DBNull.Value clears a field, which
    ' for the Decimal fields means 0.
    Dim tmp_ As Object = Nothing
    If dict.TryGetValue("debit", tmp_) Then
        If tmp_ Is DBNull.Value Then
            _debit = Nothing
        Else
            ' CDec converts rather than unboxes, so a boxed Double 12.5 or the string "12.5" both
            ' load as 12.5. Text that is not a number throws InvalidCastException.
            _debit = CDec(tmp_)
        End If
    End If
    If dict.TryGetValue("credit", tmp_) Then
        If tmp_ Is DBNull.Value Then
            _credit = Nothing
        Else
            _credit = CDec(tmp_)
        End If
    End If
    If dict.TryGetValue("description", tmp_) Then
        If tmp_ Is DBNull.Value Then
            _description = Nothing
        Else
            ' CStr likewise converts, so a number stored under a text key loads as its string
            ' form.
            _description = CStr(tmp_)
        End If
    End If
    If dict.TryGetValue("parentaccno", tmp_) Then
        If tmp_ Is DBNull.Value Then
            _parentaccno = Nothing
        Else
            ' CType from Object to Nullable(Of Integer) turns Nothing into an empty value.
            ' _ToDictionary writes an empty parentaccno as exactly that Nothing, so that output
            ' loads back here cleanly.
            _parentaccno = CType(tmp_, System.Nullable(Of Integer))
        End If
    End If
    If dict.TryGetValue("accountno", tmp_) Then
        If tmp_ Is DBNull.Value Then
            _accountno = Nothing
        Else
            _accountno = CType(tmp_, System.Nullable(Of Integer))
        End If
    End If
    If dict.TryGetValue("acctype", tmp_) Then
        If tmp_ Is DBNull.Value Then
            _acctype = Nothing
        Else
            _acctype = CStr(tmp_)
        End If
    End If
    If dict.TryGetValue("c_path", tmp_) Then
        If tmp_ Is DBNull.Value Then
            _c_path = Nothing
        Else
            _c_path = CStr(tmp_)
        End If
    End If
    If dict.TryGetValue("acctype_description", tmp_) Then
        If tmp_ Is DBNull.Value Then
            _acctype_description = Nothing
        Else
            _acctype_description = CStr(tmp_)
        End If
    End If
    If dict.TryGetValue("acctype_accountingtype", tmp_) Then
        If tmp_ Is DBNull.Value Then
            _acctype_accountingtype = Nothing
        Else
            _acctype_accountingtype = CStr(tmp_)
        End If
    End If
    If dict.TryGetValue("acctype_sorter", tmp_) Then
        If tmp_ Is DBNull.Value Then
            _acctype_sorter = Nothing
        Else
            _acctype_sorter = CType(tmp_, System.Nullable(Of Integer))
        End If
    End If
    If dict.TryGetValue("accountcode", tmp_) Then
        If tmp_ Is DBNull.Value Then
            _accountcode = Nothing
        Else
            _accountcode = CStr(tmp_)
        End If
    End If
End Sub

''' <summary>
''' Overridden - Converts to a dictionary
''' </summary>
Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
    ' Boxes each field under its name. An empty Nullable boxes to Nothing, not DBNull.Value, and
    ' an unset string stays Nothing, so readers of this dictionary see Nothing for missing values.
    Dim retval = New Dictionary(Of String, Object)(11)
    retval("debit") = _debit
    retval("credit") = _credit
    retval("description") = _description
    retval("parentaccno") = _parentaccno
    retval("accountno") = _accountno
    retval("acctype") = _acctype
    retval("c_path") = _c_path
    retval("acctype_description") = _acctype_description
    retval("acctype_accountingtype") = _acctype_accountingtype
    retval("acctype_sorter") = _acctype_sorter
    retval("accountcode") = _accountcode
    Return retval
End Function

''' <summary>
''' Overridden - Converts from a SQLReader
''' </summary>
Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
    ' colidx maps a column name to its ordinal in reader. A name absent from colidx is skipped,
    ' and that field keeps its earlier value.
    Dim n_ As Integer = Nothing
    If colidx.TryGetValue("debit", n_) Then
        ' IsDBNull is tested before each typed getter because the typed getters cannot return
        ' NULL. A NULL debit or credit therefore becomes 0, and a NULL Nullable or string becomes
        ' Nothing.
        If reader.IsDBNull(n_) Then
            _debit = Nothing
        Else
            ' Adds no conversion of its own: the provider must be able to return the summed column
            ' through GetDecimal.
            _debit = reader.GetDecimal(n_)
        End If
    End If
    If colidx.TryGetValue("credit", n_) Then
        If reader.IsDBNull(n_) Then
            _credit = Nothing
        Else
            _credit = reader.GetDecimal(n_)
        End If
    End If
    If colidx.TryGetValue("description", n_) Then
        If reader.IsDBNull(n_) Then
            _description = Nothing
        Else
            _description = reader.GetString(n_)
        End If
    End If
    If colidx.TryGetValue("parentaccno", n_) Then
        If reader.IsDBNull(n_) Then
            _parentaccno = Nothing
        Else
            ' The Integer from GetInt32 widens into the Nullable field. A column the provider
            ' cannot return as a 32-bit integer fails here.
            _parentaccno = reader.GetInt32(n_)
        End If
    End If
    If colidx.TryGetValue("accountno", n_) Then
        If reader.IsDBNull(n_) Then
            _accountno = Nothing
        Else
            _accountno = reader.GetInt32(n_)
        End If
    End If
    If colidx.TryGetValue("acctype", n_) Then
        If reader.IsDBNull(n_) Then
            _acctype = Nothing
        Else
            _acctype = reader.GetString(n_)
        End If
    End If
    If colidx.TryGetValue("c_path", n_) Then
        If reader.IsDBNull(n_) Then
            _c_path = Nothing
        Else
            _c_path = reader.GetString(n_)
        End If
    End If
    If colidx.TryGetValue("acctype_description", n_) Then
        If reader.IsDBNull(n_) Then
            _acctype_description = Nothing
        Else
            _acctype_description = reader.GetString(n_)
        End If
    End If
    If colidx.TryGetValue("acctype_accountingtype", n_) Then
        If reader.IsDBNull(n_) Then
            _acctype_accountingtype = Nothing
        Else
            _acctype_accountingtype = reader.GetString(n_)
        End If
    End If
    If colidx.TryGetValue("acctype_sorter", n_) Then
        If reader.IsDBNull(n_) Then
            _acctype_sorter = Nothing
        Else
            _acctype_sorter = reader.GetInt32(n_)
        End If
    End If
    If colidx.TryGetValue("accountcode", n_) Then
        If reader.IsDBNull(n_) Then
            _accountcode = Nothing
        Else
            _accountcode = reader.GetString(n_)
        End If
    End If
End Sub

<IgnoreDataMember()> _
Public Overrides ReadOnly Property __SQL_Select_All As String
Get

Dim sql2_ = <sql><![CDATA[
SELECT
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
       GL_SUMMARY_DAY.BRANCHNO = @branchno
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
' Because those filters sit in the ON clause, an account with no matching rows still appears, with
' debit and credit 0. Take an account with rows of 50 inside the range and 30 outside it, both on
' branch 2. Asking for branch 2 gives debit 50, and asking for branch 3 gives debit 0. Grouping by
' every non-aggregated column yields one row per account and type combination, ordered by
' GLACCTYPE.SORTER.
Return sql2_.Value
End Get
End Property

<IgnoreDataMember()> _
Public Overrides ReadOnly Property __SQL_Count_All As String
Get

' Counts the rows of the same query, wrapped as a derived table. The count matches the rows
' __SQL_Select_All returns only while both bodies stay identical, so they have to be edited
' together.
Dim sql2_ = <sql><![CDATA[
SELECT count(*) FROM (SELECT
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
       GL_SUMMARY_DAY.BRANCHNO = @branchno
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
Return sql2_.Value
End Get
End Property
#End Region

End Class
End Namespace
