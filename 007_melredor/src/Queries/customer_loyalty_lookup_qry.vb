' Maps the rows of a joined loyalty-card detail query onto customer_loyalty_detail objects, and
' provides a query class whose All method runs once and returns the result list. Each of the
' fifteen columns has a private field that can be filled in three ways: through the
' change-checking property setters, through _FromDictionary from a name-keyed dictionary, or
' through _FromSQLReader from a data reader plus a column-name-to-ordinal map. The last two write
' the fields directly. _ToDictionary emits the same fifteen keys that _FromDictionary reads, so
' the two round-trip. The select and count SQL share one FROM clause of four LEFT JOINs, and the
' class reports no table or primary key.
Imports melredor.Queries
Imports System.Xml.Linq
Imports System.Runtime.Serialization
Namespace Queries
''' <summary>
''' One row of the loyalty detail select. __table, __primarykey and __pkcolname name no backing
''' table or key column, so nothing shown here ties an instance to a single stored record.
''' </summary>
Public Class customer_loyalty_detail
    Inherits DDBaseGeneric(Of customer_loyalty_detail)
    ''' <summary>
    ''' Returns a fixed string as is. Like the other double-underscore members, it is marked
    ''' IgnoreDataMember so data-contract serialization skips it.
    ''' </summary>
    <IgnoreDataMember()> _
    Public ReadOnly Property __qhash() As String
        Get
            Return "797438d947bf88ec315f94ba55c2a5623aaca365"
        End Get
    End Property
    ''' <summary>
    ''' Returns Nothing because the data comes from a multi-table join rather than from one table.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' The getter always returns Nothing and the setter discards whatever is assigned, so a write
    ''' to the key is silently lost.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            Return Nothing
        End Get
        Set(ByVal Value As Object)

        End Set
    End Property
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return ""
        End Get
    End Property
#Region "Property [loyaltycard_detailno]"
    ''' <summary>
    ''' Backing field. It holds no value when the source was NULL or Nothing, or when it was never
    ''' set.
    ''' </summary>
    Private _loyaltycard_detailno As Nullable(Of Int32)
    <DataMember()> _
    Public Overridable Property loyaltycard_detailno() As Nullable(Of Int32)
        Get
            Return _loyaltycard_detailno
        End Get
        Set(ByVal value As Nullable(Of Int32))
        ' Notifies only on a real change. Nothing to Nothing is no change. Nothing to 5 is a
        ' change, because Nullable.Equals returns False when the stored value is empty. 5 to 5 is
        ' no change, so repeated identical assignments raise PropertyHasChanged only once.
        Dim changed As Boolean = False
        If Not value.HasValue Then
            If _loyaltycard_detailno.HasValue Then
               changed = True
            End If
        Else
            If Not value.Equals(_loyaltycard_detailno) Then
                changed = True
            End If
        End If
        If changed Then
            _loyaltycard_detailno = value
            PropertyHasChanged("loyaltycard_detailno")
        End If
        End Set
    End Property
#End Region
#Region "Property [customerno]"
    ''' <summary>
    ''' Uses the same change test as loyaltycard_detailno. CUSTOMERNO is also the join key to
    ''' DBMASTER in the SQL below, so a row whose customer has no DBMASTER match leaves dbcode, name
    ''' and cardname as Nothing.
    ''' </summary>
    Private _customerno As Nullable(Of Int32)
    <DataMember()> _
    Public Overridable Property customerno() As Nullable(Of Int32)
        Get
            Return _customerno
        End Get
        Set(ByVal value As Nullable(Of Int32))
        Dim changed As Boolean = False
        If Not value.HasValue Then
            If _customerno.HasValue Then
               changed = True
            End If
        Else
            If Not value.Equals(_customerno) Then
                changed = True
            End If
        End If
        If changed Then
            _customerno = value
            PropertyHasChanged("customerno")
        End If
        End Set
    End Property
