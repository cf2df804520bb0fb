' Maps one row of a general-ledger summary query that sums daily debit and credit per account and
' per distinct GLDATE within a date range. Unlike the branch query, it applies no branch filter,
' and it carries account and account-type details alongside the sums. gl_sum_range_month_qry binds
' the @date_from and @date_to parameters that this SQL reads. Rows load through _FromSQLReader by
' column ordinal or through _FromDictionary, both of which write backing fields without change
' notifications. _ToDictionary writes the ten fields back out under the same keys, and
' __SQL_Count_All wraps the same query body to count its rows.
Imports System.Runtime.Serialization

Namespace Queries
''' <summary>
''' gl_sum_range_month
''' </summary>
Public Class gl_sum_range_month
    Inherits DDBaseGeneric(Of gl_sum_range_month)

#Region " Properties "
''' <summary>
''' Holds the sum of DEBIT over the account's summary rows that share one GLDATE. It is 0, through
''' coalesce, when the account has no rows in range.
''' </summary>
<DataMember()> _
Public Overridable Property debit As Decimal
Get
Return _debit
End Get
Set (Value As Decimal)
Dim changed As Boolean = False
' Decimal equality is numeric, so 2.50 over 2.5 is no change. No notification fires and the stored
' scale is kept.
If  Not _debit = Value  Then
            changed = True
End If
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

''' <summary>
''' Empty for an account with no summary rows in range, because the left join then supplies NULL for
''' GLDATE.
''' </summary>
<DataMember()> _
Public Overridable Property gldate As System.Nullable(Of DateTime)
Get
Return _gldate
End Get
Set (Value As System.Nullable(Of DateTime))
Dim changed As Boolean = False
If  Not value.HasValue Then
        If _gldate.HasValue Then
            changed = True
        End If
Else
    ' The stored Nullable is boxed, and an empty one boxes to Nothing, so any date replacing it is
    ' a change. DateTime equality compares ticks only, so a Utc and a Local value with the same
    ' ticks count as no change.
    If Not value.Equals(CType(_gldate, Object)) Then
        changed = True
    End If
End If
If  changed Then
_gldate = value
PropertyHasChanged("gldate")
End If
End Set
End Property
Dim _gldate As System.Nullable(Of DateTime)

<DataMember()> _
Public Overridable Property description As String
Get
Return _description
End Get
Set (Value As String)
Dim changed As Boolean = False
' Nothing is tested on its own branch because calling Equals on Nothing would throw.
If value Is Nothing Then
    If Not _description Is Nothing Then
        changed = True
    End If
Else
    ' The comparison is ordinal and case-sensitive, so a change in letter case alone raises a
    ' notification.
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

''' <summary>
''' Comes from the left-joined GLACCTYPE row. It stays Nothing when the account's ACCTYPE matches no
''' type row.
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
''' Loaded for callers, but this query has no ORDER BY, so the database decides row order.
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
''' Public, Shared and Shadows, so code naming gl_sum_range_month gets this map instead of any base
''' member of the same name. Its keys match those used by the loaders and by _ToDictionary.
''' </summary>
Public Shared Shadows Function _Fields() As Dictionary(Of String, System.Type)
    Dim retval = New Dictionary(Of String, System.Type)(11) From {
    {"debit", GetType(Decimal)},
    {"credit", GetType(Decimal)},
    {"gldate", GetType(System.Nullable(Of DateTime))},
    {"description", GetType(String)},
    {"accountno", GetType(System.Nullable(Of Integer))},
    {"acctype", GetType(String)},
    {"acctype_description", GetType(String)},
    {"acctype_accountingtype", GetType(String)},
    {"acctype_sorter", GetType(System.Nullable(Of Integer))},
    {"accountcode", GetType(String)}
    }
    Return retval
End Function

