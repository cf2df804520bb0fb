' Maps rows of a read-only lookup that gathers project-linked documents from fourteen sources into
' one shape: document number, source code, project, amount, date and supplier name. The sources
' include invoices, sales orders, journals, payments, stock movements, quotes and orders. Rows
' reach the fields from a data reader through _FromSQLReader, which uses a name-to-ordinal map, or
' from a dictionary through _FromDictionary. _ToDictionary gives the fields back under the same
' six keys. Both loaders write the backing fields directly, while the public setters report
' through PropertyHasChanged only when a value really differs. A second class runs a query for
' project_docs_lookup2 rows and returns its list.
Imports System.Runtime.Serialization

Namespace Queries

''' <summary>
''' Has no single table or key: __table and __primarykey return Nothing and __pkcolname is empty,
''' because each row is assembled by the union query further down.
''' </summary>
Public Class project_docs_lookup : Inherits DDBaseGeneric(Of project_docs_lookup)

#Region "Fields"

  ''' <summary>
  ''' Nullable so that each loader can store Nothing when the column holds a database null.
  ''' </summary>
  Private _docno As Int32?
  ''' <summary>
  ''' Holds the short literal that the SQL tags each branch with, such as INV, SO, CPJ or PO,
  ''' telling which source table the row came from.
  ''' </summary>
  Private _module_ As String
  ''' <summary>
  ''' Every SQL branch filters projectno is not null, so rows from __SQL_Select_All carry a value
  ''' here; Nothing arises only from dictionary input or an instance that was never loaded.
  ''' </summary>
  Private _projectno As Int32?
  ''' <summary>
  ''' Not nullable: a database null becomes Nothing, which for Decimal is 0, so a null amount and a
  ''' zero amount look the same after loading.
  ''' </summary>
  Private _amount As Decimal
  ''' <summary>
  ''' Most branches cast their date to date, dropping the time part; the GRV, SADJ and RTS branches
  ''' pass their column through uncast.
  ''' </summary>
  Private _datum As DateTime?
  ''' <summary>
  ''' Filled only by the GRV, RTS and PO branches through a left join on CRMASTER; every other
  ''' branch, and any of those three with no matching creditor, yields Nothing.
  ''' </summary>
  Private _supplier_name As String

#End Region

#Region "Properties"

  ''' <summary>
  ''' Constant string, excluded from data contract serialization like the other double-underscore
  ''' members.
  ''' </summary>
  <IgnoreDataMember()> _
  Public ReadOnly Property __qhash() As String
    Get
      Return "9338f5be55f5a26303c22a08dd32bfd037ff74fa"
    End Get
  End Property

  <IgnoreDataMember()> _
  Public Overrides ReadOnly Property __table() As String
    Get
      Return Nothing
    End Get
  End Property

  ''' <summary>
  ''' The setter ignores its value, so assigning a key has no effect and the getter keeps returning
  ''' Nothing.
  ''' </summary>
  <IgnoreDataMember()> _
  Public Overrides Property __primarykey() As Object
    Get
      Return Nothing
    End Get
    Set(ByVal value As Object)
    End Set
  End Property

  <IgnoreDataMember()> _
  Public Overrides ReadOnly Property __pkcolname() As String
    Get
      Return ""
    End Get
  End Property

  ''' <summary>
  ''' Same setter pattern as the other properties: a change is recorded when exactly one side is
  ''' null or both hold different values. Setting 5 over 5 stays silent, while 5 to Nothing or
  ''' Nothing to 5 raises PropertyHasChanged.
  ''' </summary>
  <DataMember()> _
  Public Overridable Property docno() As Int32?
    Get
      Return _docno
    End Get
    Set(ByVal value As Int32?)
      Dim changed As Boolean = False
      If Not value.HasValue Then
        If _docno.HasValue Then
          changed = True
        End If
      ElseIf Not value.Equals(_docno) Then
        changed = True
      End If
      ' The field is written before PropertyHasChanged, so anything reacting to the notification
      ' already reads the new value.
      If changed Then
        _docno = value
        PropertyHasChanged("docno")
      End If
    End Set
  End Property

  <DataMember()> _
  Public Overridable Property module_() As String
    Get
      Return _module_
    End Get
    Set(ByVal value As String)
      Dim changed As Boolean = False
      ' The null check comes first because calling Equals on a Nothing string would throw; null
      ' replaced by null counts as no change.
      If value Is Nothing Then
        If _module_ IsNot Nothing Then
          changed = True
        End If
      ElseIf Not value.Equals(_module_) Then
        ' String.Equals is ordinal and case-sensitive, so replacing inv with INV counts as a
        ' change and raises a notification.
        changed = True
      End If
      If changed Then
        _module_ = value
        PropertyHasChanged("module_")
      End If
    End Set
  End Property

  <DataMember()> _
  Public Overridable Property projectno() As Int32?
    Get
      Return _projectno
    End Get
    Set(ByVal value As Int32?)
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

  <DataMember()> _
  Public Overridable Property amount() As Decimal
    Get
      Return _amount
    End Get
    Set(ByVal value As Decimal)
      Dim changed As Boolean = False
      ' Decimal compares by value, so 1.0 and 1.00 are equal and setting one over the other raises
      ' no notification.
      If _amount <> value Then
        changed = True
      End If
      If changed Then
        _amount = value
        PropertyHasChanged("amount")
      End If
    End Set
  End Property

  <DataMember()> _
  Public Overridable Property datum() As DateTime?
    Get
      Return _datum
    End Get
    Set(ByVal value As DateTime?)
      Dim changed As Boolean = False
      If Not value.HasValue Then
        If _datum.HasValue Then
          changed = True
        End If
      ElseIf Not value.Equals(_datum) Then
        ' DateTime equality compares ticks only, so two values at the same instant but with a
        ' different Kind count as equal and raise nothing.
        changed = True
      End If
      If changed Then
        _datum = value
        PropertyHasChanged("datum")
      End If
    End Set
  End Property

  <DataMember()> _
  Public Overridable Property supplier_name() As String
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