#End Region
#Region "Property [datum]"
    ''' <summary>
    ''' DateTime equality compares ticks only. Two values that differ only in Kind therefore count
    ''' as equal, and the new one is neither stored nor notified.
    ''' </summary>
    Private _datum As Nullable(Of DateTime)
    <DataMember()> _
    Public Overridable Property datum() As Nullable(Of DateTime)
        Get
            Return _datum
        End Get
        Set(ByVal value As Nullable(Of DateTime))
        Dim changed As Boolean = False
        If Not value.HasValue Then
            If _datum.HasValue Then
               changed = True
            End If
        Else
            If Not value.Equals(_datum) Then
                changed = True
            End If
        End If
        If changed Then
            _datum = value
            PropertyHasChanged("datum")
        End If
        End Set
    End Property
#End Region
#Region "Property [invoiceno]"
    Private _invoiceno As Nullable(Of Int32)
    <DataMember()> _
    Public Overridable Property invoiceno() As Nullable(Of Int32)
        Get
            Return _invoiceno
        End Get
        Set(ByVal value As Nullable(Of Int32))
        Dim changed As Boolean = False
        If Not value.HasValue Then
            If _invoiceno.HasValue Then
               changed = True
            End If
        Else
            If Not value.Equals(_invoiceno) Then
                changed = True
            End If
        End If
        If changed Then
            _invoiceno = value
            PropertyHasChanged("invoiceno")
        End If
        End Set
    End Property
#End Region
#Region "Property [invoice_amount]"
    Private _invoice_amount As Decimal
    <DataMember()> _
    Public Overridable Property invoice_amount() As Decimal
        Get
            Return _invoice_amount
        End Get
        Set(ByVal value As Decimal)
        Dim changed As Boolean = False
        ' Decimal has no empty state, so the field starts at 0, and assigning 0 to a fresh object
        ' raises no notification. Decimal equality ignores scale: 1.0 and 1.00 compare equal, so
        ' replacing one with the other keeps the old scale.
        If Not _invoice_amount = value Then
            changed = True
        End If
        If changed Then
            _invoice_amount = value
            PropertyHasChanged("invoice_amount")
        End If
        End Set
    End Property
#End Region
#Region "Property [points]"
    ''' <summary>
    ''' Follows the same rules as invoice_amount. A NULL points column reads back as 0, which cannot
    ''' be told apart from a real zero.
    ''' </summary>
    Private _points As Decimal
    <DataMember()> _
    Public Overridable Property points() As Decimal
        Get
            Return _points
        End Get
        Set(ByVal value As Decimal)
        Dim changed As Boolean = False
        If Not _points = value Then
            changed = True
        End If
        If changed Then
            _points = value
            PropertyHasChanged("points")
        End If
        End Set
    End Property
#End Region
#Region "Property [auditno]"
    Private _auditno As Nullable(Of Int32)
    <DataMember()> _
    Public Overridable Property auditno() As Nullable(Of Int32)
        Get
            Return _auditno
        End Get
        Set(ByVal value As Nullable(Of Int32))
        Dim changed As Boolean = False
        If Not value.HasValue Then
            If _auditno.HasValue Then
               changed = True
            End If
        Else
            If Not value.Equals(_auditno) Then
                changed = True
            End If
        End If
        If changed Then
            _auditno = value
            PropertyHasChanged("auditno")
        End If
        End Set
    End Property
#End Region
#Region "Property [edit_date]"
    Private _edit_date As Nullable(Of DateTime)
    <DataMember()> _
    Public Overridable Property edit_date() As Nullable(Of DateTime)
        Get
            Return _edit_date
        End Get
        Set(ByVal value As Nullable(Of DateTime))
        Dim changed As Boolean = False
        If Not value.HasValue Then
            If _edit_date.HasValue Then
               changed = True
            End If
        Else
            If Not value.Equals(_edit_date) Then
                changed = True
            End If
        End If
        If changed Then
            _edit_date = value
            PropertyHasChanged("edit_date")
        End If
        End Set
    End Property
