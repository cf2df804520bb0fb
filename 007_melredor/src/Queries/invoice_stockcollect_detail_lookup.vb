' Holds one row of a query that joins invoices with their detail lines, stock items and the latest
' stock collection of each invoice, giving per line how much is still to collect. A row is loaded
' either from an IDataReader, through a map of column name to ordinal, or from a name/value
' dictionary. Both loaders write the backing fields directly, so neither raises change
' notifications; the public setters call PropertyHasChanged only when the value really differs.
' _ToDictionary emits the same twelve keys the loaders read, and the select and count SQL are
' exposed as text properties.
Imports System.Data
Imports System.Xml.Linq
Imports System.Runtime.Serialization

Namespace Queries
Public Class invoice_stockcollect_detail_lookup
    Inherits DDBaseGeneric(Of invoice_stockcollect_detail_lookup)

    ''' <summary>
    ''' Returns a fixed string. IgnoreDataMember keeps it, like the other double-underscore members,
    ''' out of data-contract serialization.
    ''' </summary>
    <IgnoreDataMember> Public ReadOnly Property __qhash As String
        Get
            Return "9a54bc0a3bf00bc4e8457838669845cb7f1f024e"
        End Get
    End Property

    ''' <summary>
    ''' Reports no table name, no primary key value and an empty key column name, so the type is
    ''' bound to no single table; its rows come from the joined query in __SQL_Select_All.
    ''' </summary>
    <IgnoreDataMember> Public Overrides ReadOnly Property __table() As String
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' The setter discards what it is given, so the getter still returns Nothing after any
    ''' assignment.
    ''' </summary>
    <IgnoreDataMember> Public Overrides Property __primarykey As Object
        Get
            Return Nothing
        End Get
        Set(value As Object)

        End Set
    End Property

    <IgnoreDataMember> Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return ""
        End Get
    End Property


    ''' <summary>
    ''' DataMember includes each column property in data-contract serialization. The nullable type
    ''' lets an invoice-less row (NULL invoiceno) stay distinct from a real number.
    ''' </summary>
    <DataMember> Public Overridable Property invoiceno() As Nullable(Of Integer)
        Get
            Return _invoiceno
        End Get
        Set(value As Nullable(Of Integer))
            ' For nullables, a null value counts as a change only if a value was stored; otherwise
            ' Nullable.Equals compares. Setting 5 over Nothing or Nothing over 5 notifies, 5 over
            ' 5 does not.
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _invoiceno.HasValue Then changed = True
            ElseIf Not value.Equals(_invoiceno) Then
                changed = True
            End If
            ' The field is updated before PropertyHasChanged, so a handler that reads the property
            ' sees the new value.
            If changed Then
                _invoiceno = value
                PropertyHasChanged("invoiceno")
            End If
        End Set
    End Property
    Private _invoiceno As Nullable(Of Integer)

    ''' <summary>
    ''' Taken from the invoice header, so every detail line of one invoice carries the same flag. A
    ''' database NULL loads as False.
    ''' </summary>
    <DataMember> Public Overridable Property is_stock_collected() As Boolean
        Get
            Return _is_stock_collected
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If _is_stock_collected <> value Then changed = True

            If changed Then
                _is_stock_collected = value
                PropertyHasChanged("is_stock_collected")
            End If
        End Set
    End Property
    Private _is_stock_collected As Boolean

    <DataMember> Public Overridable Property invoicedate() As Nullable(Of Date)
        Get
            Return _invoicedate
        End Get
        Set(value As Nullable(Of Date))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _invoicedate.HasValue Then changed = True
            ElseIf Not value.Equals(_invoicedate) Then
                changed = True
            End If
            If changed Then
                _invoicedate = value
                PropertyHasChanged("invoicedate")
            End If
        End Set
    End Property
    Private _invoicedate As Nullable(Of Date)

    ''' <summary>
    ''' A database NULL loads as 0, so a zero here cannot tell an empty column from a real zero
    ''' quantity.
    ''' </summary>
    <DataMember> Public Overridable Property quantity() As Decimal
        Get
            Return _quantity
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If (_quantity <> value) Then changed = True

            If changed Then
                _quantity = value
                PropertyHasChanged("quantity")
            End If
        End Set
    End Property
    Private _quantity As Decimal

    <DataMember> Public Overridable Property quantity_collected() As Decimal
        Get
            Return _quantity_collected
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If (_quantity_collected <> value) Then changed = True

            If changed Then
                _quantity_collected = value
                PropertyHasChanged("quantity_collected")
            End If
        End Set
    End Property
    Private _quantity_collected As Decimal

    <DataMember> Public Overridable Property quantity_creditnoted() As Decimal
        Get
            Return _quantity_creditnoted
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If (_quantity_creditnoted <> value) Then changed = True

            If changed Then
                _quantity_creditnoted = value
                PropertyHasChanged("quantity_creditnoted")
            End If
        End Set
    End Property
    Private _quantity_creditnoted As Decimal

    <DataMember> Public Overridable Property stcode() As String
        Get
            Return _stcode
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            ' String.Equals compares ordinally and case-sensitively, so changing only the letter
            ' case still counts as a change and notifies.
            If value Is Nothing Then
                If Not _stcode Is Nothing Then changed = True
            ElseIf Not value.Equals(_stcode) Then
                changed = True
            End If
            If changed Then
                _stcode = value
                PropertyHasChanged("stcode")
            End If
        End Set
    End Property
    Private _stcode As String

    <DataMember> Public Overridable Property description1() As String
        Get
            Return _description1
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If Not _description1 Is Nothing Then changed = True
            ElseIf Not value.Equals(_description1) Then
                changed = True
            End If
            If changed Then
                _description1 = value
                PropertyHasChanged("description1")
            End If
        End Set
    End Property
    Private _description1 As String

    ''' <summary>
    ''' Computed in SQL as quantity minus quantity_creditnoted minus quantity_collected: 10
    ''' invoiced, 2 credited and 3 collected gives 5. If any operand is NULL the SQL result is NULL,
    ''' which both loaders turn into 0. Setting it here does not touch the other three quantities.
    ''' </summary>
    <DataMember> Public Overridable Property quantity_tocollect() As Decimal
        Get
            Return _quantity_tocollect
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If (_quantity_tocollect <> value) Then changed = True

            If changed Then
                _quantity_tocollect = value
                PropertyHasChanged("quantity_tocollect")
            End If
        End Set
    End Property
    Private _quantity_tocollect As Decimal

    ''' <summary>
    ''' Largest collection number among collection details linked to any line of this invoice, so
    ''' all lines of one invoice share it. Nothing when the invoice has no collection.
    ''' </summary>
    <DataMember> Public Overridable Property last_collectionno() As Nullable(Of Integer)
        Get
            Return _last_collectionno
        End Get
        Set(value As Nullable(Of Integer))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _last_collectionno.HasValue Then changed = True
            ElseIf Not value.Equals(_last_collectionno) Then
                changed = True
            End If
            If changed Then
                _last_collectionno = value
                PropertyHasChanged("last_collectionno")
            End If
        End Set
    End Property
    Private _last_collectionno As Nullable(Of Integer)

    ''' <summary>
    ''' Date of the collection named by last_collectionno, not of the latest collection of this
    ''' particular line.
    ''' </summary>
    <DataMember> Public Overridable Property last_collectiondate() As Nullable(Of Date)
        Get
            Return _last_collectiondate
        End Get
        Set(value As Nullable(Of Date))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _last_collectiondate.HasValue Then changed = True
            ElseIf Not value.Equals(_last_collectiondate) Then
                changed = True
            End If
            If changed Then
                _last_collectiondate = value
                PropertyHasChanged("last_collectiondate")
            End If
        End Set
    End Property
    Private _last_collectiondate As Nullable(Of Date)

    ''' <summary>
    ''' Employee code of the employee recorded on that last collection. Nothing when there is no
    ''' collection or it has no employee.
    ''' </summary>
    <DataMember> Public Overridable Property collectempcode() As String
        Get
            Return _collectempcode
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If Not _collectempcode Is Nothing Then changed = True
            ElseIf Not value.Equals(_collectempcode) Then
                changed = True
            End If
            If changed Then
                _collectempcode = value
                PropertyHasChanged("collectempcode")
            End If
        End Set
    End Property
    Private _collectempcode As String

''' <summary>
''' Maps each of the twelve column names to the CLR type of its property. The names match the keys
''' used by _FromDictionary, _ToDictionary and _FromSQLReader, and the aliases in the SQL, so a new
''' column has to be added to all of them together.
''' </summary>
Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' The capacity of 12 equals the number of entries, so the dictionary never resizes while
        ' it is filled.
        Dim dict As New Dictionary(Of String, Type)(12)
        dict("invoiceno") = GetType(Nullable(Of Integer))
        dict("is_stock_collected") = GetType(Boolean)
        dict("invoicedate") = GetType(Nullable(Of Date))
        dict("quantity") = GetType(Decimal)
        dict("quantity_collected") = GetType(Decimal)
        dict("quantity_creditnoted") = GetType(Decimal)
        dict("stcode") = GetType(String)
        dict("description1") = GetType(String)
        dict("quantity_tocollect") = GetType(Decimal)
        dict("last_collectionno") = GetType(Nullable(Of Integer))
        dict("last_collectiondate") = GetType(Nullable(Of Date))
        dict("collectempcode") = GetType(String)
        Return dict
    End Function

    ''' <summary>
    ''' Applies only the keys present in dict, so a missing key leaves that field as it was.
    ''' DBNull.Value maps to Nothing for strings and nullables, and to 0 or False for value types.
    ''' Fields are set directly, so no PropertyHasChanged is raised.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        Dim o As Object = Nothing
        If dict.TryGetValue("invoiceno", o) Then
            If o Is System.DBNull.Value Then
                _invoiceno = Nothing
            Else
                ' o is assigned without a cast, relying on Visual Basic's run-time conversion from
                ' Object. A plain Nothing, as written by _ToDictionary, becomes an empty nullable
                ' here; a value that cannot convert throws InvalidCastException.
                _invoiceno = o
            End If
        End If
        If dict.TryGetValue("is_stock_collected", o) Then
            If o Is System.DBNull.Value Then
                ' Unlike the nullable columns, the flag cannot hold null, so DBNull becomes False.
                _is_stock_collected = False
            Else
                _is_stock_collected = o
            End If
        End If
        If dict.TryGetValue("invoicedate", o) Then
            If o Is System.DBNull.Value Then
                _invoicedate = Nothing
            Else
                _invoicedate = o
            End If
        End If
        If dict.TryGetValue("quantity", o) Then
            If o Is System.DBNull.Value Then
                ' DBNull becomes 0, matching the default a Decimal field already has.
                _quantity = 0
            Else
                _quantity = o
            End If
        End If
        If dict.TryGetValue("quantity_collected", o) Then
            If o Is System.DBNull.Value Then
                _quantity_collected = 0
            Else
                _quantity_collected = o
            End If
        End If
        If dict.TryGetValue("quantity_creditnoted", o) Then
            If o Is System.DBNull.Value Then
                _quantity_creditnoted = 0
            Else
                _quantity_creditnoted = o
            End If
        End If
        If dict.TryGetValue("stcode", o) Then
            If o Is System.DBNull.Value Then
                _stcode = Nothing
            Else
                _stcode = o
            End If
        End If
        If dict.TryGetValue("description1", o) Then
            If o Is System.DBNull.Value Then
                _description1 = Nothing
            Else
                _description1 = o
            End If
        End If
        If dict.TryGetValue("quantity_tocollect", o) Then
            If o Is System.DBNull.Value Then
                _quantity_tocollect = 0
            Else
                _quantity_tocollect = o
            End If
        End If
        If dict.TryGetValue("last_collectionno", o) Then
            If o Is System.DBNull.Value Then
                _last_collectionno = Nothing
            Else
                _last_collectionno = o
            End If
        End If
        If dict.TryGetValue("last_collectiondate", o) Then
            If o Is System.DBNull.Value Then
                _last_collectiondate = Nothing
            Else
                _last_collectiondate = o
            End If
        End If
        If dict.TryGetValue("collectempcode", o) Then
            If o Is System.DBNull.Value Then
                _collectempcode = Nothing
            Else
                _collectempcode = o
            End If
        End If
    End Sub

    ''' <summary>
    ''' Empty nullables and Nothing strings go in as Nothing, not DBNull.Value. _FromDictionary then
    ''' takes its else branch, where Nothing converts back to an empty nullable or Nothing string,
    ''' so a round trip restores every field.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(12)
        dict("invoiceno") = _invoiceno
        dict("is_stock_collected") = _is_stock_collected
        dict("invoicedate") = _invoicedate
        dict("quantity") = _quantity
        dict("quantity_collected") = _quantity_collected
        dict("quantity_creditnoted") = _quantity_creditnoted
        dict("stcode") = _stcode
        dict("description1") = _description1
        dict("quantity_tocollect") = _quantity_tocollect
        dict("last_collectionno") = _last_collectionno
        dict("last_collectiondate") = _last_collectiondate
        dict("collectempcode") = _collectempcode
        Return dict
    End Function

    ''' <summary>
    ''' colidx maps a column name to its ordinal in reader, which must already sit on a row. A name
    ''' absent from colidx leaves that field unchanged, so a narrower result set still loads. Each
    ''' present column is tested with IsDBNull before its typed getter is called.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        Dim ord As Integer = 0
    If colidx.TryGetValue("invoiceno", ord) Then
            If reader.IsDBNull(ord) Then
                _invoiceno = Nothing
            Else
                ' GetInt32 serves both invoiceno and last_collectionno; the result is stored into
                ' the nullable field.
                _invoiceno = reader.GetInt32(ord)
        End If
    End If
    If colidx.TryGetValue("is_stock_collected", ord) Then
            If reader.IsDBNull(ord) Then
                ' A NULL flag loads as False, the same rule _FromDictionary applies.
                _is_stock_collected = False
            Else
                _is_stock_collected = reader.GetBoolean(ord)
        End If
    End If
    If colidx.TryGetValue("invoicedate", ord) Then
            If reader.IsDBNull(ord) Then
                _invoicedate = Nothing
            Else
                _invoicedate = reader.GetDateTime(ord)
        End If
    End If
    If colidx.TryGetValue("quantity", ord) Then
            If reader.IsDBNull(ord) Then
                ' NULL quantities load as 0. quantity_tocollect is NULL whenever any of its
                ' operands is, so it lands here as 0 as well.
                _quantity = 0
            Else
                _quantity = reader.GetDecimal(ord)
        End If
    End If
    If colidx.TryGetValue("quantity_collected", ord) Then
            If reader.IsDBNull(ord) Then
                _quantity_collected = 0
            Else
                _quantity_collected = reader.GetDecimal(ord)
        End If
    End If
    If colidx.TryGetValue("quantity_creditnoted", ord) Then
            If reader.IsDBNull(ord) Then
                _quantity_creditnoted = 0
            Else
                _quantity_creditnoted = reader.GetDecimal(ord)
        End If
    End If
    If colidx.TryGetValue("stcode", ord) Then
            If reader.IsDBNull(ord) Then
                _stcode = Nothing
            Else
                _stcode = reader.GetString(ord)
        End If
    End If
    If colidx.TryGetValue("description1", ord) Then
            If reader.IsDBNull(ord) Then
                _description1 = Nothing
            Else
                _description1 = reader.GetString(ord)
        End If
    End If
    If colidx.TryGetValue("quantity_tocollect", ord) Then
            If reader.IsDBNull(ord) Then
                _quantity_tocollect = 0
            Else
                _quantity_tocollect = reader.GetDecimal(ord)
        End If
    End If
    If colidx.TryGetValue("last_collectionno", ord) Then
            If reader.IsDBNull(ord) Then
                _last_collectionno = Nothing
            Else
                _last_collectionno = reader.GetInt32(ord)
        End If
    End If
    If colidx.TryGetValue("last_collectiondate", ord) Then
            If reader.IsDBNull(ord) Then
                _last_collectiondate = Nothing
            Else
                _last_collectiondate = reader.GetDateTime(ord)
        End If
    End If
    If colidx.TryGetValue("collectempcode", ord) Then
            If reader.IsDBNull(ord) Then
                _collectempcode = Nothing
            Else
                _collectempcode = reader.GetString(ord)
        End If
    End If
