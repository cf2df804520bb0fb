' Reports stock items on open sales orders whose packed or still-to-pack quantities exceed the
' stock on hand in the sending warehouse, in the order's packing warehouse, or in the item's
' overall stock figure. The query class runs the SQL text exposed by the row class, and each
' result row is filled through _FromSQLReader into a salesorder_packing_issues object held in a
' binding list. The row class also converts to and from a name/value dictionary using the same
' nine field names. Its setters raise PropertyHasChanged only when a value really differs. Rows
' carry no table name or primary key, because each row is a computed group rather than a stored
' record.
Imports System.Runtime.Serialization

Namespace Queries
Public Class salesorder_packing_issues_qry
    Inherits MelreDorQuery(Of salesorder_packing_issues)
    
    Sub New(ddx As MelreDorContext)
        MyBase.New(ddx)
        ' Sets the base class's fast-mode flag right after base construction, so the flag is
        ' already in place before All calls Run.
        _readonly_fast_mode = True
    End Sub 

    ''' <summary>
    ''' Builds a fresh query on each call, runs it, and only then reads List, so the list holds the
    ''' rows produced by that run.
    ''' </summary>
    Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of salesorder_packing_issues)
        Dim qry = new salesorder_packing_issues_qry(ddx)

        qry.Run()

        Return qry.List
    End Function
End Class

''' <summary>
''' One instance per group of the report query: a stock item together with the sending-warehouse and
''' packing-warehouse figures it was grouped by.
''' </summary>
Public Class salesorder_packing_issues
    Inherits DDBaseGeneric(Of salesorder_packing_issues)


