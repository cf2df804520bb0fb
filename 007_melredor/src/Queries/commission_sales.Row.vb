' Holds one row of a commission report that lists invoice lines per sales rep, with no table or
' key of its own. Rows are filled from a data reader through _FromSQLReader, which uses a map from
' column name to ordinal, or from a name-to-value dictionary through _FromDictionary. Both write
' the backing fields directly, so no change notification fires while loading. After loading, the
' public setters raise PropertyHasChanged only when the new value differs, and _ToDictionary reads
' the same nine fields back out under the same keys. The select and count texts share one query
' body, so the two must be edited together.
Imports System.Runtime.Serialization

Namespace Queries
''' <summary>
''' Supplies the column mapping and SQL text that DDBaseGeneric works with for this report row.
''' </summary>
Public Class commission_sales
    Inherits DDBaseGeneric(Of commission_sales)

    ''' <summary>
    ''' The nullable number and date fields keep a database NULL as no value. The two Decimal totals
    ''' cannot do that, so a NULL total loads as 0.
    ''' </summary>
    Private _invoiceno As Integer?
    Private _invoicedate As DateTime?
    Private _empcode As String
    Private _is_split_sale As Integer?
    Private _total_split_excl As Decimal
    Private _total_excl As Decimal
    Private _description1 As String
    Private _stgroup As String
    Private _jobcardno As Integer?

    ''' <summary>
    ''' Fixed identifier string, kept out of serialization; it holds no row data.
    ''' </summary>
    <IgnoreDataMember>
    Public ReadOnly Property __qhash As String
        Get
            Return "36128a74f4ac0e4159db225d0c16028e0988cb17"
        End Get
    End Property

    ''' <summary>
    ''' No table backs this query row, so Nothing is returned here, and the key members below are
    ''' empty as well.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __table As String
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Reads always give Nothing and assignments are discarded, because a query row has no primary
    ''' key.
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
    Public Overridable Property invoiceno As Integer?
        Get
            Return _invoiceno
        End Get
        Set(value As Integer?)
            ' A change is marked when a value is cleared or replaced by a different one. Setting
            ' the same value, or Nothing over Nothing, raises nothing. Example: 1001 over 1001
            ' does nothing, while Nothing over 1001 fires once.
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _invoiceno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_invoiceno) Then
                changed = True
            End If
            If changed Then
                _invoiceno = value
                ' The field is updated before notifying, so handlers that read invoiceno see the
                ' new value.
                PropertyHasChanged("invoiceno")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property invoicedate As DateTime?
        Get
            Return _invoicedate
        End Get
        Set(value As DateTime?)
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _invoicedate.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_invoicedate) Then
                changed = True
            End If
            If changed Then
                _invoicedate = value
                PropertyHasChanged("invoicedate")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property empcode As String
        Get
            Return _empcode
        End Get
        Set(value As String)
            ' String.Equals compares ordinally and case-sensitively, so changing "ab12" to "AB12"
            ' counts as a change and notifies.
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _empcode IsNot Nothing Then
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

    <DataMember>
    Public Overridable Property is_split_sale As Integer?
        Get
            Return _is_split_sale
        End Get
        Set(value As Integer?)
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _is_split_sale.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_is_split_sale) Then
                changed = True
            End If
            If changed Then
                _is_split_sale = value
                PropertyHasChanged("is_split_sale")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property total_split_excl As Decimal
        Get
            Return _total_split_excl
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            ' Decimal <> compares numeric value and not scale, so setting 12.50 over 12.5 raises
            ' no change event.
            If _total_split_excl <> value Then
                changed = True
            End If
            If changed Then
                _total_split_excl = value
                PropertyHasChanged("total_split_excl")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property total_excl As Decimal
        Get
            Return _total_excl
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If _total_excl <> value Then
                changed = True
            End If
            If changed Then
                _total_excl = value
                PropertyHasChanged("total_excl")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property description1 As String
        Get
            Return _description1
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _description1 IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_description1) Then
                changed = True
            End If
            If changed Then
                _description1 = value
                PropertyHasChanged("description1")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property stgroup As String
        Get
            Return _stgroup
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _stgroup IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_stgroup) Then
                changed = True
            End If
            If changed Then
                _stgroup = value
                PropertyHasChanged("stgroup")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property jobcardno As Integer?
        Get
            Return _jobcardno
        End Get
        Set(value As Integer?)
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _jobcardno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_jobcardno) Then
                changed = True
            End If
            If changed Then
                _jobcardno = value
                PropertyHasChanged("jobcardno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Lists the nine column names with their CLR types, using exactly the keys that the dictionary
    ''' and reader methods use; the preset capacity of 9 matches that count.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim fields As New Dictionary(Of String, Type)(9)
        fields("invoiceno") = GetType(Integer?)
        fields("invoicedate") = GetType(DateTime?)
        fields("empcode") = GetType(String)
        fields("is_split_sale") = GetType(Integer?)
        fields("total_split_excl") = GetType(Decimal)
        fields("total_excl") = GetType(Decimal)
        fields("description1") = GetType(String)
        fields("stgroup") = GetType(String)
        fields("jobcardno") = GetType(Integer?)
        Return fields
    End Function

    ''' <summary>
    ''' Only keys present in dict are applied. Missing keys leave the current field untouched, so a
    ''' partial dictionary merges into the row. DBNull.Value clears a field, and values go straight
    ''' to the backing fields without change notification.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        Dim fieldValue As Object = Nothing
        If dict.TryGetValue("invoiceno", fieldValue) Then
            If fieldValue Is DBNull.Value Then
                _invoiceno = Nothing
            Else
                ' DirectCast needs the boxed value to already be an Integer, or Nothing. A Long or
                ' a string here throws InvalidCastException, unlike the CStr and CDec conversions
                ' used for the text and total fields.
                _invoiceno = DirectCast(fieldValue, Integer?)
            End If
        End If
        If dict.TryGetValue("invoicedate", fieldValue) Then
            If fieldValue Is DBNull.Value Then
                _invoicedate = Nothing
            Else
                _invoicedate = DirectCast(fieldValue, DateTime?)
            End If
        End If
        If dict.TryGetValue("empcode", fieldValue) Then
            If fieldValue Is DBNull.Value Then
                _empcode = Nothing
            Else
                _empcode = CStr(fieldValue)
            End If
        End If
        If dict.TryGetValue("is_split_sale", fieldValue) Then
            If fieldValue Is DBNull.Value Then
                _is_split_sale = Nothing
            Else
                _is_split_sale = DirectCast(fieldValue, Integer?)
            End If
        End If
        If dict.TryGetValue("total_split_excl", fieldValue) Then
            If fieldValue Is DBNull.Value Then
                ' Assigning Nothing to a Decimal stores 0, so a NULL total cannot be told apart
                ' from a real zero afterwards.
                _total_split_excl = Nothing
            Else
                _total_split_excl = CDec(fieldValue)
            End If
        End If
        If dict.TryGetValue("total_excl", fieldValue) Then
            If fieldValue Is DBNull.Value Then
                _total_excl = Nothing
            Else
                _total_excl = CDec(fieldValue)
            End If
        End If
        If dict.TryGetValue("description1", fieldValue) Then
            If fieldValue Is DBNull.Value Then
                _description1 = Nothing
            Else
                _description1 = CStr(fieldValue)
            End If
        End If
        If dict.TryGetValue("stgroup", fieldValue) Then
            If fieldValue Is DBNull.Value Then
                _stgroup = Nothing
            Else
                _stgroup = CStr(fieldValue)
            End If
        End If
        If dict.TryGetValue("jobcardno", fieldValue) Then
            If fieldValue Is DBNull.Value Then
                _jobcardno = Nothing
            Else
                _jobcardno = DirectCast(fieldValue, Integer?)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each field is boxed under its column name. Empty nullable fields come out as Nothing rather
    ''' than DBNull.Value, and the two totals always carry a number.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim result As New Dictionary(Of String, Object)(9)
        result("invoiceno") = _invoiceno
        result("invoicedate") = _invoicedate
        result("empcode") = _empcode
        result("is_split_sale") = _is_split_sale
        result("total_split_excl") = _total_split_excl
        result("total_excl") = _total_excl
        result("description1") = _description1
        result("stgroup") = _stgroup
        result("jobcardno") = _jobcardno
        Return result
    End Function

    ''' <summary>
    ''' colidx maps a column name to its ordinal in reader. Columns not in the map are skipped, so a
    ''' narrower result set leaves those fields as they were. Each present column is checked for
    ''' NULL before its typed getter reads it.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        Dim idx As Integer = 0
        If colidx.TryGetValue("invoiceno", idx) Then
            If reader.IsDBNull(idx) Then
                _invoiceno = Nothing
            Else
                ' GetInt32 expects this column to come back as a 32-bit integer; the same holds
                ' for is_split_sale and jobcardno below.
                _invoiceno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("invoicedate", idx) Then
            If reader.IsDBNull(idx) Then
                _invoicedate = Nothing
            Else
                _invoicedate = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("empcode", idx) Then
            If reader.IsDBNull(idx) Then
                _empcode = Nothing
            Else
                _empcode = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("is_split_sale", idx) Then
            If reader.IsDBNull(idx) Then
                _is_split_sale = Nothing
            Else
                _is_split_sale = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("total_split_excl", idx) Then
            If reader.IsDBNull(idx) Then
                _total_split_excl = Nothing
            Else
                ' Reads the total as the query returned it, which is already halved for split
                ' sales.
                _total_split_excl = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("total_excl", idx) Then
            If reader.IsDBNull(idx) Then
                _total_excl = Nothing
            Else
                _total_excl = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("description1", idx) Then
            If reader.IsDBNull(idx) Then
                _description1 = Nothing
            Else
                _description1 = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("stgroup", idx) Then
            If reader.IsDBNull(idx) Then
                _stgroup = Nothing
            Else
                _stgroup = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("jobcardno", idx) Then
            If reader.IsDBNull(idx) Then
                _jobcardno = Nothing
            Else
                _jobcardno = reader.GetInt32(idx)
            End If
        End If
    End Sub

    <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Select_All As String
        Get
            ' Joins each employee to every invoice where they are either the first or the second
            ' rep, then to its detail lines, stock item and stock group. This gives one row per
            ' rep per invoice line, and the where clause drops employees with no invoices. When
            ' rep2no is set, is_split_sale is 1 and total_split_excl is half the line total. For
            ' example, a 200.00 line shared by two reps yields two rows, each with
            ' total_split_excl 100.00 and total_excl 200.00. The highest invoice numbers come
            ' first.
            Return <sql><![CDATA[select INV_INVOICE.invoiceno,invoicedate,empcode,
iif(INV_INVOICE.rep2no is null,0,1) as is_split_sale,
iif(INV_INVOICE.rep2no is null,INV_INVOICE_DETAIL.LINETOTAL_EXC_MIN_TOTALDISC,INV_INVOICE_DETAIL.LINETOTAL_EXC_MIN_TOTALDISC/2) as total_split_excl,
INV_INVOICE_DETAIL.LINETOTAL_EXC_MIN_TOTALDISC as total_excl,
STMASTER.DESCRIPTION1,
STGROUPS.DISPLAY_TEXT as stgroup,
INV_INVOICE.JOBCARDNO

from employees
left join INV_INVOICE on (INV_INVOICE.REPNO = employees.EMPNO) or (INV_INVOICE.REP2NO = employees.EMPNO)
left join INV_INVOICE_DETAIL on (INV_INVOICE_DETAIL.INVOICENO = INV_INVOICE.INVOICENO)
left join STMASTER on (INV_INVOICE_DETAIL.STOCKNO = STMASTER.STOCKNO)
left join STGROUPS on (STMASTER.GROUPNO = STGROUPS.GROUPNO)
where INV_INVOICE.invoiceno is not null
order by INV_INVOICE.invoiceno desc]]></sql>.Value
        End Get
    End Property

    <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Count_All As String
        Get
            ' Counts the rows of the same query by wrapping its full text as a derived table. Any
            ' change to the select above must be repeated here, or the count and the row list will
            ' disagree.
            Return <sql><![CDATA[SELECT count(*) FROM (select INV_INVOICE.invoiceno,invoicedate,empcode,
iif(INV_INVOICE.rep2no is null,0,1) as is_split_sale,
iif(INV_INVOICE.rep2no is null,INV_INVOICE_DETAIL.LINETOTAL_EXC_MIN_TOTALDISC,INV_INVOICE_DETAIL.LINETOTAL_EXC_MIN_TOTALDISC/2) as total_split_excl,
INV_INVOICE_DETAIL.LINETOTAL_EXC_MIN_TOTALDISC as total_excl,
STMASTER.DESCRIPTION1,
STGROUPS.DISPLAY_TEXT as stgroup,
INV_INVOICE.JOBCARDNO

from employees
left join INV_INVOICE on (INV_INVOICE.REPNO = employees.EMPNO) or (INV_INVOICE.REP2NO = employees.EMPNO)
left join INV_INVOICE_DETAIL on (INV_INVOICE_DETAIL.INVOICENO = INV_INVOICE.INVOICENO)
left join STMASTER on (INV_INVOICE_DETAIL.STOCKNO = STMASTER.STOCKNO)
left join STGROUPS on (STMASTER.GROUPNO = STGROUPS.GROUPNO)
where INV_INVOICE.invoiceno is not null
order by INV_INVOICE.invoiceno desc)]]></sql>.Value
        End Get
    End Property
End Class
End Namespace
