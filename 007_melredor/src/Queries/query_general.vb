' Holds the rows of a grouped general-ledger query and gives several row types a one-call way to
' run their query. project_docs_lookup2 stores one result row, filled from a data reader through a
' column-index map or from a dictionary, and written back out to a dictionary; its property
' setters raise PropertyHasChanged only when a value really differs. The SQL it returns sums
' credit minus debit for each document, project, module, account description, audit number, date
' and supplier. Each *_qry class sets _readonly_fast_mode after the base constructor and offers a
' shared All that builds, runs and returns the list.
Imports System.Runtime.Serialization
Imports melredor.Extensions.Validation
Imports ServiceStack.Text
Imports System.Text

Namespace Queries
''' <summary>
''' One row of an aggregated query with no table of its own, so the table, primary key and key
''' column members return Nothing or an empty string.
''' </summary>
Public Class project_docs_lookup2
  Inherits DDBaseGeneric(Of project_docs_lookup2)

  ''' <summary>
  ''' The loaders (_FromDictionary, _FromSQLReader) write these fields directly and bypass the
  ''' setters, so loading a row raises no PropertyHasChanged calls.
  ''' </summary>
  Private _gldate As Nullable(Of Date)
  Private _auditno As Nullable(Of Integer)
  Private _docrefno As Nullable(Of Integer)
  Private _projectno As Nullable(Of Integer)
  Private _amount As Decimal
  Private _modu As String
  Private _description As String
  Private _supplier_name As String

  <IgnoreDataMember>
  Public ReadOnly Property __qhash As String
    Get
      Return "a07ff9e15453ec1090b5e755f85d6bda9784e1e3"
    End Get
  End Property

  <IgnoreDataMember>
  Public Overrides ReadOnly Property __table As String
    Get
      Return Nothing
    End Get
  End Property

  ''' <summary>
  ''' The setter drops whatever is assigned, so the key always reads back as Nothing.
  ''' </summary>
  <IgnoreDataMember>
  Public Overrides Property __primarykey As Object
    Get
      Return Nothing
    End Get
    Set(ByVal value As Object)
    End Set
  End Property

  <IgnoreDataMember>
  Public Overrides ReadOnly Property __pkcolname As String
    Get
      Return ""
    End Get
  End Property

  <DataMember>
  Public Overridable Property gldate As Nullable(Of Date)
    Get
      Return _gldate
    End Get
    Set(ByVal value As Nullable(Of Date))
      ' Nullable change test: both empty means no change; an empty value over a set field is a
      ' change; otherwise Equals decides, so field Nothing with value 5 counts as changed, and
      ' field 5 with value 5 does not.
      Dim changed As Boolean = False
      If Not value.HasValue Then
        If _gldate.HasValue Then
          changed = True
        End If
      ElseIf Not value.Equals(_gldate) Then
        changed = True
      End If
      If changed Then
        _gldate = value
        PropertyHasChanged("gldate")
      End If
    End Set
  End Property

  <DataMember>
  Public Overridable Property auditno As Nullable(Of Integer)
    Get
      Return _auditno
    End Get
    Set(ByVal value As Nullable(Of Integer))
      Dim changed As Boolean = False
      If Not value.HasValue Then
        If _auditno.HasValue Then
          changed = True
        End If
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
  Public Overridable Property docrefno As Nullable(Of Integer)
    Get
      Return _docrefno
    End Get
    Set(ByVal value As Nullable(Of Integer))
      Dim changed As Boolean = False
      If Not value.HasValue Then
        If _docrefno.HasValue Then
          changed = True
        End If
      ElseIf Not value.Equals(_docrefno) Then
        changed = True
      End If
      If changed Then
        _docrefno = value
        PropertyHasChanged("docrefno")
      End If
    End Set
  End Property

  <DataMember>
  Public Overridable Property projectno As Nullable(Of Integer)
    Get
      Return _projectno
    End Get
    Set(ByVal value As Nullable(Of Integer))
      Dim changed As Boolean = False
      If Not value.HasValue Then
        If _projectno.HasValue Then
          changed = True
        End If
      ElseIf Not value.Equals(_projectno) Then
        changed = True
      End If
      If changed Then
        _projectno = value
        PropertyHasChanged("projectno")
      End If
    End Set
  End Property

  <DataMember>
  Public Overridable Property amount As Decimal
    Get
      Return _amount
    End Get
    Set(ByVal value As Decimal)
      Dim changed As Boolean = False
      ' Decimal equality ignores scale, so assigning 1.00 over 1.0 raises no notification.
      If _amount <> value Then
        changed = True
      End If
      If changed Then
        _amount = value
        PropertyHasChanged("amount")
      End If
    End Set
  End Property

  <DataMember>
  Public Overridable Property modu As String
    Get
      Return _modu
    End Get
    Set(ByVal value As String)
      Dim changed As Boolean = False
      ' String.Equals compares ordinally and case-sensitively, so "abc" over "ABC" notifies, and
      ' an empty string over Nothing also counts as a change.
      If value Is Nothing Then
        If _modu IsNot Nothing Then
          changed = True
        End If
      ElseIf Not value.Equals(_modu) Then
        changed = True
      End If
      If changed Then
        _modu = value
        PropertyHasChanged("modu")
      End If
    End Set
  End Property

  <DataMember>
  Public Overridable Property description As String
    Get
      Return _description
    End Get
    Set(ByVal value As String)
      Dim changed As Boolean = False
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
  Public Overridable Property supplier_name As String
    Get
      Return _supplier_name
    End Get
    Set(ByVal value As String)
      Dim changed As Boolean = False
      If value Is Nothing Then
        If _supplier_name IsNot Nothing Then
          changed = True
        End If
      ElseIf Not value.Equals(_supplier_name) Then
        changed = True
      End If
      If changed Then
        _supplier_name = value
        PropertyHasChanged("supplier_name")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Lists the same eight field names and their .NET types that the loaders and _ToDictionary use;
  ''' the capacity of 8 matches the entry count, so keep both in step when adding a column.
  ''' </summary>
  Private Shared Function _Fields() As Dictionary(Of String, Type)
    Dim dict As New Dictionary(Of String, Type)(8)
    dict("gldate") = GetType(Nullable(Of Date))
    dict("auditno") = GetType(Nullable(Of Integer))
    dict("docrefno") = GetType(Nullable(Of Integer))
    dict("projectno") = GetType(Nullable(Of Integer))
    dict("amount") = GetType(Decimal)
    dict("modu") = GetType(String)
    dict("description") = GetType(String)
    dict("supplier_name") = GetType(String)
    Return dict
  End Function

  ''' <summary>
  ''' Keys missing from dict leave their field unchanged, so a partial dictionary updates only the
  ''' fields it names; DBNull.Value clears a field, and any other value is converted with CType.
  ''' </summary>
  Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
    Dim obj As Object = Nothing
    If dict.TryGetValue("gldate", obj) Then
    If (obj Is DBNull.Value) Then
        _gldate = Nothing
    Else
      _gldate = CType(obj, Nullable(Of Date))
    End If

    End If
    If dict.TryGetValue("auditno", obj) Then
    If (obj Is DBNull.Value) Then
        _auditno = Nothing
    Else
      _auditno = CType(obj, Nullable(Of Integer))
    End If

    End If
    If dict.TryGetValue("docrefno", obj) Then
    If (obj Is DBNull.Value) Then
        _docrefno = Nothing
    Else
      _docrefno = CType(obj, Nullable(Of Integer))
    End If

    End If
    If dict.TryGetValue("projectno", obj) Then
    If (obj Is DBNull.Value) Then
        _projectno = Nothing
    Else
      _projectno = CType(obj, Nullable(Of Integer))
    End If

    End If
    If dict.TryGetValue("amount", obj) Then
    If (obj Is DBNull.Value) Then
        ' Assigning Nothing to a Decimal gives 0, so a DBNull amount reads back as 0 rather than
        ' as empty.
        _amount = Nothing
    Else
      _amount = CType(obj, Decimal)
    End If

    End If
    If dict.TryGetValue("modu", obj) Then
    If (obj Is DBNull.Value) Then
        _modu = Nothing
    Else
      _modu = CType(obj, String)
    End If

    End If
    If dict.TryGetValue("description", obj) Then
    If (obj Is DBNull.Value) Then
        _description = Nothing
    Else
      _description = CType(obj, String)
    End If

    End If
    If dict.TryGetValue("supplier_name", obj) Then
    If (obj Is DBNull.Value) Then
        _supplier_name = Nothing
    Else
      _supplier_name = CType(obj, String)
    End If

    End If
  End Sub

  ''' <summary>
  ''' Every one of the eight keys is always written; empty nullables and Nothing strings go in as
  ''' Nothing, not DBNull, which _FromDictionary converts back to empty, so a round trip keeps the
  ''' row the same.
  ''' </summary>
  Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
    Dim dict As Dictionary(Of String, Object) = New Dictionary(Of String, Object)(8)
    dict("gldate") = _gldate
    dict("auditno") = _auditno
    dict("docrefno") = _docrefno
    dict("projectno") = _projectno
    dict("amount") = _amount
    dict("modu") = _modu
    dict("description") = _description
    dict("supplier_name") = _supplier_name

    Return dict
  End Function

  ''' <summary>
  ''' colidx maps a column name to its reader ordinal and is looked up with these exact keys, which
  ''' match the SQL aliases; an absent name leaves the field unchanged. The typed getters expect the
  ''' column types to match: a date for gldate, 32-bit integers for the numbers, decimal for amount
  ''' and strings for the text columns.
  ''' </summary>
  Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
    Dim i As Integer = 0
    If colidx.TryGetValue("gldate", i) Then
    If (reader.IsDBNull(i)) Then
        _gldate = Nothing
    Else
      _gldate = reader.GetDateTime(i)
    End If

    End If
    If colidx.TryGetValue("auditno", i) Then
    If (reader.IsDBNull(i)) Then
        _auditno = Nothing
    Else
      _auditno = reader.GetInt32(i)
    End If

    End If
    If colidx.TryGetValue("docrefno", i) Then
    If (reader.IsDBNull(i)) Then
        _docrefno = Nothing
    Else
      _docrefno = reader.GetInt32(i)
    End If

    End If
    If colidx.TryGetValue("projectno", i) Then
    If (reader.IsDBNull(i)) Then
        _projectno = Nothing
    Else
      _projectno = reader.GetInt32(i)
    End If

    End If
    If colidx.TryGetValue("amount", i) Then
    If (reader.IsDBNull(i)) Then
        ' As in _FromDictionary, a null amount becomes 0 because the field is a plain Decimal.
        _amount = Nothing
    Else
      _amount = reader.GetDecimal(i)
    End If

    End If
    If colidx.TryGetValue("modu", i) Then
    If (reader.IsDBNull(i)) Then
        _modu = Nothing
    Else
      _modu = reader.GetString(i)
    End If

    End If
    If colidx.TryGetValue("description", i) Then
    If (reader.IsDBNull(i)) Then
        _description = Nothing
    Else
      _description = reader.GetString(i)
    End If

    End If
    If colidx.TryGetValue("supplier_name", i) Then
    If (reader.IsDBNull(i)) Then
        _supplier_name = Nothing
    Else
      _supplier_name = reader.GetString(i)
    End If

    End If
  End Sub

