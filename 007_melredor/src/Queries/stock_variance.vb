' Holds one row of a stock-take variance query: a stock code and number, with counted, on-hand and
' difference quantities. Rows are filled by column name from a dictionary or a data reader, and
' are written back out as a dictionary. Setters raise PropertyHasChanged only when the value
' really differs. The class names no table and no key, so its data comes only from the SQL text.
' For each active stock item, that SQL takes the highest-numbered processed take and sums the
' quantities after scaling them by unit size.
Imports System.Runtime.Serialization

Namespace Queries
''' <summary>
''' Generated Model
''' </summary>
Public Class stock_variance
	Inherits DDBaseGeneric(Of stock_variance)
#Region "Hashcode"
	<System.Runtime.Serialization.IgnoreDataMember()>
	Public ReadOnly Property __qhash As String
		Get
			' Fixed constant that does not depend on the row's data, so it stays the same when
			' properties change.
			Return "578d7fa34b57930ad32883e255fa3a23e4d9d5c6"
		End Get
	End Property

#End Region
#Region "properties"
	<System.Runtime.Serialization.IgnoreDataMember()>
	Public Overrides ReadOnly Property __table As String
		Get
			Return Nothing
		End Get
	End Property

	''' <summary>
	''' The getter always returns Nothing and the setter discards its value, so assigning a key has
	''' no effect.
	''' </summary>
	<System.Runtime.Serialization.IgnoreDataMember()>
	Public Overrides Property __primarykey As Object
		Get
			Return Nothing
		End Get
		Set(value As Object)
		End Set
	End Property

	<System.Runtime.Serialization.IgnoreDataMember()>
	Public Overrides ReadOnly Property __pkcolname As String
		Get
			Return ""
		End Get
	End Property

	Private _stcode As String
	<DataMember()>
	Public Overridable Property stcode As String
		Get
			Return _stcode
		End Get
		Set(value As String)
			Dim changed As Boolean = False
			' When the old value is Nothing and the new one is not, value.Equals(Nothing) is
			' False, so the change is raised.
			If value Is Nothing Then
				If Not _stcode Is Nothing Then changed = True
			Else
				If Not value.Equals(_stcode) Then changed = True
			End If

			If changed Then
				_stcode = value
				PropertyHasChanged("stcode")
			End If
		End Set
	End Property

	Private _stockno As Integer?
	<DataMember()>
	Public Overridable Property stockno As Integer?
		Get
			Return _stockno
		End Get
		Set(value As Integer?)
			Dim changed As Boolean = False
			If value Is Nothing Then
				If Not _stockno Is Nothing Then changed = True
			Else
				' Nullable Equals compares the wrapped integers, so setting 5 over 5 raises
				' nothing, while 5 over Nothing raises a change.
				If Not value.Equals(_stockno) Then changed = True
			End If

			If changed Then
				_stockno = value
				PropertyHasChanged("stockno")
			End If
		End Set
	End Property

	Private _counted As Decimal
	<DataMember()>
	Public Overridable Property counted As Decimal
		Get
			Return _counted
		End Get
		Set(value As Decimal)
			Dim changed As Boolean = False
			' Decimal comparison ignores scale: 1.0 and 1.00 compare equal, so the stored scale
			' stays as it was and no change is raised.
			If _counted <> value Then changed = True

			If changed Then
				_counted = value
				PropertyHasChanged("counted")
			End If
		End Set
	End Property

	Private _onhand As Decimal
	<DataMember()>
	Public Overridable Property onhand As Decimal
		Get
			Return _onhand
		End Get
		Set(value As Decimal)
			Dim changed As Boolean = False
			If _onhand <> value Then changed = True

			If changed Then
				_onhand = value
				PropertyHasChanged("onhand")
			End If
		End Set
	End Property

	Private _diff As Decimal
	<DataMember()>
	Public Overridable Property diff As Decimal
		Get
			Return _diff
		End Get
		Set(value As Decimal)
			Dim changed As Boolean = False
			If _diff <> value Then changed = True

			If changed Then
				_diff = value
				PropertyHasChanged("diff")
			End If
		End Set
	End Property

#End Region
	Private Shared Function _Fields() As Dictionary(Of String, System.Type)
		' One entry per data property, listing the same five names and types that the load and
		' save methods use.
		Dim ret As New Dictionary(Of String, System.Type)(5) 'set initial capacity
		ret("stcode") = GetType(String)
		ret("stockno") = GetType(Integer?)
		ret("counted") = GetType(Decimal)
		ret("onhand") = GetType(Decimal)
		ret("diff") = GetType(Decimal)
		Return ret
	End Function

	Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
		Dim loadedval As Object = Nothing 'safeguard because null/0/0.000000 has special meaning to db
		If dict.TryGetValue("stcode", loadedval) Then
			' Keys missing from dict leave their fields untouched. The loader writes backing
			' fields directly, so loading raises no change notifications.
			If loadedval Is DBNull.Value Then _stcode = Nothing Else _stcode = CStr(loadedval)
		End If

		Dim blank_int32 as Integer? = Nothing
		If dict.TryGetValue("stockno", loadedval) Then
			' A value that is not DBNull or Nothing must be a boxed Integer; DirectCast throws for
			' any other boxed type, such as Long.
			If loadedval Is DBNull.Value Then _stockno = Nothing Else _stockno = If(loadedval Is Nothing, blank_int32, DirectCast(loadedval, Integer?))
		End If

		If dict.TryGetValue("counted", loadedval) Then
			' Assigning Nothing to a Decimal stores 0, so a DBNull quantity reads back the same as
			' a real zero.
			If loadedval Is DBNull.Value Then _counted = Nothing Else _counted = CDec(loadedval)
		End If

		If dict.TryGetValue("onhand", loadedval) Then
			If loadedval Is DBNull.Value Then _onhand = Nothing Else _onhand = CDec(loadedval)
		End If

		If dict.TryGetValue("diff", loadedval) Then
			If loadedval Is DBNull.Value Then _diff = Nothing Else _diff = CDec(loadedval)
		End If

	End Sub

	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		Dim ret As New Dictionary(Of String, Object)(5)
		' The decimal fields are written as plain values, so quantities that were loaded from
		' DBNull come out as 0 rather than DBNull.
		ret("stcode") = _stcode
		ret("stockno") = _stockno
		ret("counted") = _counted
		ret("onhand") = _onhand
		ret("diff") = _diff
		Return ret
	End Function

	Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx as Dictionary(Of String, Integer))
		' colidx maps column names to reader ordinals; a column absent from it is skipped and its
		' field keeps its current value.
		Dim idx As Integer = 0
		If colidx.TryGetValue("stcode", idx) Then
			If reader.IsDBNull(idx) Then _stcode = Nothing Else _stcode = reader.GetString(idx)
		End If

		If colidx.TryGetValue("stockno", idx) Then
			' GetInt32 expects an integer column and does not convert other numeric types.
			If reader.IsDBNull(idx) Then _stockno = Nothing Else _stockno = reader.GetInt32(idx)
		End If

		If colidx.TryGetValue("counted", idx) Then
			If reader.IsDBNull(idx) Then _counted = Nothing Else _counted = reader.GetDecimal(idx)
		End If

		If colidx.TryGetValue("onhand", idx) Then
			If reader.IsDBNull(idx) Then _onhand = Nothing Else _onhand = reader.GetDecimal(idx)
		End If

		If colidx.TryGetValue("diff", idx) Then
			If reader.IsDBNull(idx) Then _diff = Nothing Else _diff = reader.GetDecimal(idx)
		End If

	End Sub

	<System.Runtime.Serialization.IgnoreDataMember()>
	Public Overrides ReadOnly Property __SQL_Select_All As String
		Get
			' Only items that have a processed take are included, because of the inner join to
			' last_take. Quantities are summed in base units: counted 3 and on hand 2 of a unit
			' with UNIT_QUANTITY 12 give COUNTED 36, ONHAND 24 and DIFF 12.
			Dim xml As XElement = <sql><![CDATA[with last_take as (
select stockno,max(date_generated) as last_take_date,max(STOCK_TAKE.TAKENO) as last_takeno from STOCK_TAKE
inner join STOCK_TAKE_DETAIL on (STOCK_TAKE_DETAIL.TAKENO = STOCK_TAKE.TAKENO)
where STOCK_TAKE.IS_PROCESSED = 1
group by stockno
)

SELECT
  STMASTER.stcode,
  stmaster.stockno,
  sum(STOCK_TAKE_DETAIL.COUNTED*STOCK_UNIT_PRICE.UNIT_QUANTITY) AS COUNTED,
  sum(STOCK_TAKE_DETAIL.ONHAND*STOCK_UNIT_PRICE.UNIT_QUANTITY) AS ONHAND,
  sum((STOCK_TAKE_DETAIL.COUNTED-STOCK_TAKE_DETAIL.ONHAND)*STOCK_UNIT_PRICE.UNIT_QUANTITY) AS DIFF
FROM
  STMASTER                            
  join last_take on last_take.stockno = stmaster.stockno
  JOIN STOCK_TAKE_DETAIL ON STOCK_TAKE_DETAIL.TAKENO = last_take.last_takeno AND STOCK_TAKE_DETAIL.stockno = stmaster.stockno
  INNER JOIN STOCK_UNIT_PRICE ON STOCK_TAKE_DETAIL.UNITNO = STOCK_UNIT_PRICE.PRICENO
where STMASTER.NSIITEM=0 and STMASTER.SERVICEITEM=0 and stmaster.is_discount=0 and STMASTER.ISACTIVE=1
group by STMASTER.stcode,stmaster.stockno 
]]></sql>
			' Value returns the CDATA text as written, so the SQL needs no escaping.
			Return xml.Value
		End Get
	End Property

	<System.Runtime.Serialization.IgnoreDataMember()>
	Public Overrides ReadOnly Property __SQL_Count_All As String
		Get
			' Counts the rows by nesting the full select text, so any edit to __SQL_Select_All
			' must be copied here as well.
			Dim xml As XElement = <sql><![CDATA[SELECT count(*) FROM (with last_take as (
select stockno,max(date_generated) as last_take_date,max(STOCK_TAKE.TAKENO) as last_takeno from STOCK_TAKE
inner join STOCK_TAKE_DETAIL on (STOCK_TAKE_DETAIL.TAKENO = STOCK_TAKE.TAKENO)
where STOCK_TAKE.IS_PROCESSED = 1
group by stockno
)

SELECT
  STMASTER.stcode,
  stmaster.stockno,
  sum(STOCK_TAKE_DETAIL.COUNTED*STOCK_UNIT_PRICE.UNIT_QUANTITY) AS COUNTED,
  sum(STOCK_TAKE_DETAIL.ONHAND*STOCK_UNIT_PRICE.UNIT_QUANTITY) AS ONHAND,
  sum((STOCK_TAKE_DETAIL.COUNTED-STOCK_TAKE_DETAIL.ONHAND)*STOCK_UNIT_PRICE.UNIT_QUANTITY) AS DIFF
FROM
  STMASTER                            
  join last_take on last_take.stockno = stmaster.stockno
  JOIN STOCK_TAKE_DETAIL ON STOCK_TAKE_DETAIL.TAKENO = last_take.last_takeno AND STOCK_TAKE_DETAIL.stockno = stmaster.stockno
  INNER JOIN STOCK_UNIT_PRICE ON STOCK_TAKE_DETAIL.UNITNO = STOCK_UNIT_PRICE.PRICENO
where STMASTER.NSIITEM=0 and STMASTER.SERVICEITEM=0 and stmaster.is_discount=0 and STMASTER.ISACTIVE=1
group by STMASTER.stcode,stmaster.stockno 
)]]></sql>
			Return xml.Value
		End Get
	End Property

End Class

End Namespace