#End Region
#Region "Property [editempcode]"
    ''' <summary>
    ''' Filled from the emp_edit join's EMPCODE alias. It is Nothing when EDIT_USERNO has no
    ''' matching EMPLOYEES row.
    ''' </summary>
    Private _editempcode As String
    <DataMember()> _
    Public Overridable Property editempcode() As String
        Get
            Return _editempcode
        End Get
        Set(ByVal value As String)
        ' String.Equals here is ordinal and case-sensitive. Changing "abc" to "ABC" notifies and
        ' is stored, while Nothing to Nothing does not. An empty string and Nothing count as
        ' different values.
        Dim changed As Boolean = False
        If value Is Nothing Then
            If Not _editempcode Is Nothing Then
                changed = True
            End If
        Else
            If Not value.Equals(_editempcode) Then
                changed = True
            End If
        End If
        If changed Then
            _editempcode = value
            PropertyHasChanged("editempcode")
        End If
        End Set
    End Property
#End Region
#Region "Property [dbcode]"
    Private _dbcode As String
    <DataMember()> _
    Public Overridable Property dbcode() As String
        Get
            Return _dbcode
        End Get
        Set(ByVal value As String)
        Dim changed As Boolean = False
        If value Is Nothing Then
            If Not _dbcode Is Nothing Then
                changed = True
            End If
        Else
            If Not value.Equals(_dbcode) Then
                changed = True
            End If
        End If
        If changed Then
            _dbcode = value
            PropertyHasChanged("dbcode")
        End If
        End Set
    End Property
#End Region
#Region "Property [name]"
    Private _name As String
    <DataMember()> _
    Public Overridable Property name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
        Dim changed As Boolean = False
        If value Is Nothing Then
            If Not _name Is Nothing Then
                changed = True
            End If
        Else
            If Not value.Equals(_name) Then
                changed = True
            End If
        End If
        If changed Then
            _name = value
            PropertyHasChanged("name")
        End If
        End Set
    End Property
#End Region
#Region "Property [repempcode]"
    ''' <summary>
    ''' Comes from the second EMPLOYEES join (emp_rep on REPNO), aliased so it does not collide with
    ''' editempcode.
    ''' </summary>
    Private _repempcode As String
    <DataMember()> _
    Public Overridable Property repempcode() As String
        Get
            Return _repempcode
        End Get
        Set(ByVal value As String)
        Dim changed As Boolean = False
        If value Is Nothing Then
            If Not _repempcode Is Nothing Then
                changed = True
            End If
        Else
            If Not value.Equals(_repempcode) Then
                changed = True
            End If
        End If
        If changed Then
            _repempcode = value
            PropertyHasChanged("repempcode")
        End If
        End Set
    End Property
#End Region
#Region "Property [cardname]"
    ''' <summary>
    ''' Reached only through DBMASTER. It is Nothing both when the customer is missing and when the
    ''' customer's card type has no DB_LOYALTYCARD_TYPE match.
    ''' </summary>
    Private _cardname As String
    <DataMember()> _
    Public Overridable Property cardname() As String
        Get
            Return _cardname
        End Get
        Set(ByVal value As String)
        Dim changed As Boolean = False
        If value Is Nothing Then
            If Not _cardname Is Nothing Then
                changed = True
            End If
        Else
            If Not value.Equals(_cardname) Then
                changed = True
            End If
        End If
        If changed Then
            _cardname = value
            PropertyHasChanged("cardname")
        End If
        End Set
    End Property
#End Region
#Region "Property [creditnoteno]"
    Private _creditnoteno As Nullable(Of Int32)
    <DataMember()> _
    Public Overridable Property creditnoteno() As Nullable(Of Int32)
        Get
            Return _creditnoteno
        End Get
        Set(ByVal value As Nullable(Of Int32))
        Dim changed As Boolean = False
        If Not value.HasValue Then
            If _creditnoteno.HasValue Then
               changed = True
            End If
        Else
            If Not value.Equals(_creditnoteno) Then
                changed = True
            End If
        End If
        If changed Then
            _creditnoteno = value
            PropertyHasChanged("creditnoteno")
        End If
        End Set
    End Property
