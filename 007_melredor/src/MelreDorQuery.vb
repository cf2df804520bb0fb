' Builds and runs filtered, sorted and paged Firebird queries for entity type T, starting from the
' select-all and count-all SQL that a new T supplies. The filter methods collect three kinds of
' condition: simple conditions, raw custom clauses with their parameters, and complex clauses.
' _addWhereToSQL turns them into one WHERE of ANDed groups, and _addWhereParameters adds the
' matching command parameters, so both must name markers the same way. buildSQL wraps the base
' select and places ORDER BY and the Firebird ROWS range; Count, Summary and CustomSelectScalar
' reuse the same filter. Run, RunAsync and RunQueryGateway fill the List property, either through
' the context with bound parameters or, for the gateway and sub-selects, with values written into
' the SQL text by buildSQLcomplete.
Imports AppCore

Imports FirebirdSql.Data.FirebirdClient
Imports System.Reflection

''' <summary>
''' T must derive from DDbase and have a parameterless constructor, because the query creates
''' throwaway instances to read the table name, key column and base SQL.
''' </summary>
Public Class MelreDorQuery(Of T As {DDbase, New})

    Implements IMelreDorQuery
    ''' <summary>
    ''' Context used to create and run commands and, on the gateway path, to find the server and
    ''' database.
    ''' </summary>
    Public _ddx As MelreDorContext

    ''' <summary>
    ''' Base statements; _ReplaceInSQL edits them in place and _RestoreSQL resets them from a new T.
    ''' </summary>
    Dim _select_sql As String
    Dim _count_all_sql As String
    ''' <summary>
    ''' 1-based first row number for Firebird ROWS. The Run, RunAsync and getCommand overloads that
    ''' take a range raise values below 1 to 1, and paging applies only when both this and _rows are
    ''' set.
    ''' </summary>
    Dim _start As Nullable(Of Integer)
    Dim _rows As Nullable(Of Integer)
    ''' <summary>
    ''' Outer sort terms are appended after the WHERE; inner terms sit inside the wrapped select,
    ''' next to the inner ROWS range.
    ''' </summary>
    Dim _order_by_parts As New List(Of String)
    Dim _order_by_inside As New List(Of String)
    Dim _order_by_changed As Boolean = False
    Dim _where_parts As New List(Of where_clause)
    Dim _custom_where As New List(Of String)
    Dim _where_complex As New List(Of complex_where_clause)
    ''' <summary>
    ''' Named values found by AddCustomWhere; _addWhereParameters adds them after the simple and
    ''' complex parameters.
    ''' </summary>
    Public _query_parameters As New Dictionary(Of String, Object)
    Public _query_sql As String
    ''' <summary>
    ''' When set, the base select is not wrapped, so WHERE, ORDER BY and ROWS are appended straight
    ''' to it; asSubSelect sets it and nothing in this class clears it.
    ''' </summary>
    Public _advanced_mode As Boolean = False
    ''' <summary>
    ''' Passed through to the context's List call by Run only.
    ''' </summary>
    Public _readonly_fast_mode As Boolean = False

    Public Delegate Sub RetrieveProgressEventHandler(ByVal idx As Integer)
    Public Event RetrieveProgress As RetrieveProgressEventHandler
    ''' <summary>
    ''' Relays the context's per-row progress while Run is attached to it.
    ''' </summary>
    Private Sub ListRetrieveHandler(ByVal idx As Integer)
        RaiseEvent RetrieveProgress(idx)
    End Sub

    Public Sub New(ByVal ddx As MelreDorContext)
        _ddx = ddx
        ' The base SQL must be loaded here, since every builder reads _select_sql or
        ' _count_all_sql.
        _RestoreSQL()
    End Sub


    Public Sub _RestoreSQL()
        Dim o As New T
        _select_sql = o.__SQL_Select_All
        _count_all_sql = o.__SQL_Count_All
    End Sub

    ''' <summary>
    ''' Both arguments and, when a replacement happens, both statements in full are lowercased.
    ''' Nothing changes when the lowercased target text is already in the select SQL, so repeating
    ''' the same call leaves the SQL as it is.
    ''' </summary>
    Public Sub _ReplaceInSQL(ByVal repl As String, ByVal withwhat As String)

        repl = repl.ToLower
        withwhat = withwhat.ToLower
        If Not _select_sql.Contains(withwhat) Then
            _select_sql = _select_sql.ToLower.Replace(repl, withwhat)
            _count_all_sql = _count_all_sql.ToLower.Replace(repl, withwhat)
        End If
    End Sub
    ''' <summary>
    ''' Same guard as _ReplaceInSQL but case-sensitive and without lowercasing, so the rest of the
    ''' SQL keeps its case.
    ''' </summary>
    Public Sub _ReplaceInSQLNoLower(ByVal repl As String, ByVal withwhat As String)
        If Not _select_sql.Contains(withwhat) Then
            _select_sql = _select_sql.Replace(repl, withwhat)
            _count_all_sql = _count_all_sql.Replace(repl, withwhat)
        End If
    End Sub
    ''' <summary>
    ''' Copies paging, sorting and filters to a query for another entity type. The lists are handed
    ''' over by reference, so later changes through either query show up in both; _query_parameters,
    ''' the advanced flag and the base SQL stay as they were on the target.
    ''' </summary>
    Public Sub TransferTo(Of T2 As {DDbase, New})(ByVal otherqry As MelreDorQuery(Of T2))
        otherqry._start = _start
        otherqry._rows = _rows
        otherqry._order_by_inside = _order_by_inside
        otherqry._order_by_parts = _order_by_parts
        otherqry._order_by_changed = _order_by_changed
        otherqry._where_parts = _where_parts
        otherqry._custom_where = _custom_where
        otherqry._where_complex = _where_complex
    End Sub

    ''' <summary>
    ''' Without any filter, T's count-all statement is used. Otherwise the filtered select is
    ''' counted as a derived table; outside advanced mode it is wrapped once more, so the WHERE
    ''' applies to its output columns.
    ''' </summary>
    Public Function Count() As Long

        Dim sql As String
        Dim cmd As FbCommand

        If _where_parts.Count = 0 AndAlso _custom_where.Count = 0 AndAlso _where_complex.Count = 0 Then
            sql = _count_all_sql
        ElseIf _advanced_mode Then
            sql = String.Format("select count(*) from ({0})", _addWhereToSQL(_select_sql))
        Else
            sql = String.Format("select count(*) from ({0})", _addWhereToSQL(String.Format("select * from ({0}" & vbLf & ")", _select_sql)))
        End If

        cmd = _ddx.SQLCommand(sql)
        _addWhereParameters(cmd)
        Dim i = _ddx.getSQLvalue(cmd)
        Return CLng(i)

    End Function

    ''' <summary>
    ''' The WHERE goes onto T's bare table rather than the select SQL, so filter columns must be
    ''' plain columns of that table. spart is any select-list expression, such as "max(price)".
    ''' </summary>
    Public Function CustomSelectScalar(ByVal spart As String)

        Dim o As New T
        Dim cmd As FbCommand
        Dim sql As String = String.Format("select {1} from {0}", o.__table, spart)
        sql = _addWhereToSQL(sql)

        cmd = _ddx.SQLCommand(sql)
        _addWhereParameters(cmd)
        Return _ddx.getSQLvalue(cmd)

    End Function

    ''' <summary>
    ''' Evaluates one select list, typically aggregates, over the filtered rows and returns the
    ''' first dictionary that getSQLvalues yields. Paging and sorting are not applied.
    ''' </summary>
    Public Function Summary(ByVal sqlp As String) As Dictionary(Of String, Object)

        Dim cmd As FbCommand
        Dim values As New Dictionary(Of String, Object)
        Dim sqlo As String = String.Format("SELECT * FROM ({0}" & vbLf & ")", _select_sql)
        sqlo = _addWhereToSQL(sqlo)
        Dim sql As String = String.Format("SELECT {0} FROM ({1})", sqlp, sqlo)
        cmd = _ddx.SQLCommand(sql)
        _addWhereParameters(cmd)
        values = _ddx.getSQLvalues(cmd)(0)
        Return values

    End Function

    Public Sub ClearOrderBy()
        _order_by_parts.Clear()
        _order_by_inside.Clear()
    End Sub
    Public Sub AddOrderBy(ByVal ordby As String)
        _order_by_parts.Add(ordby)
    End Sub
    Public Sub AddOrderByInside(ByVal ordby As String)
        _order_by_inside.Add(ordby)
    End Sub

    ''' <summary>
    ''' Clears simple and custom conditions together with their collected parameters; clauses added
    ''' by AddComplexWhere remain.
    ''' </summary>
    Public Sub ClearWhere()
        _where_parts.Clear()
        _custom_where.Clear()
        _query_parameters.Clear()
    End Sub
    ''' <summary>
    ''' adds custom parameterized SQL clause to the where clause. 
    ''' example1 : 
    ''' qry.AddCustomWhere("pn.price0 < 0")
    ''' </summary>
    ''' <param name="clause"></param>
    ''' <remarks></remarks>
    Public Sub AddCustomWhere(ByVal clause As String)
        _custom_where.Add(clause)
    End Sub
    ''' <summary>
    ''' adds custom parameterized SQL clause and parameters to the where clause. 
    ''' example1 : 
    ''' qry.AddCustomWhere("(pn.price0 < @prc)", New With {.prc = 0})
    ''' 
    ''' </summary>
    ''' <param name="clause"></param>
    ''' <param name="parameters"></param>
    ''' <remarks></remarks>
    Public Sub AddCustomWhere(ByVal clause As String, ByVal parameters As Object)
        _custom_where.Add(clause)
        If parameters IsNot Nothing Then
            ' Only properties whose name appears after an @ in the clause, ignoring case, become
            ' parameters. For example, New With {.prc = 0, .x = 1} with "(pn.price0 < @prc)" adds
            ' prc only. A name that an earlier call already added throws, as Dictionary.Add does.
            Dim aprs As PropertyInfo() = parameters.GetType.GetProperties()
            For Each pinf As PropertyInfo In aprs
                If clause.ToLower.Contains("@" & pinf.Name.ToLower) Then
                    _query_parameters.Add(pinf.Name, pinf.GetValue(parameters, Nothing))
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' The caller fills the returned clause after it has been added; its SQL and parameters are
    ''' read only when the query is built.
    ''' </summary>
    Public Function AddComplexWhere() As complex_where_clause
        Dim ret As New complex_where_clause
        _where_complex.Add(ret)
        Return ret
    End Function


    ''' <summary>
    ''' Parameter names join the column, with dots turned into underscores, to the count of existing
    ''' conditions; for example, a condition on "pn.price" added when two conditions already exist
    ''' gets pn_price2. The returned clause can be given or_values to widen it into an OR group.
    ''' </summary>
    Public Function AddWhere(ByVal whr As String, ByVal op As String, ByVal v As Object) As where_clause
        Dim w As New where_clause
        w.column = whr
        w.parameter_name = whr.Replace(".", "_") & _where_parts.Count.ToString
        w.parameter_value = v
        w.sqloperator = op
        _where_parts.Add(w)
        Return w
    End Function

    ''' <summary>
    ''' Same as the three-argument overload, with the operator fixed to "=".
    ''' </summary>
    Public Function AddWhere(ByVal whr As String, ByVal v As Object) As where_clause
        Dim w As New where_clause
        w.column = whr
        w.parameter_name = whr.Replace(".", "_") & _where_parts.Count.ToString
        w.parameter_value = v
        w.sqloperator = "="
        _where_parts.Add(w)
        Return w
    End Function
    ''' <summary>
    ''' Returns the value of the first simple condition whose column text matches exactly, or
    ''' Nothing when none matches. Case-insensitive conditions store their column as "lower(col)",
    ''' so that form must be passed.
    ''' </summary>
    Public Function GetWhere(ByVal whr As String)
        Dim c As where_clause
        For Each c In _where_parts
            If c.column = whr Then Return c.parameter_value
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' The caller supplies the marker name, so it must differ from every other marker in this
    ''' query, including the names the other Add methods generate.
    ''' </summary>
    Public Function AddWhereCustom(ByVal colm As String, ByVal parname As String, ByVal sqlop As String, ByVal parvalue As Object) As where_clause
        Dim w As New where_clause
        w.column = colm
        w.parameter_name = parname
        w.parameter_value = parvalue
        w.sqloperator = sqlop
        _where_parts.Add(w)
        Return w
    End Function
    ''' <summary>
    ''' The marker name is Utils.MD5string of the column text plus the condition count, which keeps
    ''' two conditions on one column apart.
    ''' </summary>
    Public Function AddWhereDate(ByVal col As String, ByVal op As String, ByVal v As Date) As where_clause Implements IMelreDorQuery.AddWhereDate
        Dim w As New where_clause
        w.column = col
        w.parameter_name = Utils.MD5string(col & _where_parts.Count.ToString)
        w.parameter_value = v
        w.sqloperator = op
        _where_parts.Add(w)
        Return w
    End Function
    ''' <summary>
    ''' Both bounds are inclusive and compare the column itself, including any time part it holds.
    ''' </summary>
    Public Sub AddWhereBetweenDates(ByVal col As String, ByVal dF As Date, ByVal dT As Date)
        AddWhereDate(col, ">=", dF)
        AddWhereDate(col, "<=", dT)
    End Sub
    ''' <summary>
    ''' Builds the same two conditions as the Date overload of AddWhereBetweenDates, written out in
    ''' full here.
    ''' </summary>
    Public Sub AddWhereBetweenDateTimes(ByVal col As String, ByVal dF As Date, ByVal dT As Date)
        Dim w1 As New where_clause
        w1.column = col
        w1.parameter_name = Utils.MD5string(col & _where_parts.Count.ToString)
        w1.parameter_value = dF
        w1.sqloperator = ">="
        _where_parts.Add(w1)
        Dim w2 As New where_clause
        w2.column = col
        w2.parameter_name = Utils.MD5string(col & _where_parts.Count.ToString)
        w2.parameter_value = dT
        w2.sqloperator = "<="
        _where_parts.Add(w2)
    End Sub

    ''' <summary>
    ''' A missing bound adds no condition, so that side stays open. Both bounds compare cast(col as
    ''' date), so time parts are dropped; passing only dF adds a single &gt;= condition.
    ''' </summary>
    Public Sub AddWhereBetweenDates(ByVal col As String, ByVal dF As Date?, ByVal dT As Date?)
        If dF.HasValue Then
            Dim wF As New where_clause
            wF.column = String.Format("cast({0} as date)", col)
            wF.parameter_name = Utils.MD5string(col & _where_parts.Count.ToString)
            wF.parameter_value = dF
            wF.sqloperator = ">="
            _where_parts.Add(wF)
        End If
        If dT.HasValue Then
            Dim wT As New where_clause
            wT.column = String.Format("cast({0} as date)", col)
            wT.parameter_name = Utils.MD5string(col & _where_parts.Count.ToString)
            wT.parameter_value = dT
            wT.sqloperator = "<="
            _where_parts.Add(wT)
        End If
    End Sub

    ''' <summary>
    ''' Matches one calendar year via extract; the marker name uses the plain column, not the
    ''' expression.
    ''' </summary>
    Public Sub AddWhereDateYear(ByVal col As String, ByVal lYear As Long)
        Dim w As New where_clause
        w.column = String.Format("extract(year from cast({0} as date) )", col)
        w.parameter_name = col.Replace(".", "_") & _where_parts.Count.ToString
        w.parameter_value = lYear
        w.sqloperator = "="
        _where_parts.Add(w)
    End Sub
    Public Sub AddWhereDateMonth(ByVal col As String, ByVal iMonth As Integer)
        Dim w As New where_clause
        w.column = String.Format("extract(month from cast({0} as date) )", col)
        w.parameter_name = col.Replace(".", "_") & _where_parts.Count.ToString
        w.parameter_value = iMonth
        w.sqloperator = "="
        _where_parts.Add(w)
    End Sub

    Public Sub addWhereStringInsensitive(ByVal whr As String, ByVal v As String)
        Dim w As New where_clause
        w.column = String.Format("lower({0})", whr)
        w.parameter_name = whr.Replace(".", "_") & _where_parts.Count.ToString
        w.parameter_value = v
        w.parameter_value_format = "lower({1})"
        _where_parts.Add(w)
    End Sub
    Public Sub addWhereStringInsensitive(ByVal whr As String, ByVal op As String, ByVal v As String)
        Dim w As New where_clause
        w.column = String.Format("lower({0})", whr)
        w.parameter_name = whr.Replace(".", "_") & _where_parts.Count.ToString
        w.parameter_value = v
        w.sqloperator = op
        w.parameter_value_format = "lower({1})"
        _where_parts.Add(w)
    End Sub
    ''' <summary>
    ''' The caller supplies any % wildcards in v.
    ''' </summary>
    Public Sub addWhereStringLikeInsensitive(ByVal whr As String, ByVal v As String)
        Dim w As New where_clause
        w.column = String.Format("lower({0})", whr)
        w.parameter_name = whr.Replace(".", "_") & _where_parts.Count.ToString
        w.parameter_value = v
        w.sqloperator = "LIKE"
        w.parameter_value_format = "lower({1})"
        _where_parts.Add(w)
    End Sub

    ''' <summary>
    ''' Each non-blank word left after Utils.Normalize becomes its own case-insensitive LIKE
    ''' condition. The conditions are ANDed, so every word must appear somewhere in the column, in
    ''' any order; "red car" adds LIKE %red% and LIKE %car%. A null or empty value adds nothing.
    ''' </summary>
    Public Sub addWhereStringSmartFilter(ByVal colname As String, ByVal value As String)

        If String.IsNullOrEmpty(value) Then Return

        value = Utils.Normalize(value)
        Dim words() As String = value.Split(" ".ToCharArray)
        Dim itr As Integer
        For itr = 0 To words.Length - 1
            ' Splitting on single spaces leaves empty entries for runs of spaces; they are skipped
            ' here and again in the loop below.
            If String.IsNullOrWhiteSpace(words(itr)) Then Continue For
            words(itr) = String.Format("%{0}%", words(itr))
        Next
        Dim w As String
        For Each w In words
            If Not String.IsNullOrWhiteSpace(w) Then addWhereStringLikeInsensitive(colname, w)
        Next

    End Sub

    ''' <summary>
    ''' GetWhere writes the values into the text, so the statement runs without command parameters.
    ''' Only the key column of T's table is selected, and the filter is applied to that table
    ''' directly.
    ''' </summary>
    Public Function asPKSubSelect() As String
        Dim obj As New T
        Return String.Format("SELECT {0} FROM {1} {2}", obj.__pkcolname, obj.__table, GetWhere())
    End Function

    Public Function asPKList() As List(Of Integer)
        ' Nothing is passed as parameters because the values are already inlined.
        Return _ddx.getSQLScalarValuesInteger(asPKSubSelect, Nothing)
    End Function

    ''' <summary>
    ''' Switches the query into advanced mode for good, builds the unwrapped, inlined SQL with its
    ''' ORDER BY and ROWS, and selects one column from it for use inside another statement.
    ''' </summary>
    Public Function asSubSelect(ByVal colname As String) As String
        _advanced_mode = True
        Dim sql As String = buildSQLcomplete()
        sql = String.Format("SELECT {0} FROM ({1})", colname, sql)
        Return sql
    End Function

    Public Function GetWhere() As String

        Dim sql As String = _addWhereToSQL("")
        For Each item As where_clause In _where_parts

            Dim itr As Integer
            For Each v In item.or_values
                itr = item.or_values.IndexOf(v)
                If v Is Nothing Then
                Else
                    sql = sql.Replace("@" & item.parameter_name & itr.ToString, _inlineValue(v))
                End If
            Next

            ' Booleans go through Utils.Bool2Int, strings through Utils.string2sqlstring and dates
            ' through Utils.date2dbdatestring; other values go in by their string form.
            If item.parameter_value IsNot Nothing AndAlso item.parameter_value.GetType = GetType(Boolean) Then
                sql = sql.Replace("@" & item.parameter_name, Utils.Bool2Int(item.parameter_value))
            ElseIf item.parameter_value IsNot Nothing AndAlso item.parameter_value.GetType = GetType(String) Then
                sql = sql.Replace("@" & item.parameter_name, Utils.string2sqlstring(item.parameter_value))
            ElseIf item.parameter_value IsNot Nothing AndAlso item.parameter_value.GetType = GetType(Date) Then
                sql = sql.Replace("@" & item.parameter_name, Utils.date2dbdatestring(item.parameter_value))
            Else
                sql = sql.Replace("@" & item.parameter_name, item.parameter_value)
            End If

        Next
        Return sql
    End Function

    ''' <summary>
    ''' Only strings are converted to SQL literals here; other values pass through for the caller's
    ''' string conversion.
    ''' </summary>
    Private Function _inlineValue(ByVal v As Object) As Object
        If v IsNot Nothing AndAlso v.GetType Is GetType(String) Then
            Return Utils.string2sqlstring(v)
        End If
        Return v
    End Function

    Private Function _hasWhere() As Boolean
        If _where_parts.Count = 0 AndAlso _custom_where.Count = 0 AndAlso _where_complex.Count = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    Private Function _addWhereToSQL(ByVal sql As String) As String

        If Not _hasWhere() Then Return sql

        Dim clauses As New List(Of String)
        Dim oclause As String
        Dim cclause As String
        Dim or_clauses As New List(Of String)

        For Each item As where_clause In _where_parts

            ' A null value is written as the literal Null, not as a parameter, and "=" becomes
            ' "is" for that value only; the stored operator and the or_values keep "=".
            oclause = "{0} " & item.sqloperator & " " & item.parameter_value_format
            If item.parameter_value Is Nothing Then
                cclause = String.Format("{0} " & If(item.sqloperator = "=", "is", item.sqloperator) & " " & item.parameter_value_format, item.column, "Null")
            Else
                cclause = String.Format(oclause, item.column, "@" & item.parameter_name)
            End If

            or_clauses.Clear()
            or_clauses.Add(cclause)
            Dim itr As Integer
            ' The marker suffix comes from IndexOf, matching the name that _addWhereParameters and
            ' GetWhere compute for the same value. A null or-value becomes "col is null" whatever
            ' the operator.
            For Each v In item.or_values
                itr = item.or_values.IndexOf(v)
                If v Is Nothing Then
                    cclause = String.Format("{0} is null", item.column)
                Else
                    cclause = String.Format(oclause, item.column, "@" & item.parameter_name & itr.ToString)
                End If
                or_clauses.Add(cclause)
            Next

            clauses.Add("( " & String.Join(" OR ", or_clauses.ToArray) & " )")

        Next

        If _custom_where.Count > 0 Then
            For Each scl In _custom_where
                clauses.Add(String.Format("({0})", scl))
            Next
        End If

        For Each w As complex_where_clause In _where_complex
            clauses.Add(w.SQL)
        Next

        sql &= " WHERE " & String.Join(" AND ", clauses.ToArray)
        Return sql

    End Function
    ''' <summary>
    ''' Adds values under the same names _addWhereToSQL wrote: each main value, each non-null
    ''' or-value with its index suffix, then the complex clause parameters and finally the
    ''' AddCustomWhere values. Null or-values get no parameter, since their SQL has no marker.
    ''' </summary>
    Private Sub _addWhereParameters(ByVal cmd As FbCommand)
        For Each item As where_clause In _where_parts
            cmd.Parameters.Add(item.parameter_name, item.parameter_value)
            Dim itr As Integer
            For Each v In item.or_values
                itr = item.or_values.IndexOf(v)
                If v Is Nothing Then
                Else
                    cmd.Parameters.Add(item.parameter_name & itr.ToString, v)
                End If
            Next
        Next
        For Each w As complex_where_clause In _where_complex
            w._AddParameters(cmd)
        Next
        _addQueryParameters(cmd)
    End Sub

    Private Sub _addQueryParameters(ByVal cmd As FbCommand)
        For Each s In _query_parameters.Keys
            cmd.Parameters.Add(s, _query_parameters(s))
        Next
    End Sub

    Public Delegate Sub buildSQLafterEventHandler(ByRef sql As String)
    Public Event buildSQLafter As buildSQLafterEventHandler

    ''' <summary>
    ''' Outside advanced mode, the base select is wrapped as a derived table, so filters and sorting
    ''' work on its output columns.
    ''' </summary>
    Public Function buildSQL() As String

        Dim sql As String = _select_sql
        Dim rw As String = ""

        If Not _advanced_mode Then

            ' Without filters, the ROWS range goes inside the wrapped select; with filters, it
            ' must follow the outer WHERE and ORDER BY, which is handled further down. For
            ' example, _start 21 and _rows 10 give " rows 21 to 30".
            If Not _hasWhere() AndAlso _rows.HasValue And _start.HasValue Then
                rw = String.Format(" rows {0} to {1}", _start, _start + _rows - 1)
            End If


            ' The inner ORDER BY sits next to the inner ROWS, so unfiltered pages follow that
            ' order. The wrap goes on a new line, as the given SQL may end in a -- comment line.
            If _order_by_inside.Count > 0 Then
                sql = String.Format("SELECT * FROM ({0}" & vbLf & " ORDER BY {1} {2})", sql, String.Join(",", _order_by_inside.ToArray), rw)
            Else
                sql = String.Format("SELECT * FROM ({0}" & vbLf & " {1}) as body", sql, rw)
            End If

        End If

        sql = _addWhereToSQL(sql)

        ' In advanced mode nothing is wrapped, so the inner sort terms serve as the outer ORDER BY
        ' when there are no outer terms.
        If _advanced_mode And _order_by_parts.Count = 0 AndAlso _order_by_inside.Count > 0 Then
            sql &= " ORDER BY " & String.Join(",", _order_by_inside.ToArray)
        End If

        If _order_by_parts.Count > 0 Then
            sql &= " ORDER BY " & String.Join(",", _order_by_parts.ToArray)
        End If

        ' Reached for filtered or advanced queries, where no range was placed inside.
        If _advanced_mode Or _hasWhere() Then
            If _rows.HasValue And _start.HasValue Then
                rw = String.Format(" rows {0} to {1}", _start, _start + _rows - 1)
                sql &= rw
            End If
        End If


        ' Handlers receive sql ByRef and may rewrite the final text before it is returned.
        RaiseEvent buildSQLafter(sql)
        Return sql

    End Function

    ''' <summary>
    ''' Produces the same text as buildSQL but with the simple condition values inlined, for callers
    ''' that cannot bind parameters. Or-value markers are replaced first, for the same prefix reason
    ''' as in GetWhere.
    ''' </summary>
    Public Function buildSQLcomplete() As String

        Dim sql As String = buildSQL()
        For Each item As where_clause In _where_parts
            Dim itr As Integer
            For Each v In item.or_values
                itr = item.or_values.IndexOf(v)
                If v Is Nothing Then
                Else
                    sql = sql.Replace("@" & item.parameter_name & itr.ToString, _inlineValue(v))
                End If
            Next

            If item.parameter_value IsNot Nothing AndAlso item.parameter_value.GetType Is GetType(Boolean) Then
                Dim B As Boolean = If(item.parameter_value Is Nothing, False, CBool(item.parameter_value))
                sql = sql.Replace("@" & item.parameter_name, Utils.Bool2Int(B))
            ElseIf item.parameter_value IsNot Nothing AndAlso item.parameter_value.GetType Is GetType(Date) Then
                sql = sql.Replace("@" & item.parameter_name, Utils.date2dbdatestring(item.parameter_value))
            Else
                sql = sql.Replace("@" & item.parameter_name, _inlineValue(item.parameter_value))
            End If
        Next
        Return sql

    End Function

    ''' <summary>
    ''' Stores the range on the query, so it also applies to later builds, then builds the command.
    ''' </summary>
    Public Function getCommand(ByVal rows As Nullable(Of Integer), ByVal start As Nullable(Of Integer)) As FirebirdSql.Data.FirebirdClient.FbCommand
        If start.HasValue AndAlso start < 1 Then start = 1
        _rows = rows
        _start = start
        Return getCommand()
    End Function

    ''' <summary>
    ''' The last built SQL is kept in _query_sql.
    ''' </summary>
    Public Function getCommand() As FirebirdSql.Data.FirebirdClient.FbCommand
        Dim sql As String = buildSQL()
        _query_sql = sql
        Dim cmd As FbCommand = _ddx.SQLCommand(sql)
        _addWhereParameters(cmd)
        Return cmd
    End Function

    ''' <summary>
    ''' Runs the parameterized command through the context into List.
    ''' </summary>
    Public Sub Run()


        Dim cmd As FbCommand = getCommand()

        Try
            ' The progress handler is attached only for this call and removed in Finally, so
            ' handlers do not pile up across runs.
            AddHandler _ddx.ListRetrieve, AddressOf ListRetrieveHandler
            _ddx.List(Of T)(cmd, List, _readonly_fast_mode)
        Finally
            RemoveHandler _ddx.ListRetrieve, AddressOf ListRetrieveHandler
        End Try

    End Sub

    ''' <summary>
    ''' Sends the inlined SQL to the backend service, since that path takes no command parameters,
    ''' and refills List with the result.
    ''' </summary>
    Public Sub RunQueryGateway()

        Dim sql As String = buildSQLcomplete()
        ListFromServer(Of T)(sql, Nothing, List, True)

    End Sub
    ''' <summary>
    ''' Clears mylist only after the remote query has returned, then adds each result and returns
    ''' the same list instance.
    ''' </summary>
    Private Function ListFromServer(Of T2 As {DDbase, New})(ByVal sql As String,
                                                            ByVal parameters As Object,
                                                            ByVal mylist As MelreDorBindingList(Of T2),
                                                            ByVal LightweightQueryMode As Boolean) As MelreDorBindingList(Of T2)

        Dim itm As T2
        Dim psv As Dictionary(Of String, Object) = Nothing
        Dim reslist As New List(Of T2)
        Dim restream As New List(Of Dictionary(Of String, Object))

        Dim tm As QueryTimer = QueryTimer.Start
        Dim qr As BackendServiceClient.query_response(Of T2) =
            BackendServiceClient.BackendClient.Query(Of T2)(
                _ddx.Application.ServerInfo, _ddx.Application.ServerDb.ID,
                sql,
                parameters)


        Dim retls As MelreDorBindingList(Of T2) = mylist
        retls.Clear()
        For Each itm In qr.result
            retls.Add(itm)
        Next

        Return retls

    End Function

    ''' <summary>
    ''' Rows are loaded into a separate list first, so List is cleared only after the query has
    ''' returned, and then refilled on the thread that called RunAsync. No progress events are
    ''' raised on this path.
    ''' </summary>
    Private Sub _RunBG()
        Dim sql As String = buildSQL()
        Dim cmd As FbCommand = _ddx.SQLCommand(sql)
        _addWhereParameters(cmd)

        Dim retls As MelreDorBindingList(Of T) = New MelreDorBindingList(Of T)
        retls = _ddx.List(Of T)(cmd)

        ' Send blocks the worker thread until the caller's context has run the refill.
        _runAsyncContext.Send(Sub(state As Object)
                                  List.Clear()
                                  For Each itm As T In retls
                                      List.Add(itm)
                                  Next
                              End Sub, Nothing)

    End Sub
    Private _runAsyncContext As Threading.SynchronizationContext
    ''' <summary>
    ''' The caller's context is read here, on the calling thread, before the worker starts. The
    ''' method returns at once, and List changes later.
    ''' </summary>
    Public Sub RunAsync(ByVal rows As Nullable(Of Integer), ByVal start As Nullable(Of Integer))
        If start.HasValue AndAlso start < 1 Then start = 1
        _rows = rows
        _start = start
        ' Without a current context, a plain SynchronizationContext refills List on the query's
        ' own thread.
        _runAsyncContext = If(Threading.SynchronizationContext.Current, New Threading.SynchronizationContext)
        Dim thss As New System.Threading.ThreadStart(AddressOf _RunBG)
        Dim thr As New System.Threading.Thread(thss)
        thr.Start()
    End Sub
    ''' <summary>
    ''' Applies the same range handling as getCommand(rows, start), then runs synchronously.
    ''' </summary>
    Public Sub Run(ByVal rows As Nullable(Of Integer), ByVal start As Nullable(Of Integer))
        If start.HasValue AndAlso start < 1 Then start = 1
        _rows = rows
        _start = start
        Run()
    End Sub

    Private _blist As New MelreDorBindingList(Of T)

    ''' <summary>
    ''' Replaces the list object instead of clearing it, so anything still bound to the old list
    ''' keeps its items.
    ''' </summary>
    Public Sub ListClear()
        _blist = New MelreDorBindingList(Of T)
    End Sub

    ''' <summary>
    ''' Setting a list makes Run, RunAsync and RunQueryGateway fill that instance.
    ''' </summary>
    Public Property List() As MelreDorBindingList(Of T)
        Get
            Return _blist
        End Get
        Set(ByVal value As MelreDorBindingList(Of T))
            _blist = value
        End Set
    End Property


End Class
