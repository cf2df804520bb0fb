' Maps each row of a customer reporting query onto a change-tracking object. The query reads the
' customer master record, its newest conversation date, a 0/1 flag for whether any of six related
' tables reference the customer, two status descriptions and the codes of two linked employees.
' Rows reach the fields in one of two ways: from a data reader, through a map of column names to
' column indexes, or from a dictionary of names to values. Both paths write the backing fields
' directly, so loading raises no change notifications. After loading, each property setter calls
' PropertyHasChanged only when the new value differs from the stored one. _ToDictionary writes the
' same thirteen names back out.
Imports System.Data.SqlClient
Imports System.Web.HttpUtility
Imports System.Runtime.Serialization

Namespace Queries


  ''' <summary>
  ''' Row type for a query rather than a table: the table and key members below report none, and the
  ''' thirteen data members mirror the thirteen columns selected by __SQL_Select_All.
  ''' </summary>
  Public Class customer_transaction_lookup
    Inherits DDBaseGeneric(Of customer_transaction_lookup)

    ''' <summary>
    ''' One backing field per selected column; setters compare against these before notifying, while
    ''' the loaders assign them without notifying.
    ''' </summary>
    Private _dbcode As String
    Private _name As String
    Private _nameregistered As String
    Private _custno As Integer?
    Private _dateaccopen As Date?
    Private _datelastbuy As Date?
    ''' <summary>
    ''' Plain Date, not Date?, so a NULL from the max(CONVERSATIONDATE) subquery, as for a customer
    ''' with no conversations, is stored as Nothing, which for Date is the type's default value,
    ''' midnight on 1 January of year 1.
    ''' </summary>
    Private _lastconversation As Date
    ''' <summary>
    ''' Holds the 0 or 1 produced by the SQL flag, not a count of transactions.
    ''' </summary>
    Private _has_transactions As Integer?
    ''' <summary>
    ''' No database column backs this: the query returns the constant 0 for it, and the value is
    ''' then changed through the selected property.
    ''' </summary>
    Private _selected As Boolean
    Private _status1 As String
    Private _status2 As String
    Private _accountmanager_empcode As String
    Private _salesperson_empcode As String

    ''' <summary>
    ''' Constant string returned unchanged on every call; like the other double-underscore members
    ''' it carries IgnoreDataMember, so data-contract serializers skip it.
    ''' </summary>
    <IgnoreDataMember>
    Public ReadOnly Property __qhash As String
      Get
        Return "9ebd02341c078e158e08ef1c715f1a72f6e7e337"
      End Get
    End Property

    ''' <summary>
    ''' No table name, because rows come only from the SQL text below.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __table As String
      Get
        Return Nothing
      End Get
    End Property

    ''' <summary>
    ''' Always reports no key; the setter discards whatever it is given, so assigning a key has no
    ''' effect.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides Property __primarykey As Object
      Get
        Return Nothing
      End Get
      Set(value As Object)
      End Set
    End Property

    ''' <summary>
    ''' No key column is named, in line with __primarykey returning Nothing.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __pkcolname As String
      Get
        Return ""
      End Get
    End Property

    ''' <summary>
    ''' Setter pattern repeated for every String property: Nothing replacing a non-Nothing value
    ''' counts as a change, Nothing over Nothing does not, and otherwise String.Equals compares
    ''' ordinally and case-sensitively, so "abc" to "ABC" raises PropertyHasChanged while writing
    ''' the same text again raises nothing.
    ''' </summary>
    <DataMember>
    Public Overridable Property dbcode As String
      Get
        Return _dbcode
      End Get
      Set(value As String)
        Dim changed As Boolean = False
        If value Is Nothing Then
          If _dbcode IsNot Nothing Then
            changed = True
          End If
        ElseIf Not value.Equals(_dbcode) Then
          changed = True
        End If
        If changed Then
          _dbcode = value
          ' The field is updated before PropertyHasChanged runs, so anything that reads the
          ' property during the notification sees the new value.
          PropertyHasChanged("dbcode")
        End If
      End Set
    End Property

    <DataMember>
    Public Overridable Property name As String
      Get
        Return _name
      End Get
      Set(value As String)
        Dim changed As Boolean = False
        If value Is Nothing Then
          If _name IsNot Nothing Then
            changed = True
          End If
        ElseIf Not value.Equals(_name) Then
          changed = True
        End If
        If changed Then
          _name = value
          PropertyHasChanged("name")
        End If
      End Set
    End Property

    <DataMember>
    Public Overridable Property nameregistered As String
      Get
        Return _nameregistered
      End Get
      Set(value As String)
        Dim changed As Boolean = False
        If value Is Nothing Then
          If _nameregistered IsNot Nothing Then
            changed = True
          End If
        ElseIf Not value.Equals(_nameregistered) Then
          changed = True
        End If
        If changed Then
          _nameregistered = value
          PropertyHasChanged("nameregistered")
        End If
      End Set
    End Property

    ''' <summary>
    ''' Nullable setter pattern shared by the Integer? and Date? properties: clearing to Nothing is
    ''' a change only if a value was held; otherwise Nullable Equals compares both presence and
    ''' value, so old Nothing with new 5 raises a change, while old 5 with new 5 raises nothing.
    ''' </summary>
    <DataMember>
    Public Overridable Property custno As Integer?
      Get
        Return _custno
      End Get
      Set(value As Integer?)
        Dim changed As Boolean = False
        If Not value.HasValue Then
          If _custno.HasValue Then
            changed = True
          End If
        ElseIf Not value.Equals(_custno) Then
          changed = True
        End If
        If changed Then
          _custno = value
          PropertyHasChanged("custno")
        End If
      End Set
    End Property

    <DataMember>
    Public Overridable Property dateaccopen As Date?
      Get
        Return _dateaccopen
      End Get
      Set(value As Date?)
        Dim changed As Boolean = False
        If Not value.HasValue Then
          If _dateaccopen.HasValue Then
            changed = True
          End If
        ElseIf Not value.Equals(_dateaccopen) Then
          changed = True
        End If
        If changed Then
          _dateaccopen = value
          PropertyHasChanged("dateaccopen")
        End If
      End Set
    End Property

    <DataMember>
    Public Overridable Property datelastbuy As Date?
      Get
        Return _datelastbuy
      End Get
      Set(value As Date?)
        Dim changed As Boolean = False
        If Not value.HasValue Then
          If _datelastbuy.HasValue Then
            changed = True
          End If
        ElseIf Not value.Equals(_datelastbuy) Then
          changed = True
        End If
        If changed Then
          _datelastbuy = value
          PropertyHasChanged("datelastbuy")
        End If
      End Set
    End Property

    ''' <summary>
    ''' Non-nullable, so the setter compares with &lt;&gt; directly; assigning the value already
    ''' held raises nothing.
    ''' </summary>
    <DataMember>
    Public Overridable Property lastconversation As Date
      Get
        Return _lastconversation
      End Get
      Set(value As Date)
        Dim changed As Boolean = False
        If _lastconversation <> value Then
          changed = True
        End If
        If changed Then
          _lastconversation = value
          PropertyHasChanged("lastconversation")
        End If
      End Set
    End Property

    <DataMember>
    Public Overridable Property has_transactions As Integer?
      Get
        Return _has_transactions
      End Get
      Set(value As Integer?)
        Dim changed As Boolean = False
        If Not value.HasValue Then
          If _has_transactions.HasValue Then
            changed = True
          End If
        ElseIf Not value.Equals(_has_transactions) Then
          changed = True
        End If
        If changed Then
          _has_transactions = value
          PropertyHasChanged("has_transactions")
        End If
      End Set
    End Property

    ''' <summary>
    ''' Same direct comparison for Boolean: each switch between True and False raises
    ''' PropertyHasChanged("selected"), and repeating the current value does not.
    ''' </summary>
    <DataMember>
    Public Overridable Property selected As Boolean
      Get
        Return _selected
      End Get
      Set(value As Boolean)
        Dim changed As Boolean = False
        If _selected <> value Then
          changed = True
        End If
        If changed Then
          _selected = value
          PropertyHasChanged("selected")
        End If
      End Set
    End Property

    <DataMember>
    Public Overridable Property status1 As String
      Get
        Return _status1
      End Get
      Set(value As String)
        Dim changed As Boolean = False
        If value Is Nothing Then
          If _status1 IsNot Nothing Then
            changed = True
          End If
        ElseIf Not value.Equals(_status1) Then
          changed = True
        End If
        If changed Then
          _status1 = value
          PropertyHasChanged("status1")
        End If
      End Set
    End Property

    <DataMember>
    Public Overridable Property status2 As String
      Get
        Return _status2
      End Get
      Set(value As String)
        Dim changed As Boolean = False
        If value Is Nothing Then
          If _status2 IsNot Nothing Then
            changed = True
          End If
        ElseIf Not value.Equals(_status2) Then
          changed = True
        End If
        If changed Then
          _status2 = value
          PropertyHasChanged("status2")
        End If
      End Set
    End Property

    <DataMember>
    Public Overridable Property accountmanager_empcode As String
      Get
        Return _accountmanager_empcode
      End Get
      Set(value As String)
        Dim changed As Boolean = False
        If value Is Nothing Then
          If _accountmanager_empcode IsNot Nothing Then
            changed = True
          End If
        ElseIf Not value.Equals(_accountmanager_empcode) Then
          changed = True
        End If
        If changed Then
          _accountmanager_empcode = value
          PropertyHasChanged("accountmanager_empcode")
        End If
      End Set
    End Property

    <DataMember>
    Public Overridable Property salesperson_empcode As String
      Get
        Return _salesperson_empcode
      End Get
      Set(value As String)
        Dim changed As Boolean = False
        If value Is Nothing Then
          If _salesperson_empcode IsNot Nothing Then
            changed = True
          End If
        ElseIf Not value.Equals(_salesperson_empcode) Then
          changed = True
        End If
        If changed Then
          _salesperson_empcode = value
          PropertyHasChanged("salesperson_empcode")
        End If
      End Set
    End Property

    ''' <summary>
    ''' Lists each data member's name with its declared .NET type, thirteen entries matching the
    ''' property types and the keys used by _FromDictionary, _ToDictionary and _FromSQLReader; the
    ''' capacity is preset to that count.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
      Dim fields As New Dictionary(Of String, Type)(13)
      fields("dbcode") = GetType(String)
      fields("name") = GetType(String)
      fields("nameregistered") = GetType(String)
      fields("custno") = GetType(Integer?)
      fields("dateaccopen") = GetType(Date?)
      fields("datelastbuy") = GetType(Date?)
      fields("lastconversation") = GetType(Date)
      fields("has_transactions") = GetType(Integer?)
      fields("selected") = GetType(Boolean)
      fields("status1") = GetType(String)
      fields("status2") = GetType(String)
      fields("accountmanager_empcode") = GetType(String)
      fields("salesperson_empcode") = GetType(String)
      Return fields
    End Function

    ''' <summary>
    ''' Copies values by key straight into the backing fields, bypassing the setters, so no
    ''' PropertyHasChanged calls occur. A key absent from dict leaves its field as it was,
    ''' DBNull.Value clears it, and any other value goes through CStr, CType or CDate, which throw
    ''' InvalidCastException when the value cannot be converted.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
      ' v is reused for every key; each TryGetValue overwrites it, and a field is touched only
      ' when its own lookup succeeds.
      Dim v As Object = Nothing
      If dict.TryGetValue("dbcode", v) Then
        ' Only DBNull.Value is treated as a database null here; any other value, including
        ' Nothing, takes the conversion branch.
        If v Is DBNull.Value Then
          _dbcode = Nothing
        Else
          _dbcode = CStr(v)
        End If
      End If
      If dict.TryGetValue("name", v) Then
        If v Is DBNull.Value Then
          _name = Nothing
        Else
          _name = CStr(v)
        End If
      End If
      If dict.TryGetValue("nameregistered", v) Then
        If v Is DBNull.Value Then
          _nameregistered = Nothing
        Else
          _nameregistered = CStr(v)
        End If
      End If
      If dict.TryGetValue("custno", v) Then
        If v Is DBNull.Value Then
          _custno = Nothing
        Else
          _custno = CType(v, Integer?)
        End If
      End If
      If dict.TryGetValue("dateaccopen", v) Then
        If v Is DBNull.Value Then
          _dateaccopen = Nothing
        Else
          _dateaccopen = CType(v, Date?)
        End If
      End If
      If dict.TryGetValue("datelastbuy", v) Then
        If v Is DBNull.Value Then
          _datelastbuy = Nothing
        Else
          _datelastbuy = CType(v, Date?)
        End If
      End If
      If dict.TryGetValue("lastconversation", v) Then
        If v Is DBNull.Value Then
          ' Because the field is a non-nullable Date, a database NULL here becomes the Date
          ' default rather than an empty value.
          _lastconversation = Nothing
        Else
          _lastconversation = CDate(v)
        End If
      End If
      If dict.TryGetValue("has_transactions", v) Then
        If v Is DBNull.Value Then
          _has_transactions = Nothing
        Else
          _has_transactions = CType(v, Integer?)
        End If
      End If
      If dict.TryGetValue("selected", v) Then
        If v Is DBNull.Value Then
          ' Boolean has no null state, so DBNull becomes False.
          _selected = False
        Else
          _selected = CBool(v)
        End If
      End If
      If dict.TryGetValue("status1", v) Then
        If v Is DBNull.Value Then
          _status1 = Nothing
        Else
          _status1 = CStr(v)
        End If
      End If
      If dict.TryGetValue("status2", v) Then
        If v Is DBNull.Value Then
          _status2 = Nothing
        Else
          _status2 = CStr(v)
        End If
      End If
      If dict.TryGetValue("accountmanager_empcode", v) Then
        If v Is DBNull.Value Then
          _accountmanager_empcode = Nothing
        Else
          _accountmanager_empcode = CStr(v)
        End If
      End If
      If dict.TryGetValue("salesperson_empcode", v) Then
        If v Is DBNull.Value Then
          _salesperson_empcode = Nothing
        Else
          _salesperson_empcode = CStr(v)
        End If
      End If
    End Sub

    ''' <summary>
    ''' Builds a fresh dictionary with all thirteen keys on every call, even for empty fields; a
    ''' Nullable with no value boxes to Nothing, so empty values appear as Nothing rather than as
    ''' DBNull.Value.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
      Dim d As New Dictionary(Of String, Object)(13)
      d("dbcode") = _dbcode
      d("name") = _name
      d("nameregistered") = _nameregistered
      d("custno") = _custno
      d("dateaccopen") = _dateaccopen
      d("datelastbuy") = _datelastbuy
      d("lastconversation") = _lastconversation
      d("has_transactions") = _has_transactions
      d("selected") = _selected
      d("status1") = _status1
      d("status2") = _status2
      d("accountmanager_empcode") = _accountmanager_empcode
      d("salesperson_empcode") = _salesperson_empcode
      Return d
    End Function

    ''' <summary>
    ''' Reads the reader's current row into the fields using colidx, which maps column names, as
    ''' named or aliased in the SQL, to their ordinal positions. A name missing from colidx is
    ''' skipped, and its field keeps its previous value. Like _FromDictionary, it writes the fields
    ''' directly and raises no notifications. The typed getters do not convert between types, so
    ''' each column's database type has to match its getter or the reader throws.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
      ' idx is reused for every column; TryGetValue refills it before each use.
      Dim idx As Integer = 0
      If colidx.TryGetValue("dbcode", idx) Then
        ' IsDBNull is tested first because the typed getters throw when the column holds NULL.
        If reader.IsDBNull(idx) Then
          _dbcode = Nothing
        Else
          _dbcode = reader.GetString(idx)
        End If
      End If
      If colidx.TryGetValue("name", idx) Then
        If reader.IsDBNull(idx) Then
          _name = Nothing
        Else
          _name = reader.GetString(idx)
        End If
      End If
      If colidx.TryGetValue("nameregistered", idx) Then
        If reader.IsDBNull(idx) Then
          _nameregistered = Nothing
        Else
          _nameregistered = reader.GetString(idx)
        End If
      End If
      If colidx.TryGetValue("custno", idx) Then
        If reader.IsDBNull(idx) Then
          _custno = Nothing
        Else
          ' GetInt32 expects a 32-bit integer column; assigning the result to Integer? wraps it as
          ' a present value.
          _custno = reader.GetInt32(idx)
        End If
      End If
      If colidx.TryGetValue("dateaccopen", idx) Then
        If reader.IsDBNull(idx) Then
          _dateaccopen = Nothing
        Else
          _dateaccopen = reader.GetDateTime(idx)
        End If
      End If
      If colidx.TryGetValue("datelastbuy", idx) Then
        If reader.IsDBNull(idx) Then
          _datelastbuy = Nothing
        Else
          _datelastbuy = reader.GetDateTime(idx)
        End If
      End If
      If colidx.TryGetValue("lastconversation", idx) Then
        If reader.IsDBNull(idx) Then
          _lastconversation = Nothing
        Else
          _lastconversation = reader.GetDateTime(idx)
        End If
      End If
      If colidx.TryGetValue("has_transactions", idx) Then
        If reader.IsDBNull(idx) Then
          _has_transactions = Nothing
        Else
          ' The SQL flag is an integer expression yielding 0 or 1, read here with GetInt32.
          _has_transactions = reader.GetInt32(idx)
        End If
      End If
      If colidx.TryGetValue("selected", idx) Then
        If reader.IsDBNull(idx) Then
          _selected = False
        Else
          _selected = reader.GetBoolean(idx)
        End If
      End If
      If colidx.TryGetValue("status1", idx) Then
        If reader.IsDBNull(idx) Then
          _status1 = Nothing
        Else
          _status1 = reader.GetString(idx)
        End If
      End If
      If colidx.TryGetValue("status2", idx) Then
        If reader.IsDBNull(idx) Then
          _status2 = Nothing
        Else
          _status2 = reader.GetString(idx)
        End If
      End If
      If colidx.TryGetValue("accountmanager_empcode", idx) Then
        If reader.IsDBNull(idx) Then
          _accountmanager_empcode = Nothing
        Else
          _accountmanager_empcode = reader.GetString(idx)
        End If
      End If
      If colidx.TryGetValue("salesperson_empcode", idx) Then
        If reader.IsDBNull(idx) Then
          _salesperson_empcode = Nothing
        Else
          _salesperson_empcode = reader.GetString(idx)
        End If
      End If
    End Sub


    ''' <summary>
    ''' Yields one row per DBMASTER record. The LEFT JOINs keep customers that have no status or
    ''' employee match and leave those columns NULL. EMPLOYEES is joined twice under two aliases:
    ''' REP_EMPNO gives salesperson_empcode and CLERKNO_EMPNO gives accountmanager_empcode. The SQL
    ''' sits in an XML literal whose CDATA section keeps it verbatim, and .Value returns it as a
    ''' String.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Select_All As String
      Get
        ' lastconversation is the latest CONVERSATIONDATE for the customer, or NULL if there is
        ' none. has_transactions adds six EXISTS checks, each 0 or 1, and turns any sum above 0
        ' into 1. For example, a customer with invoices and quotes only gives 1+0+0+1+0+0 = 2,
        ' hence 1, and a customer with none gives 0. QU_SALES_ORDER is matched through its
        ' CUStomerno column rather than CUSTNO.
        Return <sql><![CDATA[SELECT
  DBCODE,
  NAME,
  NAMEREGISTERED,
  CUSTNO,          
  DBMASTER.DATEACCOPEN,
  DBMASTER.DATELASTBUY,
  (select max(CONVERSATIONDATE) from DBCONVERSATIONS where DBCONVERSATIONS.custno=dbmaster.custno) as lastconversation, 
                                                                                                       
  iif(
  (
  iif(exists(select * from INV_INVOICE WHERE  INV_INVOICE.CUSTNO = DBMASTER.CUSTNO),1,0)
  +
  iif(exists(select * from INV_CREDITNOTE WHERE  INV_CREDITNOTE.CUSTNO = DBMASTER.CUSTNO),1,0)
  +
  iif(exists(select * from JOBCARD WHERE  JOBCARD.CUSTNO = DBMASTER.CUSTNO),1,0)
  +
  iif(exists(select * from QUOTE WHERE  QUOTE.CUSTNO = DBMASTER.CUSTNO),1,0)
  +
  iif(exists(select * from QU_SALES_ORDER WHERE  QU_SALES_ORDER.CUStomerno = DBMASTER.CUSTNO),1,0)
  +
  iif(exists(select * from DBDETAIL WHERE  DBDETAIL.CUSTNO = DBMASTER.CUSTNO),1,0)
  ) > 0,1,0) as has_transactions,       
  
  0 as selected,
  DBSTATUS1.DESCRIPTION AS status1,
  DBSTATUS2.DESCRIPTION AS status2, 
  EMP_ACCOUNT.EMPCODE as accountmanager_empcode,
  EMP_SALES.EMPCODE AS salesperson_empcode  
FROM
  DBMASTER                        
  LEFT JOIN DBSTATUS1 ON DBMASTER.STATUSNO1 = DBSTATUS1.STATUSNO
  LEFT JOIN DBSTATUS2 ON DBMASTER.STATUSNO2 = DBSTATUS2.STATUSNO  
  LEFT JOIN EMPLOYEES EMP_SALES ON DBMASTER.REP_EMPNO = EMP_SALES.EMPNO
  LEFT JOIN EMPLOYEES EMP_ACCOUNT ON DBMASTER.CLERKNO_EMPNO = EMP_ACCOUNT.EMPNO                 ]]></sql>.Value

      End Get
    End Property


    ''' <summary>
    ''' Holds the select text of __SQL_Select_All wrapped inside SELECT count(*) FROM ( ... ); the
    ''' copy is literal, so an edit to one SQL string needs the same edit in the other.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Count_All As String
      Get
        Return <sql><![CDATA[SELECT count(*) FROM (SELECT
  DBCODE,
  NAME,
  NAMEREGISTERED,
  CUSTNO,          
  DBMASTER.DATEACCOPEN,
  DBMASTER.DATELASTBUY,
  (select max(CONVERSATIONDATE) from DBCONVERSATIONS where DBCONVERSATIONS.custno=dbmaster.custno) as lastconversation, 
                                                                                                       
  iif(
  (
  iif(exists(select * from INV_INVOICE WHERE  INV_INVOICE.CUSTNO = DBMASTER.CUSTNO),1,0)
  +
  iif(exists(select * from INV_CREDITNOTE WHERE  INV_CREDITNOTE.CUSTNO = DBMASTER.CUSTNO),1,0)
  +
  iif(exists(select * from JOBCARD WHERE  JOBCARD.CUSTNO = DBMASTER.CUSTNO),1,0)
  +
  iif(exists(select * from QUOTE WHERE  QUOTE.CUSTNO = DBMASTER.CUSTNO),1,0)
  +
  iif(exists(select * from QU_SALES_ORDER WHERE  QU_SALES_ORDER.CUStomerno = DBMASTER.CUSTNO),1,0)
  +
  iif(exists(select * from DBDETAIL WHERE  DBDETAIL.CUSTNO = DBMASTER.CUSTNO),1,0)
  ) > 0,1,0) as has_transactions,       
  
  0 as selected,
  DBSTATUS1.DESCRIPTION AS status1,
  DBSTATUS2.DESCRIPTION AS status2, 
  EMP_ACCOUNT.EMPCODE as accountmanager_empcode,
  EMP_SALES.EMPCODE AS salesperson_empcode  
FROM
  DBMASTER                        
  LEFT JOIN DBSTATUS1 ON DBMASTER.STATUSNO1 = DBSTATUS1.STATUSNO
  LEFT JOIN DBSTATUS2 ON DBMASTER.STATUSNO2 = DBSTATUS2.STATUSNO  
  LEFT JOIN EMPLOYEES EMP_SALES ON DBMASTER.REP_EMPNO = EMP_SALES.EMPNO
  LEFT JOIN EMPLOYEES EMP_ACCOUNT ON DBMASTER.CLERKNO_EMPNO = EMP_ACCOUNT.EMPNO                 )]]></sql>.Value

      End Get
    End Property

  End Class
End Namespace