#Region " Generated Members "

    <IgnoreDataMember>
    <Newtonsoft.Json.JsonIgnore>
    Public ReadOnly Property __qhash As String
        Get
            ' Constant value returned unchanged on every read; the attributes keep it out of both
            ' DataContract and Json.NET output.
            Return "c11eac5f4c6795736fe41536369aa2ad307d3e1c"
        End Get
    End Property

    <IgnoreDataMember>
    <Newtonsoft.Json.JsonIgnore>
    Public Overrides ReadOnly Property __table As String
        Get
            ' No table name is given, because the row comes from a joined and grouped query rather
            ' than from a single table.
            Return Nothing
        End Get
    End Property

    <IgnoreDataMember>
    <Newtonsoft.Json.JsonIgnore>
    Public Overrides Property __primarykey As Object
        Get
            ' The grouped rows have no key column, so the key reads as Nothing and the key column
            ' name below is empty.
            Return Nothing
        End Get
        Set(ByVal value As Object)
        End Set
    End Property

    <IgnoreDataMember>
    <Newtonsoft.Json.JsonIgnore>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return ""
        End Get
    End Property

    <DataMember>
    Public Overridable Property stcode As String
        Get
            Return _stcode
        End Get
        Set(ByVal value As String)
            ' Check for changes
            Dim changed As Boolean = False
            ' Nothing is tested first because calling Equals on a Nothing value would throw;
            ' assigning Nothing over Nothing therefore counts as no change.
            If value Is Nothing Then
                If _stcode IsNot Nothing Then
                     changed = True
                End If
            Else
                ' String Equals is ordinal and case-sensitive, so changing "abc" to "ABC" counts
                ' as a change and raises the event.
                If Not value.Equals(_stcode) Then
                    changed = True
                End If
            End If

            If changed Then
                _stcode = value
                ' The field is written before PropertyHasChanged so that any listener reading the
                ' property sees the new value.
                PropertyHasChanged("stcode")
            End If
        End Set
    End Property
    Private _stcode As String
    
    <DataMember>
    Public Overridable Property description1 As String
        Get
            Return _description1
        End Get
        Set(ByVal value As String)
            ' Check for changes
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _description1 IsNot Nothing Then
                     changed = True
                End If
            Else
                If Not value.Equals(_description1) Then
                    changed = True
                End If
            End If

            If changed Then
                _description1 = value
                PropertyHasChanged("description1")
            End If
        End Set
    End Property
    Private _description1 As String
    
    <DataMember>
    Public Overridable Property stockno As System.Nullable(Of Long)
        Get
            Return _stockno
        End Get
        Set(ByVal value As System.Nullable(Of Long))
            ' Check for changes
            Dim changed As Boolean = False
            ' HasValue is checked first so clearing an already-empty value is not reported;
            ' setting 5 over an empty value reaches the Equals branch, which returns False and
            ' marks a change.
            If Not value.HasValue Then
                If _stockno.HasValue Then
                     changed = True
                End If
            Else
                If Not value.Equals(_stockno) Then
                    changed = True
                End If
            End If

            If changed Then
                _stockno = value
                PropertyHasChanged("stockno")
            End If
        End Set
    End Property
    Private _stockno As System.Nullable(Of Long)
    
    ''' <summary>
    ''' Sum of the packed quantity across all open order lines in the group.
    ''' </summary>
    <DataMember>
    Public Overridable Property quantity_packed As decimal
        Get
            Return _quantity_packed
        End Get
        Set(ByVal value As decimal)
            ' Check for changes
            Dim changed As Boolean = False
            ' Decimal equality compares numeric value, not scale, so assigning 2.50 over 2.5 is
            ' not a change and raises nothing.
            If Not _quantity_packed = value Then
                changed = True
            End If

            If changed Then
                _quantity_packed = value
                PropertyHasChanged("quantity_packed")
            End If
        End Set
    End Property
    Private _quantity_packed As decimal
    
    ''' <summary>
    ''' Sum of the allocated quantity over the same lines; allocated minus packed is the amount the
    ''' query compares against warehouse and item stock.
    ''' </summary>
    <DataMember>
    Public Overridable Property quantity_allocated As decimal
        Get
            Return _quantity_allocated
        End Get
        Set(ByVal value As decimal)
            ' Check for changes
            Dim changed As Boolean = False
            If Not _quantity_allocated = value Then
                changed = True
            End If

            If changed Then
                _quantity_allocated = value
                PropertyHasChanged("quantity_allocated")
            End If
        End Set
    End Property
    Private _quantity_allocated As decimal
    
    ''' <summary>
    ''' Name of the sending warehouse of the grouped order lines.
    ''' </summary>
    <DataMember>
    Public Overridable Property warehousename As String
        Get
            Return _warehousename
        End Get
        Set(ByVal value As String)
            ' Check for changes
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _warehousename IsNot Nothing Then
                     changed = True
                End If
            Else
                If Not value.Equals(_warehousename) Then
                    changed = True
                End If
            End If

            If changed Then
                _warehousename = value
                PropertyHasChanged("warehousename")
            End If
        End Set
    End Property
    Private _warehousename As String
    
    ''' <summary>
    ''' On-hand quantity of this item at the sending warehouse; it loads as 0 when no level row
    ''' joined, since the SQL yields NULL and the loaders store Nothing into a Decimal.
    ''' </summary>
    <DataMember>
    Public Overridable Property wh_onhand As decimal
        Get
            Return _wh_onhand
        End Get
        Set(ByVal value As decimal)
            ' Check for changes
            Dim changed As Boolean = False
            If Not _wh_onhand = value Then
                changed = True
            End If

            If changed Then
                _wh_onhand = value
                PropertyHasChanged("wh_onhand")
            End If
        End Set
    End Property
    Private _wh_onhand As decimal
    
    ''' <summary>
    ''' On-hand quantity of the item at the order's packing warehouse, with the same NULL-to-zero
    ''' loading as wh_onhand.
    ''' </summary>
    <DataMember>
    Public Overridable Property packing_onhand As decimal
        Get
            Return _packing_onhand
        End Get
        Set(ByVal value As decimal)
            ' Check for changes
            Dim changed As Boolean = False
            If Not _packing_onhand = value Then
                changed = True
            End If

            If changed Then
                _packing_onhand = value
                PropertyHasChanged("packing_onhand")
            End If
        End Set
    End Property
    Private _packing_onhand As decimal
    
    ''' <summary>
    ''' Name of the order's packing warehouse.
    ''' </summary>
    <DataMember>
    Public Overridable Property packing_name As String
        Get
            Return _packing_name
        End Get
        Set(ByVal value As String)
            ' Check for changes
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _packing_name IsNot Nothing Then
                     changed = True
                End If
            Else
                If Not value.Equals(_packing_name) Then
                    changed = True
                End If
            End If

            If changed Then
                _packing_name = value
                PropertyHasChanged("packing_name")
            End If
        End Set
    End Property
    Private _packing_name As String
    
#End Region



#Region " Custom Members (define these in extension module) "

    Public ReadOnly Property IDString As string
        Get
            ' Always Nothing; these rows expose no identifying text.
            Return Nothing
        End Get
    End Property


#End Region

    ''' <summary>
    ''' Name-to-type map of the nine columns, using the same keys as the dictionary and reader
    ''' loaders; stockno is the only nullable value type among them.
    ''' </summary>
    Private Shared Function _Fields() As System.Collections.Generic.Dictionary(Of String, System.Type)
        Return New System.Collections.Generic.Dictionary(Of String, System.Type) from 
            {               
                {"stcode", GetType(string)},
                {"description1", GetType(string)},
                {"stockno", GetType(System.Nullable(Of Long))},
                {"quantity_packed", GetType(decimal)},
                {"quantity_allocated", GetType(decimal)},
                {"warehousename", GetType(string)},
                {"wh_onhand", GetType(decimal)},
                {"packing_onhand", GetType(decimal)},
                {"packing_name", GetType(string)}
            }
    End Function

    ''' <summary>
    ''' Copies values straight into the backing fields, bypassing the setters, so no
    ''' PropertyHasChanged is raised. Keys not present leave their fields as they were, so a partial
    ''' dictionary updates only the fields it names.
    ''' </summary>
    Public Overrides sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)

        Dim _tmp_value As Object = Nothing
        If dict.TryGetValue("stcode", _tmp_value) Then 
            ' DBNull maps to Nothing; for the Decimal fields further down that stores 0, so after
            ' loading a database NULL cannot be told apart from a real zero.
            If _tmp_value Is DBNull.Value Then 
                _stcode = Nothing
                
            Else 
                _stcode = CType(_tmp_value, String)            
            End If
        End If 
        
        If dict.TryGetValue("description1", _tmp_value) Then 
            If _tmp_value Is DBNull.Value Then 
                _description1 = Nothing
                
            Else 
                _description1 = CType(_tmp_value, String)            
            End If
        End If 
        
        If dict.TryGetValue("stockno", _tmp_value) Then 
            If _tmp_value Is DBNull.Value Then 
                _stockno = Nothing
                
            Else 
                _stockno = CType(_tmp_value, System.Nullable(Of Long))            
            End If
        End If 
        
        If dict.TryGetValue("quantity_packed", _tmp_value) Then 
            If _tmp_value Is DBNull.Value Then 
                ' Assigning Nothing to a Decimal stores 0; for example, a NULL sum loads as
                ' quantity_packed = 0.
                _quantity_packed = Nothing
                
            Else 
                _quantity_packed = CType(_tmp_value, decimal)            
            End If
        End If 
        
        If dict.TryGetValue("quantity_allocated", _tmp_value) Then 
            If _tmp_value Is DBNull.Value Then 
                _quantity_allocated = Nothing
                
            Else 
                _quantity_allocated = CType(_tmp_value, decimal)            
            End If
        End If 
        
        If dict.TryGetValue("warehousename", _tmp_value) Then 
            If _tmp_value Is DBNull.Value Then 
                _warehousename = Nothing
                
            Else 
                _warehousename = CType(_tmp_value, String)            
            End If
        End If 
        
        If dict.TryGetValue("wh_onhand", _tmp_value) Then 
            If _tmp_value Is DBNull.Value Then 
                _wh_onhand = Nothing
                
            Else 
                _wh_onhand = CType(_tmp_value, decimal)            
            End If
        End If 
        
        If dict.TryGetValue("packing_onhand", _tmp_value) Then 
            If _tmp_value Is DBNull.Value Then 
                _packing_onhand = Nothing
                
            Else 
                _packing_onhand = CType(_tmp_value, decimal)            
            End If
        End If 
        
        If dict.TryGetValue("packing_name", _tmp_value) Then 
            If _tmp_value Is DBNull.Value Then 
                _packing_name = Nothing
                
            Else 
                _packing_name = CType(_tmp_value, String)            
            End If
        End If 
        
    End sub

    ''' <summary>
    ''' Boxes the backing fields under the same nine keys, so passing the result back to
    ''' _FromDictionary restores an equal row; an empty stockno boxes to Nothing, which converts
    ''' back to an empty Nullable.
    ''' </summary>
    Public Overrides Function _ToDictionary() as System.Collections.Generic.Dictionary(Of String, Object)
        Return New System.Collections.Generic.Dictionary(Of String, Object) from 
            {               
                {"stcode", _stcode},
                {"description1", _description1},
                {"stockno", _stockno},
                {"quantity_packed", _quantity_packed},
                {"quantity_allocated", _quantity_allocated},
                {"warehousename", _warehousename},
                {"wh_onhand", _wh_onhand},
                {"packing_onhand", _packing_onhand},
                {"packing_name", _packing_name}
            }
    End Function

    ''' <summary>
    ''' Fills the fields from the reader's current row, using colidx to find each column's ordinal
    ''' by name; fields whose names are missing from colidx keep their current values.
    ''' </summary>
    Public Overrides sub _FromSQLReader(reader as System.Data.IDataReader, colidx As System.Collections.Generic.Dictionary(Of String, Integer))
        Dim _tmp_i As Integer = 0


        Dim dr As FirebirdSql.Data.FirebirdClient.FbDataReader = reader 

        If colidx.TryGetValue("stcode", _tmp_i) Then 
            ' IsDBNull is checked before each typed getter, because GetString, GetInt64 and
            ' GetDecimal would fail on a NULL column.
            If reader.IsDBNull(_tmp_i) Then 
                _stcode = Nothing
                
            Else 
                _stcode = reader.GetString(_tmp_i)                
            End If   
        End If          
        If colidx.TryGetValue("description1", _tmp_i) Then 
            If reader.IsDBNull(_tmp_i) Then 
                _description1 = Nothing
                
            Else 
                _description1 = reader.GetString(_tmp_i)                
            End If   
        End If          
        If colidx.TryGetValue("stockno", _tmp_i) Then 
            If reader.IsDBNull(_tmp_i) Then 
                _stockno = Nothing
                
            Else 
                ' Read as a 64-bit integer to match the Nullable(Of Long) field.
                _stockno = reader.GetInt64(_tmp_i)                
            End If   
        End If          
        If colidx.TryGetValue("quantity_packed", _tmp_i) Then 
            If reader.IsDBNull(_tmp_i) Then 
                _quantity_packed = Nothing
                
            Else 
                ' The sums arrive as decimals; a NULL sum takes the branch above and is stored as
                ' 0.
                _quantity_packed = reader.GetDecimal(_tmp_i)                
            End If   
        End If          
        If colidx.TryGetValue("quantity_allocated", _tmp_i) Then 
            If reader.IsDBNull(_tmp_i) Then 
                _quantity_allocated = Nothing
                
            Else 
                _quantity_allocated = reader.GetDecimal(_tmp_i)                
            End If   
        End If          
        If colidx.TryGetValue("warehousename", _tmp_i) Then 
            If reader.IsDBNull(_tmp_i) Then 
                _warehousename = Nothing
                
            Else 
                _warehousename = reader.GetString(_tmp_i)                
            End If   
        End If          
        If colidx.TryGetValue("wh_onhand", _tmp_i) Then 
            If reader.IsDBNull(_tmp_i) Then 
                _wh_onhand = Nothing
                
            Else 
                _wh_onhand = reader.GetDecimal(_tmp_i)                
            End If   
        End If          
        If colidx.TryGetValue("packing_onhand", _tmp_i) Then 
            If reader.IsDBNull(_tmp_i) Then 
                _packing_onhand = Nothing
                
            Else 
                _packing_onhand = reader.GetDecimal(_tmp_i)                
            End If   
        End If          
        If colidx.TryGetValue("packing_name", _tmp_i) Then 
            If reader.IsDBNull(_tmp_i) Then 
                _packing_name = Nothing
                
            Else 
                _packing_name = reader.GetString(_tmp_i)                
            End If   
        End If          
    End sub

    
        ''' <summary>
        ''' SQL text for the full report, one result column for each of the nine fields. A missing
        ''' warehouse level row leaves its on-hand NULL, which makes that shortage comparison
        ''' unknown, so the group can then be selected only through one of the other conditions.
        ''' </summary>
        <IgnoreDataMember>
        <Newtonsoft.Json.JsonIgnore>
        Public Overrides ReadOnly Property __SQL_Select_All() as String
            Get
                ' Groups open order lines (not complete, not cancelled) by item and by the
                ' warehouse figures, and sums packed and allocated quantities. Because the WHERE
                ' clause tests STMASTER columns, lines whose item has no STMASTER row drop out,
                ' since NULL = 0 is not true. STMASTER.INSTOCK sits in GROUP BY so HAVING may
                ' compare against it. A group is kept when something is packed or allocated and a
                ' shortage holds: for example, allocated 10 and packed 4 leave 6 to pack, which
                ' exceeds a sending-warehouse on-hand of 5.
                Return "select 
