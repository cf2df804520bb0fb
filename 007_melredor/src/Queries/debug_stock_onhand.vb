' Loads a stock reconciliation report into objects. For each stock item whose NSIITEM and
' SERVICEITEM are 0, the query compares STMASTER.INSTOCK with the sum of its STDETAIL quantities
' times the unit quantity, and keeps only items where the difference, cast to two decimals, is not
' zero. The largest differences come first. Rows arrive through _FromSQLReader, using a map of
' column names to positions, or through _FromDictionary. Both write the backing fields directly,
' so neither calls PropertyHasChanged. The public setters call it only when the stored value
' actually changes.
Imports melredor.Attributes
Imports System.Runtime.Serialization
Namespace Queries

Public Class debug_stock_onhand
Inherits DDBaseGeneric(Of debug_stock_onhand)


  <IgnoreDataMember()> Public ReadOnly Property __qhash As String
Get
Return "492ad830eb5af6f017b88e24f0aabfa1f415b997"
End Get
End Property
  ''' <summary>
  ''' Returns Nothing because the rows come from a grouped join, so there is no single table name to
  ''' report.
  ''' </summary>
  <IgnoreDataMember()> Public Overrides ReadOnly Property __table As String
Get
Return Nothing
End Get
End Property
  ''' <summary>
  ''' The getter always yields Nothing and the setter discards its argument, so assigning a key has
  ''' no effect.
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

  <DataMember> Public Overridable Property stockno As Nullable(Of Int32)
        Get
Return _stockno
        End Get
        Set(value As Nullable(Of Int32))
' Null to null is no change and value to null is a change. Otherwise Equals decides; for example,
' new 5 against stored Nothing is not equal, so it counts as a change.
Dim changed As Boolean = False
If Not value.HasValue Then
If Me._stockno.HasValue Then
changed = True
End If
ElseIf Not value.Equals(Me._stockno) Then
changed = True
End If
If changed Then
_stockno = value
PropertyHasChanged("stockno")
End If
        End Set
    End Property
Dim _stockno As Nullable(Of Int32)
  <DataMember> Public Overridable Property stcode As String
        Get
Return _stcode
        End Get
        Set(value As String)
Dim changed As Boolean = False
If value Is Nothing Then
If Not Me._stcode Is Nothing Then
changed = True
End If
ElseIf Not value.Equals(Me._stcode) Then
changed = True
End If
If changed Then
_stcode = value
PropertyHasChanged("stcode")
End If
        End Set
    End Property
Dim _stcode As String
  <DataMember> Public Overridable Property onhand_master As Decimal
        Get
Return _onhand_master
        End Get
        Set(value As Decimal)
Dim changed As Boolean = False
' Decimal comparison is numeric, so setting 1.00 over a stored 1.0 is not a change.
If Me._onhand_master <> value Then
changed = True
End If
If changed Then
_onhand_master = value
PropertyHasChanged("onhand_master")
End If
        End Set
    End Property
Dim _onhand_master As Decimal
  <DataMember> Public Overridable Property onhand_stdetail As Decimal
        Get
Return _onhand_stdetail
        End Get
        Set(value As Decimal)
Dim changed As Boolean = False
If Me._onhand_stdetail <> value Then
changed = True
End If
If changed Then
_onhand_stdetail = value
PropertyHasChanged("onhand_stdetail")
End If
        End Set
    End Property
Dim _onhand_stdetail As Decimal
  <DataMember> Public Overridable Property qtydiff As Decimal
        Get
Return _qtydiff
        End Get
        Set(value As Decimal)
Dim changed As Boolean = False
If Me._qtydiff <> value Then
changed = True
End If
If changed Then
_qtydiff = value
PropertyHasChanged("qtydiff")
End If
        End Set
    End Property
Dim _qtydiff As Decimal

''' <summary>
''' Pairs each of the five column names with the CLR type its backing field holds.
''' </summary>
Private Shared Function _Fields() As Dictionary(Of String,Type)
Dim dict = New Dictionary(Of String,Type)(5)
dict("stockno") = GetType(Nullable(Of Int32))
dict("stcode") = GetType(String)
dict("onhand_master") = GetType(Decimal)
dict("onhand_stdetail") = GetType(Decimal)
dict("qtydiff") = GetType(Decimal)
Return dict 
End Function

