' Runs a read-only grouped query that returns one row per preferred supplier and purchaser, with
' stock quantities summed over the items that have something to order.
' supplier_withstock_to_order_qry extends MelreDorQuery for the row type, and its shared All
' method builds, runs and returns the result list. Each row is a supplier_withstock_to_order,
' filled from a data reader through _FromSQLReader using a map of column names to ordinals, or
' from and to a dictionary. The row type maps to no table and has no primary key, so it only gives
' the aggregate result a shape. Its property setters raise PropertyHasChanged only when the new
' value differs from the held one.
Imports System.Runtime.Serialization

Namespace Queries
Public Class supplier_withstock_to_order_qry
    Inherits MelreDorQuery(Of supplier_withstock_to_order)

    ''' <summary>
    ''' Hands the context to the base query and sets the base's _readonly_fast_mode flag; these
    ''' grouped rows have no key that could be written back.
    ''' </summary>
    Public Sub New(ByVal ddx As MelreDorContext)
        MyBase.New(ddx)
        _readonly_fast_mode = True
    End Sub

    ''' <summary>
    ''' Builds a query on the given context, calls Run, and only then reads List, so the returned
    ''' list holds the rows of that run.
    ''' </summary>
    Public Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of supplier_withstock_to_order)
        Dim qry As New supplier_withstock_to_order_qry(ddx)
        qry.Run()
        Return qry.List
    End Function

End Class