stmaster.stcode,
STMASTER.DESCRIPTION1,
QU_SALES_ORDER_DETAIL.stockno,
sum(QUANTITY_PACKED) as QUANTITY_PACKED,
sum(QU_SALES_ORDER_DETAIL.QUANTITY_ALLOCATED) as QUANTITY_ALLOCATED,
STOCK_WAREHOUSE.NAME as warehousename,
STOCK_WAREHOUSE_LEVEL.QUANTITY_ON_HAND as wh_onhand,
whl_packing.QUANTITY_ON_HAND as packing_onhand,
wh_packing.name as packing_name
from QU_SALES_ORDER_DETAIL
left join QU_SALES_ORDER on (QU_SALES_ORDER_DETAIL.SALESORDERNO = QU_SALES_ORDER.SALESORDERNO)
left join STMASTER on (QU_SALES_ORDER_DETAIL.STOCKNO = STMASTER.STOCKNO)
left join STOCK_WAREHOUSE on (QU_SALES_ORDER_DETAIL.SENDING_WAREHOUSENO = STOCK_WAREHOUSE.WAREHOUSENO)
left join STOCK_WAREHOUSE as wh_packing on (wh_packing.warehouseno = QU_SALES_ORDER.PACKING_WAREHOUSENO)
left join STOCK_WAREHOUSE_LEVEL on (QU_SALES_ORDER_DETAIL.STOCKNO = STOCK_WAREHOUSE_LEVEL.STOCKNO and STOCK_WAREHOUSE_LEVEL.WAREHOUSENO = QU_SALES_ORDER_DETAIL.SENDING_WAREHOUSENO)
left join STOCK_WAREHOUSE_LEVEL as whl_packing on (QU_SALES_ORDER_DETAIL.STOCKNO = whl_packing.STOCKNO and whl_packing.WAREHOUSENO = QU_SALES_ORDER.PACKING_WAREHOUSENO)
WHERE IS_COMPLETE=0 AND IS_CANCELLED=0
  and
  STMASTER.SERVICEITEM = 0  
  and
  STMASTER.IS_DISCOUNT = 0    
  and
  STMASTER.NSIITEM = 0  