End Sub

''' <summary>
''' The CTE lastcollection groups collection detail rows by the invoiceno of their detail line and
''' keeps the highest COLLECTIONNO per invoice. The main query starts at INV_INVOICE and left-joins
''' its detail lines, stock items, that last collection, its header and its employee. There is one
''' row per detail line, and an invoice without lines still appears once, with NULL line columns.
''' </summary>
<IgnoreDataMember> Public Overrides ReadOnly Property __SQL_Select_All() As String
    Get
        ' The SQL sits in a CDATA section of an XML literal, so it spans lines and may hold
        ' characters such as < or & without escaping. .Value returns the bare text.
        Dim xml As XElement = <sql><![CDATA[with lastcollection as 
(
select 
max(INV_INVOICE_STOCKCOLLECT_DETAIL.COLLECTIONNO) as last_collectionno,
INV_INVOICE_DETAIL.invoiceno
from INV_INVOICE_STOCKCOLLECT_DETAIL 
left join INV_INVOICE_DETAIL on (INV_INVOICE_STOCKCOLLECT_DETAIL.INV_INVOICE_DETAILNO = INV_INVOICE_DETAIL.INVOICEDETAILNO)
group by INV_INVOICE_DETAIL.invoiceno
)

select
INV_INVOICE.invoiceno,
INV_INVOICE.IS_STOCK_COLLECTED,
INV_INVOICE.INVOICEDATE,
INV_INVOICE_DETAIL.QUANTITY,
INV_INVOICE_DETAIL.QUANTITY_COLLECTED,
INV_INVOICE_DETAIL.QUANTITY_CREDITNOTED,
stmaster.stcode,
stmaster.DESCRIPTION1,
(quantity - quantity_creditnoted - quantity_collected) as quantity_tocollect,
lastcollection.last_collectionno,
INV_INVOICE_STOCKCOLLECT.datum as last_collectiondate,
collectemp.empcode as collectempcode
from
INV_INVOICE
left join INV_INVOICE_DETAIL on (INV_INVOICE_DETAIL.INVOICENO = INV_INVOICE.INVOICENO)
left join stmaster on stmaster.stockno = INV_INVOICE_DETAIL.stockno
left join lastcollection on lastcollection.invoiceno = INV_INVOICE_DETAIL.invoiceno
left join INV_INVOICE_STOCKCOLLECT on INV_INVOICE_STOCKCOLLECT.collectionno = lastcollection.last_collectionno
left join EMPLOYEES as collectemp on INV_INVOICE_STOCKCOLLECT.empno = collectemp.EMPNO   
]]></sql>
        ' A new string is built on every get; the property keeps no cached copy.
        Return xml.Value
    End Get