#Region "Refresh SQLs"

  ''' <summary>
  ''' The XML literal's Value yields the CDATA text unchanged. Rows are grouped, so amount is credit
  ''' minus debit summed per group: credit 100 and debit 30 give 70. A ledger line joins to a
  ''' goods-receiving or return-to-supplier record by audit number, and coalesce takes the
  ''' goods-receiving supplier's trading name first. The filter on GLACCTYPE.ACCOUNTINGTYPE drops
  ''' rows with no matching account type, so those two joins behave as inner joins. Aliases amount,
  ''' modu and supplier_name match the loader keys.
  ''' </summary>
  <IgnoreDataMember>
  Public Overrides ReadOnly Property __SQL_Select_All As String
    Get
      Return <sql><![CDATA[select gldate,GLDETAIL.auditno,DOCREFNO,GLDETAIL.PROJECTNO,sum(credit-debit) as amount,MODULE as modu,GLACCOUNT.DESCRIPTION,
coalesce(grn_supplier.NAMETRADING,rts_supplier.NAMETRADING) as supplier_name 
from GLDETAIL 
left join GLACCOUNT on (GLDETAIL.ACCOUNTNO = GLACCOUNT.ACCOUNTNO)
left join GLACCTYPE on (GLACCOUNT.ACCTYPE = GLACCTYPE.ACCTYPE)
  left outer join ST_GOODS_RECEIVING on ST_GOODS_RECEIVING.AUDITNO = GLDETAIL.AUDITNO                
  left outer join ST_RETURN_TO_SUPPLIER on ST_RETURN_TO_SUPPLIER.AUDITNO = GLDETAIL.AUDITNO
  left outer join CRMASTER as grn_supplier on grn_supplier.CREDITORNO = ST_GOODS_RECEIVING.SUPPLIERNO
  left outer join CRMASTER as rts_supplier on rts_supplier.CREDITORNO = ST_RETURN_TO_SUPPLIER.SUPPLIERNO

where GLDETAIL.projectno is not null and GLACCTYPE.ACCOUNTINGTYPE in ('X','I') 
group by DOCREFNO,GLDETAIL.PROJECTNO,MODULE,GLACCOUNT.DESCRIPTION,GLDETAIL.auditno,gldate,coalesce(grn_supplier.NAMETRADING,rts_supplier.NAMETRADING)
order by GLDETAIL.projectno,GLDETAIL.auditno]]></sql>.Value
    End Get
  End Property
  ''' <summary>
  ''' Wraps the full select text as a derived table, so it counts grouped rows rather than ledger
  ''' lines, and any edit to __SQL_Select_All has to be copied here.
  ''' </summary>
  <IgnoreDataMember>
  Public Overrides ReadOnly Property __SQL_Count_All As String
    Get
      Return <sql><![CDATA[SELECT count(*) FROM (select gldate,GLDETAIL.auditno,DOCREFNO,GLDETAIL.PROJECTNO,sum(credit-debit) as amount,MODULE as modu,GLACCOUNT.DESCRIPTION,
coalesce(grn_supplier.NAMETRADING,rts_supplier.NAMETRADING) as supplier_name 
from GLDETAIL 
left join GLACCOUNT on (GLDETAIL.ACCOUNTNO = GLACCOUNT.ACCOUNTNO)
left join GLACCTYPE on (GLACCOUNT.ACCTYPE = GLACCTYPE.ACCTYPE)
  left outer join ST_GOODS_RECEIVING on ST_GOODS_RECEIVING.AUDITNO = GLDETAIL.AUDITNO                
  left outer join ST_RETURN_TO_SUPPLIER on ST_RETURN_TO_SUPPLIER.AUDITNO = GLDETAIL.AUDITNO
  left outer join CRMASTER as grn_supplier on grn_supplier.CREDITORNO = ST_GOODS_RECEIVING.SUPPLIERNO
  left outer join CRMASTER as rts_supplier on rts_supplier.CREDITORNO = ST_RETURN_TO_SUPPLIER.SUPPLIERNO

where GLDETAIL.projectno is not null and GLACCTYPE.ACCOUNTINGTYPE in ('X','I') 
group by DOCREFNO,GLDETAIL.PROJECTNO,MODULE,GLACCOUNT.DESCRIPTION,GLDETAIL.auditno,gldate,coalesce(grn_supplier.NAMETRADING,rts_supplier.NAMETRADING)
order by GLDETAIL.projectno,GLDETAIL.auditno)]]></sql>.Value
    End Get
  End Property
