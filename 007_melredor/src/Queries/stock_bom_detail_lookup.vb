' Maps each row of a bill-of-materials report query onto a typed, serializable record and derives
' shortage figures from it. The two SQL properties supply the row query and a count query built
' from the same text. Rows come in through _FromSQLReader or _FromDictionary, which write the
' backing fields directly, and go out through _ToDictionary or the DataMember properties. The
' public setters raise PropertyHasChanged only when a value really differs, but the loaders skip
' the setters and raise nothing. BoMItem_Shortfall, RequiredForBoMitemShortfall, Shortfall and QCM
' are worked out again on each read, so they need no refresh after a load.
Imports System.Runtime.Serialization
Imports melredor.Components
Imports melredor.Utility

Namespace Queries
''' <summary>
''' Custom report class for BOM Report
''' </summary>
''' <remarks></remarks>
Public Class stock_bom_detail_lookup
    Inherits DDBaseGeneric(Of stock_bom_detail_lookup)

	''' <summary>
	''' Backing fields for the eighteen data members. Each one is handled by name in _Fields,
	''' _FromDictionary, _ToDictionary and _FromSQLReader, so adding or renaming one means editing
	''' all four places and the SQL alias.
	''' </summary>
	Private _bomno As Integer?
	Private _stmaster_bom_stcode As String
	Private _stmaster_bom_description1 As String
	''' <summary>
	''' Decimal fields cannot hold null, so a NULL from the reader or a DBNull in a dictionary is
	''' stored here as 0, not as an empty value.
	''' </summary>
	Private _stmaster_bom_confirmed_demand As Decimal
	Private _stmaster_bom_on_hand As Decimal
	Private _bom_qty As Decimal
	Private _stmaster_component_stcode As String
	Private _stmaster_component_description1 As String
	Private _unit_component_name As String
	Private _quantity_raw As Decimal
	Private _quantity_final As Decimal
	Private _shrinkage_perc As Decimal
	Private _stmaster_bom_stockno As Integer?
	Private _stmaster_component_stockno As Integer?
	Private _component_warehouse_name As String
	Private _component_quantity_on_hand As Decimal
	Private _component_quantity_available As Decimal
	Private _component_primary_supplier_name As String

#Region " Sql Query Defination"

	''' <summary>
	''' Like the other double-underscore members, this is excluded from serialization, so only the
	''' row data is sent.
	''' </summary>
	<IgnoreDataMember>
	Public Overrides ReadOnly Property __SQL_Select_All As String
		Get
			' Returns one row per component line of each bill. The inner join drops any bill with
			' no component lines. Every other join is a left join, so a missing stock item, unit,
			' warehouse, stock level or supplier gives NULL columns and the row is kept. The stock
			' master is joined twice under two aliases: once for the built item and once for the
			' component. The warehouse-level join matches on both the component's stock number and
			' its warehouse.
			Return <sql><![CDATA[select
ST_BILL_OF_MATERIAL.bomno,
stmaster_bom.stcode as stmaster_bom_stcode,
stmaster_bom.DESCRIPTION1 as stmaster_bom_DESCRIPTION1,
stmaster_bom.CONFIRMED_DEMAND as stmaster_bom_confirmed_demand,
stmaster_bom.INSTOCK as stmaster_bom_on_hand,
ST_BILL_OF_MATERIAL.QUANTITY as bom_qty,
stmaster_component.stcode as stmaster_component_stcode,
stmaster_component.description1 as stmaster_component_description1,
unit_component.UNIT_NAME as unit_component_name,
ST_BILL_OF_MATERIAL_COMPONENT.QUANTITY_RAW,
ST_BILL_OF_MATERIAL_COMPONENT.QUANTITY_FINAL,
ST_BILL_OF_MATERIAL_COMPONENT.SHRINKAGE_PERC,
stmaster_bom.stockno as stmaster_bom_stockno,
stmaster_component.stockno as stmaster_component_stockno,
COMPONENT_WAREHOUSE.NAME as COMPONENT_WAREHOUSE_NAME,
COMPONENT_WHL.QUANTITY_ON_HAND as COMPONENT_QUANTITY_ON_HAND,
COMPONENT_WHL.QUANTITY_AVAILABLE as COMPONENT_QUANTITY_AVAILABLE,
COMPONENT_SUPPLIER.NAMETRADING as COMPONENT_PRIMARY_SUPPLIER_NAME
from
ST_BILL_OF_MATERIAL
inner join ST_BILL_OF_MATERIAL_COMPONENT on (ST_BILL_OF_MATERIAL_COMPONENT.BOMNO = ST_BILL_OF_MATERIAL.BOMNO)
left join stmaster as stmaster_bom on (ST_BILL_OF_MATERIAL.STOCKNO = stmaster_bom.STOCKNO)
left join stmaster as stmaster_component on (ST_BILL_OF_MATERIAL_COMPONENT.STOCKNO = stmaster_component.STOCKNO)
left join STOCK_UNIT_PRICE as unit_component on (ST_BILL_OF_MATERIAL_COMPONENT.UNITNO = unit_component.PRICENO)
left join STOCK_WAREHOUSE as COMPONENT_WAREHOUSE on (ST_BILL_OF_MATERIAL_COMPONENT.WAREHOUSENO = COMPONENT_WAREHOUSE.WAREHOUSENO)
left join STOCK_WAREHOUSE_LEVEL as COMPONENT_WHL on ST_BILL_OF_MATERIAL_COMPONENT.STOCKNO = COMPONENT_WHL.STOCKNO AND COMPONENT_WHL.WAREHOUSENO = ST_BILL_OF_MATERIAL_COMPONENT.WAREHOUSENO
left join CRMASTER as COMPONENT_SUPPLIER on COMPONENT_SUPPLIER.CREDITORNO = stmaster_component.SUPPLIERNO 
]]></sql>.Value
		End Get
	End Property

	<IgnoreDataMember>
	Public Overrides ReadOnly Property __SQL_Count_All As String
		Get
			' Counts rows by wrapping the same select text as __SQL_Select_All in a subquery. If
			' the two strings are not edited together, the count will disagree with the rows
			' returned.
			Return <sql><![CDATA[SELECT count(*) FROM (select
ST_BILL_OF_MATERIAL.bomno,
stmaster_bom.stcode as stmaster_bom_stcode,
stmaster_bom.DESCRIPTION1 as stmaster_bom_DESCRIPTION1,
stmaster_bom.CONFIRMED_DEMAND as stmaster_bom_confirmed_demand,
stmaster_bom.INSTOCK as stmaster_bom_on_hand,
ST_BILL_OF_MATERIAL.QUANTITY as bom_qty,
stmaster_component.stcode as stmaster_component_stcode,
stmaster_component.description1 as stmaster_component_description1,
unit_component.UNIT_NAME as unit_component_name,
ST_BILL_OF_MATERIAL_COMPONENT.QUANTITY_RAW,
ST_BILL_OF_MATERIAL_COMPONENT.QUANTITY_FINAL,
ST_BILL_OF_MATERIAL_COMPONENT.SHRINKAGE_PERC,
stmaster_bom.stockno as stmaster_bom_stockno,
stmaster_component.stockno as stmaster_component_stockno,
COMPONENT_WAREHOUSE.NAME as COMPONENT_WAREHOUSE_NAME,
COMPONENT_WHL.QUANTITY_ON_HAND as COMPONENT_QUANTITY_ON_HAND,
COMPONENT_WHL.QUANTITY_AVAILABLE as COMPONENT_QUANTITY_AVAILABLE,
COMPONENT_SUPPLIER.NAMETRADING as COMPONENT_PRIMARY_SUPPLIER_NAME
from
ST_BILL_OF_MATERIAL
inner join ST_BILL_OF_MATERIAL_COMPONENT on (ST_BILL_OF_MATERIAL_COMPONENT.BOMNO = ST_BILL_OF_MATERIAL.BOMNO)
left join stmaster as stmaster_bom on (ST_BILL_OF_MATERIAL.STOCKNO = stmaster_bom.STOCKNO)
left join stmaster as stmaster_component on (ST_BILL_OF_MATERIAL_COMPONENT.STOCKNO = stmaster_component.STOCKNO)
left join STOCK_UNIT_PRICE as unit_component on (ST_BILL_OF_MATERIAL_COMPONENT.UNITNO = unit_component.PRICENO)
left join STOCK_WAREHOUSE as COMPONENT_WAREHOUSE on (ST_BILL_OF_MATERIAL_COMPONENT.WAREHOUSENO = COMPONENT_WAREHOUSE.WAREHOUSENO)
left join STOCK_WAREHOUSE_LEVEL as COMPONENT_WHL on ST_BILL_OF_MATERIAL_COMPONENT.STOCKNO = COMPONENT_WHL.STOCKNO AND COMPONENT_WHL.WAREHOUSENO = ST_BILL_OF_MATERIAL_COMPONENT.WAREHOUSENO
left join CRMASTER as COMPONENT_SUPPLIER on COMPONENT_SUPPLIER.CREDITORNO = stmaster_component.SUPPLIERNO 
)]]></sql>.Value
		End Get
	End Property
#End Region

	'Shortfall =MAX(required for stockitem shortfall – component LMASTER component aquantity,0)
	Public ReadOnly Property BoMItem_Shortfall As Decimal
		Get
			' Demand for the built item beyond its own stock, floored at zero. Confirmed demand 10
			' with 4 on hand gives 6. Demand 3 with 5 on hand gives 0, not -2.
			Return Math.Max(stmaster_bom_confirmed_demand - stmaster_bom_on_hand, 0)
		End Get
	End Property

	''' <summary>
	''' Scales the built item's shortfall by the per-unit raw component quantity: a shortfall of 6
	''' with quantity_raw 2.5 needs 15. Every component row of the same bill carries the same item
	''' shortfall, each scaled by its own quantity_raw.
	''' </summary>
	Public ReadOnly Property RequiredForBoMitemShortfall As Decimal
		Get
			Return BoMItem_Shortfall * quantity_raw
		End Get
	End Property

	''' <summary>
	''' The part of the requirement not covered by the component's available stock, floored at zero.
	''' 15 required with 9 available gives 6; with 20 available it gives 0.
	''' </summary>
	Public ReadOnly Property Shortfall As Decimal
		Get
			Return Math.Max((RequiredForBoMitemShortfall - component_quantity_available), 0)
		End Get
	End Property

	'QCM = floor( LMASTER component aquantity / (LMASTER raw)
	Public ReadOnly Property QCM As Decimal
		Get
			' Without this guard, Decimal division by a zero quantity_raw would throw
			' DivideByZeroException. Or evaluates both comparisons, which does no harm here.
			' Negative stock is not guarded: available -3 with raw 2 gives Floor(-1.5) = -2.
			If quantity_raw = 0 Or component_quantity_available = 0 Then Return 0
			' Whole built units the available component stock can supply: 9 available at 2.5 per
			' unit is 3.6, floored to 3.
			Return Math.Floor(component_quantity_available / quantity_raw)
		End Get
	End Property

	''' <summary>
	''' Returns a fixed string constant and is excluded from serialization.
	''' </summary>
	<IgnoreDataMember>
	Public ReadOnly Property __qhash As String
		Get
			Return "c94717cdb341ccf33d960b732d718f17be084548"
		End Get
	End Property

	''' <summary>
	''' No single table backs this record; its rows come only from the joined query above.
	''' </summary>
	<IgnoreDataMember>
	Public Overrides ReadOnly Property __table As String
		Get
			Return Nothing
		End Get
	End Property

	''' <summary>
	''' No primary key. The getter always returns Nothing and the setter throws away any value
	''' given, so setting a key has no effect on this record.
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
	''' Returns an empty key column name, consistent with the record having no key.
	''' </summary>
	<IgnoreDataMember>
	Public Overrides ReadOnly Property __pkcolname As String
		Get
			Return ""
		End Get
	End Property

	<DataMember>
	Public Overridable Property bomno As Integer?
		Get
			Return _bomno
		End Get
		Set(value As Integer?)
			' Change detection for nullable integers. Clearing a value that is already empty is
			' not a change. Equals on Integer? compares the held values, so assigning 5 over 5
			' raises nothing, while 5 over Nothing raises a change.
			Dim changed As Boolean = False
			If Not value.HasValue Then
				If _bomno.HasValue Then
					changed = True
				End If
			ElseIf Not value.Equals(_bomno) Then
				changed = True
			End If
			If changed Then
				_bomno = value
				PropertyHasChanged("bomno")
			End If
		End Set
	End Property

	<DataMember>
	Public Overridable Property stmaster_bom_stcode As String
		Get
			Return _stmaster_bom_stcode
		End Get
		Set(value As String)
			' Strings are compared with String.Equals, which is ordinal and case-sensitive. So abc
			' assigned over ABC counts as a change and notifies; Nothing over Nothing does not.
			Dim changed As Boolean = False
			If value Is Nothing Then
				If _stmaster_bom_stcode IsNot Nothing Then
					changed = True
				End If
			ElseIf Not value.Equals(_stmaster_bom_stcode) Then
				changed = True
			End If
			If changed Then
				_stmaster_bom_stcode = value
				PropertyHasChanged("stmaster_bom_stcode")
			End If
		End Set
	End Property

	<DataMember>
	Public Overridable Property stmaster_bom_description1 As String
		Get
			Return _stmaster_bom_description1
		End Get
		Set(value As String)
			Dim changed As Boolean = False
			If value Is Nothing Then
				If _stmaster_bom_description1 IsNot Nothing Then
					changed = True
				End If
			ElseIf Not value.Equals(_stmaster_bom_description1) Then
				changed = True
			End If
			If changed Then
				_stmaster_bom_description1 = value
				PropertyHasChanged("stmaster_bom_description1")
			End If
		End Set
	End Property

	<DataMember>
	Public Overridable Property stmaster_bom_confirmed_demand As Decimal
		Get
			Return _stmaster_bom_confirmed_demand
		End Get
		Set(value As Decimal)
			' Decimals compare by numeric value, so 1.0 assigned over 1.00 is not a change and
			' raises no notification.
			Dim changed As Boolean = False
			If _stmaster_bom_confirmed_demand <> value Then
				changed = True
			End If
			If changed Then
				_stmaster_bom_confirmed_demand = value
				PropertyHasChanged("stmaster_bom_confirmed_demand")
			End If
		End Set
	End Property

	<DataMember>
	Public Overridable Property stmaster_bom_on_hand As Decimal
		Get
			Return _stmaster_bom_on_hand
		End Get
		Set(value As Decimal)
			Dim changed As Boolean = False
			If _stmaster_bom_on_hand <> value Then
				changed = True
			End If
			If changed Then
				_stmaster_bom_on_hand = value
				PropertyHasChanged("stmaster_bom_on_hand")
			End If
		End Set
	End Property

	<DataMember>
	Public Overridable Property bom_qty As Decimal
		Get
			Return _bom_qty
		End Get
		Set(value As Decimal)
			Dim changed As Boolean = False
			If _bom_qty <> value Then
				changed = True
			End If
			If changed Then
				_bom_qty = value
				PropertyHasChanged("bom_qty")
			End If
		End Set
	End Property

	<DataMember>
	Public Overridable Property stmaster_component_stcode As String
		Get
			Return _stmaster_component_stcode
		End Get
		Set(value As String)
			Dim changed As Boolean = False
			If value Is Nothing Then
				If _stmaster_component_stcode IsNot Nothing Then
					changed = True
				End If
			ElseIf Not value.Equals(_stmaster_component_stcode) Then
				changed = True
			End If
			If changed Then
				_stmaster_component_stcode = value
				PropertyHasChanged("stmaster_component_stcode")
			End If
		End Set
	End Property

	<DataMember>
	Public Overridable Property stmaster_component_description1 As String
		Get
			Return _stmaster_component_description1
		End Get
		Set(value As String)
			Dim changed As Boolean = False
			If value Is Nothing Then
				If _stmaster_component_description1 IsNot Nothing Then
					changed = True
				End If
			ElseIf Not value.Equals(_stmaster_component_description1) Then
				changed = True
			End If
			If changed Then
				_stmaster_component_description1 = value
				PropertyHasChanged("stmaster_component_description1")
			End If
		End Set
	End Property

	<DataMember>
	Public Overridable Property unit_component_name As String
		Get
			Return _unit_component_name
		End Get
		Set(value As String)
			Dim changed As Boolean = False
			If value Is Nothing Then
				If _unit_component_name IsNot Nothing Then
					changed = True
				End If
			ElseIf Not value.Equals(_unit_component_name) Then
				changed = True
			End If
			If changed Then
				_unit_component_name = value
				PropertyHasChanged("unit_component_name")
			End If
		End Set
	End Property

	''' <summary>
	''' quantity_raw multiplies the item shortfall in RequiredForBoMitemShortfall and divides the
	''' stock in QCM. Only quantity_raw is named to PropertyHasChanged, although both computed
	''' values change.
	''' </summary>
	<DataMember>
	Public Overridable Property quantity_raw As Decimal
		Get
			Return _quantity_raw
		End Get
		Set(value As Decimal)
			Dim changed As Boolean = False
			If _quantity_raw <> value Then
				changed = True
			End If
			If changed Then
				_quantity_raw = value
				PropertyHasChanged("quantity_raw")
			End If
		End Set
	End Property

	<DataMember>
	Public Overridable Property quantity_final As Decimal
		Get
			Return _quantity_final
		End Get
		Set(value As Decimal)
			Dim changed As Boolean = False
			If _quantity_final <> value Then
				changed = True
			End If
			If changed Then
				_quantity_final = value
				PropertyHasChanged("quantity_final")
			End If
		End Set
	End Property

	<DataMember>
	Public Overridable Property shrinkage_perc As Decimal
		Get
			Return _shrinkage_perc
		End Get
		Set(value As Decimal)
			Dim changed As Boolean = False
			If _shrinkage_perc <> value Then
				changed = True
			End If
			If changed Then
				_shrinkage_perc = value
				PropertyHasChanged("shrinkage_perc")
			End If
		End Set
	End Property

	<DataMember>
	Public Overridable Property stmaster_bom_stockno As Integer?
		Get
			Return _stmaster_bom_stockno
		End Get
		Set(value As Integer?)
			Dim changed As Boolean = False
			If Not value.HasValue Then
				If _stmaster_bom_stockno.HasValue Then
					changed = True
				End If
			ElseIf Not value.Equals(_stmaster_bom_stockno) Then
				changed = True
			End If
			If changed Then
				_stmaster_bom_stockno = value
				PropertyHasChanged("stmaster_bom_stockno")
			End If
		End Set
	End Property

	<DataMember>
	Public Overridable Property stmaster_component_stockno As Integer?
		Get
			Return _stmaster_component_stockno
		End Get
		Set(value As Integer?)
			Dim changed As Boolean = False
			If Not value.HasValue Then
				If _stmaster_component_stockno.HasValue Then
					changed = True
				End If
			ElseIf Not value.Equals(_stmaster_component_stockno) Then
				changed = True
			End If
			If changed Then
				_stmaster_component_stockno = value
				PropertyHasChanged("stmaster_component_stockno")
			End If
		End Set
	End Property

	<DataMember>
	Public Overridable Property component_warehouse_name As String
		Get
			Return _component_warehouse_name
		End Get
		Set(value As String)
			Dim changed As Boolean = False
			If value Is Nothing Then
				If _component_warehouse_name IsNot Nothing Then
					changed = True
				End If
			ElseIf Not value.Equals(_component_warehouse_name) Then
				changed = True
			End If
			If changed Then
				_component_warehouse_name = value
				PropertyHasChanged("component_warehouse_name")
			End If
		End Set
	End Property

	<DataMember>
	Public Overridable Property component_quantity_on_hand As Decimal
		Get
			Return _component_quantity_on_hand
		End Get
		Set(value As Decimal)
			Dim changed As Boolean = False
			If _component_quantity_on_hand <> value Then
				changed = True
			End If
			If changed Then
				_component_quantity_on_hand = value
				PropertyHasChanged("component_quantity_on_hand")
			End If
		End Set
	End Property

	''' <summary>
	''' component_quantity_available feeds both Shortfall and QCM, but a change notifies only this
	''' property's own name.
	''' </summary>
	<DataMember>
	Public Overridable Property component_quantity_available As Decimal
		Get
			Return _component_quantity_available
		End Get
		Set(value As Decimal)
			Dim changed As Boolean = False
			If _component_quantity_available <> value Then
				changed = True
			End If
			If changed Then
				_component_quantity_available = value
				PropertyHasChanged("component_quantity_available")
			End If
		End Set
	End Property

	<DataMember>
	Public Overridable Property component_primary_supplier_name As String
		Get
			Return _component_primary_supplier_name
		End Get
		Set(value As String)
			Dim changed As Boolean = False
			If value Is Nothing Then
				If _component_primary_supplier_name IsNot Nothing Then
					changed = True
				End If
			ElseIf Not value.Equals(_component_primary_supplier_name) Then
				changed = True
			End If
			If changed Then
				_component_primary_supplier_name = value
				PropertyHasChanged("component_primary_supplier_name")
			End If
		End Set
	End Property

	''' <summary>
	''' Builds a new name-to-type map of the eighteen data members on each call. The types match the
	''' backing fields: nullable only for the integer members, plain Decimal for the quantities.
	''' </summary>
	Private Shared Function _Fields() As Dictionary(Of String, Type)
		' A starting capacity of 18 matches the member count, so filling the dictionary never
		' makes it grow.
		Dim fields As New Dictionary(Of String, Type)(18)
		fields("bomno") = GetType(Integer?)
		fields("stmaster_bom_stcode") = GetType(String)
		fields("stmaster_bom_description1") = GetType(String)
		fields("stmaster_bom_confirmed_demand") = GetType(Decimal)
		fields("stmaster_bom_on_hand") = GetType(Decimal)
		fields("bom_qty") = GetType(Decimal)
		fields("stmaster_component_stcode") = GetType(String)
		fields("stmaster_component_description1") = GetType(String)
		fields("unit_component_name") = GetType(String)
		fields("quantity_raw") = GetType(Decimal)
		fields("quantity_final") = GetType(Decimal)
		fields("shrinkage_perc") = GetType(Decimal)
		fields("stmaster_bom_stockno") = GetType(Integer?)
		fields("stmaster_component_stockno") = GetType(Integer?)
		fields("component_warehouse_name") = GetType(String)
		fields("component_quantity_on_hand") = GetType(Decimal)
		fields("component_quantity_available") = GetType(Decimal)
		fields("component_primary_supplier_name") = GetType(String)
		Return fields
	End Function

	''' <summary>
	''' Loads fields straight from a name-keyed dictionary and skips the setters, so no
	''' PropertyHasChanged is raised. A key that is absent leaves the current field value as it is.
	''' A DBNull clears the field to Nothing for strings and integers, and to 0 for decimals.
	''' </summary>
	Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
		' One value slot shared by every TryGetValue call below; each successful lookup overwrites
		' it.
		Dim value As Object = Nothing
		If dict.TryGetValue("bomno", value) Then
			If value Is DBNull.Value Then
				_bomno = Nothing
			Else
				' DirectCast needs a boxed Integer or Nothing here. A boxed Long or a numeric
				' string throws InvalidCastException instead of being converted, unlike the CStr
				' and CDec paths.
				_bomno = DirectCast(value, Integer?)
			End If
		End If
		If dict.TryGetValue("stmaster_bom_stcode", value) Then
			If value Is DBNull.Value Then
				_stmaster_bom_stcode = Nothing
			Else
				' CStr converts any convertible value, so a number given under this key is stored
				' as its text.
				_stmaster_bom_stcode = CStr(value)
			End If
		End If
		If dict.TryGetValue("stmaster_bom_description1", value) Then
			If value Is DBNull.Value Then
				_stmaster_bom_description1 = Nothing
			Else
				_stmaster_bom_description1 = CStr(value)
			End If
		End If
		If dict.TryGetValue("stmaster_bom_confirmed_demand", value) Then
			If value Is DBNull.Value Then
				_stmaster_bom_confirmed_demand = Nothing
			Else
				' CDec converts numbers and numeric strings; a string that does not parse as a
				' number throws InvalidCastException.
				_stmaster_bom_confirmed_demand = CDec(value)
			End If
		End If
		If dict.TryGetValue("stmaster_bom_on_hand", value) Then
			If value Is DBNull.Value Then
				_stmaster_bom_on_hand = Nothing
			Else
				_stmaster_bom_on_hand = CDec(value)
			End If
		End If
		If dict.TryGetValue("bom_qty", value) Then
			If value Is DBNull.Value Then
				_bom_qty = Nothing
			Else
				_bom_qty = CDec(value)
			End If
		End If
		If dict.TryGetValue("stmaster_component_stcode", value) Then
			If value Is DBNull.Value Then
				_stmaster_component_stcode = Nothing
			Else
				_stmaster_component_stcode = CStr(value)
			End If
		End If
		If dict.TryGetValue("stmaster_component_description1", value) Then
			If value Is DBNull.Value Then
				_stmaster_component_description1 = Nothing
			Else
				_stmaster_component_description1 = CStr(value)
			End If
		End If
		If dict.TryGetValue("unit_component_name", value) Then
			If value Is DBNull.Value Then
				_unit_component_name = Nothing
			Else
				_unit_component_name = CStr(value)
			End If
		End If
		If dict.TryGetValue("quantity_raw", value) Then
			If value Is DBNull.Value Then
				_quantity_raw = Nothing
			Else
				_quantity_raw = CDec(value)
			End If
		End If
		If dict.TryGetValue("quantity_final", value) Then
			If value Is DBNull.Value Then
				_quantity_final = Nothing
			Else
				_quantity_final = CDec(value)
			End If
		End If
		If dict.TryGetValue("shrinkage_perc", value) Then
			If value Is DBNull.Value Then
				_shrinkage_perc = Nothing
			Else
				_shrinkage_perc = CDec(value)
			End If
		End If
		If dict.TryGetValue("stmaster_bom_stockno", value) Then
			If value Is DBNull.Value Then
				_stmaster_bom_stockno = Nothing
			Else
				' Same DirectCast rule as bomno: only a boxed Integer or Nothing is accepted.
				_stmaster_bom_stockno = DirectCast(value, Integer?)
			End If
		End If
		If dict.TryGetValue("stmaster_component_stockno", value) Then
			If value Is DBNull.Value Then
				_stmaster_component_stockno = Nothing
			Else
				_stmaster_component_stockno = DirectCast(value, Integer?)
			End If
		End If
		If dict.TryGetValue("component_warehouse_name", value) Then
			If value Is DBNull.Value Then
				_component_warehouse_name = Nothing
			Else
				_component_warehouse_name = CStr(value)
			End If
		End If
		If dict.TryGetValue("component_quantity_on_hand", value) Then
			If value Is DBNull.Value Then
				_component_quantity_on_hand = Nothing
			Else
				_component_quantity_on_hand = CDec(value)
			End If
		End If
		If dict.TryGetValue("component_quantity_available", value) Then
			If value Is DBNull.Value Then
				_component_quantity_available = Nothing
			Else
				_component_quantity_available = CDec(value)
			End If
		End If
		If dict.TryGetValue("component_primary_supplier_name", value) Then
			If value Is DBNull.Value Then
				_component_primary_supplier_name = Nothing
			Else
				_component_primary_supplier_name = CStr(value)
			End If
		End If
	End Sub

	''' <summary>
	''' Boxes every field under the same keys that _FromDictionary reads, so the output can be
	''' passed straight back in. An empty Integer? boxes to Nothing, not DBNull, and the DirectCast
	''' path reloads that as Nothing. A decimal that was NULL in the database comes back as 0.
	''' </summary>
	Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
		' Capacity 18, one slot per data member.
		Dim dict As New Dictionary(Of String, Object)(18)
		dict("bomno") = _bomno
		dict("stmaster_bom_stcode") = _stmaster_bom_stcode
		dict("stmaster_bom_description1") = _stmaster_bom_description1
		dict("stmaster_bom_confirmed_demand") = _stmaster_bom_confirmed_demand
		dict("stmaster_bom_on_hand") = _stmaster_bom_on_hand
		dict("bom_qty") = _bom_qty
		dict("stmaster_component_stcode") = _stmaster_component_stcode
		dict("stmaster_component_description1") = _stmaster_component_description1
		dict("unit_component_name") = _unit_component_name
		dict("quantity_raw") = _quantity_raw
		dict("quantity_final") = _quantity_final
		dict("shrinkage_perc") = _shrinkage_perc
		dict("stmaster_bom_stockno") = _stmaster_bom_stockno
		dict("stmaster_component_stockno") = _stmaster_component_stockno
		dict("component_warehouse_name") = _component_warehouse_name
		dict("component_quantity_on_hand") = _component_quantity_on_hand
		dict("component_quantity_available") = _component_quantity_available
		dict("component_primary_supplier_name") = _component_primary_supplier_name
		Return dict
	End Function

	''' <summary>
	''' Fills the fields from the reader's current row, using colidx to find each column's ordinal
	''' by name. A name missing from colidx leaves that field unchanged, so these keys must stay in
	''' step with the SQL aliases. Like _FromDictionary, it skips the setters.
	''' </summary>
	Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
		' One ordinal slot shared by every TryGetValue call below.
		Dim idx As Integer = 0
		If colidx.TryGetValue("bomno", idx) Then
			If reader.IsDBNull(idx) Then
				_bomno = Nothing
			Else
				' The typed getters read the column as the named type, so the provider's column
				' type must match Int32, String or Decimal as used here.
				_bomno = reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("stmaster_bom_stcode", idx) Then
			If reader.IsDBNull(idx) Then
				_stmaster_bom_stcode = Nothing
			Else
				_stmaster_bom_stcode = reader.GetString(idx)
			End If
		End If
		If colidx.TryGetValue("stmaster_bom_description1", idx) Then
			If reader.IsDBNull(idx) Then
				_stmaster_bom_description1 = Nothing
			Else
				_stmaster_bom_description1 = reader.GetString(idx)
			End If
		End If
		If colidx.TryGetValue("stmaster_bom_confirmed_demand", idx) Then
			If reader.IsDBNull(idx) Then
				_stmaster_bom_confirmed_demand = Nothing
			Else
				_stmaster_bom_confirmed_demand = reader.GetDecimal(idx)
			End If
		End If
		If colidx.TryGetValue("stmaster_bom_on_hand", idx) Then
			If reader.IsDBNull(idx) Then
				_stmaster_bom_on_hand = Nothing
			Else
				_stmaster_bom_on_hand = reader.GetDecimal(idx)
			End If
		End If
		If colidx.TryGetValue("bom_qty", idx) Then
			If reader.IsDBNull(idx) Then
				_bom_qty = Nothing
			Else
				_bom_qty = reader.GetDecimal(idx)
			End If
		End If
		If colidx.TryGetValue("stmaster_component_stcode", idx) Then
			If reader.IsDBNull(idx) Then
				_stmaster_component_stcode = Nothing
			Else
				_stmaster_component_stcode = reader.GetString(idx)
			End If
		End If
		If colidx.TryGetValue("stmaster_component_description1", idx) Then
			If reader.IsDBNull(idx) Then
				_stmaster_component_description1 = Nothing
			Else
				_stmaster_component_description1 = reader.GetString(idx)
			End If
		End If
		If colidx.TryGetValue("unit_component_name", idx) Then
			If reader.IsDBNull(idx) Then
				_unit_component_name = Nothing
			Else
				_unit_component_name = reader.GetString(idx)
			End If
		End If
		If colidx.TryGetValue("quantity_raw", idx) Then
			If reader.IsDBNull(idx) Then
				' A NULL raw quantity becomes 0. That makes RequiredForBoMitemShortfall 0 and
				' sends QCM into its zero guard.
				_quantity_raw = Nothing
			Else
				_quantity_raw = reader.GetDecimal(idx)
			End If
		End If
		If colidx.TryGetValue("quantity_final", idx) Then
			If reader.IsDBNull(idx) Then
				_quantity_final = Nothing
			Else
				_quantity_final = reader.GetDecimal(idx)
			End If
		End If
		If colidx.TryGetValue("shrinkage_perc", idx) Then
			If reader.IsDBNull(idx) Then
				_shrinkage_perc = Nothing
			Else
				_shrinkage_perc = reader.GetDecimal(idx)
			End If
		End If
		If colidx.TryGetValue("stmaster_bom_stockno", idx) Then
			If reader.IsDBNull(idx) Then
				_stmaster_bom_stockno = Nothing
			Else
				_stmaster_bom_stockno = reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("stmaster_component_stockno", idx) Then
			If reader.IsDBNull(idx) Then
				_stmaster_component_stockno = Nothing
			Else
				_stmaster_component_stockno = reader.GetInt32(idx)
			End If
		End If
		If colidx.TryGetValue("component_warehouse_name", idx) Then
			If reader.IsDBNull(idx) Then
				_component_warehouse_name = Nothing
			Else
				_component_warehouse_name = reader.GetString(idx)
			End If
		End If
		If colidx.TryGetValue("component_quantity_on_hand", idx) Then
			If reader.IsDBNull(idx) Then
				_component_quantity_on_hand = Nothing
			Else
				_component_quantity_on_hand = reader.GetDecimal(idx)
			End If
		End If
		If colidx.TryGetValue("component_quantity_available", idx) Then
			If reader.IsDBNull(idx) Then
				' When the warehouse-level left join finds no row, the available stock is NULL and
				' becomes 0. QCM then returns 0, and Shortfall equals the whole requirement: 15
				' required gives a shortfall of 15.
				_component_quantity_available = Nothing
			Else
				_component_quantity_available = reader.GetDecimal(idx)
			End If
		End If
		If colidx.TryGetValue("component_primary_supplier_name", idx) Then
			If reader.IsDBNull(idx) Then
				_component_primary_supplier_name = Nothing
			Else
				' The supplier name stays Nothing when the component has no matching supplier row
				' from the last left join.
				_component_primary_supplier_name = reader.GetString(idx)
			End If
		End If
	End Sub

End Class

End Namespace
