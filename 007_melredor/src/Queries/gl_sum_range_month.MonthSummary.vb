' Maps the rows of a grouped account query to typed objects and supplies that query's select and
' count SQL. A second class builds the parameter set for a related result type. Each
' gl_sum_range_month row pairs one account and its type with debit and credit totals summed from
' monthly summary rows inside a date range. Values come in through _FromSQLReader (columns looked
' up by name in an ordinal map) or _FromDictionary, and go out through _ToDictionary. Both loaders
' write the backing fields directly, while the public setters call PropertyHasChanged only when a
' value really differs.
Imports System.Data
Imports System.Runtime.Serialization

Namespace Queries
    ''' <summary>
    ''' Result row with no table or primary key behind it. Instances are filled from the grouped
    ''' query below and are not tied to a stored record.
    ''' </summary>
    Public Class gl_sum_range_month
        Inherits DDBaseGeneric(Of gl_sum_range_month)

        ''' <summary>
        ''' _debit and _credit are non-nullable Decimal, so a null arriving from either loader is
        ''' stored as 0 and cannot be told apart from a real zero total.
        ''' </summary>
        Private _debit As Decimal
        Private _credit As Decimal
        Private _description As String
        ''' <summary>
        ''' The Integer? fields, unlike the two totals, keep a null apart from 0.
        ''' </summary>
        Private _parentaccno As Integer?
        Private _accountno As Integer?
        Private _acctype As String
        Private _c_path As String
        Private _acctype_description As String
        Private _acctype_accountingtype As String
        Private _acctype_sorter As Integer?
        Private _accountcode As String

        ''' <summary>
        ''' Fixed string constant. IgnoreDataMember keeps it and the other double-underscore members
        ''' out of data-contract serialization.
        ''' </summary>
        <IgnoreDataMember>
        Public ReadOnly Property __qhash As String
            Get
                Return "762cfec0ff4a4f0529b48a74efe39348a02576e4"
            End Get
        End Property

        <IgnoreDataMember>
        Public Overrides ReadOnly Property __table As String
            Get
                ' No table name is given, which fits a row built from a joined and grouped query
                ' rather than one table.
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' The getter always yields Nothing and the setter discards what it is given, so assigning
        ''' a primary key has no lasting effect.
        ''' </summary>
        <IgnoreDataMember>
        Public Overrides Property __primarykey As Object
            Get
                Return Nothing
            End Get
            Set(value As Object)
            End Set
        End Property

        <IgnoreDataMember>
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return ""
            End Get
        End Property

        <DataMember>
        Public Overridable Property debit As Decimal
            Get
                Return _debit
            End Get
            Set(value As Decimal)
                ' Same change-detection pattern as the other setters: the field is written and
                ' PropertyHasChanged raised only when the new value differs.
                Dim changed As Boolean = False
                ' Decimal <> compares numeric value, not scale. Setting 1.00 over a stored 1.0
                ' counts as no change, keeps the old 1.0, and raises no notification.
                If _debit <> value Then
                    changed = True
                End If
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
                If _credit <> value Then
                    changed = True
                End If
                If changed Then
                    _credit = value
                    PropertyHasChanged("credit")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property description As String
            Get
                Return _description
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                ' Nothing is handled first because calling Equals on a null value would throw.
                ' Nothing over Nothing is no change; Nothing over a string is a change.
                If value Is Nothing Then
                    If _description IsNot Nothing Then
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

        <DataMember>
        Public Overridable Property parentaccno As Integer?
            Get
                Return _parentaccno
            End Get
            Set(value As Integer?)
                Dim changed As Boolean = False
                ' A null value counts as a change only if the field currently holds a number.
                If Not value.HasValue Then
                    If _parentaccno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_parentaccno) Then
                    changed = True
                End If
                If changed Then
                    _parentaccno = value
                    PropertyHasChanged("parentaccno")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property accountno As Integer?
            Get
                Return _accountno
            End Get
            Set(value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _accountno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_accountno) Then
                    changed = True
                End If
                If changed Then
                    _accountno = value
                    PropertyHasChanged("accountno")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property acctype As String
            Get
                Return _acctype
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _acctype IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_acctype) Then
                    changed = True
                End If
                If changed Then
                    _acctype = value
                    PropertyHasChanged("acctype")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property c_path As String
            Get
                Return _c_path
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _c_path IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_c_path) Then
                    changed = True
                End If
                If changed Then
                    _c_path = value
                    PropertyHasChanged("c_path")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property acctype_description As String
            Get
                Return _acctype_description
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _acctype_description IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_acctype_description) Then
                    changed = True
                End If
                If changed Then
                    _acctype_description = value
                    PropertyHasChanged("acctype_description")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property acctype_accountingtype As String
            Get
                Return _acctype_accountingtype
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _acctype_accountingtype IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_acctype_accountingtype) Then
                    changed = True
                End If
                If changed Then
                    _acctype_accountingtype = value
                    PropertyHasChanged("acctype_accountingtype")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property acctype_sorter As Integer?
            Get
                Return _acctype_sorter
            End Get
            Set(value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _acctype_sorter.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_acctype_sorter) Then
                    changed = True
                End If
                If changed Then
                    _acctype_sorter = value
                    PropertyHasChanged("acctype_sorter")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property accountcode As String
            Get
                Return _accountcode
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _accountcode IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_accountcode) Then
                    changed = True
                End If
                If changed Then
                    _accountcode = value
                    PropertyHasChanged("accountcode")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Builds a fresh map from each of the 11 column names to the CLR type of the matching
        ''' property on every call. Nullable integer columns are listed as Integer? so null stays
        ''' distinct from 0.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim fields As New Dictionary(Of String, Type)(11)
            fields("debit") = GetType(Decimal)
            fields("credit") = GetType(Decimal)
            fields("description") = GetType(String)
            fields("parentaccno") = GetType(Integer?)
            fields("accountno") = GetType(Integer?)
            fields("acctype") = GetType(String)
            fields("c_path") = GetType(String)
            fields("acctype_description") = GetType(String)
            fields("acctype_accountingtype") = GetType(String)
            fields("acctype_sorter") = GetType(Integer?)
            fields("accountcode") = GetType(String)
            Return fields
        End Function

        ''' <summary>
        ''' Copies values from a name-keyed dictionary straight into the backing fields, so no
        ''' PropertyHasChanged is raised. A key absent from dict leaves that field at its current
        ''' value, so a partial dictionary updates only the fields it names.
        ''' </summary>
        Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            Dim value As Object = Nothing
            If dict.TryGetValue("debit", value) Then
                ' DBNull.Value is tested by reference. Any other value, including a plain Nothing,
                ' falls through to the conversion in the Else branch.
                If value Is DBNull.Value Then
                    ' Assigning Nothing to a Decimal sets it to 0, so a database null becomes a
                    ' zero total.
                    _debit = Nothing
                Else
                    ' CDec converts any value Visual Basic can widen or parse, such as an Integer,
                    ' Double or numeric string. A non-numeric string throws InvalidCastException.
                    _debit = CDec(value)
                End If
            End If
            If dict.TryGetValue("credit", value) Then
                If value Is DBNull.Value Then
                    _credit = Nothing
                Else
                    _credit = CDec(value)
                End If
            End If
            If dict.TryGetValue("description", value) Then
                If value Is DBNull.Value Then
                    _description = Nothing
                Else
                    ' CStr(Nothing) gives Nothing, so a Nothing coming from _ToDictionary
                    ' round-trips as Nothing.
                    _description = CStr(value)
                End If
            End If
            If dict.TryGetValue("parentaccno", value) Then
                If value Is DBNull.Value Then
                    _parentaccno = Nothing
                Else
                    ' DirectCast to Integer? accepts only a boxed Integer or Nothing. A boxed Long
                    ' or Decimal of the same value throws InvalidCastException rather than
                    ' converting.
                    _parentaccno = DirectCast(value, Integer?)
                End If
            End If
            If dict.TryGetValue("accountno", value) Then
                If value Is DBNull.Value Then
                    _accountno = Nothing
                Else
                    _accountno = DirectCast(value, Integer?)
                End If
            End If
            If dict.TryGetValue("acctype", value) Then
                If value Is DBNull.Value Then
                    _acctype = Nothing
                Else
                    _acctype = CStr(value)
                End If
            End If
            If dict.TryGetValue("c_path", value) Then
                If value Is DBNull.Value Then
                    _c_path = Nothing
                Else
                    _c_path = CStr(value)
                End If
            End If
            If dict.TryGetValue("acctype_description", value) Then
                If value Is DBNull.Value Then
                    _acctype_description = Nothing
                Else
                    _acctype_description = CStr(value)
                End If
            End If
            If dict.TryGetValue("acctype_accountingtype", value) Then
                If value Is DBNull.Value Then
                    _acctype_accountingtype = Nothing
                Else
                    _acctype_accountingtype = CStr(value)
                End If
            End If
            If dict.TryGetValue("acctype_sorter", value) Then
                If value Is DBNull.Value Then
                    _acctype_sorter = Nothing
                Else
                    _acctype_sorter = DirectCast(value, Integer?)
                End If
            End If
            If dict.TryGetValue("accountcode", value) Then
                If value Is DBNull.Value Then
                    _accountcode = Nothing
                Else
                    _accountcode = CStr(value)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Writes every field under its lowercase name, with nulls as Nothing rather than
        ''' DBNull.Value. Fed back into _FromDictionary, the strings and Integer? values come back
        ''' as Nothing through CStr and DirectCast, and the totals come back as 0 through CDec.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim dict As New Dictionary(Of String, Object)(11)
            dict("debit") = _debit
            dict("credit") = _credit
            dict("description") = _description
            dict("parentaccno") = _parentaccno
            dict("accountno") = _accountno
            dict("acctype") = _acctype
            dict("c_path") = _c_path
            dict("acctype_description") = _acctype_description
            dict("acctype_accountingtype") = _acctype_accountingtype
            dict("acctype_sorter") = _acctype_sorter
            dict("accountcode") = _accountcode
            Return dict
        End Function

        ''' <summary>
        ''' Reads the current row of reader, which must already be positioned on a row. colidx maps
        ''' a column name to its ordinal, and a name missing from colidx leaves that field
        ''' untouched. Fields are written directly, so no change notifications fire.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
            Dim idx As Integer = 0
            If colidx.TryGetValue("debit", idx) Then
                ' IsDBNull is checked before each typed getter because GetDecimal, GetString and
                ' GetInt32 throw on a null column.
                If reader.IsDBNull(idx) Then
                    _debit = Nothing
                Else
                    ' GetDecimal expects a decimal column. The coalesce in the SQL below means the
                    ' summed totals arrive as 0 rather than null when no summary rows match.
                    _debit = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("credit", idx) Then
                If reader.IsDBNull(idx) Then
                    _credit = Nothing
                Else
                    _credit = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("description", idx) Then
                If reader.IsDBNull(idx) Then
                    _description = Nothing
                Else
                    _description = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("parentaccno", idx) Then
                If reader.IsDBNull(idx) Then
                    _parentaccno = Nothing
                Else
                    ' GetInt32 expects a 32-bit integer column; a wider column type would make
                    ' this call fail.
                    _parentaccno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("accountno", idx) Then
                If reader.IsDBNull(idx) Then
                    _accountno = Nothing
                Else
                    _accountno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("acctype", idx) Then
                If reader.IsDBNull(idx) Then
                    _acctype = Nothing
                Else
                    _acctype = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("c_path", idx) Then
                If reader.IsDBNull(idx) Then
                    _c_path = Nothing
                Else
                    _c_path = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("acctype_description", idx) Then
                If reader.IsDBNull(idx) Then
                    _acctype_description = Nothing
                Else
                    _acctype_description = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("acctype_accountingtype", idx) Then
                If reader.IsDBNull(idx) Then
                    _acctype_accountingtype = Nothing
                Else
                    _acctype_accountingtype = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("acctype_sorter", idx) Then
                If reader.IsDBNull(idx) Then
                    _acctype_sorter = Nothing
                Else
                    _acctype_sorter = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("accountcode", idx) Then
                If reader.IsDBNull(idx) Then
                    _accountcode = Nothing
                Else
                    _accountcode = reader.GetString(idx)
                End If
            End If
        End Sub

        <IgnoreDataMember>
        Public Overrides ReadOnly Property __SQL_Select_All As String
            Get
                ' GLACCOUNT is the driving table and both joins are LEFT, so every account yields
                ' a row even without an account type or matching summary rows. In that case the
                ' sums are null and coalesce turns them into 0. The date test sits in the ON
                ' clause, not WHERE, so it narrows which summary rows are summed without dropping
                ' accounts. A summary row counts only if its whole GLDATE_min..GLDATE_max span
                ' lies inside @date_from..@date_to, or if GLDATE_max is null. For example, with a
                ' range of 1 Jan to 31 Mar, a row spanning 5 Feb to 27 Feb is summed, but one
                ' spanning 20 Mar to 2 Apr is left out. Grouping on all the account and type
                ' columns gives one row per distinct combination, ordered by the type's SORTER.
                Return <sql><![CDATA[SELECT
  coalesce(Sum(GL_SUMMARY_month.DEBIT),0) AS debit,
  coalesce(Sum(GL_SUMMARY_month.CREDIT),0) AS credit,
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
  left join GL_SUMMARY_month
       on  GLACCOUNT.ACCOUNTNO = GL_SUMMARY_month.ACCOUNTNO 
       and
       (
           (GL_SUMMARY_month.GLDATE_min >= @date_from AND GL_SUMMARY_month.GLDATE_max <= @date_to) or GL_SUMMARY_month.GLDATE_max is null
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
               ]]></sql>.Value
            End Get
        End Property

        <IgnoreDataMember>
        Public Overrides ReadOnly Property __SQL_Count_All As String
            Get
                ' Wraps the same grouped select as a derived table and counts its rows, so the
                ' result is the number of rows the select above returns. It needs the same
                ' @date_from and @date_to values, and its text must be kept in step with the
                ' select whenever that changes.
                Return <sql><![CDATA[SELECT count(*) FROM (SELECT
  coalesce(Sum(GL_SUMMARY_month.DEBIT),0) AS debit,
  coalesce(Sum(GL_SUMMARY_month.CREDIT),0) AS credit,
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
  left join GL_SUMMARY_month
       on  GLACCOUNT.ACCOUNTNO = GL_SUMMARY_month.ACCOUNTNO 
       and
       (
           (GL_SUMMARY_month.GLDATE_min >= @date_from AND GL_SUMMARY_month.GLDATE_max <= @date_to) or GL_SUMMARY_month.GLDATE_max is null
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
               )]]></sql>.Value
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Query wrapper for gl_sum_range_project rows. Its constructor fixes the named parameters that
    ''' the query is run with.
    ''' </summary>
    Public Class gl_sum_range_project_qry
        Inherits MelreDorQuery(Of gl_sum_range_project)

        Public Sub New(ddx As MelreDorContext, date_from As Date?, date_to As Date?, projectno As Integer?)
            MyBase.New(ddx)
            ' Sets the inherited _readonly_fast_mode flag to True for every instance built through
            ' this constructor.
            _readonly_fast_mode = True
            ' Clears any entries first, so date_from, date_to and projectno end up as the only
            ' parameters present when the constructor returns.
            _query_parameters.Clear()
            ' Each parameter is stored as the Date? or Integer? it was given, so a caller passing
            ' Nothing leaves that entry holding Nothing rather than a default date or number.
            _query_parameters.Add("date_from", date_from)
            _query_parameters.Add("date_to", date_to)
            _query_parameters.Add("projectno", projectno)
        End Sub
    End Class
End Namespace
