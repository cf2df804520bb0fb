' Supplies customer-pipeline figures: one row per pipeline stage that is neither lost nor won,
' with the number of customers at that stage, in the stage's display order.
' dashboard_customer_pipeline is the row type; it is loaded from a data reader or a dictionary
' straight into its fields, and its setters call PropertyHasChanged only on real changes.
' dashboard_customer_pipeline_qry runs the row type's SQL through its MelreDorQuery base. The
' shared All function builds the query, runs it and returns the resulting list.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.Web.HttpUtility
Imports System.Runtime.Serialization

Namespace Queries

  ''' <summary>
  ''' Row type backed by an aggregate query rather than a table, so the table and key members report
  ''' none and rows are built from the SQL alone.
  ''' </summary>
  Public Class dashboard_customer_pipeline
    Inherits DDBaseGeneric(Of dashboard_customer_pipeline)

    ''' <summary>
    ''' _customercount receives the Count(*) aggregate; the other four fields come straight from
    ''' DBSALESPIPELINE columns.
    ''' </summary>
    Private _ordering As Integer?
    Private _description As String
    Private _display_text As String
    Private _customercount As Integer?
    Private _pipelineno As Integer?

    ''' <summary>
    ''' Constant string returned unchanged, excluded from data-contract serialization like the other
    ''' double-underscore members.
    ''' </summary>
    <IgnoreDataMember>
    Public ReadOnly Property __qhash As String
      Get
        Return "9bec9fb00dd338566291c03d46d543cc3164484d"
      End Get
    End Property

    <IgnoreDataMember>
    Public Overrides ReadOnly Property __table As String
      Get
        Return Nothing
      End Get
    End Property

    ''' <summary>
    ''' The setter ignores its argument, so the row never acquires a key.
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

    ''' <summary>
    ''' Same nullable change check as the other Integer? members: Nothing to Nothing or 3 to 3
    ''' raises nothing, while Nothing to 3 or 3 to 4 raises PropertyHasChanged("ordering").
    ''' </summary>
    <DataMember>
    Public Overridable Property ordering As Integer?
      Get
        Return _ordering
      End Get
      Set(value As Integer?)
        Dim changed As Boolean = False
        If Not value.HasValue Then
          If _ordering.HasValue Then
            changed = True
          End If
        ElseIf Not value.Equals(_ordering) Then
          changed = True
        End If
        If changed Then
          _ordering = value
          PropertyHasChanged("ordering")
        End If
      End Set
    End Property

    ''' <summary>
    ''' String setters compare with ordinal, case-sensitive String.Equals and treat Nothing as
    ''' different from any text, including empty text.
    ''' </summary>
    <DataMember>
    Public Overridable Property description As String
      Get
        Return _description
      End Get
      Set(value As String)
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
    Public Overridable Property display_text As String
      Get
        Return _display_text
      End Get
      Set(value As String)
        Dim changed As Boolean = False
        If value Is Nothing Then
          If _display_text IsNot Nothing Then
            changed = True
          End If
        ElseIf Not value.Equals(_display_text) Then
          changed = True
        End If
        If changed Then
          _display_text = value
          PropertyHasChanged("display_text")
        End If
      End Set
    End Property

    <DataMember>
    Public Overridable Property customercount As Integer?
      Get
        Return _customercount
      End Get
      Set(value As Integer?)
        Dim changed As Boolean = False
        If Not value.HasValue Then
          If _customercount.HasValue Then
            changed = True
          End If
        ElseIf Not value.Equals(_customercount) Then
          changed = True
        End If
        If changed Then
          _customercount = value
          PropertyHasChanged("customercount")
        End If
      End Set
    End Property

    <DataMember>
    Public Overridable Property pipelineno As Integer?
      Get
        Return _pipelineno
      End Get
      Set(value As Integer?)
        Dim changed As Boolean = False
        If Not value.HasValue Then
          If _pipelineno.HasValue Then
            changed = True
          End If
        ElseIf Not value.Equals(_pipelineno) Then
          changed = True
        End If
        If changed Then
          _pipelineno = value
          PropertyHasChanged("pipelineno")
        End If
      End Set
    End Property

    ''' <summary>
    ''' Five names with their declared types, matching the properties and the keys used when loading
    ''' and exporting rows.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
      Dim fields As New Dictionary(Of String, Type)(5)
      fields("ordering") = GetType(Integer?)
      fields("description") = GetType(String)
      fields("display_text") = GetType(String)
      fields("customercount") = GetType(Integer?)
      fields("pipelineno") = GetType(Integer?)
      Return fields
    End Function

    ''' <summary>
    ''' Missing keys leave fields untouched, DBNull.Value clears a field to Nothing, and other
    ''' values go through CType or CStr, which throw if they cannot be converted. Fields are set
    ''' directly, so no change notifications are raised.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
      Dim v As Object = Nothing
      If dict.TryGetValue("ordering", v) Then
        If v Is DBNull.Value Then
          _ordering = Nothing
        Else
          _ordering = CType(v, Integer?)
        End If
      End If
      If dict.TryGetValue("description", v) Then
        If v Is DBNull.Value Then
          _description = Nothing
        Else
          _description = CStr(v)
        End If
      End If
      If dict.TryGetValue("display_text", v) Then
        If v Is DBNull.Value Then
          _display_text = Nothing
        Else
          _display_text = CStr(v)
        End If
      End If
      If dict.TryGetValue("customercount", v) Then
        If v Is DBNull.Value Then
          _customercount = Nothing
        Else
          _customercount = CType(v, Integer?)
        End If
      End If
      If dict.TryGetValue("pipelineno", v) Then
        If v Is DBNull.Value Then
          _pipelineno = Nothing
        Else
          _pipelineno = CType(v, Integer?)
        End If
      End If
    End Sub

    ''' <summary>
    ''' Always writes all five keys; empty nullable fields box to Nothing.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
      Dim d As New Dictionary(Of String, Object)(5)
      d("ordering") = _ordering
      d("description") = _description
      d("display_text") = _display_text
      d("customercount") = _customercount
      d("pipelineno") = _pipelineno
      Return d
    End Function

    ''' <summary>
    ''' Each value is read only if colidx lists its name; IsDBNull is tested before the typed getter
    ''' because GetInt32 and GetString throw on NULL, and missing columns leave their fields
    ''' unchanged.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
      Dim idx As Integer = 0
      If colidx.TryGetValue("ordering", idx) Then
        If reader.IsDBNull(idx) Then
          _ordering = Nothing
        Else
          _ordering = reader.GetInt32(idx)
        End If
      End If
      If colidx.TryGetValue("description", idx) Then
        If reader.IsDBNull(idx) Then
          _description = Nothing
        Else
          _description = reader.GetString(idx)
        End If
      End If
      If colidx.TryGetValue("display_text", idx) Then
        If reader.IsDBNull(idx) Then
          _display_text = Nothing
        Else
          _display_text = reader.GetString(idx)
        End If
      End If
      If colidx.TryGetValue("customercount", idx) Then
        If reader.IsDBNull(idx) Then
          _customercount = Nothing
        Else
          ' In SQL Server, Count(*) returns int, which matches GetInt32; as a grouped count over
          ' joined rows, it is at least 1.
          _customercount = reader.GetInt32(idx)
        End If
      End If
      If colidx.TryGetValue("pipelineno", idx) Then
        If reader.IsDBNull(idx) Then
          _pipelineno = Nothing
        Else
          _pipelineno = reader.GetInt32(idx)
        End If
      End If
    End Sub

    ''' <summary>
    ''' The INNER JOIN means a stage with no customers yields no row at all, rather than a row with
    ''' customercount 0, and stages flagged IS_LOST or IS_WON are filtered out. Count(*) counts the
    ''' joined DBMASTER rows per stage: three customers on stage 2 and one on stage 5 give two rows,
    ''' with counts 3 and 1, ordered by ORDERING ascending.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Select_All As String
      Get
        Return <sql><![CDATA[SELECT
  DBSALESPIPELINE.ORDERING,
  DBSALESPIPELINE.DESCRIPTION,
  DBSALESPIPELINE.DISPLAY_TEXT,
  Count(*) as customercount,
  DBSALESPIPELINE.PIPELINENO
FROM
  DBSALESPIPELINE
  INNER JOIN DBMASTER ON DBMASTER.PIPELINENO = DBSALESPIPELINE.PIPELINENO
where DBSALESPIPELINE.IS_LOST = 0 and DBSALESPIPELINE.IS_WON = 0
GROUP BY
  DBSALESPIPELINE.ORDERING,
  DBSALESPIPELINE.DESCRIPTION,
  DBSALESPIPELINE.DISPLAY_TEXT,
  DBSALESPIPELINE.PIPELINENO      
order by DBSALESPIPELINE.ORDERING asc ]]></sql>.Value
      End Get
    End Property

    ''' <summary>
    ''' Same select text wrapped in SELECT count(*) FROM ( ... ), so it targets the number of stage
    ''' rows rather than customers; edits to the select must be copied here by hand.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Count_All As String
      Get
        Return <sql><![CDATA[SELECT count(*) FROM (SELECT
  DBSALESPIPELINE.ORDERING,
  DBSALESPIPELINE.DESCRIPTION,
  DBSALESPIPELINE.DISPLAY_TEXT,
  Count(*) as customercount,
  DBSALESPIPELINE.PIPELINENO
FROM
  DBSALESPIPELINE
  INNER JOIN DBMASTER ON DBMASTER.PIPELINENO = DBSALESPIPELINE.PIPELINENO
where DBSALESPIPELINE.IS_LOST = 0 and DBSALESPIPELINE.IS_WON = 0
GROUP BY
  DBSALESPIPELINE.ORDERING,
  DBSALESPIPELINE.DESCRIPTION,
  DBSALESPIPELINE.DISPLAY_TEXT,
  DBSALESPIPELINE.PIPELINENO      
order by DBSALESPIPELINE.ORDERING asc )]]></sql>.Value
      End Get
    End Property

  End Class

  ''' <summary>
  ''' Query object producing dashboard_customer_pipeline rows through the MelreDorQuery base class.
  ''' </summary>
  Public Class dashboard_customer_pipeline_qry
    Inherits MelreDorQuery(Of dashboard_customer_pipeline)

    Public Sub New(ddx As MelreDorContext)
      MyBase.New(ddx)
      ' Sets the inherited _readonly_fast_mode flag at construction, before Run can be called, so
      ' each query of this type starts with it on.
      _readonly_fast_mode = True
    End Sub

    ''' <summary>
    ''' Creates a query on the given context, executes it with Run and then returns its List; each
    ''' call builds a new query and therefore a new list.
    ''' </summary>
    Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of dashboard_customer_pipeline)
      Dim qry As New dashboard_customer_pipeline_qry(ddx)
      qry.Run()
      Return qry.List

    End Function

  End Class
End Namespace