#End Region

#Region "Base Method Overrides"

  ''' <summary>
  ''' Lists each of the six columns with its CLR type under the same keys that the dictionary and
  ''' reader methods use; the capacity of 6 matches the entry count.
  ''' </summary>
  Private Shared Function _Fields() As Dictionary(Of String, Type)
    Dim result As New Dictionary(Of String, Type)(6)
    result("docno") = GetType(Int32?)
    result("module_") = GetType(String)
    result("projectno") = GetType(Int32?)
    result("amount") = GetType(Decimal)
    result("datum") = GetType(DateTime?)
    result("supplier_name") = GetType(String)
    Return result
  End Function

  ''' <summary>
  ''' Copies only the keys present in dict and leaves the other fields untouched. It writes the
  ''' backing fields directly, so no PropertyHasChanged fires. DBNull maps to Nothing, and any other
  ''' value goes through CType to the field's type.
  ''' </summary>
  Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
    Dim val As Object = Nothing
    ' val is reused for every key; TryGetValue overwrites it on each call, so a value from one key
    ' never carries into the next field.
    If dict.TryGetValue("docno", val) Then
      If val Is DBNull.Value Then
        _docno = Nothing
      Else
        _docno = CType(val, Int32?)
      End If
    End If
    If dict.TryGetValue("module_", val) Then
      If val Is DBNull.Value Then
        _module_ = Nothing
      Else
        _module_ = CType(val, String)
      End If
    End If
    If dict.TryGetValue("projectno", val) Then
      If val Is DBNull.Value Then
        _projectno = Nothing
      Else
        _projectno = CType(val, Int32?)
      End If
    End If
    If dict.TryGetValue("amount", val) Then
      If val Is DBNull.Value Then
        ' Assigning Nothing to a Decimal gives 0, so a DBNull amount loads as zero.
        _amount = Nothing
      Else
        _amount = CType(val, Decimal)
      End If
    End If
    If dict.TryGetValue("datum", val) Then
      If val Is DBNull.Value Then
        _datum = Nothing
      Else
        _datum = CType(val, DateTime?)
      End If
    End If
    If dict.TryGetValue("supplier_name", val) Then
      If val Is DBNull.Value Then
        _supplier_name = Nothing
      Else
        _supplier_name = CType(val, String)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Boxes the raw fields, with nulls coming out as Nothing rather than DBNull. _FromDictionary
  ''' turns Nothing back through CType, so the pair round-trips: docno Nothing goes out as Nothing
  ''' and returns as an empty Int32?.
  ''' </summary>
  Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
    Dim result As New Dictionary(Of String, Object)(6)
    result("docno") = _docno
    result("module_") = _module_
    result("projectno") = _projectno
    result("amount") = _amount
    result("datum") = _datum
    result("supplier_name") = _supplier_name
    Return result
  End Function

  ''' <summary>
  ''' colidx maps a column name to its ordinal in reader, so a column absent from the result leaves
  ''' its field as it was. Each value is read with a typed getter, which expects a matching column
  ''' type: GetInt32 for docno and projectno, GetDecimal for amount and GetDateTime for datum.
  ''' </summary>
  Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Int32))
    Dim i As Int32 = 0
    If colidx.TryGetValue("docno", i) Then
      ' IsDBNull is checked before each typed getter because those getters cannot return a
      ' database null.
      If reader.IsDBNull(i) Then
        _docno = Nothing
      Else
        _docno = CType(reader.GetInt32(i), Int32?)
      End If
    End If
    If colidx.TryGetValue("module_", i) Then
      If reader.IsDBNull(i) Then
        _module_ = Nothing
      Else
        _module_ = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("projectno", i) Then
      If reader.IsDBNull(i) Then
        _projectno = Nothing
      Else
        _projectno = CType(reader.GetInt32(i), Int32?)
      End If
    End If
    If colidx.TryGetValue("amount", i) Then
      If reader.IsDBNull(i) Then
        ' As in _FromDictionary, a null amount becomes 0 here.
        _amount = Nothing
      Else
        _amount = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("datum", i) Then
      If reader.IsDBNull(i) Then
        _datum = Nothing
      Else
        _datum = CType(reader.GetDateTime(i), DateTime?)
      End If
    End If
    If colidx.TryGetValue("supplier_name", i) Then
      If reader.IsDBNull(i) Then
        _supplier_name = Nothing
      Else
        _supplier_name = reader.GetString(i)
      End If
    End If
  End Sub

  ''' <summary>
  ''' UNION rather than UNION ALL drops rows that are identical in every column across all fourteen
  ''' branches. Journal branches join header to detail and group by document and project, giving one
  ''' row per journal. That row's amount is the sum of detail credits, or debit minus credit for
  ''' CRJ, and its date is the latest detail date. Only completed cash journals are included, and
  ''' the PO date falls back from the created date to the ordered date.
  ''' </summary>
  <IgnoreDataMember()> _
  Public Overrides ReadOnly Property __SQL_Select_All() As String
    Get
      ' The SQL sits in an XML literal with CDATA so it can span lines and hold quotes without
      ' escaping; Value returns the text between the markers.
      Dim xml = _
        <sql><![CDATA[SELECT
  INV_INVOICE.INVOICENO as docno,
  'INV' as module_,
  INV_INVOICE.PROJECTNO,
  INV_INVOICE.DUE as amount,
  cast(INVOICEDATE as date) as datum,
  cast(null as varchar(100)) as supplier_name  
FROM
  INV_INVOICE    
WHERE projectno is not null       

UNION

SELECT
  QU_SALES_ORDER.SALESORDERNO as docno,
  'SO' as module_,
  QU_SALES_ORDER.PROJECTNO,
  QU_SALES_ORDER.TOTAL_INC as amount,    
  cast(ORDERDATE as date) as datum,
  cast(null as varchar(100)) as supplier_name
FROM
  QU_SALES_ORDER   
WHERE projectno is not null  
  
UNION

SELECT
  GL_CASH_JOURNAL.JOURNALNO as docno,         
  'CPJ' as module_,
  GL_CASH_JOURNAL.PROJECTNO,
  Sum(GL_CASH_JOURNAL_DETAIL.CREDIT) as amount,
  cast(Max(GL_CASH_JOURNAL_DETAIL.TRANSDATE) as date) as datum,
  cast(null as varchar(100)) as supplier_name
FROM
  GL_CASH_JOURNAL
  INNER JOIN GL_CASH_JOURNAL_DETAIL ON GL_CASH_JOURNAL_DETAIL.JOURNALNO = GL_CASH_JOURNAL.JOURNALNO
where GL_CASH_JOURNAL.COMPLETED = 1
AND projectno is not null
GROUP BY
  GL_CASH_JOURNAL.JOURNALNO,
  GL_CASH_JOURNAL.PROJECTNO    
  
UNION

SELECT
  GL_ADJUSTMENTJOURNAL.AJNO as docno,  
  'AJ' as module_,
  GL_ADJUSTMENTJOURNAL.PROJECTNO,
  Sum(GL_ADJUSTMENTJOURNAL_DETAIL.CREDIT) as amount,
  cast(Max(GL_ADJUSTMENTJOURNAL_DETAIL.GLDATE) as date) as datum,
  cast(null as varchar(100)) as supplier_name
FROM
  GL_ADJUSTMENTJOURNAL
  INNER JOIN GL_ADJUSTMENTJOURNAL_DETAIL ON GL_ADJUSTMENTJOURNAL_DETAIL.AJBATCHNO = GL_ADJUSTMENTJOURNAL.AJNO
WHERE projectno is not null  
GROUP BY
  GL_ADJUSTMENTJOURNAL.AJNO,
  GL_ADJUSTMENTJOURNAL.PROJECTNO 
  
UNION

SELECT
  JOBCARD.JOBNO as docno,
  'JOB' as module_,
  JOBCARD.PROJECTNO,
  JOBCARD.TOTAL_INC as amount,
  cast(DATEIN as date) as datum,
  cast(null as varchar(100)) as supplier_name  
FROM
  JOBCARD         
WHERE projectno is not null            
  
UNION

SELECT
  INV_CREDITNOTE.CREDITNOTENO as docno,  
  'CRN' as module_,
  INV_CREDITNOTE.PROJECTNO,
  INV_CREDITNOTE.DUE as amount,
  cast(CREDITNOTEDATE as date) as datum,
  cast(null as varchar(100)) as supplier_name 
FROM
  INV_CREDITNOTE    
WHERE projectno is not null      
  
UNION

SELECT
  DB_JOURNAL.JOURNALNO  as docno,
  'CJ' as module_,
  DB_JOURNAL.PROJECTNO,
  Sum(DB_JOURNAL_DETAIL.CREDIT)  as amount,
  cast(max(DB_JOURNAL_DETAIL.TRANSDATE) as date) as datum,
  cast(null as varchar(100)) as supplier_name  
FROM
  DB_JOURNAL
  INNER JOIN DB_JOURNAL_DETAIL ON DB_JOURNAL_DETAIL.CUSTJOURNALNO = DB_JOURNAL.JOURNALNO
WHERE projectno is not null  
GROUP BY
  DB_JOURNAL.JOURNALNO,
  DB_JOURNAL.PROJECTNO     
  
UNION

SELECT
  DBPAYMENT.PAYMENTNO as docno,
  'CP' as module_,
  DBPAYMENT.PROJECTNO,
  DBPAYMENT.AMTTENDERED  as amount,
  cast(TRANSACTIONDATE as date) as datum,
  cast(null as varchar(100)) as supplier_name
FROM
  DBPAYMENT             
WHERE projectno is not null  
  
UNION

SELECT
  ST_GOODS_RECEIVING.GRVNO as docno,   
  'GRV' as module_,                 
  ST_GOODS_RECEIVING.PROJECTNO,
  ST_GOODS_RECEIVING.TOTAL_INC as amount,
  ST_GOODS_RECEIVING.ARRIVED_DATE as datum,
  cast(CRMASTER.NAMETRADING as varchar(100)) as supplier_name  
FROM
  ST_GOODS_RECEIVING                                         
  left join CRMASTER on (ST_GOODS_RECEIVING.SUPPLIERNO = CRMASTER.CREDITORNO)
WHERE projectno is not null  
  
UNION

SELECT
  ST_ADJUSTMENT.STADJNO as docno,   
  'SADJ' as module_,                 
  ST_ADJUSTMENT.PROJECTNO,
  ST_ADJUSTMENT.TOTAL as amount,
  ST_ADJUSTMENT.datum as datum,
  cast(null as varchar(100)) as supplier_name  
FROM
  ST_ADJUSTMENT             
WHERE projectno is not null   
  
UNION

SELECT
  RTSNO as docno,   
  'RTS' as module_,                 
  ST_RETURN_TO_SUPPLIER.PROJECTNO,
  TOTAL_INC as amount,
  DATUM as datum,
  cast(CRMASTER.NAMETRADING as varchar(100)) as supplier_name  
FROM
  ST_RETURN_TO_SUPPLIER       
  left join CRMASTER on (ST_RETURN_TO_SUPPLIER.SUPPLIERNO = CRMASTER.CREDITORNO)
WHERE projectno is not null   
  
UNION

SELECT
  CR_JOURNAL.CRJRNLNO as docno,   
  'CRJ' as module_,                 
  PROJECTNO,
  sum(CR_JOURNAL_DETAIL.DEBIT-CR_JOURNAL_DETAIL.CREDIT) as amount,
  cast(max(CR_JOURNAL_DETAIL.TRANSDATE) as date) as datum,
  cast(null as varchar(100)) as supplier_name  
FROM
  CR_JOURNAL 
  INNER JOIN CR_JOURNAL_DETAIL ON CR_JOURNAL_DETAIL.CRJRNLNO = CR_JOURNAL.CRJRNLNO
WHERE projectno is not null  
group by
PROJECTNO,CR_JOURNAL.CRJRNLNO

UNION

SELECT
  quoteno as docno,   
  'Q' as module_,                 
  PROJECTNO,
  TOTAL_INC as amount,
  cast(DATEQUOTE as date) as datum,
  cast(null as varchar(100)) as supplier_name  
FROM
  QUOTE            
WHERE projectno is not null


UNION

SELECT
  orderno as docno,   
  'PO' as module_,                 
  PROJECTNO,
  TOTAL_INC as amount,
  cast(coalesce(CREATED_DATE,ORDERED_DATE) as date) as datum,
  cast(CRMASTER.NAMETRADING as varchar(100)) as supplier_name  
FROM
  st_order
  left join CRMASTER on (st_order.SUPPLIERNO = CRMASTER.CREDITORNO)            
WHERE projectno is not null

  ]]></sql>
      Return xml.Value
    End Get
  End Property

  ''' <summary>
  ''' Wraps the same union text in SELECT count(*), so it counts rows after UNION removes
  ''' duplicates. Any edit to __SQL_Select_All has to be repeated here, or the count and the list
  ''' will disagree.
  ''' </summary>
  <IgnoreDataMember()> _
  Public Overrides ReadOnly Property __SQL_Count_All() As String
    Get
      Dim xml = _
        <sql><![CDATA[SELECT count(*) FROM (SELECT
  INV_INVOICE.INVOICENO as docno,
  'INV' as module_,
  INV_INVOICE.PROJECTNO,
  INV_INVOICE.DUE as amount,
  cast(INVOICEDATE as date) as datum,
  cast(null as varchar(100)) as supplier_name  
FROM
  INV_INVOICE    
WHERE projectno is not null       

UNION

SELECT
  QU_SALES_ORDER.SALESORDERNO as docno,
  'SO' as module_,
  QU_SALES_ORDER.PROJECTNO,
  QU_SALES_ORDER.TOTAL_INC as amount,    
  cast(ORDERDATE as date) as datum,
  cast(null as varchar(100)) as supplier_name
FROM
  QU_SALES_ORDER   
WHERE projectno is not null  
  
UNION

SELECT
  GL_CASH_JOURNAL.JOURNALNO as docno,         
  'CPJ' as module_,
  GL_CASH_JOURNAL.PROJECTNO,
  Sum(GL_CASH_JOURNAL_DETAIL.CREDIT) as amount,
  cast(Max(GL_CASH_JOURNAL_DETAIL.TRANSDATE) as date) as datum,
  cast(null as varchar(100)) as supplier_name
FROM
  GL_CASH_JOURNAL
  INNER JOIN GL_CASH_JOURNAL_DETAIL ON GL_CASH_JOURNAL_DETAIL.JOURNALNO = GL_CASH_JOURNAL.JOURNALNO
where GL_CASH_JOURNAL.COMPLETED = 1
AND projectno is not null
GROUP BY
  GL_CASH_JOURNAL.JOURNALNO,
  GL_CASH_JOURNAL.PROJECTNO    
  
UNION

SELECT
  GL_ADJUSTMENTJOURNAL.AJNO as docno,  
  'AJ' as module_,
  GL_ADJUSTMENTJOURNAL.PROJECTNO,
  Sum(GL_ADJUSTMENTJOURNAL_DETAIL.CREDIT) as amount,
  cast(Max(GL_ADJUSTMENTJOURNAL_DETAIL.GLDATE) as date) as datum,
  cast(null as varchar(100)) as supplier_name
FROM
  GL_ADJUSTMENTJOURNAL
  INNER JOIN GL_ADJUSTMENTJOURNAL_DETAIL ON GL_ADJUSTMENTJOURNAL_DETAIL.AJBATCHNO = GL_ADJUSTMENTJOURNAL.AJNO
WHERE projectno is not null  
GROUP BY
  GL_ADJUSTMENTJOURNAL.AJNO,
  GL_ADJUSTMENTJOURNAL.PROJECTNO 
  
UNION

SELECT
  JOBCARD.JOBNO as docno,
  'JOB' as module_,
  JOBCARD.PROJECTNO,
  JOBCARD.TOTAL_INC as amount,
  cast(DATEIN as date) as datum,
  cast(null as varchar(100)) as supplier_name  
FROM
  JOBCARD         
WHERE projectno is not null            
  
UNION

SELECT
  INV_CREDITNOTE.CREDITNOTENO as docno,  
  'CRN' as module_,
  INV_CREDITNOTE.PROJECTNO,
  INV_CREDITNOTE.DUE as amount,
  cast(CREDITNOTEDATE as date) as datum,
  cast(null as varchar(100)) as supplier_name 
FROM
  INV_CREDITNOTE    
WHERE projectno is not null      
  
UNION

SELECT
  DB_JOURNAL.JOURNALNO  as docno,
  'CJ' as module_,
  DB_JOURNAL.PROJECTNO,
  Sum(DB_JOURNAL_DETAIL.CREDIT)  as amount,
  cast(max(DB_JOURNAL_DETAIL.TRANSDATE) as date) as datum,
  cast(null as varchar(100)) as supplier_name  
FROM
  DB_JOURNAL
  INNER JOIN DB_JOURNAL_DETAIL ON DB_JOURNAL_DETAIL.CUSTJOURNALNO = DB_JOURNAL.JOURNALNO
WHERE projectno is not null  
GROUP BY
  DB_JOURNAL.JOURNALNO,
  DB_JOURNAL.PROJECTNO     
  
UNION

SELECT
  DBPAYMENT.PAYMENTNO as docno,
  'CP' as module_,
  DBPAYMENT.PROJECTNO,
  DBPAYMENT.AMTTENDERED  as amount,
  cast(TRANSACTIONDATE as date) as datum,
  cast(null as varchar(100)) as supplier_name
FROM
  DBPAYMENT             
WHERE projectno is not null  
  
UNION

SELECT
  ST_GOODS_RECEIVING.GRVNO as docno,   
  'GRV' as module_,                 
  ST_GOODS_RECEIVING.PROJECTNO,
  ST_GOODS_RECEIVING.TOTAL_INC as amount,
  ST_GOODS_RECEIVING.ARRIVED_DATE as datum,
  cast(CRMASTER.NAMETRADING as varchar(100)) as supplier_name  
FROM
  ST_GOODS_RECEIVING                                         
  left join CRMASTER on (ST_GOODS_RECEIVING.SUPPLIERNO = CRMASTER.CREDITORNO)
WHERE projectno is not null  
  
UNION

SELECT
  ST_ADJUSTMENT.STADJNO as docno,   
  'SADJ' as module_,                 
  ST_ADJUSTMENT.PROJECTNO,
  ST_ADJUSTMENT.TOTAL as amount,
  ST_ADJUSTMENT.datum as datum,
  cast(null as varchar(100)) as supplier_name  
FROM
  ST_ADJUSTMENT             
WHERE projectno is not null   
  
UNION

SELECT
  RTSNO as docno,   
  'RTS' as module_,                 
  ST_RETURN_TO_SUPPLIER.PROJECTNO,
  TOTAL_INC as amount,
  DATUM as datum,
  cast(CRMASTER.NAMETRADING as varchar(100)) as supplier_name  
FROM
  ST_RETURN_TO_SUPPLIER       
  left join CRMASTER on (ST_RETURN_TO_SUPPLIER.SUPPLIERNO = CRMASTER.CREDITORNO)
WHERE projectno is not null   
  
UNION

SELECT
  CR_JOURNAL.CRJRNLNO as docno,   
  'CRJ' as module_,                 
  PROJECTNO,
  sum(CR_JOURNAL_DETAIL.DEBIT-CR_JOURNAL_DETAIL.CREDIT) as amount,
  cast(max(CR_JOURNAL_DETAIL.TRANSDATE) as date) as datum,
  cast(null as varchar(100)) as supplier_name  
FROM
  CR_JOURNAL 
  INNER JOIN CR_JOURNAL_DETAIL ON CR_JOURNAL_DETAIL.CRJRNLNO = CR_JOURNAL.CRJRNLNO
WHERE projectno is not null  
group by
PROJECTNO,CR_JOURNAL.CRJRNLNO

UNION

SELECT
  quoteno as docno,   
  'Q' as module_,                 
  PROJECTNO,
  TOTAL_INC as amount,
  cast(DATEQUOTE as date) as datum,
  cast(null as varchar(100)) as supplier_name  
FROM
  QUOTE            
WHERE projectno is not null


UNION

SELECT
  orderno as docno,   
  'PO' as module_,                 
  PROJECTNO,
  TOTAL_INC as amount,
  cast(coalesce(CREATED_DATE,ORDERED_DATE) as date) as datum,
  cast(CRMASTER.NAMETRADING as varchar(100)) as supplier_name  
FROM
  st_order
  left join CRMASTER on (st_order.SUPPLIERNO = CRMASTER.CREDITORNO)            
WHERE projectno is not null

  )]]></sql>
      Return xml.Value
    End Get
  End Property

#End Region

End Class

''' <summary>
''' Runs a query over project_docs_lookup2 rows through the MelreDorQuery base, with
''' _readonly_fast_mode switched on in the constructor.
''' </summary>
Public Class project_docs_lookup2_qry : Inherits MelreDorQuery(Of project_docs_lookup2)

  Public Sub New(ddx As MelreDorContext)
    MyBase.New(ddx)
    ' Set right after the base constructor, so the flag is already in place before Run is called
    ' on this instance.
    _readonly_fast_mode = True
  End Sub

  ''' <summary>
  ''' Builds a new query on ddx, runs it at once and returns its List; each call queries again
  ''' rather than reusing an earlier result.
  ''' </summary>
  Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of project_docs_lookup2)
    Dim result As New project_docs_lookup2_qry(ddx)
    result.Run()
    Return result.List
  End Function

End Class

End Namespace