--  and
--  stmaster.stcode = 'KOWBHBPBKRH'
group by stmaster.stcode,STMASTER.DESCRIPTION1,QU_SALES_ORDER_DETAIL.stockno,STMASTER.INSTOCK,STOCK_WAREHOUSE.NAME,STOCK_WAREHOUSE_LEVEL.QUANTITY_ON_HAND,whl_packing.QUANTITY_ON_HAND,wh_packing.name
having 
(sum(QUANTITY_PACKED) > 0 OR sum(QU_SALES_ORDER_DETAIL.QUANTITY_ALLOCATED) > 0 )
AND
(
sum(QUANTITY_PACKED) > whl_packing.QUANTITY_ON_HAND
OR sum(QU_SALES_ORDER_DETAIL.QUANTITY_ALLOCATED-QUANTITY_PACKED) > STOCK_WAREHOUSE_LEVEL.QUANTITY_ON_HAND
OR sum(QUANTITY_PACKED) > STMASTER.INSTOCK
or sum(QU_SALES_ORDER_DETAIL.QUANTITY_ALLOCATED-QUANTITY_PACKED) > STMASTER.INSTOCK
)"
            End Get        
        End Property

        <IgnoreDataMember>
        <Newtonsoft.Json.JsonIgnore>
        Public Overrides ReadOnly Property __SQL_Count_All() as String
            Get
                ' Counts the report rows by wrapping the same select as a derived table; any
                ' change to the select text above must be repeated here, or the count and the list
                ' will disagree.
                Return "SELECT count(*) FROM (select 
