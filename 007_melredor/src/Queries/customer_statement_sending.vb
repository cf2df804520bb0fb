' Holds one row of a customer statement query: a customer's code and names, two account balances
' summed up to two cutoff dates, the date a statement was sent, a selection flag and a status
' description. Rows are filled either from a data reader, through a map of column names to
' ordinals, or from a dictionary, and _ToDictionary returns the fields under the same ten keys.
' Loading writes the backing fields directly, while the public setters call PropertyHasChanged
' only when a value actually differs. Both the select and the count SQL use the @datum and
' @bmdatum parameters, which the caller has to bind.
Imports System.Runtime.Serialization

Namespace Queries
  
  ''' <summary>
  ''' Has no table or primary key of its own, so instances are query results shaped by
  ''' __SQL_Select_All. The generic base class is closed over this same type.
  ''' </summary>
  Public Class customer_statement_sending
    Inherits DDBaseGeneric(Of customer_statement_sending)

    '*** BEGIN CUSTOM SECTION


    '*** END CUSTOM SECTION

    #Region "Properties"

    
    ' Query hash
    <IgnoreDataMember>
    Public ReadOnly Property __qhash() As String
      Get
        ' A fixed string returned as is. Like the other double-underscore members, it is marked
        ' IgnoreDataMember, so DataContract serialization skips it and writes only the DataMember
        ' properties.
        Return "cbd15c054ddd1ff165bb53e89b067366d3263113"
      End Get
    End Property

    ''' <summary>
    ''' Returns Nothing because each row comes from a joined query over several tables, not from one
    ''' table. The custom section is the only place to supply a table name.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __table() As String
      Get
        '*** BEGIN CUSTOM SECTION

        '*** END CUSTOM SECTION
        Return Nothing
      End Get
    End Property

    ''' <summary>
    ''' Always reads as Nothing, and the setter stores nothing, so assigning a key has no effect
    ''' unless code is added in the custom sections.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides Property __primarykey() As Object
      Get
        '*** BEGIN CUSTOM SECTION

        '*** END CUSTOM SECTION
        Return Nothing
      End Get
      Set(value As Object)
        '*** BEGIN CUSTOM SECTION

        '*** END CUSTOM SECTION
      End Set
    End Property

    <IgnoreDataMember>
    Public Overrides ReadOnly Property __pkcolname() As String
      Get
        Return ""
        '*** BEGIN CUSTOM SECTION

        '*** END CUSTOM SECTION
      End Get
    End Property

    ''' <summary>
    ''' Nullable, so a NULL CUSTNO from the reader, or DBNull from a dictionary, is kept as Nothing
    ''' rather than 0.
    ''' </summary>
    Private _custno As Integer?
    <DataMember>
    Public Overridable Property custno() As Integer?
      Get
        '*** BEGIN CUSTOM SECTION

        '*** END CUSTOM SECTION
        Return _custno
      End Get
      Set(value As Integer?)
        '*** BEGIN CUSTOM SECTION

        '*** END CUSTOM SECTION

        Dim dirty As Boolean = False
        ' A change test that handles Nothing: when the new value is not Nothing, its Equals also
        ' covers a Nothing field, so 5 against Nothing counts as a change. When the new value is
        ' Nothing, only a field that is not Nothing makes it a change. Assigning the same value
        ' twice therefore calls PropertyHasChanged once.
        If Not(value Is Nothing) Then
          If Not(value.Equals(_custno)) Then
            dirty = True
          End If
        Else
          If Not(_custno Is Nothing) Then
            dirty = True
          End If
        End If
        If dirty Then
          _custno = value
          PropertyHasChanged("custno")
        End If
      End Set
    End Property

    Private _dbcode As String
    <DataMember>
    Public Overridable Property dbcode() As String
      Get
        '*** BEGIN CUSTOM SECTION

        '*** END CUSTOM SECTION
        Return _dbcode
      End Get
      Set(value As String)
        '*** BEGIN CUSTOM SECTION

        '*** END CUSTOM SECTION

        Dim dirty As Boolean = False
        If Not(value Is Nothing) Then
          ' String Equals is ordinal and case-sensitive, so changing "smith" to "Smith" counts as
          ' a change. The same test repeats for the other string fields below.
          If Not(value.Equals(_dbcode)) Then
            dirty = True
          End If
        Else
          If Not(_dbcode Is Nothing) Then
            dirty = True
          End If
        End If
        If dirty Then
          _dbcode = value
          PropertyHasChanged("dbcode")
        End If
      End Set
    End Property

    Private _firstname As String
    <DataMember>
    Public Overridable Property firstname() As String
      Get
        '*** BEGIN CUSTOM SECTION

        '*** END CUSTOM SECTION
        Return _firstname
      End Get
      Set(value As String)
        '*** BEGIN CUSTOM SECTION

        '*** END CUSTOM SECTION

        Dim dirty As Boolean = False
        If Not(value Is Nothing) Then
          If Not(value.Equals(_firstname)) Then
            dirty = True
          End If
        Else
          If Not(_firstname Is Nothing) Then
            dirty = True
          End If
        End If
        If dirty Then
          _firstname = value
          PropertyHasChanged("firstname")
        End If
      End Set
    End Property

    Private _name As String
    <DataMember>
    Public Overridable Property name() As String
      Get
        '*** BEGIN CUSTOM SECTION

        '*** END CUSTOM SECTION
        Return _name
      End Get
      Set(value As String)
        '*** BEGIN CUSTOM SECTION

        '*** END CUSTOM SECTION

        Dim dirty As Boolean = False
        If Not(value Is Nothing) Then
          If Not(value.Equals(_name)) Then
            dirty = True
          End If
        Else
          If Not(_name Is Nothing) Then
            dirty = True
          End If
        End If
        If dirty Then
          _name = value
          PropertyHasChanged("name")
        End If
      End Set
    End Property

    Private _nameregistered As String
    <DataMember>
    Public Overridable Property nameregistered() As String
      Get
        '*** BEGIN CUSTOM SECTION

        '*** END CUSTOM SECTION
        Return _nameregistered
      End Get
      Set(value As String)
        '*** BEGIN CUSTOM SECTION

        '*** END CUSTOM SECTION

        Dim dirty As Boolean = False
        If Not(value Is Nothing) Then
          If Not(value.Equals(_nameregistered)) Then
            dirty = True
          End If
        Else
          If Not(_nameregistered Is Nothing) Then
            dirty = True
          End If
        End If
        If dirty Then
          _nameregistered = value
          PropertyHasChanged("nameregistered")
        End If
      End Set
    End Property

    Private _total_statement_date As Decimal
    <DataMember>
    Public Overridable Property total_statement_date() As Decimal
      Get
        '*** BEGIN CUSTOM SECTION

        '*** END CUSTOM SECTION
        Return _total_statement_date
      End Get
      Set(value As Decimal)
        '*** BEGIN CUSTOM SECTION

        '*** END CUSTOM SECTION

        Dim dirty As Boolean = False
        ' Decimal comparison is by value, so assigning 1.00 while the field holds 1.0 is not a
        ' change, and the old scale is kept.
        If _total_statement_date <> value Then
          dirty = True
        End If
        If dirty Then
          _total_statement_date = value
          PropertyHasChanged("total_statement_date")
        End If
      End Set
    End Property

    Private _total_begin_month As Decimal
    <DataMember>
    Public Overridable Property total_begin_month() As Decimal
      Get
        '*** BEGIN CUSTOM SECTION

        '*** END CUSTOM SECTION
        Return _total_begin_month
      End Get
      Set(value As Decimal)
        '*** BEGIN CUSTOM SECTION

        '*** END CUSTOM SECTION

        Dim dirty As Boolean = False
        If _total_begin_month <> value Then
          dirty = True
        End If
        If dirty Then
          _total_begin_month = value
          PropertyHasChanged("total_begin_month")
        End If
      End Set
    End Property

    Private _statement_sent_date As Date
    <DataMember>
    Public Overridable Property statement_sent_date() As Date
      Get
        '*** BEGIN CUSTOM SECTION

        '*** END CUSTOM SECTION
        Return _statement_sent_date
      End Get
      Set(value As Date)
        '*** BEGIN CUSTOM SECTION

        '*** END CUSTOM SECTION

        Dim dirty As Boolean = False
        ' The Date comparison uses tick values only, so two values at the same instant but with
        ' different Kind count as equal and are not marked changed.
        If _statement_sent_date <> value Then
          dirty = True
        End If
        If dirty Then
          _statement_sent_date = value
          PropertyHasChanged("statement_sent_date")
        End If
      End Set
    End Property

    Private _selected As Boolean
    <DataMember>
    Public Overridable Property selected() As Boolean
      Get
        '*** BEGIN CUSTOM SECTION

        '*** END CUSTOM SECTION
        Return _selected
      End Get
      Set(value As Boolean)
        '*** BEGIN CUSTOM SECTION

        '*** END CUSTOM SECTION

        Dim dirty As Boolean = False
        ' In VB, Not binds more loosely than =, so this reads as Not (_selected = value) and marks
        ' a change only when the flag flips.
        If Not _selected = value Then
          dirty = True
        End If
        If dirty Then
          _selected = value
          PropertyHasChanged("selected")
        End If
      End Set
    End Property

    Private _status2 As String
    <DataMember>
    Public Overridable Property status2() As String
      Get
        '*** BEGIN CUSTOM SECTION

        '*** END CUSTOM SECTION
        Return _status2
      End Get
      Set(value As String)
        '*** BEGIN CUSTOM SECTION

        '*** END CUSTOM SECTION

        Dim dirty As Boolean = False
        If Not(value Is Nothing) Then
          If Not(value.Equals(_status2)) Then
            dirty = True
          End If
        Else
          If Not(_status2 Is Nothing) Then
            dirty = True
          End If
        End If
        If dirty Then
          _status2 = value
          PropertyHasChanged("status2")
        End If
      End Set
    End Property


    ''' <summary>
    ''' Maps each of the ten column names to its .NET type, using the keys that _FromDictionary,
    ''' _ToDictionary and _FromSQLReader also use. A new column has to be added to all four and to
    ''' the SQL for them to stay in step.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
      Dim fh As New Dictionary(Of String, Type)(10)
      
      fh("custno") = GetType(Integer?)
      fh("dbcode") = GetType(String)
      fh("firstname") = GetType(String)
      fh("name") = GetType(String)
      fh("nameregistered") = GetType(String)
      fh("total_statement_date") = GetType(Decimal)
      fh("total_begin_month") = GetType(Decimal)
      fh("statement_sent_date") = GetType(Date)
      fh("selected") = GetType(Boolean)
      fh("status2") = GetType(String)
      Return fh
    End Function
    
    ''' <summary>
    ''' Copies values straight into the backing fields, so loading makes no PropertyHasChanged
    ''' calls. A key missing from dict leaves its field as it was.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
      Dim v As Object = Nothing
      
      If dict.TryGetValue("custno", v) Then
        ' DBNull becomes Nothing. Any other value goes through CType, which throws when it can't
        ' convert, for example a non-numeric string given for custno.
        If v Is DBNull.Value Then
            _custno = Nothing
        Else
          _custno = CType(v, Integer?)
        End If
      End If
      If dict.TryGetValue("dbcode", v) Then
        If v Is DBNull.Value Then
            _dbcode = Nothing
        Else
          _dbcode = CType(v, String)
        End If
      End If
      If dict.TryGetValue("firstname", v) Then
        If v Is DBNull.Value Then
            _firstname = Nothing
        Else
          _firstname = CType(v, String)
        End If
      End If
      If dict.TryGetValue("name", v) Then
        If v Is DBNull.Value Then
            _name = Nothing
        Else
          _name = CType(v, String)
        End If
      End If
      If dict.TryGetValue("nameregistered", v) Then
        If v Is DBNull.Value Then
            _nameregistered = Nothing
        Else
          _nameregistered = CType(v, String)
        End If
      End If
      If dict.TryGetValue("total_statement_date", v) Then
        If v Is DBNull.Value Then
          ' Nothing assigned to a Decimal gives 0, so after loading, a NULL total can't be told
          ' apart from a zero balance.
          _total_statement_date = Nothing
        Else
          _total_statement_date = CType(v, Decimal)
        End If
      End If
      If dict.TryGetValue("total_begin_month", v) Then
        If v Is DBNull.Value Then
          _total_begin_month = Nothing
        Else
          _total_begin_month = CType(v, Decimal)
        End If
      End If
      If dict.TryGetValue("statement_sent_date", v) Then
        If v Is DBNull.Value Then
          ' Nothing assigned to a Date gives its default value, midnight on 1 January 0001, so a
          ' NULL sent date reads back as Date.MinValue.
          _statement_sent_date = Nothing
        Else
          _statement_sent_date = CType(v, Date)
        End If
      End If
      If dict.TryGetValue("selected", v) Then
        If v Is DBNull.Value Then
          ' Nothing assigned to a Boolean gives False.
          _selected = Nothing
        Else
          _selected = CType(v, Boolean)
        End If
      End If
      If dict.TryGetValue("status2", v) Then
        If v Is DBNull.Value Then
            _status2 = Nothing
        Else
          _status2 = CType(v, String)
        End If
      End If
    End Sub
    
    ''' <summary>
    ''' Uses the same ten keys as _FromDictionary. Value-type fields are boxed, and a Nothing custno
    ''' stays Nothing rather than DBNull, which _FromDictionary also accepts, so a round trip
    ''' restores the same values.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
      Dim dict As New Dictionary(Of String, Object)(10)
      
      dict("custno") = _custno
      dict("dbcode") = _dbcode
      dict("firstname") = _firstname
      dict("name") = _name
      dict("nameregistered") = _nameregistered
      dict("total_statement_date") = _total_statement_date
      dict("total_begin_month") = _total_begin_month
      dict("statement_sent_date") = _statement_sent_date
      dict("selected") = _selected
      dict("status2") = _status2
      Return dict
    End Function
    
    ''' <summary>
    ''' colidx maps column names to reader ordinals. A column missing from the map leaves its field
    ''' untouched, so only the columns the query returned are loaded.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
      Dim idx As Integer = 0
      
      If colidx.TryGetValue("custno", idx) Then
        If reader.IsDBNull(idx) Then
          _custno = Nothing
        Else
          ' The typed getters expect the provider's column type to match: custno must arrive as a
          ' 32-bit integer, the totals as decimals and statement_sent_date as a date-time, or the
          ' getter throws.
          _custno = reader.GetInt32(idx)
        End If
      End If
      If colidx.TryGetValue("dbcode", idx) Then
        If reader.IsDBNull(idx) Then
          _dbcode = Nothing
        Else
          _dbcode = reader.GetString(idx)
        End If
      End If
      If colidx.TryGetValue("firstname", idx) Then
        If reader.IsDBNull(idx) Then
          _firstname = Nothing
        Else
          _firstname = reader.GetString(idx)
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
      If colidx.TryGetValue("total_statement_date", idx) Then
        If reader.IsDBNull(idx) Then
          _total_statement_date = Nothing
        Else
          _total_statement_date = reader.GetDecimal(idx)
        End If
      End If
      If colidx.TryGetValue("total_begin_month", idx) Then
        If reader.IsDBNull(idx) Then
          _total_begin_month = Nothing
        Else
          _total_begin_month = reader.GetDecimal(idx)
        End If
      End If
      If colidx.TryGetValue("statement_sent_date", idx) Then
        If reader.IsDBNull(idx) Then
          _statement_sent_date = Nothing
        Else
          _statement_sent_date = reader.GetDateTime(idx)
        End If
      End If
      If colidx.TryGetValue("selected", idx) Then
        If reader.IsDBNull(idx) Then
          _selected = Nothing
        Else
          ' The SQL yields the literal 0 for this column, so rows read through __SQL_Select_All
          ' start with selected False.
          _selected = reader.GetBoolean(idx)
        End If
      End If
      If colidx.TryGetValue("status2", idx) Then
        If reader.IsDBNull(idx) Then
          _status2 = Nothing
        Else
          _status2 = reader.GetString(idx)
        End If
      End If
    End Sub
    
    #End Region

    <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Select_All() As String
      Get
        ' The left join keeps customers whose STATUSNO2 has no DBSTATUS2 match, and their status2
        ' is NULL. Ordering by lower(dbcode) sorts the codes without regard to case.
        Dim sql = <sql><![CDATA[SELECT
  DBMASTER.CUSTNO,
  DBMASTER.DBCODE,
  DBMASTER.FIRSTNAME,
  DBMASTER.NAME,
  DBMASTER.NAMEREGISTERED,
  (
  SELECT
  coalesce(Sum(DBDETAIL.DEBIT - DBDETAIL.CREDIT), 0)
FROM
  DBDETAIL
where
DBDETAIL.CUSTNO = DBmaster.CUSTNO
and
 DBDETAIL.DBDATE <= @datum
  
  ) as total_statement_date,
  (
  SELECT
        coalesce(Sum(DBDETAIL.DEBIT - DBDETAIL.CREDIT), 0)
FROM
   DBDETAIL
where
DBDETAIL.CUSTNO = DBmaster.CUSTNO
and
 DBDETAIL.DBDATE <= @bmdatum
  ) as total_begin_month,
  dbmaster.statement_sent_date,
  0 as selected,
  DBSTATUS2.DESCRIPTION as status2
  
FROM
  DBMASTER           
  left join DBSTATUS2 on (DBMASTER.STATUSNO2 = DBSTATUS2.STATUSNO)
order by
lower(dbcode)
]]></sql>
        ' Value returns the text inside the sql element, so the CDATA block is sent verbatim, line
        ' breaks included.
        Return sql.Value
      End Get
    End Property

    <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Count_All As String
      Get
        ' The inner text repeats __SQL_Select_All exactly. An edit to one query has to be copied
        ' into the other, or the counts and the listings will disagree.
        Dim sql = <sql><![CDATA[SELECT count(*) FROM (SELECT
  DBMASTER.CUSTNO,
  DBMASTER.DBCODE,
  DBMASTER.FIRSTNAME,
  DBMASTER.NAME,
  DBMASTER.NAMEREGISTERED,
  (
  SELECT
  coalesce(Sum(DBDETAIL.DEBIT - DBDETAIL.CREDIT), 0)
FROM
  DBDETAIL
where
DBDETAIL.CUSTNO = DBmaster.CUSTNO
and
 DBDETAIL.DBDATE <= @datum
  
  ) as total_statement_date,
  (
  SELECT
        coalesce(Sum(DBDETAIL.DEBIT - DBDETAIL.CREDIT), 0)
FROM
   DBDETAIL
where
DBDETAIL.CUSTNO = DBmaster.CUSTNO
and
 DBDETAIL.DBDATE <= @bmdatum
  ) as total_begin_month,
  dbmaster.statement_sent_date,
  0 as selected,
  DBSTATUS2.DESCRIPTION as status2
  
FROM
  DBMASTER           
  left join DBSTATUS2 on (DBMASTER.STATUSNO2 = DBSTATUS2.STATUSNO)
order by
lower(dbcode)
)]]></sql>
        Return sql.Value
      End Get
    End Property

  End Class
  
  '*** BEGIN CUSTOM SECTION

  '*** END CUSTOM SECTION

End Namespace