''' <summary>
''' One aggregated row of __SQL_Select_All, with a field for each of the 13 selected columns;
''' _Fields, _FromDictionary, _ToDictionary, _FromSQLReader and both SQL texts must all change
''' together when a column is added or renamed.
''' </summary>
Public Class supplier_withstock_to_order
    Inherits DDBaseGeneric(Of supplier_withstock_to_order)
    ''' <summary>
    ''' Returns a fixed string, left out of serialization like the other double-underscore members.
    ''' </summary>
    <IgnoreDataMember()> Public ReadOnly Property __qhash As String
        Get
            Return "844c675050650b7b6e94b29422005f06cabc667e"
        End Get
    End Property
    ''' <summary>
    ''' Nothing here means the row is tied to no table, only to the grouped query.
    ''' </summary>
    <IgnoreDataMember()> Public Overrides ReadOnly Property __table As String
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' The getter always gives Nothing and the setter discards what it is given, because a supplier
    ''' group has no single key; __pkcolname below likewise names no key column.
    ''' </summary>
    <IgnoreDataMember()> Public Overrides Property __primarykey As Object
        Get
            Return Nothing
        End Get
        Set(value As Object)
        End Set
    End Property
    <IgnoreDataMember()> Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return ""
        End Get
    End Property



    ''' <summary>
    ''' A Nothing value counts as a change only if a value was held; otherwise Equals compares with
    ''' the held value, so held 5 set to 5 raises no event, while held 5 set to Nothing does.
    ''' </summary>
    <DataMember()> Public Overridable Property itemcount As Integer?
        Get
            Return _itemcount
        End Get
        Set(ByVal value As Integer?)
            Dim changed = False
            If Not value.HasValue Then
                If _itemcount.HasValue Then changed = True
            ElseIf Not value.Equals(_itemcount) Then
                changed = True
            End If
            If changed Then
                _itemcount = value
                PropertyHasChanged("itemcount")
            End If
        End Set
    End Property
    Private _itemcount As Integer?

    ''' <summary>
    ''' Decimal setters compare with &lt;&gt;, which ignores scale, so setting 10.00 over a held
    ''' 10.0 raises no PropertyHasChanged.
    ''' </summary>
    <DataMember()> Public Overridable Property reorderlevelqty As Decimal
        Get
            Return _reorderlevelqty
        End Get
        Set(ByVal value As Decimal)
            Dim changed = False
            If _reorderlevelqty <> value Then changed = True
            If changed Then
                _reorderlevelqty = value
                PropertyHasChanged("reorderlevelqty")
            End If
        End Set
    End Property
    Private _reorderlevelqty As Decimal

    ''' <summary>
    ''' Same nullable check as itemcount; holds the supplier's CRMASTER.CREDITORNO group key.
    ''' </summary>
    <DataMember()> Public Overridable Property creditorno As Integer?
        Get
            Return _creditorno
        End Get
        Set(ByVal value As Integer?)
            Dim changed = False
            If Not value.HasValue Then
                If _creditorno.HasValue Then changed = True
            ElseIf Not value.Equals(_creditorno) Then
                changed = True
            End If
            If changed Then
                _creditorno = value
                PropertyHasChanged("creditorno")
            End If
        End Set
    End Property
    Private _creditorno As Integer?

    ''' <summary>
    ''' The Nothing case is tested first so that Equals is never called on a null value; Equals
    ''' compares ordinally and case-sensitively, so "abc" over a held "ABC" counts as a change.
    ''' </summary>
    <DataMember()> Public Overridable Property crcode As String
        Get
            Return _crcode
        End Get
        Set(ByVal value As String)
            Dim changed = False
            If value Is Nothing Then
                If _crcode IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_crcode) Then
                changed = True
            End If
            If changed Then
                _crcode = value
                PropertyHasChanged("crcode")
            End If
        End Set
    End Property
    Private _crcode As String

    <DataMember()> Public Overridable Property nametrading As String
        Get
            Return _nametrading
        End Get
        Set(ByVal value As String)
            Dim changed = False
            If value Is Nothing Then
                If _nametrading IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_nametrading) Then
                changed = True
            End If
            If changed Then
                _nametrading = value
                PropertyHasChanged("nametrading")
            End If
        End Set
    End Property
    Private _nametrading As String

    ''' <summary>
    ''' Comes from the left-joined employee row, so it is Nothing when the supplier has no matching
    ''' purchaser.
    ''' </summary>
    <DataMember()> Public Overridable Property purchaser_empcode As String
        Get
            Return _purchaser_empcode
        End Get
        Set(ByVal value As String)
            Dim changed = False
            If value Is Nothing Then
                If _purchaser_empcode IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_purchaser_empcode) Then
                changed = True
            End If
            If changed Then
                _purchaser_empcode = value
                PropertyHasChanged("purchaser_empcode")
            End If
        End Set
    End Property
    Private _purchaser_empcode As String

    ''' <summary>
    ''' Holds the group's sum of STMASTER.REORDERQTYMANUAL.
    ''' </summary>
    <DataMember()> Public Overridable Property manualqty As Decimal
        Get
            Return _manualqty
        End Get
        Set(ByVal value As Decimal)
            Dim changed = False
            If _manualqty <> value Then changed = True
            If changed Then
                _manualqty = value
                PropertyHasChanged("manualqty")
            End If
        End Set
    End Property
    Private _manualqty As Decimal

    <DataMember()> Public Overridable Property onorderqty As Decimal
        Get
            Return _onorderqty
        End Get
        Set(ByVal value As Decimal)
            Dim changed = False
            If _onorderqty <> value Then changed = True
            If changed Then
                _onorderqty = value
                PropertyHasChanged("onorderqty")
            End If
        End Set
    End Property
    Private _onorderqty As Decimal

    <DataMember()> Public Overridable Property instock As Decimal
        Get
            Return _instock
        End Get
        Set(ByVal value As Decimal)
            Dim changed = False
            If _instock <> value Then changed = True
            If changed Then
                _instock = value
                PropertyHasChanged("instock")
            End If
        End Set
    End Property
    Private _instock As Decimal

    <DataMember()> Public Overridable Property available As Decimal
        Get
            Return _available
        End Get
        Set(ByVal value As Decimal)
            Dim changed = False
            If _available <> value Then changed = True
            If changed Then
                _available = value
                PropertyHasChanged("available")
            End If
        End Set
    End Property
    Private _available As Decimal

    ''' <summary>
    ''' Unlike the other sums, this one is taken from STOCK_SUPPLIER.NEXT_ORDER_QTY on the
    ''' preferred-supplier link, not from STMASTER.
    ''' </summary>
    <DataMember()> Public Overridable Property orderqty As Decimal
        Get
            Return _orderqty
        End Get
        Set(ByVal value As Decimal)
            Dim changed = False
            If _orderqty <> value Then changed = True
            If changed Then
                _orderqty = value
                PropertyHasChanged("orderqty")
            End If
        End Set
    End Property
    Private _orderqty As Decimal

    <DataMember()> Public Overridable Property sugreorderqty As Decimal
        Get
            Return _sugreorderqty
        End Get
        Set(ByVal value As Decimal)
            Dim changed = False
            If _sugreorderqty <> value Then changed = True
            If changed Then
                _sugreorderqty = value
                PropertyHasChanged("sugreorderqty")
            End If
        End Set
    End Property
    Private _sugreorderqty As Decimal

    <DataMember()> Public Overridable Property suggested_static_order_qty As Decimal
        Get
            Return _suggested_static_order_qty
        End Get
        Set(ByVal value As Decimal)
            Dim changed = False
            If _suggested_static_order_qty <> value Then changed = True
            If changed Then
                _suggested_static_order_qty = value
                PropertyHasChanged("suggested_static_order_qty")
            End If
        End Set
    End Property
    Private _suggested_static_order_qty As Decimal


    ''' <summary>
    ''' Lists the same 13 column names and CLR types as the properties, with the capacity preset to
    ''' that count.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim d = New Dictionary(Of String, Type)(13)
        d("itemcount") = GetType(Integer?)
        d("reorderlevelqty") = GetType(Decimal)
        d("creditorno") = GetType(Integer?)
        d("crcode") = GetType(String)
        d("nametrading") = GetType(String)
        d("purchaser_empcode") = GetType(String)
        d("manualqty") = GetType(Decimal)
        d("onorderqty") = GetType(Decimal)
        d("instock") = GetType(Decimal)
        d("available") = GetType(Decimal)
        d("orderqty") = GetType(Decimal)
        d("sugreorderqty") = GetType(Decimal)
        d("suggested_static_order_qty") = GetType(Decimal)
        Return d
    End Function
    ''' <summary>
    ''' Writes the backing fields directly, so no PropertyHasChanged is raised, and a key missing
    ''' from dict leaves its field as it was; a value that CType cannot convert to the field's type
    ''' throws.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        Dim o As Object = Nothing
        If dict.TryGetValue("itemcount", o) Then
            ' DBNull leaves the nullable itemcount with no value, but on the Decimal fields below
            ' the same Nothing assignment stores 0.
            If o Is DBNull.Value Then _itemcount = Nothing Else _itemcount = CType(o, Integer?)
        End If
        If dict.TryGetValue("reorderlevelqty", o) Then
            If o Is DBNull.Value Then _reorderlevelqty = Nothing Else _reorderlevelqty = CType(o, Decimal)
        End If
        If dict.TryGetValue("creditorno", o) Then
            If o Is DBNull.Value Then _creditorno = Nothing Else _creditorno = CType(o, Integer?)
        End If
        If dict.TryGetValue("crcode", o) Then
            If o Is DBNull.Value Then _crcode = Nothing Else _crcode = CType(o, String)
        End If
        If dict.TryGetValue("nametrading", o) Then
            If o Is DBNull.Value Then _nametrading = Nothing Else _nametrading = CType(o, String)
        End If
        If dict.TryGetValue("purchaser_empcode", o) Then
            If o Is DBNull.Value Then _purchaser_empcode = Nothing Else _purchaser_empcode = CType(o, String)
        End If
        If dict.TryGetValue("manualqty", o) Then
            If o Is DBNull.Value Then _manualqty = Nothing Else _manualqty = CType(o, Decimal)
        End If
        If dict.TryGetValue("onorderqty", o) Then
            If o Is DBNull.Value Then _onorderqty = Nothing Else _onorderqty = CType(o, Decimal)
        End If
        If dict.TryGetValue("instock", o) Then
            If o Is DBNull.Value Then _instock = Nothing Else _instock = CType(o, Decimal)
        End If
        If dict.TryGetValue("available", o) Then
            If o Is DBNull.Value Then _available = Nothing Else _available = CType(o, Decimal)
        End If
        If dict.TryGetValue("orderqty", o) Then
            If o Is DBNull.Value Then _orderqty = Nothing Else _orderqty = CType(o, Decimal)
        End If
        If dict.TryGetValue("sugreorderqty", o) Then
            If o Is DBNull.Value Then _sugreorderqty = Nothing Else _sugreorderqty = CType(o, Decimal)
        End If
        If dict.TryGetValue("suggested_static_order_qty", o) Then
            If o Is DBNull.Value Then _suggested_static_order_qty = Nothing Else _suggested_static_order_qty = CType(o, Decimal)
        End If

    End Sub
    ''' <summary>
    ''' Boxes the current fields under the same 13 names; an Integer? with no value goes in as
    ''' Nothing, not DBNull, and _FromDictionary reads that back as no value again.
    ''' </summary>
    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        Dim d = New Dictionary(Of String, Object)(13)
        d("itemcount") = _itemcount
        d("reorderlevelqty") = _reorderlevelqty
        d("creditorno") = _creditorno
        d("crcode") = _crcode
        d("nametrading") = _nametrading
        d("purchaser_empcode") = _purchaser_empcode
        d("manualqty") = _manualqty
        d("onorderqty") = _onorderqty
        d("instock") = _instock
        d("available") = _available
        d("orderqty") = _orderqty
        d("sugreorderqty") = _sugreorderqty
        d("suggested_static_order_qty") = _suggested_static_order_qty
        Return d
    End Function
    ''' <summary>
    ''' colidx maps lower-case column names to reader ordinals, and a name missing from it is
    ''' skipped, leaving its field untouched; IsDBNull is checked before each typed getter because
    ''' those getters cannot return a null column.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
        Dim i As Integer = 0
        If colidx.TryGetValue("itemcount", i) Then
            ' GetInt32 expects the provider's count result to be a 32-bit integer; a null column
            ' leaves the field with no value, whereas a null Decimal column below stores 0.
            If reader.IsDBNull(i) Then _itemcount = Nothing Else _itemcount = reader.GetInt32(i)
        End If
        If colidx.TryGetValue("reorderlevelqty", i) Then
            If reader.IsDBNull(i) Then _reorderlevelqty = Nothing Else _reorderlevelqty = reader.GetDecimal(i)
        End If
        If colidx.TryGetValue("creditorno", i) Then
            If reader.IsDBNull(i) Then _creditorno = Nothing Else _creditorno = reader.GetInt32(i)
        End If
        If colidx.TryGetValue("crcode", i) Then
            If reader.IsDBNull(i) Then _crcode = Nothing Else _crcode = reader.GetString(i)
        End If
        If colidx.TryGetValue("nametrading", i) Then
            If reader.IsDBNull(i) Then _nametrading = Nothing Else _nametrading = reader.GetString(i)
        End If
        If colidx.TryGetValue("purchaser_empcode", i) Then
            If reader.IsDBNull(i) Then _purchaser_empcode = Nothing Else _purchaser_empcode = reader.GetString(i)
        End If
        If colidx.TryGetValue("manualqty", i) Then
            If reader.IsDBNull(i) Then _manualqty = Nothing Else _manualqty = reader.GetDecimal(i)
        End If
        If colidx.TryGetValue("onorderqty", i) Then
            If reader.IsDBNull(i) Then _onorderqty = Nothing Else _onorderqty = reader.GetDecimal(i)
        End If
        If colidx.TryGetValue("instock", i) Then
            If reader.IsDBNull(i) Then _instock = Nothing Else _instock = reader.GetDecimal(i)
        End If
        If colidx.TryGetValue("available", i) Then
            If reader.IsDBNull(i) Then _available = Nothing Else _available = reader.GetDecimal(i)
        End If
        If colidx.TryGetValue("orderqty", i) Then
            If reader.IsDBNull(i) Then _orderqty = Nothing Else _orderqty = reader.GetDecimal(i)
        End If
        If colidx.TryGetValue("sugreorderqty", i) Then
            If reader.IsDBNull(i) Then _sugreorderqty = Nothing Else _sugreorderqty = reader.GetDecimal(i)
        End If
        If colidx.TryGetValue("suggested_static_order_qty", i) Then
            If reader.IsDBNull(i) Then _suggested_static_order_qty = Nothing Else _suggested_static_order_qty = reader.GetDecimal(i)
        End If
    End Sub

    ''' <summary>
    ''' Joins each stock item to its supplier links and suppliers, keeping only preferred links,
    ''' non-service and non-NSI items, and rows where at least one of NEXT_ORDER_QTY, sugreorderqty
    ''' or suggested_static_order_qty is positive. The employee join is a left join, so suppliers
    ''' without a purchaser still appear with a null empcode. Example: two qualifying items for one
    ''' supplier, with NEXT_ORDER_QTY 3 and 0, the second having sugreorderqty 5, give ItemCount 2,
    ''' OrderQty 3 and sugreorderqty 5.
    ''' </summary>
    <IgnoreDataMember()> Public Overrides ReadOnly Property __SQL_Select_All As String
        Get
            Return <sql><![CDATA[SELECT
  Count(STMASTER.STOCKNO) AS ItemCount,
  Sum(STMASTER.REORDERLEVEL) AS ReorderLevelQty,
  CRMASTER.CREDITORNO,
  CRMASTER.CRCODE,
  CRMASTER.NAMETRADING,              
  emp_purchaser.empcode as purchaser_empcode,
  Sum(STMASTER.REORDERQTYMANUAL) AS ManualQty,
  Sum(STMASTER.ONORDER) AS OnOrderQty,
  Sum(STMASTER.INSTOCK) AS InStock,
  Sum(STMASTER.STOCK_AVAILABLE) AS Available,
  sum(STOCK_SUPPLIER.NEXT_ORDER_QTY) as OrderQty,
  sum(STMASTER.sugreorderqty) as sugreorderqty,
sum( stmaster.suggested_static_order_qty) as suggested_static_order_qty
FROM
  STMASTER
  INNER JOIN STOCK_SUPPLIER ON STOCK_SUPPLIER.STOCKNO = STMASTER.STOCKNO
  INNER JOIN CRMASTER ON STOCK_SUPPLIER.SUPPLIERNO = CRMASTER.CREDITORNO
  left join EMPLOYEES emp_purchaser on (CRMASTER.PURCHASER_EMPLOYEENO = emp_purchaser.EMPNO)
WHERE
  (STMASTER.SERVICEITEM = 0 and STMASTER.NSIITEM = 0)   
  and
  (        
  STOCK_SUPPLIER.NEXT_ORDER_QTY > 0
  or  
  STMASTER.sugreorderqty > 0
  or
 stmaster.suggested_static_order_qty > 0

  )AND
  STOCK_SUPPLIER.IS_PREFERRED_SUPPLIER = 1
GROUP BY
  CRMASTER.CREDITORNO,
  CRMASTER.CRCODE,
  CRMASTER.NAMETRADING,
  emp_purchaser.empcode]]></sql>.Value
        End Get
    End Property

    ''' <summary>
    ''' Wraps the same grouped select as a derived table and counts its rows, giving the number of
    ''' supplier groups rather than stock items; the inner text must stay identical to
    ''' __SQL_Select_All.
    ''' </summary>
    <IgnoreDataMember()> Public Overrides ReadOnly Property __SQL_Count_All As String
        Get
            Return <sql><![CDATA[SELECT count(*) FROM (SELECT
  Count(STMASTER.STOCKNO) AS ItemCount,
  Sum(STMASTER.REORDERLEVEL) AS ReorderLevelQty,
  CRMASTER.CREDITORNO,
  CRMASTER.CRCODE,
  CRMASTER.NAMETRADING,              
  emp_purchaser.empcode as purchaser_empcode,
  Sum(STMASTER.REORDERQTYMANUAL) AS ManualQty,
  Sum(STMASTER.ONORDER) AS OnOrderQty,
  Sum(STMASTER.INSTOCK) AS InStock,
  Sum(STMASTER.STOCK_AVAILABLE) AS Available,
  sum(STOCK_SUPPLIER.NEXT_ORDER_QTY) as OrderQty,
  sum(STMASTER.sugreorderqty) as sugreorderqty,
sum( stmaster.suggested_static_order_qty) as suggested_static_order_qty
FROM
  STMASTER
  INNER JOIN STOCK_SUPPLIER ON STOCK_SUPPLIER.STOCKNO = STMASTER.STOCKNO
  INNER JOIN CRMASTER ON STOCK_SUPPLIER.SUPPLIERNO = CRMASTER.CREDITORNO
  left join EMPLOYEES emp_purchaser on (CRMASTER.PURCHASER_EMPLOYEENO = emp_purchaser.EMPNO)
WHERE
  (STMASTER.SERVICEITEM = 0 and STMASTER.NSIITEM = 0)   
  and
  (        
  STOCK_SUPPLIER.NEXT_ORDER_QTY > 0
  or  
  STMASTER.sugreorderqty > 0
  or
 stmaster.suggested_static_order_qty > 0

  )AND
  STOCK_SUPPLIER.IS_PREFERRED_SUPPLIER = 1
GROUP BY
  CRMASTER.CREDITORNO,
  CRMASTER.CRCODE,
  CRMASTER.NAMETRADING,
  emp_purchaser.empcode)]]></sql>.Value()
        End Get
    End Property

End Class
End Namespace