#End Region


End Class

''' <summary>
''' Query wrapper for quote_detail_lookup rows; its constructor and All follow the same pattern as
''' the other *_qry classes below.
''' </summary>
Public Class quote_detail_lookup_qry
  Inherits MelreDorQuery(Of quote_detail_lookup)

  Public Sub New(ByVal ddx As MelreDorContext)
    MyBase.New(ddx)
    ' Assigned after MyBase.New, so it replaces any value the base constructor set.
    _readonly_fast_mode = True
  End Sub


  ''' <summary>
  ''' Each call builds a new query on the given context and runs it, so results are fetched again on
  ''' every call; List is read only after Run has filled it.
  ''' </summary>
  Public Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of quote_detail_lookup)
    Dim q As New quote_detail_lookup_qry(ddx)
    q.Run()
    Return q.List
  End Function


End Class


''' <summary>
''' Same constructor and All pattern, for quote_lookup rows.
''' </summary>
Public Class quote_lookup_qry
  Inherits MelreDorQuery(Of quote_lookup)

  Public Sub New(ByVal ddx As MelreDorContext)
    MyBase.New(ddx)
    _readonly_fast_mode = True
  End Sub


  Public Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of quote_lookup)
    Dim q As New quote_lookup_qry(ddx)
    q.Run()
    Return q.List
  End Function


End Class


''' <summary>
''' Same constructor and All pattern, for sales_order_alloc_stock rows.
''' </summary>
Public Class sales_order_alloc_stock_qry
  Inherits MelreDorQuery(Of sales_order_alloc_stock)

  Public Sub New(ByVal ddx As MelreDorContext)
    MyBase.New(ddx)
    _readonly_fast_mode = True
  End Sub


  Public Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of sales_order_alloc_stock)
    Dim q As New sales_order_alloc_stock_qry(ddx)
    q.Run()
    Return q.List
  End Function


End Class


''' <summary>
''' Same constructor and All pattern, for sales_order_detail_lookup rows.
''' </summary>
Public Class sales_order_detail_lookup_qry
  Inherits MelreDorQuery(Of sales_order_detail_lookup)

  Public Sub New(ByVal ddx As MelreDorContext)
    MyBase.New(ddx)
    _readonly_fast_mode = True
  End Sub


  Public Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of sales_order_detail_lookup)
    Dim q As New sales_order_detail_lookup_qry(ddx)
    q.Run()
    Return q.List
  End Function


End Class


''' <summary>
''' Same constructor and All pattern, for sales_order_lookup rows.
''' </summary>
Public Class sales_order_lookup_qry
  Inherits MelreDorQuery(Of sales_order_lookup)

  Public Sub New(ByVal ddx As MelreDorContext)
    MyBase.New(ddx)
    _readonly_fast_mode = True
  End Sub


  Public Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of sales_order_lookup)
    Dim q As New sales_order_lookup_qry(ddx)
    q.Run()
    Return q.List
  End Function


End Class


End Namespace