#End Region
#Region "Property [nota]"
    Private _nota As String
    <DataMember()> _
    Public Overridable Property nota() As String
        Get
            Return _nota
        End Get
        Set(ByVal value As String)
        Dim changed As Boolean = False
        If value Is Nothing Then
            If Not _nota Is Nothing Then
                changed = True
            End If
        Else
            If Not value.Equals(_nota) Then
                changed = True
            End If
        End If
        If changed Then
            _nota = value
            PropertyHasChanged("nota")
        End If
        End Set
    End Property
#End Region
    ''' <summary>
    ''' Builds a new dictionary on each call, mapping each column name to the declared .NET type of
    ''' its property. It uses the same fifteen keys as the dictionary and reader methods, and its
    ''' initial capacity of 15 equals the entry count, so it never grows.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim result As New Dictionary(Of String, Type)(15)
        result("loyaltycard_detailno") = GetType(Nullable(Of Int32))
        result("customerno") = GetType(Nullable(Of Int32))
        result("datum") = GetType(Nullable(Of DateTime))
        result("invoiceno") = GetType(Nullable(Of Int32))
        result("invoice_amount") = GetType(Decimal)
        result("points") = GetType(Decimal)
        result("auditno") = GetType(Nullable(Of Int32))
        result("edit_date") = GetType(Nullable(Of DateTime))
        result("editempcode") = GetType(String)
        result("dbcode") = GetType(String)
        result("name") = GetType(String)
        result("repempcode") = GetType(String)
        result("cardname") = GetType(String)
        result("creditnoteno") = GetType(Nullable(Of Int32))
        result("nota") = GetType(String)
        Return result
    End Function
    ''' <summary>
    ''' Copies values straight into the fields and bypasses the setters, so PropertyHasChanged is
    ''' not raised. A key missing from dict leaves that field as it was, so a partial dictionary
    ''' updates only the columns it names.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = false)
        ' Reused for every lookup, because each TryGetValue overwrites it.
        Dim obj As Object = Nothing
        ' Never assigned, so it holds an empty Nullable. It becomes the result when the entry is
        ' present but Nothing.
        Dim def_loyaltycard_detailno as Nullable(Of Int32)
        If dict.TryGetValue("loyaltycard_detailno", obj) Then
            ' DBNull from a data source and a plain Nothing both end up as an empty value, through
            ' different branches.
            If obj Is DbNull.Value Then
                _loyaltycard_detailno = Nothing
            Else
                ' DirectCast needs obj to be exactly a boxed Int32. A boxed Int64, a boxed Int16
                ' or a numeric string throws InvalidCastException instead of being converted.
                _loyaltycard_detailno = If(obj Is Nothing, def_loyaltycard_detailno, DirectCast(obj, Nullable(Of Int32)))
            End If
        End If
        Dim def_customerno as Nullable(Of Int32)
        If dict.TryGetValue("customerno", obj) Then
            If obj Is DbNull.Value Then
                _customerno = Nothing
            Else
                _customerno = If(obj Is Nothing, def_customerno, DirectCast(obj, Nullable(Of Int32)))
            End If
        End If
        Dim def_datum as Nullable(Of DateTime)
        If dict.TryGetValue("datum", obj) Then
            If obj Is DbNull.Value Then
                _datum = Nothing
            Else
                _datum = If(obj Is Nothing, def_datum, DirectCast(obj, Nullable(Of DateTime)))
            End If
        End If
        Dim def_invoiceno as Nullable(Of Int32)
        If dict.TryGetValue("invoiceno", obj) Then
            If obj Is DbNull.Value Then
                _invoiceno = Nothing
            Else
                _invoiceno = If(obj Is Nothing, def_invoiceno, DirectCast(obj, Nullable(Of Int32)))
            End If
        End If
        If dict.TryGetValue("invoice_amount", obj) Then
            If obj Is DbNull.Value Then
                ' Nothing converts to 0 for Decimal, so a DBNull amount becomes 0 rather than an
                ' empty value.
                _invoice_amount = Nothing
            Else
                ' Unlike the DirectCast used for the nullable columns, CType converts. A boxed
                ' Int32 7 becomes 7D, the string "7.5" becomes 7.5D under the current culture, and
                ' a Nothing entry becomes 0. A value that cannot be converted throws.
                _invoice_amount = CType(obj, Decimal)
            End If
        End If
        If dict.TryGetValue("points", obj) Then
            If obj Is DbNull.Value Then
                _points = Nothing
            Else
                _points = CType(obj, Decimal)
            End If
        End If
        Dim def_auditno as Nullable(Of Int32)
        If dict.TryGetValue("auditno", obj) Then
            If obj Is DbNull.Value Then
                _auditno = Nothing
            Else
                _auditno = If(obj Is Nothing, def_auditno, DirectCast(obj, Nullable(Of Int32)))
            End If
        End If
        Dim def_edit_date as Nullable(Of DateTime)
        If dict.TryGetValue("edit_date", obj) Then
            If obj Is DbNull.Value Then
                _edit_date = Nothing
            Else
                _edit_date = If(obj Is Nothing, def_edit_date, DirectCast(obj, Nullable(Of DateTime)))
            End If
        End If
        If dict.TryGetValue("editempcode", obj) Then
            If obj Is DbNull.Value Then
                _editempcode = Nothing
            Else
                ' CType to String converts non-string values as well, so a boxed Int32 42 becomes
                ' "42".
                _editempcode = CType(obj, String)
            End If
        End If
        If dict.TryGetValue("dbcode", obj) Then
            If obj Is DbNull.Value Then
                _dbcode = Nothing
            Else
                _dbcode = CType(obj, String)
            End If
        End If
        If dict.TryGetValue("name", obj) Then
            If obj Is DbNull.Value Then
                _name = Nothing
            Else
                _name = CType(obj, String)
            End If
        End If
        If dict.TryGetValue("repempcode", obj) Then
            If obj Is DbNull.Value Then
                _repempcode = Nothing
            Else
                _repempcode = CType(obj, String)
            End If
        End If
        If dict.TryGetValue("cardname", obj) Then
            If obj Is DbNull.Value Then
                _cardname = Nothing
            Else
                _cardname = CType(obj, String)
            End If
        End If
        Dim def_creditnoteno as Nullable(Of Int32)
        If dict.TryGetValue("creditnoteno", obj) Then
            If obj Is DbNull.Value Then
                _creditnoteno = Nothing
            Else
                _creditnoteno = If(obj Is Nothing, def_creditnoteno, DirectCast(obj, Nullable(Of Int32)))
            End If
        End If
        If dict.TryGetValue("nota", obj) Then
            If obj Is DbNull.Value Then
                _nota = Nothing
            Else
                _nota = CType(obj, String)
            End If
        End If
    End Sub
    
    ''' <summary>
    ''' Returns the raw fields, not the properties. An empty nullable boxes to Nothing rather than
    ''' DBNull, and _FromDictionary maps that back to an empty value through its def_ locals, so a
    ''' round trip keeps every field. Decimals are always present as numbers.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim result As New Dictionary(Of String, Object)(15)
        result("loyaltycard_detailno") = _loyaltycard_detailno
        result("customerno") = _customerno
        result("datum") = _datum
        result("invoiceno") = _invoiceno
        result("invoice_amount") = _invoice_amount
        result("points") = _points
        result("auditno") = _auditno
        result("edit_date") = _edit_date
        result("editempcode") = _editempcode
        result("dbcode") = _dbcode
        result("name") = _name
        result("repempcode") = _repempcode
        result("cardname") = _cardname
        result("creditnoteno") = _creditnoteno
        result("nota") = _nota
        Return result
    End Function
    
    ''' <summary>
    ''' colidx maps the lowercase names used here to reader ordinals, so its keys must match them,
    ''' either exactly or through a case-insensitive comparer. A name it lacks leaves that field
    ''' untouched. Only the current row is read, because this method never advances the reader, and
    ''' fields are written without notifications.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        Dim ordinal As Integer = 0
        If colidx.TryGetValue("loyaltycard_detailno", ordinal) Then
            ' NULL is tested before calling the typed getter, which expects a value to be present.
            If reader.IsDBNull(ordinal) Then
                _loyaltycard_detailno = Nothing
            Else
                ' GetInt32 expects the column to come back as a 32-bit integer. Whether other
                ' numeric types are accepted depends on the provider, because no conversion is
                ' done here.
                _loyaltycard_detailno = reader.GetInt32(ordinal)
            End If
        End If
        If colidx.TryGetValue("customerno", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _customerno = Nothing
            Else
                _customerno = reader.GetInt32(ordinal)
            End If
        End If
        If colidx.TryGetValue("datum", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _datum = Nothing
            Else
                _datum = reader.GetDateTime(ordinal)
            End If
        End If
        If colidx.TryGetValue("invoiceno", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _invoiceno = Nothing
            Else
                _invoiceno = reader.GetInt32(ordinal)
            End If
        End If
        If colidx.TryGetValue("invoice_amount", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                ' A NULL decimal column reads as 0, the same as in _FromDictionary.
                _invoice_amount = Nothing
            Else
                _invoice_amount = reader.GetDecimal(ordinal)
            End If
        End If
        If colidx.TryGetValue("points", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _points = Nothing
            Else
                _points = reader.GetDecimal(ordinal)
            End If
        End If
        If colidx.TryGetValue("auditno", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _auditno = Nothing
            Else
                _auditno = reader.GetInt32(ordinal)
            End If
        End If
        If colidx.TryGetValue("edit_date", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _edit_date = Nothing
            Else
               _edit_date = reader.GetDateTime(ordinal)
            End If
        End If
        If colidx.TryGetValue("editempcode", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _editempcode = Nothing
            Else
                _editempcode = reader.GetString(ordinal)
            End If
        End If
        If colidx.TryGetValue("dbcode", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _dbcode = Nothing
            Else
                _dbcode = reader.GetString(ordinal)
            End If
        End If
        If colidx.TryGetValue("name", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _name = Nothing
            Else
                _name = reader.GetString(ordinal)
            End If
        End If
        If colidx.TryGetValue("repempcode", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _repempcode = Nothing
            Else
                _repempcode = reader.GetString(ordinal)
            End If
        End If
        If colidx.TryGetValue("cardname", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _cardname = Nothing
            Else
                _cardname = reader.GetString(ordinal)
            End If
        End If
        If colidx.TryGetValue("creditnoteno", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _creditnoteno = Nothing
            Else
                _creditnoteno = reader.GetInt32(ordinal)
            End If
        End If
        If colidx.TryGetValue("nota", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _nota = Nothing
            Else
                _nota = reader.GetString(ordinal)
            End If
        End If
    End Sub
    ''' <summary>
    ''' The SQL sits in the CDATA section of an XML literal so it can span lines without escaping,
    ''' and element.Value returns only the text inside the sql tags. Every join is LEFT, so each
    ''' detail row appears even when its employee, customer or card type is missing, with those
    ''' columns NULL. If a join key matches several rows, the detail row repeats once per match.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __SQL_Select_All As String
        Get
            ' EMPLOYEES is joined twice, as emp_edit on EDIT_USERNO and as emp_rep on REPNO. The
            ' AS aliases give the two EMPCODE columns the distinct names editempcode and
            ' repempcode, which _FromSQLReader looks up.
            Dim element As XElement = <sql><![CDATA[SELECT
  DB_LOYALTYCARD_DETAIL.LOYALTYCARD_DETAILNO,
  DB_LOYALTYCARD_DETAIL.CUSTOMERNO,
  DB_LOYALTYCARD_DETAIL.DATUM,
  DB_LOYALTYCARD_DETAIL.INVOICENO,
  DB_LOYALTYCARD_DETAIL.INVOICE_AMOUNT,
  DB_LOYALTYCARD_DETAIL.POINTS,
  DB_LOYALTYCARD_DETAIL.AUDITNO,
  DB_LOYALTYCARD_DETAIL.EDIT_DATE,
  emp_edit.EMPCODE AS editempcode,
  DBMASTER.DBCODE,
  DBMASTER.NAME,
  emp_rep.EMPCODE AS repempcode,
  DB_LOYALTYCARD_TYPE.CARDNAME,
  db_loyaltycard_detail.creditnoteno,
  DB_LOYALTYCARD_DETAIL.NOTA 
FROM
  DB_LOYALTYCARD_DETAIL
  LEFT JOIN EMPLOYEES emp_edit ON DB_LOYALTYCARD_DETAIL.EDIT_USERNO = emp_edit.EMPNO
  LEFT JOIN EMPLOYEES emp_rep ON DB_LOYALTYCARD_DETAIL.REPNO = emp_rep.EMPNO
  LEFT JOIN DBMASTER ON DB_LOYALTYCARD_DETAIL.CUSTOMERNO = DBMASTER.CUSTNO
  LEFT JOIN DB_LOYALTYCARD_TYPE ON DBMASTER.LOYALTYCARD_TYPENO = DB_LOYALTYCARD_TYPE.LOYALTYCARD_TYPENO]]></sql>
            Return element.Value
        End Get
    End Property
    ''' <summary>
    ''' Wraps the full select as a derived table, so count(*) counts exactly the rows
    ''' __SQL_Select_All returns, including repeats caused by the joins. The inner text is a copy,
    ''' so any edit to one query must be repeated in the other.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __SQL_Count_All As String
        Get
            Dim element As XElement = <sql><![CDATA[SELECT count(*) FROM (SELECT
  DB_LOYALTYCARD_DETAIL.LOYALTYCARD_DETAILNO,
  DB_LOYALTYCARD_DETAIL.CUSTOMERNO,
  DB_LOYALTYCARD_DETAIL.DATUM,
  DB_LOYALTYCARD_DETAIL.INVOICENO,
  DB_LOYALTYCARD_DETAIL.INVOICE_AMOUNT,
  DB_LOYALTYCARD_DETAIL.POINTS,
  DB_LOYALTYCARD_DETAIL.AUDITNO,
  DB_LOYALTYCARD_DETAIL.EDIT_DATE,
  emp_edit.EMPCODE AS editempcode,
  DBMASTER.DBCODE,
  DBMASTER.NAME,
  emp_rep.EMPCODE AS repempcode,
  DB_LOYALTYCARD_TYPE.CARDNAME,
  db_loyaltycard_detail.creditnoteno,
  DB_LOYALTYCARD_DETAIL.NOTA 
FROM
  DB_LOYALTYCARD_DETAIL
  LEFT JOIN EMPLOYEES emp_edit ON DB_LOYALTYCARD_DETAIL.EDIT_USERNO = emp_edit.EMPNO
  LEFT JOIN EMPLOYEES emp_rep ON DB_LOYALTYCARD_DETAIL.REPNO = emp_rep.EMPNO
  LEFT JOIN DBMASTER ON DB_LOYALTYCARD_DETAIL.CUSTOMERNO = DBMASTER.CUSTNO
  LEFT JOIN DB_LOYALTYCARD_TYPE ON DBMASTER.LOYALTYCARD_TYPENO = DB_LOYALTYCARD_TYPE.LOYALTYCARD_TYPENO)]]></sql>
            Return element.Value
        End Get
    End Property
End Class
''' <summary>
''' A query whose generic argument names customer_loyalty_lookup as its row type. The code here adds
''' only construction and a one-shot All helper.
''' </summary>
Public Class customer_loyalty_lookup_qry
    Inherits MelreDorQuery(Of customer_loyalty_lookup)
    Public Sub New(ddx As MelreDorContext)
        MyBase.New(ddx)
        ' Assigned after MyBase.New, so the flag is already set on every instance before Run is
        ' called.
        _readonly_fast_mode = True
    End Sub
    ''' <summary>
    ''' Builds a new query on the given context, runs it once and returns its List. Run must happen
    ''' before List is read, and this helper keeps that order.
    ''' </summary>
    Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of customer_loyalty_lookup)
        Dim obj As New customer_loyalty_lookup_qry(ddx)
        obj.Run()
        Return obj.List
    End Function
End Class
End Namespace