''' <summary>
''' Overridden - Converts from a dictionary
''' </summary>
Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
    ' Present keys overwrite their fields and absent ones leave them untouched. DBNull.Value
    ' clears a field, which for the Decimal fields means 0.
    Dim tmp_ As Object = Nothing
    If dict.TryGetValue("debit", tmp_) Then
        If tmp_ Is DBNull.Value Then
            _debit = Nothing
        Else
            ' DirectCast unboxes without converting, so each boxed value must already be exactly
            ' the target type. A boxed Double 12.5 for debit, or a boxed Long for accountno,
            ' throws InvalidCastException.
            _debit = DirectCast(tmp_, Decimal)
        End If
    End If
    If dict.TryGetValue("credit", tmp_) Then
        If tmp_ Is DBNull.Value Then
            _credit = Nothing
        Else
            _credit = DirectCast(tmp_, Decimal)
        End If
    End If
    If dict.TryGetValue("gldate", tmp_) Then
        If tmp_ Is DBNull.Value Then
            _gldate = Nothing
        Else
            ' Unboxes a Date and widens it into the Nullable field.
            _gldate = DirectCast(tmp_, Date)
        End If
    End If
    If dict.TryGetValue("description", tmp_) Then
        If tmp_ Is DBNull.Value Then
            _description = Nothing
        Else
            _description = DirectCast(tmp_, String)
        End If
    End If
    If dict.TryGetValue("accountno", tmp_) Then
        If tmp_ Is DBNull.Value Then
            _accountno = Nothing
        Else
            _accountno = DirectCast(tmp_, Int32)
        End If
    End If
    If dict.TryGetValue("acctype", tmp_) Then
        If tmp_ Is DBNull.Value Then
            _acctype = Nothing
        Else
            _acctype = DirectCast(tmp_, String)
        End If
    End If
    If dict.TryGetValue("acctype_description", tmp_) Then
        If tmp_ Is DBNull.Value Then
            _acctype_description = Nothing
        Else
            _acctype_description = DirectCast(tmp_, String)
        End If
    End If
    If dict.TryGetValue("acctype_accountingtype", tmp_) Then
        If tmp_ Is DBNull.Value Then
            _acctype_accountingtype = Nothing
        Else
            _acctype_accountingtype = DirectCast(tmp_, String)
        End If
    End If
    If dict.TryGetValue("acctype_sorter", tmp_) Then
        If tmp_ Is DBNull.Value Then
            _acctype_sorter = Nothing
        Else
            _acctype_sorter = DirectCast(tmp_, Int32)
        End If
    End If
    If dict.TryGetValue("accountcode", tmp_) Then
        If tmp_ Is DBNull.Value Then
            _accountcode = Nothing
        Else
            _accountcode = DirectCast(tmp_, String)
        End If
    End If
End Sub

''' <summary>
''' Overridden - Converts to a dictionary
''' </summary>
Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
' Empty Nullable fields box to Nothing rather than DBNull.Value, and unset strings stay Nothing.
Return New Dictionary(Of String, Object)(11) From {
    {"debit", _debit},
    {"credit", _credit},
    {"gldate", _gldate},
    {"description", _description},
    {"accountno", _accountno},
    {"acctype", _acctype},
    {"acctype_description", _acctype_description},
    {"acctype_accountingtype", _acctype_accountingtype},
    {"acctype_sorter", _acctype_sorter},
    {"accountcode", _accountcode}
    }
End Function

