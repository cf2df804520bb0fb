' Holds one row per stock item from a grouped query over open sales-order lines, plus allocation
' figures worked out from that row and a stock level. Query columns reach the private backing
' fields through _FromSQLReader or _FromDictionary, and _ToDictionary reads them back out using
' the same thirteen keys. Afterwards, one of the TransferFromWarehouseLevel overloads combines
' those columns with a warehouse-level or stock-master row to set instock, QtyLeftToAllocate,
' qty_shortfall and CombinedAllocationNeeded. Callers must set OnOrderAllocationEnabled and
' AllocatedBomComponent before calling a transfer, because both feed its arithmetic and nothing
' recomputes the results later.
Option Explicit On

Imports System.Runtime.Serialization
Imports System.ComponentModel

Namespace Queries

''' <summary>
''' Auto generated model from query: Queries/Sales/sales_order_alloc_stock.sql
''' </summary>
Public Class sales_order_alloc_stock
    Inherits DDBaseGeneric(Of sales_order_alloc_stock)


    ''' <summary>
    ''' The derived values in this block are plain auto-properties with no change notification. They
    ''' are absent from _Fields, _ToDictionary and both readers, so they are only filled by Zero,
    ''' the transfer methods or direct assignment.
    ''' </summary>
    Public Property CombinedAllocationNeeded As Decimal
    Public Property qty_shortfall As Decimal
    Public Property QtyLeftToAllocate As Decimal
    Public Property instock As Decimal
    Public Property socount As Integer
    ''' <summary>
    ''' Subtracted from CombinedAllocationNeeded in every branch of both transfer overloads. It
    ''' defaults to 0 and Zero leaves it untouched.
    ''' </summary>
    Public Property AllocatedBomComponent As Decimal

    ''' <summary>
    ''' Chooses which CombinedAllocationNeeded formula a transfer uses. Changing it after a transfer
    ''' does not update the stored result.
    ''' </summary>
    Public Property OnOrderAllocationEnabled As Boolean

    ''' <summary>
    ''' Clears only the four values the transfers derive. The query columns, socount,
    ''' AllocatedBomComponent and OnOrderAllocationEnabled keep their values.
    ''' </summary>
    Public Overloads Sub Zero()
        SuspendPropertyChangeEvent()
        instock = 0
        CombinedAllocationNeeded = 0
        QtyLeftToAllocate = 0
        qty_shortfall = 0
        ResumePropertyChangeEvent()
    End Sub

    ''' <summary>
    ''' This subroutine transfers values from warehouse-level object to this object.
    ''' </summary>
    Public Overloads Sub TransferFromWarehouseLevel(rowlvl As Stock.Stock_Warehouse_Level)
        ' With no level row there is no stock to work from, so the derived values are reset to 0
        ' instead of being calculated.
        If rowlvl Is Nothing Then
            Zero()
            Exit Sub
        End If
        SuspendPropertyChangeEvent()
        ' instock must be assigned first, because every formula below reads it.
        instock = rowlvl.quantity_on_hand
        ' Packed quantity counts as available here. Example: instock 5, qtypacked 2,
        ' qtylefttoinvoice 10, qtyallocated 3 gives Min(7, 7) = 7. Neither operand is floored, so
        ' negative stock or over-allocation produces a negative result.
        QtyLeftToAllocate = Math.Min(instock + qtypacked, qtylefttoinvoice - qtyallocated)
        ' Demand left after stock on hand and stock on order, floored at 0. Example: left to
        ' invoice 10, instock 4, onorder 3 gives 3, and with onorder 8 the result is Max(0, -2) =
        ' 0. qtypacked is not counted here.
        qty_shortfall = Math.Max(0, qtylefttoinvoice - instock - onorder)
        If OnOrderAllocationEnabled Then
            ' Supply is onorder and instock, each floored at 0, plus qtypacked, capped at the
            ' quantity left to invoice, minus every existing allocation. Example: onorder 4,
            ' instock 5, packed 1, left 8, allocated 2, on-order allocated 1, BOM 0 gives Min(10,
            ' 8) - 2 - 1 - 0 = 5.
            CombinedAllocationNeeded = Math.Min(Math.Max(onorder, 0) + Math.Max(instock, 0) + qtypacked, qtylefttoinvoice) - qtyallocated - onorderqtyallocated - AllocatedBomComponent
        Else
            ' Same as the branch above but without on-order stock. Example: instock 5, packed 1,
            ' left 8, allocated 2, BOM 0 gives Min(6, 8) - 2 = 4. If allocations already exceed
            ' the capped supply, the result is negative.
            CombinedAllocationNeeded = Math.Min(Math.Max(instock, 0) + qtypacked, qtylefttoinvoice) - qtyallocated - AllocatedBomComponent
        End If
        ResumePropertyChangeEvent()
    End Sub

    ''' <summary>
    ''' This subroutine transfers values from stock master to this object.
    ''' </summary>
    Public Overloads Sub TransferFromWarehouseLevel(rowlvl As Stock.Stmaster)
        ' This overload mirrors the warehouse-level one, but qtypacked appears in none of its
        ' formulas, so packed quantity never counts as available.
        If rowlvl Is Nothing Then
            Zero()
            Exit Sub
        End If
        SuspendPropertyChangeEvent()
        ' Taken from the stock master's own instock, not from a warehouse's quantity_on_hand.
        instock = rowlvl.instock
        ' Example: instock 5, qtylefttoinvoice 10, qtyallocated 3 gives Min(5, 7) = 5. With
        ' instock 9 it gives 7.
        QtyLeftToAllocate = Math.Min(instock, qtylefttoinvoice - qtyallocated)
        qty_shortfall = Math.Max(0, qtylefttoinvoice - instock - onorder)
        If OnOrderAllocationEnabled Then
            ' Example: onorder 4, instock -2, left 8, allocated 1, on-order allocated 2, BOM 0.
            ' Negative stock is floored to 0, so the result is Min(4, 8) - 1 - 2 = 1.
            CombinedAllocationNeeded = Math.Min(Math.Max(onorder, 0) + Math.Max(instock, 0), qtylefttoinvoice) - qtyallocated - onorderqtyallocated - AllocatedBomComponent
        Else
            ' Example: instock 6, left 4, allocated 1, BOM 1 gives Min(6, 4) - 1 - 1 = 2.
            CombinedAllocationNeeded = Math.Min(Math.Max(instock, 0), qtylefttoinvoice) - qtyallocated - AllocatedBomComponent
        End If
        ResumePropertyChangeEvent()
    End Sub


    ' Do not modify below this line

    <IgnoreDataMember>
    Public Overloads ReadOnly Property __qhash As String
        Get
            Return "5bfefc33b491fdf9f1fff876553909f59dde4bc7"
        End Get
    End Property

    ''' <summary>
    ''' No single table backs this row: the query below groups several joined tables, and this
    ''' returns Nothing.
    ''' </summary>
    <IgnoreDataMember>
    Public Overloads Overrides ReadOnly Property __table As String
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Reading always gives Nothing and the setter discards its value, so assigning a key has no
    ''' effect.
    ''' </summary>
    <IgnoreDataMember>
    Public Overloads Overrides Property __primarykey As Object
        Get
            Return Nothing
        End Get
        Set(value As Object)
            ' do nothing
        End Set
    End Property

    ''' <summary>
    ''' Goes with __primarykey above: the model reports no key column name.
    ''' </summary>
    <IgnoreDataMember>
    Public Overloads Overrides ReadOnly Property __pkcolname As String
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Nullable because the query left-joins STMASTER and selects STMASTER.STOCKNO.
    ''' </summary>
    Private _stockno As Integer?
    <DataMember>
    Public Overridable Property stockno() As Integer?
        Get
            Return _stockno
        End Get
        Set(ByVal value As Integer?)
            Dim hasChanged As Boolean = False
            ' Leaving the value empty counts as a change only if a value was held before.
            If (Not value.HasValue) Then
                If (_stockno.HasValue) Then hasChanged = True
            Else
                ' Nullable Equals compares both the HasValue state and the value, so setting a
                ' value over an empty field is also a change.
                If (Not value.Equals(_stockno)) Then hasChanged = True
            End If
            If hasChanged Then
                _stockno = value
                PropertyHasChanged("stockno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' PropertyHasChanged is raised only when the Decimal actually differs. Every Decimal property
    ''' below follows this pattern.
    ''' </summary>
    Private _onorder As Decimal
    <DataMember>
    Public Overridable Property onorder() As Decimal
        Get
            Return _onorder
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            If (_onorder <> value) Then hasChanged = True
            If hasChanged Then
                _onorder = value
                PropertyHasChanged("onorder")
            End If
        End Set
    End Property

    ''' <summary>
    ''' In the String setters, assigning Nothing over Nothing raises nothing. String.Equals is
    ''' ordinal and case-sensitive, so a change of letter case alone counts as a change.
    ''' </summary>
    Private _description1 As String
    <DataMember>
    Public Overridable Property description1() As String
        Get
            Return _description1
        End Get
        Set(ByVal value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If (_description1) IsNot Nothing Then hasChanged = True
            Else
                If Not value.Equals(_description1) Then hasChanged = True
            End If
            If hasChanged Then
                _description1 = value
                PropertyHasChanged("description1")
            End If
        End Set
    End Property

    Private _stcode As String
    <DataMember>
    Public Overridable Property stcode() As String
        Get
            Return _stcode
        End Get
        Set(ByVal value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If (_stcode) IsNot Nothing Then hasChanged = True
            Else
                If Not value.Equals(_stcode) Then hasChanged = True
            End If
            If hasChanged Then
                _stcode = value
                PropertyHasChanged("stcode")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Sum of each line's ordered quantity multiplied by STOCK_UNIT_PRICE.UNIT_QUANTITY, which puts
    ''' every unit of sale on one base scale before summing.
    ''' </summary>
    Private _qtyonsalesorder As Decimal
    <DataMember>
    Public Overridable Property qtyonsalesorder() As Decimal
        Get
            Return _qtyonsalesorder
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            If (_qtyonsalesorder <> value) Then hasChanged = True
            If hasChanged Then
                _qtyonsalesorder = value
                PropertyHasChanged("qtyonsalesorder")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Per line, quantity minus invoiced minus cancelled, converted to base units and summed per
    ''' item. Every transfer formula uses it as the demand ceiling.
    ''' </summary>
    Private _qtylefttoinvoice As Decimal
    <DataMember>
    Public Overridable Property qtylefttoinvoice() As Decimal
        Get
            Return _qtylefttoinvoice
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            If (_qtylefttoinvoice <> value) Then hasChanged = True
            If hasChanged Then
                _qtylefttoinvoice = value
                PropertyHasChanged("qtylefttoinvoice")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Summed base-unit allocations. All CombinedAllocationNeeded formulas subtract it, and
    ''' QtyLeftToAllocate subtracts it too.
    ''' </summary>
    Private _qtyallocated As Decimal
    <DataMember>
    Public Overridable Property qtyallocated() As Decimal
        Get
            Return _qtyallocated
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            If (_qtyallocated <> value) Then hasChanged = True
            If hasChanged Then
                _qtyallocated = value
                PropertyHasChanged("qtyallocated")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read only by the Stock_Warehouse_Level overload.
    ''' </summary>
    Private _qtypacked As Decimal
    <DataMember>
    Public Overridable Property qtypacked() As Decimal
        Get
            Return _qtypacked
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            If (_qtypacked <> value) Then hasChanged = True
            If hasChanged Then
                _qtypacked = value
                PropertyHasChanged("qtypacked")
            End If
        End Set
    End Property

    Private _qtycancelled As Decimal
    <DataMember>
    Public Overridable Property qtycancelled() As Decimal
        Get
            Return _qtycancelled
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            If (_qtycancelled <> value) Then hasChanged = True
            If hasChanged Then
                _qtycancelled = value
                PropertyHasChanged("qtycancelled")
            End If
        End Set
    End Property

    Private _supplier_main As String
    <DataMember>
    Public Overridable Property supplier_main() As String
        Get
            Return _supplier_main
        End Get
        Set(ByVal value As String)
            Dim hasChanged As Boolean = False
            If value Is Nothing Then
                If (_supplier_main) IsNot Nothing Then hasChanged = True
            Else
                If Not value.Equals(_supplier_main) Then hasChanged = True
            End If
            If hasChanged Then
                _supplier_main = value
                PropertyHasChanged("supplier_main")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Subtracted only when OnOrderAllocationEnabled is true.
    ''' </summary>
    Private _onorderqtyallocated As Decimal
    <DataMember>
    Public Overridable Property onorderqtyallocated() As Decimal
        Get
            Return _onorderqtyallocated
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            If (_onorderqtyallocated <> value) Then hasChanged = True
            If hasChanged Then
                _onorderqtyallocated = value
                PropertyHasChanged("onorderqtyallocated")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The query's minvalue applied to STMASTER.onorder and to the summed quantity that is still
    ''' neither invoiced, allocated, cancelled nor allocated on order.
    ''' </summary>
    Private _onorderqtylefttoallocate As Decimal
    <DataMember>
    Public Overridable Property onorderqtylefttoallocate() As Decimal
        Get
            Return _onorderqtylefttoallocate
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            If (_onorderqtylefttoallocate <> value) Then hasChanged = True
            If hasChanged Then
                _onorderqtylefttoallocate = value
                PropertyHasChanged("onorderqtylefttoallocate")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Summed on-order allocations plus allocations per line, in base units.
    ''' </summary>
    Private _combined_allocation As Decimal
    <DataMember>
    Public Overridable Property combined_allocation() As Decimal
        Get
            Return _combined_allocation
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            If (_combined_allocation <> value) Then hasChanged = True
            If hasChanged Then
                _combined_allocation = value
                PropertyHasChanged("combined_allocation")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Lists the same thirteen names and types that the dictionary and reader methods use, with
    ''' capacity sized to match. Keep all four in step when adding a column.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim dict As Dictionary(Of String, Type) = New Dictionary(Of String, Type)(13)
        dict.Add("stockno", GetType(Integer?))
        dict.Add("onorder", GetType(Decimal))
        dict.Add("description1", GetType(String))
        dict.Add("stcode", GetType(String))
        dict.Add("qtyonsalesorder", GetType(Decimal))
        dict.Add("qtylefttoinvoice", GetType(Decimal))
        dict.Add("qtyallocated", GetType(Decimal))
        dict.Add("qtypacked", GetType(Decimal))
        dict.Add("qtycancelled", GetType(Decimal))
        dict.Add("supplier_main", GetType(String))
        dict.Add("onorderqtyallocated", GetType(Decimal))
        dict.Add("onorderqtylefttoallocate", GetType(Decimal))
        dict.Add("combined_allocation", GetType(Decimal))
        Return dict
    End Function

    ''' <summary>
    ''' Writes backing fields directly, bypassing the setters, so no PropertyHasChanged is raised. A
    ''' missing key leaves that field as it was.
    ''' </summary>
    Public Overloads Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        Dim fieldval As Object = Nothing

        If (dict.TryGetValue("stockno", fieldval)) Then
            If fieldval Is DBNull.Value Then
                ' DBNull maps to Nothing: an empty Integer? here, a null reference for the String
                ' fields, and 0 for the Decimal fields.
                _stockno = Nothing
            Else
                ' This implicit conversion from Object compiles only with Option Strict Off. It
                ' runs at runtime and throws if the value cannot be converted.
                _stockno = fieldval
            End If
        End If

        If (dict.TryGetValue("onorder", fieldval)) Then
            If fieldval Is DBNull.Value Then
                ' For a Decimal field, Nothing is 0, so a NULL column becomes indistinguishable
                ' from a zero quantity.
                _onorder = Nothing
            Else
                _onorder = fieldval
            End If
        End If

        If (dict.TryGetValue("description1", fieldval)) Then
            If fieldval Is DBNull.Value Then
                _description1 = Nothing
            Else
                _description1 = fieldval
            End If
        End If

        If (dict.TryGetValue("stcode", fieldval)) Then
            If fieldval Is DBNull.Value Then
                _stcode = Nothing
            Else
                _stcode = fieldval
            End If
        End If

        If (dict.TryGetValue("qtyonsalesorder", fieldval)) Then
            If fieldval Is DBNull.Value Then
                _qtyonsalesorder = Nothing
            Else
                _qtyonsalesorder = fieldval
            End If
        End If

        If (dict.TryGetValue("qtylefttoinvoice", fieldval)) Then
            If fieldval Is DBNull.Value Then
                _qtylefttoinvoice = Nothing
            Else
                _qtylefttoinvoice = fieldval
            End If
        End If

        If (dict.TryGetValue("qtyallocated", fieldval)) Then
            If fieldval Is DBNull.Value Then
                _qtyallocated = Nothing
            Else
                _qtyallocated = fieldval
            End If
        End If

        If (dict.TryGetValue("qtypacked", fieldval)) Then
            If fieldval Is DBNull.Value Then
                _qtypacked = Nothing
            Else
                _qtypacked = fieldval
            End If
        End If

        If (dict.TryGetValue("qtycancelled", fieldval)) Then
            If fieldval Is DBNull.Value Then
                _qtycancelled = Nothing
            Else
                _qtycancelled = fieldval
            End If
        End If

        If (dict.TryGetValue("supplier_main", fieldval)) Then
            If fieldval Is DBNull.Value Then
                _supplier_main = Nothing
            Else
                _supplier_main = fieldval
            End If
        End If

        If (dict.TryGetValue("onorderqtyallocated", fieldval)) Then
            If fieldval Is DBNull.Value Then
                _onorderqtyallocated = Nothing
            Else
                _onorderqtyallocated = fieldval
            End If
        End If

        If (dict.TryGetValue("onorderqtylefttoallocate", fieldval)) Then
            If fieldval Is DBNull.Value Then
                _onorderqtylefttoallocate = Nothing
            Else
                _onorderqtylefttoallocate = fieldval
            End If
        End If

        If (dict.TryGetValue("combined_allocation", fieldval)) Then
            If fieldval Is DBNull.Value Then
                _combined_allocation = Nothing
            Else
                _combined_allocation = fieldval
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds a new dictionary on every call, using the keys _FromDictionary reads. An empty
    ''' stockno boxes to Nothing, not DBNull.
    ''' </summary>
    Public Overloads Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As Dictionary(Of String, Object) = New Dictionary(Of String, Object)(13)
        dict.Add("stockno", _stockno)
        dict.Add("onorder", _onorder)
        dict.Add("description1", _description1)
        dict.Add("stcode", _stcode)
        dict.Add("qtyonsalesorder", _qtyonsalesorder)
        dict.Add("qtylefttoinvoice", _qtylefttoinvoice)
        dict.Add("qtyallocated", _qtyallocated)
        dict.Add("qtypacked", _qtypacked)
        dict.Add("qtycancelled", _qtycancelled)
        dict.Add("supplier_main", _supplier_main)
        dict.Add("onorderqtyallocated", _onorderqtyallocated)
        dict.Add("onorderqtylefttoallocate", _onorderqtylefttoallocate)
        dict.Add("combined_allocation", _combined_allocation)
        Return dict
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals. A name it lacks leaves the field unchanged, so
    ''' matching the query's aliases depends on how colidx was built.
    ''' </summary>
    Public Overloads Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        Dim idx As Integer = 0
        If (colidx.TryGetValue("stockno", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _stockno = Nothing
            Else
                ' GetInt32 needs the column to be a 32-bit integer. Each field here uses the typed
                ' getter for its type.
                _stockno = reader.GetInt32(idx)
            End If
        End If

        If (colidx.TryGetValue("onorder", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _onorder = Nothing
            Else
                _onorder = reader.GetDecimal(idx)
            End If
        End If

        If (colidx.TryGetValue("description1", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _description1 = Nothing
            Else
                _description1 = reader.GetString(idx)
            End If
        End If

        If (colidx.TryGetValue("stcode", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _stcode = Nothing
            Else
                _stcode = reader.GetString(idx)
            End If
        End If

        If (colidx.TryGetValue("qtyonsalesorder", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _qtyonsalesorder = Nothing
            Else
                _qtyonsalesorder = reader.GetDecimal(idx)
            End If
        End If

        If (colidx.TryGetValue("qtylefttoinvoice", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _qtylefttoinvoice = Nothing
            Else
                _qtylefttoinvoice = reader.GetDecimal(idx)
            End If
        End If

        If (colidx.TryGetValue("qtyallocated", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _qtyallocated = Nothing
            Else
                _qtyallocated = reader.GetDecimal(idx)
            End If
        End If

        If (colidx.TryGetValue("qtypacked", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _qtypacked = Nothing
            Else
                _qtypacked = reader.GetDecimal(idx)
            End If
        End If

        If (colidx.TryGetValue("qtycancelled", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _qtycancelled = Nothing
            Else
                _qtycancelled = reader.GetDecimal(idx)
            End If
        End If

        If (colidx.TryGetValue("supplier_main", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _supplier_main = Nothing
            Else
                _supplier_main = reader.GetString(idx)
            End If
        End If

        If (colidx.TryGetValue("onorderqtyallocated", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _onorderqtyallocated = Nothing
            Else
                _onorderqtyallocated = reader.GetDecimal(idx)
            End If
        End If

        If (colidx.TryGetValue("onorderqtylefttoallocate", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _onorderqtylefttoallocate = Nothing
            Else
                _onorderqtylefttoallocate = reader.GetDecimal(idx)
            End If
        End If

        If (colidx.TryGetValue("combined_allocation", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _combined_allocation = Nothing
            Else
                _combined_allocation = reader.GetDecimal(idx)
            End If
        End If

    End Sub

    ''' <summary>
    ''' The grouped query whose columns fill this model: one row per stock item, summed over open
    ''' sales-order lines.
    ''' </summary>
    <IgnoreDataMember>
    Public Overloads Overrides ReadOnly Property __SQL_Select_All As String
        Get
            ' The XML literal's CDATA section lets the SQL keep characters such as < unescaped.
            ' Only lines with invoiced below ordered quantity, on orders neither cancelled nor
            ' complete, are included, and only items whose SERVICEITEM, IS_DISCOUNT and NSIITEM
            ' flags are 0. Because the WHERE tests STMASTER columns, lines with no matching
            ' STMASTER row fail those tests and drop out despite the left join.
            Dim sql As XElement = <sql><![CDATA[SELECT
  STMASTER.STOCKNO,
  STMASTER.ONORDER,
  STMASTER.DESCRIPTION1,
  STMASTER.STCODE,
  Sum(cast(QU_SALES_ORDER_DETAIL.QUANTITY as double precision) * STOCK_UNIT_PRICE.UNIT_QUANTITY) AS QtyOnSalesOrder,
  sum((cast(QU_SALES_ORDER_DETAIL.QUANTITY as double precision)-QU_SALES_ORDER_DETAIL.QUANTITY_INVOICED-quantity_cancelled) * STOCK_UNIT_PRICE.UNIT_QUANTITY) as QtyLeftToInvoice,
  sum(cast(QU_SALES_ORDER_DETAIL.QUANTITY_ALLOCATED as double precision)* STOCK_UNIT_PRICE.UNIT_QUANTITY) as QtyAllocated,
  sum(cast(QU_SALES_ORDER_DETAIL.QUANTITY_PACKED as double precision)* STOCK_UNIT_PRICE.UNIT_QUANTITY) as QtyPacked,
  sum(QU_SALES_ORDER_DETAIL.QUANTITY_cancelled* STOCK_UNIT_PRICE.UNIT_QUANTITY) as QtyCancelled,
  CRMASTER.NAMETRADING as supplier_main, 
  
  
  sum(QU_SALES_ORDER_DETAIL.QUANTITY_ONORDER_ALLOCATED * STOCK_UNIT_PRICE.UNIT_QUANTITY) as OnOrderQtyAllocated,
    minvalue(STMASTER.onorder,
  sum((cast(QU_SALES_ORDER_DETAIL.QUANTITY as double precision)-QU_SALES_ORDER_DETAIL.QUANTITY_INVOICED-QU_SALES_ORDER_DETAIL.QUANTITY_ALLOCATED-quantity_cancelled-QU_SALES_ORDER_DETAIL.QUANTITY_ONORDER_ALLOCATED)* STOCK_UNIT_PRICE.UNIT_QUANTITY)
  ) as OnOrderQtyLeftToAllocate,
sum((QU_SALES_ORDER_DETAIL.QUANTITY_ONORDER_ALLOCATED+cast(QU_SALES_ORDER_DETAIL.QUANTITY_ALLOCATED as double precision)) * STOCK_UNIT_PRICE.UNIT_QUANTITY) as combined_allocation




FROM
  QU_SALES_ORDER_DETAIL
  INNER JOIN QU_SALES_ORDER ON QU_SALES_ORDER_DETAIL.SALESORDERNO = QU_SALES_ORDER.SALESORDERNO
  INNER JOIN STOCK_UNIT_PRICE ON QU_SALES_ORDER_DETAIL.STOCK_UNIT = STOCK_UNIT_PRICE.PRICENO
  left JOIN STMASTER ON QU_SALES_ORDER_DETAIL.STOCKNO = STMASTER.STOCKNO
  LEFT JOIN CRMASTER ON STMASTER.SUPPLIERNO = CRMASTER.CREDITORNO
WHERE
  QU_SALES_ORDER_DETAIL.QUANTITY_INVOICED < (QU_SALES_ORDER_DETAIL.QUANTITY)
  and
  QU_SALES_ORDER.IS_CANCELLED = 0
  AND
  QU_SALES_ORDER.IS_COMPLETE = 0
  and
  STMASTER.SERVICEITEM = 0  
  and
  STMASTER.IS_DISCOUNT = 0    
  and
  STMASTER.NSIITEM = 0
GROUP BY
  STMASTER.STOCKNO,
  STMASTER.INSTOCK,
  STMASTER.ONORDER,
  STMASTER.DESCRIPTION1,
  STMASTER.STCODE,
  CRMASTER.NAMETRADING,
  STMASTER.ONORDER

        
  ]]></sql>
            ' Value returns the element's text content, which is the raw SQL string.
            Return sql.Value
        End Get
    End Property

    ''' <summary>
    ''' Wraps the same SELECT as a subquery, so the count is the number of grouped item rows, not
    ''' detail lines. Any edit to __SQL_Select_All must be copied here.
    ''' </summary>
    <IgnoreDataMember>
    Public Overloads Overrides ReadOnly Property __SQL_Count_All As String
        Get
            Dim sql As XElement = <sql><![CDATA[SELECT count(*) FROM (SELECT
  STMASTER.STOCKNO,
  STMASTER.ONORDER,
  STMASTER.DESCRIPTION1,
  STMASTER.STCODE,
  Sum(cast(QU_SALES_ORDER_DETAIL.QUANTITY as double precision) * STOCK_UNIT_PRICE.UNIT_QUANTITY) AS QtyOnSalesOrder,
  sum((cast(QU_SALES_ORDER_DETAIL.QUANTITY as double precision)-QU_SALES_ORDER_DETAIL.QUANTITY_INVOICED-quantity_cancelled) * STOCK_UNIT_PRICE.UNIT_QUANTITY) as QtyLeftToInvoice,
  sum(cast(QU_SALES_ORDER_DETAIL.QUANTITY_ALLOCATED as double precision)* STOCK_UNIT_PRICE.UNIT_QUANTITY) as QtyAllocated,
  sum(cast(QU_SALES_ORDER_DETAIL.QUANTITY_PACKED as double precision)* STOCK_UNIT_PRICE.UNIT_QUANTITY) as QtyPacked,
  sum(QU_SALES_ORDER_DETAIL.QUANTITY_cancelled* STOCK_UNIT_PRICE.UNIT_QUANTITY) as QtyCancelled,
  CRMASTER.NAMETRADING as supplier_main, 
  
  
  sum(QU_SALES_ORDER_DETAIL.QUANTITY_ONORDER_ALLOCATED * STOCK_UNIT_PRICE.UNIT_QUANTITY) as OnOrderQtyAllocated,
    minvalue(STMASTER.onorder,
  sum((cast(QU_SALES_ORDER_DETAIL.QUANTITY as double precision)-QU_SALES_ORDER_DETAIL.QUANTITY_INVOICED-QU_SALES_ORDER_DETAIL.QUANTITY_ALLOCATED-quantity_cancelled-QU_SALES_ORDER_DETAIL.QUANTITY_ONORDER_ALLOCATED)* STOCK_UNIT_PRICE.UNIT_QUANTITY)
  ) as OnOrderQtyLeftToAllocate,
sum((QU_SALES_ORDER_DETAIL.QUANTITY_ONORDER_ALLOCATED+cast(QU_SALES_ORDER_DETAIL.QUANTITY_ALLOCATED as double precision)) * STOCK_UNIT_PRICE.UNIT_QUANTITY) as combined_allocation




FROM
  QU_SALES_ORDER_DETAIL
  INNER JOIN QU_SALES_ORDER ON QU_SALES_ORDER_DETAIL.SALESORDERNO = QU_SALES_ORDER.SALESORDERNO
  INNER JOIN STOCK_UNIT_PRICE ON QU_SALES_ORDER_DETAIL.STOCK_UNIT = STOCK_UNIT_PRICE.PRICENO
  left JOIN STMASTER ON QU_SALES_ORDER_DETAIL.STOCKNO = STMASTER.STOCKNO
  LEFT JOIN CRMASTER ON STMASTER.SUPPLIERNO = CRMASTER.CREDITORNO
WHERE
  QU_SALES_ORDER_DETAIL.QUANTITY_INVOICED < (QU_SALES_ORDER_DETAIL.QUANTITY)
  and
  QU_SALES_ORDER.IS_CANCELLED = 0
  AND
  QU_SALES_ORDER.IS_COMPLETE = 0
  and
  STMASTER.SERVICEITEM = 0  
  and
  STMASTER.IS_DISCOUNT = 0    
  and
  STMASTER.NSIITEM = 0
GROUP BY
  STMASTER.STOCKNO,
  STMASTER.INSTOCK,
  STMASTER.ONORDER,
  STMASTER.DESCRIPTION1,
  STMASTER.STCODE,
  CRMASTER.NAMETRADING,
  STMASTER.ONORDER

        
  )]]></sql>
            ' Returns the counting SQL text. The closing parenthesis inside the CDATA ends the
            ' subquery.
            Return sql.Value
        End Get
    End Property

End Class

End Namespace