End Property

''' <summary>
''' Wraps the select query as a derived table and counts its rows. The inner text repeats
''' __SQL_Select_All, so a change to one must be made to both for the count to match the select.
''' </summary>
<IgnoreDataMember> Public Overrides ReadOnly Property __SQL_Count_All() As String
    Get
        Dim xml As XElement = <sql><![CDATA[SELECT count(*) FROM (with lastcollection as 
(
select 
max(INV_INVOICE_STOCKCOLLECT_DETAIL.COLLECTIONNO) as last_collectionno,
INV_INVOICE_DETAIL.invoiceno
from INV_INVOICE_STOCKCOLLECT_DETAIL 
left join INV_INVOICE_DETAIL on (INV_INVOICE_STOCKCOLLECT_DETAIL.INV_INVOICE_DETAILNO = INV_INVOICE_DETAIL.INVOICEDETAILNO)
group by INV_INVOICE_DETAIL.invoiceno
)

select
INV_INVOICE.invoiceno,
INV_INVOICE.IS_STOCK_COLLECTED,
INV_INVOICE.INVOICEDATE,
INV_INVOICE_DETAIL.QUANTITY,
INV_INVOICE_DETAIL.QUANTITY_COLLECTED,
INV_INVOICE_DETAIL.QUANTITY_CREDITNOTED,
stmaster.stcode,
stmaster.DESCRIPTION1,
(quantity - quantity_creditnoted - quantity_collected) as quantity_tocollect,
lastcollection.last_collectionno,
INV_INVOICE_STOCKCOLLECT.datum as last_collectiondate,
collectemp.empcode as collectempcode
from
INV_INVOICE
left join INV_INVOICE_DETAIL on (INV_INVOICE_DETAIL.INVOICENO = INV_INVOICE.INVOICENO)
left join stmaster on stmaster.stockno = INV_INVOICE_DETAIL.stockno
left join lastcollection on lastcollection.invoiceno = INV_INVOICE_DETAIL.invoiceno
left join INV_INVOICE_STOCKCOLLECT on INV_INVOICE_STOCKCOLLECT.collectionno = lastcollection.last_collectionno
left join EMPLOYEES as collectemp on INV_INVOICE_STOCKCOLLECT.empno = collectemp.EMPNO   
)]]></sql>
        ' Returns the count statement as plain text, in the same way as __SQL_Select_All.
        Return xml.Value
    End Get
End Property
End Class
End Namespace