''' <summary>
''' Overridden - Converts from a SQLReader
''' </summary>
Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
    ' Columns are found through the ordinals in colidx. A name not present there leaves its field
    ' unchanged, and IsDBNull guards each typed getter against NULL.
    Dim n_ As Integer = Nothing
    If colidx.TryGetValue("debit", n_) Then
        If reader.IsDBNull(n_) Then
            _debit = Nothing
        Else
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
    If colidx.TryGetValue("gldate", n_) Then
        If reader.IsDBNull(n_) Then
            _gldate = Nothing
        Else
            ' GetDateTime requires the provider to return GLDATE as a date value.
            _gldate = reader.GetDateTime(n_)
        End If
    End If
    If colidx.TryGetValue("description", n_) Then
        If reader.IsDBNull(n_) Then
            _description = Nothing
        Else
            _description = reader.GetString(n_)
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

Public Overrides ReadOnly Property __SQL_Select_All As String
Get

' Every GLACCOUNT row is kept, and a GL_SUMMARY_DAY row joins when ACCOUNTNO matches and GLDATE
' lies in the inclusive range @date_from to @date_to. Because the date test is in the ON clause,
' an account with nothing in range still appears once, with a NULL GLDATE and zero sums. CDATA
' lets the comparison operators stand unescaped in the XML literal.
Dim sql2_ = <sql><![CDATA[
SELECT
  coalesce(Sum(GL_SUMMARY_DAY.DEBIT),0) AS debit,
  coalesce(Sum(GL_SUMMARY_DAY.CREDIT),0) AS credit,
  GL_SUMMARY_DAY.GLDATE AS GLDATE,
  GLACCOUNT.DESCRIPTION AS DESCRIPTION,
  GLACCOUNT.ACCOUNTNO AS ACCOUNTNO,
  GLACCOUNT.ACCTYPE AS ACCTYPE,
  GLACCTYPE.DESCRIPTION as ACCTYPE_DESCRIPTION,
  glacctype.ACCOUNTINGTYPE as acctype_ACCOUNTINGTYPE,
  GLACCTYPE.SORTER as acctype_sorter,
  GLACCOUNT.ACCOUNTCODE  
FROM
  GLACCOUNT
   left join GL_SUMMARY_DAY 
        on GL_SUMMARY_DAY.ACCOUNTNO = GLACCOUNT.ACCOUNTNO 
        and (GL_SUMMARY_DAY.GLDATE >= @date_from AND GL_SUMMARY_DAY.GLDATE <= @date_to)
  LEFT JOIN GLACCTYPE ON GLACCOUNT.ACCTYPE = GLACCTYPE.ACCTYPE
GROUP BY
  GLACCOUNT.DESCRIPTION,
  GL_SUMMARY_DAY.GLDATE,
  GLACCOUNT.ACCOUNTNO,
  GLACCOUNT.ACCTYPE,
  GLACCTYPE.DESCRIPTION,
  glacctype.ACCOUNTINGTYPE,
  GLACCTYPE.SORTER,
  GLACCOUNT.ACCOUNTCODE
                ]]></sql>
' GL_SUMMARY_DAY.GLDATE is in the grouping, so an account gets one row per distinct date. For
' example, entries of 40 and 60 on one day and 25 on another give two rows, with debit 100 and 25.
Return sql2_.Value
End Get
End Property

Public Overrides ReadOnly Property __SQL_Count_All As String
Get

' Counts the rows of the identical query wrapped as a derived table. Both bodies have to be edited
' together for the count to match the selected rows.
Dim sql2_ = <sql><![CDATA[
SELECT count(*) FROM (SELECT
  coalesce(Sum(GL_SUMMARY_DAY.DEBIT),0) AS debit,
  coalesce(Sum(GL_SUMMARY_DAY.CREDIT),0) AS credit,
  GL_SUMMARY_DAY.GLDATE AS GLDATE,
  GLACCOUNT.DESCRIPTION AS DESCRIPTION,
  GLACCOUNT.ACCOUNTNO AS ACCOUNTNO,
  GLACCOUNT.ACCTYPE AS ACCTYPE,
  GLACCTYPE.DESCRIPTION as ACCTYPE_DESCRIPTION,
  glacctype.ACCOUNTINGTYPE as acctype_ACCOUNTINGTYPE,
  GLACCTYPE.SORTER as acctype_sorter,
  GLACCOUNT.ACCOUNTCODE  
FROM
  GLACCOUNT
   left join GL_SUMMARY_DAY 
        on GL_SUMMARY_DAY.ACCOUNTNO = GLACCOUNT.ACCOUNTNO 
        and (GL_SUMMARY_DAY.GLDATE >= @date_from AND GL_SUMMARY_DAY.GLDATE <= @date_to)
  LEFT JOIN GLACCTYPE ON GLACCOUNT.ACCTYPE = GLACCTYPE.ACCTYPE
GROUP BY
  GLACCOUNT.DESCRIPTION,
  GL_SUMMARY_DAY.GLDATE,
  GLACCOUNT.ACCOUNTNO,
  GLACCOUNT.ACCTYPE,
  GLACCTYPE.DESCRIPTION,
  glacctype.ACCOUNTINGTYPE,
  GLACCTYPE.SORTER,
  GLACCOUNT.ACCOUNTCODE
                )]]></sql>
Return sql2_.Value
End Get
End Property
#End Region

End Class
End Namespace