''' <summary>
''' Keys missing from dict leave their fields untouched, and DBNull clears a field.
''' </summary>
Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object),Optional sanitize As Boolean = False) 
Dim val As Object = Nothing
if dict.TryGetValue("stockno",val) then
 If val Is DBNull.Value Then
 Me._stockno = Nothing
 Else
 ' A boxed Int32 or Nothing converts to the nullable; Nothing leaves it without a value.
 Me._stockno = CType(val, Nullable(Of Int32))
 End If
end if
if dict.TryGetValue("stcode",val) then
 If val Is DBNull.Value Then
 Me._stcode = Nothing
 Else
 Me._stcode = CStr(val)
 End If
end if
if dict.TryGetValue("onhand_master",val) then
 If val Is DBNull.Value Then
 ' Assigning Nothing to a Decimal stores 0, so a DBNull amount reads back as 0 rather than null.
 Me._onhand_master = Nothing
 Else
 Me._onhand_master = CDec(val)
 End If
end if
if dict.TryGetValue("onhand_stdetail",val) then
 If val Is DBNull.Value Then
 Me._onhand_stdetail = Nothing
 Else
 Me._onhand_stdetail = CDec(val)
 End If
end if
if dict.TryGetValue("qtydiff",val) then
 If val Is DBNull.Value Then
 Me._qtydiff = Nothing
 Else
 Me._qtydiff = CDec(val)
 End If
end if
End Sub


''' <summary>
''' Emits the same five keys that _FromDictionary reads, so its output can be fed back in. An empty
''' stockno or stcode is stored as Nothing, not DBNull.
''' </summary>
Public Overrides Function _ToDictionary() As Dictionary(Of String, object)
Dim dict = New Dictionary(Of String,Object)(5)
dict("stockno") = Me._stockno
dict("stcode") = Me._stcode
dict("onhand_master") = Me._onhand_master
dict("onhand_stdetail") = Me._onhand_stdetail
dict("qtydiff") = Me._qtydiff
Return dict
End Function

''' <summary>
''' colidx maps a column name to its ordinal in reader. A column absent from colidx is skipped and
''' keeps its previous value.
''' </summary>
Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String,Integer))
Dim i as Integer = 0
If colidx.TryGetValue("stockno",i) Then
  If reader.IsDBNull(i) Then
  Me._stockno = Nothing
  Else
  ' GetInt32 reads the value as an Int32 without converting other numeric types.
  Me._stockno = reader.GetInt32(i)
  End If
End If

If colidx.TryGetValue("stcode",i) Then
  If reader.IsDBNull(i) Then
  Me._stcode = Nothing
  Else
  Me._stcode = reader.GetString(i)
  End If
End If

If colidx.TryGetValue("onhand_master",i) Then
  If reader.IsDBNull(i) Then
  Me._onhand_master = Nothing
  Else
  Me._onhand_master = reader.GetDecimal(i)
  End If
End If

If colidx.TryGetValue("onhand_stdetail",i) Then
  If reader.IsDBNull(i) Then
  Me._onhand_stdetail = Nothing
  Else
  Me._onhand_stdetail = reader.GetDecimal(i)
  End If
End If

If colidx.TryGetValue("qtydiff",i) Then
  If reader.IsDBNull(i) Then
  Me._qtydiff = Nothing
  Else
  Me._qtydiff = reader.GetDecimal(i)
  End If
End If

End Sub
<IgnoreDataMember> Public Overrides  ReadOnly Property __SQL_Select_All As String 
Get
' The LEFT JOINs keep items that have no detail rows, and coalesce turns their empty sum into 0,
' so QtyDiff then equals INSTOCK. Example: INSTOCK 10 with details (QTY 2, UNIT_QUANTITY 3) and
' (QTY 1, UNIT_QUANTITY 1) gives onhand_stdetail 7 and QtyDiff 3.00, so the row is kept. If the
' sum were 10, the HAVING clause would drop it. The difference expression is repeated in SELECT,
' HAVING and ORDER BY, so any change must be made in all three.
Dim xel = <sql><![CDATA[SELECT
  STMASTER.STOCKNO,
  STMASTER.STCODE,
  STMASTER.INSTOCK AS onhand_master,
  coalesce(Sum(cast(stdetail.QTY as double precision) * cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as double precision) ),0) AS onhand_stdetail,
  cast(STMASTER.INSTOCK-coalesce(Sum(cast(stdetail.QTY as double precision) * cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as double precision) ),0) as decimal(18,2)) as QtyDiff   
FROM
  STMASTER
  LEFT JOIN STDETAIL ON STDETAIL.STOCKNO = STMASTER.STOCKNO 
  LEFT JOIN STOCK_UNIT_PRICE ON stdetail.UNITNO = STOCK_UNIT_PRICE.PRICENO
where
  STMASTER.NSIITEM = 0
  and
  STMASTER.SERVICEITEM = 0
GROUP BY
  STMASTER.STOCKNO,
  STMASTER.STCODE,
  STMASTER.INSTOCK          
having
cast(STMASTER.INSTOCK-coalesce(Sum(cast(stdetail.QTY as double precision) * cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as double precision) ),0) as decimal(18,2)) <> 0
order by
cast(STMASTER.INSTOCK-coalesce(Sum(cast(stdetail.QTY as double precision) * cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as double precision) ),0) as decimal(18,2)) desc                                        ]]></sql>
' The XML literal's CDATA lets the SQL span many lines without escaping; Value returns its raw
' text.
Return xel.Value
End Get
End Property
<IgnoreDataMember> Public Overrides  ReadOnly Property __SQL_Count_All As String 
Get
' Wraps the same statement as __SQL_Select_All in a derived table and counts its rows. The inner
' text must be kept identical to that one, or the count will disagree with the list.
Dim xel = <sql><![CDATA[SELECT count(*) FROM (SELECT
  STMASTER.STOCKNO,
  STMASTER.STCODE,
  STMASTER.INSTOCK AS onhand_master,
  coalesce(Sum(cast(stdetail.QTY as double precision) * cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as double precision) ),0) AS onhand_stdetail,
  cast(STMASTER.INSTOCK-coalesce(Sum(cast(stdetail.QTY as double precision) * cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as double precision) ),0) as decimal(18,2)) as QtyDiff   
FROM
  STMASTER
  LEFT JOIN STDETAIL ON STDETAIL.STOCKNO = STMASTER.STOCKNO 
  LEFT JOIN STOCK_UNIT_PRICE ON stdetail.UNITNO = STOCK_UNIT_PRICE.PRICENO
where
  STMASTER.NSIITEM = 0
  and
  STMASTER.SERVICEITEM = 0
GROUP BY
  STMASTER.STOCKNO,
  STMASTER.STCODE,
  STMASTER.INSTOCK          
having
cast(STMASTER.INSTOCK-coalesce(Sum(cast(stdetail.QTY as double precision) * cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as double precision) ),0) as decimal(18,2)) <> 0
order by
cast(STMASTER.INSTOCK-coalesce(Sum(cast(stdetail.QTY as double precision) * cast(STOCK_UNIT_PRICE.UNIT_QUANTITY as double precision) ),0) as decimal(18,2)) desc                                        )]]></sql>
Return xel.Value
End Get
End Property
End Class
End Namespace
