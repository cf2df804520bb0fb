' Represents one row of a read-only report that joins gift voucher transactions to their voucher
' and to the invoice or credit note each belongs to. The two SQL properties give the row query and
' a matching count query. Rows are filled either by _FromSQLReader, which reads columns by
' ordinal, or by _FromDictionary, and _ToDictionary emits the same eleven keys. Both loaders write
' the backing fields directly, while the public setters call PropertyHasChanged only on a real
' change. The rows describe query output rather than a writable table, since there is no table,
' key or key column.
Imports System
Imports System.DBNull
Imports System.Nullable
Imports System.Linq
Imports System.Collections.Generic
Imports System.Runtime.Serialization


Namespace Queries
  
  ''' <summary>
  ''' Each of the eleven columns has a backing field, a change-tracking property and an entry in
  ''' _Fields, _ToDictionary and both loaders, so adding a column means touching all five places
  ''' plus both SQL texts.
  ''' </summary>
  Public Class invoice_giftvoucher_transactions : Inherits DDBaseGeneric(Of invoice_giftvoucher_transactions)
      
    ''' <summary>
    ''' IgnoreDataMember keeps these metadata properties out of data-contract serialization, unlike
    ''' the DataMember columns below.
    ''' </summary>
    <IgnoreDataMember()> _
    Public ReadOnly Property __qhash() As String
      Get
        Return "2725d0b77dfb21cae1d002ca23cbdbfd87d60158"
      End Get
    End Property
  
    ''' <summary>
    ''' No single table backs these rows; they come from the join in __SQL_Select_All.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
      Get
        Return Nothing
      End Get
    End Property
  
    ''' <summary>
    ''' The key always reads as Nothing and the setter discards whatever is assigned, so rows of
    ''' this query carry no identity.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
      Get
        Return Nothing
      End Get
      Set(value As Object)
      End Set
    End Property
  
    ''' <summary>
    ''' Empty name, matching the absent key above.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
      Get
        Return ""
      End Get
    End Property
  
  
    Private _giftvoucherno As Nullable(Of Int64)
    <DataMember()> _
    Public Overridable Property giftvoucherno() As Nullable(Of Int64)
      Get
        Return _giftvoucherno
      End Get
      Set( value As Nullable(Of Int64))
        ' A non-null value counts as a change when Equals differs from the stored one; Nothing
        ' counts only if a value is stored. Assigning 42 twice raises one notification, and
        ' assigning Nothing to an empty field raises none.
        Dim chg As Boolean = False
        If Not value Is Nothing Then
          If Not value.Equals(_giftvoucherno) Then chg = True
        Else
          If _giftvoucherno.HasValue Then chg = True
        End If
        If chg = True Then
          _giftvoucherno = value
          ' The field already holds the new value when PropertyHasChanged runs, so handlers that
          ' read the property see it.
          PropertyHasChanged("giftvoucherno")
        End If
      End Set
    End Property
  
  
    Private _voucherno As String
    <DataMember()> _
    Public Overridable Property voucherno() As String
      Get
        Return _voucherno
      End Get
      Set( value As String)
        ' String Equals is ordinal and case-sensitive, so changing "ab" to "AB" notifies, while
        ' Nothing over Nothing does not.
        Dim chg As Boolean = False
        If Not value Is Nothing Then
          If Not value.Equals(_voucherno) Then chg = True
        Else
          If _voucherno IsNot Nothing Then chg = True
        End If
        If chg = True Then
          _voucherno = value
          PropertyHasChanged("voucherno")
        End If
      End Set
    End Property
  
  
    Private _balance As Decimal
    <DataMember()> _
    Public Overridable Property balance() As Decimal
      Get
        Return _balance
      End Get
      Set( value As Decimal)
        Dim chg As Boolean = False
        ' This parses as (_balance = value) = False, a not-equal test. Decimal equality is
        ' numeric, so changing 10.0 to 10.00 raises no notification even though the scale differs.
        If _balance = value = False Then
          chg = True
        End If
        If chg = True Then
          _balance = value
          PropertyHasChanged("balance")
        End If
      End Set
    End Property
  
  
    Private _is_promotional As Boolean
    <DataMember()> _
    Public Overridable Property is_promotional() As Boolean
      Get
        Return _is_promotional
      End Get
      Set( value As Boolean)
        Dim chg As Boolean = False
        ' Same not-equal test as balance; only a flip between True and False notifies.
        If _is_promotional = value = False Then
          chg = True
        End If
        If chg = True Then
          _is_promotional = value
          PropertyHasChanged("is_promotional")
        End If
      End Set
    End Property
  
  
    Private _expiry_date As Nullable(Of Date)
    <DataMember()> _
    Public Overridable Property expiry_date() As Nullable(Of Date)
      Get
        Return _expiry_date
      End Get
      Set( value As Nullable(Of Date))
        Dim chg As Boolean = False
        If Not value Is Nothing Then
          ' Nullable Date equality compares the two instants to the tick, so a value that differs
          ' only in time of day still counts as a change.
          If Not value.Equals(_expiry_date) Then chg = True
        Else
          If _expiry_date.HasValue Then chg = True
        End If
        If chg = True Then
          _expiry_date = value
          PropertyHasChanged("expiry_date")
        End If
      End Set
    End Property
  
  
    Private _giftvouchertransno As Nullable(Of Int64)
    <DataMember()> _
    Public Overridable Property giftvouchertransno() As Nullable(Of Int64)
      Get
        Return _giftvouchertransno
      End Get
      Set( value As Nullable(Of Int64))
        Dim chg As Boolean = False
        If Not value Is Nothing Then
          If Not value.Equals(_giftvouchertransno) Then chg = True
        Else
          If _giftvouchertransno.HasValue Then chg = True
        End If
        If chg = True Then
          _giftvouchertransno = value
          PropertyHasChanged("giftvouchertransno")
        End If
      End Set
    End Property
  
  
    Private _invoiceno As Nullable(Of Int32)
    <DataMember()> _
    Public Overridable Property invoiceno() As Nullable(Of Int32)
      Get
        Return _invoiceno
      End Get
      Set( value As Nullable(Of Int32))
        Dim chg As Boolean = False
        If Not value Is Nothing Then
          If Not value.Equals(_invoiceno) Then chg = True
        Else
          If _invoiceno.HasValue Then chg = True
        End If
        If chg = True Then
          _invoiceno = value
          PropertyHasChanged("invoiceno")
        End If
      End Set
    End Property
  
  
    Private _creditnoteno As Nullable(Of Int32)
    <DataMember()> _
    Public Overridable Property creditnoteno() As Nullable(Of Int32)
      Get
        Return _creditnoteno
      End Get
      Set( value As Nullable(Of Int32))
        Dim chg As Boolean = False
        If Not value Is Nothing Then
          If Not value.Equals(_creditnoteno) Then chg = True
        Else
          If _creditnoteno.HasValue Then chg = True
        End If
        If chg = True Then
          _creditnoteno = value
          PropertyHasChanged("creditnoteno")
        End If
      End Set
    End Property
  
  
    Private _amount As Decimal
    <DataMember()> _
    Public Overridable Property amount() As Decimal
      Get
        Return _amount
      End Get
      Set( value As Decimal)
        Dim chg As Boolean = False
        If _amount = value = False Then
          chg = True
        End If
        If chg = True Then
          _amount = value
          PropertyHasChanged("amount")
        End If
      End Set
    End Property
  
  
    Private _transactiondate As Nullable(Of Date)
    <DataMember()> _
    Public Overridable Property transactiondate() As Nullable(Of Date)
      Get
        Return _transactiondate
      End Get
      Set( value As Nullable(Of Date))
        Dim chg As Boolean = False
        If Not value Is Nothing Then
          If Not value.Equals(_transactiondate) Then chg = True
        Else
          If _transactiondate.HasValue Then chg = True
        End If
        If chg = True Then
          _transactiondate = value
          PropertyHasChanged("transactiondate")
        End If
      End Set
    End Property
  
  
    Private _auditno As Nullable(Of Int32)
    <DataMember()> _
    Public Overridable Property auditno() As Nullable(Of Int32)
      Get
        Return _auditno
      End Get
      Set( value As Nullable(Of Int32))
        Dim chg As Boolean = False
        If Not value Is Nothing Then
          If Not value.Equals(_auditno) Then chg = True
        Else
          If _auditno.HasValue Then chg = True
        End If
        If chg = True Then
          _auditno = value
          PropertyHasChanged("auditno")
        End If
      End Set
    End Property
  
  
    ''' <summary>
    ''' Maps each column name to the CLR type its field holds, using the same keys as _ToDictionary
    ''' and the loaders; the capacity of 11 matches the column count. Being Shared and Shadows, it
    ''' hides any same-named base member rather than overriding it.
    ''' </summary>
    Private Shared Shadows Function _Fields() As Dictionary(Of String, Type )
      Dim tdict As New Dictionary(Of String, Type)(11)
      
      tdict("giftvoucherno") = GetType(Nullable(Of Int64))
      tdict("voucherno") = GetType(String)
      tdict("balance") = GetType(Decimal)
      tdict("is_promotional") = GetType(Boolean)
      tdict("expiry_date") = GetType(Nullable(Of Date))
      tdict("giftvouchertransno") = GetType(Nullable(Of Int64))
      tdict("invoiceno") = GetType(Nullable(Of Int32))
      tdict("creditnoteno") = GetType(Nullable(Of Int32))
      tdict("amount") = GetType(Decimal)
      tdict("transactiondate") = GetType(Nullable(Of Date))
      tdict("auditno") = GetType(Nullable(Of Int32))
      
      Return tdict
    End Function
    
    ''' <summary>
    ''' Copies values straight into the backing fields, bypassing the setters, so no
    ''' PropertyHasChanged fires. A missing key leaves its field as it was, and DBNull clears it,
    ''' which for Decimal means 0 and for Boolean False.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
      Dim oval As Object = Nothing
      
      ' This empty nullable is the result for a key present with Nothing; giftvouchertransno
      ' reuses it, since both columns are Int64?.
      Dim zgiftvoucherno As Nullable(Of Int64) = New Nullable(Of Int64)() 'nullable value type
      
      If dict.TryGetValue("giftvoucherno", oval) Then
        If oval Is DBNull.Value Then
          _giftvoucherno = Nothing
        Else
          ' DirectCast unboxes only an exact boxed Int64 or Nothing; a boxed Int32 or a string
          ' throws InvalidCastException, unlike the CStr, CDec and CBool conversions used for the
          ' other columns.
          _giftvoucherno = If(oval Is Nothing, zgiftvoucherno, DirectCast(oval, Nullable(Of Int64)))
        End If
      End If
            
      If dict.TryGetValue("voucherno", oval) Then
        If oval Is DBNull.Value Then
          _voucherno = Nothing
        Else
          ' CStr converts whatever arrives, so a numeric 123 becomes "123".
          _voucherno = CStr(oval)
        End If
      End If
            
      If dict.TryGetValue("balance", oval) Then
        If oval Is DBNull.Value Then
          ' Assigning Nothing gives Decimal's default 0, so a DBNull balance cannot be told apart
          ' from a zero balance.
          _balance = Nothing
        Else
          _balance = CDec(oval)
        End If
      End If
            
      If dict.TryGetValue("is_promotional", oval) Then
        If oval Is DBNull.Value Then
          _is_promotional = Nothing
        Else
          _is_promotional = CBool(oval)
        End If
      End If
            
      ' The empty Date? is reused for transactiondate as well.
      Dim zexpiry_date As Nullable(Of Date) = New Nullable(Of Date)() 'nullable value type
      
      If dict.TryGetValue("expiry_date", oval) Then
        If oval Is DBNull.Value Then
          _expiry_date = Nothing
        Else
          _expiry_date = If(oval Is Nothing, zexpiry_date, DirectCast(oval, Nullable(Of Date)))
        End If
      End If
            
      If dict.TryGetValue("giftvouchertransno", oval) Then
        If oval Is DBNull.Value Then
          _giftvouchertransno = Nothing
        Else
          _giftvouchertransno = If(oval Is Nothing, zgiftvoucherno, DirectCast(oval, Nullable(Of Int64)))
        End If
      End If
            
      ' The empty Int32? is shared by invoiceno, creditnoteno and auditno.
      Dim zinvoiceno As Nullable(Of Int32) = New Nullable(Of Int32)() 'nullable value type
      
      If dict.TryGetValue("invoiceno", oval) Then
        If oval Is DBNull.Value Then
          _invoiceno = Nothing
        Else
          _invoiceno = If(oval Is Nothing, zinvoiceno, DirectCast(oval, Nullable(Of Int32)))
        End If
      End If
            
      If dict.TryGetValue("creditnoteno", oval) Then
        If oval Is DBNull.Value Then
          _creditnoteno = Nothing
        Else
          _creditnoteno = If(oval Is Nothing, zinvoiceno, DirectCast(oval, Nullable(Of Int32)))
        End If
      End If
            
      If dict.TryGetValue("amount", oval) Then
        If oval Is DBNull.Value Then
          _amount = Nothing
        Else
          _amount = CDec(oval)
        End If
      End If
            
      If dict.TryGetValue("transactiondate", oval) Then
        If oval Is DBNull.Value Then
          _transactiondate = Nothing
        Else
          _transactiondate = If(oval Is Nothing, zexpiry_date, DirectCast(oval, Nullable(Of Date)))
        End If
      End If
            
      If dict.TryGetValue("auditno", oval) Then
        If oval Is DBNull.Value Then
          _auditno = Nothing
        Else
          _auditno = If(oval Is Nothing, zinvoiceno, DirectCast(oval, Nullable(Of Int32)))
        End If
      End If
    End Sub
    
    
    ''' <summary>
    ''' Boxes each field under its column key. An empty nullable boxes to Nothing, not DBNull, and
    ''' _FromDictionary maps Nothing back to an empty nullable, so a round trip keeps nulls; Decimal
    ''' and Boolean always yield a value.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
      Dim dict As New Dictionary(Of String, Object)(11)
      
      dict("giftvoucherno") = _giftvoucherno
      dict("voucherno") = _voucherno
      dict("balance") = _balance
      dict("is_promotional") = _is_promotional
      dict("expiry_date") = _expiry_date
      dict("giftvouchertransno") = _giftvouchertransno
      dict("invoiceno") = _invoiceno
      dict("creditnoteno") = _creditnoteno
      dict("amount") = _amount
      dict("transactiondate") = _transactiondate
      dict("auditno") = _auditno
      
      Return dict
    End Function
    
    ''' <summary>
    ''' colidx maps column names to reader ordinals, and a name absent from it leaves that field
    ''' untouched. Each present column is tested with IsDBNull first, because the typed getters
    ''' cannot return null. Fields are written directly, so no change notifications fire.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
      Dim ord As Integer = 0
      
      If colidx.TryGetValue("giftvoucherno", ord) Then
        If reader.IsDBNull(ord) Then
          _giftvoucherno = Nothing
        Else
          ' GetInt64 needs the column to come back as a 64-bit integer, while invoiceno,
          ' creditnoteno and auditno use GetInt32, so the database column types must match these
          ' getters.
          _giftvoucherno = reader.GetInt64(ord)
        End If
      End If
          
      If colidx.TryGetValue("voucherno", ord) Then
        If reader.IsDBNull(ord) Then
          _voucherno = Nothing
        Else
          _voucherno = reader.GetString(ord)
        End If
      End If
          
      If colidx.TryGetValue("balance", ord) Then
        If reader.IsDBNull(ord) Then
          ' DBNull again collapses to 0 here, as in _FromDictionary.
          _balance = Nothing
        Else
          _balance = reader.GetDecimal(ord)
        End If
      End If
          
      If colidx.TryGetValue("is_promotional", ord) Then
        If reader.IsDBNull(ord) Then
          _is_promotional = Nothing
        Else
          _is_promotional = reader.GetBoolean(ord)
        End If
      End If
          
      If colidx.TryGetValue("expiry_date", ord) Then
        If reader.IsDBNull(ord) Then
          _expiry_date = Nothing
        Else
          _expiry_date = reader.GetDateTime(ord)
        End If
      End If
          
      If colidx.TryGetValue("giftvouchertransno", ord) Then
        If reader.IsDBNull(ord) Then
          _giftvouchertransno = Nothing
        Else
          _giftvouchertransno = reader.GetInt64(ord)
        End If
      End If
          
      If colidx.TryGetValue("invoiceno", ord) Then
        If reader.IsDBNull(ord) Then
          _invoiceno = Nothing
        Else
          _invoiceno = reader.GetInt32(ord)
        End If
      End If
          
      If colidx.TryGetValue("creditnoteno", ord) Then
        If reader.IsDBNull(ord) Then
          _creditnoteno = Nothing
        Else
          _creditnoteno = reader.GetInt32(ord)
        End If
      End If
          
      If colidx.TryGetValue("amount", ord) Then
        If reader.IsDBNull(ord) Then
          _amount = Nothing
        Else
          _amount = reader.GetDecimal(ord)
        End If
      End If
          
      If colidx.TryGetValue("transactiondate", ord) Then
        If reader.IsDBNull(ord) Then
          _transactiondate = Nothing
        Else
          _transactiondate = reader.GetDateTime(ord)
        End If
      End If
          
      If colidx.TryGetValue("auditno", ord) Then
        If reader.IsDBNull(ord) Then
          _auditno = Nothing
        Else
          _auditno = reader.GetInt32(ord)
        End If
      End If
            
    End Sub

    
    ''' <summary>
    ''' Returns one row per gift voucher transaction. The inner join drops transactions whose
    ''' voucher row is missing. The left joins keep transactions tied to neither an invoice nor a
    ''' credit note, which then get null transactiondate and auditno. coalesce takes the invoice's
    ''' date and audit number first and falls back to the credit note's, so a transaction with
    ''' invoice 5 and no credit note reports invoice 5's date.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __SQL_Select_All() As String
      Get
        Return <sql><![CDATA[select 
INV_GIFT_VOUCHER.GIFTVOUCHERNO,
INV_GIFT_VOUCHER.voucherno,
INV_GIFT_VOUCHER.balance,
INV_GIFT_VOUCHER.IS_PROMOTIONAL,
INV_GIFT_VOUCHER.EXPIRY_DATE,
INV_GIFT_VOUCHER_TRANSACTION.GIFTVOUCHERTRANSNO,
INV_GIFT_VOUCHER_TRANSACTION.INVOICENO,
INV_GIFT_VOUCHER_TRANSACTION.CREDITNOTENO,
INV_GIFT_VOUCHER_TRANSACTION.AMOUNT,
coalesce(inv_invoice.INVOICEDATE,INV_CREDITNOTE.CREDITNOTEDATE) as transactiondate,
coalesce(inv_invoice.auditno,INV_CREDITNOTE.auditno) as auditno
from INV_GIFT_VOUCHER_TRANSACTION
inner join INV_GIFT_VOUCHER on (INV_GIFT_VOUCHER_TRANSACTION.GIFTVOUCHERNO = INV_GIFT_VOUCHER.GIFTVOUCHERNO)
left join inv_invoice on (INV_GIFT_VOUCHER_TRANSACTION.INVOICENO = inv_invoice.INVOICENO)
left join INV_CREDITNOTE on (INV_GIFT_VOUCHER_TRANSACTION.CREDITNOTENO = INV_CREDITNOTE.CREDITNOTENO)
]]></sql>.Value
      End Get
    End Property
      
    ''' <summary>
    ''' Wraps the select text unchanged as a subquery, so the count equals the rows __SQL_Select_All
    ''' returns; any edit to one query must be copied into the other.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __SQL_Count_All() As String
      Get
        Return <sql><![CDATA[SELECT count(*) FROM (select 
INV_GIFT_VOUCHER.GIFTVOUCHERNO,
INV_GIFT_VOUCHER.voucherno,
INV_GIFT_VOUCHER.balance,
INV_GIFT_VOUCHER.IS_PROMOTIONAL,
INV_GIFT_VOUCHER.EXPIRY_DATE,
INV_GIFT_VOUCHER_TRANSACTION.GIFTVOUCHERTRANSNO,
INV_GIFT_VOUCHER_TRANSACTION.INVOICENO,
INV_GIFT_VOUCHER_TRANSACTION.CREDITNOTENO,
INV_GIFT_VOUCHER_TRANSACTION.AMOUNT,
coalesce(inv_invoice.INVOICEDATE,INV_CREDITNOTE.CREDITNOTEDATE) as transactiondate,
coalesce(inv_invoice.auditno,INV_CREDITNOTE.auditno) as auditno
from INV_GIFT_VOUCHER_TRANSACTION
inner join INV_GIFT_VOUCHER on (INV_GIFT_VOUCHER_TRANSACTION.GIFTVOUCHERNO = INV_GIFT_VOUCHER.GIFTVOUCHERNO)
left join inv_invoice on (INV_GIFT_VOUCHER_TRANSACTION.INVOICENO = inv_invoice.INVOICENO)
left join INV_CREDITNOTE on (INV_GIFT_VOUCHER_TRANSACTION.CREDITNOTENO = INV_CREDITNOTE.CREDITNOTENO)
)]]></sql>.Value
      End Get
    End Property
    
  End Class  
    
End Namespace