stmaster.stcode,
STMASTER.DESCRIPTION1,
QU_SALES_ORDER_DETAIL.stockno,
sum(QUANTITY_PACKED) as QUANTITY_PACKED,
sum(QU_SALES_ORDER_DETAIL.QUANTITY_ALLOCATED) as QUANTITY_ALLOCATED,
STOCK_WAREHOUSE.NAME as warehousename,
STOCK_WAREHOUSE_LEVEL.QUANTITY_ON_HAND as wh_onhand,
whl_packing.QUANTITY_ON_HAND as packing_onhand,
wh_packing.name as packing_name
from QU_SALES_ORDER_DETAIL
left join QU_SALES_ORDER on (QU_SALES_ORDER_DETAIL.SALESORDERNO = QU_SALES_ORDER.SALESORDERNO)
left join STMASTER on (QU_SALES_ORDER_DETAIL.STOCKNO = STMASTER.STOCKNO)
left join STOCK_WAREHOUSE on (QU_SALES_ORDER_DETAIL.SENDING_WAREHOUSENO = STOCK_WAREHOUSE.WAREHOUSENO)
left join STOCK_WAREHOUSE as wh_packing on (wh_packing.warehouseno = QU_SALES_ORDER.PACKING_WAREHOUSENO)
left join STOCK_WAREHOUSE_LEVEL on (QU_SALES_ORDER_DETAIL.STOCKNO = STOCK_WAREHOUSE_LEVEL.STOCKNO and STOCK_WAREHOUSE_LEVEL.WAREHOUSENO = QU_SALES_ORDER_DETAIL.SENDING_WAREHOUSENO)
left join STOCK_WAREHOUSE_LEVEL as whl_packing on (QU_SALES_ORDER_DETAIL.STOCKNO = whl_packing.STOCKNO and whl_packing.WAREHOUSENO = QU_SALES_ORDER.PACKING_WAREHOUSENO)
WHERE IS_COMPLETE=0 AND IS_CANCELLED=0
  and
  STMASTER.SERVICEITEM = 0  
  and
  STMASTER.IS_DISCOUNT = 0    
  and
  STMASTER.NSIITEM = 0  
--  and
--  stmaster.stcode = 'KOWBHBPBKRH'
group by stmaster.stcode,STMASTER.DESCRIPTION1,QU_SALES_ORDER_DETAIL.stockno,STMASTER.INSTOCK,STOCK_WAREHOUSE.NAME,STOCK_WAREHOUSE_LEVEL.QUANTITY_ON_HAND,whl_packing.QUANTITY_ON_HAND,wh_packing.name
having 
(sum(QUANTITY_PACKED) > 0 OR sum(QU_SALES_ORDER_DETAIL.QUANTITY_ALLOCATED) > 0 )
AND
(
sum(QUANTITY_PACKED) > whl_packing.QUANTITY_ON_HAND
OR sum(QU_SALES_ORDER_DETAIL.QUANTITY_ALLOCATED-QUANTITY_PACKED) > STOCK_WAREHOUSE_LEVEL.QUANTITY_ON_HAND
OR sum(QUANTITY_PACKED) > STMASTER.INSTOCK
or sum(QU_SALES_ORDER_DETAIL.QUANTITY_ALLOCATED-QUANTITY_PACKED) > STMASTER.INSTOCK
))"
            End Get        
        End Property
End Class
End Namespace
